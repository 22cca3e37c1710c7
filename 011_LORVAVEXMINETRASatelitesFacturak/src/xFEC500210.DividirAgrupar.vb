' Handles actions on the pre-invoices checked in this form's grid: splitting one, grouping several
' into a new pre-invoice, opening one in an edit or document-relation form, and adding configured
' extra columns to the grid. Each action reads the checked rows through
' TempGridCheckMarksSelection. It takes their serie and num_doc, looks up the series with
' CLS_SerieBAL, and then loads the operation with CLS_OperacionBAL. The form-opening actions then
' clear the check marks and call InitData to reload the list. Grouping instead builds and saves a
' new operation itself, and only after that deletes its source pre-invoices.
Imports DevExpress.XtraPrinting
Imports LORVAVEX.PROCNASA.Entidades.Response
Imports LORVAVEX.MINETRA.CoreFoundation.CrystalReports.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CrystalReports.DataAccessObjects
Imports LORVAVEX.MINETRA.CoreFoundation.CrystalReports.IDataAccessObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.eReport
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataAccessObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.IDataAccessObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.PROCNASA.Entidades
Imports LORVAVEX.Comprobantes
Imports LORVAVEX.Comprobantes.Entidades
Imports System.Net.Mail
Imports System.Net.Mime
Imports LORVAVEX.Enumeraciones
Imports LORVAVEX.PROCNASA.Enumerations
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.Entidades.Data
Imports LORVAVEX.PROCNASA.Data
Imports System.Linq
Imports DevExpress.XtraEditors.Repository
Imports LORVAVEX.MINETRA.WinForms.Common


