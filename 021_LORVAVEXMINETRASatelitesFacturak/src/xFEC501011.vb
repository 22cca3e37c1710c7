' Drives a form that captures or edits a one-line invoice operation for a single concept,
' splitting an entered gross amount into subtotal, IVA and optional ISH. Load reads the tax rates
' and the concept template, sets default codes, picks a branch and then calls
' CargarOperacionSerie, which in edit mode fills every field from the stored operation. Amount and
' checkbox changes go through ProcesarImporte, which keeps the shared Subtotal, IVA, ISH and Total
' fields current. GuardarOperacion copies those figures and the form values into OperacionInfo and
' then inserts or updates it. Lookup editors share handlers that dispatch on each control's Tag to
' picker dialogs and to CargarLlenarCampos, which loads the branch or client record behind the
' typed key.
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.Summa
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.EVRERA.[GLOBAL]
Imports System.Linq

Public Class xFEC501011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    ''' <summary>
    ''' Extra row filter for the lookup dialogs; CargarAyuda wraps it in parentheses and ANDs it
    ''' before the permission filter. It is empty here, and being Protected a derived form can set
    ''' it.
    ''' </summary>
    Protected PredefinedFilter As String = ""

    Private IsValid As Boolean = True
    ''' <summary>
    ''' When False, the next client-key change skips the database lookup and then sets this back to
    ''' True; Load clears it in edit mode so that writing the stored receptor key does not replace
    ''' the stored receptor fields with the current client record.
    ''' </summary>
    Private UpdateClient As Boolean = True
    ''' <summary>
    ''' IVA rate in percent, read from the ANT001 concept in Load; it stays 0 when that concept is
    ''' not found.
    ''' </summary>
    Dim IVApercent As Double = 0
    ''' <summary>
    ''' Importe, IVA, ISH, Subtotal and Total are shared by ProcesarImporte, which recomputes them
    ''' on every amount or checkbox change, and GuardarOperacion, which stores them as they stand,
    ''' so a save uses the figures last shown.
    ''' </summary>
    Private Importe As Double = 0
    Dim IVA As Double = 0
    Dim ISH As Double = 0
    Dim Subtotal As Double = 0
    Dim Total As Double = 0
    ''' <summary>
    ''' ISH rate in percent; it is loaded only when the executable checked for in Load exists,
    ''' otherwise it stays 0 and a checked ISH box adds nothing.
    ''' </summary>
    Dim ISHPorciento As Double = 0
    Dim sNum_Doc As String = String.Empty

    Dim eClientBAL As CLS_ClienteBAL
    Dim ClienteInfo As CLS_ClienteInfo

    Dim SucursalBAL As CLS_SucursalBAL
    Dim SucursalInfo As CLS_SurcursalInfo

    ''' <summary>
    ''' OperacionBAL, OperacionInfo, SerieBAL and SerieInfo are recreated on each
    ''' CargarOperacionSerie call.
    ''' </summary>
    Dim OperacionBAL As CLS_OperacionBAL
    Dim OperacionInfo As CLS_OperacionInfo

    Dim SerieBAL As CLS_SerieBAL
    Dim SerieInfo As CLS_SerieInfo

    ''' <summary>
    ''' Template for the single detail line of a new operation, built from the ANT001 concept in
    ''' Load; GuardarOperacion returns 0 for a new document while this is Nothing.
    ''' </summary>
    Dim OperacionDetalleInfo As CLS_OperacionDetalleInfo

    Protected m_objBook As CLS_BookInfo
    Protected BitacoraBAL As CLS_Bitacora

    ''' <summary>
    ''' Book id used to pick the series in CargarOperacionSerie; it must be positive for
    ''' ProcesarImporte to split the amount and for a stored document to load.
    ''' </summary>
    Private m_BookId As Integer
    ''' <summary>
    ''' Number of the document to edit; a positive value puts Load, DataIsValid and
    ''' CargarOperacionSerie into edit mode, zero or less means a new document.
    ''' </summary>
    Private m_num_doc As Integer
    ''' <summary>
    ''' When True, a successful save closes the form with DialogResult OK.
    ''' </summary>
    Private m_OneDocument As Boolean = False

    Property BookId() As Integer
        Get
            Return m_BookId
        End Get
        Set(ByVal Value As Integer)
            m_BookId = Value
        End Set
    End Property

    WriteOnly Property DocumentNumber() As Integer
        Set(ByVal Value As Integer)
            m_num_doc = Value
        End Set
    End Property

    WriteOnly Property OnlyOneDocument() As Boolean
        Set(ByVal Value As Boolean)
            m_OneDocument = Value
        End Set
    End Property

    Protected m_BookDoc As CLS_Book_Document
    Property BookDocument() As CLS_Book_Document
        Get
            Return m_BookDoc
        End Get
        Set(ByVal Value As CLS_Book_Document)
            m_BookDoc = Value
        End Set
    End Property

#Region "Propiedades"

    ''' <summary>
    ''' Number returned by the DAO for the last save, zero or less when it failed; being Public, the
    ''' caller can read it after the form closes.
    ''' </summary>
    Private _SavedDocumentNumber As Integer
    Public Property SavedDocumentNumber() As Integer
        Get
            Return _SavedDocumentNumber
        End Get
        Set(ByVal value As Integer)
            _SavedDocumentNumber = value
        End Set
    End Property

#End Region

