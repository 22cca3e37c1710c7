' Stands in for the maker's framework control LORVAVEX.MINETRA.WinForms.ABCP.Controls.BasicCreateSuperUserUserControl:
' the user's data, checked and saved as a row of USUARIOS in the password database (CONFIG.PassConnectionString).
Imports DevExpress.XtraEditors

Namespace LORVAVEX.MINETRA.WinForms.ABCP.Controls
    Public Class BasicCreateSuperUserUserControl
        Inherits XtraUserControl

        Public InitialsTextEdit, NameTextEdit, UserNameTextEdit, PasswordTextEdit, EmailTextEdit, TelefonoTextEdit As TextEdit
        Public Property License As String

        Public Sub New()
            Dim y = 0
            For Each t In {"Iniciales", "Nombre", "Usuario", "Contraseña", "Correo", "Teléfono"}
                Dim e As New TextEdit With {.Left = 110, .Top = y, .Width = 190, .Name = t}
                Controls.Add(New Label With {.Text = t, .Top = y + 3, .Width = 100})
                Controls.Add(e)
                y += 28
            Next
            InitialsTextEdit = CType(Controls(1), TextEdit) : NameTextEdit = CType(Controls(3), TextEdit) : UserNameTextEdit = CType(Controls(5), TextEdit)
            PasswordTextEdit = CType(Controls(7), TextEdit) : EmailTextEdit = CType(Controls(9), TextEdit) : TelefonoTextEdit = CType(Controls(11), TextEdit)
        End Sub

        ''' <summary>Initials, name, login and password are required; a missing one is told and focused.</summary>
        Public Function ControlConfigurationIsValid() As Boolean
            For Each e In {InitialsTextEdit, NameTextEdit, UserNameTextEdit, PasswordTextEdit}
                If e.Text.Trim() = "" Then
                    MessageBox.Show(String.Format("Capture el campo {0}.", e.Name), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    e.Focus()
                    Return False
                End If
            Next
            Return True
        End Function

        Public Sub CreateUser()
            Using cn As New System.Data.SqlClient.SqlConnection(LORVAVEX.PROCNASA.GLOBAL.CONFIG.PassConnectionString), cmd = cn.CreateCommand()
                cn.Open()
                cmd.CommandText = "insert into USUARIOS (CVE_ENC, LOGIN, PASSWORD, NOMBRE, INICPW, EMAIL, GROUPID) select isnull(max(CVE_ENC), 0) + 1, @p0, @p1, @p2, @p3, @p4, 0 from USUARIOS"
                For Each e In {UserNameTextEdit, PasswordTextEdit, NameTextEdit, InitialsTextEdit, EmailTextEdit}
                    cmd.Parameters.AddWithValue("@p" & cmd.Parameters.Count, e.Text.Trim())
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Sub
    End Class
End Namespace
