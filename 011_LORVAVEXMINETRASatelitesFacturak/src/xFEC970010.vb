' Edits one DataRow that the caller supplies through EditingRow. On load, four columns are copied
' into text editors. On save, the two required fields are checked, the editor values are written
' back into the same row, DialogResult is set to OK and the form closes. Any exception raised
' along the way is shown in a message box rather than passed to the caller.
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.Data
Imports LORVAVEX.MINETRA.WinForms
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraReports
Imports DevExpress.XtraBars

Public Class xFEC970010
    ''' <summary>
    ''' The row is changed in place; nothing here writes to a database.
    ''' </summary>
    Public Property EditingRow As DataRow

    Private Sub xFEC970010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' When no row is set, the editors keep their designer values.
            If EditingRow IsNot Nothing Then
                VersionTextEdit.Text = EditingRow("Version").ToString
                TipoProcesoTextEdit.Text = EditingRow("TipoProceso").ToString
                TipoComiteTextEdit.Text = EditingRow("TipoComite").ToString
                IdContabilidadTextEdit.Text = EditingRow("IdContabilidad").ToString
            End If

            FormNameBarStaticItem.Caption = Me.Name
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Infomación", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub SaveBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        Try
            If FormIsValid() Then
                EditingRow("Version") = VersionTextEdit.Text
                EditingRow("TipoProceso") = TipoProcesoTextEdit.Text
                EditingRow("TipoComite") = TipoComiteTextEdit.Text
                ' A blank entry is stored as DBNull.Value rather than an empty string.
                If Not String.IsNullOrEmpty(IdContabilidadTextEdit.Text) Then
                    EditingRow("IdContabilidad") = IdContabilidadTextEdit.Text
                Else
                    EditingRow("IdContabilidad") = DBNull.Value
                End If
                DialogResult = DialogResult.OK
                Close()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Version is checked before TipoProceso. The first empty field gets focus and its message is
    ''' thrown for the Save handler to display, so the method never returns False.
    ''' </summary>
    Private Function FormIsValid() As Boolean
        Try
            If String.IsNullOrEmpty(VersionTextEdit.Text) Then
                VersionTextEdit.Focus()
                Throw New Exception("El campo Version es obligatorio.")
            End If
            If String.IsNullOrEmpty(TipoProcesoTextEdit.Text) Then
                TipoProcesoTextEdit.Focus()
                Throw New Exception("El campo Tipo Proceso es obligatorio.")
            End If
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Function


End Class
