' Shows imported documents in a grid, switches its validation-result columns on or off together,
' and re-raises the grid view's data-source and row-count changes as one DataSourceChanged event.
' Printing copies just the focused row into VGridControl1 and opens its print preview.
Option Strict On
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.Satelites.Core.BusLog.eFacturas
Imports LORVAVEX.MINETRA.Satelites.Core.Common

Public Class XtraImportCFDGrid
    Public Event DataSourceChanged(sender As Object, e As EventArgs)

    ''' <summary>
    ''' The getter reads only CFDStructGridColumn, so it matches the setter's value while no other
    ''' code changes that column on its own.
    ''' </summary>
    Public Property ShowValidationColums As Boolean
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

    Public Sub ValidatedFilesGridControl_DataSourceChanged(sender As Object, e As EventArgs) Handles ValidateFilesGridView.DataSourceChanged
        RaiseEvent DataSourceChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Row-count changes are reported through the same event as data-source changes, so listeners
    ''' cannot tell the two apart.
    ''' </summary>
    Public Sub ValidateFilesGridView_RowCountChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ValidateFilesGridView.RowCountChanged
        RaiseEvent DataSourceChanged(sender, e)
    End Sub

    Public Sub PrintRowValidation()
        If (ValidatedFilesGridControl.DataSource IsNot Nothing) Then
            Dim dtSource As DataTable, dtNew As DataTable
            dtSource = CType(ValidatedFilesGridControl.DataSource, DataTable)
            If (dtSource IsNot Nothing) Then
                If (dtSource.Rows.Count > 0) Then
                    If (ValidateFilesGridView.GetFocusedRow IsNot Nothing) Then
                        ' Clone copies the columns but no rows, so after ImportRow the preview
                        ' holds exactly one record.
                        dtNew = dtSource.Clone
                        dtNew.ImportRow(ValidateFilesGridView.GetFocusedDataRow)
                        VGridControl1.DataSource = dtNew
                        VGridControl1.ShowPrintPreview
                    End If
                End If
            End If
        End If
    End Sub
End Class