#Region "Metodos"

    ''' <summary>
    ''' Order matters here: SucursalBAL and eClientBAL are created before any editor text is set,
    ''' because writing the branch RFC or the client key fires EditValueChanged, whose handler uses
    ''' them; CargarOperacionSerie runs last so stored values override the defaults set above.
    ''' </summary>
    Private Sub xFEC501011_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The ISH rate and checkbox are turned on only when this file is present in the
            ' current directory; otherwise ISHPorciento stays 0 and the checkbox visibility is not
            ' changed here.
            If File.Exists("InterfaseHilton.exe") Then
                ISHPorciento = New CLS_GalbedexOnQBAL().LoadGeneralConfiguracion().ISH
                DesglosarISHCheckEdit.Visible = True
            End If

            FormNameBarStaticItem.Caption = Name
            ' Edit mode: suppresses the one client lookup fired when CargarOperacionSerie writes
            ' the stored client key.
            If m_num_doc > 0 Then
                UpdateClient = False
            End If
            SucursalBAL = New CLS_SucursalBAL()
            eClientBAL = New CLS_ClienteBAL()

            BitacoraBAL = New CLS_Bitacora()

            ' New documents default the payment method to PUE only if the catalog contains it; if
            ' not, the field stays empty and DataIsValid blocks saving with a catalog message. The
            ' use code defaults to P01 and may be replaced by the client's own use code.
            If m_num_doc <= 0 Then
                Dim bLoadOK As Boolean = New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_CFDIMetodoPagoBAL().ExisteEnCatalogo("PUE")
                If bLoadOK Then
                    MetodoPagoTextEdit.Text = "PUE"
                End If
                UsoCFDIButtonEdit.Text = "P01" 'por definir
            End If

            ' Reads the ANT001 concept row; with no row, OperacionDetalleInfo stays Nothing and
            ' IVApercent 0, so a new document cannot be saved.
            Dim ConceptoTable As DataTable = New CLS_BookDataset("eProduct", "num_doc>0 and Clave='ANT001'").HeaderTable
            If ConceptoTable IsNot Nothing AndAlso ConceptoTable.Rows.Count > 0 Then
                ' A stored rate of exactly "0" becomes 16, while any other text is converted to
                ' Double implicitly, e.g. "8" gives 8; text such as "0.00" is not equal to "0",
                ' converts to 0 and reaches the error marker below.
                IVApercent = If(ConceptoTable.Rows(0)("Impuesto").ToString = "0", "16", ConceptoTable.Rows(0)("Impuesto").ToString)
                If IVApercent = 0 Then
                    FieldsErrorProvider.SetError(DesglosarIVACheckEdit, "El concepto <ANT001> no tiene configurado el porcentaje del IVA")
                End If

                OperacionDetalleInfo = New CLS_OperacionDetalleInfo
                OperacionDetalleInfo.Identificacion = ConceptoTable.Rows(0)("Clave").ToString
                OperacionDetalleInfo.Descripcion = ConceptoTable.Rows(0)("Descripcion").ToString
                OperacionDetalleInfo.ClaveProdServ = ConceptoTable.Rows(0)("ClaveProdServ").ToString
                OperacionDetalleInfo.ClaveUnidad = ConceptoTable.Rows(0)("ClaveUnidad").ToString
                ' Quantity 1 means ValorUnitario and Importe both equal Subtotal when
                ' GuardarOperacion fills this line.
                OperacionDetalleInfo.IvaPorciento = IVApercent
                OperacionDetalleInfo.Cantidad = 1
            End If

            ' An empty list leaves the branch unset. Setting the RFC text fires EditValueChanged,
            ' which loads SucursalInfo through CargarLlenarCampos.
            Dim listSucursales As List(Of CLS_SurcursalInfo) = SucursalBAL.GetSucursales

            If Not IsNothing(listSucursales) AndAlso listSucursales.Count > 0 Then
                SucRFCButtonEdit.Text = listSucursales(0).Rfc
            End If

            ' Runs after the branch default so that, in edit mode, the stored branch replaces it.
            CargarOperacionSerie()
        Catch ex As Exception
            MessageBox.Show(String.Format("xFEC501011_Load: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Every amount edit recalculates the breakdown at once, keeping the totals shown and the
    ''' values saved in step.
    ''' </summary>
    Private Sub ImporteTextEdit_EditValueChanged(sender As Object, e As EventArgs) Handles ImporteTextEdit.EditValueChanged
        Try
            ProcesarImporte()
        Catch ex As Exception
            MessageBox.Show(String.Format("ImporteTextEdit_EditValueChanged: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Handles both tax checkboxes; toggling either re-splits the same gross amount, e.g. 116 with
    ''' IVA 16 percent checked gives subtotal 100 and IVA 16, unchecked gives subtotal 116 and IVA
    ''' 0.
    ''' </summary>
    Private Sub DesglosarIVACheckEdit_CheckedChanged(sender As Object, e As EventArgs) Handles DesglosarIVACheckEdit.CheckedChanged, DesglosarISHCheckEdit.CheckedChanged
        Try
            ProcesarImporte()
        Catch ex As Exception
            MessageBox.Show(String.Format("DesglosarIVACheckEdit_CheckedChanged: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' bEnableEvents works as a busy flag: while a save runs, a second click and CargarAyuda both
    ''' do nothing, and Finally sets it back to True whatever happens.
    ''' </summary>
    Private Sub GuardarDocumentoBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles GuardarDocumentoBarButtonItem.ItemClick
        If bEnableEvents Then
            Dim bDocSaved As Boolean = True
            Try
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor

                ProgressBarEditItem.EditValue = RepositoryItemProgressBar1.Minimum
                ProgressBarEditItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                ' DoEvents lets the progress bar paint before the blocking save starts.
                Application.DoEvents()

                ' Moving focus off the active editor and onto the ribbon commits a value still
                ' being typed, so its change handlers, including ProcesarImporte, run before
                ' validation reads the fields.
                Me.ProcessTabKey(True)
                RibbonControl.Focus()

                If DataIsValid() Then
                    ' The DAO result passes straight through, so any value of 0 or less counts as
                    ' a failed save.
                    SavedDocumentNumber = GuardarOperacion()
                    If SavedDocumentNumber > 0 Then
                        MessageBox.Show("Documento guardado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBox.Show("No fue posible guardar el documento", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        bDocSaved = False
                    End If
                Else
                    ' A failed validation, a save that returns zero or an error clears this flag,
                    ' so only a stored document closes the form in single-document mode.
                    bDocSaved = False
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("GuardarDocumentoBarButtonItem_ItemClick: {0}", ex.Message))
                bDocSaved = False
            Finally
                ' Progress display is reset in Finally so a failed save does not leave the bar
                ' showing.
                If ProgressBarEditItem IsNot Nothing Then ProgressBarEditItem.EditValue = RepositoryItemProgressBar1.Maximum
                If ProgressBarEditItem IsNot Nothing Then ProgressBarEditItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                If ProgramMessageBarStaticItem IsNot Nothing Then ProgramMessageBarStaticItem.Caption = ""
                Application.DoEvents()
                Me.Cursor = Cursors.Default
                bEnableEvents = True

                ' The close happens in Finally, after events are re-enabled, and only in
                ' single-document mode.
                If m_OneDocument Then
                    If bDocSaved Then
                        DialogResult = System.Windows.Forms.DialogResult.OK
                        Me.Close()
                    End If
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Checks fields in a fixed order and stops at the first failure, which gets an error marker
    ''' and, except for the payment method, the focus. Markers from earlier attempts are cleared
    ''' first so only the current problem shows.
    ''' </summary>
    Private Function DataIsValid() As Boolean
        FieldsErrorProvider.SetError(SucRFCButtonEdit, Nothing)
        FieldsErrorProvider.SetError(IDClienteButtonEdit, Nothing)
        FieldsErrorProvider.SetError(RFCTextEdit, Nothing)
        FieldsErrorProvider.SetError(RegimenRTextEdit, Nothing)
        FieldsErrorProvider.SetError(FormaPagoButtonEdit, Nothing)
        FieldsErrorProvider.SetError(ImporteTextEdit, Nothing)
        FieldsErrorProvider.SetError(MetodoPagoTextEdit, Nothing)
        FieldsErrorProvider.SetError(UsoCFDIButtonEdit, Nothing)
        FieldsErrorProvider.SetError(MonedaButtonEdit, Nothing)

        ' For a new document the loaded SucursalInfo and ClienteInfo must exist, not only the
        ' text; in edit mode the text is enough because GuardarOperacion keeps the stored branch
        ' and receptor when nothing new was loaded.
        If String.IsNullOrEmpty(SucRFCButtonEdit.Text.Trim) OrElse (SucursalInfo Is Nothing AndAlso m_num_doc <= 0) Then
            FieldsErrorProvider.SetError(SucRFCButtonEdit, "No se ha definido la sucursal.")
            SucRFCButtonEdit.Focus()
            Return False
        ElseIf String.IsNullOrEmpty(IDClienteButtonEdit.Text.Trim) OrElse (ClienteInfo Is Nothing AndAlso m_num_doc <= 0) Then
            FieldsErrorProvider.SetError(IDClienteButtonEdit, "No se ha definido al cliente.")
            IDClienteButtonEdit.Focus()
            Return False
        ElseIf String.IsNullOrEmpty(RFCTextEdit.Text.Trim) OrElse (ClienteInfo Is Nothing AndAlso m_num_doc <= 0) Then
            FieldsErrorProvider.SetError(RFCTextEdit, "No se ha definido al cliente.")
            RFCTextEdit.Focus()
            Return False
        ElseIf String.IsNullOrEmpty(RegimenRTextEdit.Text.Trim) OrElse (ClienteInfo Is Nothing AndAlso m_num_doc <= 0) Then
            FieldsErrorProvider.SetError(RegimenRTextEdit, "No se ha definido al cliente.")
            RegimenRTextEdit.Focus()
            Return False
        ElseIf String.IsNullOrEmpty(MonedaButtonEdit.Text.Trim) Then
            FieldsErrorProvider.SetError(MonedaButtonEdit, "No se ha definido la moneda.")
            MonedaButtonEdit.Focus()
            Return False
        ElseIf String.IsNullOrEmpty(FormaPagoButtonEdit.Text.Trim) Then
            FieldsErrorProvider.SetError(FormaPagoButtonEdit, "No se ha definido la forma de pago.")
            FormaPagoButtonEdit.Focus()
            Return False
        ElseIf String.IsNullOrEmpty(UsoCFDIButtonEdit.Text.Trim) Then
            FieldsErrorProvider.SetError(UsoCFDIButtonEdit, "No se ha definido el uso CFDI")
            UsoCFDIButtonEdit.Focus()
            Return False
        ElseIf String.IsNullOrEmpty(MetodoPagoTextEdit.Text.Trim) Then
            FieldsErrorProvider.SetError(MetodoPagoTextEdit, "No se ha cargado el método de pago, verifique que exista en el catálogo correspondiente.")
            Return False
        ElseIf String.IsNullOrEmpty(ImporteTextEdit.Text.Trim) Then
            FieldsErrorProvider.SetError(ImporteTextEdit, "No se ha definido el importe.")
            ImporteTextEdit.Focus()
            Return False
        ElseIf ImporteTextEdit.Text.Trim = 0 Then
            FieldsErrorProvider.SetError(ImporteTextEdit, "No se ha definido el importe.")
            ImporteTextEdit.Focus()
            Return False
        ElseIf ImporteTextEdit.Text.Trim < 0 Then
            FieldsErrorProvider.SetError(ImporteTextEdit, "El importe no puede ser negativo.")
            ImporteTextEdit.Focus()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' SerieInfo and OperacionInfo start as new empty objects, so with no matching series row
    ''' SerieInfo is still non-Nothing; a new OperacionInfo is the object GuardarOperacion later
    ''' inserts when its Id is not positive.
    ''' </summary>
    Private Sub CargarOperacionSerie()
        SerieBAL = New CLS_SerieBAL
        SerieInfo = New CLS_SerieInfo
        OperacionBAL = New CLS_OperacionBAL
        OperacionInfo = New CLS_OperacionInfo
        Dim foliosBAL = New CLS_FoliosControlBAL()

        ' Buscamos la serie
        Dim seriesTable = SerieBAL.GetSeriesTable()

        If seriesTable IsNot Nothing Then
            Dim foundRows() As DataRow
            ' Only the first series whose BookId equals the form's book id is used; with no match
            ' SerieInfo keeps its empty default.
            foundRows = seriesTable.Select(String.Format("BookId = {0}", m_BookId))

            If foundRows IsNot Nothing And foundRows.Length > 0 Then
                SerieInfo = SerieBAL.GetSerie(CInt(foundRows(0)("NUM_DOC")))

            End If
        End If

        ' Edit mode needs both a document number and a book id; otherwise the form stays a blank
        ' new document.
        If m_num_doc > 0 AndAlso m_BookId > 0 Then
            If SerieInfo IsNot Nothing Then
                ' The Nothing check below skips all field filling when no operation comes back.
                OperacionInfo = OperacionBAL.GetOperacion(SerieInfo, m_num_doc)
            End If

            If Not OperacionInfo Is Nothing Then
                Dim sucursalesTable = New CLS_SucursalDAO().GetSucursalesTable
                Dim foundRows() As DataRow
                ' The stored branch is matched by trimmed name; single quotes are doubled because
                ' DataTable.Select reads the value as a quoted string literal.
                foundRows = sucursalesTable.Select(String.Format("Nombre = '{0}'", OperacionInfo.ExpedidoEn.Nombre.ToString.Trim.Replace("'", "''")))

                If foundRows IsNot Nothing AndAlso foundRows.Length > 0 Then
                    SucursalInfo = SucursalBAL.GetSucursal(CInt(foundRows(0)("NUM_DOC")))
                End If

                ' Writing the RFC fires the branch EditValueChanged handler, which keeps this
                ' SucursalInfo because its RFC already matches the text.
                If SucursalInfo IsNot Nothing Then
                    SucRFCButtonEdit.Text = SucursalInfo.Rfc
                    SucNombreTextEdit.Text = SucursalInfo.Nombre
                End If

                ' This write fires the client handler, which skips the lookup because Load set
                ' UpdateClient to False, then re-arms it for later edits.
                IDClienteButtonEdit.Text = OperacionInfo.Receptor.ClaveCliente.ToString.Trim
                RFCTextEdit.Text = OperacionInfo.Receptor.Rfc.ToString.Trim
                NombreComercialTextEdit.Text = OperacionInfo.Receptor.NombreComercial.ToString.Trim
                RazonSocialTextEdit.Text = OperacionInfo.Receptor.RazonSocial.ToString.Trim
                RegimenRTextEdit.Text = OperacionInfo.Receptor.RegimenFiscalReceptor.ToString.Trim
                CorreoTextEdit.Text = OperacionInfo.Receptor.Email.ToString.Trim
                FormaPagoButtonEdit.Text = OperacionInfo.FormaPago.ToString.Trim
                MetodoPagoTextEdit.Text = OperacionInfo.MetodoPago.ToString.Trim
                MonedaButtonEdit.Text = OperacionInfo.Moneda.ToString.Trim
                TipoCambioTextEdit.Text = OperacionInfo.Paridad.ToString.Trim
                UsoCFDIButtonEdit.Text = OperacionInfo.UsoCFDI.ToString.Trim
                ReferenciaTextEdit.Text = OperacionInfo.NumeroOrden
                DescripcionTextEdit.Text = OperacionInfo.Observaciones2.ToString.Trim
                ' Triggers ProcesarImporte with the stored total as the gross amount; each
                ' checkbox write below that changes a state triggers it again, so the final split
                ' uses the stored total with the stored tax choices.
                ImporteTextEdit.Text = OperacionInfo.TotalImporte
                ' A tax box is checked exactly when the stored amount for that tax is non-zero.
                DesglosarISHCheckEdit.Checked = If(OperacionInfo.ISHImporte = Decimal.Zero, False, True)
                DesglosarIVACheckEdit.Checked = If(OperacionInfo.TotalIva = Decimal.Zero, False, True)

                Dim tipoFactorDAL As CLS_CFDITipoFactorDAL = New CLS_CFDITipoFactorDAL
                ' The factor type comes from the first detail line; setting the text fires
                ' TipoFactorButtonEdit_TextChanged, which for Exento unchecks IVA and
                ' recalculates.
                TipoFactorButtonEdit.Text = tipoFactorDAL.GetClaveById(OperacionInfo.Detalle(0).TipoIVATrasladado)

                If TipoFactorButtonEdit.Text = "Exento" Then
                    DesglosarIVACheckEdit.Enabled = False
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the DAO's insert or update result, or 0 when there is no detail line to write; it
    ''' reads Subtotal, IVA, ISH and Total as ProcesarImporte last left them. Exceptions are
    ''' rethrown with the method name prefixed to the message.
    ''' </summary>
    Private Function GuardarOperacion() As Integer
        Try
            ' With OperacionInfo Nothing the function ends without a Return and yields 0, which
            ' the save handler reports as a failure.
            If OperacionInfo IsNot Nothing Then
                ' Id 0 or less marks a document not yet stored, so its single detail line is built
                ' from the concept template.
                If OperacionInfo.Id <= 0 Then
                    If OperacionDetalleInfo IsNot Nothing Then
                        ' With quantity 1, unit value and line amount are both the subtotal, e.g.
                        ' 116 gross at 16 percent gives 100 for each and IVA 16.
                        OperacionDetalleInfo.ValorUnitario = Subtotal
                        OperacionDetalleInfo.Importe = Subtotal
                        OperacionDetalleInfo.IvaImporte = If(DesglosarIVACheckEdit.Checked, IVA, 0)
                        OperacionDetalleInfo.IvaPorciento = If(DesglosarIVACheckEdit.Checked, IVApercent, 0)
                        OperacionDetalleInfo.ObjetoImp = "02"
                        OperacionDetalleInfo.TipoIVATrasladado = GetTipoFactorId()

                        Dim listDetalle = New List(Of CLS_OperacionDetalleInfo)
                        listDetalle.Add(OperacionDetalleInfo)
                        OperacionInfo.Detalle = listDetalle


                    Else
                        Return 0
                    End If
                Else
                    ' Stored documents update only their first detail line; one with no lines is
                    ' not saved.
                    If OperacionInfo.Detalle.Count > 0 Then
                        OperacionInfo.Detalle(0).ValorUnitario = Subtotal
                        OperacionInfo.Detalle(0).Importe = Subtotal
                        OperacionInfo.Detalle(0).IvaImporte = If(DesglosarIVACheckEdit.Checked, IVA, 0)
                        OperacionInfo.Detalle(0).IvaPorciento = If(DesglosarIVACheckEdit.Checked, IVApercent, 0)
                        OperacionInfo.Detalle(0).TipoIVATrasladado = GetTipoFactorId()
                    Else
                        Return 0
                    End If
                End If

                ' Branch and receptor are replaced only when a record was loaded in this session;
                ' otherwise the stored ones are kept.
                If SucursalInfo IsNot Nothing Then
                    OperacionInfo.ExpedidoEn = SucursalInfo
                End If

                If ClienteInfo IsNot Nothing Then
                    OperacionInfo.Receptor = ClienteInfo
                End If

                If OperacionInfo.Receptor IsNot Nothing Then
                    OperacionInfo.Receptor.Email = CorreoTextEdit.Text.Trim
                End If
                OperacionInfo.MetodoPago = MetodoPagoTextEdit.Text.Trim
                OperacionInfo.FormaPago = FormaPagoButtonEdit.Text.Trim
                OperacionInfo.TotalImporte = Total
                OperacionInfo.Subtotal = Subtotal
                ' Tax rate and amount are written as 0 when the matching box is unchecked, even
                ' though IVApercent and ISHPorciento still hold their rates.
                OperacionInfo.TasaIva = If(DesglosarIVACheckEdit.Checked, IVApercent, 0)
                OperacionInfo.TotalIva = If(DesglosarIVACheckEdit.Checked, IVA, 0)
                OperacionInfo.ISHImporte = If(DesglosarISHCheckEdit.Checked, ISH, 0)
                OperacionInfo.ISHPorciento = If(DesglosarISHCheckEdit.Checked, ISHPorciento, 0)
                OperacionInfo.Moneda = MonedaButtonEdit.Text.Trim
                ' An empty exchange-rate field keeps the parity already in OperacionInfo; other
                ' text must convert with CDbl or the save fails with a message.
                If Not String.IsNullOrEmpty(TipoCambioTextEdit.Text.Trim) Then
                    OperacionInfo.Paridad = CDbl(TipoCambioTextEdit.Text.Trim)
                End If

                OperacionInfo.UsoCFDI = UsoCFDIButtonEdit.Text.Trim
                ' Version text follows the global CFDI setting: 4.0 for CFDI40, 3.3 for any other
                ' value.
                OperacionInfo.Version = If(gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40, "4.0", "3.3")
                OperacionInfo.Receptor.Email = CorreoTextEdit.Text
                OperacionInfo.Observaciones2 = DescripcionTextEdit.Text.Trim
                OperacionInfo.NumeroOrden = ReferenciaTextEdit.Text.Trim
                ' The reference text is stored both as order number and as control number.
                OperacionInfo.NumeroControl = ReferenciaTextEdit.Text.Trim
                OperacionInfo.ExportacionSAT = "01" 'Hardcodeado por el de momento 3-Jun-2020

                'Instanciar el DAO
                Dim operacionDAL As CLS_OperacionDAO = New CLS_OperacionDAO

                ' The same Id test as above picks insert for new documents and update for stored
                ' ones; the returned number becomes SavedDocumentNumber.
                If OperacionInfo.Id <= 0 Then
                    'Si el documento no tiene el Id Lo insertamos
                    Return operacionDAL.Insert(SerieInfo, OperacionInfo)
                Else
                    'si ya tiene el ID lo actualizamos
                    Return operacionDAL.Update(SerieInfo, OperacionInfo)
                End If
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("GuardarOperacion: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Splits the gross amount in ImporteTextEdit into a subtotal and taxes, both rates applied to
    ''' the same subtotal, then rounds each figure to two decimals and shows them; the tax box shows
    ''' IVA and ISH combined.
    ''' </summary>
    Private Sub ProcesarImporte()
        Dim sumaFactorIvaIsh As Double = 0

        ' Empty text counts as 0. Non-numeric text makes CDbl throw. Every caller catches this and
        ' shows it as a warning.
        Importe = If(String.IsNullOrEmpty(ImporteTextEdit.Text.Trim), 0, CDbl(ImporteTextEdit.Text))
        Subtotal = Importe
        IVA = 0
        ISH = 0
        Total = Importe


        ' With a positive book id the split is recalculated; otherwise the figures already in
        ' OperacionInfo are shown unchanged and the entered amount is not used.
        If Not m_BookId <= 0 Then

            If DesglosarIVACheckEdit.Checked Then
                sumaFactorIvaIsh += IVApercent
            End If

            If DesglosarISHCheckEdit.Checked Then
                sumaFactorIvaIsh += ISHPorciento
            End If

            'Calculamos el subtotal
            Subtotal = Importe / (1 + (sumaFactorIvaIsh / 100))

            If DesglosarIVACheckEdit.Checked Then
                IVA = Subtotal * (IVApercent / 100) 'calculamos el IVA
            End If

            If DesglosarISHCheckEdit.Checked Then
                ISH = Subtotal * (ISHPorciento / 100) 'calculamos el ISH
            End If

            Total = Subtotal + IVA + ISH 'Calculamos el Total
        Else
            Subtotal = OperacionInfo.Subtotal
            IVA = OperacionInfo.TotalIva
            ISH = OperacionInfo.ISHImporte
            Total = OperacionInfo.TotalImporte
        End If

        ' Each value is rounded on its own, after Total has been summed from the unrounded parts.
        Subtotal = Math.Round(Subtotal, 2)
        IVA = Math.Round(IVA, 2)
        ISH = Math.Round(ISH, 2)
        Total = Math.Round(Total, 2)

        SubtotalTextEdit.Text = Subtotal.ToString("C2") 'Mostramos el subtotal en pantalla
        IVATextEdit.Text = (IVA + ISH).ToString("C2") 'Mostramos los impuestos en pantalla
        TotalTextEdit.Text = Total.ToString("C2")

    End Sub

    ''' <summary>
    ''' Opens the factor-type catalog picker for the sender, reusing the catalog's help definition
    ''' but forcing a single Clave column.
    ''' </summary>
    Private Sub ShowTipoFactor(sender As Object)
        Try
            Dim tipoFactorDAL As CLS_CFDITipoFactorDAL = New CLS_CFDITipoFactorDAL

            Dim helpId As Integer = 0
            helpId = tipoFactorDAL.GetTipoFactorHelp

            Dim tabEstInfo As CLS_TabEstInfo = New CLS_HELP().GetHelp(helpId)
            tabEstInfo.Field1 = "Clave"
            tabEstInfo.Field2 = ""
            tabEstInfo.Header1 = "Clave"
            tabEstInfo.Header2 = ""
            Dim ph As CLS_PERFORMHELP = New CLS_PERFORMHELP(sender, tabEstInfo, False, "", 0)
            ph.PerformHelp()
        Catch ex As Exception
            Throw New Exception(String.Format("ShowTipoFactor: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Resolves the factor-type text currently shown to its catalog id for the detail line that
    ''' GuardarOperacion writes.
    ''' </summary>
    Private Function GetTipoFactorId() As Integer
        Dim tipoFactorId As Integer = 0
        Dim tipoFactorDAL As CLS_CFDITipoFactorDAL = New CLS_CFDITipoFactorDAL

        Try

            tipoFactorId = tipoFactorDAL.GetIdByClave(TipoFactorButtonEdit.Text)

        Catch ex As Exception
            Throw New Exception(String.Format("GetTipoFactorId: {0}", ex.Message))
        End Try

        Return tipoFactorId
    End Function


    ''' <summary>
    ''' All lookup editors share these handlers; the Tag on the control decides in SeleccionarAyuda
    ''' which catalog opens.
    ''' </summary>
    Private Sub HelperButtonEdit_DoubleClick(sender As Object, e As EventArgs) Handles SucRFCButtonEdit.DoubleClick, IDClienteButtonEdit.DoubleClick, MonedaButtonEdit.DoubleClick, UsoCFDIButtonEdit.DoubleClick, FormaPagoButtonEdit.DoubleClick, HelperButtonEdit.DoubleClick
        Try
            SeleccionarAyuda(sender)
        Catch ex As Exception
            MessageBox.Show(String.Format("HelperButtonEdit_DoubleClick: {0}", ex), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub HelperButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles SucRFCButtonEdit.ButtonClick, IDClienteButtonEdit.ButtonClick, MonedaButtonEdit.ButtonClick, UsoCFDIButtonEdit.ButtonClick, FormaPagoButtonEdit.ButtonClick, HelperButtonEdit.ButtonClick
        Try
            SeleccionarAyuda(sender)
        Catch ex As Exception
            MessageBox.Show(String.Format("HelperButtonEdit_ButtonClick: {0}", ex), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' F4 opens the picker; Delete or Backspace clears the whole value, which fires
    ''' EditValueChanged and, for the branch or client key, clears the fields filled from that
    ''' record.
    ''' </summary>
    Private Sub HelperButtonEdit_KeyDown(sender As Object, e As KeyEventArgs) Handles SucRFCButtonEdit.KeyDown, IDClienteButtonEdit.KeyDown, MonedaButtonEdit.KeyDown, UsoCFDIButtonEdit.KeyDown, FormaPagoButtonEdit.KeyDown, HelperButtonEdit.KeyDown
        Try
            If e.KeyCode = Keys.F4 Then
                SeleccionarAyuda(sender)
            End If
            If e.KeyCode = Keys.Delete OrElse e.KeyCode = Keys.Back Then
                sender.Text = String.Empty
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("HelperButtonEdit_KeyDown: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Any value change removes the field's error marker and reloads the record behind the key.
    ''' </summary>
    Private Sub HelperButtonEdit_EditValueChanged(sender As Object, e As EventArgs) Handles SucRFCButtonEdit.EditValueChanged, IDClienteButtonEdit.EditValueChanged, MonedaButtonEdit.EditValueChanged, UsoCFDIButtonEdit.EditValueChanged, FormaPagoButtonEdit.EditValueChanged, HelperButtonEdit.EditValueChanged
        Try
            FieldsErrorProvider.SetError(sender, Nothing)
            CargarLlenarCampos(sender)
        Catch ex As Exception
            MessageBox.Show(String.Format("HelperButtonEdit_EditValueChanged: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' The Tag is saved first and restored at the end because the picker may change it; for
    ''' branches a changed Tag is read as the key of the chosen branch.
    ''' </summary>
    Private Sub SeleccionarAyuda(sender As Object)
        Dim ctrl As Control = TryCast(sender, Control)
        Dim oldTag As String
        If ctrl IsNot Nothing Then
            oldTag = ctrl.Tag
            Select Case oldTag
                Case "SUCURSAL"
                    Call CargarAyuda(sender, "eFact_Sucursales", CargarCamposAyudaSucursal())
                    ' An unchanged Tag means nothing was picked, so the current branch stays.
                    If sender.Tag.ToString = "SUCURSAL" Then
                        Exit Sub
                    End If

                    If Not String.IsNullOrEmpty(sender.Tag.ToString) Then
                        SucursalInfo = SucursalBAL.GetSucursal(sender.Tag.ToString)

                        If SucursalInfo IsNot Nothing Then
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
            sender.Tag = oldTag
        End If
    End Sub

    ''' <summary>
    ''' Builds a picker definition for a book's header table, maps up to six base fields to its
    ''' numbered columns, adds the permission filter and shows the dialog. It does nothing while
    ''' bEnableEvents is False, which also blocks nested calls while the dialog is open.
    ''' </summary>
    Private Sub CargarAyuda(ByVal sender As Object, ByVal BookName As String, ByVal HeaderFields As CLS_Template_Field_Collection)
        Dim baseFields = New CLS_Template_Field_Collection
        Dim filter As String = ""
        Dim sHeaderTable As String
        Dim HeaderTableInfo As CLS_TabEstInfo
        Dim HeaderTableRow As CLS_TabEstInfo

        If bEnableEvents Then
            Try
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor

                sHeaderTable = New CLS_Book().GetBook(BookName).HeaderTableName()

                HeaderTableInfo = New CLS_TabEstInfo
                HeaderTableRow = HeaderTableInfo
                With HeaderTableRow
                    .Description = "Ayuda de Documentos"
                    .TableName = sHeaderTable
                    If Not HeaderFields Is Nothing Then
                        If HeaderFields.Count > 0 Then
                            baseFields = CLS_Template_Field_Collection.getBaseFields(HeaderFields)
                            If Not baseFields Is Nothing Then
                                If baseFields.Count > 0 Then
                                    Dim i As Integer = 0
                                    ' Columns are filled in order of the base fields; a seventh or
                                    ' later field falls outside the Select Case and is not shown.
                                    For Each field As CLS_Template_Fields In baseFields
                                        If Not field Is Nothing Then
                                            Select Case i
                                                Case 0
                                                    .Field1 = field.FieldName
                                                    .Header1 = field.Description
                                                Case 1
                                                    .Field2 = field.FieldName
                                                    .Header2 = field.Description
                                                Case 2
                                                    .Field3 = field.FieldName
                                                    .Header3 = field.Description
                                                Case 3
                                                    .Field4 = field.FieldName
                                                    .Header4 = field.Description
                                                Case 4
                                                    .Field5 = field.FieldName
                                                    .Header5 = field.Description
                                                Case 5
                                                    .Field6 = field.FieldName
                                                    .Header6 = field.Description
                                            End Select
                                            i += 1
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If

                    ' Example: a PredefinedFilter of x = 1 with a full-access user gives (x = 1)
                    ' AND num_doc > 0.
                    filter = IIf(PredefinedFilter.Trim() <> String.Empty, "(" + PredefinedFilter + ")" + " AND ", "")
                    ' Permisos(0) allows every row with num_doc > 0; without it, Permisos(8)
                    ' limits rows to the signed-in login, with quotes doubled for the filter
                    ' literal; with neither flag nothing is appended.
                    If (Not gUsuario.Permisos(0)) Then
                        If gUsuario.Permisos(8) Then
                            filter += "usuario = '" + Replace(gUsuario.Login, "'", "''") + "' and num_doc > 0"
                        End If
                    Else
                        filter += "num_doc > 0"
                    End If

                    Dim ph As CLS_PERFORMHELP = New CLS_PERFORMHELP(sender, HeaderTableInfo, False, filter)
                    ph.PerformHelp()
                    ' After a pick, events are briefly re-enabled so handlers gated on
                    ' bEnableEvents can react while focus moves to the next control; Finally
                    ' re-enables them in every case.
                    If sender.Text.Trim <> "" Then
                        bEnableEvents = True
                        Me.ProcessTabKey(True)
                        bEnableEvents = False
                    End If

                End With
            Catch ex As Exception
                Throw New Exception(String.Format("CargarAyuda: {0}", ex.Message))
            Finally
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Loads the record behind a branch or client key and fills the fields beside it; empty text
    ''' clears those fields. Exceptions are rethrown with the method name prefixed.
    ''' </summary>
    Private Sub CargarLlenarCampos(sender As Object)
        Try
            Dim ctrl As Control = TryCast(sender, Control)
            Dim oldTag As String
            If ctrl IsNot Nothing Then
                oldTag = ctrl.Tag
                Select Case oldTag
                    Case "SUCURSAL"
                        If Not String.IsNullOrEmpty(sender.Text.trim) Then
                            Dim listSucursales As List(Of CLS_SurcursalInfo) = SucursalBAL.GetSucursales
                            If listSucursales Is Nothing Then
                                Exit Select
                            End If

                            ' A branch already loaded with this RFC is kept; otherwise the first
                            ' branch in the list is used.
                            If SucursalInfo Is Nothing OrElse Trim(SucursalInfo.Rfc) <> sender.Text.trim Then
                                SucursalInfo = listSucursales(0)
                            End If
                            SucNombreTextEdit.Text = SucursalInfo.Nombre
                        Else
                            SucNombreTextEdit.Text = String.Empty
                        End If

                    Case "CLIENTE"
                        If Not String.IsNullOrEmpty(sender.Text.trim) Then
                            ' The client is looked up through FindBy with the trimmed text as Id;
                            ' with no match ClienteInfo remains the search object holding only
                            ' that Id.
                            If UpdateClient Then
                                Dim eClientInfos = New List(Of CLS_ClienteInfo)
                                ClienteInfo = New CLS_ClienteInfo
                                ClienteInfo.Id = sender.Text.Trim
                                eClientInfos = eClientBAL.FindBy(ClienteInfo)
                                If eClientInfos.Count > 0 Then
                                    RFCTextEdit.Text = eClientInfos(0).Rfc.ToString.Trim
                                    NombreComercialTextEdit.Text = eClientInfos(0).NombreComercial.ToString.Trim
                                    RazonSocialTextEdit.Text = eClientInfos(0).RazonSocial.ToString.Trim
                                    RegimenRTextEdit.Text = eClientInfos(0).RegimenFiscalReceptor.ToString.Trim
                                    CorreoTextEdit.Text = eClientInfos(0).Email.ToString.Trim
                                    CliCodigoPostalTextEdit.Text = eClientInfos(0).DomicilioFical.CodigoPostal
                                    ' The client's own use code replaces the current one only when
                                    ' it is non-empty, so the P01 default survives for clients
                                    ' without one.
                                    UsoCFDIButtonEdit.Text = If(String.IsNullOrEmpty(eClientInfos(0).UsoCFDI.ToString.Trim), UsoCFDIButtonEdit.Text, eClientInfos(0).UsoCFDI.ToString.Trim)
                                    ClienteInfo = eClientInfos(0)
                                End If
                            End If
                            ' Re-armed after every change, so only the first client edit after
                            ' Load skips the lookup.
                            UpdateClient = True
                        Else
                            NombreComercialTextEdit.Text = String.Empty
                            RazonSocialTextEdit.Text = String.Empty
                            CorreoTextEdit.Text = String.Empty
                            UsoCFDIButtonEdit.Text = String.Empty
                        End If
                End Select
                sender.Tag = oldTag
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("CargarLlenarCampos: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Column list for the client picker: id, RFC, business name, street and tax regime, numbered 1
    ''' to 5 as base fields.
    ''' </summary>
    Private Function CargarCamposAyudaClientes() As CLS_Template_Field_Collection
        Try
            Dim fieldsArray = New CLS_Template_Field_Collection
            Dim field As CLS_Template_Fields = New CLS_Template_Fields

            field.FieldName = "num_doc"
            field.Description = "IdCliente"
            field.BaseField = 1
            fieldsArray.Add(field)

            field = New CLS_Template_Fields
            field.FieldName = "RFC"
            field.Description = "RFC"
            field.BaseField = 2
            fieldsArray.Add(field)

            field = New CLS_Template_Fields
            field.FieldName = "RazonSocial"
            field.Description = "Razón social"
            field.BaseField = 3
            fieldsArray.Add(field)

            field = New CLS_Template_Fields
            field.FieldName = "Calle"
            field.Description = "Direccion"
            field.BaseField = 4
            fieldsArray.Add(field)

            field = New CLS_Template_Fields
            field.FieldName = "RegimenFiscalReceptor"
            field.Description = "Regimen Fiscal Receptor"
            field.BaseField = 5
            fieldsArray.Add(field)

            Return fieldsArray
        Catch ex As Exception
            Throw New Exception(String.Format("CargarCamposAyudaClientes: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Column list for the payment-form picker: code and description.
    ''' </summary>
    Private Function CargarCamposAyudaFormaPago() As CLS_Template_Field_Collection
        Try
            Dim fieldsArray = New CLS_Template_Field_Collection
            Dim field As CLS_Template_Fields = New CLS_Template_Fields

            field.FieldName = "Clave"
            field.Description = "Clave"
            field.BaseField = 1
            fieldsArray.Add(field)

            field = New CLS_Template_Fields
            field.FieldName = "Descripcion"
            field.Description = "Descripción"
            field.BaseField = 2
            fieldsArray.Add(field)

            Return fieldsArray
        Catch ex As Exception
            Throw New Exception(String.Format("CargarCamposAyudaFormaPago: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Column list for the branch picker: RFC, name, municipality and state, numbered 1 to 4.
    ''' </summary>
    Private Function CargarCamposAyudaSucursal() As CLS_Template_Field_Collection
        Try
            Dim fieldsArray = New CLS_Template_Field_Collection
            Dim field As CLS_Template_Fields = New CLS_Template_Fields

            field.FieldName = "RFC"
            field.Description = "RFC"
            field.BaseField = 1
            fieldsArray.Add(field)

            field = New CLS_Template_Fields
            field.FieldName = "Nombre"
            field.Description = "Sucursal"
            field.BaseField = 2
            fieldsArray.Add(field)

            field = New CLS_Template_Fields
            field.FieldName = "Municipio"
            field.Description = "Municipio"
            field.BaseField = 3
            fieldsArray.Add(field)

            field = New CLS_Template_Fields
            field.FieldName = "Estado"
            field.Description = "Estado"
            field.BaseField = 4
            fieldsArray.Add(field)

            Return fieldsArray
        Catch ex As Exception
            Throw New Exception(String.Format("CargarCamposAyudaSucursal: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Column list for the currency picker: code, name and exchange rate, all three marked as base
    ''' field 1.
    ''' </summary>
    Private Function CargarCamposAyudaMoneda() As CLS_Template_Field_Collection
        Try
            Dim fieldsArray = New CLS_Template_Field_Collection
            Dim field As CLS_Template_Fields = New CLS_Template_Fields

            field.FieldName = "Currency05"
            field.Description = "Moneda"
            field.BaseField = 1
            fieldsArray.Add(field)

            field = New CLS_Template_Fields
            field.FieldName = "Name05"
            field.Description = "Nombre"
            field.BaseField = 1
            fieldsArray.Add(field)

            field = New CLS_Template_Fields
            field.FieldName = "ExchangeRate05"
            field.Description = "Tipo de cambio"
            field.BaseField = 1
            fieldsArray.Add(field)

            Return fieldsArray
        Catch ex As Exception
            Throw New Exception(String.Format("CargarCamposAyudaMoneda: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Column list for the CFDI use picker: code and description, both marked as base field 1.
    ''' </summary>
    Private Function CargarCamposAyudaUsoCFDI() As CLS_Template_Field_Collection
        Try
            Dim fieldsArray = New CLS_Template_Field_Collection
            Dim field As CLS_Template_Fields = New CLS_Template_Fields

            field.FieldName = "Clave"
            field.Description = "Clave"
            field.BaseField = 1
            fieldsArray.Add(field)

            field = New CLS_Template_Fields
            field.FieldName = "Descripcion"
            field.Description = "Descripción"
            field.BaseField = 1
            fieldsArray.Add(field)

            Return fieldsArray
        Catch ex As Exception
            Throw New Exception(String.Format("CargarCamposAyudaUsoCFDI: {0}", ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' Factor-type editors follow the same click, double-click and F4 pattern as the lookup
    ''' editors, but open ShowTipoFactor.
    ''' </summary>
    Private Sub TipoFactorButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles TipoFactorButtonEdit.ButtonClick
        Try
            ShowTipoFactor(sender)
        Catch ex As Exception
            MessageBox.Show(String.Format("TipoFactorButtonEdit_ButtonClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub TipoFactorButtonEdit_DoubleClick(sender As Object, e As EventArgs) Handles TipoFactorButtonEdit.DoubleClick
        Try
            ShowTipoFactor(sender)
        Catch ex As Exception
            MessageBox.Show(String.Format("TipoFactorButtonEdit_DoubleClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub TipoFactorButtonEdit_KeyDown(sender As Object, e As KeyEventArgs) Handles TipoFactorButtonEdit.KeyDown
        Try
            If e.KeyCode = Keys.F4 Then
                ShowTipoFactor(sender)
            End If
            If e.KeyCode = Keys.Delete OrElse e.KeyCode = Keys.Back Then
                sender.Text = String.Empty
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("TipoFactorButtonEdit_KeyDown: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' An Exento factor forces IVA off: the box is unchecked and disabled and the breakdown
    ''' recomputed; any other text re-enables it. Unchecking also fires CheckedChanged, so
    ''' ProcesarImporte runs twice in that case.
    ''' </summary>
    Private Sub TipoFactorButtonEdit_TextChanged(sender As Object, e As EventArgs) Handles TipoFactorButtonEdit.TextChanged
        Try
            If TipoFactorButtonEdit.Text = "Exento" Then
                If DesglosarIVACheckEdit.Checked Then
                    DesglosarIVACheckEdit.Checked = False
                    ProcesarImporte()
                End If
                DesglosarIVACheckEdit.Enabled = False
            Else
                DesglosarIVACheckEdit.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("TipoFactorButtonEdit_TextChanged: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

#End Region


End Class
