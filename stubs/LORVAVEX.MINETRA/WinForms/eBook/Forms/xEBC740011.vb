' Stands in for the maker's framework form LORVAVEX.MINETRA.WinForms.eBook.Forms.xEBC740011: edits a program's database connection
' (server, database, user, password, type) and stores it (CLS_DatabaseConnection) on Aceptar; Probar checks it reaches the server.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.WinForms.eBook.Forms
    Public Class xEBC740011
        Inherits Form

        Private ReadOnly GeneralGroup As New GroupBox With {.Text = "Información general", .Dock = DockStyle.Top, .Height = 80}
        Private ReadOnly ProgramBox As New TextBox With {.ReadOnly = True, .Width = 260}
        Private ReadOnly SectionBox As New TextBox With {.ReadOnly = True, .Width = 260}
        Private ReadOnly TypeBox As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 260}
        Private ReadOnly ServerBox As New TextBox With {.Width = 260}
        Private ReadOnly DatabaseBox As New TextBox With {.Width = 260}
        Private ReadOnly UserBox As New TextBox With {.Width = 260}
        Private ReadOnly PasswordBox As New TextBox With {.Width = 260, .UseSystemPasswordChar = True}
        Public Property ConnectionInfo As CLS_DatabaseConnectionInfo
        Public Property ConnectionString As String = ""

        Public Sub New()
            Text = "Conexión a base de datos" : Size = New Size(460, 340) : StartPosition = FormStartPosition.CenterParent
            GeneralGroup.Controls.Add(Grid({"Programa", "Sección"}, {ProgramBox, SectionBox}))
            TypeBox.Items.AddRange([Enum].GetNames(GetType(CLS_DatabaseConnectionInfo.eDatabaseType)))
            Dim fields = Grid({"Tipo", "Servidor", "Base de datos", "Usuario", "Contraseña"}, {TypeBox, ServerBox, DatabaseBox, UserBox, PasswordBox})
            Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 36}
            Dim cancel As New Button With {.Text = "Cancelar", .DialogResult = DialogResult.Cancel}
            Dim ok As New Button With {.Text = "Aceptar"}
            Dim test As New Button With {.Text = "Probar"}
            AddHandler ok.Click, AddressOf Accept
            AddHandler test.Click, AddressOf TestConnection
            buttons.Controls.AddRange({cancel, ok, test})
            Controls.Add(fields) : Controls.Add(GeneralGroup) : Controls.Add(buttons)
            CancelButton = cancel
            AddHandler Load, AddressOf FillFields
        End Sub

        ''' <summary>Whether the program and section of the connection are shown.</summary>
        Public Property ShowGeneralInfoGroup As Boolean
            Get
                Return GeneralGroup.Visible
            End Get
            Set(value As Boolean)
                GeneralGroup.Visible = value
            End Set
        End Property

        Private Shared Function Grid(labels As String(), boxes As Control()) As TableLayoutPanel
            Dim t As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2}
            For i = 0 To labels.Length - 1
                t.Controls.Add(New Label With {.Text = labels(i), .AutoSize = True})
                t.Controls.Add(boxes(i))
            Next
            Return t
        End Function

        Private Sub FillFields(sender As Object, e As EventArgs)
            If ConnectionInfo Is Nothing Then ConnectionInfo = New CLS_DatabaseConnectionInfo
            ProgramBox.Text = ConnectionInfo.ProgramName
            SectionBox.Text = ConnectionInfo.ProgramSectionName
            TypeBox.SelectedItem = ConnectionInfo.DatabaseType.ToString()
            ServerBox.Text = ConnectionInfo.Server
            DatabaseBox.Text = ConnectionInfo.Database
            UserBox.Text = ConnectionInfo.UserName
            PasswordBox.Text = ConnectionInfo.Password
        End Sub

        Private Sub ReadFields()
            If TypeBox.SelectedItem IsNot Nothing Then ConnectionInfo.DatabaseType = CType([Enum].Parse(GetType(CLS_DatabaseConnectionInfo.eDatabaseType), CStr(TypeBox.SelectedItem)), CLS_DatabaseConnectionInfo.eDatabaseType)
            ConnectionInfo.Server = ServerBox.Text.Trim()
            ConnectionInfo.Database = DatabaseBox.Text.Trim()
            ConnectionInfo.UserName = UserBox.Text.Trim()
            ConnectionInfo.Password = PasswordBox.Text
        End Sub

        Private Sub TestConnection(sender As Object, e As EventArgs)
            ReadFields()
            If LORVAVEX.PROCNASA.DataAccess.SqlHelper.VerifyDatabaseConnection(CLS_DatabaseConnection.GetConnectionString(ConnectionInfo)) Then
                MessageBox.Show("Conexión correcta.", Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("No fue posible conectarse con la base de datos.", Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Sub

        Private Sub Accept(sender As Object, e As EventArgs)
            ReadFields()
            Call New CLS_DatabaseConnection With {.ConnectionString = ConnectionString}.Save(ConnectionInfo)
            DialogResult = DialogResult.OK
        End Sub
    End Class
End Namespace