Partial Public Class xFEC500210
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Opens the split form for exactly one checked pre-invoice. The pre-invoice must have a
    ''' non-empty Referencia that does not start with the group prefix.
    ''' </summary>
    Private Sub BarLargeButtonItem3_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles DividirBarLargeButtonItem.ItemClick
        Dim Referencia As String
        Dim OperationBAL As CLS_OperacionBAL
        Dim SerieBAL As CLS_SerieBAL
        Dim SerieInfo As CLS_SerieInfo
        Dim TipoComprobanteBAL As CLS_TipoComprobanteBAL
        Dim xFE500215 As xFEC500215
        Dim X As Integer
        Dim NumeroControl As String
        Dim Serie As String
        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No ha seleccionado ninguna Pre-factura para Dividir")
                Exit Sub
            End If
            If TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show("Favor de seleccionar solo una Pre-factura para Dividir")
                Exit Sub
            End If
            Serie = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie"), String)
            For X = 1 To TempGridCheckMarksSelection.SelectedCount - 1
                If Serie <> TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie") Then
                    MessageBox.Show("No se permite agrupar Pre-Facturas con serie diferente")
                    Exit Sub
                End If
            Next
            ' A Referencia (control number) is required before splitting. An empty or DBNull value
            ' fails here, because DBNull.ToString() gives an empty string.
            If String.IsNullOrEmpty(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Referencia").ToString()) Then
                MessageBox.Show("Para dividir una cuenta se requiere caprurar Referencia(NoControl).")
                Exit Sub
            End If

            For X = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                Referencia = TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("Referencia").ToString()
                ' Mid takes the first five characters and ToUpper makes the test case-insensitive.
                ' The "Grupo..." NumeroOrden created by the grouping handler therefore matches.
                If Mid(Referencia, 1, 5).ToUpper = "GRUPO" Then
                    MessageBox.Show("No se permite dividir Pre-Facturas que ya esten agrupadas.")
                    Exit Sub
                End If
            Next

            NumeroControl = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc"), String)
            OperationBAL = New CLS_OperacionBAL
            SerieBAL = New CLS_SerieBAL
            SerieInfo = New CLS_SerieInfo
            TipoComprobanteBAL = New CLS_TipoComprobanteBAL
            ' The series record comes from the serie text. The operation is then loaded by that
            ' series plus num_doc, so both are needed to identify a pre-invoice.
            SerieInfo = SerieBAL.GetSeriesBySerie(Serie)
            xFE500215 = New xFEC500215
            ' CInt throws if num_doc is not numeric. The Catch below shows the exception
            ' message.
            xFE500215.OperationInfo = OperationBAL.GetOperacion(SerieInfo, CInt(NumeroControl))
            xFE500215.OperationInfo.Serie = SerieInfo

            ' Inside an MDI container the split form opens non-modally, so the selection reset and
            ' InitData below run right away rather than after the form closes. Otherwise
            ' ShowDialog blocks until the user finishes.
            If MdiParent IsNot Nothing Then
                xFE500215.MdiParent = MdiParent
                xFE500215.Show()
            Else
                xFE500215.ShowDialog()
            End If

            If GridView1.RowCount > 0 Then TempGridCheckMarksSelection.ClearSelection()
            Call InitData()
        Catch ex As Exception
            Dim E1 As Exception
            E1 = ex
            MessageBox.Show(String.Format("Dividir Factura: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Merges two or more checked pre-invoices of the same serie into one new pre-invoice. It saves
    ''' the new one and then deletes the sources.
    ''' </summary>
    Private Sub BarLargeButtonItem4_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles AgruparBarLargeButtonItem.ItemClick
        Dim Referencia As String
        Dim Serie As String
        Dim Numero As Integer
        Dim OperationBAL As CLS_OperacionBAL
        Dim TipoComprobanteBAL As CLS_TipoComprobanteBAL
        Dim OperationInfo As CLS_OperacionInfo
        Dim SerieInfo As CLS_SerieInfo
        Dim OperationInfoGroup As CLS_OperacionInfo
        Dim DetalleInfo As CLS_OperacionDetalleInfo
        Dim BookBL As CLS_Book
        Dim Surcursal As CLS_SurcursalInfo
        Dim SucursalDAO As CLS_SucursalDAO
        Dim SerieBAL As CLS_SerieBAL
        Dim OperacionEBAL As CLS_OperacionBAL
        Dim x As Integer
        Dim res As Integer
        Dim z As Integer
        Dim FechaGrupo As Date
        Dim Fuentes As New List(Of CLS_OperacionInfo)

        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No ha seleccionado ninguna Pre-factura para Agrupar")
                Exit Sub
            End If
            If TempGridCheckMarksSelection.SelectedCount = 1 Then
                MessageBox.Show("Favor de seleccionar mas de una Pre-factura para Agrupar")
                Exit Sub
            End If
            Serie = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie"), String)
            ' Each checked row after the first must share the first row's serie. One mismatch
            ' cancels the whole group before anything is loaded.
            For z = 1 To TempGridCheckMarksSelection.SelectedCount - 1
                If Serie <> TryCast(TempGridCheckMarksSelection.GetSelectedRow(z), DataRowView)("serie") Then
                    MessageBox.Show("No se permite agrupar Pre-Facturas con serie diferente")
                    Exit Sub
                End If
            Next
            ' Pre-invoices that are already groups are rejected. This stops a group from being
            ' nested inside another group.
            For x = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                Referencia = TryCast(TempGridCheckMarksSelection.GetSelectedRow(x), DataRowView)("Referencia").ToString()
                If Mid(Referencia, 1, 5).ToUpper = "GRUPO" Then
                    MessageBox.Show("No se permite agrupar Pre-Facturas que ya esten agrupadas.")
                    Exit Sub
                End If
            Next


            XtraProgressControl1.Visible = True
            XtraProgressControl1.BringToFront()
            XtraProgressControl1.Reset()
            ' The bar's maximum equals the number of checked rows, and PerformStep runs once per
            ' loaded source, so it fills as each source is processed. DoEvents lets the bar
            ' repaint during this synchronous work.
            XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
            Application.DoEvents()

            OperationInfoGroup = New CLS_OperacionInfo
            BookBL = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book

            Surcursal = New CLS_SurcursalInfo
            SucursalDAO = New CLS_SucursalDAO
            SucursalDAO.ConnectionString = CONFIG.SystemConnectionString
            ' The branch record is fetched once, before the loop, and every group gets this same
            ' branch, whatever branches the sources had.
            Surcursal = SucursalDAO.GetSucursal(1)

            For x = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                Numero = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(x), DataRowView)("num_doc"), Integer)
                Serie = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(x), DataRowView)("serie"), String)
                OperationBAL = New CLS_OperacionBAL
                SerieBAL = New CLS_SerieBAL
                TipoComprobanteBAL = New CLS_TipoComprobanteBAL
                SerieInfo = SerieBAL.GetSeriesBySerie(Serie)
                OperationInfo = OperationBAL.GetOperacion(SerieInfo, Numero)
                ' Header fields are copied from the first checked source only: payment data,
                ' currency, receiver, tax rates and UsoCFDI. Values from the later sources are not
                ' compared with these.
                If x = 0 Then
                    'Se llena el header con todos los datos incluyendo () no afectará en al momento de grabar la pre-factura ya que los cálculos estan hechos.
                    OperationInfoGroup.FechaFactura = Now
                    OperationInfoGroup.FormaPago = OperationInfo.FormaPago
                    OperationInfoGroup.MetodoPago = OperationInfo.MetodoPago
                    OperationInfoGroup.Moneda = OperationInfo.Moneda
                    ' Paridad is copied from the first source along with Moneda.
                    OperationInfoGroup.Paridad = OperationInfo.Paridad
                    OperationInfoGroup.Receptor = OperationInfo.Receptor
                    OperationInfoGroup.TasaIva = OperationInfo.TasaIva
                    OperationInfoGroup.ISHPorciento = OperationInfo.ISHPorciento
                    OperationInfoGroup.ExtraNumerico2 = OperationInfo.ExtraNumerico2
                    OperationInfoGroup.Observaciones1 = ""
                    OperationInfoGroup.Observaciones2 = ""
                    OperationInfoGroup.Observaciones3 = ""
                    OperationInfoGroup.Observaciones4 = ""
                    OperationInfoGroup.Observaciones5 = ""
                    OperationInfoGroup.Observaciones9 = ""
                    FechaGrupo = Now
                    ' The identifier is "Grupo" followed by a 14-digit timestamp (four-digit year,
                    ' then two digits each for month, day, hour, minute and second) and the serie
                    ' text. With serie "A" it reads "Grupo" plus 14 digits plus "A". The same
                    ' value is also used as NumeroControl.
                    OperationInfoGroup.NumeroOrden = String.Format("Grupo{0}{1}{2}{3}{4}{5}{6}", FechaGrupo.Year.ToString("0000"), FechaGrupo.Month.ToString("00"), FechaGrupo.Day.ToString("00"), FechaGrupo.Hour.ToString("00"), FechaGrupo.Minute.ToString("00"), FechaGrupo.Second.ToString("00"), SerieInfo.Serie)
                    OperationInfoGroup.Observaciones10 = ""
                    OperationInfoGroup.NumeroControl = OperationInfoGroup.NumeroOrden
                    OperationInfoGroup.NumCtaPago = "NO IDENTIFICADO"
                    OperationInfoGroup.Serie = SerieInfo
                    OperationInfoGroup.BookId = SerieInfo.BookId
                    ' BookName is the header table name of the book linked to the series.
                    OperationInfoGroup.BookName = BookBL.GetBook(SerieInfo.BookId).HeaderTableName
                    OperationInfoGroup.Sucursal = Surcursal
                    OperationInfoGroup.UsoCFDI = OperationInfo.UsoCFDI
                End If

                'Se llena el detalle.
                DetalleInfo = New CLS_OperacionDetalleInfo
                ' The source's own detail objects are changed in place and added to the group, so
                ' the group's detail holds the source's line items rather than copies.
                For Each DetalleInfo In OperationInfo.Detalle
                    ' Each description is prefixed with the source's order number. For example,
                    ' "F123" and "Servicio" become "F123 - Servicio", which shows which
                    ' pre-invoice each line came from.
                    DetalleInfo.Descripcion = String.Format("{0} - {1}", OperationInfo.NumeroOrden, DetalleInfo.Descripcion)
                    ' Per-source header amounts are copied onto every detail line of that source:
                    ' ExtraNumerico1, ISH amount, withheld VAT and Observaciones9. They stay
                    ' traceable after the headers are merged.
                    DetalleInfo.ExtraNumerico2 = OperationInfo.ExtraNumerico1
                    DetalleInfo.ExtraNumerico3 = OperationInfo.ISHImporte
                    DetalleInfo.ExtraNumerico4 = OperationInfo.IvaRetenido
                    DetalleInfo.Observaciones8 = OperationInfo.NumeroOrden.Trim
                    DetalleInfo.Observaciones9 = OperationInfo.Observaciones9

                    ' The trimmed order number is split into a numeric part and an optional
                    ' one-letter prefix. "456" gives 456, and Observaciones10 is copied from the
                    ' source. "F123" gives 123 with Observaciones10 = "F". An empty order number
                    ' makes Substring throw, and a non-numeric remainder makes CDec throw. Either
                    ' exception ends in the Catch, and nothing is saved.
                    If IsNumeric(OperationInfo.NumeroOrden.Trim.Substring(0, 1)) Then
                        DetalleInfo.ExtraNumerico10 = CDec(OperationInfo.NumeroOrden.Trim)
                        DetalleInfo.Observaciones10 = OperationInfo.Observaciones10
                    Else
                        DetalleInfo.ExtraNumerico10 = CDec(OperationInfo.NumeroOrden.Trim.Substring(1))
                        DetalleInfo.Observaciones10 = OperationInfo.NumeroOrden.Trim.Substring(0, 1)
                    End If

                    OperationInfoGroup.Detalle.Add(DetalleInfo)
                Next

                'Se Acumulan los calculos del detalle
                OperationInfoGroup.ISHImporte += OperationInfo.ISHImporte
                OperationInfoGroup.TotalIva += OperationInfo.TotalIva
                OperationInfoGroup.ExtraNumerico1 += OperationInfo.ExtraNumerico1
                OperationInfoGroup.ExtraNumerico3 += OperationInfo.ExtraNumerico3
                OperationInfoGroup.Subtotal += OperationInfo.Subtotal
                OperationInfoGroup.IvaRetenido += OperationInfo.IvaRetenido

                ' Each source pre-invoice is kept here and deleted only after the group is
                ' saved, so an exception partway through leaves the sources in place.
                Fuentes.Add(OperationInfo)
                XtraProgressControl1.PerformStep()
                Application.DoEvents()
            Next
            ' The total is Subtotal + TotalIva + ISHImporte - IvaRetenido, e.g.
            ' 1000 + 160 + 30 - 100 = 1090.
            OperationInfoGroup.TotalImporte = OperationInfoGroup.Subtotal + OperationInfoGroup.TotalIva + OperationInfoGroup.ISHImporte - OperationInfoGroup.IvaRetenido
            OperacionEBAL = New CLS_OperacionBAL
            OperacionEBAL.ConnectionString = CONFIG.SystemConnectionString
            SerieBAL = New CLS_SerieBAL
            SerieInfo = New CLS_SerieInfo
            ' The series is fetched again from Serie, which holds the last row's serie. The
            ' earlier check makes it the same for every source.
            SerieInfo = SerieBAL.GetSeriesBySerie(Serie)
            ' The group is saved first. Deleting the sources afterwards means a failed save leaves
            ' every source pre-invoice untouched.
            res = OperacionEBAL.Save(SerieInfo, OperationInfoGroup)
            For Each Fuente As CLS_OperacionInfo In Fuentes
                OperationBAL.Delete(Fuente.BookId, Fuente.Id)
            Next

            ' Clearing the marks before InitData keeps the reloaded list free of selections that
            ' refer to the deleted rows.
            If GridView1.RowCount > 0 Then TempGridCheckMarksSelection.ClearSelection()
            InitData()
            XtraProgressControl1.Visible = False

        Catch ex As Exception
            ' The progress bar is hidden on failure as well, so it does not stay over the grid.
            XtraProgressControl1.Visible = False
            MessageBox.Show(String.Format("Agrupar Factura: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Opens exactly one checked pre-invoice in the generic document editor for its book.
    ''' Payment-received types go to xFEC501011 instead.
    ''' </summary>
    Private Sub EdicionManual()
        Dim OperationId As Integer
        Dim Serie As String
        Dim OperationBAL As CLS_OperacionBAL
        Dim OperationInfo As CLS_OperacionInfo
        Dim SerieBAL As CLS_SerieBAL
        Dim SerieInfo As CLS_SerieInfo
        Dim xEBC110014 As LORVAVEX.MINETRA.WinForms.eBook.xEBC110014

        Try

            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para Editar.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            If TempGridCheckMarksSelection.SelectedCount > 1 Then
                ' Chr(13) & Chr(10) is a carriage return plus line feed, placed through {0} to
                ' split the message into three lines. The selection is cleared as well, so the
                ' user starts over.
                MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para editar,{0}Debe seleccionar únicamente una pre-factura a editar.{0}No se realizará ninguna acción.", Chr(13) & Chr(10)), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                TempGridCheckMarksSelection.ClearSelection()
                Exit Sub
            End If

            If TempGridCheckMarksSelection.SelectedCount > 0 Then
                OperationId = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc"), Integer)
                Serie = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie"), String)
                SerieBAL = New CLS_SerieBAL
                SerieInfo = SerieBAL.GetSeriesBySerie(Serie)
                OperationBAL = New CLS_OperacionBAL
                OperationInfo = OperationBAL.GetOperacion(SerieInfo, OperationId)
                ' A series without a positive BookId has no book to edit. In that case the method
                ' does nothing and shows no message.
                If SerieInfo.BookId > 0 Then

                    Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                    Dim TipoComprobanteInfo As New CLS_TipoComprobanteInfo
                    TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(SerieInfo.OperationType)
                    ' The series' operation type picks the editor. Received payments use
                    ' xFEC501011, and every other type uses xEBC110014. Both open in
                    ' single-document mode on that num_doc.
                    If TipoComprobanteInfo.TipoOperacion = TipoOperacion.PagosRecibidos Then
                        Dim FRM_FEC501011 As New xFEC501011
                        FRM_FEC501011.BookId = SerieInfo.BookId
                        FRM_FEC501011.OnlyOneDocument = True
                        FRM_FEC501011.DocumentNumber = OperationId
                        FRM_FEC501011.ShowDialog()
                    Else
                        xEBC110014 = New LORVAVEX.MINETRA.WinForms.eBook.xEBC110014
                        xEBC110014.BookId = SerieInfo.BookId
                        xEBC110014.DocumentNumber = OperationId
                        xEBC110014.OnlyOneDocument = True
                        xEBC110014.ShowDialog()
                    End If

                    TempGridCheckMarksSelection.ClearSelection()
                    Call InitData()
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message + "")
        End Try
    End Sub

    ''' <summary>
    ''' Opens one checked pre-invoice in the pre-invoice edit form that matches the configured CFD
    ''' version.
    ''' </summary>
    Private Sub EdicionPrefactura()
        Dim OperationId As Integer
        Dim Serie As String
        Dim OperationBAL As CLS_OperacionBAL
        Dim OperationInfo As CLS_OperacionInfo
        Dim SerieBAL As CLS_SerieBAL
        Dim SerieInfo As CLS_SerieInfo

        Try

            If TempGridCheckMarksSelection.SelectedCount > 0 Then

                If TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show("Debe seleccionar solo una Pre-Factura para Editar.")
                    Exit Sub
                End If

                OperationId = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc"), Integer)
                Serie = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie"), String)

                SerieBAL = New CLS_SerieBAL
                SerieInfo = SerieBAL.GetSeriesBySerie(Serie)

                OperationBAL = New CLS_OperacionBAL
                OperationInfo = OperationBAL.GetOperacion(SerieInfo, OperationId)

                ' A message is shown only when the series has no positive BookId or the operation
                ' could not be loaded. A series lookup that returns Nothing throws here instead,
                ' and the Catch reports it.
                If SerieInfo.BookId > 0 And Not OperationInfo Is Nothing Then
                    ' The form variable is declared as Object so that either form class can be
                    ' stored in it. The OperationInfo assignment and ShowDialog below are
                    ' therefore bound at run time.
                    Dim XFE500211 As Object
                    ' Any CFD version other than CFDI33 uses xFEC500211. CFDI33 uses
                    ' xFEC500211_33.
                    If GeneralConfig.CFDVersion <> CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then
                        XFE500211 = New xFEC500211
                    Else
                        XFE500211 = New xFEC500211_33
                    End If
                    XFE500211.OperationInfo = OperationInfo
                    XFE500211.ShowDialog()
                    TempGridCheckMarksSelection.ClearSelection()
                    Call InitData()
                Else
                    MessageBox.Show("No existe Información de la Serie o de la Pre-Factura.")
                End If
            Else
                MessageBox.Show("No a seleccionado ninguna Pre-Factura para Editar")
            End If

        Catch ex As Exception
            MessageBox.Show("bbtnEditar_ItemClick: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the configured extra fields and, for each one, adds a grid column and appends a select
    ''' expression to Campos.
    ''' </summary>
    Private Sub VerifyExtraColumnsOfOperation()
        Dim CamposExtra() As String

        Try
            Dim GeneralConfigBAL As New CLS_GeneralConfigBAL
            Dim GeneralConfigInfo As CLS_GeneralConfigInfo = GeneralConfigBAL.LoadGeneralConfiguracion
            FieldOperation = GeneralConfigInfo.FieldsOperation

            If FieldOperation <> "" Then

                ' FieldsOperation is a "|"-separated list of "expression&alias" pairs. For
                ' example, "a&Uno|b&Dos" adds the columns Uno and Dos and appends "a as Uno,b as
                ' Dos" to Campos, if Campos starts out empty.
                CamposExtra = FieldOperation.Split("|"c)

                For x = 0 To Enumerable.Count(CamposExtra) - 1

                    Dim dataExtraColumn As New DevExpress.XtraGrid.Columns.GridColumn
                    Dim CampoExtra() As String

                    ' An entry without "&" makes CampoExtra(1) throw. The Catch ends the loop
                    ' with a message, and columns added before it stay in the grid.
                    CampoExtra = CamposExtra(x).Split("&"c)
                    ' IIf puts a comma before every entry except when Campos is still empty.
                    ' Campos is appended to and never reset here, so each call adds its entries
                    ' again.
                    Campos += String.Format("{0}{1} as {2}", IIf(Campos = "", "", ","), CampoExtra(0), CampoExtra(1))

                    ' The column binds to the alias, so the data source must expose a field with
                    ' that exact alias name.
                    dataExtraColumn.FieldName = CampoExtra(1)
                    dataExtraColumn.Caption = CampoExtra(1)

                    ' The "{0:c2}" format with FormatType Custom shows the values and their
                    ' summary as currency with two decimal places.
                    dataExtraColumn.SummaryItem.DisplayFormat = "{0:c2}"
                    dataExtraColumn.DisplayFormat.FormatString = "{0:c2}"
                    dataExtraColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom

                    GridView1.Columns.Add(dataExtraColumn)

                Next

            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Campos Extra: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Opens the related-documents form for exactly one checked pre-invoice. Its series must have
    ''' an operation type configured and a book.
    ''' </summary>
    Private Sub BarLargeButtonItem3_ItemClick_1(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarLargeButtonItem3.ItemClick
        Dim OperationId As Double
        Dim Serie As String
        Dim SerieBAL As CLS_SerieBAL
        Dim SerieInfo As CLS_SerieInfo
        Dim OperationBAL As CLS_OperacionBAL
        Dim OperationInfo As CLS_OperacionInfo
        Dim TipoComprobanteBAL As CLS_TipoComprobanteBAL
        Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo
        Dim xEFC590110 As xFEC590110

        Try
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No se ha seleccionado ninguna Pre-Factura para Relacionar Documentos.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If


            If TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show(String.Format("Se ha seleccionado más de una Pre-Factura para Relacionar Documentos,{0}Debe seleccionar únicamente una pre-factura a relacionar.{0}No se realizará ninguna acción.", Chr(13) & Chr(10)), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                TempGridCheckMarksSelection.ClearSelection()
                Exit Sub
            End If

            If TempGridCheckMarksSelection.SelectedCount > 0 Then
                ' num_doc is read as a Double here. It is converted with CInt only for
                ' GetOperacion, and the form receives the Double value unchanged.
                OperationId = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc"), Double)
                Serie = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie"), String)
                SerieBAL = New CLS_SerieBAL
                SerieInfo = SerieBAL.GetSeriesBySerie(Serie)
                OperationBAL = New CLS_OperacionBAL
                OperationInfo = OperationBAL.GetOperacion(SerieInfo, CInt(OperationId))


                TipoComprobanteBAL = New CLS_TipoComprobanteBAL
                TipoComprobanteInfo = New CLS_TipoComprobanteInfo
                TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(SerieInfo.OperationType)
                ' An operation type of NA means the series has no document type configured. The
                ' user is told, and nothing opens.
                If TipoComprobanteInfo.TipoOperacion = TipoOperacion.NA Then

                    MessageBox.Show(String.Format("No tiene configurado el tipo de operación para este documento"), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Exit Sub

                End If

                ' As in the edit handlers, a series without a positive BookId does nothing and
                ' shows no message.
                If SerieInfo.BookId > 0 Then

                    xEFC590110 = New xFEC590110()
                    xEFC590110.SerieInfo = SerieInfo
                    xEFC590110.OperationId = OperationId
                    xEFC590110.ShowDialog()

                    TempGridCheckMarksSelection.ClearSelection()
                    InitData()
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("Relacionar Documentos: {0}", ex.Message))
        End Try
    End Sub
End Class
