' Edits one operation's book document in a form: header text boxes, a grid of detail lines with
' print check marks, and a dialog for each line's long description. On first activation it loads
' the document for OperationInfo, fills the header boxes from row 0 of dtEnc, binds dtDet to the
' grid and sets each check mark from ExcluirDeImpresion. Save and Preview both go through
' grabaValores, which copies the check marks and header boxes back into the tables before calling
' Save. OperationInfo must be set before the form is first activated, because the load reads it.
Imports DevExpress.XtraReports.UI
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.PresentationLayer
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.XtraMessageBox
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UserDesigner
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.PresentationLayer.xSearcherWinForm
Imports System.Data
Imports LORVAVEX.MINETRA.WinForms.Common

Public Class xFEC500012

    ''' <summary>
    ''' Created during the first activation and then shared by every handler. Row 0 of dtEnc holds
    ''' the header, and dtDet holds the detail lines shown in the grid.
    ''' </summary>
    Dim bookDocument As CoreFoundation.eBook.BusinessLayer.CLS_Book_Document
    ''' <summary>
    ''' Check-mark selection over GridView1. Both loops below pass it the position of each dtDet
    ''' row, counted in table order.
    ''' </summary>
    Dim TempGridCheckMarksSelection As WinForms.Common.GridCheckMarksSelection
    Private _operationInfo As CLS_OperacionInfo

#Region "Main form Events"

    ''' <summary>
    ''' Activated fires each time the form regains focus, so bStart limits the load to the first
    ''' activation. While bEnableEvents is False, other guarded handlers ignore input.
    ''' </summary>
    Private Sub xFEC500012_Activated1(sender As System.Object, e As System.EventArgs) Handles Me.Activated

        If (Me.bStart) Then
            Me.bStart = False
            If (Me.bEnableEvents) Then
                Me.bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                Me.Text = My.Resources.AssemblyName
                StatusMinetraXtraStatusBar.FormName = "xFEC5000__12"
                Try
                    ' If OperationInfo was not set, or any step fails, the catch shows the error
                    ' and the form stays open.
                    Dim bookId As Integer = Me.OperationInfo.BookId
                    Dim bookBAL As CoreFoundation.eBOOK.BusinessLayer.CLS_Book = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
                    Dim bookInfo As CLS_BookInfo = bookBAL.GetBook(bookId)
                    bookDocument = New CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(bookInfo)
                    bookDocument.SetNumDocto(Me.OperationInfo.Id)

                    TextEditSerie.Text = OperationInfo.FolioSerie
                    TextEditFecha.Text = OperationInfo.FechaFactura
                    ' Each header box reads row 0 of dtEnc, so an empty header table raises an
                    ' error that the catch reports.
                    TextEditRFC.Text = bookDocument.dtEnc.Rows(0)("RFC")
                    TextEditNombreComercial.Text = bookDocument.dtEnc.Rows(0)("NombreComercial").ToString()
                    TextEditRazonSocial.Text = bookDocument.dtEnc.Rows(0)("RazonSocial").ToString()
                    TextEditSubTotal.Text = bookDocument.dtEnc.Rows(0)("TOT_Importe")
                    TextEditIVA.Text = bookDocument.dtEnc.Rows(0)("IVACalculado")
                    TextEditTotal.Text = bookDocument.dtEnc.Rows(0)("TotalAPagar")

                    ' Created before InitImprimirPartidaCheckbox runs, because that method sets
                    ' marks through this selection.
                    TempGridCheckMarksSelection = New WinForms.Common.GridCheckMarksSelection(GridView1)

                    GridControlDetalles.DataSource = bookDocument.dtDet

                    InitImprimirPartidaCheckbox()

                Catch ex As Exception
                    MessageBox.Show(String.Format("xFEC500012_Activated: {0}", ex.Message))
                Finally
                    Me.SetProgramMessage("")
                    Me.bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try
            End If

        End If
    End Sub

#End Region

