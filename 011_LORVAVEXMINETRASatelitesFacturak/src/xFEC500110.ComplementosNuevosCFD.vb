' Ribbon button handlers for a grid of pre-invoices. Most of them accept exactly one checked row
' in TempGridCheckMarksSelection. From that row they read "num_doc" and "serie", look up the
' series and, where needed, the voucher type and the stored operation, and then open a modal
' editor for a complement or for related documents. The delete handler is the only one that
' accepts several checked rows; it deletes each one with a progress bar. Shared form state runs
' through all of them: the checkmark selection is cleared on most exits, InitData reloads the grid
' after dialogs that change data, and two handlers use bEnableEvents as a re-entry guard.
' cargaVariableGlobales fills MesProceso and AnioProceso from project variables, falling back to
' the current date.
Imports DevExpress.DXperience
Imports DevExpress.XtraLayout.Utils
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eFoliador.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eFoliador.EntityObjects
Imports System.Security.Cryptography
Imports System.ServiceModel
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports CFD331
Imports System.Web.Services.Protocols
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports CFDLib.v4.CFDIv40Security.CFDI.Operations


Partial Public Class xFEC500110
	Inherits eBookGeneralRibbonForm

#Region "- Complementos Nuevos CFD -"

	''' <summary>
	''' Opens the used-vehicle complement editor for the one checked pre-invoice. While
	''' bEnableEvents is False, clicks are ignored. The flag is cleared for the duration of the
	''' handler so that a second click arriving while the work runs does nothing. The Finally block
	''' restores it.
	''' </summary>
	Private Sub AutosUsadosBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AutosUsadosBarButtonItem.ItemClick

		' Any other handler that clears bEnableEvents and fails to restore it would make this
		' button stop responding.
		If Me.bEnableEvents Then

			' Set before the Try so that the Finally block always resets the flag. The Exit Sub
			' statements inside the Try still run the Finally, so the flag, the cursor and the
			' selection are also restored on early exits.
			Me.bEnableEvents = False
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

			Try

				' Enforces a single-row selection. With 0 rows only a message is shown. With 2 or
				' more rows the user is warned, the checks are cleared and nothing else happens.
				If Me.TempGridCheckMarksSelection.SelectedCount = 0 Then
					System.Windows.Forms.MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
					Exit Sub
				ElseIf Me.TempGridCheckMarksSelection.SelectedCount > 1 Then
					System.Windows.Forms.MessageBox.Show("Se ha seleccionado más de una Pre-Factura para agregar el complemento," + ControlChars.CrLf + "Debe seleccionar únicamente una pre-factura para agregar el complemento." + ControlChars.CrLf + "No se realizará ninguna acción.", "Aviso", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
					Me.TempGridCheckMarksSelection.ClearSelection()
					Exit Sub
				End If

				If Me.TempGridCheckMarksSelection IsNot Nothing AndAlso Me.TempGridCheckMarksSelection.SelectedCount > 0 Then

					' "num_doc" is the operation number within its series, and "serie" is the
					' series code. Together they identify the stored operation.
					Dim _operationId As Integer = CType(TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), System.Data.DataRowView).Item("num_doc"), Integer)
					Dim _serieTemp As String = CType(TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), System.Data.DataRowView).Item("serie"), String)
					Dim serieBAL As New BusinessLayer.CLS_SerieBAL
					' The series record supplies the OperationType used to fetch the voucher type,
					' and it is also the context that GetOperacion needs to locate the operation.
					Dim serieInfo As BusinessLayer.CLS_SerieInfo = serieBAL.GetSeriesBySerie(_serieTemp)

					Dim tipoComprobanteBAL As New CLS_TipoComprobanteBAL
					Dim tipocomprobanteInfo As CLS_TipoComprobanteInfo = tipoComprobanteBAL.GetTipoComprobante(serieInfo.OperationType)

					Dim OperationBAL As New EntityObjects.CLS_OperacionBAL
					Dim CurrentOperation As EntityObjects.CLS_OperacionInfo = OperationBAL.GetOperacion(serieInfo, _operationId)
					' Attaches the series' voucher type to the loaded operation before it is
					' handed to the editor, so the editor sees the document type configured for
					' the series.
					CurrentOperation.TipoComprobante = tipocomprobanteInfo


					' Nothing is passed as the second argument; only the operation is provided.
					Call BusinessLayer.Complementos.CLS_VehiculosUsados.PerformComplementoVehiculoUsadoEditForm(CurrentOperation, Nothing)

				Else
					System.Windows.Forms.MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
				End If


			Catch ex As Exception
				' The message is prefixed with the handler name so the user can tell which button
				' failed.
				System.Windows.Forms.MessageBox.Show(String.Format("AutosUsadosBarButtonItem_ItemClick: {0}", ex.Message))
			Finally
				' Runs after every path through the Try, including the early exits above, so the
				' checks never stay set after a click.
				Me.TempGridCheckMarksSelection.ClearSelection()
				Me.bEnableEvents = True
				Me.Cursor = System.Windows.Forms.Cursors.Default
			End Try

		End If
	End Sub

	''' <summary>
	''' Same guarded single-selection flow as AutosUsadosBarButtonItem_ItemClick. It differs only in
	''' the editor it opens for the loaded operation, which is the vehicle-sale complement editor.
	''' </summary>
	Private Sub iComplementoAutosNuevos_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles iComplementoAutosNuevos.ItemClick
		If Me.bEnableEvents Then

			' Cleared before the Try so the Finally below can restore it on every exit, including
			' the Exit Sub branches.
			Me.bEnableEvents = False
			Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

			Try

				' Zero rows shows a notice. More than one row clears the checks and aborts, so the
				' editor always receives a single operation.
				If Me.TempGridCheckMarksSelection.SelectedCount = 0 Then
					System.Windows.Forms.MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
					Exit Sub
				ElseIf Me.TempGridCheckMarksSelection.SelectedCount > 1 Then
					System.Windows.Forms.MessageBox.Show("Se ha seleccionado más de una Pre-Factura para agregar el complemento," + ControlChars.CrLf + "Debe seleccionar únicamente una pre-factura para agregar el complemento." + ControlChars.CrLf + "No se realizará ninguna acción.", "Aviso", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
					Me.TempGridCheckMarksSelection.ClearSelection()
					Exit Sub
				End If

				If Me.TempGridCheckMarksSelection IsNot Nothing AndAlso Me.TempGridCheckMarksSelection.SelectedCount > 0 Then

					Dim _operationId As Integer = CType(TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), System.Data.DataRowView).Item("num_doc"), Integer)
					Dim _serieTemp As String = CType(TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), System.Data.DataRowView).Item("serie"), String)
					Dim serieBAL As New BusinessLayer.CLS_SerieBAL
					Dim serieInfo As BusinessLayer.CLS_SerieInfo = serieBAL.GetSeriesBySerie(_serieTemp)

					Dim tipoComprobanteBAL As New CLS_TipoComprobanteBAL
					' The voucher type is resolved from the series' OperationType, not from the
					' grid row.
					Dim tipocomprobanteInfo As CLS_TipoComprobanteInfo = tipoComprobanteBAL.GetTipoComprobante(serieInfo.OperationType)

					Dim OperationBAL As New EntityObjects.CLS_OperacionBAL
					Dim CurrentOperation As EntityObjects.CLS_OperacionInfo = OperationBAL.GetOperacion(serieInfo, _operationId)
					' The voucher type is attached to the operation before the editor runs.
					CurrentOperation.TipoComprobante = tipocomprobanteInfo

					' Nothing is passed as the second argument, as with the used-vehicle editor.
					Call BusinessLayer.Complementos.CLS_VentaVehiculos.PerformComplementoVentaVehiculosEditForm(CurrentOperation, Nothing)

				Else
					System.Windows.Forms.MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
				End If


			Catch ex As Exception
				System.Windows.Forms.MessageBox.Show(String.Format("AutosNuevosBarButtonItem_ItemClick: {0}", ex.Message))
			Finally
				' Executed on every exit path, so the checks are cleared whether the editor
				' succeeded, failed or was never opened.
				Me.TempGridCheckMarksSelection.ClearSelection()
				Me.bEnableEvents = True
				Me.Cursor = System.Windows.Forms.Cursors.Default
			End Try

		End If
	End Sub

	''' <summary>
	''' Opens the partial-services dialog for the single checked pre-invoice. Unlike the vehicle
	''' handlers, there is no bEnableEvents guard and no Finally, so after the dialog closes the
	''' checks stay as they were and the grid is not reloaded.
	''' </summary>
	Private Sub ServiciosBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ServiciosBarButtonItem.ItemClick
		Try

			' A zero or multiple selection aborts before any lookup. Only the multiple case clears
			' the checks.
			If Me.TempGridCheckMarksSelection.SelectedCount = 0 Then
				System.Windows.Forms.MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
				Exit Sub
			ElseIf Me.TempGridCheckMarksSelection.SelectedCount > 1 Then
				System.Windows.Forms.MessageBox.Show("Se ha seleccionado más de una Pre-Factura para agregar el complemento," + ControlChars.CrLf + "Debe seleccionar únicamente una pre-factura para agregar el complemento." + ControlChars.CrLf + "No se realizará ninguna acción.", "Aviso", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
				Me.TempGridCheckMarksSelection.ClearSelection()
				Exit Sub
			End If

			' Only the operation number is needed here, because the dialog receives nothing but
			' OperationID.
			Dim _operationId As Integer = CType(TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), System.Data.DataRowView).Item("num_doc"), Integer)

			Dim BBAL As New eBOOK.BusinessLayer.CLS_Book
			Dim currentBook As eBook.EntityObjects.CLS_BookInfo = BBAL.GetBook(CLS_ServiciosParcialesBAL.BookName)

			' The Using block disposes the dialog once ShowDialog returns, after the user closes
			' it.
			Using dialog As New xFEC890010
				With dialog
					.OperationID = _operationId
					.ShowDialog()
				End With
			End Using

		Catch ex As Exception
			System.Windows.Forms.MessageBox.Show((ex.Message), "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
		End Try
	End Sub

	''' <summary>
	''' Opens the foreign-trade complement dialog for the single checked pre-invoice. It passes both
	''' the operation number and the book id of the stored operation, so the operation is loaded
	''' first to obtain that id.
	''' </summary>
	Private Sub ComExtBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ComExtBarButtonItem.ItemClick
		Try

			If Me.TempGridCheckMarksSelection.SelectedCount = 0 Then
				System.Windows.Forms.MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
				Exit Sub
			ElseIf Me.TempGridCheckMarksSelection.SelectedCount > 1 Then
				System.Windows.Forms.MessageBox.Show("Se ha seleccionado más de una Pre-Factura para agregar el complemento," + ControlChars.CrLf + "Debe seleccionar únicamente una pre-factura para agregar el complemento." + ControlChars.CrLf + "No se realizará ninguna acción.", "Aviso", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
				Me.TempGridCheckMarksSelection.ClearSelection()
				Exit Sub
			End If

			' When the postal-code help book has not been created yet, CCE is called before
			' anything else, so the dialog opens only after that step has run.
			If Not New eBOOK.BusinessLayer.DefaultBooks.BookDeAyudas.cceCodigosPostales().BookIsCreated() Then
				Call CCE()
			End If

			Dim _operationId As Integer = CType(TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), System.Data.DataRowView).Item("num_doc"), Integer)
			Dim _serieTemp As String = CType(TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), System.Data.DataRowView).Item("serie"), String)
			Dim serieBAL As New BusinessLayer.CLS_SerieBAL
			Dim serieInfo As BusinessLayer.CLS_SerieInfo = serieBAL.GetSeriesBySerie(_serieTemp)

			Dim OperationBAL As New EntityObjects.CLS_OperacionBAL
			' Loaded only to obtain BookId; no voucher type is attached here.
			Dim CurrentOperation As EntityObjects.CLS_OperacionInfo = OperationBAL.GetOperacion(serieInfo, _operationId)

			' The dialog receives the book id taken from the stored operation, not the one from
			' the series.
			Using dialog As New xFEC900010
				With dialog
					.OperationID = _operationId
					.OperationBookID = CurrentOperation.BookId
					.ShowDialog()
				End With
			End Using

		Catch ex As Exception
			System.Windows.Forms.MessageBox.Show((ex.Message), "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
		End Try
	End Sub

	''' <summary>
	''' Opens the INE complement dialog for the single checked pre-invoice, passing only the
	''' operation number. The selection-count rules and error handling match those of
	''' ServiciosBarButtonItem_ItemClick.
	''' </summary>
	Private Sub INEBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles INEBarButtonItem.ItemClick
		Try

			' Zero rows shows a notice and stops. Several rows warn, clear the checks and stop.
			If Me.TempGridCheckMarksSelection.SelectedCount = 0 Then
				System.Windows.Forms.MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
				Exit Sub
			ElseIf Me.TempGridCheckMarksSelection.SelectedCount > 1 Then
				System.Windows.Forms.MessageBox.Show("Se ha seleccionado más de una Pre-Factura para agregar el complemento," + ControlChars.CrLf + "Debe seleccionar únicamente una pre-factura para agregar el complemento." + ControlChars.CrLf + "No se realizará ninguna acción.", "Aviso", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
				Me.TempGridCheckMarksSelection.ClearSelection()
				Exit Sub
			End If


			Dim _operationId As Integer = CType(TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), System.Data.DataRowView).Item("num_doc"), Integer)

			Dim BBAL As New eBOOK.BusinessLayer.CLS_Book
			Dim currentBook As eBook.EntityObjects.CLS_BookInfo = BBAL.GetBook(CLS_INEBAL.BookName)

			' The dialog is modal and is disposed when it closes. The checks are left unchanged
			' afterwards.
			Using dialog As New xFEC960010
				With dialog
					.OperationID = _operationId
					.ShowDialog()
				End With
			End Using

		Catch ex As Exception
			System.Windows.Forms.MessageBox.Show((ex.Message), "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
		End Try
	End Sub

	''' <summary>
	''' Opens the payments complement dialog for the single checked pre-invoice. It loads the
	''' series, the voucher type and the operation so that the dialog can be given the operation's
	''' book id along with its number.
	''' </summary>
	Private Sub PagosBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PagosBarButtonItem.ItemClick
		Try

			' The same single-selection rule as the other complement buttons.
			If Me.TempGridCheckMarksSelection.SelectedCount = 0 Then
				System.Windows.Forms.MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
				Exit Sub
			ElseIf Me.TempGridCheckMarksSelection.SelectedCount > 1 Then
				System.Windows.Forms.MessageBox.Show("Se ha seleccionado más de una Pre-Factura para agregar el complemento," + ControlChars.CrLf + "Debe seleccionar únicamente una pre-factura para agregar el complemento." + ControlChars.CrLf + "No se realizará ninguna acción.", "Aviso", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
				Me.TempGridCheckMarksSelection.ClearSelection()
				Exit Sub
			End If

			Dim _operationId As Integer = CType(TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), System.Data.DataRowView).Item("num_doc"), Integer)
			Dim _serieTemp As String = CType(TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), System.Data.DataRowView).Item("serie"), String)
			Dim serieBAL As New BusinessLayer.CLS_SerieBAL
			Dim serieInfo As BusinessLayer.CLS_SerieInfo = serieBAL.GetSeriesBySerie(_serieTemp)

			Dim tipoComprobanteBAL As New CLS_TipoComprobanteBAL
			Dim tipocomprobanteInfo As CLS_TipoComprobanteInfo = tipoComprobanteBAL.GetTipoComprobante(serieInfo.OperationType)


			Dim OperationBAL As New EntityObjects.CLS_OperacionBAL
			Dim CurrentOperation As EntityObjects.CLS_OperacionInfo = OperationBAL.GetOperacion(serieInfo, _operationId)
			' Attaches the voucher type to the operation in the same way as the vehicle handlers,
			' before BookId is read.
			CurrentOperation.TipoComprobante = tipocomprobanteInfo

			' BookID comes from the loaded operation. OperationID is the "num_doc" value from the
			' grid row.
			Using dialog As New xFEC1020010
				With dialog
					.OperationID = _operationId
					.BookID = CurrentOperation.BookId
					.ShowDialog()
				End With
			End Using

		Catch ex As Exception
			System.Windows.Forms.MessageBox.Show((ex.Message), "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
		End Try
	End Sub

#End Region

	''' <summary>
	''' Opens the related-documents dialog for the single checked pre-invoice. It refuses when the
	''' series' voucher type has no operation type configured. After the dialog closes, the checks
	''' are cleared and the grid is reloaded so that changes show up.
	''' </summary>
	Private Sub RelacionadosBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles RelacionadosBarButtonItem.ItemClick
		Try
			' With no selection a notice is shown. With several rows they are unchecked and
			' nothing is related.
			If Me.TempGridCheckMarksSelection.SelectedCount = 0 Then
				System.Windows.Forms.MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para Relacionar Documentos.", "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
				Exit Sub
			ElseIf Me.TempGridCheckMarksSelection.SelectedCount > 1 Then
				System.Windows.Forms.MessageBox.Show("Se ha seleccionado más de una Pre-Factura para Relacionar Documentos," + ControlChars.CrLf + "Debe seleccionar únicamente una pre-factura a relacionar." + ControlChars.CrLf + "No se realizará ninguna acción.", "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
				Me.TempGridCheckMarksSelection.ClearSelection()
				Exit Sub
			End If
			If Me.TempGridCheckMarksSelection.SelectedCount > 0 Then
				' Read as Double here because the dialog's OperationId takes the Double. It is
				' narrowed with CInt only for GetOperacion; for example, a "num_doc" of 57 gives
				' 57.0 for the dialog and 57 for the lookup.
				Dim _operationId As Double = CType(TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), System.Data.DataRowView).Item("num_doc"), Double)
				Dim _serieTemp As String = CType(TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), System.Data.DataRowView).Item("serie"), String)
				Dim serieBAL As New BusinessLayer.CLS_SerieBAL
				Dim serieInfo As BusinessLayer.CLS_SerieInfo = serieBAL.GetSeriesBySerie(_serieTemp)
				Dim OperationBAL As New EntityObjects.CLS_OperacionBAL
				Dim CurrentOperation As EntityObjects.CLS_OperacionInfo = OperationBAL.GetOperacion(serieInfo, CInt(_operationId))
				Dim tipoComprobanteBAL As New CLS_TipoComprobanteBAL
				Dim tipocomprobanteInfo As New CLS_TipoComprobanteInfo
				' The New instance above is replaced by the lookup result. The check below
				' therefore tests the voucher type configured for the series' OperationType.
				tipocomprobanteInfo = tipoComprobanteBAL.GetTipoComprobante(serieInfo.OperationType)

				' A voucher type whose TipoOperacion is NONE means the document has no operation
				' type configured. The user is told, and the handler stops without opening the
				' dialog or touching the checks.
				If tipocomprobanteInfo.TipoOperacion = Facturak.EntityObjects.TipoOperacion.NONE Then
					System.Windows.Forms.MessageBox.Show(String.Format("No tiene configurado el tipo de operación para este documento"), "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
					Exit Sub
				End If
				' A series with BookId 0 or less skips the dialog without any message. In that
				' case the checks are also not cleared and the grid is not reloaded.
				If serieInfo.BookId > 0 Then
					Using dialog As New xFEC590010
						dialog.SerieInfo = serieInfo
						dialog.OperationId = _operationId
						dialog.ShowDialog()
					End Using
					' The grid is refreshed through InitData only after the modal dialog has
					' closed, so any relations saved there appear immediately.
					Me.TempGridCheckMarksSelection.ClearSelection()
					Call Me.InitData()
				End If
			End If
		Catch ex As Exception
			System.Windows.Forms.MessageBox.Show((ex.Message), "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
		End Try
	End Sub

	''' <summary>
	''' Deletes every checked pre-invoice after a Yes/No confirmation, showing progress as it goes.
	''' This handler is the only one here that accepts more than one checked row. With no checks, or
	''' when the user answers No, nothing happens.
	''' </summary>
	Private Sub EliminarBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EliminarBarButtonItem.ItemClick
		Try
			If Me.TempGridCheckMarksSelection.SelectedCount > 0 Then
				If System.Windows.Forms.MessageBox.Show("Desea eliminar las Prefacturas Seleccionadas?", "Información", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
					Me.XtraProgressControl1.Visible = True
					Me.XtraProgressControl1.BringToFront()
					Me.XtraProgressControl1.Reset()
					' MaxValue equals the number of checked rows, and each deletion performs one
					' step. For example, 3 checked rows give MaxValue 3 and three PerformStep
					' calls.
					Me.XtraProgressControl1.MaxValue = Me.TempGridCheckMarksSelection.SelectedCount
					' DoEvents lets the progress control paint before the first deletion starts,
					' and again after each step inside the loop.
					System.Windows.Forms.Application.DoEvents()
					' Rows are read from the selection by index while the deletions run. The
					' selection itself is cleared only after the loop ends.
					For i As Integer = 0 To Me.TempGridCheckMarksSelection.SelectedCount - 1
						Dim _operationId As Double = CType(TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(i), System.Data.DataRowView).Item("num_doc"), Double)
						Dim _serieTemp As String = CType(TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(i), System.Data.DataRowView).Item("serie"), String)
						Dim serieBAL As New BusinessLayer.CLS_SerieBAL
						' The series is looked up per row because the checked rows can belong to
						' different series, and each one's BookId is needed for Delete.
						Dim serieInfo As BusinessLayer.CLS_SerieInfo = serieBAL.GetSeriesBySerie(_serieTemp)
						Dim OperationBAL As New EntityObjects.CLS_OperacionBAL
						' Delete is called with the series' book id and the operation number
						' narrowed with CInt.
						OperationBAL.Delete(serieInfo.BookId, CInt(_operationId))
						Me.XtraProgressControl1.PerformStep()
						System.Windows.Forms.Application.DoEvents()
					Next
					Me.XtraProgressControl1.Visible = False
					Me.TempGridCheckMarksSelection.ClearSelection()
					' Reloads the grid so the deleted pre-invoices disappear from it.
					Call Me.InitData()
				End If
			End If
		Catch ex As Exception
			' On any failure, the progress bar is hidden, the checks are cleared and the grid is
			' reloaded. Rows that were deleted before the error therefore vanish from the view,
			' while the rest remain.
			Me.XtraProgressControl1.Visible = False
			System.Windows.Forms.MessageBox.Show((ex.Message), "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
			Me.TempGridCheckMarksSelection.ClearSelection()
			Call Me.InitData()
		End Try

	End Sub

	''' <summary>
	''' Opens an advance-payment dialog for the single checked pre-invoice. The selection checks,
	''' the voucher-type check and the BookId check are the same as in
	''' RelacionadosBarButtonItem_ItemClick. The dialog class is chosen from the configured license
	''' serial.
	''' </summary>
	Private Sub AnticipoBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AnticipoBarButtonItem.ItemClick
		Try
			' The messages reuse the related-documents wording. Zero rows stops. Several rows
			' clear the checks and stop.
			If Me.TempGridCheckMarksSelection.SelectedCount = 0 Then
				System.Windows.Forms.MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para Relacionar Documentos.", "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
				Exit Sub
			ElseIf Me.TempGridCheckMarksSelection.SelectedCount > 1 Then
				System.Windows.Forms.MessageBox.Show("Se ha seleccionado más de una Pre-Factura para Relacionar Documentos," + ControlChars.CrLf + "Debe seleccionar únicamente una pre-factura a relacionar." + ControlChars.CrLf + "No se realizará ninguna acción.", "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
				Me.TempGridCheckMarksSelection.ClearSelection()
				Exit Sub
			End If
			If Me.TempGridCheckMarksSelection.SelectedCount > 0 Then
				Dim _operationId As Double = CType(TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), System.Data.DataRowView).Item("num_doc"), Double)
				Dim _serieTemp As String = CType(TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), System.Data.DataRowView).Item("serie"), String)
				Dim serieBAL As New BusinessLayer.CLS_SerieBAL
				Dim serieInfo As BusinessLayer.CLS_SerieInfo = serieBAL.GetSeriesBySerie(_serieTemp)
				Dim OperationBAL As New EntityObjects.CLS_OperacionBAL
				Dim CurrentOperation As EntityObjects.CLS_OperacionInfo = OperationBAL.GetOperacion(serieInfo, CInt(_operationId))
				Dim tipoComprobanteBAL As New CLS_TipoComprobanteBAL
				Dim tipocomprobanteInfo As New CLS_TipoComprobanteInfo
				tipocomprobanteInfo = tipoComprobanteBAL.GetTipoComprobante(serieInfo.OperationType)

				' Stops with a notice when the series' voucher type has TipoOperacion NONE.
				If tipocomprobanteInfo.TipoOperacion = Facturak.EntityObjects.TipoOperacion.NONE Then
					System.Windows.Forms.MessageBox.Show(String.Format("No tiene configurado el tipo de operación para este documento"), "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
					Exit Sub
				End If
				' Nothing opens when the series has no positive BookId.
				If serieInfo.BookId > 0 Then
					' When the configured license serial equals one of the four listed values,
					' xFEC590111 is used. Any other serial uses xFEC590110. Both dialogs receive
					' the same SerieInfo and OperationId.
					If LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseSerial = "OHX8-8051-9DW9-0000" OrElse LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseSerial = "OHX8-8051-9DW9-0001" OrElse LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseSerial = "OHX8-8051-9DW9-0002" OrElse LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseSerial = "OHX8-8051-9DW9-0003" Then
						Using dialog As New xFEC590111
							dialog.SerieInfo = serieInfo
							dialog.OperationId = _operationId
							dialog.ShowDialog()
						End Using
					Else
						Using dialog As New xFEC590110
							dialog.SerieInfo = serieInfo
							dialog.OperationId = _operationId
							dialog.ShowDialog()
						End Using
					End If
					' Runs after whichever dialog was shown, so the grid is reloaded in both
					' branches.
					Me.TempGridCheckMarksSelection.ClearSelection()
					Call Me.InitData()
				End If
			End If
		Catch ex As Exception
			System.Windows.Forms.MessageBox.Show((ex.Message), "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
		End Try
	End Sub

	''' <summary>
	''' Follows the same steps as RelacionadosBarButtonItem_ItemClick and opens the same dialog
	''' type, xFEC590010, with the series and the operation number. The checks are then cleared and
	''' the grid is reloaded.
	''' </summary>
	Private Sub NotaCreditoBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles NotaCreditoBarButtonItem.ItemClick
		Try
			' A selection of exactly one row is required. More than one row clears the checks.
			If Me.TempGridCheckMarksSelection.SelectedCount = 0 Then
				System.Windows.Forms.MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para Relacionar Documentos.", "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
				Exit Sub
			ElseIf Me.TempGridCheckMarksSelection.SelectedCount > 1 Then
				System.Windows.Forms.MessageBox.Show("Se ha seleccionado más de una Pre-Factura para Relacionar Documentos," + ControlChars.CrLf + "Debe seleccionar únicamente una pre-factura a relacionar." + ControlChars.CrLf + "No se realizará ninguna acción.", "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
				Me.TempGridCheckMarksSelection.ClearSelection()
				Exit Sub
			End If
			If Me.TempGridCheckMarksSelection.SelectedCount > 0 Then
				Dim _operationId As Double = CType(TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), System.Data.DataRowView).Item("num_doc"), Double)
				Dim _serieTemp As String = CType(TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), System.Data.DataRowView).Item("serie"), String)
				Dim serieBAL As New BusinessLayer.CLS_SerieBAL
				Dim serieInfo As BusinessLayer.CLS_SerieInfo = serieBAL.GetSeriesBySerie(_serieTemp)
				Dim OperationBAL As New EntityObjects.CLS_OperacionBAL
				Dim CurrentOperation As EntityObjects.CLS_OperacionInfo = OperationBAL.GetOperacion(serieInfo, CInt(_operationId))
				Dim tipoComprobanteBAL As New CLS_TipoComprobanteBAL
				Dim tipocomprobanteInfo As New CLS_TipoComprobanteInfo
				tipocomprobanteInfo = tipoComprobanteBAL.GetTipoComprobante(serieInfo.OperationType)

				' An unconfigured operation type (NONE) stops the handler before any dialog is
				' opened.
				If tipocomprobanteInfo.TipoOperacion = Facturak.EntityObjects.TipoOperacion.NONE Then
					System.Windows.Forms.MessageBox.Show(String.Format("No tiene configurado el tipo de operación para este documento"), "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
					Exit Sub
				End If
				' The dialog opens only for a series with a positive BookId. Otherwise the handler
				' ends silently.
				If serieInfo.BookId > 0 Then
					Using dialog As New xFEC590010
						dialog.SerieInfo = serieInfo
						dialog.OperationId = _operationId
						dialog.ShowDialog()
					End Using
					' Reloads the grid after the dialog so that new or changed relations show up.
					Me.TempGridCheckMarksSelection.ClearSelection()
					Call Me.InitData()
				End If
			End If
		Catch ex As Exception
			System.Windows.Forms.MessageBox.Show((ex.Message), "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
		End Try
	End Sub

	''' <summary>
	''' Sets MesProceso and AnioProceso from the "MesProceso" and "AnioProceso" project variables in
	''' the "Polizas"/"Polizas" scope. When a variable is missing, the current month or year from
	''' Now is used instead. For example, with no MesProceso variable and the clock in month 7,
	''' MesProceso becomes 7. Any error is passed on to the caller.
	''' </summary>
	Private Sub cargaVariableGlobales()
		Try
			Dim projectVariableBal As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProjectVariableBAL
			Dim mesProcesoInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProjectVariableInfo = projectVariableBal.GetProjectVariable("Polizas", "Polizas", "MesProceso")
			If mesProcesoInfo IsNot Nothing Then
				' NumeroValue is converted with CInt, so a stored value of 3 gives month 3.
				Me.MesProceso = CInt(mesProcesoInfo.NumeroValue)
			Else
				Me.MesProceso = Now.Month
			End If
			' The year is resolved independently of the month, so one variable can exist while the
			' other falls back to the clock.
			Dim anioProcesoInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProjectVariableInfo = projectVariableBal.GetProjectVariable("Polizas", "Polizas", "AnioProceso")
			If anioProcesoInfo IsNot Nothing Then
				Me.AnioProceso = CInt(anioProcesoInfo.NumeroValue)
			Else
				Me.AnioProceso = Now.Year
			End If
		Catch ex As Exception
			' Rethrows so the caller decides how to report a failed lookup; the two fields may
			' already have been partly set by then.
			Throw ex
		End Try
	End Sub


#Region "Componentes"


#End Region

	End Class
