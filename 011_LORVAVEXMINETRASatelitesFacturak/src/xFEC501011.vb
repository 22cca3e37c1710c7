' Records or edits a single-line advance-payment document for a branch and client. It splits an
' entered gross amount into subtotal, IVA and optional ISH, and saves it through the operation
' data layer. Load reads the tax configuration and the ANT001 concept into a detail line;
' CargarOperacionSerie then picks the series for BookId and, when DocumentNumber is positive,
' fills the controls from the stored operation. Edits to the amount or the tax checkboxes rerun
' ProcesarImporte, whose results GuardarOperacion copies into the operation. The lookup editors
' share one set of handlers that dispatch on each control's Tag. The caller sets BookId,
' DocumentNumber and OnlyOneDocument before the form loads and reads SavedDocumentNumber
' afterward.
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports LORVAVEX.PROCNASA.[GLOBAL]

Public Class xFEC501011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    ''' <summary>
    ''' Extra DataTable filter expression that CargarAyuda wraps in parentheses and joins with AND
    ''' in front of every help query; an empty or blank value adds nothing.
    ''' </summary>
    Protected PredefinedFilter As String = ""
    Private IsValid As Boolean = True
    ''' <summary>
    ''' When False, the next non-empty client code skips the catalog lookup in CargarLlenarCampos,
    ''' which then sets it back to True, so the skip happens once. Load clears it for existing
    ''' documents so the stored receptor data isn't replaced while the form is filled.
    ''' </summary>
    Private UpdateClient As Boolean = True
    ''' <summary>
    ''' ProcesarImporte writes Subtotal, IVA, ISH and Total and GuardarOperacion reads them, so a
    ''' save uses whatever the last recalculation left here.
    ''' </summary>
    Private IVApercent As Double = 0
    Private Importe As Double = 0
    Private IVA As Double = 0
    Private ISH As Double = 0
    Private Subtotal As Double = 0
    Private Total As Double = 0
    ''' <summary>
    ''' Nonzero only when Load found the interface configuration; otherwise it stays 0 and a checked
    ''' ISH adds nothing.
    ''' </summary>
    Private ISHPorciento As Double = 0
    Private sNum_Doc As String = String.Empty
    Private eClientBAL As CLS_ClienteBAL
    ''' <summary>
    ''' ClienteInfo and SucursalInfo are set by the lookup handlers. DataIsValid requires them for
    ''' new documents, and GuardarOperacion copies them into the operation when they are present.
    ''' </summary>
    Private ClienteInfo As CLS_ClienteInfo
    Private SucursalBAL As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SucursalBAL
    Private SucursalInfo As CLS_SurcursalInfo
    Private OperacionBAL As CLS_OperacionBAL
    ''' <summary>
    ''' The document being edited: the empty object from CargarOperacionSerie, or the stored
    ''' operation when DocumentNumber is positive. If it is Nothing, saving returns 0.
    ''' </summary>
    Private OperacionInfo As CLS_OperacionInfo
    Private SerieBAL As LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL
    Private SerieInfo As CLS_SerieInfo
    ''' <summary>
    ''' Detail line built at load from the ANT001 concept; it becomes the only line of a new
    ''' operation.
    ''' </summary>
    Private OperacionDetalleInfo As CLS_OperacionDetalleInfo
    Protected m_objBook As CLS_BookInfo
    Protected BitacoraBAL As CLS_Bitacora
    Private m_BookId As Integer
    Private m_num_doc As Integer
    ''' <summary>
    ''' When True, a successful save closes the form with DialogResult OK.
    ''' </summary>
    Private m_OneDocument As Boolean = False
    Protected m_BookDoc As CLS_Book_Document
    '*****************************************************************************************
    Property BookId() As Integer
        Get
            Return m_BookId
        End Get
        Set(value As Integer)
            m_BookId = value
        End Set
    End Property

    WriteOnly Property DocumentNumber As Integer
        Set(value As Integer)
            m_num_doc = value
        End Set
    End Property

    '*****************************************************************************************
    WriteOnly Property OnlyOneDocument() As Boolean
        Set(value As Boolean)
            m_OneDocument = value
        End Set
    End Property

    '*****************************************************************************************
    Property BookDocument() As CLS_Book_Document
        Get
            Return m_BookDoc
        End Get
        Set(value As CLS_Book_Document)
            m_BookDoc = value
        End Set
    End Property

    '*****************************************************************************************
    Property SavedDocumentNumber As Integer
    ''' <summary>
    ''' The order matters: UpdateClient must be cleared and the business objects created before
    ''' control texts are assigned, because those assignments raise EditValueChanged handlers that
    ''' use them. Any exception is shown as a warning, and the form stays open with whatever had
    ''' loaded so far.
    ''' </summary>
    Private Sub xFEC501011_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim dtAnticipo As DataTable
            ' The relative path is resolved against the current working directory. When the file
            ' is absent, ISHPorciento stays 0 and the ISH checkbox keeps its designer visibility.
            If System.IO.File.Exists("InterfaseHilton.exe") Then
                Dim InterfaceBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_GalbedexOnQBAL
                Dim InterfaceInfo As New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces.CLS_GalbedexOnQInfo
                InterfaceInfo = InterfaceBAL.LoadGeneralConfiguracion()
                ISHPorciento = InterfaceInfo.ISH
                DesglosarISHCheckEdit.Visible = True
            End If

            Me.FormNameBarStaticItem.Caption = Me.Name
            'Me.m_num_doc > 0 indica que se esta modificando documento existente
            If Me.m_num_doc > 0 Then
                UpdateClient = False
            End If
            'Catalogos y clases auxiliares
            SucursalBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SucursalBAL
            eClientBAL = New CLS_ClienteBAL
            BitacoraBAL = New CLS_Bitacora
            ' Defaults apply only to new documents; an existing one gets these values from the
            ' stored operation. The method-of-payment default is set only if that code exists in
            ' its catalog, so DataIsValid rejects a save when it doesn't.
            If Me.m_num_doc <= 0 Then
                'Definir valores por defecto
                Dim MetodoPagoBal As New LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_CFDIMetodoPagoBAL
                If MetodoPagoBal.ExisteEnCatalogo("PUE") Then
                    MetodoPagoTextEdit.Text = "PUE"
                End If
                UsoCFDIButtonEdit.Text = "P01"
            End If
            'Cargar informacion del Anticipo y verificar configuracion en catalogo de conceptos
            dtAnticipo = New CLS_BookDataset("eProduct", "num_doc>0 and Clave='ANT001'").HeaderTable
            If Not dtAnticipo Is Nothing AndAlso dtAnticipo.Rows.Count > 0 Then
                ' An Impuesto text of exactly "0" becomes 16. Other text converts to Double, so
                ' "0.00" yields 0 and sets the error below, while non-numeric text throws into the
                ' Load catch.
                IVApercent = If(dtAnticipo.Rows(0).Item("Impuesto").ToString = "0", "16", dtAnticipo.Rows(0).Item("Impuesto").ToString)
                If IVApercent = 0 Then
                    FieldsErrorProvider.SetError(DesglosarIVACheckEdit, "El concepto <ANT001> no tiene configurado el porcentaje del IVA")
                End If
                OperacionDetalleInfo = New CLS_OperacionDetalleInfo
                OperacionDetalleInfo.Identificacion = dtAnticipo.Rows(0).Item("Clave").ToString
                OperacionDetalleInfo.Descripcion = dtAnticipo.Rows(0).Item("Descripcion").ToString
                OperacionDetalleInfo.ClaveProdServ = dtAnticipo.Rows(0).Item("ClaveProdServ").ToString
                OperacionDetalleInfo.ClaveUnidad = dtAnticipo.Rows(0).Item("ClaveUnidad").ToString
                OperacionDetalleInfo.IvaPorciento = IVApercent
                OperacionDetalleInfo.Cantidad = 1
            End If
            Dim SucInfoLis As List(Of CLS_SurcursalInfo)
            ' The first branch returned becomes the default RFC. Assigning it raises
            ' EditValueChanged, which routes to CargarLlenarCampos.
            SucInfoLis = SucursalBAL.GetSucursales
            If Not IsNothing(SucInfoLis) AndAlso SucInfoLis.Count > 0 Then
                Me.SucRFCButtonEdit.Text = SucInfoLis(0).Rfc
            End If
            CargarOperacionSerie()
        Catch ex As Exception
            MessageBox.Show(String.Format("xFEC501011_Load: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Any edit of the amount recalculates the totals; non-numeric text throws in ProcesarImporte
    ''' and is only reported here.
    ''' </summary>
    Private Sub ImporteTextEdit_EditValueChanged(sender As Object, e As EventArgs) Handles ImporteTextEdit.EditValueChanged
        Try
            ProcesarImporte()
        Catch ex As Exception
            MessageBox.Show(String.Format("DesglosarIVACheckEdit_CheckedChanged: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Both tax checkboxes share this handler, so toggling either one recomputes the split from the
    ''' current amount.
    ''' </summary>
    Private Sub DesglosarIVACheckEdit_CheckedChanged(sender As Object, e As EventArgs) Handles DesglosarIVACheckEdit.CheckedChanged, DesglosarISHCheckEdit.CheckedChanged
        Try
            ProcesarImporte()
        Catch ex As Exception
            MessageBox.Show(String.Format("DesglosarIVACheckEdit_CheckedChanged: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub GuardarDocumentoBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles GuardarDocumentoBarButtonItem.ItemClick
        ' bEnableEvents, from the base form, also gates CargarAyuda. Clearing it blocks help
        ' windows and repeated saves while this save runs, and the Finally block restores it.
        If bEnableEvents Then
            Dim bSuccesful As Boolean = True
            Try
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                Me.ProgressBarEditItem.EditValue = RepositoryItemProgressBar1.Minimum
                Me.ProgressBarEditItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                Application.DoEvents()
                ' Moves focus off the editors so a value still being typed is posted, and its
                ' EditValueChanged handlers run, before DataIsValid reads the controls.
                Me.ProcessTabKey(True)
                Me.RibbonControl.Focus()
                If DataIsValid() Then
                    ' A result above zero counts as success; GuardarOperacion returns 0 when it
                    ' has no operation or detail line to write.
                    SavedDocumentNumber = GuardarOperacion()
                    If SavedDocumentNumber > 0 Then
                        MessageBox.Show("Documento guardado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBox.Show("No fue posible guardar el documento", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        bSuccesful = False
                    End If
                Else
                    bSuccesful = False
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("GuardarDocumentoBarButtonItem_ItemClick: {0}", ex.Message))
                bSuccesful = False
            Finally
                ' Finally runs on every path, resetting progress, caption, cursor and the event
                ' flag before deciding whether to close.
                If Not ProgressBarEditItem Is Nothing Then
                    ProgressBarEditItem.EditValue = RepositoryItemProgressBar1.Maximum
                End If
                If Not ProgressBarEditItem Is Nothing Then
                    ProgressBarEditItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                End If
                If Not ProgramMessageBarStaticItem Is Nothing Then
                    Me.ProgramMessageBarStaticItem.Caption = ""
                End If
                Application.DoEvents()
                Me.Cursor = Cursors.Default
                bEnableEvents = True
                Dim bSuccess As Boolean
                ' Only OnlyOneDocument mode closes the form with OK. A failed validation, a failed
                ' save or an error clears bSuccesful, so only a stored document closes it.
                bSuccess = If(Me.m_OneDocument, bSuccesful, False)
                If bSuccess Then
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Clears every mark first, then checks fields in a fixed order and stops at the first failure,
    ''' marking and usually focusing that control, so only one error shows at a time.
    ''' </summary>
    Private Function DataIsValid() As Boolean
        FieldsErrorProvider.SetError(SucRFCButtonEdit, Nothing)
        FieldsErrorProvider.SetError(IDClienteButtonEdit, Nothing)
        FieldsErrorProvider.SetError(RFCTextEdit, Nothing)
        FieldsErrorProvider.SetError(FormaPagoButtonEdit, Nothing)
        FieldsErrorProvider.SetError(ImporteTextEdit, Nothing)
        FieldsErrorProvider.SetError(MetodoPagoTextEdit, Nothing)
        FieldsErrorProvider.SetError(UsoCFDIButtonEdit, Nothing)
        FieldsErrorProvider.SetError(MonedaButtonEdit, Nothing)

        ' For a new document the text alone isn't enough: a SucursalInfo object must also have
        ' been loaded. A document with a positive DocumentNumber only needs the text.
        If String.IsNullOrEmpty(Me.SucRFCButtonEdit.Text.Trim) OrElse (IsNothing(SucursalInfo) AndAlso Not m_num_doc > 0) Then
            FieldsErrorProvider.SetError(Me.SucRFCButtonEdit, "No se ha definido la sucursal.")
            Me.SucRFCButtonEdit.Focus()
            Return False
        End If
        If String.IsNullOrEmpty(Me.IDClienteButtonEdit.Text.Trim) OrElse (IsNothing(ClienteInfo) AndAlso Not m_num_doc > 0) Then
            FieldsErrorProvider.SetError(Me.IDClienteButtonEdit, "No se ha definido al cliente.")
            Me.IDClienteButtonEdit.Focus()
            Return False
        End If
        ' Uses the same ClienteInfo condition as the client-code check above, so a new document
        ' without a client object fails there first and never reaches this one.
        If String.IsNullOrEmpty(Me.RFCTextEdit.Text.Trim) OrElse (IsNothing(ClienteInfo) AndAlso Not m_num_doc > 0) Then
            FieldsErrorProvider.SetError(Me.RFCTextEdit, "No se ha definido al cliente.")
            Me.RFCTextEdit.Focus()
            Return False
        End If
        If String.IsNullOrEmpty(Me.MonedaButtonEdit.Text.Trim) Then
            FieldsErrorProvider.SetError(Me.MonedaButtonEdit, "No se ha definido la moneda.")
            Me.MonedaButtonEdit.Focus()
            Return False
        End If
        If String.IsNullOrEmpty(Me.FormaPagoButtonEdit.Text.Trim) Then
            FieldsErrorProvider.SetError(Me.FormaPagoButtonEdit, "No se ha definido la forma de pago.")
            Me.FormaPagoButtonEdit.Focus()
            Return False
        End If
        If String.IsNullOrEmpty(Me.UsoCFDIButtonEdit.Text.Trim) Then
            FieldsErrorProvider.SetError(Me.UsoCFDIButtonEdit, "No se ha definido el uso CFDI")
            Me.UsoCFDIButtonEdit.Focus()
            Return False
        End If
        ' Unlike the other checks, this one marks the control without moving focus to it.
        If String.IsNullOrEmpty(Me.MetodoPagoTextEdit.Text.Trim) Then
            FieldsErrorProvider.SetError(Me.MetodoPagoTextEdit, "No se ha cargado el método de pago, verifique que exista en el catálogo correspondiente.")
            Return False
        End If
        If String.IsNullOrEmpty(Me.ImporteTextEdit.Text.Trim) Then
            FieldsErrorProvider.SetError(Me.ImporteTextEdit, "No se ha definido el importe.")
            Me.ImporteTextEdit.Focus()
            Return False
        End If
        ' CDbl throws on non-numeric text. The exception reaches the save handler's Catch, which
        ' shows it and counts the save as failed.
        If CDbl(Me.ImporteTextEdit.Text.Trim) = 0 Then
            FieldsErrorProvider.SetError(Me.ImporteTextEdit, "No se ha definido el importe.")
            Me.ImporteTextEdit.Focus()
            Return False
        End If
        If CDbl(Me.ImporteTextEdit.Text.Trim) < 0 Then
            FieldsErrorProvider.SetError(Me.ImporteTextEdit, "El importe no puede ser negativo.")
            Me.ImporteTextEdit.Focus()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Replaces SerieInfo and OperacionInfo with fresh objects first, so a new document ends with
    ''' an empty OperacionInfo for GuardarOperacion to fill.
    ''' </summary>
    Private Sub CargarOperacionSerie()
        SerieBAL = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL
        SerieInfo = New CLS_SerieInfo
        OperacionBAL = New CLS_OperacionBAL
        OperacionInfo = New CLS_OperacionInfo
        Dim folioControlBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_FoliosControlBAL
        Dim drsSeries() As DataRow
        Dim dtsSeries As DataTable
        dtsSeries = SerieBAL.GetSeriesTable
        If Not dtsSeries Is Nothing Then
            ' The series is taken from the first row whose BookId equals the form's BookId. With
            ' no match, SerieInfo stays the empty object created above.
            drsSeries = dtsSeries.Select(String.Format("BookId = {0}", m_BookId))
            If Not drsSeries Is Nothing And drsSeries.Length > 0 Then
                SerieInfo = SerieBAL.GetSerie(CInt(drsSeries(0)("NUM_DOC")))
            End If
        End If
        ' Stored data is loaded only when both a document number and a book are set.
        If m_num_doc > 0 AndAlso m_BookId > 0 Then
            If Not SerieInfo Is Nothing Then
                ' If GetOperacion returns Nothing, OperacionInfo becomes Nothing, nothing is
                ' filled, and later saves return 0.
                OperacionInfo = OperacionBAL.GetOperacion(SerieInfo, m_num_doc)
            End If
            If Not OperacionInfo Is Nothing Then
                'Cargar informacion del cliente
                Dim sucursalDAO As New CLS_SucursalDAO
                Dim dtSucursal As DataTable = sucursalDAO.GetSucursalesTable
                ' The branch is matched by name rather than key. Single quotes are doubled so the
                ' name can sit inside the Select string literal; with no match, SucursalInfo keeps
                ' its value.
                Dim drsSucursal() As DataRow = dtSucursal.Select(String.Format("Nombre = '{0}'", OperacionInfo.ExpedidoEn.Nombre.ToString.Trim.Replace("'", "''")))
                If Not drsSucursal Is Nothing And drsSucursal.Length > 0 Then
                    SucursalInfo = SucursalBAL.GetSucursal(CInt(drsSucursal(0)("NUM_DOC")))
                End If
                'si es un documento existente actualizar sucursal, folios, etc
                If Not SucursalInfo Is Nothing Then
                    Me.SucRFCButtonEdit.Text = SucursalInfo.Rfc
                    Me.SucNombreTextEdit.Text = SucursalInfo.Nombre
                End If
                ' These assignments raise EditValueChanged. For the client code, UpdateClient is
                ' False, so CargarLlenarCampos keeps the receptor values set here instead of
                ' reloading them from the catalog, then re-arms the lookup.
                Me.IDClienteButtonEdit.Text = OperacionInfo.Receptor.ClaveCliente.ToString.Trim
                Me.RFCTextEdit.Text = OperacionInfo.Receptor.Rfc.ToString.Trim
                Me.NombreComercialTextEdit.Text = OperacionInfo.Receptor.NombreComercial.ToString.Trim
                Me.RazonSocialTextEdit.Text = OperacionInfo.Receptor.RazonSocial.ToString.Trim
                Me.CorreoTextEdit.Text = OperacionInfo.Receptor.Email.ToString.Trim

                Me.FormaPagoButtonEdit.Text = OperacionInfo.FormaPago.ToString.Trim
                Me.MetodoPagoTextEdit.Text = OperacionInfo.MetodoPago.ToString.Trim
                Me.MonedaButtonEdit.Text = OperacionInfo.Moneda.ToString.Trim
                Me.TipoCambioTextEdit.Text = OperacionInfo.Paridad.ToString.Trim
                Me.UsoCFDIButtonEdit.Text = OperacionInfo.UsoCFDI.ToString.Trim
                Me.ReferenciaTextEdit.Text = OperacionInfo.NumeroOrden
                Me.DescripcionTextEdit.Text = OperacionInfo.Observaciones2.ToString.Trim
                ' Setting the amount and then each checkbox can run ProcesarImporte up to three
                ' times; the run after both checkboxes are set decides the totals. A stored
                ' nonzero tax amount is read as meaning that tax was broken out.
                Me.ImporteTextEdit.Text = OperacionInfo.TotalImporte
                Me.DesglosarISHCheckEdit.Checked = If(OperacionInfo.ISHImporte = 0, False, True)
                Me.DesglosarIVACheckEdit.Checked = If(OperacionInfo.TotalIva = 0, False, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the computed amounts and form values into OperacionInfo and writes them through
    ''' CLS_OperacionDAO. It returns the data layer's result, or 0 when there is nothing to write,
    ''' and rethrows errors with the method name prefixed.
    ''' </summary>
    Private Function GuardarOperacion() As Integer
        Try
            If IsNothing(OperacionInfo) Then
                Return 0
            End If
            ' A new operation gets the single ANT001 detail line; without that concept loaded,
            ' nothing is saved.
            If OperacionInfo.Id <= 0 Then
                If Not IsNothing(OperacionDetalleInfo) Then
                    OperacionDetalleInfo.ValorUnitario = Subtotal
                    OperacionDetalleInfo.Importe = Subtotal
                    ' When IVA isn't broken out, the line tax and rate are zero. If neither tax is
                    ' checked, the unit value equals the full amount.
                    OperacionDetalleInfo.IvaImporte = If(DesglosarIVACheckEdit.Checked = True, IVA, 0)
                    OperacionDetalleInfo.IvaPorciento = If(DesglosarIVACheckEdit.Checked = True, IVApercent, 0)
                    Dim Detalle As New List(Of CLS_OperacionDetalleInfo)
                    Detalle.Add(OperacionDetalleInfo)
                    OperacionInfo.Detalle = Detalle
                Else : Return 0
                End If
            Else
                ' An existing operation keeps its detail list and only the first line's amounts
                ' are replaced; an empty list blocks the save.
                If OperacionInfo.Detalle.Count > 0 Then
                    OperacionInfo.Detalle(0).ValorUnitario = Subtotal
                    OperacionInfo.Detalle(0).Importe = Subtotal
                    OperacionInfo.Detalle(0).IvaImporte = If(DesglosarIVACheckEdit.Checked = True, IVA, 0)
                    OperacionInfo.Detalle(0).IvaPorciento = If(DesglosarIVACheckEdit.Checked = True, IVApercent, 0)
                Else : Return 0
                End If
            End If

            ' Branch and client objects replace the stored ones only when a lookup loaded them;
            ' otherwise an existing operation keeps its own.
            If Not IsNothing(SucursalInfo) Then
                OperacionInfo.ExpedidoEn = SucursalInfo
            End If
            If Not IsNothing(ClienteInfo) Then
                OperacionInfo.Receptor = ClienteInfo
            End If
            If IsNothing(OperacionInfo.Receptor) = False Then
                OperacionInfo.Receptor.Email = Me.CorreoTextEdit.Text.Trim
            End If

            OperacionInfo.MetodoPago = MetodoPagoTextEdit.Text.Trim
            OperacionInfo.FormaPago = FormaPagoButtonEdit.Text.Trim
            ' Total is rounded on its own, so the stored Subtotal + IVA + ISH can differ from it
            ' by a cent.
            OperacionInfo.TotalImporte = Total
            OperacionInfo.Subtotal = Subtotal
            OperacionInfo.TasaIva = If(DesglosarIVACheckEdit.Checked = True, IVApercent, 0)
            OperacionInfo.TotalIva = If(DesglosarIVACheckEdit.Checked = True, IVA, 0)
            OperacionInfo.ISHImporte = If(DesglosarISHCheckEdit.Checked, ISH, 0)
            OperacionInfo.ISHPorciento = If(DesglosarISHCheckEdit.Checked = True, ISHPorciento, 0)
            OperacionInfo.Moneda = MonedaButtonEdit.Text.Trim
            ' A blank exchange rate leaves Paridad unchanged; non-numeric text throws.
            If Not String.IsNullOrEmpty(TipoCambioTextEdit.Text.Trim) Then
                OperacionInfo.Paridad = CDbl(TipoCambioTextEdit.Text.Trim)
            End If
            OperacionInfo.UsoCFDI = UsoCFDIButtonEdit.Text.Trim
            OperacionInfo.Version = "3.3"
            ' This is the value saved: the untrimmed text, replacing the trimmed one assigned
            ' above.
            OperacionInfo.Receptor.Email = CorreoTextEdit.Text
            OperacionInfo.Observaciones2 = DescripcionTextEdit.Text.Trim
            ' The reference text fills both the order number and the control number.
            OperacionInfo.NumeroOrden = ReferenciaTextEdit.Text.Trim
            OperacionInfo.NumeroControl = ReferenciaTextEdit.Text.Trim

            Dim bEsInsert As Boolean

            ' Insert or update is decided by Id alone, after every field has been copied.
            bEsInsert = OperacionInfo.Id <= 0
            Dim oOperacionDAO As New CLS_OperacionDAO()
            Dim nNumDoc As Integer

            If bEsInsert Then
                nNumDoc = oOperacionDAO.Insert(SerieInfo, OperacionInfo)
            Else
                nNumDoc = oOperacionDAO.Update(SerieInfo, OperacionInfo)
            End If

            Return nNumDoc

        Catch ex As Exception
            Throw New Exception(String.Format("GuardarOperacion: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Treats the typed amount as tax-inclusive and backs out the checked taxes: Subtotal = Importe
    ''' / (1 + (IVA% + ISH%) / 100). For example, 119 with IVA 16 and ISH 3 gives 119 / 1.19 = 100,
    ''' so IVA 16, ISH 3 and total 119; with only IVA checked, 116 gives 100 and 16.
    ''' </summary>
    Private Sub ProcesarImporte()
        Dim IvaISH As Double = 0
        ' Empty text counts as 0. Other text converts to Double; non-numeric text throws, and the
        ' calling handler shows the message.
        Importe = If(String.IsNullOrEmpty(ImporteTextEdit.Text.Trim), 0, CDbl(ImporteTextEdit.Text))
        Subtotal = Importe
        IVA = 0
        ISH = 0
        Total = Importe
        ' Without a BookId, nothing is computed: the amounts are copied from the loaded
        ' OperacionInfo, so editing the amount doesn't change the totals shown.
        If m_BookId > 0 Then
            If DesglosarIVACheckEdit.Checked Then
                IvaISH += IVApercent
            End If
            If DesglosarISHCheckEdit.Checked Then
                IvaISH += ISHPorciento
            End If
            Subtotal = Importe / (1 + (IvaISH / 100))
            If DesglosarIVACheckEdit.Checked Then
                IVA = Subtotal * (IVApercent / 100)
            End If
            If DesglosarISHCheckEdit.Checked Then
                ISH = Subtotal * (ISHPorciento / 100)
            End If
            Total = Subtotal + IVA + ISH
        Else
            Subtotal = OperacionInfo.Subtotal
            IVA = OperacionInfo.TotalIva
            ISH = OperacionInfo.ISHImporte
            Total = OperacionInfo.TotalImporte
        End If
        ' Each amount is rounded to two decimals separately, after Total was summed from the
        ' unrounded parts.
        Subtotal = Math.Round(Subtotal, 2)
        IVA = Math.Round(IVA, 2)
        ISH = Math.Round(ISH, 2)
        Total = Math.Round(Total, 2)
        SubtotalTextEdit.Text = Subtotal.ToString("C2")
        ' The tax box shows IVA and ISH together; 16.00 and 3.00 display as 19.00, in the current
        ' culture's currency format.
        IVATextEdit.Text = (IVA + ISH).ToString("C2")
        TotalTextEdit.Text = Total.ToString("C2")
    End Sub

    ''' <summary>
    ''' Double-click, the editor button and F4 (handled in KeyDown) all open the same catalog help.
    ''' </summary>
    Private Sub HelperButtonEdit_DoubleClick(sender As Object, e As EventArgs) Handles MonedaButtonEdit.DoubleClick, UsoCFDIButtonEdit.DoubleClick, _
        HelperButtonEdit.DoubleClick, SucRFCButtonEdit.DoubleClick, IDClienteButtonEdit.DoubleClick, FormaPagoButtonEdit.DoubleClick
        Try
            SeleccionarAyuda(sender)
        Catch ex As Exception
            MessageBox.Show(String.Format("HelperButtonEdit_DoubleClick: {0}", ex), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub HelperButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles MonedaButtonEdit.ButtonClick, UsoCFDIButtonEdit.ButtonClick,
        HelperButtonEdit.ButtonClick, SucRFCButtonEdit.ButtonClick, IDClienteButtonEdit.ButtonClick, FormaPagoButtonEdit.ButtonClick
        Try
            SeleccionarAyuda(sender)
        Catch ex As Exception
            MessageBox.Show(String.Format("HelperButtonEdit_ButtonClick: {0}", ex), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub HelperButtonEdit_KeyDown(sender As Object, e As KeyEventArgs) Handles MonedaButtonEdit.KeyDown, UsoCFDIButtonEdit.KeyDown,
        HelperButtonEdit.KeyDown, SucRFCButtonEdit.KeyDown, IDClienteButtonEdit.KeyDown, FormaPagoButtonEdit.KeyDown
        Try
            If e.KeyCode = Keys.F4 Then
                SeleccionarAyuda(sender)
            End If
            If e.KeyCode = Keys.Delete OrElse e.KeyCode = Keys.Back Then
                ' Delete or Backspace clears the whole field rather than one character; sender is
                ' late bound, so Text is resolved at run time. The clear raises EditValueChanged,
                ' which empties the dependent fields of the branch and client editors.
                sender.Text = String.Empty
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("HelperButtonEdit_KeyDown: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub HelperButtonEdit_EditValueChanged(sender As Object, e As EventArgs) Handles MonedaButtonEdit.EditValueChanged, UsoCFDIButtonEdit.EditValueChanged,
        HelperButtonEdit.EditValueChanged, SucRFCButtonEdit.EditValueChanged, IDClienteButtonEdit.EditValueChanged, FormaPagoButtonEdit.EditValueChanged
        Try
            ' Clears any validation mark on the edited control before filling dependent fields.
            FieldsErrorProvider.SetError(sender, Nothing)
            CargarLlenarCampos(sender)
        Catch ex As Exception
            MessageBox.Show(String.Format("HelperButtonEdit_EditValueChanged: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches on the control's Tag to the catalog book and columns for that lookup. The Tag is
    ''' saved first and written back at the end, so the dispatch key survives whatever the help
    ''' leaves in it.
    ''' </summary>
    Private Sub SeleccionarAyuda(sender As Object)
        Dim senderControl As Control = TryCast(sender, Control)
        If senderControl IsNot Nothing Then
            Dim tagName As String = CStr(senderControl.Tag)
            Select Case tagName
                Case "SUCURSAL"
                    Call CargarAyuda(sender, "eFact_Sucursales", CargarCamposAyudaSucursal())
                    ' The branch case reads Tag after the help. If it is still "SUCURSAL", the
                    ' method ends here; any other non-empty value is parsed as an integer branch
                    ' key, and non-numeric text throws.
                    If sender.Tag.ToString = "SUCURSAL" Then
                        Exit Sub
                    End If
                    If Not String.IsNullOrEmpty(sender.Tag.ToString) Then
                        SucursalInfo = SucursalBAL.GetSucursal(CInt(sender.Tag.ToString))
                        If Not SucursalInfo Is Nothing Then
                            SucNombreTextEdit.Text = SucursalInfo.Nombre
                        End If
                    End If
                Case "CLIENTE"
                    Call CargarAyuda(sender, "eClient", CargarCamposAyudaClientes())
                Case "MONEDA"
                    Call CargarAyuda(sender, "eCurrency", CargarCamposAyudaMoneda())
                Case "USOCFDI"
                    Call CargarAyuda(sender, "CFDIUsoCfdi", CargarCamposAyudaUsoCFDI())
                Case "FORMAPAGO"
                    Call CargarAyuda(sender, "CFDIFormaPago", CargarCamposAyudaFormaPago())
            End Select
            sender.Tag = tagName
        End If
    End Sub

    ''' <summary>
    ''' Opens catalog help on the given control, showing up to six columns from HeaderFields and
    ''' limiting rows with a filter string. It does nothing while bEnableEvents is False, and
    ''' because it clears the flag for its duration, it can't reenter itself.
    ''' </summary>
    Private Sub CargarAyuda(sender As Object, ByVal BookName As String, ByVal HeaderFields As CLS_Template_Field_Collection)
        Dim baseTmpField As New CLS_Template_Field_Collection
        Dim ph As CLS_PERFORMHELP
        Dim order As String = ""
        If Not bEnableEvents Then
            Exit Sub
        End If

        Try
            bEnableEvents = False
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            Dim books As New CLS_Book
            Dim book As CLS_BookInfo = books.GetBook(BookName)
            Dim table As String = book.HeaderTableName
            Dim helper As New CLS_TabEstInfo
            With helper
                .Description = "Ayuda de Documentos"
                .TableName = table

                If Not HeaderFields Is Nothing AndAlso HeaderFields.Count > 0 Then
                    baseTmpField = CLS_Template_Field_Collection.getBaseFields(HeaderFields)
                    If Not baseTmpField Is Nothing AndAlso baseTmpField.Count > 0 Then
                        Dim i As Integer = 0
                        ' Columns fill Field1 to Field6 in order, with each Description as the
                        ' header. Nothing entries don't use a slot, and entries after the sixth
                        ' are ignored.
                        For Each tmpField As CLS_Template_Fields In baseTmpField
                            If Not tmpField Is Nothing Then
                                Select Case i
                                    Case 0
                                        .Field1 = tmpField.FieldName
                                        .Header1 = tmpField.Description
                                    Case 1
                                        .Field2 = tmpField.FieldName
                                        .Header2 = tmpField.Description
                                    Case 2
                                        .Field3 = tmpField.FieldName
                                        .Header3 = tmpField.Description
                                    Case 3
                                        .Field4 = tmpField.FieldName
                                        .Header4 = tmpField.Description
                                    Case 4
                                        .Field5 = tmpField.FieldName
                                        .Header5 = tmpField.Description
                                    Case 5
                                        .Field6 = tmpField.FieldName
                                        .Header6 = tmpField.Description
                                End Select
                                i += 1
                            End If
                        Next
                    End If
                End If

                ' Builds the row filter. For example, a PredefinedFilter of "Tipo = 'A'" for an
                ' unrestricted user gives "(Tipo = 'A') AND num_doc > 0".
                order = IIf(Me.PredefinedFilter.Trim <> String.Empty, "(" & Me.PredefinedFilter & ") AND ", "")
                ' When Permisos(0) is False and Permisos(8) is True, rows are limited to the
                ' current login, with quotes doubled for the filter literal.
                If Not gUsuario.Permisos(0) AndAlso gUsuario.Permisos(8) Then
                    order = order & "usuario = '" & Replace(gUsuario.Login, "'", "''") & "' and num_doc > 0"
                Else
                    order = order & "num_doc > 0"
                End If
                ph = New CLS_PERFORMHELP(sender, helper, False, order, 0)
                ph.PerformHelp()

                ' If a value was picked, events are enabled just for the Tab move, so handlers
                ' that check bEnableEvents run during the focus change, then disabled again until
                ' Finally.
                If sender.Text.Trim <> "" Then
                    Me.bEnableEvents = True
                    Me.ProcessTabKey(True)
                    Me.bEnableEvents = False
                End If
            End With

        Catch ex As Exception
            ' Errors are rethrown with the method name prefixed; Finally still restores the cursor
            ' and the event flag.
            Throw New Exception(String.Format("CargarAyuda: {0}", ex.Message))
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    ''' <summary>
    ''' Fills the fields that depend on a branch or client code after the code changes; other tags
    ''' do nothing. Errors are rethrown with the method name prefixed for the calling handler to
    ''' show.
    ''' </summary>
    Private Sub CargarLlenarCampos(sender As Object)
        Try
            Dim senderControl As Control = TryCast(sender, Control)
            If senderControl IsNot Nothing Then
                Dim tagName As String = CStr(senderControl.Tag)
                Select Case tagName
                    Case "SUCURSAL"
                        If Not String.IsNullOrEmpty(CType(sender.Text, System.Object).trim) Then
                            Dim SucInfoLis As List(Of CLS_SurcursalInfo)
                            SucInfoLis = SucursalBAL.GetSucursales

                            If Not SucInfoLis Is Nothing Then
                                ' A branch already loaded with this RFC is kept; otherwise the
                                ' branch object and name come from the first entry of GetSucursales.
                                If SucursalInfo Is Nothing OrElse Trim(SucursalInfo.Rfc) <> CType(sender.Text, System.Object).Trim Then
                                    SucursalInfo = SucInfoLis(0)
                                End If
                                Me.SucNombreTextEdit.Text = SucursalInfo.Nombre

                            End If
                        Else
                            Me.SucNombreTextEdit.Text = String.Empty
                        End If
                    Case "CLIENTE"
                        ' The client is looked up only when UpdateClient is True, and UpdateClient
                        ' is re-armed either way.
                        If Not String.IsNullOrEmpty(CType(sender.Text, System.Object).trim) Then
                            If UpdateClient Then
                                Dim eClienteInfoLis As New List(Of CLS_ClienteInfo)
                                ' The probe object holds only the typed code as Id. If FindBy
                                ' returns no rows, it stays in ClienteInfo as is, so DataIsValid's
                                ' object check passes with it.
                                ClienteInfo = New CLS_ClienteInfo
                                ClienteInfo.Id = CType(sender.Text, System.Object).Trim
                                eClienteInfoLis = eClientBAL.FindBy(ClienteInfo)
                                If eClienteInfoLis.Count > 0 Then
                                    Me.RFCTextEdit.Text = eClienteInfoLis(0).Rfc.ToString.Trim
                                    Me.NombreComercialTextEdit.Text = eClienteInfoLis(0).NombreComercial.ToString.Trim
                                    Me.RazonSocialTextEdit.Text = eClienteInfoLis(0).RazonSocial.ToString.Trim
                                    Me.CorreoTextEdit.Text = eClienteInfoLis(0).Email.ToString.Trim
                                    ' A client without its own CFDI use keeps the value already in
                                    ' the field.
                                    UsoCFDIButtonEdit.Text = If(String.IsNullOrEmpty(eClienteInfoLis(0).UsoCFDI.ToString.Trim), Me.UsoCFDIButtonEdit.Text, eClienteInfoLis(0).UsoCFDI.ToString.Trim)
                                    ClienteInfo = eClienteInfoLis(0)
                                End If
                            End If
                            UpdateClient = True
                        Else
                            ' An emptied code clears the names, email and CFDI use, but leaves
                            ' RFCTextEdit and ClienteInfo as they were.
                            Me.NombreComercialTextEdit.Text = String.Empty
                            Me.RazonSocialTextEdit.Text = String.Empty
                            Me.CorreoTextEdit.Text = String.Empty
                            UsoCFDIButtonEdit.Text = String.Empty
                        End If
                End Select
                sender.Tag = tagName
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("CargarLlenarCampos: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Help columns for the client book: code, RFC, legal name and street, in the order CargarAyuda
    ''' maps them to Field1 to Field4.
    ''' </summary>
    Private Function CargarCamposAyudaClientes() As CLS_Template_Field_Collection
        Try
            Dim tmpHeadFields As New CLS_Template_Field_Collection
            Dim tmpField As CLS_Template_Fields

            tmpField = New CLS_Template_Fields
            tmpField.FieldName = "num_doc"
            tmpField.Description = "IdCliente"
            tmpField.BaseField = 1
            tmpHeadFields.Add(tmpField)

            tmpField = New CLS_Template_Fields
            tmpField.FieldName = "RFC"
            tmpField.Description = "RFC"
            tmpField.BaseField = 2
            tmpHeadFields.Add(tmpField)

            tmpField = New CLS_Template_Fields
            tmpField.FieldName = "RazonSocial"
            tmpField.Description = "Razón social"
            tmpField.BaseField = 3
            tmpHeadFields.Add(tmpField)

            tmpField = New CLS_Template_Fields
            tmpField.FieldName = "Calle"
            tmpField.Description = "Direccion"
            tmpField.BaseField = 4
            tmpHeadFields.Add(tmpField)

            Return tmpHeadFields
        Catch ex As Exception
            Throw New Exception(String.Format("CargarCamposAyudaClientes: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Help columns for payment forms: key and description.
    ''' </summary>
    Private Function CargarCamposAyudaFormaPago() As CLS_Template_Field_Collection
        Try
            Dim tmpHeadFields As New CLS_Template_Field_Collection
            Dim tmpField As CLS_Template_Fields

            tmpField = New CLS_Template_Fields
            tmpField.FieldName = "Clave"
            tmpField.Description = "Clave"
            tmpField.BaseField = 1
            tmpHeadFields.Add(tmpField)

            tmpField = New CLS_Template_Fields
            tmpField.FieldName = "Descripcion"
            tmpField.Description = "Descripción"
            tmpField.BaseField = 2
            tmpHeadFields.Add(tmpField)

            Return tmpHeadFields
        Catch ex As Exception
            Throw New Exception(String.Format("CargarCamposAyudaFormaPago: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Help columns for branches: RFC, name, municipality and state, mapped in that order.
    ''' </summary>
    Private Function CargarCamposAyudaSucursal() As CLS_Template_Field_Collection
        Try
            Dim tmpHeadFields As New CLS_Template_Field_Collection
            Dim tmpField As CLS_Template_Fields

            tmpField = New CLS_Template_Fields
            tmpField.FieldName = "RFC"
            tmpField.Description = "RFC"
            tmpField.BaseField = 1
            tmpHeadFields.Add(tmpField)

            tmpField = New CLS_Template_Fields
            tmpField.FieldName = "Nombre"
            tmpField.Description = "Sucursal"
            tmpField.BaseField = 2
            tmpHeadFields.Add(tmpField)

            tmpField = New CLS_Template_Fields
            tmpField.FieldName = "Municipio"
            tmpField.Description = "Municipio"
            tmpField.BaseField = 3
            tmpHeadFields.Add(tmpField)

            tmpField = New CLS_Template_Fields
            tmpField.FieldName = "Estado"
            tmpField.Description = "Estado"
            tmpField.BaseField = 4
            tmpHeadFields.Add(tmpField)

            Return tmpHeadFields
        Catch ex As Exception
            Throw New Exception(String.Format("CargarCamposAyudaSucursal: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' All three currency fields carry BaseField 1, unlike the numbered lists above; CargarAyuda
    ''' maps them in whatever order getBaseFields returns.
    ''' </summary>
    Private Function CargarCamposAyudaMoneda() As CLS_Template_Field_Collection
        Try
            Dim tmpHeadFields As New CLS_Template_Field_Collection
            Dim tmpField As CLS_Template_Fields

            tmpField = New CLS_Template_Fields
            tmpField.FieldName = "Currency05"
            tmpField.Description = "Moneda"
            tmpField.BaseField = 1
            tmpHeadFields.Add(tmpField)

            tmpField = New CLS_Template_Fields
            tmpField.FieldName = "Name05"
            tmpField.Description = "Nombre"
            tmpField.BaseField = 1
            tmpHeadFields.Add(tmpField)

            tmpField = New CLS_Template_Fields
            tmpField.FieldName = "ExchangeRate05"
            tmpField.Description = "Tipo de cambio"
            tmpField.BaseField = 1
            tmpHeadFields.Add(tmpField)

            Return tmpHeadFields
        Catch ex As Exception
            Throw New Exception(String.Format("CargarCamposAyudaMoneda: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Help columns for CFDI use: key and description, both with BaseField 1.
    ''' </summary>
    Private Function CargarCamposAyudaUsoCFDI() As CLS_Template_Field_Collection
        Try
            Dim tmpHeadFields As New CLS_Template_Field_Collection
            Dim tmpField As CLS_Template_Fields

            tmpField = New CLS_Template_Fields
            tmpField.FieldName = "Clave"
            tmpField.Description = "Clave"
            tmpField.BaseField = 1
            tmpHeadFields.Add(tmpField)

            tmpField = New CLS_Template_Fields
            tmpField.FieldName = "Descripcion"
            tmpField.Description = "Descripción"
            tmpField.BaseField = 1
            tmpHeadFields.Add(tmpField)

            Return tmpHeadFields
        Catch ex As Exception
            Throw New Exception(String.Format("CargarCamposAyudaUsoCFDI: {0}", ex.Message))
        End Try
    End Function
End Class
