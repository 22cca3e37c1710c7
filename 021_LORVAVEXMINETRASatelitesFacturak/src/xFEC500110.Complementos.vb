' Ribbon button handlers on the pre-invoice form that work on the rows checked in the grid through
' TempGridCheckMarksSelection. Most handlers need exactly one checked row, read its "num_doc" and
' often its "serie", resolve the series and the operation, and open a modal capture form for a
' complement, related documents, an advance or a credit note. The delete handler works on every
' checked row and reloads the grid with InitData. The related-documents, advance and credit-note
' handlers also clear the selection and reload the grid after their form closes. Two helpers load
' the process month and year from project variables and enable ribbon buttons from the user's
' Facturak permissions.
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.CoreFoundation.EBook.Infrastructure
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.PROCNASA.Classes
Imports LORVAVEX.MINETRA.CoreFoundation.Collections
Imports LORVAVEX.MINETRA.CoreFoundation.EBook.DataServices
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.Infrastructure
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataItems.Generation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.BookDeAyudas
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CFDI40
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business

Partial Public Class xFEC500110
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region " Botones de Navegadores y de opciones de Pólizas"

    ''' <summary>
    ''' Si se elige esta opcion intenta ir al formulario que corresponde a esta opcion
    ''' </summary>        
    Private Sub NotariosBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As ItemClickEventArgs) Handles NotariosBarButtonItem.ItemClick
        ' Any exception from the selection lookup or the form is caught and shown as a plain
        ' information message, so the click never reaches the ribbon as an unhandled error.
        Try
            ' With zero checked rows the handler only informs the user and does nothing else; the
            ' Else branch is reached only when at least one row is checked.
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                ' A single pre-invoice is required because only row 0 is read below; with two or
                ' more checked rows the selection is cleared and the user has to check one row
                ' again.
                If TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para agregar el complemento,{0}Debe seleccionar únicamente una pre-factura para agregar el complemento.{0}No se realizará ninguna acción.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    TempGridCheckMarksSelection.ClearSelection()
                    Exit Sub
                End If
                ' The checked row is expected to be a DataRowView whose "num_doc" column holds the
                ' document number, which is converted to Integer and becomes the operation id
                ' handed to the form.
                Dim id As Integer = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")

                ' The form is shown modally and disposed by Using when ShowDialog returns, so this
                ' handler blocks until the user closes it.
                Using frm As New xFEC860010
                    frm.OperationId = id
                    frm.ShowDialog()
                End Using

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub


    ''' <summary>
    ''' Si se elige esta opcion intenta ir al formulario de captura del complemento de vehículos usados
    ''' </summary>
    Private Sub AutosUsadosBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As ItemClickEventArgs) Handles AutosUsadosBarButtonItem.ItemClick
        ' bEnableEvents guards against re-entry: while this handler runs it is False, so a second
        ' click that arrives during the work is ignored until the Finally block sets it back.
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            ' Every Exit Sub inside this Try still runs the Finally block, so the flag, the cursor
            ' and the selection are restored on each early return as well as on errors.
            Try

                If TempGridCheckMarksSelection.SelectedCount = 0 Then
                    MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
                    If TempGridCheckMarksSelection.SelectedCount > 1 Then
                        MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para agregar el complemento,{0}Debe seleccionar únicamente una pre-factura para agregar el complemento.{0}No se realizará ninguna acción.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        TempGridCheckMarksSelection.ClearSelection()
                        Exit Sub
                    End If
                End If
                'Si hay operaciones seleccionadas, se agrega el complemento.
                If TempGridCheckMarksSelection IsNot Nothing AndAlso TempGridCheckMarksSelection.SelectedCount > 0 Then
                    Dim id As Integer = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                    Dim serie As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie")
                    ' The series code from the row is looked up to get its CLS_SerieInfo; that
                    ' info supplies both the OperationType used for the voucher type and the book
                    ' context GetOperacion needs to load the operation by id.
                    Dim serieInfo As CLS_SerieInfo = New CLS_SerieBAL().GetSeriesBySerie(serie)

                    Dim TipoBAL As New CLS_TipoComprobanteBAL
                    ' The voucher type is chosen by the series' OperationType, not by anything
                    ' stored on the row itself.
                    Dim tipoinfo As CLS_TipoComprobanteInfo = TipoBAL.GetTipoComprobante(serieInfo.OperationType)
                    'Obtiene la operación.
                    Dim op As CLS_OperacionInfo = New CLS_OperacionBAL().GetOperacion(serieInfo, id)
                    ' The voucher type is attached to the loaded operation before it is handed to
                    ' CLS_VehiculosUsados.PerformComplementoVehiculoUsadoEditForm, which receives
                    ' the whole operation rather than just its id, with Nothing as its second
                    ' argument.
                    op.TipoComprobante = tipoinfo
                    'Invoca el formulario de complemento de vehículo usado.
                    CLS_VehiculosUsados.PerformComplementoVehiculoUsadoEditForm(op, Nothing)
                Else
                    MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                ' The message is prefixed with the handler name so the user's report shows which
                ' button failed.
                MessageBox.Show(String.Format("AutosUsadosBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                ' The selection is cleared in every outcome, including success, so the next button
                ' press starts from no checked rows.
                TempGridCheckMarksSelection.ClearSelection()

                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Si se elige esta opcion intenta ir al formulario de captura del complemento de venta de vehículos
    ''' </summary>
    Private Sub iComplementoAutosNuevos_ItemClick(ByVal sender As Object, ByVal e As ItemClickEventArgs) Handles iComplementoAutosNuevos.ItemClick
        ' Same re-entry guard with bEnableEvents as the used-vehicles handler; the flag and the
        ' wait cursor are restored in Finally.
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try

                If TempGridCheckMarksSelection.SelectedCount = 0 Then
                    MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
                    If TempGridCheckMarksSelection.SelectedCount > 1 Then
                        MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para agregar el complemento,{0}Debe seleccionar únicamente una pre-factura para agregar el complemento.{0}No se realizará ninguna acción.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        TempGridCheckMarksSelection.ClearSelection()
                        Exit Sub
                    End If
                End If
                'Si hay operaciones seleccionadas, se agrega el complemento.
                If TempGridCheckMarksSelection IsNot Nothing AndAlso TempGridCheckMarksSelection.SelectedCount > 0 Then
                    ' Only row 0 is read; the count checks above make it the one checked
                    ' pre-invoice.
                    Dim id As Integer = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                    Dim serie As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie")
                    Dim serieInfo As CLS_SerieInfo = New CLS_SerieBAL().GetSeriesBySerie(serie)

                    Dim TipoBAL As New CLS_TipoComprobanteBAL
                    Dim tipoinfo As CLS_TipoComprobanteInfo = TipoBAL.GetTipoComprobante(serieInfo.OperationType)
                    'Obtiene la operación.
                    Dim op As CLS_OperacionInfo = New CLS_OperacionBAL().GetOperacion(serieInfo, id)
                    ' As in the used-vehicles handler, TipoComprobante is set on the operation
                    ' before it goes to
                    ' CLS_VentaVehiculos.PerformComplementoVentaVehiculosEditForm together with
                    ' Nothing as the second argument.
                    op.TipoComprobante = tipoinfo
                    CLS_VentaVehiculos.PerformComplementoVentaVehiculosEditForm(op, Nothing)
                Else
                    MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("AutosNuevosBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                ' Clearing here runs on success, on the early exits and on errors alike, because
                ' it sits in Finally.
                TempGridCheckMarksSelection.ClearSelection()

                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Si se elige esta opcion intenta ir al formulario que corresponde a esta opcion
    ''' </summary>
    Private Sub ServiciosBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As ItemClickEventArgs) Handles ServiciosBarButtonItem.ItemClick
        ' Unlike the vehicle handlers this one has no bEnableEvents guard and no wait cursor;
        ' errors are only reported through the message box.
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                If TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para agregar el complemento,{0}Debe seleccionar únicamente una pre-factura para agregar el complemento.{0}No se realizará ninguna acción.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    TempGridCheckMarksSelection.ClearSelection()
                    Exit Sub
                End If
                ' Only the document number is passed on; this form is not given a series or a book
                ' id.
                Dim id As Integer = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                Dim bk = New CLS_Book().GetBook(CLS_ServiciosParcialesBAL.BookName)

                ' The modal form receives only OperationID and is disposed when it closes; the
                ' selection stays checked afterwards because nothing clears it on success.
                Using frm As New xFEC890010
                    frm.OperationID = id
                    frm.ShowDialog()
                End Using
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Si se elige esta opcion intenta ir al formulario de captura de compelementos de Comercio Exterior
    ''' </summary>
    Private Sub ComExtBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As ItemClickEventArgs) Handles ComExtBarButtonItem.ItemClick
        ' The single-row checks match the other complement handlers; on two or more checked rows
        ' the selection is cleared and the handler returns.
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                If TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para agregar el complemento,{0}Debe seleccionar únicamente una pre-factura para agregar el complemento.{0}No se realizará ninguna acción.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    TempGridCheckMarksSelection.ClearSelection()
                    Exit Sub
                End If
                ' Before the foreign-trade form opens, the postal-code book is checked through
                ' BookIsCreated.
                Dim cCodPostal As New cceCodigosPostales
                ' Only when BookIsCreated is False is ComercioExterior called on a new
                ' CLS_CFDIMaster40; when it is True this step is skipped and the form opens
                ' directly.
                If Not cCodPostal.BookIsCreated Then
                    Dim CFDI40 As New CLS_CFDIMaster40
                    CFDI40.ComercioExterior()
                End If


                ' Both "num_doc" and "serie" come from the same checked row, so the operation
                ' loaded below belongs to that row's series.
                Dim id As Integer = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                Dim serie As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie")
                Dim serieInfo As CLS_SerieInfo = New CLS_SerieBAL().GetSeriesBySerie(serie)
                ' The operation is loaded here only to obtain its BookId for the form; no voucher
                ' type is attached to it in this handler.
                Dim op As CLS_OperacionInfo = New CLS_OperacionBAL().GetOperacion(serieInfo, id)

                Using frm As New xFEC900010
                    frm.OperationID = id
                    ' The form gets both the document number and the operation's book id, so it
                    ' can locate the operation inside that book.
                    frm.OperationBookID = op.BookId
                    frm.ShowDialog()
                End Using
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Si se elige esta opcion intenta ir al formulario de captura de informacion del complemento INE
    ''' </summary>
    Private Sub INEBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As ItemClickEventArgs) Handles INEBarButtonItem.ItemClick
        ' Same pattern as the services handler: one checked row, then a modal form that receives
        ' only the document number.
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                If TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para agregar el complemento,{0}Debe seleccionar únicamente una pre-factura para agregar el complemento.{0}No se realizará ninguna acción.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    TempGridCheckMarksSelection.ClearSelection()
                    Exit Sub
                End If
                ' The "num_doc" value from row 0 is the only data taken from the grid for this
                ' form.
                Dim id As Integer = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                Dim bk = New CLS_Book().GetBook(CLS_INEBAL.BookName)

                ' Disposed by Using after ShowDialog returns; the checked row is left as it was on
                ' success.
                Using frm As New xFEC960010
                    frm.OperationID = id
                    frm.ShowDialog()
                End Using
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Si se elige esta opcion intenta ir al formulario de captura de Complemento de Pago
    ''' </summary>
    Private Sub PagosBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As ItemClickEventArgs) Handles PagosBarButtonItem.ItemClick
        ' Follows the series, voucher type and operation lookup of the vehicle handlers but opens
        ' a form instead of calling a Perform method.
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para agregar el complemento.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                If TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para agregar el complemento,{0}Debe seleccionar únicamente una pre-factura para agregar el complemento.{0}No se realizará ninguna acción.", vbCrLf), "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    TempGridCheckMarksSelection.ClearSelection()
                    Exit Sub
                End If
                ' Row 0 is the single checked pre-invoice after the count checks above.
                Dim id As Integer = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                Dim serie As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie")
                Dim serieInfo As CLS_SerieInfo = New CLS_SerieBAL().GetSeriesBySerie(serie)

                Dim TipoBAL As New CLS_TipoComprobanteBAL
                ' The voucher type comes from the series' OperationType, looked up through
                ' CLS_TipoComprobanteBAL.
                Dim tipoinfo As CLS_TipoComprobanteInfo = TipoBAL.GetTipoComprobante(serieInfo.OperationType)
                'Obtiene la operación.
                Dim op As CLS_OperacionInfo = New CLS_OperacionBAL().GetOperacion(serieInfo, id)
                ' TipoComprobante is set on the operation object; from that object only BookId is
                ' passed to the form below.
                op.TipoComprobante = tipoinfo
                Using frm As New xFEC1020010
                    frm.OperationID = id
                    ' The form receives the document number and the book id taken from the loaded
                    ' operation.
                    frm.BookID = op.BookId
                    frm.ShowDialog()
                End Using
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Si se elige esta opcion intenta ir al formulario de captura de Documentos Relacionados
    ''' </summary>
    Private Sub RelacionadosBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As ItemClickEventArgs) Handles RelacionadosBarButtonItem.ItemClick
        ' The count test uses an If/ElseIf/Else chain, so exactly one of "none checked", "too many
        ' checked" or "one checked" runs; the last two variants of the message name related
        ' documents instead of complements.
        Try
            Dim id As Double
            Dim serie As String
            Dim serieinfo As CLS_SerieInfo
            Dim opInfo As CLS_OperacionInfo
            ' With no row checked the user is informed and nothing else runs; the selection is not
            ' touched.
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para Relacionar Documentos.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ElseIf TempGridCheckMarksSelection.SelectedCount > 1 Then
                ' With two or more rows checked the selection is cleared so the user must check a
                ' single pre-invoice again.
                MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para Relacionar Documentos,{0}Debe seleccionar únicamente una pre-factura a relacionar.{0}No se realizará ninguna acción.", vbCrLf), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                TempGridCheckMarksSelection.ClearSelection()
            Else
                If TempGridCheckMarksSelection.SelectedCount > 0 Then
                    ' The id variable is a Double here, so "num_doc" is converted to Double before
                    ' it is passed to GetOperacion and the form.
                    id = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                    serie = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie")
                    ' The series info drives both the voucher-type lookup and the BookId test
                    ' further down.
                    serieinfo = New CLS_SerieBAL().GetSeriesBySerie(serie)
                    opInfo = New CLS_OperacionBAL().GetOperacion(serieinfo, id)
                    Dim TipoBAL As New CLS_TipoComprobanteBAL
                    Dim TipoInfo As New CLS_TipoComprobanteInfo
                    TipoInfo = TipoBAL.GetTipoComprobante(serieinfo.OperationType)
                    ' A voucher type whose TipoOperacion is 0 stops the handler with a message; in
                    ' that case the selection is kept and the grid is not reloaded.
                    If TipoInfo.TipoOperacion = 0 Then
                        MessageBox.Show(String.Format("No tiene configurado el tipo de operación para este documento"), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        ' When the series has no positive BookId the handler ends silently: no
                        ' form opens, no message is shown, and the selection is not cleared.
                        If serieinfo.BookId > 0 Then
                            Using frm As New xFEC590010
                                frm.SerieInfo = serieinfo
                                frm.OperationId = id
                                frm.ShowDialog()
                            End Using
                            'Limpiar los check marks
                            TempGridCheckMarksSelection.ClearSelection()
                            ' After the form closes the checks are cleared and InitData reloads
                            ' the grid, so any change made in the form shows up in the list.
                            InitData()
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Si se elige esta opcion elimina las Pre-Facturas seleccionadas
    ''' </summary>
    Private Sub EliminarBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As ItemClickEventArgs) Handles EliminarBarButtonItem.ItemClick
        ' Deletes every checked pre-invoice, not only one; with no checked rows the handler does
        ' nothing at all, not even a message.
        Try
            Dim id As Double
            Dim serie As String
            Dim serieinfo As CLS_SerieInfo
            If TempGridCheckMarksSelection.SelectedCount > 0 Then
                ' Deletion starts only if the user answers Yes; No leaves the checked rows and the
                ' grid as they were.
                If MessageBox.Show("Desea eliminar las Prefacturas Seleccionadas?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    XtraProgressControl1.Visible = True
                    XtraProgressControl1.BringToFront()
                    XtraProgressControl1.Reset()
                    ' The progress control's maximum equals the number of checked rows, and it
                    ' advances one step per deleted row; with 3 rows checked MaxValue is 3 and
                    ' PerformStep runs three times.
                    XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
                    ' DoEvents lets the form repaint so the progress control becomes visible
                    ' before the first delete starts.
                    Application.DoEvents()
                    ' Rows are walked by their position in the selection, from 0 to SelectedCount
                    ' - 1, reading "num_doc" and "serie" from each.
                    For i = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                        id = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("num_doc")
                        serie = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("serie")
                        ' The series is looked up again for every row because checked rows may
                        ' belong to different series and so to different books.
                        serieinfo = New CLS_SerieBAL().GetSeriesBySerie(serie)
                        ' Each delete is addressed by the row's series BookId plus its document
                        ' number.
                        Call New CLS_OperacionBAL().Delete(serieinfo.BookId, id)
                        XtraProgressControl1.PerformStep()
                        ' DoEvents after each step keeps the progress bar and the window
                        ' responsive during a long loop.
                        Application.DoEvents()
                    Next
                    ' The progress control is hidden only after all rows are processed, and then
                    ' the selection is cleared and the grid reloaded.
                    XtraProgressControl1.Visible = False
                    'Limpiar los check marks
                    TempGridCheckMarksSelection.ClearSelection()
                    InitData()
                End If
            End If
        Catch ex As Exception
            ' On an error mid-loop, rows deleted before the failure are not undone by this method;
            ' the progress control is hidden, the error is shown, and the grid is reloaded so it
            ' lists what actually remains.
            XtraProgressControl1.Visible = False
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            TempGridCheckMarksSelection.ClearSelection()
            InitData()
        End Try
    End Sub

    ''' <summary>
    ''' Si se elige esta opcion intenta ir al formulario de captura de Anticipos
    ''' </summary>
    Private Sub AnticipoBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As ItemClickEventArgs) Handles AnticipoBarButtonItem.ItemClick
        ' Follows the same steps as the related-documents handler up to the BookId test, then
        ' picks one of two advance forms.
        Try
            Dim id As Double
            Dim serie As String
            Dim serieinfo As CLS_SerieInfo
            Dim opInfo As CLS_OperacionInfo
            ' The messages in this handler are the same ones the related-documents handler uses.
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para Relacionar Documentos.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ElseIf TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para Relacionar Documentos,{0}Debe seleccionar únicamente una pre-factura a relacionar.{0}No se realizará ninguna acción.", vbCrLf), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                TempGridCheckMarksSelection.ClearSelection()
            Else
                If TempGridCheckMarksSelection.SelectedCount > 0 Then
                    id = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                    serie = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie")
                    serieinfo = New CLS_SerieBAL().GetSeriesBySerie(serie)
                    opInfo = New CLS_OperacionBAL().GetOperacion(serieinfo, id)
                    Dim TipoBAL As New CLS_TipoComprobanteBAL
                    Dim TipoInfo As New CLS_TipoComprobanteInfo
                    TipoInfo = TipoBAL.GetTipoComprobante(serieinfo.OperationType)
                    ' A voucher type with TipoOperacion 0 stops the handler with a message and no
                    ' form is opened.
                    If TipoInfo.TipoOperacion = 0 Then
                        MessageBox.Show(String.Format("No tiene configurado el tipo de operación para este documento"), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        ' Without a positive BookId on the series nothing happens and no message
                        ' is shown.
                        If serieinfo.BookId > 0 Then
                            ' When CONFIG.LicenseSerial equals one of the four listed values the
                            ' form xFEC590111 is used; any other serial gets xFEC590110. Both are
                            ' given the same SerieInfo and OperationId.
                            If CONFIG.LicenseSerial = "XXXX-XXXX-XXXX-0000" OrElse CONFIG.LicenseSerial = "XXXX-XXXX-XXXX-0001" OrElse CONFIG.LicenseSerial = "XXXX-XXXX-XXXX-0002" OrElse CONFIG.LicenseSerial = "XXXX-XXXX-XXXX-0003" Then
                                Using frm As New xFEC590111
                                    frm.SerieInfo = serieinfo
                                    frm.OperationId = id

                                    frm.ShowDialog()
                                End Using
                            Else
                                ' Both branches pass the same SerieInfo and OperationId, so the
                                ' difference between them is only which form class is opened.
                                Using frm As New xFEC590110
                                    frm.SerieInfo = serieinfo
                                    frm.OperationId = id

                                    frm.ShowDialog()
                                End Using
                            End If
                            'Limpiar los check marks
                            TempGridCheckMarksSelection.ClearSelection()
                            ' Clearing and reloading happen after either form closes, but not when
                            ' a check above stopped the handler.
                            InitData()
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Si se elige esta opcion intenta ir al formulario de captura de Documentos Relacionados
    ''' </summary>
    Private Sub NotaCreditoBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As ItemClickEventArgs) Handles NotaCreditoBarButtonItem.ItemClick
        ' Runs the same checks as the related-documents handler and opens the same form class,
        ' xFEC590010, with the same inputs.
        Try
            Dim id As Double
            Dim serie As String
            Dim serieinfo As CLS_SerieInfo
            Dim opInfo As CLS_OperacionInfo
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para Relacionar Documentos.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ElseIf TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para Relacionar Documentos,{0}Debe seleccionar únicamente una pre-factura a relacionar.{0}No se realizará ninguna acción.", vbCrLf), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                TempGridCheckMarksSelection.ClearSelection()
            Else
                If TempGridCheckMarksSelection.SelectedCount > 0 Then
                    id = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                    serie = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie")
                    serieinfo = New CLS_SerieBAL().GetSeriesBySerie(serie)
                    opInfo = New CLS_OperacionBAL().GetOperacion(serieinfo, id)
                    Dim TipoBAL As New CLS_TipoComprobanteBAL
                    Dim TipoInfo As New CLS_TipoComprobanteInfo
                    TipoInfo = TipoBAL.GetTipoComprobante(serieinfo.OperationType)
                    ' An operation type of 0 on the voucher type blocks the form with a message.
                    If TipoInfo.TipoOperacion = 0 Then
                        MessageBox.Show(String.Format("No tiene configurado el tipo de operación para este documento"), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        If serieinfo.BookId > 0 Then
                            ' The same form class and the same SerieInfo and OperationId inputs as
                            ' in the related-documents handler.
                            Using frm As New xFEC590010
                                frm.SerieInfo = serieinfo
                                frm.OperationId = id
                                frm.ShowDialog()
                            End Using
                            'Limpiar los check marks
                            TempGridCheckMarksSelection.ClearSelection()
                            ' The grid is reloaded so the list shows any change made in the form.
                            InitData()
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Loads MesProceso and AnioProceso from the project variables "MesProceso" and "AnioProceso"
    ''' under "Polizas"/"Polizas", falling back to the current date when a variable does not exist.
    ''' </summary>
    Private Sub cargaVariableGlobales()
        Try
            Dim PvBal As New CLS_ProjectVariableBAL
            ' The month and the year are looked up separately, so one can come from the project
            ' variable while the other falls back to today.
            Dim pvInfo As CLS_ProjectVariableInfo = PvBal.GetProjectVariable("Polizas", "Polizas", "MesProceso")
            If pvInfo IsNot Nothing Then
                ' NumeroValue is converted with CInt, so a fractional stored value is rounded to
                ' an Integer by VB's CInt rules.
                MesProceso = CInt(pvInfo.NumeroValue)
            Else
                ' Without the variable the current month is used; a run in March gives MesProceso
                ' = 3.
                MesProceso = Now.Month
            End If

            ' The same lookup object is reused for the year, with the same fallback to the current
            ' date.
            pvInfo = PvBal.GetProjectVariable("Polizas", "Polizas", "AnioProceso")
            If pvInfo IsNot Nothing Then
                AnioProceso = CInt(pvInfo.NumeroValue)
            Else
                AnioProceso = Now.Year
            End If

        Catch ex As Exception
            ' Errors are not shown here; they are rethrown so the caller decides how to report
            ' them.
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Carga los permisos de acceso a las distintas opciones de menú del usuario 
    ''' activo sobre el proyecto de Facturak.
    ''' </summary>
    Private Sub LoadUserPermissions()
        ' Errors are shown in a message prefixed with the method name and are not rethrown, so a
        ' permission failure does not stop the caller.
        Try

            Dim PermisosBAL As New CLS_PermissionBAL
            ' The result is kept in FacturakPermissions and indexed by CLS_PERMISOS.Permisos
            ' values to get one setting per action.
            FacturakPermissions = PermisosBAL.GetUserPermissionsOverFacturak()

            ' When no permissions come back the buttons keep whatever Enabled state they already
            ' had.
            If FacturakPermissions IsNot Nothing Then
                ' Each button is enabled from its own permission: New, Edit, Print, configure for
                ' the addenda button and advanced options for the CFD button.
                bbtnNuevo.Enabled = FacturakPermissions(CLS_PERMISOS.Permisos.Nuevo)
                bbtnEditar.Enabled = FacturakPermissions(CLS_PERMISOS.Permisos.Editar)
                PrintPreviewBarLargeButtonItem.Enabled = FacturakPermissions(CLS_PERMISOS.Permisos.Imprimir)
                AddendaBarLargeButtonItem.Enabled = FacturakPermissions(CLS_PERMISOS.Permisos.configurar)
                bbtnCFD.Enabled = FacturakPermissions(CLS_PERMISOS.Permisos.OpcionesAvanzadas)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("LoadUserPermissions: {0}", ex.Message))
        End Try
    End Sub

#End Region

End Class
