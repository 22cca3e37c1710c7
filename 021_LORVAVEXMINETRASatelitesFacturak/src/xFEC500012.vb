''' <summary>
''' Loads one invoice document on the form's first activation, shows its header fields and a detail
''' grid whose checkmarks choose which lines are printed, and lets the user edit a line's long
''' description, save, or save and preview. The form-level bookDocument and checkmark selection are
''' created in the Activated handler, and the save, preview and edit handlers all depend on them. On
''' save, the checkmarks and header text boxes are written back into the document's header and
''' detail tables before bookDocument.Save is called. The bEnableEvents flag keeps the load and save
''' handlers from running again while one is still in progress.
''' </summary>
Public Class xFEC500012

	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub

	''' <summary>
	''' objeto de libro
	''' </summary>
	''' <remarks></remarks>
	Dim bookDocument As CoreFoundation.eBook.BusinessLayer.CLS_Book_Document
	''' <summary>
	''' Checkmark column bound to GridView1, addressed by row position; position i is treated as row
	''' i of bookDocument.dtDet.
	''' </summary>
	Dim TempGridCheckMarksSelection As WinForms.Common.GridCheckMarksSelection
	Private _operationInfo As CLS_OperacionInfo
	Public Property OperationInfo() As CLS_OperacionInfo
		Get
			Return _operationInfo
		End Get
		Set(ByVal value As CLS_OperacionInfo)
			_operationInfo = value
		End Set
	End Property

	Private Sub xFEC500012_Activated1(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
		' bStart limits the load to the first activation, so returning from the edit dialog does
		' not reload the data and discard edits.
		If Me.bStart Then
			Me.bStart = False
			If Me.bEnableEvents Then
				Me.bEnableEvents = False
				Me.Cursor = Cursors.WaitCursor
				Me.Text = My.Resources.AssemblyName
				Me.StatusMinetraXtraStatusBar.FormName = "xFEC5000__12"
				Try

					Dim lBookId As Integer = OperationInfo.BookId
					Dim oBook As CoreFoundation.eBook.EntityObjects.CLS_BookInfo
					oBook = (New CoreFoundation.eBOOK.BusinessLayer.CLS_Book).GetBook(lBookId)
					bookDocument = New CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(oBook)
					' The header and detail tables are read only after the document number is set;
					' header values come from row 0 of dtEnc.
					bookDocument.SetNumDocto(OperationInfo.Id)
					TextEditSerie.Text = OperationInfo.FolioSerie
					TextEditFecha.Text = OperationInfo.FechaFactura
					TextEditRFC.Text = bookDocument.dtEnc.Rows(0)("RFC")
					TextEditNombreComercial.Text = bookDocument.dtEnc.Rows(0)("NombreComercial").ToString()
					TextEditRazonSocial.Text = bookDocument.dtEnc.Rows(0)("RazonSocial").ToString()
					TextEditSubTotal.Text = bookDocument.dtEnc.Rows(0)("TOT_Importe")
					TextEditIVA.Text = bookDocument.dtEnc.Rows(0)("IVACalculado")
					TextEditTotal.Text = bookDocument.dtEnc.Rows(0)("TotalAPagar")

					' Created before InitImprimirPartidaCheckbox runs, because that method sets
					' marks through this object.
					TempGridCheckMarksSelection = New WinForms.Common.GridCheckMarksSelection(GridView1)
					GridControlDetalles.DataSource = bookDocument.dtDet

					InitImprimirPartidaCheckbox()

				Catch ex As Exception
					MessageBox.Show(String.Format("xFEC500012_Activated: {0}", ex.Message))
				Finally
					' Runs even after a failure, so the flag is cleared and the form's handlers
					' work again.
					Me.SetProgramMessage("")
					Me.bEnableEvents = True
					Me.Cursor = Cursors.Default
				End Try
			End If
		End If
	End Sub

	Private Sub ExitBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExitBarLargeButtonItem.ItemClick
		Me.Close()
	End Sub

	Private Sub SaveBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarLargeButtonItem.ItemClick
		If Me.bEnableEvents Then
			Me.bEnableEvents = False
			Me.Cursor = Cursors.WaitCursor
			Try
				grabaValores()
				MessageBox.Show("Información grabada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
				' The form closes only when the save succeeds; if grabaValores throws, it stays
				' open with the edits intact.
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

	Private Sub PreviewBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PreviewBarLargeButtonItem.ItemClick
		Try
			' A preview needs the data saved first; choosing Cancel saves nothing and shows no
			' preview.
			Dim msgResult = MessageBox.Show("Se grabará la información para que se vea reflejada", "", MessageBoxButtons.OKCancel)
			If msgResult = DialogResult.OK Then
				grabaValores()

				Dim operationBAL = New BusinessLayer.CLS_OperacionBAL()
				Dim serieBAL = New BusinessLayer.CLS_SerieBAL()
				Dim tipoComprobanteBAL = New CLS_TipoComprobanteBAL()
				Dim IdDoc As String = OperationInfo.Id
				Dim SerieFactura As String = OperationInfo.FolioSerie
				' The series determines the operation type, which selects the voucher type; the
				' operation is then read again from the saved data and stamped with the current
				' time for the preview.
				Dim serieInfo As CLS_SerieInfo = serieBAL.GetSeriesBySerie(SerieFactura)
				Dim tipoComprobante As CLS_TipoComprobanteInfo = tipoComprobanteBAL.GetTipoComprobante(serieInfo.OperationType)
				Dim previewOperationInfo As CLS_OperacionInfo = operationBAL.GetOperacion(serieInfo, IdDoc)
				previewOperationInfo.InvoiceDate = Now
				previewOperationInfo.TipoComprobante = tipoComprobante

				CLS_FacturaPreview.ShowPreviewSelector(previewOperationInfo, serieInfo, tipoComprobante)

			Else
				MessageBox.Show("Visualización cancelada.")
			End If
		Catch ex As Exception
			MessageBox.Show(String.Format("PreviewBarLargeButtonItem_ItemClick: {0}", ex.Message))
		End Try
	End Sub

	Private Sub EditarButton_Click(sender As System.Object, e As System.EventArgs) Handles SimpleButton1.Click
		Try
			' Converting the focused row handle to a data-source index keeps the edit on the
			' correct dtDet row when the grid is sorted or filtered.
			Dim IndiceRenglon As Integer = GridView1.GetDataSourceRowIndex(GridView1.FocusedRowHandle)

			Dim editarFacturaForm = New xFEC500013()
			editarFacturaForm.MemoEditDescripcionLarga.Text = bookDocument.dtDet.Rows(IndiceRenglon).Item("DescripcionLarga").ToString().Trim()
			editarFacturaForm.ShowDialog()
			' Only OK writes the text back, and only into the in-memory table; it is persisted on
			' the next save or preview.
			If editarFacturaForm.DialogResult = DialogResult.OK Then
				bookDocument.dtDet.Rows(IndiceRenglon).Item("DescripcionLarga") = editarFacturaForm.MemoEditDescripcionLarga.Text
			End If
		Catch ex As Exception
			MessageBox.Show(String.Format("EditarButtonItem_ItemClick: {0}", ex.Message))
		End Try
	End Sub

    Private Sub grabaValores()
        Try
            ' Copies the checkmarks into ExcluirDeImpresion first, so the single Save call stores
            ' them together with the header values.
            GrabaValoresImprimirPartida()
            bookDocument.dtEnc.Rows(0)("NombreComercial") = TextEditNombreComercial.Text
            bookDocument.dtEnc.Rows(0)("RazonSocial") = TextEditRazonSocial.Text
            bookDocument.dtEnc.Rows(0)("TOT_Importe") = TextEditSubTotal.Text
            bookDocument.dtEnc.Rows(0)("IVACalculado") = TextEditIVA.Text
            bookDocument.dtEnc.Rows(0)("TotalAPagar") = TextEditTotal.Text
            bookDocument.Save()

        Catch ex As Exception
            ' Passes the error to the calling handler, which reports it, so the save form is not
            ' closed.
            Throw
        End Try
    End Sub

    Private Sub InitImprimirPartidaCheckbox()
        Try
            Dim i1 As Integer = 0
            For Each lrenglon As DataRow In bookDocument.dtDet.Rows

                ' A value of 0 means the line prints and gets checked; for values 0, 1, 0, rows 0
                ' and 2 are checked.
                If lrenglon("ExcluirDeImpresion") = 0 Then
                    TempGridCheckMarksSelection.SelectRow(i1, True)
                Else
                    TempGridCheckMarksSelection.SelectRow(i1, False)
                End If
                i1 = i1 + 1


            Next

        Catch ex As Exception
            MessageBox.Show(String.Format("ImprimirPartidaCheckbox: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Reverses InitImprimirPartidaCheckbox: checked becomes 0 and unchecked becomes 1. Errors are
    ''' shown here and not rethrown, so grabaValores still writes the header and saves.
    ''' </summary>
    Private Sub GrabaValoresImprimirPartida()
        Try
            Dim i1 As Integer = 0
            For Each lrenglon As DataRow In bookDocument.dtDet.Rows
                If TempGridCheckMarksSelection.IsRowSelected(i1) Then
                    lrenglon("ExcluirDeImpresion") = 0
                Else
                    lrenglon("ExcluirDeImpresion") = 1
                End If
                i1 = i1 + 1
            Next
        Catch ex As Exception
            MessageBox.Show(String.Format("GrabaValoresImprimirPartida: {0}", ex.Message))
        End Try
    End Sub

End Class
