' Sets up and refreshes the CFDI 3.3 and CCE catalogue books for the application named Facturak.
' ActualizarBooksCFDI33 does the setup work on the books and templates. It builds the structures
' for 25 catalogues and attaches lookup helps to templates. It then rewrites field settings on
' each series' template, sets operation types on voucher types, and adds menu and ribbon entries.
' DescargarCatalogosCfdi33 runs that first, then adjusts the client and product books, then
' reloads every catalogue through SaveCatalogo. SaveCatalogo opens one connection and transaction
' that TruncateLista, BulkIns and UpdateBulk all share, so each catalogue is replaced as one unit.
' Progress text goes to a DevExpress wait form shown over the caller's form.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports System.Data.SqlClient

Namespace Business
''' <summary>
''' Holds no state: every method creates its own business-layer objects and connections, so
''' instances can be created freely. DescargarCatalogosCfdi33 fixes the order that a full setup
''' follows.
''' </summary>
Public Class CLS_CFDIMaster
    Sub New()

    End Sub
    ''' <summary>
    ''' Runs the full setup in a fixed order: structures and helps first, then the client and
    ''' product field changes, then the catalogue data load. The form argument only parents the wait
    ''' form. Each catalogue is saved in its own transaction. If one SaveCatalogo throws, catalogues
    ''' saved before it stay replaced and the rest keep their old rows. The wait form is then closed
    ''' and the error is shown in a message box rather than rethrown.
    ''' </summary>
    Public Sub DescargarCatalogosCfdi33(form As System.Windows.Forms.Form)
        Dim bk As New eBOOK.BusinessLayer.CLS_Book

        Try
            ' ActualizarBooksCFDI33 catches its own exceptions and shows them, so a failure there
            ' does not stop the steps below.
            ActualizarBooksCFDI33(form)
            ' Both helpers also catch and show their own errors, and each changes only the fields
            ' it finds.
            ActualizarBookClientesCfdi333()
            ActualizarBookProductosCfdi333()

            Dim AppName As String = "Facturak"
            ' One business object per catalogue. Each GetData supplies the DataTable whose columns
            ' SaveCatalogo copies by name into the book's table, so those column names must exist
            ' there.
            Dim _catAduana = New BusinessLayer.CLS_CFDIAduanaBAL
            Dim _catClaveProdServ = New BusinessLayer.CLS_CFDIClaveProdServBAL
            Dim _catClaveUnidad = New BusinessLayer.CLS_CFDIClaveUnidadBAL
            Dim _catCodigoPostal = New BusinessLayer.CLS_CFDICodigoPostalBAL
            Dim _catCodigoPostal2 = New BusinessLayer.CLS_CFDICodigoPostal2BAL
            Dim _catFormaPago = New BusinessLayer.CLS_CFDIFormaPagoBAL
            Dim _catImpuesto = New BusinessLayer.CLS_CFDIImpuestoBAL
            Dim _catMetodoPago = New BusinessLayer.CLS_CFDIMetodoPagoBAL
            Dim _catMoneda = New BusinessLayer.CLS_CFDIMonedaBAL
            Dim _catNumPedimento = New BusinessLayer.CLS_CFDINumPedimentoAduanaBAL
            Dim _catPais = New Business.CLS_CFDIPaisBAL
            Dim _catPatenteAduanal = New BusinessLayer.CLS_CFDIPatenteAduanalBAL
            Dim _catRegimenFiscal = New BusinessLayer.CLS_CFDIRegimenFiscalBAL
            Dim _catTipoComprobante = New BusinessLayer.CLS_CFDITipoComprobanteBAL
            Dim _catTipoFactor = New BusinessLayer.CLS_CFDITipoFactorBAL
            Dim _catTipoRelacion = New BusinessLayer.CLS_CFDITipoRelacionBAL
            Dim _catUsoCfdi = New BusinessLayer.CLS_CFDIUsoCfdiBAL

            Dim _catCCEColonia = New BusinessLayer.CLS_CCEColoniaBAL
            Dim _catCCEEstado = New BusinessLayer.CLS_CCEEstadoBAL
            Dim _catCCEIncoterm = New BusinessLayer.CLS_CCEIncotermBAL
            Dim _catCCELocalidad = New BusinessLayer.CLS_CCELocalidadBAL
            Dim _catCCEMotivoTraslado = New BusinessLayer.CLS_CCEMotivoTrasladoBAL
            Dim _catCCEMunicipio = New BusinessLayer.CLS_CCEMunicipioBAL
            Dim _catCCEUnidadAduana = New BusinessLayer.CLS_CCEUnidadAduanaBAL
            Dim _catCCEFraccionArancelaria = New BusinessLayer.CLS_CCEFraccionArancelariaBAL

            ' ShowForm opens the wait form over the caller's form. Every SetWaitFormDescription
            ' below goes through SplashScreenManager.Default while that form is open.
            DevExpress.XtraSplashScreen.SplashScreenManager.ShowForm(form, GetType(WaitForm1), True, True, False)
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CFDIAduana")
            ' The first argument is a book name, not a table name. SaveCatalogo resolves the table
            ' through it and also reads the book's Id, so it must name an existing book.
            SaveCatalogo("CFDIAduana", _catAduana.GetData)
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CFDIClaveProdServ")
            SaveCatalogo("CFDIClaveProdServ", _catClaveProdServ.GetData)
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CFDIClaveUnidad")
            SaveCatalogo("CFDIClaveUnidad", _catClaveUnidad.GetData)
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CFDICodigoPostal")
            SaveCatalogo("CFDICodigoPostal", _catCodigoPostal.GetData)
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CFDICodigoPostal2")
            SaveCatalogo("CFDICodigoPostal2", _catCodigoPostal2.GetData)
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CFDIFormaPago")
            SaveCatalogo("CFDIFormaPago", _catFormaPago.GetData)
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CFDIImpuesto")
            SaveCatalogo("CFDIImpuesto", _catImpuesto.GetData)
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CFDIMetodoPago")
            SaveCatalogo("CFDIMetodoPago", _catMetodoPago.GetData)
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CFDIMoneda")
            SaveCatalogo("CFDIMoneda", _catMoneda.GetData)
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CFDINumPedimentoAduana")
            SaveCatalogo("CFDINumPedimentoAduana", _catNumPedimento.GetData)
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CFDIPais")
            SaveCatalogo("CFDIPais", _catPais.GetData)
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CFDIPatenteAduanal")
            SaveCatalogo("CFDIPatenteAduanal", _catPatenteAduanal.GetData)
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CFDIRegimenFiscal")
            SaveCatalogo("CFDIRegimenFiscal", _catRegimenFiscal.GetData)
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CFDITipoComprobante")
            SaveCatalogo("CFDITipoComprobante", _catTipoComprobante.GetData)
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CFDITipoFactor")
            SaveCatalogo("CFDITipoFactor", _catTipoFactor.GetData)
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CFDITipoRelacion")
            SaveCatalogo("CFDITipoRelacion", _catTipoRelacion.GetData)
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CFDIUsoCfdi")
            SaveCatalogo("CFDIUsoCfdi", _catUsoCfdi.GetData)

            ' The CCE catalogues are loaded after the CFDI ones, in the same pattern of one wait
            ' text and one SaveCatalogo call each.
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CCEColonia")
            SaveCatalogo("CCEColonia", _catCCEColonia.GetData)
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CCEEstado")
            SaveCatalogo("CCEEstado", _catCCEEstado.GetData)
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CCEIncoterm")
            SaveCatalogo("CCEIncoterm", _catCCEIncoterm.GetData)
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CCELocalidad")
            SaveCatalogo("CCELocalidad", _catCCELocalidad.GetData)
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CCEMotivoTraslado")
            SaveCatalogo("CCEMotivoTraslado", _catCCEMotivoTraslado.GetData)
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CCEMunicipio")
            SaveCatalogo("CCEMunicipio", _catCCEMunicipio.GetData)
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CCEUnidadAduana")
            SaveCatalogo("CCEUnidadAduana", _catCCEUnidadAduana.GetData)
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando información en Book CCEFraccionArancelaria")
            SaveCatalogo("CCEFraccionArancelaria", _catCCEFraccionArancelaria.GetData)
            ' Reached only when every catalogue saved; the error path closes the form with
            ' CloseForm(False) instead.
            DevExpress.XtraSplashScreen.SplashScreenManager.CloseForm()

        Catch ex As Exception
            DevExpress.XtraSplashScreen.SplashScreenManager.CloseForm(False)
            MessageBox.Show($"DescargarCatalogosCfdi33: {ex.Message}")
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Makes the CveCtaContable field of the eClient book template visible and optional and
    ''' attaches the help returned by GetHelp_CuentaNivel8. It also places the field at X 600, Y 271
    ''' with tab index 120. Nothing happens when the book has no header table or the field is not
    ''' found, and only the first match from FindBy is changed.
    ''' </summary>
    Public Sub ActualizarBookClientesCfdi333()
        Try
            Dim TableName As String = ""
            TableName = eBOOK.DataLayer.Functions.GetHeaderTableName("eClient")
            ' In Visual Basic a Nothing string compares equal to an empty string, so both a
            ' missing and an empty table name skip the update; the two tests make the same check.
            If TableName <> String.Empty AndAlso TableName <> "" Then
                Dim clsBook As New eBOOK.BusinessLayer.CLS_Book
                Dim Book = clsBook.GetBook("eClient")
                ' The filter object is matched on FieldName, SectionType and TemplateId. This
                ' class uses E for fields such as Moneda and CveCtaContable, and D for the
                ' DET-suffixed fields.
                Dim _Field = New eBOOK.BusinessLayer.CLS_Template_Fields
                _Field.FieldName = "CveCtaContable"
                _Field.SectionType = "E"
                _Field.TemplateId = Book.TemplateId
                Dim Fields = eBOOK.BusinessLayer.CLS_Template_Fields.FindBy(_Field)
                If Fields IsNot Nothing AndAlso Fields.Count > 0 Then
                    ' The filter object is replaced by the record FindBy returned, so the
                    ' properties below are changed on that stored field before Save.
                    _Field = Fields(0)
                    _Field.HelpId = eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL.GetHelp_CuentaNivel8
                    _Field.Hide = False
                    _Field.isMandatory = False
                    _Field.Coord_X = 600
                    _Field.Coord_Y = 271
                    _Field.TabIndex = 120
                    _Field.Save()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show($"ActualizarBookClientesCFDI33: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Applies four independent field changes to the eProduct book template. CveCtaContable becomes
    ''' visible and optional and moves to X 600, Y 271, tab 120, like the client book but with no
    ''' help attached. CveDeptoContable, ClaveProdServ and ClaveUnidad become mandatory, and the
    ''' last two also get BaseField 0. A field that is not found is skipped. An exception skips the
    ''' remaining changes and is shown in a message box.
    ''' </summary>
    Public Sub ActualizarBookProductosCfdi333()
        Try
            Dim TableName As String = ""
            TableName = eBOOK.DataLayer.Functions.GetHeaderTableName("eProduct")
            If TableName <> String.Empty AndAlso TableName <> "" Then
                Dim clsBook As New eBOOK.BusinessLayer.CLS_Book
                Dim Book = clsBook.GetBook("eProduct")

                'Probentuales Cambios en el Producto
                Dim _Field = New eBOOK.BusinessLayer.CLS_Template_Fields
                _Field.FieldName = "CveCtaContable"
                _Field.SectionType = "E"
                _Field.TemplateId = Book.TemplateId
                Dim Fields = eBOOK.BusinessLayer.CLS_Template_Fields.FindBy(_Field)
                If Fields IsNot Nothing AndAlso Fields.Count > 0 Then
                    _Field = Fields(0)
                    _Field.Hide = False
                    _Field.isMandatory = False
                    _Field.Coord_X = 600
                    _Field.Coord_Y = 271
                    _Field.TabIndex = 120
                    _Field.Save()
                End If

                ' Each field gets its own filter object, so a missing CveCtaContable does not
                ' prevent the later lookups.
                Dim _Field2 = New eBOOK.BusinessLayer.CLS_Template_Fields
                _Field2.FieldName = "CveDeptoContable"
                _Field2.SectionType = "E"
                _Field2.TemplateId = Book.TemplateId
                Dim Fields2 = eBOOK.BusinessLayer.CLS_Template_Fields.FindBy(_Field2)
                If Fields2 IsNot Nothing AndAlso Fields2.Count > 0 Then
                    _Field2 = Fields2(0)
                    _Field2.isMandatory = True
                    _Field2.Save()
                End If

                Dim _FieldClaveProdServ = New eBOOK.BusinessLayer.CLS_Template_Fields
                _FieldClaveProdServ.FieldName = "ClaveProdServ"
                _FieldClaveProdServ.SectionType = "E"
                _FieldClaveProdServ.TemplateId = Book.TemplateId
                Dim FieldsClavePS = eBOOK.BusinessLayer.CLS_Template_Fields.FindBy(_FieldClaveProdServ)
                If FieldsClavePS IsNot Nothing AndAlso FieldsClavePS.Count > 0 Then
                    _FieldClaveProdServ = FieldsClavePS(0)
                    _FieldClaveProdServ.isMandatory = True
                    _FieldClaveProdServ.BaseField = 0
                    _FieldClaveProdServ.Save()
                End If

                Dim _ClaveUnidad = New eBOOK.BusinessLayer.CLS_Template_Fields
                _ClaveUnidad.FieldName = "ClaveUnidad"
                _ClaveUnidad.SectionType = "E"
                _ClaveUnidad.TemplateId = Book.TemplateId
                Dim FieldsClaveU = eBOOK.BusinessLayer.CLS_Template_Fields.FindBy(_ClaveUnidad)
                If FieldsClaveU IsNot Nothing AndAlso FieldsClaveU.Count > 0 Then
                    _ClaveUnidad = FieldsClaveU(0)
                    _ClaveUnidad.isMandatory = True
                    _ClaveUnidad.BaseField = 0
                    _ClaveUnidad.Save()
                End If


            End If
        Catch ex As Exception
            MessageBox.Show($"ActualizarBookProductosCFDI33: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the catalogue books and the templates that use them, in this order. It builds the
    ''' 25 catalogue structures and hands them to VerifyStruct. It then creates the lookup helps on
    ''' the product, client, prefactura and foreign-trade templates and rewrites field settings on
    ''' each series' template. Next it sets the operation type of each voucher type and calls
    ''' AlterFieldClaveProductoToPrefacturas. Last it adds menu and ribbon entries. An exception
    ''' stops the remaining steps and is shown in a message box.
    ''' </summary>
    Public Sub ActualizarBooksCFDI33(form As System.Windows.Forms.Form)
        Dim bk As New eBOOK.BusinessLayer.CLS_Book

        Try
            Dim AppName As String = "Facturak"
            ' Collects one structure per catalogue, each built with AppName, so VerifyStruct can
            ' process them all in a single call.
            Dim _structures As New List(Of eBook.BusinessLayer.CLS_BookStructure)

            Dim _eFacturacion = New BusinessLayer.AssemblyStructures.CLS_eFacturacion

            ' After ShowForm, Default is checked because the wait form may not be visible yet.
            ' ShowWaitForm is called only when it is not, and the description is set only once it
            ' is visible.
            DevExpress.XtraSplashScreen.SplashScreenManager.ShowForm(form, GetType(WaitForm1), True, True, False)
            Dim _SplashScreen = DevExpress.XtraSplashScreen.SplashScreenManager.Default
            If _SplashScreen IsNot Nothing Then
                If Not _SplashScreen.IsSplashFormVisible Then
                    _SplashScreen.ShowWaitForm()
                End If
                If _SplashScreen.IsSplashFormVisible Then
                    _SplashScreen.SetWaitFormDescription("Creando Books CFDI Versión 3.3")
                End If
            End If

            Dim _catAduana = New BusinessLayer.CLS_CFDIAduanaBAL
            Dim _catClaveProdServ = New BusinessLayer.CLS_CFDIClaveProdServBAL
            Dim _catClaveUnidad = New BusinessLayer.CLS_CFDIClaveUnidadBAL
            Dim _catCodigoPostal = New BusinessLayer.CLS_CFDICodigoPostalBAL
            Dim _catCodigoPostal2 = New BusinessLayer.CLS_CFDICodigoPostal2BAL
            Dim _catFormaPago = New BusinessLayer.CLS_CFDIFormaPagoBAL
            Dim _catImpuesto = New BusinessLayer.CLS_CFDIImpuestoBAL
            Dim _catMetodoPago = New BusinessLayer.CLS_CFDIMetodoPagoBAL
            Dim _catMoneda = New BusinessLayer.CLS_CFDIMonedaBAL
            Dim _catNumPedimento = New BusinessLayer.CLS_CFDINumPedimentoAduanaBAL
            Dim _catPais = New Business.CLS_CFDIPaisBAL
            Dim _catPatenteAduanal = New BusinessLayer.CLS_CFDIPatenteAduanalBAL
            Dim _catRegimenFiscal = New BusinessLayer.CLS_CFDIRegimenFiscalBAL
            Dim _catTipoComprobante = New BusinessLayer.CLS_CFDITipoComprobanteBAL
            Dim _catTipoFactor = New BusinessLayer.CLS_CFDITipoFactorBAL
            Dim _catTipoRelacion = New BusinessLayer.CLS_CFDITipoRelacionBAL
            Dim _catUsoCfdi = New BusinessLayer.CLS_CFDIUsoCfdiBAL

            Dim _catCCEColonia = New BusinessLayer.CLS_CCEColoniaBAL
            Dim _catCCEEstado = New BusinessLayer.CLS_CCEEstadoBAL
            Dim _catCCEIncoterm = New BusinessLayer.CLS_CCEIncotermBAL
            Dim _catCCELocalidad = New BusinessLayer.CLS_CCELocalidadBAL
            Dim _catCCEMotivoTraslado = New BusinessLayer.CLS_CCEMotivoTrasladoBAL
            Dim _catCCEMunicipio = New BusinessLayer.CLS_CCEMunicipioBAL
            Dim _catCCEUnidadAduana = New BusinessLayer.CLS_CCEUnidadAduanaBAL
            Dim _catCCEFraccionArancelaria = New BusinessLayer.CLS_CCEFraccionArancelariaBAL

            ' The 17 CFDI structures are added first and the 8 CCE ones after, giving 25 entries
            ' in that order.
            _structures.Add(_catAduana.GetBookStructure(AppName))
            _structures.Add(_catClaveProdServ.GetBookStructure(AppName))
            _structures.Add(_catClaveUnidad.GetBookStructure(AppName))
            _structures.Add(_catCodigoPostal.GetBookStructure(AppName))
            _structures.Add(_catCodigoPostal2.GetBookStructure(AppName))
            _structures.Add(_catFormaPago.GetBookStructure(AppName))
            _structures.Add(_catImpuesto.GetBookStructure(AppName))
            _structures.Add(_catMetodoPago.GetBookStructure(AppName))
            _structures.Add(_catMoneda.GetBookStructure(AppName))
            _structures.Add(_catNumPedimento.GetBookStructure(AppName))
            _structures.Add(_catPais.GetBookStructure(AppName))
            _structures.Add(_catPatenteAduanal.GetBookStructure(AppName))
            _structures.Add(_catRegimenFiscal.GetBookStructure(AppName))
            _structures.Add(_catTipoComprobante.GetBookStructure(AppName))
            _structures.Add(_catTipoFactor.GetBookStructure(AppName))
            _structures.Add(_catTipoRelacion.GetBookStructure(AppName))
            _structures.Add(_catUsoCfdi.GetBookStructure(AppName))

            _structures.Add(_catCCEColonia.GetBookStructure(AppName))
            _structures.Add(_catCCEEstado.GetBookStructure(AppName))
            _structures.Add(_catCCEIncoterm.GetBookStructure(AppName))
            _structures.Add(_catCCELocalidad.GetBookStructure(AppName))
            _structures.Add(_catCCEMotivoTraslado.GetBookStructure(AppName))
            _structures.Add(_catCCEMunicipio.GetBookStructure(AppName))
            _structures.Add(_catCCEUnidadAduana.GetBookStructure(AppName))
            _structures.Add(_catCCEFraccionArancelaria.GetBookStructure(AppName))

            ' Runs before any help is created, so every help below is built after VerifyStruct has
            ' received all 25 structures and the wait form manager.
            _eFacturacion.VerifyStruct(_structures, DevExpress.XtraSplashScreen.SplashScreenManager.Default)

            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CFDIClaveProdServ en plantilla de Productos")
            ' Catalogues used in two templates need two calls; the wait texts label the plain call
            ' as the product template and the DET call as the prefactura template.
            _catClaveProdServ.GetOrCreateClaveProdServAyuda()
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CFDIClaveProdServ en plantilla de Prefactura")
            _catClaveProdServ.GetOrCreateClaveProdServAyudaDET()

            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CFDIClaveUnidad en plantilla de Productos")
            _catClaveUnidad.GetOrCreateClaveUnidadAyuda()
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CFDIClaveUnidad en plantilla de Prefactura")
            _catClaveUnidad.GetOrCreateClaveUnidadAyudaDET()

            ' Binds IvaPorcientoDET on every series' template between the ClaveUnidad helps and
            ' the payment-method helps.
            BindingPorcentajeIVAPrefactura()


            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de CFDIFormaPago en plantilla de Prefactura")
            _catFormaPago.GetOrCreateFormaPagoAyuda()
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de CFDIMetodoPago en plantilla de Prefactura")
            _catMetodoPago.GetOrCreateMetodoPagoAyuda()

            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CFDIMoneda en plantilla de Prefactura")
            ' Visual Basic allows a parameterless method to be called without parentheses, so
            ' these lines do execute the help creation.
            _catMoneda.GetOrCreateMonedaAyuda
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CFDIPais en plantilla de Clientes")
            _catPais.GetOrCreatePaisAyuda
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CFDIPais en plantilla de Prefactura")
            _catPais.GetOrCreatePaisPefacturaAyuda
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CFDIUsoCfdi en plantilla de Clientes")
            _catUsoCfdi.GetOrCreateUsoCFDIAyuda
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CFDIUsoCfdi en plantilla de Prefactura")
            _catUsoCfdi.GetOrCreateUsoCFDIPefacturaAyuda
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CFDITipoFactor en plantilla de Prefactura")
            _catTipoFactor.GetOrCreateTipoFactorPefacturaAyuda

            'Catalogos Comercio Exterior
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CCEColonia en plantilla de Comercio Exterior")
            ' The CCE helps go on the foreign-trade template. CCEIncoterm is created after
            ' CCEUnidadAduana here, unlike its place in the structure list.
            _catCCEColonia.GetOrCreateCCEColoniaAyuda
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CCEEstado en plantilla de Comercio Exterior")
            _catCCEEstado.GetOrCreateCCEEstadoAyuda
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CCELocalidad en plantilla de Comercio Exterior")
            _catCCELocalidad.GetOrCreateCCELocalidadAyuda
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CCEMotivoTraslado en plantilla de Comercio Exterior")
            _catCCEMotivoTraslado.GetOrCreateCCEMotivoTrasladoAyuda
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CCEMunicipio en plantilla de Comercio Exterior")
            _catCCEMunicipio.GetOrCreateCCEMunicipioAyuda
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CCEUnidadAduana en plantilla de Comercio Exterior")
            _catCCEUnidadAduana.GetOrCreateCCEUnidadAduanaAyuda
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CCEIncoterm en plantilla de Comercio Exterior")
            _catCCEIncoterm.GetOrCreateCCEIncotermAyuda
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Cargando ayuda de catálogo CCEFraccionArancelaria en plantilla de Comercio Exterior")
            _catCCEFraccionArancelaria.GetOrCreateCCEFraccionArancelariaAyuda

            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Actualizando Campo CondicionesDePago")
            ' Arguments are section, field name, hide, mandatory, default value, description and
            ' formula, plus optional X and Y. Hide and mandatory are always written. Strings and
            ' coordinates change the field only when non-empty or above zero, so "" and 0 keep
            ' what is stored. For example, TOT_Importe becomes visible and optional and its
            ' description becomes SubTotal, while its default and formula stay unchanged.
            UpdateFieldToPrefacturaCFDI33("E", "CondicionesPago", False, False, "", "", "")
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Actualizando Campo IvaTraslado")
            UpdateFieldToPrefacturaCFDI33("E", "numIVA", True, False, "", "", "")
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Actualizando Campo MotivoDescuento")
            UpdateFieldToPrefacturaCFDI33("E", "MotivoDescuento", True, False, "", "", "")
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Actualizando Campo deDescuento")
            UpdateFieldToPrefacturaCFDI33("E", "deDescuento", True, False, "", "", "")
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Actualizando Campo TOT_Importe")
            UpdateFieldToPrefacturaCFDI33("E", "TOT_Importe", False, False, "", "SubTotal", "")
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Actualizando Campo IvaCalculado")
            ' The formula strings are stored verbatim as the field's formula; nothing in this
            ' class evaluates them.
            UpdateFieldToPrefacturaCFDI33("E", "IvaCalculado", False, False, "", "", "AN*1")

            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Actualizando Campo Descuento")
            UpdateFieldToPrefacturaCFDI33("E", "Descuento", False, False, "", "", "AM*1")
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Actualizando Campo Descuento Detalle")
            ' The detail fields get a default value of 0 and are made visible and optional.
            UpdateFieldToPrefacturaCFDI33("D", "DescuentoDET", False, False, "0", "", "")
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Actualizando Campo IvaPorciento Detalle")
            UpdateFieldToPrefacturaCFDI33("D", "IvaPorcientoDET", False, False, "0", "", "")
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Actualizando Campo IvaImporte Detalle")
            UpdateFieldToPrefacturaCFDI33("D", "IvaImporteDET", False, False, "0", "", "")
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Actualizando Campo ClaveProducto")
            UpdateFieldToPrefacturaCFDI33("D", "ClaveProducto", False, True, "", "", "")
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Actualizando Campo Moneda")
            ' Moneda becomes visible and mandatory and is moved to X 45, Y 185; its default,
            ' description and formula are left as stored.
            UpdateFieldToPrefacturaCFDI33("E", "Moneda", False, True, "", "", "", 45, 185)
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Actualizando campo TotalAPagar")
            ' The NotaCredito variant changes only templates of series whose OperationType is
            ' Egreso. TotalAPagar gets its formula there and moves to X 633, Y 263, and the detail
            ' Importe gets its own formula.
            UpdateFieldToPrefacturaCFDI33NotaCredito("E", "TotalAPagar", False, False, "", "", "I-F+J", 633, 263)
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Actualizando campo Importe")
            UpdateFieldToPrefacturaCFDI33NotaCredito("D", "Importe", False, False, "", "", "B*C")

            'METODO GENERICO DE ACTUALIZACION DE CAMPOS POR NOMBRE DE BOOK 
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Actualizando Book eFact_OperType")
            ' Voucher types are looked up by exact description, and a description that is not
            ' found is skipped. Several descriptions may share an operation type: FACTURAS and
            ' FACTURAS RECIBIDAS both become Factura, and PAGOS and PAGOS RECIBIDOS both become
            ' Pago.
            UpdateBookOperType("FACTURAS", TipoOperacion.Factura)
            UpdateBookOperType("NOTAS DE CRÉDITO", TipoOperacion.NotaCredito)
            UpdateBookOperType("FACTURAS RECIBIDAS", TipoOperacion.Factura)
            UpdateBookOperType("RETENCIONES", TipoOperacion.Retencion)
            UpdateBookOperType("TRASLADOS", TipoOperacion.Traslado)
            UpdateBookOperType("PAGOS", TipoOperacion.Pago)
            UpdateBookOperType("PAGOS RECIBIDOS", TipoOperacion.Pago)
            UpdateBookOperType("ANTICIPOS", TipoOperacion.Anticipos)

            'METODO DE ACTUALIZACION DE ESTRUCTURA PREFACTURAS PARA ASIGNAR MULTIPLAES FACTURAS
            Dim _opeBal = New BusinessLayer.CLS_OperacionBAL
            _opeBal.AlterFieldClaveProductoToPrefacturas()

            'Si llegamos hasta aquí las estructuras de base de datos han sido reparadas

            'Creamos el menú para la configuración de Folios
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Creando nuevas opciones de menú")
            ' The command text is passed verbatim to the new option. The option is added only when
            ' the parent menu exists and the option is not already found under it.
            AddItemToMenu("Configuracion Básica", "Control de Folios", "EXE", $"&USR &PASS AE3")

            'Creando el subset de Pagos Emitidos para abrirlo rapidamente
            Dim _Subset = New BusinessLayer.Complementos.CLS_RecepcionPagosBAL().GetOrCreateSubset
            ' GetOrCreateSubset may return Nothing, in which case no Pagos Emitidos menu option is
            ' added; otherwise its Id becomes the option's command.
            If _Subset IsNot Nothing Then
                AddItemToMenu("Diaria", "Pagos Emitidos", "SUBSET", _Subset.Id.ToString)
            End If

            'Creamos los enlaces del Ribbon
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Creando Accesos Rápidos")
            ' AddItemToRibbon needs a row named Pagos Emitidos in the table GetOptionMenu returns,
            ' and a ribbon parent named Operación Diaria.
            AddItemToRibbon("Operación Diaria", "Pagos Emitidos")

            ' Reached only when every step above succeeded.
            DevExpress.XtraSplashScreen.SplashScreenManager.CloseForm()

        Catch ex As Exception
            MessageBox.Show($"ActualizarBooksCFDI33: {ex.Message}")
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the whole contents of a catalogue book's table with the rows of tb and returns 1.
    ''' Inside one transaction it truncates the table and builds new rows in memory. Each row
    ''' carries the book Id, NUM_DOC 0, today's date, the fixed user and every column of tb. It then
    ''' bulk-inserts those rows and sets NUM_DOC and the book's next folio. Any failure writes the
    ''' message to the console and throws a new Exception holding only that text with the book name.
    ''' </summary>
    Public Function SaveCatalogo(ByVal BookName As String, tb As DataTable) As Integer
        Dim cn As New SqlConnection(PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
        Try
            Dim mgr = New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}
            Dim TableName = mgr.GetHeaderTableName(BookName)
            ' Used only to give tbSave the table's columns: the table is truncated earlier in the
            ' same transaction, so the Fill returns no rows.
            Dim SqlSelect As String = $"select * from {TableName} where num_doc >= 0"
            ' GetBook must find the book; its Id goes into CVE_BLOQ of every new row and is looked
            ' up again in UpdateBulk.
            Dim BookId As String = New eBOOK.BusinessLayer.CLS_Book().GetBook(BookName).Id
            ' Formatting today as dd/MM/yyyy and parsing it back drops the time of day, giving
            ' midnight of the current date. Assigning that Date to a String converts it with the
            ' current culture.
            Dim CurrDate As String = Date.ParseExact(Date.Now.ToString("dd/MM/yyyy", System.Globalization.DateTimeFormatInfo.InvariantInfo), "dd/MM/yyyy", System.Globalization.DateTimeFormatInfo.InvariantInfo)

            'TRUNCAMOS LA TABLA DE DATOS ACTUAL
            cn.Open()
            ' The truncate, select, bulk insert and updates all run on this one transaction.
            ' SqlClient requires every command on a connection with an open transaction to carry
            ' that transaction.
            Dim tx = cn.BeginTransaction()
            TruncateLista(BookName, tx)

            Dim adp As New SqlDataAdapter(New SqlCommand(SqlSelect, cn, tx))
            Using cmd As New SqlCommandBuilder(adp)
                cmd.QuotePrefix = "["
                cmd.QuoteSuffix = "]"
                adp.InsertCommand = cmd.GetInsertCommand(True).Clone
                adp.DeleteCommand = cmd.GetDeleteCommand(True).Clone
                adp.UpdateCommand = cmd.GetUpdateCommand(True).Clone

                Dim tbSave = New DataTable("Search")
                adp.Fill(tbSave)

                ' For each source row the fixed columns are set first and the source columns
                ' copied after, so a source column with one of those four names overwrites the
                ' fixed value. Every source column must exist in tbSave, or the DataRow indexer
                ' throws and the save is rolled back. Example: a 250-row catalogue yields 250
                ' rows, each with NUM_DOC 0 until UpdateBulk runs.
                For Each row As DataRow In tb.Rows
                    Dim _newRow = tbSave.NewRow
                    _newRow("CVE_BLOQ") = BookId
                    _newRow("NUM_DOC") = 0
                    _newRow("FHA_ALTA") = CurrDate
                    _newRow("USUARIO") = "LORVAVEX"
                    'Add values to row
                    For Each col As DataColumn In row.Table.Columns
                        _newRow(col.ColumnName) = row(col.ColumnName)
                    Next
                    tbSave.Rows.Add(_newRow)
                Next

                'CREAMOS LAS INSERCIONES DE UPDATE AL VUELO
                BulkIns(BookName, tbSave, tx)
                ' Runs after the bulk insert so it sees the new rows. Both run before Commit, so
                ' the insert and the numbering are kept or lost together.
                UpdateBulk(BookName, tx)
                tx.Commit()

                ' Returning inside the Using still disposes the command builder, and then the
                ' Finally block runs.
                Return 1
            End Using
        Catch ex As Exception
            Dim msg = $"Catalogos.Save {BookName}: {ex.Message}"
            Console.WriteLine(msg)
            Throw New Exception(msg)
        Finally
            ' Closing the connection rolls back a transaction that was not committed, so a
            ' failed save leaves the catalog's old rows in place.
            cn.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Empties the book's table with TRUNCATE on the caller's transaction, so the rows come back if
    ''' that transaction is rolled back. The table name from GetHeaderTableName is concatenated into
    ''' the statement.
    ''' </summary>
    Public Sub TruncateLista(ByVal BookName As String, tx As SqlTransaction)
        Dim mgr = New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}
        Dim TableName = mgr.GetHeaderTableName(BookName)
        Dim sqlTruncate As String = "Truncate table " + TableName
        Dim cmd As New SqlCommand(sqlTruncate, tx.Connection, tx)
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Writes every row of dt into the book's table on the caller's transaction. Without column
    ''' mappings SqlBulkCopy maps columns by position. That lines up because SaveCatalogo builds dt
    ''' from a select * of the same table.
    ''' </summary>
    Public Sub BulkIns(ByVal BookName As String, dt As DataTable, tx As SqlTransaction)
        Dim mgr = New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}
        Dim TableName = mgr.GetHeaderTableName(BookName)

        Using ins As New SqlBulkCopy(tx.Connection, SqlBulkCopyOptions.Default, tx)
            ins.DestinationTableName = TableName
            ins.WriteToServer(dt)
            ins.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Copies CVE_ENC into NUM_DOC for every row of the book's table, then sets FOL_ACT in
    ''' dbCONF_BLOQ for this book to the highest NUM_DOC plus one. Example: if CVE_ENC runs from 1
    ''' to 250, NUM_DOC becomes 1 to 250 and FOL_ACT becomes 251. On an empty table MAX returns
    ''' NULL, so FOL_ACT becomes NULL.
    ''' </summary>
    Public Sub UpdateBulk(ByVal BookName As String, tx As SqlTransaction)
        Dim mgr = New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}
        Dim TableName = mgr.GetHeaderTableName(BookName)
        Dim BookId As String = New eBOOK.BusinessLayer.CLS_Book().GetBook(BookName).Id

        ' Both statements go to the server as one batch in a single command, and the second reads
        ' the NUM_DOC values written by the first.
        Dim sqlUpdate As String = "UPDATE " + TableName + " SET NUM_DOC = CVE_ENC UPDATE dbCONF_BLOQ SET FOL_ACT = (select MAX(num_doc)+1 from " + TableName + ") WHERE CVE_BLOQ = @BookId"
        Dim cmd2 As New SqlCommand(sqlUpdate, tx.Connection, tx)
        ' Only the book Id is a parameter; the table name is concatenated into the text.
        cmd2.Parameters.AddWithValue("@BookId", BookId)
        cmd2.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' For the book of every series from GetSeries, binds the detail field IvaPorcientoDET to the
    ''' field Impuesto. It uses the binding table the product business object returns for that
    ''' field, makes the field editable and marks it Definitive. Templates without that field are
    ''' skipped. Series that share a book update the same field again with the same values.
    ''' </summary>
    Public Sub BindingPorcentajeIVAPrefactura()
        Dim bk As New eBOOK.BusinessLayer.CLS_Book
        Dim _eBal = New BusinessLayer.CLS_SerieBAL

        For Each _serie In _eBal.GetSeries()
            Dim _bookInfo = bk.GetBook(_serie.BookId)

            Dim _field2 = New eBOOK.BusinessLayer.CLS_Template_Fields
            _field2.FieldName = "IvaPorcientoDET"
            _field2.SectionType = "D"
            _field2.TemplateId = _bookInfo.TemplateId

            Dim _Fields = eBOOK.BusinessLayer.CLS_Template_Fields.FindBy(_field2)
            Dim _catProBal = New eBook.BusinessLayer.DefaultBooks.CLS_ProductBAL
            If _Fields IsNot Nothing AndAlso _Fields.Count > 0 Then
                _field2 = _Fields(0)
                _field2.BindingField = "Impuesto"
                _field2.BindingTable = _catProBal.GetBindingTable(_field2.BindingField)
                _field2.Read_Only = False
                _field2.Definitive = True
                _field2.Save()
            End If
        Next
    End Sub

    'Actualizamos los Books CFDI33 para usar catálogos de CFDI33
    Private Sub UpdateFieldToPrefacturaCFDI33(ByVal SectionType As String, ByVal FieldName As String, ByVal Hide As Boolean, ByVal IsMandatory As Boolean, ByVal DefaultValue As String, ByVal Description As String, ByVal Formula As String, Optional ByVal Coord_X As Integer = 0, Optional ByVal Coord_Y As Integer = 0)
        ' Applies the given settings to FieldName in SectionType on the template of every series'
        ' book; a template without the field is skipped. Hide and IsMandatory are always written.
        ' DefaultValue, Description and Formula are written only when non-empty, and the
        ' coordinates only when above zero. This method therefore cannot clear a string or set a
        ' coordinate to 0.
        Dim bk As New eBOOK.BusinessLayer.CLS_Book
        Dim _eBal = New BusinessLayer.CLS_SerieBAL


        For Each _serie In _eBal.GetSeries()

            Dim _bookInfo = bk.GetBook(_serie.BookId)

            Dim _TipoRelacion = New eBOOK.BusinessLayer.CLS_Template_Fields
            _TipoRelacion.FieldName = FieldName
            _TipoRelacion.SectionType = SectionType
            _TipoRelacion.TemplateId = _bookInfo.TemplateId

            Dim _Fields = eBOOK.BusinessLayer.CLS_Template_Fields.FindBy(_TipoRelacion)
            If _Fields IsNot Nothing AndAlso _Fields.Count > 0 Then
                _TipoRelacion = _Fields(0)
                _TipoRelacion.Hide = Hide
                _TipoRelacion.isMandatory = IsMandatory
                If Not String.IsNullOrEmpty(DefaultValue) Then _TipoRelacion.DefaultValue = DefaultValue
                If Not String.IsNullOrEmpty(Description) Then _TipoRelacion.Description = Description
                If Not String.IsNullOrEmpty(Formula) Then _TipoRelacion.Formula = Formula
                If Coord_X > 0 Then _TipoRelacion.Coord_X = Coord_X
                If Coord_Y > 0 Then _TipoRelacion.Coord_Y = Coord_Y

                _TipoRelacion.Save()
            End If
        Next
    End Sub

    Private Sub UpdateFieldToPrefacturaCFDI33NotaCredito(ByVal SectionType As String, ByVal FieldName As String, ByVal Hide As Boolean, ByVal IsMandatory As Boolean, ByVal DefaultValue As String, ByVal Description As String, ByVal Formula As String, Optional ByVal Coord_X As Integer = 0, Optional ByVal Coord_Y As Integer = 0)
        ' Same update as UpdateFieldToPrefacturaCFDI33, restricted to series whose OperationType
        ' is TypeCFD.Egreso. Other series are passed over without a field lookup.
        Dim bk As New eBOOK.BusinessLayer.CLS_Book
        Dim _eBal = New BusinessLayer.CLS_SerieBAL


        For Each _serie In _eBal.GetSeries()

            Dim _bookInfo = bk.GetBook(_serie.BookId)

            Dim _TipoRelacion = New eBOOK.BusinessLayer.CLS_Template_Fields
            If _serie.OperationType = TypeCFD.Egreso Then
                _TipoRelacion.FieldName = FieldName
                _TipoRelacion.SectionType = SectionType
                _TipoRelacion.TemplateId = _bookInfo.TemplateId

                Dim _Fields = eBOOK.BusinessLayer.CLS_Template_Fields.FindBy(_TipoRelacion)
                If _Fields IsNot Nothing AndAlso _Fields.Count > 0 Then
                    _TipoRelacion = _Fields(0)
                    _TipoRelacion.Hide = Hide
                    _TipoRelacion.isMandatory = IsMandatory
                    If Not String.IsNullOrEmpty(DefaultValue) Then _TipoRelacion.DefaultValue = DefaultValue
                    If Not String.IsNullOrEmpty(Description) Then _TipoRelacion.Description = Description
                    If Not String.IsNullOrEmpty(Formula) Then _TipoRelacion.Formula = Formula
                    If Coord_X > 0 Then _TipoRelacion.Coord_X = Coord_X
                    If Coord_Y > 0 Then _TipoRelacion.Coord_Y = Coord_Y

                    _TipoRelacion.Save()
                End If
            End If
        Next
    End Sub

    'METODO GENERICO DE ACTUALIZACION DE DEFINICION DE BOOKS 
    Private Sub UpdateBookOperType(ByVal Description As String, ByVal TypeId As TipoOperacion)
        ' Looks up the voucher type by its description and, when one is found, sets its
        ' TipoOperacion and saves it; an unknown description does nothing.
        Dim _bal = New CLS_TipoComprobanteBAL
        Dim _info = _bal.GetTipoComprobanteByDescription(Description)
        If _info IsNot Nothing Then
            _info.TipoOperacion = TypeId
            _bal.Save(_info)
        End If
    End Sub

    ''' <summary>
    ''' Agremos una nueva opción de menú para controlar los Folios del Sistema
    ''' </summary>
    Public Sub AddItemToMenu(ByVal ParentName As String, ByVal OptionName As String, ByVal ActionType As String, ByVal Command As String)
        ' Finds the parent menu by ParentName and this assembly's program code, then looks for
        ' OptionName under it. A new option is created only when that second FindBy returns
        ' Nothing. EXE options pass eFacturas.exe and Command; SUBSET options take Command as an
        ' integer and a stamp image as PNG bytes. Other ActionType values create nothing. Every
        ' exception is caught and ignored, so a failure leaves no message.
        Try
            'Creamos el menú para la configuración de Folios
            Dim _filter = New eBook.Estuder.EntityObjects.CLS_MenuInfo
            Dim _mnubal = New eBook.Estuder.BusinessLayer.CLS_MENU

            _filter.OptionName = ParentName
            _filter.ProgramCode = My.Resources.Resources.AssemblyName

            Dim ParentId As Integer
            Dim _menus = _mnubal.FindBy(_filter)
            If _menus IsNot Nothing AndAlso _menus.Count > 0 Then
                ' Only the first matching parent menu is used.
                ParentId = _menus(0).Id

                'Filtramos la nueva opcion
                _filter = New eBook.Estuder.EntityObjects.CLS_MenuInfo
                _filter.ParentId = ParentId
                _filter.ProgramCode = My.Resources.Resources.AssemblyName
                _filter.OptionName = OptionName

                _menus = _mnubal.FindBy(_filter)

                If _menus Is Nothing Then
                    'Creamos la nueva opcion
                    Select Case ActionType
                        Case "EXE"
                            _mnubal.CreateMenuOption(ParentId, OptionName, "",
                            "EXE", $"{"eFacturas.exe"}", Command,
                            Nothing, "",
                            My.Resources.Resources.AssemblyName, "")
                        Case "SUBSET"
                            ' CInt throws on a non-numeric Command. The empty Catch below swallows
                            ' that, so no option is created.
                            _mnubal.CreateMenuOption(ParentId, OptionName, "", "SUBSET", CInt(Command),
                            PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Resources.stamp_up, System.Drawing.Imaging.ImageFormat.Png), "",
                            My.Resources.Resources.AssemblyName, "")
                    End Select

                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Adds Element under the ribbon entry whose Description is Parent for this program code,
    ''' unless an entry named Element already exists under it. The new entry takes its option Id and
    ''' description from columns 0 and 1 of the matching GetOptionMenu row, with ItemType 2 and
    ''' Order 0. Nothing is added when the ribbon table is empty or the parent is missing. Unlike
    ''' AddItemToMenu, exceptions reach the caller.
    ''' </summary>
    Private Sub AddItemToRibbon(ByVal Parent As String, ByVal Element As String)
        Dim _ribBal = New eBook.Estuder.BusinessLayer.CLS_RibbonConfiguration
        Dim _filter = New eBook.Estuder.EntityObjects.CLS_RibbonConfigurationInfo

        Dim ParentId As Integer
        Dim _menus = _ribBal.GetSimpleTable()
        If _menus IsNot Nothing AndAlso _menus.Rows.Count > 0 Then
            ' Parent and Element are placed between single quotes in the filter expression, so
            ' they must not contain a quote themselves.
            Dim _mArray = _menus.Select($"Description = '{Parent}' and ProgramCode = '{My.Resources.Resources.AssemblyName}'")
            If _mArray.Count > 0 Then
                ParentId = CInt(_mArray(0)("Id"))

                'Filtramos la nueva opcion
                Dim _mFilter = _menus.Select($"Description = '{Element}' and ProgramCode = '{My.Resources.Resources.AssemblyName}' and ParentId={ParentId}")
                If _mFilter.Count > 0 Then
                    Return
                End If

                Dim _opctable = _ribBal.GetOptionMenu()

                'Creamos la nueva opcion
                _filter = New eBook.Estuder.EntityObjects.CLS_RibbonConfigurationInfo

                ' GetOptionMenu must return a row whose Opcion equals Element; GetValue(0) takes
                ' the first match.
                Dim _selectestruct As DataRow = _opctable.Select($"Opcion = '{Element}'").GetValue(0)
                Dim DescOption As String
                Dim idOption As Integer = CInt(_selectestruct(0))
                DescOption = CStr(_selectestruct(1))


                With _filter
                    .Descripcion = DescOption
                    .ItemType = 2
                    .MenuOptionId = idOption
                    .Order = 0
                    .ParentId = ParentId
                    .ProgramCode = My.Resources.Resources.AssemblyName
                End With
                _ribBal.InsertChild(_filter)
            End If

        End If

    End Sub

End Class
End Namespace
