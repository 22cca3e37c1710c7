' Works on the pre-invoices checked in the grid: it groups several into one new operation, opens
' an editor or a relate-documents form for exactly one, and adds configured extra columns to the
' grid. Each action reads num_doc and serie from the selected DataRowView rows, resolves the
' series with CLS_SerieBAL.GetSeriesBySerie and loads the operation with
' CLS_OperacionBAL.GetOperacion. Then it saves and deletes, or hands the data to another form.
' After an action completes, the check-mark selection is cleared and InitData reloads the grid.
' VerifyExtraColumnsOfOperation fills the class fields FieldOperation and Campos and adds matching
' grid columns.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms.Common

Partial Public Class xFEC500210
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Merges two or more checked pre-invoices of one series into a single new operation. The first
    ''' pre-invoice supplies the header, every pre-invoice adds its detail lines and amounts, the
    ''' group is saved, and then each source is deleted. Every validation failure shows a message
    ''' and exits before anything is written.
    ''' </summary>
    Private Sub BarLargeButtonItem4_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles AgruparBarLargeButtonItem.ItemClick

        Try
            ' Grouping needs at least two rows, so zero and one selected rows are rejected
            ' separately with different messages.
            If (TempGridCheckMarksSelection.SelectedCount = 0) Then
                MessageBox.Show("No ha seleccionado ninguna Pre-factura para Agrupar")
                Exit Sub
            End If
            If (TempGridCheckMarksSelection.SelectedCount = 1) Then
                MessageBox.Show("Favor de seleccionar mas de una Pre-factura para Agrupar")
                Exit Sub
            End If
            ' The first row's serie is the reference value, and the loop starting at index 1
            ' compares every other row against it.
            Dim serie As String = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("serie"), String)
            For ind = 1 To TempGridCheckMarksSelection.SelectedCount - 1
                If serie <> TryCast(TempGridCheckMarksSelection.GetSelectedRow(ind), DataRowView).Item("serie") Then
                    MessageBox.Show("No se permite agrupar Pre-Facturas con serie diferente")
                    Exit Sub
                End If
            Next
            For ind = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                Dim Referencia As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(ind), DataRowView).Item("Referencia").ToString()
                ' The first five characters of Referencia are compared case-insensitively with
                ' "GRUPO". This rejects rows that are themselves groups. The NumeroOrden built
                ' below also starts with "Grupo".
                If Mid(Referencia, 1, 5).ToUpper = "GRUPO" Then
                    MessageBox.Show("No se permite agrupar Pre-Facturas que ya esten agrupadas.")
                    Exit Sub
                End If
            Next

            ' The progress bar's maximum is the number of selected rows, and PerformStep advances
            ' it once per pre-invoice. DoEvents lets the form repaint while this handler runs on
            ' the UI thread.
            XtraProgressControl1.Visible = True
            XtraProgressControl1.BringToFront()
            XtraProgressControl1.Reset()
            XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
            Application.DoEvents()

            Dim NewOperationInfo As New CLS_OperacionInfo
            Dim Fuentes As New List(Of CLS_OperacionInfo)
            Dim BookBAL As New eBOOK.BusinessLayer.CLS_Book
            Dim Sucursal As New CLS_SurcursalInfo
            Dim SucursalDAO As New CLS_SucursalDAO()
            ' Branch 1 is read once before the loop and assigned to the group header.
            SucursalDAO.ConnectionString = LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString
            Sucursal = SucursalDAO.GetSucursal(1)
            For contar = 0 To TempGridCheckMarksSelection.SelectedCount - 1

                Dim id = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(contar), DataRowView).Item("num_doc"), Integer)
                ' serie is reassigned for each row. Validation made all rows equal, and after the
                ' loop serie holds the last row's value, which is used again for the save.
                serie = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(contar), DataRowView).Item("serie"), String)

                'Eliminar pre-facturas seleccionadas
                Dim OperacionBAL As New CLS_OperacionBAL
                Dim SerieBAL As New CLS_SerieBAL
                Dim SerieInfo As CLS_SerieInfo
                Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL

                SerieInfo = SerieBAL.GetSeriesBySerie(serie)
                Dim OperationInfo As CLS_OperacionInfo
                OperationInfo = OperacionBAL.GetOperacion(SerieInfo, id)

                ' Header fields are taken only from the first selected pre-invoice. Later
                ' pre-invoices contribute only detail lines and the summed amounts.
                If contar = 0 Then

                    NewOperationInfo.FechaFactura = Now
                    NewOperationInfo.FormaPago = OperationInfo.FormaPago
                    NewOperationInfo.MetodoPago = OperationInfo.MetodoPago
                    NewOperationInfo.Moneda = OperationInfo.Moneda
                    ' The exchange rate is copied from the first pre-invoice along with its
                    ' currency.
                    NewOperationInfo.Paridad = OperationInfo.Paridad
                    NewOperationInfo.Receptor = OperationInfo.Receptor
                    NewOperationInfo.TasaIva = OperationInfo.TasaIva
                    NewOperationInfo.ISHPorciento = OperationInfo.ISHPorciento
                    NewOperationInfo.ExtraNumerico2 = OperationInfo.ExtraNumerico2

                    ' The group starts with empty observation fields rather than inheriting the
                    ' first source's notes.
                    NewOperationInfo.Observaciones1 = ""
                    NewOperationInfo.Observaciones2 = ""
                    NewOperationInfo.Observaciones3 = ""
                    NewOperationInfo.Observaciones4 = ""
                    NewOperationInfo.Observaciones5 = ""
                    NewOperationInfo.Observaciones9 = ""

                    Dim FechaNumeroOrden As Date
                    FechaNumeroOrden = Now
                    ' NumeroOrden is "Grupo" followed by the four-digit year, the two-digit month,
                    ' day, hour, minute and second, and then the series code. It is also reused as
                    ' NumeroControl.
                    NewOperationInfo.NumeroOrden = String.Format("Grupo{0}{1}{2}{3}{4}{5}{6}", FechaNumeroOrden.Year.ToString("0000"), FechaNumeroOrden.Month.ToString("00"),
                                                                 FechaNumeroOrden.Day.ToString("00"), FechaNumeroOrden.Hour.ToString("00"), FechaNumeroOrden.Minute.ToString("00"),
                                                                 FechaNumeroOrden.Second.ToString("00"), SerieInfo.Serie)
                    NewOperationInfo.Observaciones10 = ""
                    NewOperationInfo.NumeroControl = NewOperationInfo.NumeroOrden
                    ' The payment account is fixed to "NO IDENTIFICADO" for every group.
                    NewOperationInfo.NumCtaPago = "NO IDENTIFICADO"
                    NewOperationInfo.Serie = SerieInfo
                    NewOperationInfo.BookId = SerieInfo.BookId
                    ' BookName is the header table name of the book that owns the series.
                    NewOperationInfo.BookName = BookBAL.GetBook(SerieInfo.BookId).HeaderTableName
                    NewOperationInfo.Sucursal = Sucursal
                    NewOperationInfo.UsoCFDI = OperationInfo.UsoCFDI
                End If

                Dim OperDetInfo As New CLS_OperacionDetalleInfo
                ' Each detail line of the source is set to OperDetInfo, altered and then added to
                ' the group's Detalle. The source's per-document amounts (ExtraNumerico1,
                ' ISHImporte, IvaRetenido) go into the line's ExtraNumerico2–4, so they stay
                ' visible per line after merging.
                For Each DetInfo As CLS_OperacionDetalleInfo In OperationInfo.Detalle
                    OperDetInfo = DetInfo
                    'Actualizamos la descripcion para las pre factura relacionadas
                    OperDetInfo.Descripcion = String.Format("{0} - {1}", OperationInfo.NumeroOrden, OperDetInfo.Descripcion)
                    OperDetInfo.ExtraNumerico2 = OperationInfo.ExtraNumerico1
                    OperDetInfo.ExtraNumerico3 = OperationInfo.ISHImporte
                    OperDetInfo.ExtraNumerico4 = OperationInfo.IvaRetenido
                    OperDetInfo.Observaciones8 = OperationInfo.NumeroOrden.Trim()
                    OperDetInfo.Observaciones9 = OperationInfo.Observaciones9

                    ' If the trimmed order number starts with a digit, the whole value goes to
                    ' ExtraNumerico10 and the source's Observaciones10 is kept. Otherwise the
                    ' first character is split off, so "A123" gives Observaciones10 "A" and
                    ' ExtraNumerico10 "123". An empty NumeroOrden makes Substring(0, 1) throw, and
                    ' the Catch below reports it.
                    If (IsNumeric(OperationInfo.NumeroOrden.Trim().Substring(0, 1))) Then
                        OperDetInfo.ExtraNumerico10 = OperationInfo.NumeroOrden.Trim()
                        OperDetInfo.Observaciones10 = OperationInfo.Observaciones10
                    Else
                        OperDetInfo.ExtraNumerico10 = OperationInfo.NumeroOrden.Trim().Substring(1)
                        OperDetInfo.Observaciones10 = OperationInfo.NumeroOrden.Trim().Substring(0, 1)
                    End If

                    'Agregamos los detalles de la preFactura a la grupal
                    NewOperationInfo.Detalle.Add(OperDetInfo)
                Next
                ' These header amounts accumulate over all sources, one addition per pre-invoice.
                ' ExtraNumerico2 is not summed; it keeps the first source's value.
                NewOperationInfo.ISHImporte += OperationInfo.ISHImporte
                NewOperationInfo.TotalIva += OperationInfo.TotalIva
                NewOperationInfo.ExtraNumerico1 += OperationInfo.ExtraNumerico1
                NewOperationInfo.ExtraNumerico3 += OperationInfo.ExtraNumerico3
                NewOperationInfo.Subtotal += OperationInfo.Subtotal
                NewOperationInfo.IvaRetenido += OperationInfo.IvaRetenido
                ' The source pre-invoice is deleted only after the group is saved, so an error
                ' partway leaves the sources in place.
                Fuentes.Add(OperationInfo)

                XtraProgressControl1.PerformStep()
                Application.DoEvents()
            Next
            ' The total is Subtotal + TotalIva + ISHImporte - IvaRetenido; the ExtraNumerico sums
            ' stay out of it. Subtotals 100 and 200, IVA 16 and 32, ISH 3 and 6 and retained VAT
            ' 10 and 20 give 300 + 48 + 9 - 30 = 327.
            NewOperationInfo.TotalImporte = NewOperationInfo.Subtotal + NewOperationInfo.TotalIva + NewOperationInfo.ISHImporte - NewOperationInfo.IvaRetenido
            ' A separate BAL instance with the system connection string performs the save and
            ' deletes. The series is fetched again from the last row's serie value.
            Dim OperacionBAL2 As New CLS_OperacionBAL
            OperacionBAL2.ConnectionString = LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString
            Dim SerieBAL2 As New CLS_SerieBAL
            Dim SerieInfo2 As New CLS_SerieInfo
            SerieInfo2 = SerieBAL2.GetSeriesBySerie(serie)

            ' The group is saved before any source is deleted. If a delete throws, the group stays
            ' saved together with the sources not yet deleted, and the Catch reports the error.
            OperacionBAL2.Save(SerieInfo2, NewOperationInfo)
            For Each Fuente As CLS_OperacionInfo In Fuentes
                OperacionBAL2.Delete(Fuente.BookId, Fuente.Id)
            Next

            ' The selection is cleared only when the grid still has rows. InitData then reloads
            ' the list, so the deleted sources disappear and the new group appears.
            If GridView1.RowCount > 0 Then TempGridCheckMarksSelection.ClearSelection()
            InitData()

            XtraProgressControl1.Visible = False
        Catch ex As Exception
            ' On any error the progress bar is hidden and the message is shown with the "Agrupar
            ' Factura" prefix.
            XtraProgressControl1.Visible = False
            MessageBox.Show(String.Format("Agrupar Factura: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Opens an editor for exactly one checked pre-invoice. The editor is chosen by the operation
    ''' type of its series. A selection of more than one row is cleared and nothing opens.
    ''' </summary>
    Private Sub EdicionManual()
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para Editar.",
                                "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para editar,{0}Debe seleccionar únicamente una pre-factura a editar.{0}No se realizará ninguna acción.", vbNewLine),
                                "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                TempGridCheckMarksSelection.ClearSelection()
                Exit Sub
            End If

            If TempGridCheckMarksSelection.SelectedCount > 0 Then

                Dim id = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("num_doc"), Integer)
                Dim serie = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("serie"), String)

                'Impresión del documento
                Dim OperacionBAL As New CLS_OperacionBAL
                Dim SerieBAL As New CLS_SerieBAL
                Dim SerieInfo As CLS_SerieInfo
                Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL

                SerieInfo = SerieBAL.GetSeriesBySerie(serie)
                Dim OperationInfo As CLS_OperacionInfo
                OperationInfo = OperacionBAL.GetOperacion(SerieInfo, id)

                ' Nothing opens when the series has no book (BookId of 0 or less), and in that
                ' case the selection and grid are left as they are.
                If SerieInfo.BookId > 0 Then
                    ' Payment-type series open xFEC501011. Every other type opens the eBook form
                    ' xEBC110014. Both forms receive the book and num_doc and run in
                    ' single-document mode.
                    If TipoComprobanteBAL.GetTipoComprobante(SerieInfo.OperationType).TipoOperacion = TipoOperacion.Pago Then
                        Dim xForm As New xFEC501011 With {.BookId = SerieInfo.BookId, .OnlyOneDocument = True, .DocumentNumber = id}
                        xForm.ShowDialog()
                    Else
                        Dim xForm As New MINETRA.WinForms.eBook.xEBC110014 With {.BookId = SerieInfo.BookId, .DocumentNumber = id, .OnlyOneDocument = True}
                        xForm.ShowDialog()
                    End If
                    ' The selection is cleared and the grid reloaded after the modal form closes,
                    ' so edits made in it appear in the list.
                    TempGridCheckMarksSelection.ClearSelection()
                    InitData()
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the pre-invoice editor for one checked row. Unlike EdicionManual, a multiple selection
    ''' is refused without clearing it.
    ''' </summary>
    Private Sub EdicionPrefactura()
        Try
            If TempGridCheckMarksSelection.SelectedCount > 0 Then
                If TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show("Debe seleccionar solo una Pre-Factura para Editar.")
                    Exit Sub
                End If

                Dim id = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("num_doc"), Integer)
                Dim serie = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("serie"), String)

                Dim OperationInfo As CLS_OperacionInfo
                Dim SerieBAL As New CLS_SerieBAL
                Dim SerieInfo As CLS_SerieInfo
                SerieInfo = SerieBAL.GetSeriesBySerie(serie)
                Dim OperacionBAL As New CLS_OperacionBAL
                OperationInfo = OperacionBAL.GetOperacion(SerieInfo, id)

                ' The editor opens only when the series has a book and GetOperacion returned an
                ' operation. Otherwise a single message covers both cases.
                If SerieInfo.BookId > 0 And Not OperationInfo Is Nothing Then
                    ' xForm is untyped, so OperationInfo and ShowDialog are bound at run time on
                    ' whichever editor is created. CFDI 3.3 uses xFEC500211_33, and every other
                    ' CFD version uses xFEC500211.
                    Dim xForm
                    If GeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                        xForm = New xFEC500211
                    Else
                        xForm = New xFEC500211_33
                    End If

                    xForm.OperationInfo = OperationInfo
                    xForm.ShowDialog()
                    TempGridCheckMarksSelection.ClearSelection()
                    InitData()
                Else
                    MessageBox.Show("No existe Información de la Serie o de la Pre-Factura.")
                End If
            Else
                MessageBox.Show("No a seleccionado ninguna Pre-Factura para Editar")
            End If
        Catch ex As Exception
            MessageBox.Show("bbtnEditar_ItemClick: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads FieldsOperation from the general configuration and, for each "|" entry, adds a
    ''' currency-formatted grid column and appends "expression as alias" to Campos. An empty setting
    ''' adds nothing.
    ''' </summary>
    Private Sub VerifyExtraColumnsOfOperation()
        Try
            Dim GeneralConfigInfo = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
            ' The raw setting is kept in the class field FieldOperation.
            FieldOperation = GeneralConfigInfo.FieldsOperation
            If FieldOperation <> "" Then
                Dim Columns As String() = FieldOperation.Split("|"c)
                For i As Integer = 0 To Columns.Count - 1
                    Dim newColumn = New GridColumn()
                    Dim field As String() = Columns(i).Split("&")
                    ' FieldsOperation holds "expression&alias" pairs separated by "|". For
                    ' example, "a.x&Total|a.y&Pago" builds Campos as "a.x as Total,a.y as Pago"
                    ' and adds the columns Total and Pago. A pair without "&" makes field(1)
                    ' throw, the Catch ends the loop with a message, and the columns added before
                    ' it stay.
                    Campos += String.Format("{0}{1} as {2}", IIf(Campos = "", "", ","), field(0), field(1))
                    newColumn.FieldName = field(1)
                    newColumn.Caption = field(1)
                    ' Both the column's summary and its cells use the format {0:c2}, currency with
                    ' two decimals.
                    newColumn.SummaryItem.DisplayFormat = "{0:c2}"
                    newColumn.DisplayFormat.FormatString = "{0:c2}"
                    newColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
                    GridView1.Columns.Add(newColumn)
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Campos Extra: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Opens the relate-documents form xFEC590110 for exactly one checked pre-invoice, passing its
    ''' series and num_doc. Zero or several selected rows are refused, and a multiple selection is
    ''' also cleared.
    ''' </summary>
    Private Sub BarLargeButtonItem3_ItemClick_1(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarLargeButtonItem3.ItemClick
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para Relacionar Documentos.",
                                "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para Relacionar Documentos,{0}Debe seleccionar únicamente una pre-factura a relacionar.{0}No se realizará ninguna acción.", vbNewLine),
                                "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                TempGridCheckMarksSelection.ClearSelection()
                Exit Sub
            End If

            If TempGridCheckMarksSelection.SelectedCount > 0 Then

                ' num_doc is converted to Double here, while the other handlers convert it to
                ' Integer.
                Dim id = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("num_doc"), Double)
                Dim serie = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView).Item("serie"), String)
                Dim OperacionBAL As New CLS_OperacionBAL
                Dim SerieBAL As New CLS_SerieBAL
                Dim SerieInfo As CLS_SerieInfo
                Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                Dim TipoComprobanteInfo As New CLS_TipoComprobanteInfo

                SerieInfo = SerieBAL.GetSeriesBySerie(serie)
                Dim OperationInfo As CLS_OperacionInfo
                OperationInfo = OperacionBAL.GetOperacion(SerieInfo, id)

                TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(SerieInfo.OperationType)

                ' A TipoOperacion of 0 is treated as an operation type not configured for the
                ' series, and the action stops before any form opens.
                If TipoComprobanteInfo.TipoOperacion = 0 Then
                    MessageBox.Show(String.Format("No tiene configurado el tipo de operación para este documento"),
                    "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                ' The form opens only when the series has a book. After it closes, the selection
                ' is cleared and the grid reloaded.
                If SerieInfo.BookId > 0 Then
                    Dim xForm As New xFEC590110 With {.SerieInfo = SerieInfo, .OperationId = id}
                    xForm.ShowDialog()

                    TempGridCheckMarksSelection.ClearSelection()
                    InitData()
                End If
            End If
        Catch ex As Exception
            ' Errors are reported with the "Relacionar Documentos" prefix, and the selection is
            ' left unchanged.
            MessageBox.Show(String.Format("Relacionar Documentos: {0}", ex.Message))
        End Try
    End Sub
End Class
