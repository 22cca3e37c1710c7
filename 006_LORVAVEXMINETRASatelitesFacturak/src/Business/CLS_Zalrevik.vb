' Runs the module's install-or-update routine and reports the data structures it owns.
' ExecuteAssemblyBookStructure calls the base setup, then a fixed sequence of private steps: it
' seeds default rows, creates reports, subsets, integrators and functions, alters tables, creates
' indexes and back-fills group month and year columns. It then builds the menu tree and the ribbon
' and installs the background image, permissions and default records. The menu and ribbon helpers
' look up an existing entry by caption or description in a list or table read once at the start,
' and insert only when nothing matches, so a rerun reuses existing ids instead of duplicating
' them. The ribbon step must run after the menu step, because each ribbon item is resolved from a
' menu option this class creates.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports System.Drawing
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business

Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Zalrevik
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Namespace Business
''' <summary>
''' Entry point for installing and updating the Zalrevik module through the CLS_AssemblyStructure
''' overrides.
''' </summary>
Public Class CLS_Zalrevik
    Inherits CoreFoundation.eBook.BusinessLayer.CLS_AssemblyStructure


    ''' <summary>
    ''' Module name used everywhere in this class: GetAssemblyName returns it, it is the caption of
    ''' the root menu and the ribbon page, the ProgramCode on every menu and ribbon entry, the value
    ''' RibbonFixProgramCode writes, and the argument to every GetBookStructure call.
    ''' </summary>
    Public Const m_AssemblyName As String = "Zalrevik"
    ''' <summary>
    ''' Empty description returned unchanged by GetAssemblyDescription.
    ''' </summary>
    Private Const m_AssemblyDescription As String = ""

    ''' <summary>
    ''' Executable name stored as the AssemblyPath of most menu options created in
    ''' VerifyZalrevikMenu.
    ''' </summary>
    Private Const m_DefaultZalrevikExe As String = "Zalrevik.exe"
    ''' <summary>
    ''' Executable name stored only by the two "Datos de la Empresa" options.
    ''' </summary>
    Private Const mDefaultFacturakExe As String = "eFacturas.exe"

    ''' <summary>
    ''' Calls the base implementation first and ignores its return value. Returns 1 when every step
    ''' completes. Any exception from any step ends the sequence at that point, so steps that
    ''' already ran stay applied and later steps are skipped. Because each helper gets or creates
    ''' its records, running the whole method again is the way to finish a partial install.
    ''' </summary>
    Public Overrides Function ExecuteAssemblyBookStructure() As Integer
        Try
            MyBase.ExecuteAssemblyBookStructure()
            ' ShowForm opens the wait form over a new Form that is never shown. The block below
            ' shows it again only if it is not visible, then sets the status text. Each later
            ' DevExpress call checks that Default is not Nothing, so a missing wait form never
            ' breaks the install.
            DevExpress.XtraSplashScreen.SplashScreenManager.ShowForm(New System.Windows.Forms.Form, GetType(CoreFoundation.WaitForm1), True, True, False)
            If DevExpress.XtraSplashScreen.SplashScreenManager.Default IsNot Nothing Then
                If (Not DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible) Then
                    DevExpress.XtraSplashScreen.SplashScreenManager.Default.ShowWaitForm()
                End If
                DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Zalrevik: Verificando estructuras...")
            End If

            ' Called on the type rather than on an instance, and before any default data is filled
            ' or any report is created.
            CLS_QRCodeBAL.AlterTableFieldQRCode()

            ' Seeds the default rows of four books. See FillDefaultDataSource. Like the other
            ' private steps, it lets exceptions reach the Catch below.
            FillDefaultDataSource()
            ' Reports, subsets, integrators and functions are created in this order, all before
            ' the table alterations that follow.
            VerifyDefaultReports()
            VerifySubsetConfigurations()
            VerifyDefaultIntegrador()
            VerifyDefaultFunctions()

            'SE CAMBIA TIPO DE DATO EN LAS TEBLAS
            Dim oMaestraBAL As New CLS_gMaestraBAL
            ' Each alter step gets a fresh BAL instance. Nothing is shared between these objects
            ' and the ones in GetDefaultBookStruct.
            oMaestraBAL.AltergMaestra()

            Dim oBitacoraBAL As New CLS_BitacoraBAL
            oBitacoraBAL.AltergBitacora()

            ' The guard leaves the status text unchanged when the form is gone. This does not
            ' abort the install.
            If DevExpress.XtraSplashScreen.SplashScreenManager.Default IsNot Nothing Then
                If (DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible) Then
                    DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Alterando gComprobanteENC...")
                End If
            End If

            Dim oComprobanteBAL As New CLS_ComprobanteBAL
            oComprobanteBAL.AltergComprobante()

            Dim ProductSupplier As New DefaultBooks.CLS_ProductSupplier
            ProductSupplier.AltergProductSupplier()

            ' CreaIndicesATablas opens the wait form itself and closes it in its own Finally.
            ' After it returns, the form is closed for every remaining step of this method, and
            ' the Finally below finds nothing visible.
            CreaIndicesATablas()

            ' Back-fills the month and year group columns. This must run after the table
            ' alterations above, because it reads and writes gGruposNombre rows through the book
            ' layer.
            scriptGruposAnioMes()

            ' VerifyZalrevikRibbon has to follow this call, because the ribbon items it adds point
            ' at menu options created here.
            VerifyZalrevikMenu()
            VerifyZalrevikRibbon()
            ' Writes the background image file only if it is missing, then registers it. See
            ' InstallBackgroundImage.
            InstallBackgroundImage()

            Dim oPermiso As New CLS_PermissionBAL
            ' Permission verification runs after the menu and ribbon entries exist.
            oPermiso.VerifyZalrevikPermissions()

            ' Default records are inserted last, so a failure in any earlier step leaves them
            ' uninserted.
            InsertDefaultRegisters()

            ' Reached only when every call above returned without throwing.
            Return 1
        Catch ex As Exception
            ' Callers always receive a plain Exception whose message is the failing step's
            ' message. No InnerException is attached, so the failing step can be identified only
            ' from the text.
            Throw New Exception(ex.Message)
        Finally
            ' Runs on success and on failure, and closes the wait form only if it is still
            ' visible.
            If DevExpress.XtraSplashScreen.SplashScreenManager.Default IsNot Nothing Then
                If (DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible) Then
                    DevExpress.XtraSplashScreen.SplashScreenManager.Default.CloseWaitForm()
                End If
            End If
        End Try
    End Function
    ''' <summary>
    ''' Builds the list of book structures in a fixed order and returns it. Each entry comes from a
    ''' BAL object asked for its structure under m_AssemblyName. There are 43 Add calls in all, one
    ''' per call, and whatever each call returns is added as it is.
    ''' </summary>
    Public Overrides Function GetDefaultBookStruct() As List(Of CoreFoundation.eBook.BusinessLayer.CLS_BookStructure)
        Dim oStructure As New List(Of CoreFoundation.eBook.BusinessLayer.CLS_BookStructure)

        Dim oComprobanteBAL As New CLS_ComprobanteBAL
        ' Every GetBookStructure variant receives the same module name, which ties each structure
        ' to this module.
        oStructure.Add(oComprobanteBAL.GetBookStructure(m_AssemblyName))

        Dim oBitacoraBAL As New CLS_BitacoraBAL
        oStructure.Add(oBitacoraBAL.GetBookStructure(m_AssemblyName))

        Dim oMaestraBAL As New CLS_gMaestraBAL
        oStructure.Add(oMaestraBAL.GetBookStructure(m_AssemblyName))

        Dim oObservaciones As New CLS_gMaestraObservaciones_BAL
        oStructure.Add(oObservaciones.GetBookStructure(m_AssemblyName))

        Dim oImportFail As New CLS_gImportFail_BAL
        oStructure.Add(oImportFail.GetBookStructure(m_AssemblyName))

        Dim oCompania As New CLS_CompaniaBAL
        ' The company BAL exposes its structure under a differently named method,
        ' GetCompanyInfoBookStructure.
        oStructure.Add(oCompania.GetCompanyInfoBookStructure(m_AssemblyName))

        Dim oAgrupacion As New CLS_AgrupacionesBAL
        oStructure.Add(oAgrupacion.GetBookStructure(m_AssemblyName))

        Dim oTipoComprobante As New CLS_gTipoComprobante
        oStructure.Add(oTipoComprobante.GetBookStructure(m_AssemblyName))

        Dim oOrigen As New CLS_gOrigen
        oStructure.Add(oOrigen.GetBookStructure(m_AssemblyName))

        Dim objGeneralConfig As New CLS_GeneralConfigBAL
        oStructure.Add(objGeneralConfig.GetBookStructure(m_AssemblyName))

        Dim oFiles As New CLS_FilesAttachedBAL
        oStructure.Add(oFiles.GetBookStructure(m_AssemblyName))

        Dim oRecibo As New CLS_ReciboBAL
        oStructure.Add(oRecibo.GetBookStructure(m_AssemblyName))

        Dim oClientBal As New DefaultBooks.Client
        oStructure.Add(oClientBal.GetClientsBookStructure(m_AssemblyName))

        Dim oProductBal As New DefaultBooks.CLS_ProductBAL
        oStructure.Add(oProductBal.GetBookStructure(m_AssemblyName))

        Dim oSupplierBAL As New DefaultBooks.CLS_SupplierBAL
        oStructure.Add(oSupplierBAL.GetBookStructure(m_AssemblyName))

        Dim oProdcutSupplier As New DefaultBooks.CLS_ProductSupplier
        oStructure.Add(oProdcutSupplier.GetBookStructure(m_AssemblyName))

        Dim oEmployeeBAl As New DefaultBooks.CLS_EmployeeBAL
        oStructure.Add(oEmployeeBAl.GetEmployeeBookStructure(m_AssemblyName))

        Dim oEndUserEmployeeBAL As New DefaultBooks.CLS_EndUserEmployeeBAL
        oStructure.Add(oEndUserEmployeeBAL.GetEndUserEmployeeBookStructure(m_AssemblyName))

        Dim oProductTrabajadorBAL As New DefaultBooks.CLS_ProductTrabajadorBAL
        oStructure.Add(oProductTrabajadorBAL.GetBookStructure(m_AssemblyName))

        Dim oGruposComprobantesBAL As New CLS_GruposComprobantesBAL
        oStructure.Add(oGruposComprobantesBAL.GetBookStructure(m_AssemblyName))

        Dim oGruposNombresBAL As New CLS_GruposNombresBAL
        oStructure.Add(oGruposNombresBAL.GetBookStructure(m_AssemblyName))


        Dim oUserSerieBAL As New CLS_UserSerieBAL
        oStructure.Add(oUserSerieBAL.GetBookStructure(m_AssemblyName))

        Dim oUserSucursalBAL As New CLS_UserSucursalBAL
        oStructure.Add(oUserSucursalBAL.GetBookStructure(m_AssemblyName))

        Dim oTrasladosBAL As New CLS_gTrasladosBAL
        oStructure.Add(oTrasladosBAL.GetBookStructure(m_AssemblyName))

        Dim oRetencionesBAL As New CLS_gRetencionesBAL
        oStructure.Add(oRetencionesBAL.GetBookStructure(m_AssemblyName))

        Dim oComplementosPagosBAL As New CLS_ComplementosPagosBAL
        ' The payment-complement BAL supplies six structures through GetBookStructure,
        ' GetBookStructure2 to GetBookStructure6. Each variant is read from its own new instance
        ' and adds one list entry.
        oStructure.Add(oComplementosPagosBAL.GetBookStructure(m_AssemblyName))

        Dim oComplementosPagosBAL2 As New CLS_ComplementosPagosBAL
        oStructure.Add(oComplementosPagosBAL2.GetBookStructure2(m_AssemblyName))

        Dim oComplementosPagosBAL3 As New CLS_ComplementosPagosBAL
        oStructure.Add(oComplementosPagosBAL3.GetBookStructure3(m_AssemblyName))

        Dim oComplementosPagosBAL4 As New CLS_ComplementosPagosBAL
        oStructure.Add(oComplementosPagosBAL4.GetBookStructure4(m_AssemblyName))

        Dim oComplementosPagosBAL5 As New CLS_ComplementosPagosBAL
        oStructure.Add(oComplementosPagosBAL5.GetBookStructure5(m_AssemblyName))

        Dim oComplementosPagosBAL6 As New CLS_ComplementosPagosBAL
        oStructure.Add(oComplementosPagosBAL6.GetBookStructure6(m_AssemblyName))

        Dim oComercioConvenios As New CLS_ComConBAL
        oStructure.Add(oComercioConvenios.GetBookStructure(m_AssemblyName))

        Dim oQR As New CLS_QRCodeBAL
        oStructure.Add(oQR.GetBookStructure(m_AssemblyName))

        Dim oTipoDocumento As New CLS_gTipoDocumentoBAL
        oStructure.Add(oTipoDocumento.GetBookStructure(m_AssemblyName))

        Dim oConfigurationWebService As New CLS_gConfiguracionWS_BAL
        oStructure.Add(oConfigurationWebService.GetBookStructure(m_AssemblyName))

        ' This BAL supplies three structures from a single instance, so three entries are added in
        ' a row.
        Dim ocomercio As New Facturak.BusinessLayer.Zalrevik.CLS_gComercioExteriorBAL
        oStructure.Add(ocomercio.GetBookStructure(m_AssemblyName))
        oStructure.Add(ocomercio.GetBookStructure2(m_AssemblyName))
        oStructure.Add(ocomercio.GetBookStructure3(m_AssemblyName))

        Dim oImportacionVirtual As New CLS_gConf_ImportVirtualBAL
        oStructure.Add(oImportacionVirtual.GetBookStructure(m_AssemblyName)) 'ConfImportVirtual

        Dim oImportacionSP As New CLS_Conf_Import_SPBAL
        oStructure.Add(oImportacionSP.GetBookStructure(m_AssemblyName))

        Dim oMultiempresa As New CLS_gConfigMultiempresa_BAL
        oStructure.Add(oMultiempresa.GetBookStructure(m_AssemblyName))

        Dim oBitacoraImp As New CLS_BitacoraImportacion_BAL
        oStructure.Add(oBitacoraImp.GetBookStructure(m_AssemblyName))

        Dim oBitacoraMulti As New CLS_BitacoraMultiempresa_BAL
        oStructure.Add(oBitacoraMulti.GetBookStructure(m_AssemblyName))
        ' The list is never empty when returned, because every Add above runs unconditionally.
        Return oStructure
    End Function
    Public Overrides Function GetAssemblyDescription() As String
        Return m_AssemblyDescription
    End Function
    ''' <summary>
    ''' No icon and no URL are provided, so callers get Nothing here and an empty string from
    ''' GetAssemblyUrl.
    ''' </summary>
    Public Overrides Function GetAssemblyIcon() As Image
        Return Nothing
    End Function
    Public Overrides Function GetAssemblyName() As String
        Return m_AssemblyName
    End Function
    Public Overrides Function GetAssemblyUrl() As String
        Return String.Empty
    End Function

    ''' <summary>
    ''' Builds the menu tree under a root item named after the module. Each CreateMenuItem call
    ''' returns the id used as ParentId for the next level down. colMenus is read once at the start
    ''' and is never updated, so lookups only see entries that existed before this call. For
    ''' example, on a first run both "Configuración General" options are inserted. On a later run
    ''' the two calls find the same existing entry, the first match by caption, and return its id.
    ''' Neither option is inserted again.
    ''' </summary>
    Private Sub VerifyZalrevikMenu()
        Try
            ' The lookup filter sets ProgramCode to the module name and ParentId to 0. colMenus is
            ' whatever FindBy returns for that filter.
            Dim objConfig As New CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo
            objConfig.ProgramCode = m_AssemblyName
            objConfig.ParentId = 0

            Dim objMenu As New CoreFoundation.Estuder.BusinessLayer.CLS_MENU
            Dim colMenus As List(Of CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo) = objMenu.FindBy(objConfig)

            Dim oReportBAL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim oBookBAL As New CoreFoundation.eBook.BusinessLayer.CLS_Book
            Dim oSubSetBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
            Dim objIntegradorConfigBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorConfigBAL
            ' The integrator config is read by name. Its Id is placed in the parameters of the
            ' "Trabajadores" option. If this lookup returns Nothing, dereferencing Id there throws
            ' and the whole menu step fails.
            Dim objIntegradorConfigInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_IntegradorConfigInfo = objIntegradorConfigBAL.GetEntityObject("eIntegradorEmployee")

            ' The variable names below do not match the captions they end up holding.
            ' ConfiguracionAvanzadaId holds "Operación", CatalogosComprobantiesId holds
            ' "Configuración Avanzada", and ProcesoId holds "Reportes".
            Dim intPrimararyMenuId As Integer = 0

            Dim CatalogosId As Integer = 0
            Dim ConfiguracionGeneralId As Integer = 0
            Dim oConfigurationInitial As Integer = 0
            Dim CatalogosComprobantiesId As Integer = 0
            Dim ConfiguracionAvanzadaId As Integer = 0
            Dim ProcesoId As Integer = 0
            Dim DiariaId As Integer = 0
            Dim EmpleadosId As Integer = 0

            ' Root item with ParentId 0 and the module name as its caption. Every other item and
            ' option descends from the id returned here.
            intPrimararyMenuId = CreateMenuItem(objMenu, colMenus, 0, m_AssemblyName, "", m_AssemblyName)

            'System Init
            ConfiguracionGeneralId = CreateMenuItem(objMenu, colMenus, intPrimararyMenuId, "Configuración", "", m_AssemblyName)
            ' Submenu under "Configuración". The three options below are repeated with the same
            ' captions under "Configuración Básica".
            oConfigurationInitial = CreateMenuItem(objMenu, colMenus, ConfiguracionGeneralId, "Inicializa Sistema", "", m_AssemblyName)
            ' The parameter string is stored exactly as given. Options that launch the same
            ' executable differ only in the code that follows the "&USR &PASS" placeholders.
            CreateMenuOption(objMenu, colMenus, oConfigurationInitial, "Configuración General", "", "EXE", String.Format("{0}", m_DefaultZalrevikExe), "&USR &PASS GAI", CLS_Image.ConvertImageToByteArray(My.Resources.Configuration_Wizard, Imaging.ImageFormat.Png), "", m_AssemblyName)
            CreateMenuOption(objMenu, colMenus, oConfigurationInitial, "Datos de la Empresa", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AA", CLS_Image.ConvertImageToByteArray(My.Resources.Company_icon2, Imaging.ImageFormat.Png), "", m_AssemblyName)
            CreateMenuOption(objMenu, colMenus, oConfigurationInitial, "Catalogo de Clasificaciones", "", "EXE", String.Format("{0}", m_DefaultZalrevikExe), "&USR &PASS GAE", CLS_Image.ConvertImageToByteArray(My.Resources.content_tree_icon, Imaging.ImageFormat.Png), "", m_AssemblyName)

            'General Configuration
            CatalogosId = CreateMenuItem(objMenu, colMenus, ConfiguracionGeneralId, "Configuración Básica", "", m_AssemblyName)
            ' Same caption, executable and parameters as the option under "Inicializa Sistema",
            ' but with a different parent. See the reuse rule at the top of this method.
            CreateMenuOption(objMenu, colMenus, CatalogosId, "Configuración General", "", "EXE", String.Format("{0}", m_DefaultZalrevikExe), "&USR &PASS GAI", CLS_Image.ConvertImageToByteArray(My.Resources.Configuration_Wizard, Imaging.ImageFormat.Png), "", m_AssemblyName)
            CreateMenuOption(objMenu, colMenus, CatalogosId, "Datos de la Empresa", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AA", CLS_Image.ConvertImageToByteArray(My.Resources.Company_icon2, Imaging.ImageFormat.Png), "", m_AssemblyName)
            CreateMenuOption(objMenu, colMenus, CatalogosId, "Clientes", "", "EXE", "AuditaNET.exe", "&USR &PASS ANAM", CLS_Image.ConvertImageToByteArray(My.Resources.Group, Imaging.ImageFormat.Png), "", m_AssemblyName)
            CreateMenuOption(objMenu, colMenus, CatalogosId, "Proveedores", "", "EXE", "AuditaNET.exe", "&USR &PASS ANAK", CLS_Image.ConvertImageToByteArray(My.Resources.Group, Imaging.ImageFormat.Png), "", m_AssemblyName)
            ' The option type is "INTEGRADOR" rather than "EXE". The AssemblyPath carries the
            ' integrator name, and the parameters end with the integrator's numeric Id instead of
            ' a letter code.
            CreateMenuOption(objMenu, colMenus, CatalogosId, "Trabajadores", "", "INTEGRADOR", "eIntegradorEmployee", String.Format("&USR &PASS {0}", objIntegradorConfigInfo.Id.ToString), CLS_Image.ConvertImageToByteArray(My.Resources.Group, Imaging.ImageFormat.Png), "", m_AssemblyName)
            CreateMenuOption(objMenu, colMenus, CatalogosId, "Ctas contables productos", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GAN", CLS_Image.ConvertImageToByteArray(My.Resources.Order, Imaging.ImageFormat.Png), "", m_AssemblyName)
            CreateMenuOption(objMenu, colMenus, CatalogosId, "Ctas contables Prod-Proveedores", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GAO", CLS_Image.ConvertImageToByteArray(My.Resources.Order, Imaging.ImageFormat.Png), "", m_AssemblyName)
            CreateMenuOption(objMenu, colMenus, CatalogosId, "Ctas contables Per-Ded-Trabajador", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GAQ", CLS_Image.ConvertImageToByteArray(My.Resources.Order, Imaging.ImageFormat.Png), "", m_AssemblyName)

            'Advanced Configuration
            CatalogosComprobantiesId = CreateMenuItem(objMenu, colMenus, ConfiguracionGeneralId, "Configuración Avanzada", "", m_AssemblyName)
            CreateMenuOption(objMenu, colMenus, CatalogosComprobantiesId, "Formatos de Impresión", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GAG", CLS_Image.ConvertImageToByteArray(My.Resources.Print, Imaging.ImageFormat.Png), "", m_AssemblyName)

            'Operation
            ConfiguracionAvanzadaId = CreateMenuItem(objMenu, colMenus, intPrimararyMenuId, "Operación", "", m_AssemblyName)
            DiariaId = CreateMenuItem(objMenu, colMenus, ConfiguracionAvanzadaId, "Diaria", "", m_AssemblyName)
            CreateMenuOption(objMenu, colMenus, DiariaId, "Importación de xml", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GAB", CLS_Image.ConvertImageToByteArray(My.Resources.Drive_Cloud_icon, Imaging.ImageFormat.Png), "", m_AssemblyName)
            CreateMenuOption(objMenu, colMenus, DiariaId, "Comprobantes Importados", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GAD", CLS_Image.ConvertImageToByteArray(My.Resources.Cloud, Imaging.ImageFormat.Png), "", m_AssemblyName)
            ' Some parameter strings end with an extra " 0" after the code. Here that applies to
            ' this option and to three others under "Diaria" and "Reportes". The string is stored
            ' as given.
            CreateMenuOption(objMenu, colMenus, DiariaId, "Nóminas Importadas", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GAW 0", CLS_Image.ConvertImageToByteArray(My.Resources.Cloud, Imaging.ImageFormat.Png), "", m_AssemblyName)
            ' This option, "Comprobantes Cancelados" and "Resumen Anual de Pagos" launch a third
            ' executable named literally, not the module's default one.
            CreateMenuOption(objMenu, colMenus, DiariaId, "Comprobantes con pagos", "", "EXE", "AuditaNET.exe", "&USR &PASS ANBR 0", CLS_Image.ConvertImageToByteArray(My.Resources.Cloud, Imaging.ImageFormat.Png), "", m_AssemblyName)
            CreateMenuOption(objMenu, colMenus, DiariaId, "Bitacora", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GAJ", CLS_Image.ConvertImageToByteArray(My.Resources.Bitacora, Imaging.ImageFormat.Png), "", m_AssemblyName)
            CreateMenuOption(objMenu, colMenus, DiariaId, "Grupos Comprobantes", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GAT", CLS_Image.ConvertImageToByteArray(My.Resources.Bitacora, Imaging.ImageFormat.Png), "", m_AssemblyName)
            CreateMenuOption(objMenu, colMenus, DiariaId, "Comptobantes no contabilizados", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GAU", CLS_Image.ConvertImageToByteArray(My.Resources.Documents_Check_Out, Imaging.ImageFormat.Png), "", m_AssemblyName)
            CreateMenuOption(objMenu, colMenus, DiariaId, "Complementos de Pagos Emitidos", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GBB", CLS_Image.ConvertImageToByteArray(My.Resources.stamp_up, Imaging.ImageFormat.Png), "", m_AssemblyName)
            CreateMenuOption(objMenu, colMenus, DiariaId, "Complementos de Pagos Recibidos", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GBA", CLS_Image.ConvertImageToByteArray(My.Resources.stamp_up, Imaging.ImageFormat.Png), "", m_AssemblyName)
            CreateMenuOption(objMenu, colMenus, DiariaId, "Comprobantes Cancelados", "", "EXE", "AuditaNET.exe", "&USR &PASS ANCG 0", CLS_Image.ConvertImageToByteArray(My.Resources.Documents_Delete, Imaging.ImageFormat.Png), "", m_AssemblyName)

            'Reports
            ProcesoId = CreateMenuItem(objMenu, colMenus, intPrimararyMenuId, "Reportes", "", m_AssemblyName)
            CreateMenuOption(objMenu, colMenus, ProcesoId, "Resumen anual", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GAk", CLS_Image.ConvertImageToByteArray(My.Resources.Chart, Imaging.ImageFormat.Png), "", m_AssemblyName)
            ' A "Nómina" submenu under "Reportes". The ribbon group named "Nómina" is a separate
            ' ribbon record and does not depend on this menu item.
            EmpleadosId = CreateMenuItem(objMenu, colMenus, ProcesoId, "Nómina", "", m_AssemblyName)
            CreateMenuOption(objMenu, colMenus, EmpleadosId, "Recibos de Nóminas Duplicados SAT", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GAX", CLS_Image.ConvertImageToByteArray(My.Resources.Chart, Imaging.ImageFormat.Png), "", m_AssemblyName)
            CreateMenuOption(objMenu, colMenus, EmpleadosId, "Recibos de Nóminas Excel SAT", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GAY", CLS_Image.ConvertImageToByteArray(My.Resources.Chart, Imaging.ImageFormat.Png), "", m_AssemblyName)

            Dim PagosId As Integer = CreateMenuItem(objMenu, colMenus, ProcesoId, "Pagos", "", m_AssemblyName)
            CreateMenuOption(objMenu, colMenus, PagosId, "Resumen Anual de Pagos", "", "EXE", "AuditaNET.exe", "&USR &PASS ANBS 0", CLS_Image.ConvertImageToByteArray(My.Resources.Chart, Imaging.ImageFormat.Png), "", m_AssemblyName)
            ' This option and the ones after it hang directly under "Reportes" (ProcesoId), not
            ' under the "Pagos" submenu created just above.
            CreateMenuOption(objMenu, colMenus, ProcesoId, "Reporte Comprobantes", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GBE 0", CLS_Image.ConvertImageToByteArray(My.Resources.Order, Imaging.ImageFormat.Png), "", m_AssemblyName)
            CreateMenuOption(objMenu, colMenus, ProcesoId, "Reporte Ventas Anual", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GBG", CLS_Image.ConvertImageToByteArray(My.Resources.Order, Imaging.ImageFormat.Png), "", m_AssemblyName)
            CreateMenuOption(objMenu, colMenus, ProcesoId, "Reporte Compras Anual", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GBH", CLS_Image.ConvertImageToByteArray(My.Resources.Order, Imaging.ImageFormat.Png), "", m_AssemblyName)
            CreateMenuOption(objMenu, colMenus, ProcesoId, "Reporte Clientes 80-20", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GJ", CLS_Image.ConvertImageToByteArray(My.Resources.Order, Imaging.ImageFormat.Png), "", m_AssemblyName)
            CreateMenuOption(objMenu, colMenus, ProcesoId, "Reporte Proveedores 80-20", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GJA", CLS_Image.ConvertImageToByteArray(My.Resources.Order, Imaging.ImageFormat.Png), "", m_AssemblyName)
            CreateMenuOption(objMenu, colMenus, ProcesoId, "Reporte Compras por Producto 80-20", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GJC", CLS_Image.ConvertImageToByteArray(My.Resources.Order, Imaging.ImageFormat.Png), "", m_AssemblyName)
            CreateMenuOption(objMenu, colMenus, ProcesoId, "Reporte Ventas por Producto 80-20", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GJE", CLS_Image.ConvertImageToByteArray(My.Resources.Order, Imaging.ImageFormat.Png), "", m_AssemblyName)
            CreateMenuOption(objMenu, colMenus, ProcesoId, "Reporte Anual de Productos", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GJF", CLS_Image.ConvertImageToByteArray(My.Resources.Order, Imaging.ImageFormat.Png), "", m_AssemblyName)
            CreateMenuOption(objMenu, colMenus, ProcesoId, "Reporte Anual Cliente/Proveedor", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GJG", CLS_Image.ConvertImageToByteArray(My.Resources.Order, Imaging.ImageFormat.Png), "", m_AssemblyName)
            CreateMenuOption(objMenu, colMenus, ProcesoId, "Reporte Ingresos vs. Egresos", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GJD", CLS_Image.ConvertImageToByteArray(My.Resources.Order, Imaging.ImageFormat.Png), "", m_AssemblyName)
            CreateMenuOption(objMenu, colMenus, ProcesoId, "Reporte Empresas vs SAT", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GJH", CLS_Image.ConvertImageToByteArray(My.Resources.Order, Imaging.ImageFormat.Png), "", m_AssemblyName)

            'Process
            Dim OperationId As Integer = CreateMenuItem(objMenu, colMenus, intPrimararyMenuId, "Procesos", "", m_AssemblyName)
            ' This option is stored with no icon bytes.
            CreateMenuOption(objMenu, colMenus, OperationId, "Verificación de tablas", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GAA", Nothing, "", m_AssemblyName)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the embedded background image next to the process only when no file exists at that
    ''' path, then passes the path to the client configuration. Returns True on success. Every
    ''' failure throws instead of returning False.
    ''' </summary>
    Private Function InstallBackgroundImage() As Boolean
        Dim FondoZalrevikFileName As String = "FondoZalrevik.jpg"
        ' Environment.CurrentDirectory is the process working directory at install time, which
        ' need not be the executable's folder.
        Dim FondoZalrevikPath As String = IO.Path.Combine(Environment.CurrentDirectory, FondoZalrevikFileName)
        Try
            ' An existing file is never overwritten, so a changed resource image does not replace
            ' a file already on disk.
            If Not IO.File.Exists(FondoZalrevikPath) Then
                Dim data As Byte() = CLS_Image.ConvertImageToByteArray(My.Resources.FondoZalrevik, Imaging.ImageFormat.Png)
                CLS_FileAccess.WriteFile(FondoZalrevikPath, data)
            End If

            ' Registration runs on every install, whether or not the file was just written.
            Dim ClientConfiguration As New CLS_ClientConfiguration()
            ClientConfiguration.InstallBackgroundImage(FondoZalrevikPath)
            InstallBackgroundImage = True
        Catch ex As Exception
            ' The wrapped message includes the full target path, so failures to write or to
            ' register can be traced to the location used.
            Throw New Exception(String.Format("Error al intentar instalar [{0}]: {1}", FondoZalrevikPath, ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Reads the ribbon configuration table once. It then finds or creates the module's page and
    ''' four groups, and attaches menu options to each group by caption. Rows inserted during this
    ''' run are not added to dtRibbonConfig, so later lookups in the same run compare against the
    ''' snapshot plus the ProgramCode changes made by RibbonFixProgramCode.
    ''' </summary>
    Private Sub VerifyZalrevikRibbon()
        Dim AssemblyPageId As Integer

        Dim RibbonConfigurationBAL As New CoreFoundation.Estuder.BusinessLayer.CLS_RibbonConfiguration
        ' A snapshot shared by every lookup in this method and passed ByRef to
        ' RibbonFixProgramCode, which edits it in place.
        Dim dtRibbonConfig As DataTable = RibbonConfigurationBAL.GetSimpleTable
        Dim AssemblyGroupMinetra As Integer
        Dim mRibbonOptionMenu As List(Of String)

        Try
            ' Returns the existing page id when a page with this description, type and program
            ' code is in the snapshot. Otherwise it inserts one with ParentId 0.
            AssemblyPageId = RibbonAddPage(m_AssemblyName, RibbonConfigurationBAL, dtRibbonConfig)
            ' Must run before the groups are looked up. RibbonFindElementId matches on
            ' ProgramCode, so children of the page with an empty ProgramCode would not match and
            ' the same group would be inserted again.
            RibbonFixProgramCode(AssemblyPageId, dtRibbonConfig)

            ' The same variable holds each group id in turn. Every RibbonAddItems call uses the id
            ' assigned just before it.
            AssemblyGroupMinetra = RibbonAddGroup("Operación", AssemblyPageId, RibbonConfigurationBAL, dtRibbonConfig)
            mRibbonOptionMenu = New List(Of String)
            ' Each string must equal a menu caption created in VerifyZalrevikMenu. Renaming a menu
            ' caption means renaming it here too.
            mRibbonOptionMenu.Add("Catalogo de Clasificaciones")
            mRibbonOptionMenu.Add("Importación de xml")
            mRibbonOptionMenu.Add("Comprobantes Importados")
            mRibbonOptionMenu.Add("Comprobantes Cancelados")
            mRibbonOptionMenu.Add("Resumen anual")
            mRibbonOptionMenu.Add("Reporte Comprobantes")
            ' Items are added in list order. An item that already exists is left in whatever group
            ' it currently has.
            RibbonAddItems(mRibbonOptionMenu, AssemblyGroupMinetra, RibbonConfigurationBAL, dtRibbonConfig)

            AssemblyGroupMinetra = RibbonAddGroup("Pagos", AssemblyPageId, RibbonConfigurationBAL, dtRibbonConfig)
            mRibbonOptionMenu = New List(Of String)
            mRibbonOptionMenu.Add("Comprobantes con pagos")
            mRibbonOptionMenu.Add("Resumen Anual de Pagos")
            mRibbonOptionMenu.Add("Complementos de Pagos Emitidos")
            mRibbonOptionMenu.Add("Complementos de Pagos Recibidos")
            RibbonAddItems(mRibbonOptionMenu, AssemblyGroupMinetra, RibbonConfigurationBAL, dtRibbonConfig)

            AssemblyGroupMinetra = RibbonAddGroup("Nómina", AssemblyPageId, RibbonConfigurationBAL, dtRibbonConfig)
            mRibbonOptionMenu = New List(Of String)
            mRibbonOptionMenu.Add("Nóminas Importadas")
            RibbonAddItems(mRibbonOptionMenu, AssemblyGroupMinetra, RibbonConfigurationBAL, dtRibbonConfig)

            AssemblyGroupMinetra = RibbonAddGroup("Configuración", AssemblyPageId, RibbonConfigurationBAL, dtRibbonConfig)
            mRibbonOptionMenu = New List(Of String)
            mRibbonOptionMenu.Add("Clientes")
            mRibbonOptionMenu.Add("Proveedores")
            mRibbonOptionMenu.Add("Trabajadores")
            mRibbonOptionMenu.Add("Ctas contables productos")
            mRibbonOptionMenu.Add("Ctas contables Prod-Proveedores")
            mRibbonOptionMenu.Add("Ctas contables Per-Ded-Trabajador")
            RibbonAddItems(mRibbonOptionMenu, AssemblyGroupMinetra, RibbonConfigurationBAL, dtRibbonConfig)

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Seeds four books by calling each BAL's FillDefaulDataBase in a fixed order. There is no Try
    ''' here, so an exception from any call reaches ExecuteAssemblyBookStructure and skips the calls
    ''' after it.
    ''' </summary>
    Private Sub FillDefaultDataSource()
        Dim oOrigen As New CLS_gOrigen
        oOrigen.FillDefaulDataBase()

        Dim oTipoComprobante As New CLS_gTipoComprobante
        oTipoComprobante.FillDefaulDataBase()

        Dim objGeneralConfig As New CLS_GeneralConfigBAL
        objGeneralConfig.FillDefaulDataBase()

        Dim oAgrupacion As New CLS_AgrupacionesBAL
        oAgrupacion.FillDefaulDataBase()

    End Sub


    ''' <summary>
    ''' Gets or creates the default subsets of several books. For the payments books it also creates
    ''' the subsets first and then adds visual buttons to them by id. Each call gets a fresh BAL
    ''' instance.
    ''' </summary>
    Private Sub VerifySubsetConfigurations()
        Try
            Dim oMaestraBAL As New CLS_BitacoraBAL
            Dim objSubSet1 As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
            ' The argument 0 is passed as it is. The returned subset is assigned but not read
            ' again in this method.
            objSubSet1 = oMaestraBAL.GetOrCreateBitacoraSubset(0)

            Dim oComponentBAL As New CLS_AdditionalComponentsBAL.eClient
            oComponentBAL.GetOrCreateDefaultSubset()

            Dim oComponentProductBAL As New CLS_AdditionalComponentsBAL.eProduct
            oComponentProductBAL.GetOrCreateDefaultSubset()

            Dim oComponentSupplierBAL As New CLS_AdditionalComponentsBAL.eSupplier
            oComponentSupplierBAL.GetOrCreateDefaultSubset()

            Dim oComponentProductSupplierBAL As New CLS_AdditionalComponentsBAL.eProductSupplier
            oComponentProductSupplierBAL.GetOrCreateDefaultSubset()

            Dim oComponentTrabajadorBAL As New CLS_AdditionalComponentsBAL.eTrabajador
            oComponentTrabajadorBAL.GetOrCreateDefaultSubset()

            Dim oComponentProductTrabajadorBAL As New CLS_AdditionalComponentsBAL.eProductTrabajador
            oComponentProductTrabajadorBAL.GetOrCreateDefaultSubset()

            'PagosLibro
            Dim oRecepcionPagosBAL As New Facturak.BusinessLayer.Complementos.CLS_RecepcionPagosBAL()
            ' The same method produces both payment subsets. Only the text argument, "Proveedores"
            ' or "Clientes", distinguishes them.
            Dim ObjsProveedores As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = oRecepcionPagosBAL.GetOrCreateSubsetGenericPagosProveedoresClientes(0, "Proveedores")
            Dim ObjsClientes As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = oRecepcionPagosBAL.GetOrCreateSubsetGenericPagosProveedoresClientes(0, "Clientes")
            ' Buttons are added by subset Id, so both subsets must be obtained first. A Nothing
            ' result from either lookup throws here.
            oRecepcionPagosBAL.AddBotonesVisualesToSubsetPagosProveedoresClientes(ObjsProveedores.Id, 0)
            oRecepcionPagosBAL.AddBotonesVisualesToSubsetPagosProveedoresClientes(ObjsClientes.Id, 0)

            'BitacoraMultiempresa
            Dim oBitacoraMulti As New CLS_BitacoraMultiempresa_BAL
            Dim objBitacoraMulti As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
            ' Gets or creates the multi-company log subset. It takes no arguments.
            objBitacoraMulti = oBitacoraMulti.GetOrCreateSubsetGenericBitacoraMultiempresa()

        Catch ex As Exception
            Throw ex
        End Try
    End Sub


    ''' <summary>
    ''' Gets or creates every default print format and report. The FieldNames objects are built once
    ''' and passed to each report that needs them, so one set of field-name objects is shared across
    ''' all calls. The leading 0 argument is passed to each call as it is. Calls are not wrapped, so
    ''' the first failure skips the rest.
    ''' </summary>
    Private Sub VerifyDefaultReports()

        ' Print formats for the two BALs come before the reports.
        Dim oComprobanteBAL As New CLS_ComprobanteBAL
        oComprobanteBAL.GetOrCreateDefaultFormatPrint()

        Dim MaestraRecibos As New CLS_ReciboBAL
        MaestraRecibos.GetOrCreateDefaultFormatPrint()

        Dim oMaestraBAL As New CLS_gMaestraBAL
        oMaestraBAL.GetOrCreateResumenMensual()
        oMaestraBAL.GetOrCreateResumenAnual()
        oMaestraBAL.GetOrCreateResumenMensualCancelados()
        oMaestraBAL.GetOrCreateGetGenericPayments(0)
        ' Field-name holders for the entity types that the following report builders take. Each
        ' builder receives only the holders it needs.
        Dim inMaestra As New Entity.CLS_gMaestraInfo.FieldNames
        Dim inDet As New Entity.CLS_gComprobanteInfo.FieldNames
        Dim inDetProduct As New Entity.CLS_gComprobanteDetalleInfo.FieldNames
        Dim inrec As New Entity.CLS_ReciboInfo.FieldNames
        Dim inPagos As New Entity.CLS_Pago.FieldNames
        Dim inContraRecibo As New Entity.CLS_DoctoRelacionado.FieldNames
        oMaestraBAL.GetOrCreateGetGenericRecibosDuplicados(0, inMaestra, inDet, inrec)
        oMaestraBAL.GetOrCreateGetGenericGetNominaExcel(0, inMaestra, inDet, inrec)
        ' Proveedores and Clientes variants are produced by the same method. The string argument
        ' is the only difference between the pair, and the same pairing repeats at the end of this
        ' block.
        oMaestraBAL.GetOrCreateGenericPagosProveedoresClientes(0, "Proveedores", inMaestra, inPagos, inContraRecibo)
        oMaestraBAL.GetOrCreateGenericPagosProveedoresClientes(0, "Clientes", inMaestra, inPagos, inContraRecibo)
        oMaestraBAL.GetOrCreateResumenAnualPagosG()
        oMaestraBAL.GerCreateGenericComprobantes(0, inMaestra, inDet)
        oMaestraBAL.GetOrCreateGetReporteFacturasDetallado(0, inMaestra, inDet, inDetProduct)
        oMaestraBAL.GetOrCreateGetReporteFacturasResumen(0, inMaestra, inDet)
        oMaestraBAL.GetOrCreateGetReporteGetVentasCliente_100(0, inMaestra, inDet)
        oMaestraBAL.GetOrCreateGetReporteGetComprasProveedor_100(0, inMaestra, inDet)
        oMaestraBAL.GetOrCreateGetReporteGetComprasProducto_100(0, inMaestra, inDet, inDetProduct)
        oMaestraBAL.GetOrCreateGetReporteGetVentasProducto_100(0, inMaestra)
        oMaestraBAL.GetOrCreateGetReporteGetFacturasDuplicadas(0, inMaestra)
        oMaestraBAL.GetOrCreateGetReporteVentasAnualGeneric(0, inMaestra, inDet)
        oMaestraBAL.GetOrCreateGetReporteComprasAnualGeneric(0, inMaestra, inDet)
        oMaestraBAL.GetOrCreateReportVentasCliente8020Generic(0, inMaestra)
        oMaestraBAL.GetOrCreateReportComprasProveedores8020Generic(0, inMaestra, inDet)
        oMaestraBAL.GetOrCreateReportComprasProductos8020Generic(0, inMaestra, inDet, inDetProduct)
        oMaestraBAL.GetOrCreateReportIngresosVsEgresosGeneric(0)
        oMaestraBAL.GetOrCreateReportVentasProducto8020Generic(0, inMaestra, inDetProduct)
        oMaestraBAL.GetOrCreateReportProductsAnual2Generic(0, inMaestra, inDet, inDetProduct)
        oMaestraBAL.GetCreateClientSupplierCube(0, inMaestra)
        oMaestraBAL.GetOrCreateReportDashBoardEmpresasVsSATAnual()
        oMaestraBAL.GetOrCreateGenericFacturasPagosProveedoresClientes(0, "Proveedores", inMaestra, inPagos, inContraRecibo)
        oMaestraBAL.GetOrCreateGenericFacturasPagosProveedoresClientes(0, "Clientes", inMaestra, inPagos, inContraRecibo)

        Dim oBitacoraImp As New CLS_BitacoraImportacion_BAL
        ' Log reports for import and for multi-company come last, each from its own BAL.
        oBitacoraImp.GetOrCreateReporteBitacora()

        Dim oBitacoraMulti As New CLS_BitacoraMultiempresa_BAL
        oBitacoraMulti.GetOrCreateReporteBitacoraEnc()
        oBitacoraMulti.GetOrCreateReporteBitacoraDet()


    End Sub

    ''' <summary>
    ''' Delegates to two BALs, receipts first and then the master BAL. Exceptions propagate
    ''' unchanged.
    ''' </summary>
    Private Sub VerifyDefaultFunctions()
        Dim oRecibo As New CLS_ReciboBAL
        oRecibo.VerifyDefaultFunctions()

        Dim oMaestra As New CLS_gMaestraBAL
        oMaestra.VerifyDefaultFunctions()

    End Sub

    ''' <summary>
    ''' Gets or creates the default integrator for clients, suppliers and employees, in that order.
    ''' </summary>
    Private Sub VerifyDefaultIntegrador()
        Dim ClientBAL As New DefaultBooks.Client
        ClientBAL.GetOrCreateDefaultIntegrador()

        Dim SupplierBAL As New DefaultBooks.CLS_SupplierBAL
        SupplierBAL.GetOrCreateDefaultIntegrador()

        Dim EmployeeBAL As New DefaultBooks.CLS_EmployeeBAL
        EmployeeBAL.GetOrCreateDefaultIntegrador()
    End Sub


    ''' <summary>
    ''' Back-fills MesGrupo and AnioGrupo on each gGruposNombre row where either is NULL and num_doc
    ''' is above 0. It copies the first matching group row's month name, converted to a number, and
    ''' its year. For example, a row with num_doc 7 whose first group row has Mes " marzo" gets
    ''' MesGrupo 3 and that row's Año as AnioGrupo.
    ''' </summary>
    Private Sub scriptGruposAnioMes()
        Try
            ' The physical table name comes from the book layer rather than being written
            ' literally, so the query follows whatever name the book maps to.
            Dim tableGrupos As String = New CoreFoundation.eBook.DataLayer.CLS_MAESTRA().GetHeaderTableName("gGruposComprobantes")

            Dim dtGrupos As DataTable = Nothing

            Dim oBook As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset

            ' The filter selects only rows still missing a value, so rows already filled are
            ' untouched and the step can run again safely.
            oBook = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("gGruposNombre", "(MesGrupo Is NULL OR AnioGrupo Is NULL) and num_doc > 0")

            ' When no rows match, nothing is queried and Update is not called.
            If oBook IsNot Nothing AndAlso oBook.HeaderTable.Rows.Count > 0 Then

                For Each dr As DataRow In oBook.HeaderTable.Rows
                    Dim numDoc As Integer = CInt(dr.Item("num_doc"))
                    ' One query per row, against the system connection string. num_doc is
                    ' converted with CInt and concatenated into the WHERE clause.
                    dtGrupos = SqlHelper.ExecuteDatatable("SELECT * FROM " & tableGrupos & " WHERE GruposNombreId=" & CStr(numDoc) & " AND num_Doc>0", [GLOBAL].CONFIG.SystemConnectionString.Trim())

                    ' When no group row matches, the name row is left NULL and is selected again
                    ' on the next run.
                    If dtGrupos IsNot Nothing AndAlso dtGrupos.Rows.Count > 0 Then
                        ' Only the first returned row is used. If Mes or Año in that row is
                        ' DBNull, CStr or CInt throws and the whole back-fill aborts before
                        ' Update.
                        Dim MesNombre As String = CStr(dtGrupos(0).Item("Mes"))
                        Dim anio As Integer = CInt(dtGrupos(0).Item("Año"))
                        ' If obtenMes does not recognise the name it returns 0, which is written
                        ' here. A row with 0 is no longer NULL, so later runs do not revisit it.
                        dr.Item("MesGrupo") = obtenMes(MesNombre)
                        dr.Item("AnioGrupo") = anio

                    End If
                Next
                ' Changes are saved in one Update after the loop. An exception inside the loop
                ' saves none of the rows changed so far.
                oBook.Update()

            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Turns a Spanish month name into its number, 1 to 12, ignoring case and surrounding spaces.
    ''' For example, " agosto" becomes "AGOSTO" and returns 8. Any other spelling, including
    ''' "SETIEMBRE", matches no Case and returns 0, the Integer default.
    ''' </summary>
    Private Function obtenMes(MesNombre As String) As Integer


        Dim intMes As Integer

        Try
            ' ToUpper runs on the caller's value. Trim follows it, so leading or trailing spaces
            ' do not prevent a match.
            Select Case MesNombre.ToUpper.Trim()
                Case "ENERO"
                    intMes = 1
                Case "FEBRERO"
                    intMes = 2
                Case "MARZO"
                    intMes = 3
                Case "ABRIL"
                    intMes = 4
                Case "MAYO"
                    intMes = 5
                Case "JUNIO"
                    intMes = 6
                Case "JULIO"
                    intMes = 7
                Case "AGOSTO"
                    intMes = 8
                Case "SEPTIEMBRE"
                    intMes = 9
                Case "OCTUBRE"
                    intMes = 10
                Case "NOVIEMBRE"
                    intMes = 11
                Case "DICIEMBRE"
                    intMes = 12
            End Select

        Catch ex As Exception
            Throw ex
        End Try
        ' intMes is never assigned outside the Select, so an unmatched name returns 0.
        Return intMes

    End Function

    ''' <summary>
    ''' Creates several indexes in a fixed order, updating the wait-form text before most steps. It
    ''' shows the wait form itself and closes it in its Finally, whether the indexes succeed or
    ''' fail.
    ''' </summary>
    Private Sub CreaIndicesATablas()
        Try
            ' Same show-then-verify sequence as in ExecuteAssemblyBookStructure. Each description
            ' update below repeats the visibility guard.
            DevExpress.XtraSplashScreen.SplashScreenManager.ShowForm(New System.Windows.Forms.Form, GetType(CoreFoundation.WaitForm1), True, True, False)
            If DevExpress.XtraSplashScreen.SplashScreenManager.Default IsNot Nothing Then
                If (Not DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible) Then
                    DevExpress.XtraSplashScreen.SplashScreenManager.Default.ShowWaitForm()
                End If
                DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Zalrevik: Verificando estructuras...")
            End If

            Dim oComprobanteBAL As New CLS_ComprobanteBAL
            ' Two indexes are created through the voucher BAL, one after the other, with a status
            ' update between them.
            oComprobanteBAL.CreateIdgMaestraIndex()

            If DevExpress.XtraSplashScreen.SplashScreenManager.Default IsNot Nothing Then
                If (DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible) Then
                    DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Creando indice relacion NC...")
                End If
            End If
            oComprobanteBAL.CreateIndexComprobanteCFDIRelacionado()


            Dim oReciboBAL As New BusinessLayer.Zalrevik.CLS_ReciboBAL
            ' Two receipt indexes are created without a status update, so the text from the
            ' previous step stays on screen.
            oReciboBAL.CreateIdComprobanteIndex()
            oReciboBAL.CreateClaveNominaIndex()

            Dim oMaestraBAL As New CLS_gMaestraBAL
            Dim DefaultProduct As New DefaultBooks.CLS_ProductBAL

            If DevExpress.XtraSplashScreen.SplashScreenManager.Default IsNot Nothing Then
                If (DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible) Then
                    DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Resumen Anual...")
                End If
            End If

            ' Three index calls on the master BAL, each preceded by its own status text.
            oMaestraBAL.CreateResumenAnualIndex()

            If DevExpress.XtraSplashScreen.SplashScreenManager.Default IsNot Nothing Then
                If (DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible) Then
                    DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Comprobantes Importados...")
                End If
            End If
            oMaestraBAL.CreateComprobantesImportadosIndex()

            If DevExpress.XtraSplashScreen.SplashScreenManager.Default IsNot Nothing Then
                If (DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible) Then
                    DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Comprobantes Con Pago...")
                End If
            End If


            oMaestraBAL.CreateComprobantesConPagoIndex()

            If DevExpress.XtraSplashScreen.SplashScreenManager.Default IsNot Nothing Then
                If (DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible) Then
                    DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Productos...")
                End If
            End If

            ' The product index is the only one here given a connection string explicitly, the
            ' book connection from global config.
            DefaultProduct.CreateIndexProductosNUM_DOCAndClave([GLOBAL].CONFIG.CONN_STRING_BOOK)

        Catch ex As Exception
            Throw ex
        Finally
            ' Closing here also closes the form opened by ExecuteAssemblyBookStructure, since they
            ' share the same SplashScreenManager.Default.
            If DevExpress.XtraSplashScreen.SplashScreenManager.Default IsNot Nothing Then
                If (DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible) Then
                    DevExpress.XtraSplashScreen.SplashScreenManager.Default.CloseWaitForm()
                End If
            End If

        End Try
    End Sub


#Region "Creacion de menus en el formulario principal"
    ''' <summary>
    ''' Returns the id of an existing menu entry whose caption equals MenuConfig.OptionName.
    ''' Otherwise it inserts through the menu BAL using both config objects. The match ignores the
    ''' parent, so an entry with the same caption under a different parent is reused and not moved.
    ''' </summary>
    Public Function CreateMenuItem(ByVal MenuBAL As CoreFoundation.Estuder.BusinessLayer.CLS_MENU, ByVal Menus As List(Of CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo), ByVal MenuConfig As CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo, ByVal OptionConfig As CoreFoundation.Estuder.EntityObjects.CLS_MenuOptionInfo) As Integer
        Dim MenuId As Object = MenuFindOptionId(MenuConfig.OptionName, Menus)

        ' MenuFindOptionId returns 0 for "not found", so this test assumes stored ids are always
        ' above 0.
        If (MenuId > 0) Then
            Return CInt(MenuId)
        Else
            Return MenuBAL.CreateMenuItem(MenuConfig, OptionConfig)
        End If
    End Function

    ''' <summary>
    ''' Same find-or-insert rule keyed on Caption. When a match exists, ParentId, Description and
    ''' ProgramCode are not compared, so changing them here has no effect on an existing entry.
    ''' </summary>
    Public Function CreateMenuItem(ByVal MenuBAL As CoreFoundation.Estuder.BusinessLayer.CLS_MENU, ByVal Menus As List(Of CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo), ByVal ParentId As Integer, ByVal Caption As String, ByVal Description As String, ByVal ProgramCode As String) As Integer
        Dim MenuId As Object = MenuFindOptionId(Caption, Menus)

        If (MenuId > 0) Then
            Return CInt(MenuId)
        Else
            Return MenuBAL.CreateMenuItem(ParentId, Caption, Description, ProgramCode)
        End If
    End Function

    ''' <summary>
    ''' Find-or-insert for an option identified by a numeric OptionId instead of an executable path.
    ''' The last argument passed to the BAL is always an empty string.
    ''' </summary>
    Public Function CreateMenuOption(ByVal MenuBAL As CoreFoundation.Estuder.BusinessLayer.CLS_MENU, ByVal Menus As List(Of CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo), ByVal ParentId As Integer, ByVal Caption As String, ByVal Description As String, ByVal OptionType As String, ByVal OptionId As Integer, ByVal Icon As Byte(), ByVal UrlDocumentation As String, ByVal ProgramCode As String) As Integer
        Dim MenuId As Object = MenuFindOptionId(Caption, Menus)

        If (MenuId > 0) Then
            Return CInt(MenuId)
        Else
            Return MenuBAL.CreateMenuOption(ParentId, Caption, Description, OptionType, OptionId, Icon, UrlDocumentation, ProgramCode, "")
        End If
    End Function

    ''' <summary>
    ''' Overload used by VerifyZalrevikMenu. It looks up by Caption and otherwise inserts an option
    ''' with the executable path and parameter string. An existing option keeps its old path,
    ''' parameters and icon even if they differ from the values given here.
    ''' </summary>
    Public Function CreateMenuOption(ByVal MenuBAL As CoreFoundation.Estuder.BusinessLayer.CLS_MENU, ByVal Menus As List(Of CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo), ByVal ParentId As Integer, ByVal Caption As String, ByVal Description As String, ByVal OptionType As String, ByVal AssemblyPath As String, ByVal Parameters As String, ByVal Icon As Byte(), ByVal UrlDocumentacion As String, ByVal ProgramCode As String) As Integer
        Dim MenuId As Object = MenuFindOptionId(Caption, Menus)

        If (MenuId > 0) Then
            Return CInt(MenuId)
        Else
            Return MenuBAL.CreateMenuOption(ParentId, Caption, Description, OptionType, AssemblyPath, Parameters, Icon, UrlDocumentacion, ProgramCode, "")
        End If
    End Function

    ''' <summary>
    ''' Returns the Id of the first entry in Menus whose OptionName equals the given name, or 0 when
    ''' Menus is Nothing or no entry matches.
    ''' </summary>
    Public Function MenuFindOptionId(ByVal OptionName As String, ByVal Menus As List(Of CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo)) As Integer

        If Menus IsNot Nothing Then
            ' List.Find returns the first match in list order, so with duplicate captions the
            ' earliest entry wins. The string comparison follows the project's Option Compare
            ' setting.
            Dim Option_Menu As CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo = Menus.Find(Function(x) x.OptionName = OptionName)

            If (Option_Menu IsNot Nothing) Then
                Return Option_Menu.Id
            End If
        End If

        ' 0 doubles as "not found" for every caller.
        Return 0

    End Function

    ''' <summary>
    ''' Finds or inserts the module's top-level ribbon page. The lookup uses description, item type
    ''' and program code. ParentId and Order are set for the insert but play no part in the match.
    ''' </summary>
    Private Function RibbonAddPage(PageName As String, RibbonConfigurationBAL As CoreFoundation.Estuder.BusinessLayer.CLS_RibbonConfiguration, dtRibbonConfig As DataTable) As Integer
        Dim RibbonConfigurationInfo As New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo
        Dim AssemblyPageId As Integer
        Dim AssemblyPageMinetraInfo As Integer

        RibbonConfigurationInfo.Descripcion = PageName
        RibbonConfigurationInfo.ParentId = 0
        RibbonConfigurationInfo.Order = 0
        RibbonConfigurationInfo.ItemType = CoreFoundation.Estuder.EntityObjects.eConfiguration.Pagina
        RibbonConfigurationInfo.ProgramCode = m_AssemblyName

        ' An empty or Nothing snapshot makes RibbonFindElementId return 0, which forces an insert.
        AssemblyPageId = RibbonFindElementId(dtRibbonConfig, RibbonConfigurationInfo)

        If (AssemblyPageId > 0) Then
            AssemblyPageMinetraInfo = AssemblyPageId
        Else
            ' The id returned by InsertParent is used for the groups. The snapshot is not updated
            ' with the new row.
            AssemblyPageMinetraInfo = RibbonConfigurationBAL.InsertParent(RibbonConfigurationInfo)
        End If


        Return AssemblyPageMinetraInfo
    End Function

    ''' <summary>
    ''' Same find-or-insert rule as RibbonAddPage, for a group of type Grupo under PageId. Because
    ''' ParentId is not part of the match, a group with this name and program code under any page is
    ''' reused.
    ''' </summary>
    Private Function RibbonAddGroup(GroupName As String, PageId As Integer, RibbonConfigurationBAL As CoreFoundation.Estuder.BusinessLayer.CLS_RibbonConfiguration, dtRibbonConfig As DataTable) As Integer
        Dim AssemblyGroupMinetraId As Integer
        Dim AssemblyGroupMinetra As Integer
        Dim RibbonConfigurationInfo As New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo

        RibbonConfigurationInfo.Descripcion = GroupName
        RibbonConfigurationInfo.ParentId = PageId
        RibbonConfigurationInfo.Order = 0
        RibbonConfigurationInfo.ItemType = CoreFoundation.Estuder.EntityObjects.eConfiguration.Grupo
        RibbonConfigurationInfo.ProgramCode = m_AssemblyName

        AssemblyGroupMinetraId = RibbonFindElementId(dtRibbonConfig, RibbonConfigurationInfo)

        If (AssemblyGroupMinetraId > 0) Then
            AssemblyGroupMinetra = AssemblyGroupMinetraId
        Else
            AssemblyGroupMinetra = RibbonConfigurationBAL.InsertParent(RibbonConfigurationInfo)
        End If

        Return AssemblyGroupMinetra
    End Function

    ''' <summary>
    ''' Adds one ribbon option per caption in MenuOption under GroupId. Each option is looked up in
    ''' the menu-options table and is inserted only if no ribbon row with that description, type and
    ''' program code already exists.
    ''' </summary>
    Private Sub RibbonAddItems(MenuOption As List(Of String), GroupId As Integer, RibbonConfigurationBAL As CoreFoundation.Estuder.BusinessLayer.CLS_RibbonConfiguration, dtRibbonConfig As DataTable)
        Dim RibbonConfigurationInfo As CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo
        Dim MenuId As Integer
        Dim Id As Integer
        Dim AssemblyOptionId As Integer
        Dim MenuOptionName As String
        Dim dtOptionMenu As DataTable
        Dim drOptionMenu As DataRow

        ' The menu-options table is read once per call. Options created in the menu step of the
        ' same run are already in the database by the time this runs.
        dtOptionMenu = RibbonConfigurationBAL.GetOptionMenu()

        For Each oMenuOption As String In MenuOption
            ' The option is looked up by its menu caption. If no option has that caption, Select
            ' returns an empty array and GetValue(0) throws, which aborts the whole ribbon setup.
            ' Every name listed in VerifyZalrevikRibbon must therefore match a caption created in
            ' VerifyZalrevikMenu exactly, accents included. The caption is placed inside single
            ' quotes in the filter expression, so it must not contain a single quote itself.
            drOptionMenu = dtOptionMenu.Select(String.Format("Opcion = '{0}'", oMenuOption)).GetValue(0)
            ' The columns are read by position: column 0 is taken as the menu option id and column
            ' 1 as its caption. A change in the column order of GetOptionMenu would break this.
            MenuId = CInt(drOptionMenu(0))
            MenuOptionName = CStr(drOptionMenu(1))

            RibbonConfigurationInfo = New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo
            RibbonConfigurationInfo.MenuOptionId = MenuId
            RibbonConfigurationInfo.Descripcion = MenuOptionName
            RibbonConfigurationInfo.ItemType = CoreFoundation.Estuder.EntityObjects.eConfiguration.Opcion
            RibbonConfigurationInfo.Order = 0
            RibbonConfigurationInfo.ParentId = GroupId
            RibbonConfigurationInfo.ProgramCode = m_AssemblyName

            ' The description matched is the caption read from the menu-options table, not the
            ' string from the list, although the filter makes them equal.
            Id = RibbonFindElementId(dtRibbonConfig, RibbonConfigurationInfo)

            ' Existing rows are left untouched. An option already placed in another group is not
            ' moved to GroupId.
            If (Id <= 0) Then
                AssemblyOptionId = RibbonConfigurationBAL.InsertChild(RibbonConfigurationInfo)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the Id of the first snapshot row whose ProgramCode, Description and ItemType equal
    ''' the given info, or 0 when the table is Nothing, empty or has no match.
    ''' </summary>
    Public Function RibbonFindElementId(dtRibbonConfig As DataTable, RibbonConfigurationInfo As CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo) As Integer

        If Not dtRibbonConfig Is Nothing AndAlso dtRibbonConfig.Rows.Count > 0 Then

            ' The values are inserted into the filter inside single quotes, so a description or
            ' program code that contains a quote breaks the expression. ItemType is written with
            ' String.Format, which gives the enum value's name.
            Dim rowsSelected As DataRow() = dtRibbonConfig.Select(String.Format("ProgramCode = '{0}' and Description = '{1}' and ItemType = '{2}'",
                                                                                RibbonConfigurationInfo.ProgramCode,
                                                                                RibbonConfigurationInfo.Descripcion,
                                                                                RibbonConfigurationInfo.ItemType))

            If Not rowsSelected Is Nothing AndAlso rowsSelected.Length > 0 Then
                ' With several matching rows, the first in table order is returned.
                Return CInt(rowsSelected(0)("Id"))
            End If

        End If


        Return 0
    End Function

    ''' <summary>
    ''' Gives every child of ParentId that has a NULL or empty ProgramCode the module's program
    ''' code. It does this both in the in-memory table, which is passed ByRef so later lookups in
    ''' the same run see the change, and in dbRibbonConfiguration. Returns the number of rows the
    ''' UPDATE reports, or 0 when no child needed fixing.
    ''' </summary>
    Public Function RibbonFixProgramCode(ParentId As Integer, ByRef dtRibbonConfig As DataTable) As Integer
        Try

            ' isnull in the filter treats NULL and empty string alike, so both kinds of rows are
            ' selected.
            Dim DrSElected As DataRow() = dtRibbonConfig.Select(String.Format("isnull(ProgramCode,'') = '' and ParentId = {0}", ParentId))

            If Not DrSElected Is Nothing AndAlso DrSElected.Length > 0 Then

                For Each DrXX As DataRow In DrSElected
                    DrXX("ProgramCode") = m_AssemblyName
                Next

                ' Runs on the Estuder connection string, not the system one used elsewhere in this
                ' class. It repeats the same condition as the in-memory filter so that both copies
                ' stay consistent.
                Return SqlHelper.ExecuteNonQuery(String.Format("update dbRibbonConfiguration set ProgramCode = '{0}' where isnull(ProgramCode,'') = '' and ParentId = '{1}'", m_AssemblyName, ParentId), [GLOBAL].CONFIG.EstuderConnectionString)
            End If

        Catch ex As Exception
            Throw New Exception(String.Format("RibbonFixProgramCode: {0}", ex.Message))
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Inserts default records through two BALs, document types first and then the web-service
    ''' configuration.
    ''' </summary>
    Public Sub InsertDefaultRegisters()
        Try

            Dim oTipoDocumentoBAL As New CLS_gTipoDocumentoBAL
            oTipoDocumentoBAL.InsertDefaultRegisters()

            Dim ConfiguracionWS_BAL As New CLS_gConfiguracionWS_BAL
            ConfiguracionWS_BAL.InsertDefaultRegisters()

        Catch ex As Exception
            ' The method name is prefixed to the message so the failing step can be found after
            ' ExecuteAssemblyBookStructure rewraps it.
            Throw New Exception(String.Format("InsertDefaultRegisters: {0}", ex.Message))
        End Try
    End Sub
#End Region

End Class
End Namespace
