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
        Public ReadOnly ServerTextEdit As New DevExpress.XtraEditors.TextEdit With {.Dock = DockStyle.Fill}
        Public ReadOnly DatabaseTextEdit As New DevExpress.XtraEditors.TextEdit With {.Dock = DockStyle.Fill}
        Public ReadOnly UserNameTextEdit As New DevExpress.XtraEditors.TextEdit With {.Dock = DockStyle.Fill}
        Public ReadOnly PasswordTextEdit As New DevExpress.XtraEditors.TextEdit With {.Dock = DockStyle.Fill}

        Public Sub New()
            PasswordTextEdit.Properties.UseSystemPasswordChar = True
            GeneralGroup.Controls.Add(Program)
            For Each p In {Tuple.Create("Servidor:", CType(ServerTextEdit, Control)), Tuple.Create("Base de datos:", CType(DatabaseTextEdit, Control)), Tuple.Create("Usuario:", CType(UserNameTextEdit, Control)), Tuple.Create("Contraseña:", CType(PasswordTextEdit, Control))}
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
                m_Info.Server = ServerTextEdit.Text.Trim()
                m_Info.Database = DatabaseTextEdit.Text.Trim()
                m_Info.UserName = UserNameTextEdit.Text.Trim()
                m_Info.Password = PasswordTextEdit.Text
                Return m_Info
            End Get
            Set(value As CLS_DatabaseConnectionInfo)
                m_Info = If(value, New CLS_DatabaseConnectionInfo)
                ServerTextEdit.Text = m_Info.Server
                DatabaseTextEdit.Text = m_Info.Database
                UserNameTextEdit.Text = m_Info.UserName
                PasswordTextEdit.Text = m_Info.Password
                Program.Text = m_Info.ProgramName & " / " & m_Info.ProgramSectionName
            End Set
        End Property

        Public ReadOnly Property DataIsValid As Boolean
            Get
                Return ServerTextEdit.Text.Trim() <> "" AndAlso DatabaseTextEdit.Text.Trim() <> ""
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
