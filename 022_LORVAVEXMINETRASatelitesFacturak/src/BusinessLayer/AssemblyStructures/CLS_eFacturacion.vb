' Installs and upgrades the invoicing module on top of the shared book framework.
' ExecuteAssemblyBookStructure opens one set of connections and transactions, runs a long fixed
' sequence of table alterations, default catalogue inserts, help links, reports, subsets, menu
' entries and ribbon entries, and commits only if no step throws. GetDefaultBookStruct supplies
' the book definitions the module owns, and VerifyStruct writes such a list to the database and
' registers each book under the module name. The menu built by VerifyFacturakMenu is what the
' ribbon and the initial-option step later search by option text, so those steps must run after
' it. The Get overrides give the framework the module's name, description, icon and support
' address; the remaining members are small helpers for upgrade data, satellite alerts, mail
' templates and swapping a field's help columns.
Imports LORVAVEX.PROCNASA.Clases
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Namespace BusinessLayer.AssemblyStructures
''' <summary>
''' Module descriptor for the base assembly-structure class, which reaches the module through the
''' overridable members. Most records created here (books, menu items, subsets, integrator buttons)
''' are tagged with the module-name constant, so later runs can find what an earlier run created
''' instead of duplicating it.
''' </summary>
Public Class CLS_eFacturacion
    Inherits LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_AssemblyStructure

    ''' <summary>
    ''' Module key used throughout the class. Book structures are built with it, VerifyStruct stores
    ''' it as each book's ModuleName, and the menu lookups filter on it as ProgramCode. Changing it
    ''' would make the existing root menu invisible to the check in VerifyFacturakMenu, so a whole
    ''' new menu tree would be created.
    ''' </summary>
    Private Const _AssemblyName As String = "Facturak"
    Private Const _AssemblyDescription As String = "Módulo Integral de Facturación Electronica."
    ''' <summary>
    ''' Program started by the EXE-type menu options built in VerifyFacturakMenu, except the one
    ''' option that starts a separate program. UpdateOldVersionSteps also uses this name as the
    ''' search key for the legacy menu record.
    ''' </summary>
    Private Const mDefaultFacturakExe As String = "eFacturas.exe"
    ''' <summary>
    ''' Both installer names are relative, so Install resolves them against the process working
    ''' directory when it checks for them and starts them. The C++ runtime installer is run before
    ''' the OpenSSL one.
    ''' </summary>
    Private Const CppInstaller As String = "vcredist_x86.exe"
    Private Const OpenSSLInstaller As String = "Win32OpenSSL_Light-0_9_8i.exe"
    ''' <summary>
    ''' The presence of this absolute path alone decides whether InstallOpenSSLLibrary runs the
    ''' installers. If the file exists, nothing is installed, whatever version is there.
    ''' </summary>
    Private Const OpenSSLExecutablePath As String = "C:\OpenSSL\bin\openssl.exe"
    ''' <summary>
    ''' Image name passed to the background-image installer near the end of
    ''' ExecuteAssemblyBookStructure.
    ''' </summary>
    Private Const FacturakDefaultImageFile As String = "FondoFacturak.jpg"

    ''' <summary>
    ''' Runs the whole install or upgrade inside one try block. Every step shares the connection set
    ''' published on SqlHelper, and the work is committed at the very end only if no step threw. Any
    ''' exception rolls back and is rethrown with this method's name in front. No return value is
    ''' ever assigned, so each path that ends normally yields the Integer default of 0.
    ''' </summary>
    Public Overrides Function ExecuteAssemblyBookStructure() As Integer
        ' Created before the Try so that both the Catch block and the commit at the end can reach
        ' the same instance.
        Dim chkconnections = New CLS_CHKConnections()
        Try

            chkconnections.StartConnectionsAndTransactions()

            ' Reflection over every public property of the connection holder. If each one is still
            ' Nothing after StartConnectionsAndTransactions, no connection was opened. The method
            ' then leaves with 0 before the shared property is set or the wait form is shown,
            ' although the Finally block still runs.
            If (chkconnections.GetType().GetProperties().All(Function(p) p.GetValue(chkconnections) Is Nothing) = True) Then

                Exit Function
            End If

            ' Published before any other step so the data-layer helper works with this connection
            ' set. The Catch block tests this same shared property, not the local variable, before
            ' rolling back.
            LORVAVEX.PROCNASA.DataAccess.SqlHelper.CHKConnections = chkconnections

            ' Base-class setup runs inside the Try, before the wait form is shown. An exception
            ' from it therefore reaches the same rollback path, and no progress text appears for
            ' it.
            MyBase.ExecuteAssemblyBookStructure()

            'inicializando SPLASH FORM
            DevExpress.XtraSplashScreen.SplashScreenManager.ShowForm(New Form(), GetType(LORVAVEX.MINETRA.CoreFoundation.WaitForm1), True, True, False)
            ' The wait form is shown over a throwaway parent form. Its text changes only here and
            ' once more before the basic reports, so most steps run under this message. The
            ' Finally block closes the form on success and on failure.
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Facturak: Verificando estructuras...")

            Call VerifyDataBase()

            ' Column changes to existing tables come first in the sequence: certificates, voucher
            ' types, print templates, addenda, QR codes and received vouchers. The
            ' received-voucher change is made through the DAO class directly, not through a
            ' business-layer class.
            Dim cert = New CLS_CertificadoBAL()
            cert.AlterTableCertificateTable()

            Dim clsTipoComp = New CLS_TipoComprobanteBAL
            clsTipoComp.AlterTableFieldReport()

            Dim plantillas = New CLS_PrintTemplateBAL()
            plantillas.AlterTableFieldTemplate()

            Dim clsAddenda = New CLS_AddendaBAL()
            clsAddenda.AlterTableFieldAddenda()

            ' Shared call on the QR-code class. An instance of the same class is created later
            ' only to verify its stored procedure.
            Call CLS_QRCodeBAL.AlterTableFieldQRCode()

            Dim clsRecibidoBAL = New CLS_ReceivedComprobanteDAO()
            clsRecibidoBAL.AlterTableFieldFolioNumber()

            ' The instance exists only for this call. Product help fields are checked here through
            ' the shared product book, while the module's own product defaults come later from
            ' CLS_ProductoBAL.
            Call New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL().VerifyHelpinFields()

            ' Called only for its effects; the returned book structure is discarded. The same
            ' class's structure is also the last entry returned by GetDefaultBookStruct.
            Call (New CLS_TipoFactorProducto_BAL).GetBookStructure(_AssemblyName)

            ' '' ''****************************|  DEFAULT BOOKS  |*************************************
            Call Country.VerifyCountryData()
            ' Default shared catalogues are verified in this order: countries on the line above,
            ' then states, currencies, addenda types and voucher types.
            Call State.VerifyStateData()

            Call CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_Currency.VerifyData()

            Call CLS_AddendaTypeBAL.VerifyData()
            ' clsTipoComp is the instance created for the field alteration above. It is reused for
            ' the default types, help fields, type import and help book steps later in this
            ' method.
            Call clsTipoComp.VerifyDefaultCFDTypes()

            CLS_MailTemplateBAL.VerifyDefaultTemplatesCfg()

            Dim clsTipoOperacionBAL = New CLS_TipoOperacionBAL()
            clsTipoOperacionBAL.VerifyDefaultCFDTypes()

            CLS_ClienteBAL.VerifyDefaultClients()

            Call (New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductCategoryBAL).VerifyDefaultCategories()

            CLS_ProductoBAL.VerifyDefaultProduct()
            ' Shared method that sets the PAC configuration defaults; its book structure is also
            ' requested through a shared call in GetDefaultBookStruct.
            CLS_ConfiguracionPacBAL.DefaultValue()

            Dim zonaHoraria = New CLS_CFDIZonaHorariaBAL()
            ' Default time-zone rows are inserted here, earlier in the sequence than
            ' AyudaZonaHoraria on the branch class.
            zonaHoraria.InsertarRegistrosDefault()

            ' ''''''''*****************************************************************************************

            Call clsTipoComp.VerifyHelpInFields()
            ' Voucher types are imported after their help fields are verified on the line above.
            Call clsTipoComp.ImportTypeCFD()

            Dim clsRelacionBAL As New CLS_TipoRelacionBAL
            Call clsRelacionBAL.VerifyDefault()

            Dim clsCompania = New CLS_SucursalBAL()
            ' clsCompania holds the branch class here, not the company class that a variable of
            ' the same name holds in GetDefaultBookStruct. It is kept for AyudaZonaHoraria further
            ' down.
            Call clsCompania.VerifyCompanyHelpInFieldSucursal()

            ' clsAddenda is the instance created earlier for the addenda table alteration; it now
            ' links the client and addenda-type help fields.
            Call clsAddenda.VerifyClientHelpInFieldAddenda()
            Call clsAddenda.VerifyHelpInFieldAddendaType()


            Call (New CLS_DeliveryBAL).VerifyClientHelpInFieldDelivery()

            ' Fills the notary-related help books and links their fields; the order is explained
            ' in PerformNotariosHelps.
            Call PerformNotariosHelps()

            Call clsCompania.AyudaZonaHoraria()

            Dim estCobranza = New CLS_EstatusCobranzaBAL()
            estCobranza.InstallDefaultValues()

            Dim clsAlmacena As New CLS_AlmacenaBAL()
            ' The warehouse help is set up, warehouses are imported, and the default warehouse
            ' subset is fetched or created. The inventory option in VerifyFacturakMenu later looks
            ' up a subset by name without creating one.
            clsAlmacena.AyudaAlmacen()
            Call clsAlmacena.ImportAlmacen()
            Call clsAlmacena.GetOrCreateDefaultSubset()

            Dim bsClient = New Client()
            ' One default integrator is fetched or created. Its Id is reused for both client
            ' buttons added below, one before and one after the basic reports are created.
            Dim IntegradorInfo As CLS_IntegradorConfigInfo = bsClient.GetOrCreateDefaultIntegrador()

            Dim clsCliente = New CLS_ClienteBAL()
            ' ApplicationPath is set on the instance before any button is added; the second
            ' instance created further down gets it set again for the same reason.
            clsCliente.ApplicationPath = Application.StartupPath
            clsCliente.AddInvoicesByClientButtonToIntegrador(IntegradorInfo.Id)
            clsCliente.VerifyValidaCtaContable()

            Dim basicBAL = New CLS_BasicReportsBAL()
            ' The invoice and received-invoice stored procedures are verified before
            ' CreateFacturakReports runs a few lines below.
            Call basicBAL.VerifyGetCFDIProcedure()
            Call basicBAL.VerifyGetCFDIRecibidoProcedure()

            ' From here to the end of the method the wait form keeps this text.
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Verificando los reportes básicos...")

            CLS_BasicReportsBAL.CreateFacturakReports()

            clsCliente = New CLS_ClienteBAL()
            clsCliente.ApplicationPath = Application.StartupPath
            ' The products-by-client button goes on the same integrator Id as the client button
            ' above, after the basic reports have been created.
            clsCliente.AddInvoicesProdByClientButtonToIntegrador(IntegradorInfo.Id)

            Dim BALqrCode As New CLS_QRCodeBAL()
            BALqrCode.VerifyQRCodeProcedure()

            Dim recibido As New CLS_ReceivedComprobanteBAL()
            ' Received-voucher rows are verified before the PAG series check on the next line.
            recibido.VerifyReceivedCFDRows(False)
            recibido.VerifySeriePAG()

            Dim BALRetenciones As New CLS_RetencionesBAL()
            BALRetenciones.AlterREtencionesTable()
            ' This view name is also the key for the retention subset created below and for the
            ' subset fetched in VerifyFacturakMenu, so all three must be spelled the same.
            BALRetenciones.GetOrCreateView("RetencionGeneradaView")

            Dim clsImpuestoaRetener = New CLS_TipoImpuesto_BAL()
            ' The retention catalogues (tax, dividend, retention, taxpayer, state, country) each
            ' get their default rows through InsertarRegistrosDefault; payment and nationality
            ' types use VerifyDefaults instead.
            clsImpuestoaRetener.InsertarRegistrosDefault()

            Dim clsTipoDividendo = New CLS_TipoDividendo_BAL()
            clsTipoDividendo.InsertarRegistrosDefault()

            Dim clsTipoRetencion = New CLS_TipoRetencion_BAL()
            clsTipoRetencion.InsertarRegistrosDefault()

            Dim clsTipoContribuyente = New CLS_TipoContribuyente_BAL()
            clsTipoContribuyente.InsertarRegistrosDefault()

            Dim clsEstadoEntidadFederativa = New CLS_Estado_BAL()
            clsEstadoEntidadFederativa.InsertarRegistrosDefault()

            Dim clsPais = New CLS_Pais_BAL()
            clsPais.InsertarRegistrosDefault()

            Dim clsTipoPago = New CLS_TIpoPago_BAL()
            clsTipoPago.VerifyDefaults()

            Dim clsCuentaEntrPago = New CLS_CuentaPagoBAL()
            clsCuentaEntrPago.GetDefaultData()

            Dim clsTipoNacionalidad = New CLS_TipoNacionalidad_BAL()
            clsTipoNacionalidad.VerifyDefaults()

            Dim clsRepPagosRec = New CLS_RecepcionPagosBAL
            ' The payment reports and their subreports are verified before the payment subset
            ' below, which receives the visual buttons.
            clsRepPagosRec.RepSubConPagos()
            clsRepPagosRec.GetReportePAGRec()

            clsRepPagosRec.RepSubFacPagos()

            Dim clssubconjunto = New CLS_SubSet()
            ' The payments subset is fetched or created once, and its Id feeds both button calls.
            ' The same three-step pattern is repeated later for the drug-warehouse subset.
            Dim subsetInfo As CLS_SubsetInfo = clsRepPagosRec.GetOrCreateSubset()
            clsRepPagosRec.AddBotonesVisualesToSubset(subsetInfo.Id)
            clsRepPagosRec.AddBotonesVisualesToSubset2(subsetInfo.Id)

            ' Same view name as the GetOrCreateView call above, so the subset is built on the view
            ' created there. Its Id receives the report-viewing button.
            Dim subset As CLS_SubsetInfo = BALRetenciones.GetOrCreateSubset("RetencionGeneradaView")
            BALRetenciones.AddVisualizarRPTRetnecionButtonToSubset(subset.Id)
            BALRetenciones.VerifyHelpInFields()

            Dim imporetRet = New CLS_Retencion_ImpRetenidosBAL()
            imporetRet.VerifyHelpInFields()

            Dim ImporetRetDiv = New CLS_DividendosBAL()
            ImporetRetDiv.VerifyHelpInFields()


            Dim ImporetRetErarr = New CLS_PagosaExtranjerosBAL()
            ImporetRetErarr.VerifyHelpInFields()

            Dim ImporetRetPrimio = New CLS_PremiosBAL()
            ImporetRetPrimio.VerifyHelpInFields()

            ' Last use of clsTipoComp in this method: it creates the voucher-type help if missing.
            clsTipoComp.GetOrCreateTipoComprobanteHelp()

            Call New ImpuestosyTipos().FillHelpBook()

            'Verificando ayudas
            Dim clsimpuestosTerceros = New CLS_ImpuestosTercerosBAL()
            clsimpuestosTerceros.VerifyHelpInFieldTipo()

            'Se realiza la instalacion del modulo de Retenciones
            Dim IntegradorInfoReten As CLS_IntegradorConfigInfo = BALRetenciones.GetOrCreateDefaultIntegrador()

            BALRetenciones.AddEmitirRetnecionButtonToIntegrador(IntegradorInfoReten.Id)
            BALRetenciones.SaveReportRetencion()

            'Adding Card menu options 
            VerifyFacturakMenu()

            ' Runs right after the menu step on the line above, so the option rows it searches
            ' exist. Its own Try shows errors in a message box instead of throwing, so a ribbon
            ' failure inside that Try neither stops nor rolls back this setup. A failure while
            ' reading the ribbon table, which happens before that Try, still does.
            VerifyFacturakRibbon()

            ' installing the openSSL Libraries
            InstallOpenSSLLibrary()

            'instalaciòn y configuracion del fondo de pantalla
            Dim faturakScreenConfig = New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration()
            ' Installs the module's background image by file name; this comes after the OpenSSL
            ' step, which never throws.
            faturakScreenConfig.InstallBackgroundImage(FacturakDefaultImageFile)

            'verificando permisos a excecutar dentro de los programas satelitales
            Call SetInitialOption()

            Dim CLS_permission = New CLS_PermissionBAL()
            ' Permission verification comes after SetInitialOption, which must follow
            ' VerifyFacturakMenu because it searches for the "Verificar Folios" option created
            ' there.
            CLS_permission.VerifyFacturakPermissions()

            Dim verificadorcomp = New CLS_GenericSQLInterfaseDAO()
            ' Verifies the generic SQL interface fields before the invoice-control and
            ' processed-files tables are created.
            verificadorcomp.VerifyInterfaseFields()

            'Tabla de carátula de control de facturas
            CLS_InvoiceControlBAL.CreateInvoiceControlTable()

            'Cola de archivos de la interfase (WelvoNia)
            CLS_InterfaseDAO.CreateFilesProcessedTable()

            'agrenado la actualizacion de la tabla Factura */modificando*/ la vista
            Dim updateInvoice = New CLS_SpecificScriptsDAO()
            ' The final update scripts run near the end so they see the tables and views altered
            ' or created by the steps above.
            updateInvoice.ExecuteFinalScriptUpdate()
            updateInvoice.ExecuteFinalScriptUpdateMenu()


            Dim clsProducto = New CLS_ProductoBAL()
            ' The accounting-key field is verified for the module's product table and then,
            ' through a shared call, for the default client book.
            clsProducto.cxcCampo_CveCtaContable()

            LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client.cxcCampo_CveCtaContable()

            'Status semaforo de conciliación de pagos
            Dim StatusSemaforo = New CLS_OperacionBAL()
            ' Adds the payment-reconciliation status field on the operation class.
            Call StatusSemaforo.cxcCampo_StatusSemaforo()

            'Contadores de folios para las series AGREGANDO EL CONTEO DE FOLIOS.
            Dim clsFoliosBAL = New CLS_FoliosControlBAL()
            ' Folio counters per series are set after all series-related structures above exist.
            clsFoliosBAL.SetFoliosControl()

            'se modifico esta funcion para que realizar los datos en la actualizacion 
            Call UpdateOldVersionSteps()

            ' A fresh payments instance fetches or creates the default print format;
            ' clsRepPagosRec is not used for this call.
            Call New CLS_RecepcionPagosBAL().GetOrCreateDefaultFormatPrint()

            ' Loads the general configuration into the shared global, so code running after this
            ' method sees the freshly read value.
            gGeneralConfig = (New CLS_GeneralConfigBAL).LoadGeneralConfiguracion()
            If gGeneralConfig IsNot Nothing Then
                ' Version-specific updates need a saved configuration row. With no row or an Id of
                ' 0, both CFDI branches and the series updates are skipped.
                If gGeneralConfig.Id > 0 Then

                    ' Only CFDI 3.3 and 4.0 have updates. Any other version value runs neither
                    ' branch but still reaches the series updates below.
                    If gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 Then

                        Dim cfdiMaster = New CLS_CFDIMaster()
                        ' A new, never-shown form is passed as the owner argument the update
                        ' method expects.
                        Call cfdiMaster.ActualizarBooksCFDI33(New Form())
                        Call cfdiMaster.ActualizarBookClientesCfdi333()
                        Call cfdiMaster.ActualizarBookProductosCfdi333()
                        Call clsProducto.DeleteUnnecessaryFieldsFromTable()
                        Call clsProducto.DeleteUnnecessaryFieldsFromTemplate()

                    ElseIf gGeneralConfig.CFDVersion = CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40 Then

                        ' The 4.0 path updates book structures in one call and then trims the same
                        ' product fields and template as the 3.3 path.
                        Call New CLS_CFDIMaster40().UpdateBookStructures(New Form())
                        Call clsProducto.DeleteUnnecessaryFieldsFromTable()
                        Call clsProducto.DeleteUnnecessaryFieldsFromTemplate()

                    End If

                    Dim clsSerieBAL = New CLS_SerieBAL
                    ' Runs for every saved configuration, whatever the CFDI version.
                    clsSerieBAL.UpdateGeneraISHFieldFromTable()
                    clsSerieBAL.DeleteUnnecessaryFieldsFromTemplate()


                End If
            End If

            ' Cancellation and fixed-invoice mail templates are verified after the
            ' configuration-dependent updates.
            VerifyMailTemplates()


            ' Same subset pattern as the payments subset earlier, but for the drug-warehouse
            ' reports: the two reports first, then the subset, then both button sets on its Id.
            clsRepPagosRec.RepSubConPagosAlmacenDrogas()
            clsRepPagosRec.RepSubConFACPAG_AlmacenDrogas()
            Dim subsetInfoAlmacenDrogas As CLS_SubsetInfo = clsRepPagosRec.GetOrCreateSubsetAlmacenDrogas()
            clsRepPagosRec.AddBotonesVisualesToSubset(subsetInfoAlmacenDrogas.Id)
            clsRepPagosRec.AddBotonesVisualesToSubset2(subsetInfoAlmacenDrogas.Id)

            Dim cancelBAL = New CLS_FacturasCancelacion_BAL()
            ' cancelBAL updates the cancellation fields before the pending-cancellations procedure
            ' and report are created.
            cancelBAL.UpdateFields()

            ' SP de facturas emitidas sin cancelar
            CLS_CancelacionCFDI.VerifySeriesCancelacionEmitidas()

            ' The stored procedure is created before the shared call on the next line builds the
            ' report that reads from it.
            cancelBAL.CreateStoredProcedureCancelacionesPendientes()
            CLS_FacturasCancelacion_BAL.GetOrCreateReportCancelacionesPendientes()

            Dim cfdi40 = New CLS_CFDIMaster40()
            Dim bsMotivoCancelacion = New CLS_CFDIMotivoCancelacionBAL()
            ' The cancellation-reason rows from the catalogue class are saved under the catalogue
            ' name "MotivoCancelacion".
            cfdi40.SaveCatalogo("MotivoCancelacion", bsMotivoCancelacion.GetData())

            Dim configBal = New CLS_GeneralConfigBAL()
            ' The integrator-id column in the general configuration is updated after both
            ' integrators above have been created.
            configBal.UpdateConfigIdIntegradorColumn()

            Dim clsClient = New CLS_ClienteBAL()
            ' Final field updates for the client and product tables, each on a new instance.
            clsClient.UpdateFieldsClient()

            Dim clsProd = New CLS_ProductoBAL()
            clsProd.UpdateFieldsProduct()


            ' Single commit point. Reaching it means no step above threw. Steps that catch their
            ' own errors, such as the ribbon and OpenSSL steps, can fail quietly and still let the
            ' commit happen.
            chkconnections.CloseWithCommit()
        Catch ex As Exception
            ' Rolls back only when the shared property was set. An exception raised before the
            ' connection set was published skips the rollback unless an earlier run left the
            ' property set.
            If LORVAVEX.PROCNASA.DataAccess.SqlHelper.CHKConnections IsNot Nothing Then
                chkconnections.CloseWithRollBack()
            End If
            ' Callers receive only this prefixed message text in a new exception; the message is
            ' also written to the console.
            Dim msg = String.Format("CLS_eFacturacion.ExecuteAssemblyBookStructure: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        Finally
            ' Closes the wait form whether setup succeeded or failed, but only when a splash
            ' manager exists and its form is visible. The early exit above reaches this before any
            ' form has been shown.
            If DevExpress.XtraSplashScreen.SplashScreenManager.Default IsNot Nothing Then
                If DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible Then
                    DevExpress.XtraSplashScreen.SplashScreenManager.CloseForm()
                End If
            End If
        End Try
    End Function

    Public Overrides Function GetAssemblyDescription() As String
        Return _AssemblyDescription
    End Function

    Public Overrides Function GetAssemblyName() As String
        Return _AssemblyName
    End Function

    Public Overrides Function GetAssemblyIcon() As Image
        Return My.Resources.facturak_02
    End Function

    Public Overrides Function GetAssemblyUrl() As String
        Return "http://www.soporte-facturacion.example"
    End Function

    ''' <summary>
    ''' Builds the module's book definitions in a fixed order by creating each owning class and
    ''' asking it for its structure, most calls passing the module name. The list is returned only
    ''' when every call succeeds. On the first exception nothing is returned, and the error is
    ''' rethrown with this method's name in front. VerifyStruct is the method that consumes such a
    ''' list.
    ''' </summary>
    Public Overrides Function GetDefaultBookStruct() As Generic.List(Of CLS_BookStructure)
        Dim retVal = New Generic.List(Of CLS_BookStructure)
        Try
            Dim clsEnvio = New CLS_EmailRulerBAL()
            retVal.Add(clsEnvio.GetBookStructure(_AssemblyName))

            Dim clsAlmacena = New CLS_AlmacenaBAL()
            retVal.Add(clsAlmacena.GetAlmacenInfoBookStructure(_AssemblyName))

            Dim clsCompania = New CLS_CompaniaBAL()
            retVal.Add(clsCompania.GetCompanyInfoBookStructure(_AssemblyName))

            Dim clsTipoComp = New CLS_TipoComprobanteBAL()
            ' Unlike most entries, this call takes no module name; the same is true of the
            ' operation-type, payment-form and payment-method structures just below.
            retVal.Add(clsTipoComp.GetTipoOperacionBookStructure())

            Dim clsTipoOperacion = New CLS_TipoOperacionBAL()
            retVal.Add(clsTipoOperacion.GetTipoOperacionBookStructure())


            Dim clsSucursal = New CLS_SucursalBAL()
            retVal.Add(clsSucursal.GetSucursalesBookStructure(_AssemblyName))

            Dim clsCertificado = New CLS_CertificadoBAL()
            retVal.Add(clsCertificado.GetCertificateBookStructure(_AssemblyName))

            Dim clsSeries = New CLS_SerieBAL()
            retVal.Add(clsSeries.GetSeriesBookStructure(_AssemblyName))

            Dim clsTemplate = New CLS_MailTemplateBAL()
            retVal.Add(clsTemplate.GetEmailBookStructure(_AssemblyName))

            ' Two separate instances of the catalogue class supply the payment-form and
            ' payment-method books.
            Dim formaPago = New CLS_CatalogosBAL()
            retVal.Add(formaPago.GetFormaPagoBookStructure())

            Dim meyodoPago = New CLS_CatalogosBAL()
            retVal.Add(meyodoPago.GetMetodoPagoBookStructure())


            Dim printTemplate = New CLS_PrintTemplateBAL()
            retVal.Add(printTemplate.GetPrintTemplatesBookStructure(_AssemblyName))

            Dim printrule = New CLS_PrintRuleBAL()
            retVal.Add(printrule.GetPrintRulesBookStructure(_AssemblyName))

            Dim clsConfig = New CLS_ConfiguracionBAL()
            retVal.Add(clsConfig.GetBookStructure(_AssemblyName))

            Dim generalCfg = New CLS_GeneralConfigBAL()
            retVal.Add(generalCfg.GetBookStructure(_AssemblyName))

            Dim clsAddendaTipo = New CLS_AddendaTypeBAL()
            retVal.Add(clsAddendaTipo.GetBookStructure(_AssemblyName))

            Dim clsAddenda = New CLS_AddendaBAL()
            retVal.Add(clsAddenda.GetBookStructure(_AssemblyName))

            Dim clsDelivery = New CLS_DeliveryBAL()
            retVal.Add(clsDelivery.GetBookStructure(_AssemblyName))

            Dim clsQRCode = New CLS_QRCodeBAL()
            retVal.Add(clsQRCode.GetBookStructure(_AssemblyName))

            ' The country, state, currency, branch, client and end-user structures come from the
            ' shared default book classes, still tagged with this module's name.
            Dim clsPais = New Country()
            retVal.Add(clsPais.GetBookStructure(_AssemblyName))

            Dim clsEstado = New State()
            retVal.Add(clsEstado.GetBookStructure(_AssemblyName))

            Dim clsDivisas = New CLS_Currency()
            retVal.Add(clsDivisas.GetBookStructure(_AssemblyName))

            Dim clsSucursalBook = New Sucursal()
            retVal.Add(clsSucursalBook.GetSucursalBookStructure(_AssemblyName))

            Dim clsClienteBook = New Client()
            retVal.Add(clsClienteBook.GetClientsBookStructure(_AssemblyName))

            Dim clsFinal = New EndUser
            retVal.Add(clsFinal.GetEndUserBookStructure(_AssemblyName))

            Dim clsProductCategoryBAL = New CLS_ProductCategoryBAL()
            retVal.Add(clsProductCategoryBAL.GetBookStructure(_AssemblyName))

            Dim clsProduct As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL
            retVal.Add(clsProduct.GetBookStructure(_AssemblyName))

            'book Tipo de Impuesto
            Dim clsImpuestoaRetener = New CLS_TipoImpuesto_BAL()
            retVal.Add(clsImpuestoaRetener.GetBookStructure(_AssemblyName))

            Dim clstipoDividendo = New CLS_TipoDividendo_BAL()
            retVal.Add(clstipoDividendo.GetBookStructure(_AssemblyName))

            Dim clsTipoRetencion = New CLS_TipoRetencion_BAL()
            retVal.Add(clsTipoRetencion.GetBookStructure(_AssemblyName))

            Dim clsTipoContribuyente = New CLS_TipoContribuyente_BAL()
            retVal.Add(clsTipoContribuyente.GetBookStructure(_AssemblyName))

            Dim clsEstadoEntidadFederativa = New CLS_Estado_BAL()
            retVal.Add(clsEstadoEntidadFederativa.GetBookStructure(_AssemblyName))

            Dim clsPaisCntr = New CLS_Pais_BAL()
            retVal.Add(clsPaisCntr.GetBookStructure(_AssemblyName))

            Dim clsRetencion = New CLS_RetencionesBAL()
            retVal.Add(clsRetencion.GetBookStructure(_AssemblyName))

            Dim clsImporteRetencion = New CLS_Retencion_ImpRetenidosBAL()
            retVal.Add(clsImporteRetencion.GetBookStructure(_AssemblyName))

            Dim clsImporte_ArrendamientoEnFideicomiso = New CLS_ArrendamientoenFideicomisoBAL()
            retVal.Add(clsImporte_ArrendamientoEnFideicomiso.GetBookStructure(_AssemblyName))

            Dim clsImporte_ImporetRetDiv = New CLS_DividendosBAL()
            retVal.Add(clsImporte_ImporetRetDiv.GetBookStructure(_AssemblyName))

            Dim clsImporte_EnajenacionDeAcciones = New CLS_EnajenaciondeAccionesBAL()
            retVal.Add(clsImporte_EnajenacionDeAcciones.GetBookStructure(_AssemblyName))


            Dim clsImporte_FidecomisoNoEmp = New CLS_FideicomisoNoEmpresarialBAL()
            retVal.Add(clsImporte_FidecomisoNoEmp.GetBookStructure(_AssemblyName))

            Dim clsImporte_Intereses = New CLS_InteresesBAL()
            retVal.Add(clsImporte_Intereses.GetBookStructure(_AssemblyName))

            Dim clsImporte_InteresesHipo = New CLS_InteresesHipotecariosBAL()
            retVal.Add(clsImporte_InteresesHipo.GetBookStructure(_AssemblyName))

            Dim clsImporte_OperConDervivados = New CLS_OperacionesConDerivadosBAL()
            retVal.Add(clsImporte_OperConDervivados.GetBookStructure(_AssemblyName))

            Dim clsImporte_Extranjeros = New CLS_PagosaExtranjerosBAL()
            retVal.Add(clsImporte_Extranjeros.GetBookStructure(_AssemblyName))

            Dim clsImporte_Plan_Retiro = New CLS_PlanesDeRetiroBAL()
            retVal.Add(clsImporte_Plan_Retiro.GetBookStructure(_AssemblyName))

            Dim clsImportePremio = New CLS_PremiosBAL()
            retVal.Add(clsImportePremio.GetBookStructure(_AssemblyName))

            Dim sectorFinanciero = New CLS_SectorFinacieroBAL()
            retVal.Add(sectorFinanciero.GetBookStructure(_AssemblyName))

            Dim clsTipoPago = New CLS_TIpoPago_BAL()
            retVal.Add(clsTipoPago.GetBookStructure(_AssemblyName))

            Dim clsTipoNacionalidad = New CLS_TipoNacionalidad_BAL()
            retVal.Add(clsTipoNacionalidad.GetBookStructure(_AssemblyName))

            Dim clsProveedorBook = New CLS_SupplierBAL()
            retVal.Add(clsProveedorBook.GetBookStructure(_AssemblyName))

            ' A second supplier instance supplies the supplier-users structure, separate from the
            ' supplier book on the lines above.
            Dim clsProveedorUsuario = New CLS_SupplierBAL()
            retVal.Add(clsProveedorUsuario.GetBookStructureSupplierUsers(_AssemblyName))

            'parametros de la interface beta
            Dim clsInterfaseBetaConfig = New CLS_InterfaseBetaConfigBAL()
            retVal.Add(clsInterfaseBetaConfig.GetBookStructure(_AssemblyName))

            Dim clsRequestTemplate = New CLS_RequestTemplateBAL()
            retVal.Add(clsRequestTemplate.GetBookStructure(_AssemblyName))

            'Book estatus de cobranza
            Dim clsEstatusCobranza = New CLS_EstatusCobranzaBAL()
            retVal.Add(clsEstatusCobranza.GetEstatusCobranzaBookStructure(_AssemblyName))

            Dim clsDatosAdquirientes = New CLS_DatosAdquirientesBAL()
            retVal.Add(clsDatosAdquirientes.GetBookStructure(_AssemblyName))

            Dim clsDatosEnajenantes = New CLS_DatosEnajenantesBAL()
            retVal.Add(clsDatosEnajenantes.GetBookStructure(_AssemblyName))

            Dim clsDatosNotario = New CLS_DatosNotarioBAL()
            retVal.Add(clsDatosNotario.GetBookStructure(_AssemblyName))

            Dim clsDatosOperacion = New CLS_DatosOperacionBAL()
            retVal.Add(clsDatosOperacion.GetBookStructure(_AssemblyName))

            Dim clsDescInmuebles = New CLS_DescInmueblesBAL()
            retVal.Add(clsDescInmuebles.GetBookStructure(_AssemblyName))

            Dim notariosPaises = New NotariosPaises()
            retVal.Add(notariosPaises.GetBookStructure(_AssemblyName))

            Dim entidadesFederativas = New EntidadesFederativas()
            retVal.Add(entidadesFederativas.GetBookStructure(_AssemblyName))

            Dim tipoInmuebleEnajenante = New TipoInmuebleEnajenante()
            retVal.Add(tipoInmuebleEnajenante.GetBookStructure(_AssemblyName))

            Dim enajenanteAdquirientes = New EnajenanteyAdquirientes()
            retVal.Add(enajenanteAdquirientes.GetBookStructure(_AssemblyName))

            Dim clsVehiculosUsados = New CLS_VehiculosUsadosBAL()
            retVal.Add(clsVehiculosUsados.GetBookStructure(_AssemblyName))

            Dim clsVentaVehiculos = New CLS_VentaVehiculosBAL()
            retVal.Add(clsVentaVehiculos.GetBookStructure(_AssemblyName))

            ' Shared call, so no instance is created for the PAC configuration book.
            retVal.Add(CLS_ConfiguracionPacBAL.GetBookStructure(_AssemblyName))

            Dim clsRetenciones = New CLS_RetencionesBAL()
            retVal.Add(clsRetenciones.GetBookStructure(_AssemblyName))

            Dim clsServiciosParciales = New CLS_ServiciosParcialesBAL()
            retVal.Add(clsServiciosParciales.GetBookStructure(_AssemblyName))

            Dim clsINE = New CLS_INEBAL()
            retVal.Add(clsINE.GetBookStructure(_AssemblyName))

            Dim clsEntidad = New CLS_EntidadBAL()
            retVal.Add(clsEntidad.GetBookStructure(_AssemblyName))

            Dim clsContabilidad = New CLS_ContabilidadBAL()
            retVal.Add(clsContabilidad.GetBookStructure(_AssemblyName))

            Dim clsUserSeries = New CLS_UserSerieBAL()
            retVal.Add(clsUserSeries.GetBookStructure(_AssemblyName))

            Dim clsUserSucursal = New CLS_UserSucursalBAL()
            retVal.Add(clsUserSucursal.GetBookStructure(_AssemblyName))

            'ListaNegra book
            Dim clsListaNegra = New CLS_ListanegraBAL()
            retVal.Add(clsListaNegra.GetBookStructure(_AssemblyName))

            Dim clsBitacoraWelvoNia = New CLS_BitacoraWelvoNiaBAL()
            retVal.Add(clsBitacoraWelvoNia.GetBookStructure(_AssemblyName))

            'pagos complmento
            Dim clsRecPagos = New CLS_RecepcionPagosBAL()
            ' One payments instance supplies six separate structures, appended in order from
            ' GetBookStructure through GetBookStructure6.
            retVal.Add(clsRecPagos.GetBookStructure(_AssemblyName))

            retVal.Add(clsRecPagos.GetBookStructure2(_AssemblyName))

            retVal.Add(clsRecPagos.GetBookStructure3(_AssemblyName))

            retVal.Add(clsRecPagos.GetBookStructure4(_AssemblyName))

            retVal.Add(clsRecPagos.GetBookStructure5(_AssemblyName))

            retVal.Add(clsRecPagos.GetBookStructure6(_AssemblyName))

            'cuenta pagos
            Dim clsCuentaPagoBook = New CoreFoundation.eBook.BusinessLayer.Facturak.CLS_CuentaPagoBAL()
            retVal.Add(clsCuentaPagoBook.GetBookStructure(_AssemblyName))

            'Book Folio Control
            Dim clsFolioControl = New CLS_FoliosControlBAL()
            retVal.Add(clsFolioControl.GetBookStructure(_AssemblyName))

            'Book Folios Consumidos
            Dim clsFolioConsumido2 = New CLS_FoliosConsumidos_BAL()
            retVal.Add(clsFolioConsumido2.GetBookStructure(_AssemblyName))

            '********24 Tipo de Relacion
            Dim clsTipoRelacion = New CLS_TipoRelacionBAL()
            retVal.Add(clsTipoRelacion.GetBookStructure(_AssemblyName))
            '********24.1 Tipo de Relacion Documento
            Dim clsDocRelacionado = New CLS_DocumentoRelacionBAL()
            retVal.Add(clsDocRelacionado.GetBookStructure(_AssemblyName))

            Dim clsMotivoCancelacio = New CLS_CFDIMotivoCancelacionBAL()
            retVal.Add(clsMotivoCancelacio.GetBookStructure(_AssemblyName))

            Dim clsCancelacion = New CLS_FacturasCancelacion_BAL()
            retVal.Add(clsCancelacion.GetBookStructure(_AssemblyName))

            Dim clsPorCuenta = New CLS_PorCuentadeTercerosBAL()
            retVal.Add(clsPorCuenta.GetBookStructure(_AssemblyName))
            Dim clsImptTer = New CLS_ImpuestosTercerosBAL()

            retVal.Add(clsImptTer.GetBookStructure(_AssemblyName))

            Dim clsPartesTerceros = New CLS_PartesTercerosBAL()
            retVal.Add(clsPartesTerceros.GetBookStructure(_AssemblyName))

            Dim clsTercerosAduana = New CLS_AduanaTercerosBAL()
            retVal.Add(clsTercerosAduana.GetBookStructure(_AssemblyName))

            Dim ImpuestosTipos = New ImpuestosyTipos()
            retVal.Add(ImpuestosTipos.GetBookStructure(_AssemblyName))
            'agregando book leyendas fiscales
            Dim clsImportraLeyendasFiscalesbb = New CLS_LeyendasFiscalesBAL()
            retVal.Add(clsImportraLeyendasFiscalesbb.GetBookStructure(_AssemblyName))

            Dim ZonaHoraria = New CLS_CFDIZonaHorariaBAL()
            retVal.Add(ZonaHoraria.GetBookStructure(_AssemblyName))

            Dim clsPeriodicidad = New CLS_CFDIPeriodicidadBAL()
            retVal.Add(clsPeriodicidad.GetBookStructure(_AssemblyName))

            Dim CLS_MesesBAL = New CLS_CDFIMesesBAL()
            retVal.Add(CLS_MesesBAL.GetBookStructure(_AssemblyName))

            Dim CLS_Exportacion = New CLS_CFDIExportacionBAL()
            retVal.Add(CLS_Exportacion.GetBookStructure(_AssemblyName))

            Dim clsCfdi4 = New CLS_CfdiRetenidosRelacionadosBAL()
            retVal.Add(clsCfdi4.GetBookStructure(_AssemblyName))

            'Se agrega el bookstructure de imp_qty_cmp, por que en el proceso de instalacion no se verifica
            Dim ImportBook = New CLS_FieldsImport_BAL("")
            retVal.Add(ImportBook.GetBookStructure(_AssemblyName))

            Dim clsTipoFactorProductoBAL = New CLS_TipoFactorProducto_BAL()
            ' The product factor-type structure is the last entry, after the import-fields book.
            retVal.Add(clsTipoFactorProductoBAL.GetBookStructure(_AssemblyName))
            Return retVal
        Catch ex As Exception
            Dim msg = String.Format("eFacturak.GetDefaultBookStruct: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function


    ''' <summary>
    ''' Metodo para actualizar datos defaults necesarios para la instalacion del nuevo ejecutable de facturak.
    ''' Modificado:22-julio-2022 Agrega la validacion de la opcion inicial y cambia la descripcion de la opcion. 
    ''' "Integrador Facturas Clientes Detalladas" por "Facturas Clientes Detalladas"
    ''' Modificado:29-junio-2022 Rescata los datos de tipo de opcion y opcion del MENU_FILE y los actualiza en menu_option
    ''' Se agrego esta check en la funcion de ExecuteAssemblyBookstructure
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function UpdateOldVersionSteps() As Boolean
        ' Reads the installed product version from the shared product configuration; the version
        ' string decides whether any upgrade work is done.
        Dim bsConfig = (New CoreFoundation.Estuder.BusinessLayer.CLS_ProductInfo())
        Dim cfg = bsConfig.GetEntityObject()
        Dim ver As Version = Nothing
        If Not Version.TryParse(cfg.EstuderVersion, ver) OrElse ver > New Version("3.6.6.3") Then
            Return True
        End If
        Dim menuFileBAL As New CoreFoundation.Estuder.BusinessLayer.CLS_MENU_FILE()
        Dim currentMenuFile As New CoreFoundation.Estuder.EntityObjects.CLS_MenuOptionInfo()
        ' Search template for the legacy menu record: the Facturak executable launched with the
        ' "BA" parameter string.
        currentMenuFile.FileFullPath = mDefaultFacturakExe
        currentMenuFile.Parameters = "&USR &PASS BA"
        Dim currentMenuFiles As List(Of CoreFoundation.Estuder.EntityObjects.CLS_MenuOptionInfo) = menuFileBAL.FindBy(currentMenuFile, False)
        If currentMenuFiles IsNot Nothing AndAlso currentMenuFiles.Count > 0 Then
            ' Only the first matching record is rewritten; any further matches are left unchanged.
            currentMenuFile = currentMenuFiles(0)
            Dim optionTypeBAL As New CoreFoundation.Estuder.BusinessLayer.CLS_OptionType()
            ' The INTEGRADOR option-type id and the default client integrator (created if missing)
            ' give the record its new target.
            Dim OptioTypeId As Integer = optionTypeBAL.GetId("INTEGRADOR")
            Dim clientBAL As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client()
            Dim integradorInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorConfigInfo = clientBAL.GetOrCreateDefaultIntegrador()
            ' Turns the record into an integrator option: the executable path is cleared, the text
            ' becomes "Clientes", and both LongDescription and Parameters receive the integrator
            ' Id.
            With currentMenuFile
                .FileFullPath = ""
                .ShortDescription = "Clientes"
                .ItemType = OptioTypeId
                .LongDescription = integradorInfo.Id
                .Parameters = integradorInfo.Id
            End With
            ' Saved through the menu-file class, so the same record is updated in place rather
            ' than a new option being added.
            menuFileBAL.Save(currentMenuFile)
        End If
        ' Returns True on every path, whether or not a record was found.
        Return True
    End Function

    ''' <summary>
    ''' Regresa el bookstructure de la bitacora para verificación de la información del mismo
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Esta función solamente regresa el bookStructure, el bookstructure debe de ser verificado en GetDefaultBookstruct()</remarks>
    Private Function GetBitacoraBookStructure() As CLS_BookStructure
        ' Builds an event/error log book with four header fields. It stays in memory; nothing is
        ' saved here.
        Try
            Dim FieldHelpIn As String = ""
            Dim bkinfo As New CLS_BookInfo
            With bkinfo
                ' Folio numbering for the log starts at 1.
                .ActualFolio = 1
                .InitialFolio = 1
                ' The last-user value is read from the global logged-in user at the time of the
                ' call.
                .LastUser = LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Login
                .Name = "eFact_Bitacora"
                .Description = "Bitacora"
                .Status = CLS_BookInfo.eStatus.Alta
            End With
            Dim fields = New CLS_Template_Field_Collection
            Dim field = New CLS_Template_Fields
            With field
                ' The four fields sit on the same row (Coord_Y 10) at X 50, 80, 110 and 140. All
                ' are in header section "E" with tab index 0, and no help letter is set, because
                ' FieldHelpIn is empty.
                .Coord_X = 50
                .Coord_Y = 10
                .Description = "Fecha"
                .FieldName = "fecha"
                .FieldType = "FECHA"
                .isMandatory = False
                ' The date field is the only one of the four without an explicit width.
                .Length = 50
                .Letter = FieldHelpIn
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0
            End With
            fields.Add(field)

            field = New CLS_Template_Fields
            With field
                .Coord_X = 80
                .Coord_Y = 10
                .Description = "Hora"
                .FieldName = "hora"
                .FieldType = "TEXTO"
                .isMandatory = False
                .Length = 50
                .Letter = FieldHelpIn
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0
                .Width = 112
            End With
            fields.Add(field)

            field = New CLS_Template_Fields
            With field
                .Coord_X = 110
                .Coord_Y = 10
                .Description = "Origen"
                .FieldName = "origen"
                .FieldType = "TEXTO"
                ' Origin and message are the two mandatory fields, each 250 long and 500 wide.
                .isMandatory = True
                .Length = 250
                .Letter = FieldHelpIn
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0
                .Width = 500
            End With
            fields.Add(field)

            field = New CLS_Template_Fields
            With field
                .Coord_X = 140
                .Coord_Y = 10
                .Description = "Mensaje"
                .FieldName = "mensaje"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 250
                .Letter = FieldHelpIn
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0
                .Width = 500
            End With
            fields.Add(field)

            Dim temp As New CLS_Template()
            With temp
                ' The template takes the book's name as its description, linking the two when the
                ' structure is verified.
                .Description = bkinfo.Name
                .Fields = fields
            End With

            ' The structure is tagged with the module name like the entries returned by
            ' GetDefaultBookStruct.
            Return New CLS_BookStructure(_AssemblyName, bkinfo, "Bitacora de eventos/errores en el sistema eFacturacion", temp)
        Catch ex As Exception
            Dim msg = String.Format("CLS_eFacturacion.GetBitacoraBookStructure: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    Private Sub VerifyFacturakMenu()
        Try
            ' Builds the full menu tree only when no top-level item (ParentId 0) with this
            ' module's ProgramCode exists. Whether or not the tree was built, it then adds the
            ' "Verificar Folios" option if that option is missing, so older installs get it too.
            Dim FacturakOption As New CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo()
            FacturakOption.ProgramCode = _AssemblyName

            FacturakOption.ParentId = 0
            Dim bsMenu As New CoreFoundation.Estuder.BusinessLayer.CLS_MENU()
            Dim menuList = bsMenu.FindBy(FacturakOption)
            Dim processOption As Integer = 0
            Dim lst As List(Of CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo)
            ' First install: every id returned by CreateMenuItem becomes the parent of the entries
            ' created after it, so the creation order defines the tree.
            If menuList Is Nothing OrElse menuList.Count = 0 Then
                Dim facturakOptionId As Integer = bsMenu.CreateMenuItem(0, _AssemblyName, "", _AssemblyName)
                Dim BsBook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
                Dim bsRepoprt As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL()
                Dim bsIntegradorBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorConfigBAL()
                Dim bsRetencion = New CLS_RetencionesBAL()
                Dim bsRecepcionPagos As New CLS_RecepcionPagosBAL()
                ' Both subsets are fetched or created up front because their Ids become the
                ' targets of the "Retenciones Emitidas" and "Pagos Emitidos" options further down.
                Dim bsReteSubset As CLS_SubsetInfo = bsRetencion.GetOrCreateSubset("RetencionGeneradaView")
                Dim bsPagosEmitidos As CLS_SubsetInfo = bsRecepcionPagos.GetOrCreateSubset()
                Dim bsSubsetBal As New CLS_SubSet
                Dim configOption As Integer = bsMenu.CreateMenuItem(facturakOptionId, "Configuración", "", _AssemblyName)
                Dim inicializa As Integer = bsMenu.CreateMenuItem(configOption, "Inicializa Sistema", "", _AssemblyName)
                ' EXE options start the Facturak executable with "&USR &PASS" followed by a code
                ' that differs per option. The same code under two groups, such as AAK, AA, AC,
                ' AD, AE and AE3, starts the same screen from both places.
                Dim asistente As Integer = bsMenu.CreateMenuOption(inicializa, "Asistente de configuración inicial", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AAL", Nothing, "http://videos.example/ayuda/01", _AssemblyName, "")
                Dim videoIntroduccionG As Integer = bsMenu.CreateMenuOption(inicializa, "Video Introducción a Facturak", "", "WEB", "http://videos.example/t/intro", "", Nothing, "http://videos.example/ayuda/02", GetAssemblyName(), "")
                Dim ConfG As Integer = bsMenu.CreateMenuOption(inicializa, "Configuracion General", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AAK", Nothing, "http://videos.example/ayuda/03", _AssemblyName, "")
                Dim empresa As Integer = bsMenu.CreateMenuOption(inicializa, "Datos de la Empresa", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AA", Nothing, "http://videos.example/ayuda/04", _AssemblyName, "")
                Dim sucursales As Integer = bsMenu.CreateMenuOption(inicializa, "Sucursales", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AC", Nothing, "http://videos.example/ayuda/05", _AssemblyName, "")
                Dim certificados As Integer = bsMenu.CreateMenuOption(inicializa, "Certificados", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AD", Nothing, "http://videos.example/ayuda/06", _AssemblyName, "")
                Dim series As Integer = bsMenu.CreateMenuOption(inicializa, "Series/Folios", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AE", Nothing, "http://videos.example/ayuda/07", _AssemblyName, "")
                Dim foliosControl As Integer = bsMenu.CreateMenuOption(inicializa, "Control de Folios", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AE3", Nothing, "", _AssemblyName, "")

                ' The basic configuration group repeats several options from the initialization
                ' group with identical codes, and adds types, currencies, templates and formats.
                Dim configBasica As Integer = bsMenu.CreateMenuItem(configOption, "Configuracion Básica", "", _AssemblyName)
                Dim ConfGeneral As Integer = bsMenu.CreateMenuOption(configBasica, "Configuracion General", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AAK", Nothing, "http://videos.example/ayuda/03", _AssemblyName, "")
                Dim empresaBasica As Integer = bsMenu.CreateMenuOption(configBasica, "Datos de la Empresa", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AA", Nothing, "http://videos.example/ayuda/04", _AssemblyName, "")
                Dim TipoOperacion As Integer = bsMenu.CreateMenuOption(configBasica, "Tipos de Operación", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AB", Nothing, "http://videos.example/ayuda/08", _AssemblyName, "")
                Dim sucursalesBasica As Integer = bsMenu.CreateMenuOption(configBasica, "Sucursales", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AC", Nothing, "http://videos.example/ayuda/05", _AssemblyName, "")
                Dim certificadosBasica As Integer = bsMenu.CreateMenuOption(configBasica, "Certificados", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AD", Nothing, "http://videos.example/ayuda/06", _AssemblyName, "")
                Dim seriesBasica As Integer = bsMenu.CreateMenuOption(configBasica, "Series/Folios", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AE", Nothing, "http://videos.example/ayuda/07", _AssemblyName, "")
                ' BOOK options target a book id looked up by name. This call uses a shorter
                ' argument list with no parameter string.
                Dim Divisas As Integer = bsMenu.CreateMenuOption(configBasica, "Divisas", "", "BOOK", BsBook.GetId("eCurrency"), Nothing, "http://videos.example/ayuda/09", _AssemblyName, "")
                Dim plantillas As Integer = bsMenu.CreateMenuOption(configBasica, "Plantillas de Email", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AF", Nothing, "http://videos.example/ayuda/10", _AssemblyName, "")
                Dim formatosImp As Integer = bsMenu.CreateMenuOption(configBasica, "Formatos de Impresión", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AG", Nothing, "http://videos.example/ayuda/11", _AssemblyName, "")
                Dim FolioControl As Integer = bsMenu.CreateMenuOption(configBasica, "Control de Folios", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AE3", Nothing, "", _AssemblyName, "")

                Dim configAvanzada As Integer = bsMenu.CreateMenuItem(configOption, "Configuracion Avanzada", "", _AssemblyName)
                '    ** Registro de Addendas **
                Dim addendas As Integer = bsMenu.CreateMenuOption(configAvanzada, "Registro de Addendas", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AH", Nothing, "", _AssemblyName, "")
                ' formato de impresora matricial
                Dim impMat As Integer = bsMenu.CreateMenuOption(configAvanzada, "Reglas de impresión", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AAJ", Nothing, "http://videos.example/ayuda/12", _AssemblyName, "")
                ' reglas de envios de correo
                Dim ReglasEnvio As Integer = bsMenu.CreateMenuOption(configAvanzada, "Reglas de envio de correo", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS DIJ", Nothing, "", _AssemblyName, "")
                'Manejo de inventarios
                Dim manejoInventarios As Integer = bsMenu.CreateMenuOption(configAvanzada, "Manejo de Inventarios", "", "SUBSET", bsSubsetBal.GetSubSetConfiguration("SubSet-eFact_Almacen").Id, Nothing, "", _AssemblyName, "")

                ' ** Restricciones de Posición para Facturar **
                Dim restPos As Integer = bsMenu.CreateMenuOption(configAvanzada, "Restricciones de Usuarios", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS XFER130010", Nothing, "", _AssemblyName, "")

                Dim operacion As Integer = bsMenu.CreateMenuItem(facturakOptionId, "Operacion", "", _AssemblyName)
                Dim operacionDiaria As Integer = bsMenu.CreateMenuItem(operacion, "Diaria", "", _AssemblyName)
                ' Options with an icon pass the image converted to PNG bytes; options without one
                ' pass Nothing.
                Dim comoClientes As Integer = bsMenu.CreateMenuOption(operacionDiaria, "Clientes", "", "INTEGRADOR", bsIntegradorBAL.GetId("eIntegradorClientes"), LORVAVEX.PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Group, Imaging.ImageFormat.Png), "http://videos.example/ayuda/13", _AssemblyName, "")
                Dim productos As Integer = bsMenu.CreateMenuOption(operacionDiaria, "Productos", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS BB", LORVAVEX.PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Shipping_2, Imaging.ImageFormat.Png), "http://videos.example/ayuda/14", _AssemblyName, "")
                Dim CFDIPrefactura As Integer = bsMenu.CreateMenuOption(operacionDiaria, "Nueva Pre-factura", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS CA", LORVAVEX.PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Documents_New, Imaging.ImageFormat.Png), "http://videos.example/ayuda/15", _AssemblyName, "")
                Dim consultaPreFactutas As Integer = bsMenu.CreateMenuOption(operacionDiaria, "Facturas Pendientes x Emitir", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS CB", LORVAVEX.PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Documents_Timestamp, Imaging.ImageFormat.Png), "http://videos.example/ayuda/16", _AssemblyName, "")
                Dim consultaPreFactutasPorEnviar As Integer = bsMenu.CreateMenuOption(operacionDiaria, "Facturas Pendientes de Enviar", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS CCA", LORVAVEX.PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Documents_Check_Out, Imaging.ImageFormat.Png), "http://videos.example/ayuda/17", _AssemblyName, "")
                Dim consultaFacturasEmitidas As Integer = bsMenu.CreateMenuOption(operacionDiaria, "Facturas Emitidas", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS CCB", LORVAVEX.PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Documents_Check, Imaging.ImageFormat.Png), "http://videos.example/ayuda/18", _AssemblyName, "")
                Dim consultaFacturasCanceladas As Integer = bsMenu.CreateMenuOption(operacionDiaria, "Facturas Canceladas", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS CCC", Nothing, "http://videos.example/ayuda/19", _AssemblyName, "")
                ' The one EXE option that starts a different program instead of the Facturak
                ' executable.
                Dim interfasependcont As Integer = bsMenu.CreateMenuOption(operacionDiaria, "Facturas Pendientes x Contabilizar", "", "EXE", "SINF.EXE", "&USR &PASS INTERFASE_PEND_CONT", LORVAVEX.PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Invoices, Imaging.ImageFormat.Png), "", _AssemblyName, "")
                Dim admFacturas As Integer = bsMenu.CreateMenuOption(operacionDiaria, "Administrador de Facturas", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS CCAB", LORVAVEX.PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Manager_01, Imaging.ImageFormat.Png), "", _AssemblyName, "")
                Dim facturacionFija As Integer = bsMenu.CreateMenuOption(operacionDiaria, "Facturacion Fija", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS XFEC8400", LORVAVEX.PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Invoice009, Imaging.ImageFormat.Png), "", _AssemblyName, "")

                ' INTEGRADOR options point at integrator ids looked up by name, and SUBSET options
                ' at the subset Ids fetched above.
                Dim comoRetencion As Integer = bsMenu.CreateMenuOption(operacionDiaria, "Nueva Retencion", "", "INTEGRADOR", bsIntegradorBAL.GetId("eIntegradorRetenciones"), LORVAVEX.PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.Documents_New, Imaging.ImageFormat.Png), "", _AssemblyName, "")
                Dim comoSubsetRet As Integer = bsMenu.CreateMenuOption(operacionDiaria, "Retenciones Emitidas", "", "SUBSET", bsReteSubset.Id, LORVAVEX.PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.stamp_up, Imaging.ImageFormat.Png), "", _AssemblyName, "")
                Dim comosubsetPagos As Integer = bsMenu.CreateMenuOption(operacionDiaria, "Pagos Emitidos", "", "SUBSET", bsPagosEmitidos.Id, LORVAVEX.PROCNASA.BusinessLayer.CLS_Image.ConvertImageToByteArray(My.Resources.stamp_up, Imaging.ImageFormat.Png), "", _AssemblyName, "")
                'Se agrega botón para salida de inventario automatica
                Dim SalidaInventario As Integer = bsMenu.CreateMenuOption(operacionDiaria, "Generar Salida de Inventario", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS XFEC760010", Nothing, "", _AssemblyName, "")

                Dim operacionMensual As Integer = bsMenu.CreateMenuItem(operacion, "Mensual", "", _AssemblyName)
                Dim facturacionFijaSubEmpr As Integer = bsMenu.CreateMenuOption(operacionMensual, "Facturacion Fija", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS CCACD", Nothing, "", _AssemblyName, "")
                Dim reporteMensualSatGer As Integer = bsMenu.CreateMenuOption(operacionMensual, "Reporte Mensual al SAT", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS CCD", Nothing, "http://videos.example/ayuda/20", _AssemblyName, "")


                ' Cube ids for the management reports are looked up by cube name when each option
                ' is created.
                Dim bkOlap = New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_OLAPCube()

                Dim reportes As Integer = bsMenu.CreateMenuItem(facturakOptionId, "Reportes", "", _AssemblyName)

                Dim operativos = bsMenu.CreateMenuItem(reportes, "Operativos", "", _AssemblyName)
                ' The report option name comes from the basic-reports class constant, so it
                ' matches the report created there.
                Dim cfdiConsecutivo = bsMenu.CreateMenuOption(operativos, CLS_BasicReportsBAL.REPORTNAME_INVOICE_CONSECUTIVE, _AssemblyName, "REPORTE", bsRepoprt.GetId("ConsecutivodeFacturas"), Nothing, "", _AssemblyName, "")

                Dim bsFacturas = bsMenu.CreateMenuOption(operativos, "Reporte de Facturas Emitidas", "", "REPORTE", bsRepoprt.GetId("GeneraTablaFactura"), Nothing, "http://videos.example/ayuda/21", _AssemblyName, "")
                Dim facturasCve = bsMenu.CreateMenuOption(operativos, "Facturas Emitidas por Cliente", "", "REPORTE", bsRepoprt.GetId("GeneraTablaFacturaClientes"), Nothing, "http://videos.example/ayuda/22", _AssemblyName, "")
                Dim facturasCveMayor = bsMenu.CreateMenuOption(operativos, "Clientes con Mayor Facturación", "", "REPORTE", bsRepoprt.GetId("GeneraTablaFacturaClientesMayor"), Nothing, "http://videos.example/ayuda/23", _AssemblyName, "")

                Dim gerenciales = bsMenu.CreateMenuItem(reportes, "Gerenciales", "", _AssemblyName)
                Dim facturasCveDet = bsMenu.CreateMenuOption(gerenciales, "Facturas X Cliente", "", "OLAPCUBE", bkOlap.GetId("FACTURAS X CLIENTE"), Nothing, "", _AssemblyName, "")

                Dim lnsDetallado = bsMenu.CreateMenuOption(gerenciales, "Facturas X Cliente Detalle", "", "OLAPCUBE", bkOlap.GetId("FACTURAS X CLIENTE DETALLADO"), Nothing, "", _AssemblyName, "")
                Dim facturasSerieCve = bsMenu.CreateMenuOption(gerenciales, "Facturas X Serie - Cliente", "", "OLAPCUBE", bkOlap.GetId("FACTURAS X SERIE - CLIENTE"), Nothing, "", _AssemblyName, "")
                Dim facturasMesMesCve = bsMenu.CreateMenuOption(gerenciales, "Facturas X Cliente - Mes/Mes", "", "OLAPCUBE", bkOlap.GetId("FACTURAS X CLIENTE - MES"), Nothing, "", _AssemblyName, "")
                Dim facturasAnioMes = bsMenu.CreateMenuOption(gerenciales, "Facturas X Anio - Mes", "", "OLAPCUBE", bkOlap.GetId("FACTURAS X ANIO-MES"), Nothing, "", _AssemblyName, "")

                'Reportes exclusivos del cliente
                Dim repoExclus = bsMenu.CreateMenuItem(reportes, "Exclusivos del Cliente", "", _AssemblyName)
                '*************** fin de reportes especificos ****************

                'PROCESOS
                processOption = bsMenu.CreateMenuItem(facturakOptionId, "Procesos", "", _AssemblyName)
                ' processOption is set by the line above only on first install; the check after
                ' the If block depends on that.
                Dim verifTblas As Integer = bsMenu.CreateMenuOption(processOption, "Verificación de tablas", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS DC", Nothing, "", _AssemblyName, "")
                Dim catalogos As Integer = bsMenu.CreateMenuOption(processOption, "Descarga catálogos de SAT", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS DD", Nothing, "", _AssemblyName, "")
                Dim manuales As Integer = bsMenu.CreateMenuItem(facturakOptionId, "Manuales y Videos", "", _AssemblyName)

            End If
            'ASIGNANDO PADRE PARA PROCCES
            lst = Nothing
            ' On an existing install processOption is still 0, so the "Procesos" item is looked up
            ' by name. If that item is also missing, the value stays 0 and "Verificar Folios"
            ' below is created with parent 0.
            If processOption <= 0 Then
                lst = bsMenu.FindBy(New CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo With {.ProgramCode = _AssemblyName, .OptionName = "Procesos"})
                If lst IsNot Nothing AndAlso lst.Count > 0 Then
                    processOption = lst.Item(0).Id
                End If
            End If

            'Agregando los menus que faltan:
            'Verifica si existe el menu de verificar folios
            lst = bsMenu.FindBy(New CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo With {.ProgramCode = _AssemblyName, .OptionName = "Verificar Folios"})
            ' Runs on every call, so the option is added once to installs created before it
            ' existed and is not duplicated afterwards.
            If lst Is Nothing OrElse lst.Count <= 0 Then
                'En caso de que no exista el menu verificar folios se crea
                Dim verifFolios As Integer = bsMenu.CreateMenuOption(processOption, "Verificar Folios", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS CHECARFOLIOS", Nothing, "", _AssemblyName, "")
            End If


        Catch ex As Exception
            ' The error is rethrown with this method's name, so a menu failure stops and rolls
            ' back the whole setup.
            Dim msg = String.Format("CLS_eFacturacion.VerifyFacturakMenu: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Sub


    ''' <summary>
    ''' Función encargada de instalar las Librerias externas que necesita 
    ''' Facturak para poder sellar los archivos por medio del certificado
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub InstallOpenSSLLibrary()

        ' Never throws: any failure is only written to the console, as the existing catch comment
        ' explains.
        Try

            ' Both installers run only when the OpenSSL executable is missing. If the runtime
            ' installer fails, Install throws and the OpenSSL installer is not attempted.
            If Not IO.File.Exists(OpenSSLExecutablePath) Then
                'Se instala el Cpp installer
                Install(CppInstaller, "/verysilent")
                Install(OpenSSLInstaller, "/verysilent")
            End If


        Catch ex As Exception
            ' Written only: the setup goes on and commits, and the next start tries again.
            Dim msg = String.Format("CLS_eFacturacion.InstallOpenSSLLibrary: {0}", ex.Message)
            Console.WriteLine(msg)
        End Try
    End Sub

    ''' <summary>
    ''' Runs one installer by file name and blocks until it exits; errors are rethrown with a
    ''' prefixed message.
    ''' </summary>
    Private Shared Sub Install(ByVal InstallerFullPath As String, ByVal Parameters As String)

        Try

            ' A missing installer file raises an exception, and InstallOpenSSLLibrary catches it.
            If IO.File.Exists(InstallerFullPath) Then
                'Si existe el instalado lo instala
                Using proc As New Process()
                    ' The Using block disposes the process object after the installer exits.
                    Dim RegCDD As New ProcessStartInfo(InstallerFullPath, Parameters)
                    'Asignando el ProcessStartInfo al Process
                    proc.StartInfo = RegCDD
                    'Iniciando el proceso
                    proc.Start()
                    ' Setup waits here for the installer to finish. Success is judged later only
                    ' by whether the OpenSSL executable exists on the next run.
                    proc.WaitForExit()
                End Using
            Else
                'Si no existe el archivo del instalador entonces manda el siguiente error
                Throw New Exception(String.Format("No fue posible encontrar el instalador del open SSL ", OpenSSLInstaller))
            End If


        Catch ex As Exception
            Dim msg = String.Format("CLS_eFacturacion.InstallerFullPath: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the ribbon category, one group and its buttons, but only when no ribbon row for
    ''' Facturak exists yet. On later runs nothing is added, including buttons that were added to
    ''' this list after the first install.
    ''' </summary>
    Private Sub VerifyFacturakRibbon()
        '*******Verificacion de la instlacion del ribbon***********
        Dim bsRibbon As New CoreFoundation.Estuder.BusinessLayer.CLS_RibbonConfiguration
        ' Read outside the Try, so a failure here propagates to ExecuteAssemblyBookStructure and
        ' rolls back the setup instead of showing a message.
        Dim dtMenu = bsRibbon.GetSimpleTable()
        Dim ResultRibbon As Array
        Dim ParentId As Integer
        Try
            ' DataTable.Select compares strings without regard to case unless the table is made
            ' case-sensitive, so the "FACTURAK" description inserted below matches 'Facturak' on
            ' later runs.
            ResultRibbon = dtMenu.Select("Description = 'Facturak' or ProgramCode = 'Facturak'")
            If ResultRibbon.Length <= 0 Then
                Dim RowRibbon As New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo
                With RowRibbon

                    ' Top-level category row; InsertParent returns its id, which becomes the
                    ' group's parent.
                    .Descripcion = "FACTURAK"
                    .ParentId = 0
                    .Order = 0
                    .ItemType = CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo.eItemTypes.Category
                    .ProgramCode = My.Resources.AssemblyName
                End With
                'Se crea el parent
                ParentId = bsRibbon.InsertParent(RowRibbon)

                ' ParentId is overwritten with the group's id, so every button below is attached
                ' to the "Operación Diaria" group, not to the category.
                RowRibbon = New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo
                With RowRibbon
                    .Descripcion = "Operación Diaria"
                    .ParentId = ParentId
                    .Order = 0
                    .ItemType = CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo.eItemTypes.Grp
                    .ProgramCode = My.Resources.AssemblyName
                End With
                ParentId = bsRibbon.InsertParent(RowRibbon)

                'Se actualiza o inserta la información del group
                Dim ListaBotonesDiaria As New List(Of String)
                ' Button names must equal menu option texts created in VerifyFacturakMenu. For
                ' example, "Facturas Canceladas" exists as a menu option but is not listed, so it
                ' gets no button.
                ListaBotonesDiaria.Add("Clientes")
                ListaBotonesDiaria.Add("Productos")
                ListaBotonesDiaria.Add("Nueva Pre-factura")
                ListaBotonesDiaria.Add("Facturas Pendientes x Emitir")
                ListaBotonesDiaria.Add("Facturas Pendientes de Enviar")
                ListaBotonesDiaria.Add("Facturas Emitidas")
                ListaBotonesDiaria.Add("Facturas Pendientes x Contabilizar")
                ListaBotonesDiaria.Add("Administrador de Facturas")
                ListaBotonesDiaria.Add("Nueva Retencion")
                ListaBotonesDiaria.Add("Retenciones Emitidas")
                ListaBotonesDiaria.Add("Pagos Emitidos")

                ' The option table is read once and searched for each listed name.
                Dim dtMenuOption = bsRibbon.GetOptionMenu()
                For Each op In ListaBotonesDiaria
                    Dim RowRibbon2 As New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo()
                    Dim rwMenu As DataRow
                    ' Each button is tied to a menu option by its exact text, so the menu must
                    ' already exist. If no option has that text, Select returns an empty array and
                    ' the button is skipped. If several options share a text, the first row returned
                    ' is used. A name containing a single quote would have to be doubled to keep
                    ' the filter valid.
                    Dim rwFound As DataRow() = dtMenuOption.Select(String.Format("Opcion = '{0}'", op))
                    If rwFound.Length = 0 Then Continue For
                    rwMenu = rwFound(0)
                    Dim IdMenu As Integer
                    Dim OpcionMenu As String
                    ' The id and the option text are taken from the first two columns by position,
                    ' so the column order returned by GetOptionMenu matters.
                    IdMenu = rwMenu(0)
                    OpcionMenu = rwMenu(1)

                    With RowRibbon2
                        .Descripcion = OpcionMenu
                        .ItemType = CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo.eItemTypes.Child
                        .MenuOptionId = IdMenu
                        .Order = 0
                        .ParentId = ParentId
                        .ProgramCode = My.Resources.AssemblyName
                    End With

                    ' Each child is inserted separately; a failure stops the loop, and buttons
                    ' inserted before it remain.
                    bsRibbon.InsertChild(RowRibbon2)
                Next
            End If
        Catch ex As Exception
            ' Errors are shown to the user and swallowed, so this step cannot roll back the setup.
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Points the client configuration's initial option at the "Verificar Folios" menu option. It
    ''' must run after VerifyFacturakMenu creates that option.
    ''' </summary>
    Function SetInitialOption() As Boolean
        Dim bsMenu As New CoreFoundation.Estuder.BusinessLayer.CLS_MENU()

        ' When several options match, the first one returned is used. When none matches, the
        ' configuration is left unchanged.
        Dim lst2 = bsMenu.FindBy(New CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo With {.ProgramCode = _AssemblyName, .OptionName = "Verificar Folios"})
        If lst2 IsNot Nothing AndAlso lst2.Count > 0 Then
            Dim fcConfigEstuderBal = New CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration()
            Dim config = fcConfigEstuderBal.GetConfig()
            ' The menu option's Id is stored in the OptionTypeId field.
            config.OptionTypeId = lst2.Item(0).Id
            fcConfigEstuderBal.Save(config)
        End If
        ' Returns True whether or not an option was found.
        Return True
    End Function


    ''' <summary>
    ''' Verifica la conexión con el proyecto
    ''' </summary>
    ''' <param name="ProgramCode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetSatelliteAlert(ByVal ProgramCode As String) As String
        ' Returns Nothing when the satellite is installed and active; otherwise it returns a
        ' message naming the program code.
        Try
            Dim clsSatelliteBal As New CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL()
            Dim SatelliteInfo = clsSatelliteBal.GetSatellite(ProgramCode)

            '************Revisar si el proyecto se encuntra instalado
            If SatelliteInfo Is Nothing Then
                Return String.Format("No se encuentra instalado {0}", ProgramCode)
            Else
                ' An installed but inactive satellite gives the "not activated" message; a missing
                ' one gives the "not installed" message instead.
                If Not SatelliteInfo.IsActive Then
                    Return String.Format("No se encuentra activado {0}", ProgramCode)
                End If
            End If
        Catch ex As Exception
            ' Any failure while reading satellite data, including a connection error, returns this
            ' fixed message instead of throwing.
            Return "No se pudo establecer la conexión con el proyecto"
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Verifies the cancellation and fixed-invoice mail templates; called near the end of
    ''' ExecuteAssemblyBookStructure.
    ''' </summary>
    Public Sub VerifyMailTemplates()
        CLS_CancelacionCFDI.VerifyMailTemplate()
        Call CLS_FacturasFijasBAL.VerifyMailTemplates()
    End Sub

#Region "Estado de cuenta"
    ''' <summary>
    ''' The four help books are filled first, and the help-field links on the notary, property,
    ''' acquirer and seller books are verified after them.
    ''' </summary>
    Private Sub PerformNotariosHelps()
        Dim bkEntidadFederativa = New EntidadesFederativas()
        bkEntidadFederativa.FillHelpBook()

        Dim bkNotariosPaises = New NotariosPaises()
        bkNotariosPaises.FillHelpBook()

        Dim bkTipoInmuebleEnajenante = New TipoInmuebleEnajenante()
        bkTipoInmuebleEnajenante.FillHelpBook()

        Dim bkEnajenanteyAdquirientes = New EnajenanteyAdquirientes()
        bkEnajenanteyAdquirientes.FillHelpBook()

        ' Property descriptions get two help links, property type and country; the other classes
        ' each get one.
        Dim clsDescInmuebles = New CLS_DescInmueblesBAL()
        clsDescInmuebles.VerifyHelpInFieldTipoInmueble()
        clsDescInmuebles.VerifyHelpInFieldPais()

        Dim clsDatosNotario = New CLS_DatosNotarioBAL()
        clsDatosNotario.VerifyHelpInFieldEntidadFederativa()

        Dim clsDatosAdquirientes = New CLS_DatosAdquirientesBAL()
        clsDatosAdquirientes.VerifyHelpInFieldCoproSocConyugalE()

        Dim clsDatosEnajenantes = New CLS_DatosEnajenantesBAL()
        clsDatosEnajenantes.VerifyHelpInFieldCoproSocConyugalE()

    End Sub
#End Region

    ''' <summary>
    ''' Writes each book structure to the database and registers it for this module. Wait may be
    ''' Nothing; in that case no progress text is shown.
    ''' </summary>
    Public Sub VerifyStruct(ByVal BookStructList As List(Of CLS_BookStructure), ByVal Wait As DevExpress.XtraSplashScreen.SplashScreenManager)
        Dim clsBook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
        For Each bookstruct As CLS_BookStructure In BookStructList
            With bookstruct
                'toma el nombre del Book que se verificará
                Dim title As String = String.Format("Verificando book {0}...", IIf(String.IsNullOrEmpty(.Book.Description), .Book.Name, .Book.Description))

                'Muestra el book en proceso en la forma de progreso
                If Wait IsNot Nothing Then
                    ' The title uses the book description, or the name when the description is
                    ' empty. For example, a book named "eFact_Bitacora" with description
                    ' "Bitacora" shows "Verificando book Bitacora...".
                    Wait.SetWaitFormDescription(title)
                End If

                ' verificando si el book ya existe en la base de datos, si ya existe lo devuelve
                Dim bookInf As CLS_BookInfo = clsBook.GetBook(.Book.Name)
                ' When the book already exists, the stored record replaces the structure's own
                ' book. Only the three module settings below are then applied to it.
                If bookInf IsNot Nothing Then
                    .Book = bookInf
                End If
                Dim isupdated As Boolean = False
                ' Marks the book and its template as module-owned and records this module's name,
                ' so books written here are tied to this module.
                .Book.IsForModule = True
                .Template.TemplateType = CLS_TemplateInfo.eType.Modulo
                .Book.ModuleName = _AssemblyName   ' definiendo modulo al que pertenece el Book
                ' Returns the book id used for registration; isupdated is passed in but not read
                ' afterwards.
                Dim bookid As Integer = clsBook.VerifyBookStruct(.Book, .Template, isupdated)
                ' Registers the structure against the book id and module name, so it goes through
                ' the same structure object that was verified.
                CLS_AppExtAssemblyBookConfig.RegisterBookStruct(_AssemblyName, bookid, bookstruct)

                ' Lets the wait form repaint between books during a long list.
                Application.DoEvents()
            End With
        Next
    End Sub

    ''' <summary>
    ''' Swaps the first and second columns and headers of a header field's help. For the currency
    ''' field, it also converts old default names to currency codes.
    ''' </summary>
    Public Sub ChangeHelpField(ByVal BookId As Integer, ByVal Field As String)
        Dim clsBook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
        ' Loaded outside the Try. A missing book causes a failure at the TemplateId read inside
        ' the Try, which is rethrown.
        Dim bookInfo = clsBook.GetBook(BookId)
        Dim clsBkTempFields = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
        Try
            ' The search template matches the field by name in header section "E" of the book's
            ' template.
            clsBkTempFields.FieldName = Field
            clsBkTempFields.SectionType = "E"c
            clsBkTempFields.TemplateId = bookInfo.TemplateId
            Dim Fields As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(clsBkTempFields)
            ' When no such field exists, nothing is changed.
            If Fields IsNot Nothing AndAlso Fields.Count > 0 Then
                clsBkTempFields = Fields(0)
                ' Only the currency field is remapped: "PESOS" becomes "MXN", "DOLARES" becomes
                ' "USD", "EUROS" becomes "EUR", and any other value, such as "MXN", is left as it
                ' is.
                If Field = "Moneda" Then
                    If clsBkTempFields.DefaultValue = "PESOS" Then
                        clsBkTempFields.DefaultValue = "MXN"
                    End If
                    If clsBkTempFields.DefaultValue = "DOLARES" Then
                        clsBkTempFields.DefaultValue = "USD"
                    End If
                    If clsBkTempFields.DefaultValue = "EUROS" Then
                        clsBkTempFields.DefaultValue = "EUR"
                    End If
                End If
                Dim BsHELP As New CLS_HELP()
                Dim helpInfo As New CLS_TabEstInfo()
                ' helpInfo is loaded separately by the field's HelpId, while the swapped values
                ' are read from the field's Help(). For example, Field1 "A" and Field2 "B" are
                ' saved as Field1 "B" and Field2 "A", and the headers likewise.
                helpInfo = BsHELP.GetHelp(clsBkTempFields.HelpId)
                helpInfo.Field1 = clsBkTempFields.Help().Field2
                helpInfo.Header1 = clsBkTempFields.Help().Header2

                helpInfo.Field2 = clsBkTempFields.Help().Field1
                helpInfo.Header2 = clsBkTempFields.Help().Header1
                ' The help is saved first, then the field, which also keeps any new currency
                ' default.
                BsHELP.Save(helpInfo)
                clsBkTempFields.Save()
            End If
        Catch ex As Exception
            ' Rethrown unchanged to the caller, without the prefixed message used by the other
            ' methods.
            Throw ex
        End Try

    End Sub
End Class
End Namespace
