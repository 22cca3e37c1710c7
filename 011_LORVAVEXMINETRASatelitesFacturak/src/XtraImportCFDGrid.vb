''' <summary>
''' Exposes a grid of validated CFD files whose validation columns can be shown or hidden together,
''' re-raises the grid view's data-source and row-count changes as one DataSourceChanged event, and
''' prints the focused row on its own.
''' </summary>
Public Class XtraImportCFDGrid

    Public Event DataSourceChanged(ByVal sender As Object, ByVal e As EventArgs)

    Public Property ShowValidationColums() As Boolean
        Get
            Return CFDStructGridColumn.Visible
        End Get
        Set(value As Boolean)
            CFDStructGridColumn.Visible = value
            OriginalStringGridColumn.Visible = value
            CertificateGridColumn.Visible = value
            FoliosGridColumn.Visible = value
            DigitalSealGridColumn.Visible = value
            BasicContentGridColumn.Visible = value
            GridColumnIsValid.Visible = value
        End Set
    End Property

    Public Sub ValidatedFilesGridControl_DataSourceChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ValidateFilesGridView.DataSourceChanged
        ' Row-count changes raise this same event, so subscribers refresh on either change.
        RaiseEvent DataSourceChanged(sender, e)
    End Sub

    Public Sub ValidateFilesGridView_RowCountChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ValidateFilesGridView.RowCountChanged
        RaiseEvent DataSourceChanged(sender, e)
    End Sub

    Public Sub PrintRowValidation()
        If ValidatedFilesGridControl.DataSource IsNot Nothing Then
            Dim dtValidations As DataTable = CType(ValidatedFilesGridControl.DataSource, DataTable)
            If dtValidations IsNot Nothing Then
                If dtValidations.Rows.Count > 0 Then
                    If ValidateFilesGridView.GetFocusedRow IsNot Nothing Then
                        ' Clone copies the columns without rows, so ImportRow yields a one-row
                        ' table with the source's schema.
                        Dim dtPrint As DataTable = dtValidations.Clone()
                        Dim dr As DataRow = ValidateFilesGridView.GetFocusedDataRow
                        dtPrint.ImportRow(dr)
                        VGridControl1.DataSource = dtPrint
                        VGridControl1.ShowPrintPreview()
                    End If
                End If
            End If
        End If
    End Sub

End Class