#Region "Minetra Common Button Events"

    Private Sub ExitBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExitBarLargeButtonItem.ItemClick
        Me.Close()
    End Sub

    ''' <summary>
    ''' The form closes only after grabaValores succeeds. On an error the form stays open and keeps
    ''' the unsaved edits.
    ''' </summary>
    Private Sub SaveBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarLargeButtonItem.ItemClick
        If (Me.bEnableEvents) Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                grabaValores()
                MessageBox.Show("Información grabada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()

            Catch ex As Exception
                MessageBox.Show(String.Format("SaveBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub PreviewBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PreviewBarLargeButtonItem.ItemClick
        Try
            ' Saving comes first so the preview reads the values just entered. Cancel skips both
            ' the save and the preview.
            If MessageBox.Show("Se grabará la información para que se vea reflejada", "", MessageBoxButtons.OKCancel) = Windows.Forms.DialogResult.OK Then
                Me.grabaValores()
                Dim operacionBal As CLS_OperacionBAL = New CLS_OperacionBAL()
                Dim seriesBal As Satelites.Facturak.BusinessLayer.CLS_SerieBAL = New Satelites.Facturak.BusinessLayer.CLS_SerieBAL()
                Dim tipoComprobanteBal As CLS_TipoComprobanteBAL = New CLS_TipoComprobanteBAL()
                Dim id As String = OperationInfo.Id.ToString()
                Dim serie As String = OperationInfo.FolioSerie
                ' The series found by serie supplies OperationType, which selects the comprobante
                ' type passed to the preview.
                Dim seriesInfo As CLS_SerieInfo = seriesBal.GetSeriesBySerie(serie)
                Dim tipoComprobanteType As CLS_TipoComprobanteInfo = tipoComprobanteBal.GetTipoComprobante(seriesInfo.OperationType)
                Dim operationInfoForPreview As CLS_OperacionInfo = operacionBal.GetOperacion(seriesInfo, id)
                ' The preview copy is dated with the current time and given the comprobante type
                ' before it is shown.
                operationInfoForPreview.InvoiceDate = Now
                operationInfoForPreview.TipoComprobante = tipoComprobanteType
                CLS_FacturaPreview.ShowPreviewSelector(operationInfoForPreview, seriesInfo, tipoComprobanteType)
            Else
                MessageBox.Show("Visualización cancelada.")
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("PreviewBarLargeButtonItem_ItemClick: {0}", ex.Message))
        End Try
    End Sub
#End Region

#Region "Specific events"
    Private Sub EditarButton_Click(sender As System.Object, e As System.EventArgs) Handles SimpleButton1.Click
        Try
            ' The focused row handle is converted to its data source index, so sorting or filtering
            ' the grid does not change which dtDet row is edited. With no focused row the index is
            ' negative, and the catch below reports the error.
            Dim rowIndex As Integer = GridView1.GetDataSourceRowIndex(GridView1.FocusedRowHandle)
            Dim editForm As New xFEC500013
            editForm.MemoEditDescripcionLarga.Text = bookDocument.dtDet.Rows(rowIndex)("DescripcionLarga").ToString().Trim()
            editForm.ShowDialog()

            If (editForm.DialogResult = Windows.Forms.DialogResult.OK) Then
                ' The text is stored only when the dialog returns OK. The change stays in dtDet in
                ' memory until the next save writes it.
                bookDocument.dtDet.Rows(rowIndex)("DescripcionLarga") = editForm.MemoEditDescripcionLarga.Text
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("EditarButtonItem_ItemClick: {0}", ex.Message))
        End Try
    End Sub
#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Exceptions are passed on, so Save and Preview stop and show the error when saving fails.
    ''' </summary>
    Private Sub grabaValores()
        Try
            ' Check marks are copied first. GrabaValoresImprimirPartida shows its own errors and
            ' does not rethrow them, so the header values are still written and saved.
            GrabaValoresImprimirPartida()
            bookDocument.dtEnc.Rows(0)("NombreComercial") = TextEditNombreComercial.Text
            bookDocument.dtEnc.Rows(0)("RazonSocial") = TextEditRazonSocial.Text
            ' The totals are copied from the text boxes as text into the dtEnc columns. An error
            ' here propagates to the Save or Preview handler.
            bookDocument.dtEnc.Rows(0)("TOT_Importe") = TextEditSubTotal.Text
            bookDocument.dtEnc.Rows(0)("IVACalculado") = TextEditIVA.Text
            bookDocument.dtEnc.Rows(0)("TotalAPagar") = TextEditTotal.Text
            bookDocument.Save()
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Maps ExcluirDeImpresion to check marks: 0 means checked (print), and any other value means
    ''' unchecked. For example, rows holding 0, 1, 0 leave positions 0 and 2 checked and position 1
    ''' unchecked.
    ''' </summary>
    Private Sub InitImprimirPartidaCheckbox()
        Try
            Dim i As Integer = 0
            For Each row As DataRow In bookDocument.dtDet.Rows
                If (row("ExcluirDeImpresion") = 0) Then
                    TempGridCheckMarksSelection.SelectRow(i, True)
                Else
                    TempGridCheckMarksSelection.SelectRow(i, False)
                End If
                i = i + 1
            Next

        Catch ex As Exception
            ' An error is only reported. The load then continues, and some marks may be left
            ' unset.
            MessageBox.Show(String.Format("ImprimirPartidaCheckbox: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' The inverse of InitImprimirPartidaCheckbox: a checked position writes 0 and an unchecked one
    ''' writes 1. For example, marks checked, unchecked, checked store 0, 1, 0.
    ''' </summary>
    Private Sub GrabaValoresImprimirPartida()
        Try
            Dim i As Integer = 0
            For Each row As DataRow In bookDocument.dtDet.Rows
                If (TempGridCheckMarksSelection.IsRowSelected(i) = True) Then
                    row("ExcluirDeImpresion") = 0
                Else
                    row("ExcluirDeImpresion") = 1
                End If
                i = i + 1
            Next

        Catch ex As Exception
            ' An error is reported here and not rethrown, so grabaValores still goes on to save.
            MessageBox.Show(String.Format("GrabaValoresImprimirPartida: {0}", ex.Message))
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Set by the code that opens the form. The first activation reads BookId and Id from it, and
    ''' Preview reads Id and FolioSerie.
    ''' </summary>
    Public Property OperationInfo As CLS_OperacionInfo
        Get
            Return _operationInfo
        End Get
        Set(value As CLS_OperacionInfo)
            _operationInfo = value
        End Set
    End Property
End Class
