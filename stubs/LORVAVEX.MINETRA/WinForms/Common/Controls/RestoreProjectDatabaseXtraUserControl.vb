' Stands in for the maker's framework control LORVAVEX.MINETRA.WinForms.Common.Controls.RestoreProjectDatabaseXtraUserControl:
' a project's server and its three databases, each restored from a backup file.
Imports DevExpress.XtraEditors

Namespace LORVAVEX.MINETRA.WinForms.Common.Controls
    Public Class RestoreProjectDatabaseXtraUserControl
        Inherits XtraUserControl

        Public ServerTextEdit, UserNameTextEdit, PasswordTextEdit, PassDatabaseNameTextEdit, PassBackupTextEdit,
            EstuderDatabaseNameTextEdit, EstuderBackupTextEdit, eBookDatabaseNameTextEdit, eBookBackupTextEdit As TextEdit

        Public Sub New()
            Dim edits As New List(Of TextEdit)
            Dim y = 0
            For Each t In {"Servidor", "Usuario", "Contraseña", "BD passwords", "Respaldo passwords", "BD estuder", "Respaldo estuder", "BD eBook", "Respaldo eBook"}
                Controls.Add(New Label With {.Text = t, .Top = y + 3, .Width = 130})
                edits.Add(New TextEdit With {.Left = 140, .Top = y, .Width = 400, .Name = t})
                Controls.Add(edits.Last())
                y += 24
            Next
            ServerTextEdit = edits(0) : UserNameTextEdit = edits(1) : PasswordTextEdit = edits(2)
            PassDatabaseNameTextEdit = edits(3) : PassBackupTextEdit = edits(4) : EstuderDatabaseNameTextEdit = edits(5)
            EstuderBackupTextEdit = edits(6) : eBookDatabaseNameTextEdit = edits(7) : eBookBackupTextEdit = edits(8)
        End Sub

        ''' <summary>Restores each database from its backup file on the server; a failure is told and gives False.</summary>
        Public Function RestoreProjectDatabases() As Boolean
            Try
                Dim cs = LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(ServerTextEdit.Text.Trim(), UserNameTextEdit.Text.Trim(), PasswordTextEdit.Text.Trim(), "master")
                Using cn As New System.Data.SqlClient.SqlConnection(cs)
                    cn.Open()
                    For Each pair In {({PassDatabaseNameTextEdit, PassBackupTextEdit}), ({EstuderDatabaseNameTextEdit, EstuderBackupTextEdit}), ({eBookDatabaseNameTextEdit, eBookBackupTextEdit})}
                        Using cmd As New System.Data.SqlClient.SqlCommand("restore database @p0 from disk = @p1 with replace", cn) With {.CommandTimeout = 0}
                            cmd.Parameters.AddWithValue("@p0", pair(0).Text.Trim())
                            cmd.Parameters.AddWithValue("@p1", pair(1).Text.Trim())
                            cmd.ExecuteNonQuery()
                        End Using
                    Next
                End Using
                Return True
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End Try
        End Function
    End Class
End Namespace
