' When the delete check box in a document row is ticked, this asks for confirmation, removes that
' row and subtracts its paid amount from the payment total, but never lets the last remaining
' document be removed.
Imports System.Data.SqlClient

Imports LORVAVEX.MINETRA
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Imports DevExpress.XtraBars   ' Ribbon
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid


Partial Public Class xFEC1120010gsm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Delete"

    Private Sub DeleteRepositoryItemCheckEdit_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles DeleteRepositoryItemCheckEdit.CheckedChanged

        Dim Misrow As Integer = DocumentosGridView.FocusedRowHandle
        Dim MontoPagado As Double
        Dim MontoActual As Double

        ' Unticking does nothing, so only a tick starts a deletion.
        If Not CType(sender, DevExpress.XtraEditors.CheckEdit).Checked Then Exit Sub

        ' With one row or fewer, deletion is refused so that at least one document stays for the
        ' payment.
        If DocumentosGridView.RowCount > 1 Then

            ' Pregunta si se desea continuar
            If DialogResult.Yes = MessageBox.Show(String.Format("¿Desea eliminar el comprobante con Folio [{0}]?", _
                                                      DocumentosGridView.GetRowCellValue(Misrow, "Folio").ToString()), _
                                                      "Comprobante", MessageBoxButtons.YesNo, MessageBoxIcon.Question) Then

                ' The amount is read before DeleteRow, while the row handle still refers to this
                ' row.
                MontoPagado = DocumentosGridView.GetRowCellValue(Misrow, "ImpPagado")
                ' The total text is converted to a number, for example 1500 minus 400 paid gives
                ' 1100.
                MontoActual = MontoSpinEdit.Text - MontoPagado
                DocumentosGridView.DeleteRow(Misrow)
                MontoSpinEdit.Text = MontoActual.ToString

            End If
        Else
            MessageBox.Show("Es necesario que almenos exista un comprobante para realizar un pago", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

#End Region

End Class
