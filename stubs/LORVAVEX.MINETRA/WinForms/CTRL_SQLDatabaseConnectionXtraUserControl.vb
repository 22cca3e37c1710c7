' Stands in for the maker's framework control LORVAVEX.MINETRA.WinForms.CTRL_SQLDatabaseConnectionXtraUserControl: edits a
' SQL Server connection (server, database, user, password) of a program section, checks it and saves it.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.WinForms
    Public Class CTRL_SQLDatabaseConnectionXtraUserControl
        Inherits UserControl

        Public Property StatusBar As MinetraXtraStatusBar
        Private m_Info As New CLS_DatabaseConnectionInfo
        Private ReadOnly GeneralGroup As New GroupBox With {.Text = "General", .Dock = DockStyle.Top, .Height = 48}
        Private ReadOnly Program As New TextBox With {.ReadOnly = True, .Dock = DockStyle.Fill}
        Private ReadOnly Layout As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2}
        Private ReadOnly Server As New TextBox With {.Dock = DockStyle.Fill}
        Private ReadOnly Database As New TextBox With {.Dock = DockStyle.Fill}
        Private ReadOnly User As New TextBox With {.Dock = DockStyle.Fill}
        Private ReadOnly Password As New TextBox With {.Dock = DockStyle.Fill, .UseSystemPasswordChar = True}

        Public Sub New()
            GeneralGroup.Controls.Add(Program)
            For Each p In {Tuple.Create("Servidor:", Server), Tuple.Create("Base de datos:", Database), Tuple.Create("Usuario:", User), Tuple.Create("Contraseña:", Password)}
                Layout.Controls.Add(New Label With {.Text = p.Item1, .AutoSize = True})
                Layout.Controls.Add(p.Item2)
            Next
            Controls.AddRange({Layout, GeneralGroup})
        End Sub

        Public Property ShowGeneralInfoGroup As Boolean
            Get
                Return GeneralGroup.Visible
            End Get
            Set(value As Boolean)
                GeneralGroup.Visible = value
            End Set
        End Property

        Public Property ConnectionInfo As CLS_DatabaseConnectionInfo
            Get
                m_Info.Server = Server.Text.Trim()
                m_Info.Database = Database.Text.Trim()
                m_Info.UserName = User.Text.Trim()
                m_Info.Password = Password.Text
                Return m_Info
            End Get
            Set(value As CLS_DatabaseConnectionInfo)
                m_Info = If(value, New CLS_DatabaseConnectionInfo)
                Server.Text = m_Info.Server
                Database.Text = m_Info.Database
                User.Text = m_Info.UserName
                Password.Text = m_Info.Password
                Program.Text = m_Info.ProgramName & " / " & m_Info.ProgramSectionName
            End Set
        End Property

        Public ReadOnly Property DataIsValid As Boolean
            Get
                Return Server.Text.Trim() <> "" AndAlso Database.Text.Trim() <> ""
            End Get
        End Property

        ''' <summary>Opens the connection; True when the database answers.</summary>
        Public Function ValidateDatabaseConnection() As Boolean
            Try
                Using cn As New SqlConnection(CLS_DatabaseConnection.GetConnectionString(ConnectionInfo))
                    cn.Open()
                End Using
                Return True
            Catch ex As Exception
                If StatusBar IsNot Nothing Then StatusBar.ProgramMessage = ex.Message
                Return False
            End Try
        End Function

        Public Function Save() As Integer
            Return New CLS_DatabaseConnection().Save(ConnectionInfo)
        End Function
    End Class
End Namespace
