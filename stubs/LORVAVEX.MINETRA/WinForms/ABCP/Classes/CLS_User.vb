' Stands in for the maker's framework class LORVAVEX.MINETRA.WinForms.ABCP.Classes.CLS_User: the login dialog, which checks
' the user and password against the password database (PROCNASA CLS_USUARIO, table USUARIOS).
Imports LORVAVEX.PROCNASA.Classes

Namespace LORVAVEX.MINETRA.WinForms.ABCP.Classes
    Public Class CLS_User
        ''' <summary>Shows the login dialog until a user of the password database logs in (True, usuario set) or the user cancels (False).</summary>
        Public Function Login(ByRef usuario As CLS_USUARIO, owner As IWin32Window, Optional option1 As Boolean = False, Optional option2 As Object = Nothing, Optional initialLogin As String = "") As Boolean
            Using f As New LoginForm(Me)
                f.LoginTextBox.Text = initialLogin
                If f.ShowDialog(owner) <> DialogResult.OK Then Return False
                usuario = f.User
                Return True
            End Using
        End Function

        ''' <summary>The user of this login when the password matches; Nothing otherwise.</summary>
        Public Function Validate(login As String, password As String) As CLS_USUARIO
            If String.IsNullOrEmpty(login) OrElse Not CLS_USUARIO.ExistUsuario_(login, password) Then Return Nothing
            Return CLS_USUARIO.GetUsuaurioByLogin_(login)
        End Function

        Friend Class LoginForm
            Inherits Form

            Friend ReadOnly LoginTextBox As New TextBox With {.Left = 100, .Top = 15, .Width = 180}
            Friend ReadOnly PasswordTextBox As New TextBox With {.Left = 100, .Top = 45, .Width = 180, .UseSystemPasswordChar = True}
            Friend ReadOnly MessageLabel As New Label With {.Left = 10, .Top = 75, .Width = 280, .ForeColor = Color.Firebrick}
            Friend WithEvents AcceptButton1 As New Button With {.Text = "Aceptar", .Left = 120, .Top = 100}
            Private ReadOnly Owner1 As CLS_User
            Friend User As CLS_USUARIO

            Public Sub New(owner As CLS_User)
                Owner1 = owner
                Text = "Inicio de sesión"
                FormBorderStyle = FormBorderStyle.FixedDialog
                StartPosition = FormStartPosition.CenterParent
                ClientSize = New Size(300, 135)
                Dim cancel As New Button With {.Text = "Cancelar", .Left = 205, .Top = 100, .DialogResult = DialogResult.Cancel}
                Controls.AddRange(New Control() {New Label With {.Text = "Usuario:", .Left = 10, .Top = 18}, LoginTextBox,
                                  New Label With {.Text = "Contraseña:", .Left = 10, .Top = 48}, PasswordTextBox, MessageLabel, AcceptButton1, cancel})
                AcceptButton = AcceptButton1
                CancelButton = cancel
            End Sub

            Private Sub AcceptButton1_Click(sender As Object, e As EventArgs) Handles AcceptButton1.Click
                Try
                    User = Owner1.Validate(LoginTextBox.Text.Trim(), PasswordTextBox.Text)
                Catch ex As Exception
                    MessageLabel.Text = ex.Message
                    Return
                End Try
                If User Is Nothing Then
                    MessageLabel.Text = "Usuario o contraseña incorrectos."
                    PasswordTextBox.SelectAll()
                    PasswordTextBox.Focus()
                    Return
                End If
                DialogResult = DialogResult.OK
            End Sub
        End Class
    End Class
End Namespace
