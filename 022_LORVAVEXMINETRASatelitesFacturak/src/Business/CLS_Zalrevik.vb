' Installs and verifies the Zalrevik module's database-side setup when the host framework calls
' ExecuteAssemblyBookStructure, and reports the module's book structures, name and description
' back to that framework. The install run goes through a fixed sequence of steps: table
' alterations, default catalog rows, report definitions, subsets, integrators, functions, indexes,
' a month/year backfill, the menu tree, the ribbon page, a background image, permissions and
' default registers. The menu and ribbon helpers look up an entry by caption or description before
' inserting it, so repeated runs reuse existing ids. The lookup lists are read once per step, and
' the ribbon step resolves its items from menu options that must already exist. A DevExpress wait
' form shows progress, and every step lets its exceptions reach the caller.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Zalrevik
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports System.Data.SqlClient
Imports System.ServiceModel.Channels
Imports DevExpress.XtraEditors.Mask
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports System.IO

Namespace Business
''' <summary>
''' Set-up entry point for the Zalrevik module. It alters tables, builds indexes, reports, subsets,
''' menu and ribbon entries, and default rows. The menu and ribbon steps look up existing entries
''' before creating them, so they can be run again.
''' </summary>
Public Class CLS_Zalrevik
    Inherits LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_AssemblyStructure

    ''' <summary>
    ''' Used as the ProgramCode of every menu entry and ribbon element created here, and as the
    ''' assembly name passed to each GetBookStructure call, so changing it detaches the module from
    ''' entries that already exist.
    ''' </summary>
    Public Const m_AssemblyName As String = "Zalrevik"
    Private Const m_AssemblyDescription As String = ""
    ''' <summary>
    ''' Executable path given to most "EXE" menu options; the option's parameter string tells that
    ''' executable which screen to open.
    ''' </summary>
    Private Const m_DefaultZalrevikExe As String = "Zalrevik.exe"
    ''' <summary>
    ''' Executable used by the "Datos de la Empresa" options instead of the module's own executable.
    ''' </summary>
    Private Const mDefaultFacturakExe As String = "eFacturas.exe"


#Region " OVERRIDABLES FROM CLS_AssemblyStructure class"

    ''' <summary>
    ''' Returns 1 when every step finishes. Any failure is rethrown as a new Exception that carries
    ''' only the original message, and the wait form is closed in Finally either way.
    ''' </summary>
    Public Overrides Function ExecuteAssemblyBookStructure() As Integer
        Try
            ' The base class's structure verification runs first, so everything below works on
            ' tables the base class has already prepared.
            MyBase.ExecuteAssemblyBookStructure()


            ' A wait form is shown over a new, unshown Form. The later checks on
            ' SplashScreenManager.Default let the run continue when no wait form manager exists.
            Call DevExpress.XtraSplashScreen.SplashScreenManager.ShowForm(
                                                        New Form,
                                                        GetType(CoreFoundation.WaitForm1),
                                                        True,
                                                        True,
                                                        False)
            If DevExpress.XtraSplashScreen.SplashScreenManager.Default IsNot Nothing Then
                If Not DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible Then
                    DevExpress.XtraSplashScreen.SplashScreenManager.Default.ShowWaitForm()
                End If
                DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Zalrevik: Verificando estructuras...")
            End If

            ' The QR code field is added before any other step, ahead of the book and report
            ' checks that follow.
            Call CLS_QRCodeBAL.AlterTableFieldQRCode()

            ' Default catalog rows are filled before the reports and subsets are verified.
            FillDefaultDataSource()
            VerifyDefaultReports()
            VerifySubsetConfigurations()
            ' This runs before VerifyZalrevikMenu, which reads the eIntegradorEmployee integrator
            ' and uses its id.
            VerifyDefaultIntegrador()
            ' The receipt and master functions are verified after the integrators and before the
            ' table alterations below.
            VerifyDefaultFunctions()


            ' The master, log, voucher and product-supplier tables are altered in this order. Each
            ' step uses its own business object.
            Dim cls As New CLS_gMaestraBAL
            cls.AltergMaestra()

            Dim clbit As New CLS_BitacoraBAL
            clbit.AltergBitacora()

            If DevExpress.XtraSplashScreen.SplashScreenManager.Default IsNot Nothing Then
                If DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible Then
                    DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Alterando gComprobanteENC...")
                End If
            End If
            Dim compBal As New CLS_ComprobanteBAL
            compBal.AltergComprobante()

            Dim cpro As New CLS_ProductSupplier
            cpro.AltergProductSupplier()

            ' CreaIndicesATablas shows and then closes the wait form in its own Finally. The steps
            ' after it therefore run without a visible wait form, and the visibility check in this
            ' method's Finally skips the second close.
            CreaIndicesATablas()
            ' Fills in month and year on voucher-group rows that lack them. The indexes created
            ' just before this call are already in place.
            scriptGruposAnioMes()
            ' The menu must be built before the ribbon, because VerifyZalrevikRibbon finds its
            ' items by menu caption.
            VerifyZalrevikMenu()
            VerifyZalrevikRibbon()
            ' The background image is installed after the ribbon, and permissions are verified
            ' after that.
            InstallBackgroundImage()

            Dim prm As New CLS_PermissionBAL
            prm.VerifyZalrevikPermissions()

            ' Document types and web-service configuration rows are inserted last, so they are
            ' written only if every earlier step succeeded.
            InsertDefaultRegisters()

            Return 1
        Catch ex As Exception
            ' Only ex.Message is carried into the new exception, so callers see the message text
            ' but not the original exception type or inner exception.
            Throw New Exception(ex.Message)
        Finally
            ' Runs on success and on failure. The visibility check stops CloseWaitForm from being
            ' called when no wait form is shown.
            If DevExpress.XtraSplashScreen.SplashScreenManager.Default IsNot Nothing Then
                If DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible Then
                    DevExpress.XtraSplashScreen.SplashScreenManager.Default.CloseWaitForm()
                End If
            End If
        End Try
    End Function

    ''' <summary>
    ''' Builds the module's list of book structures, one per business object, each created with
    ''' m_AssemblyName. The list order follows the order of the Add calls below.
    ''' </summary>
    Public Overrides Function GetDefaultBookStruct() As System.Collections.Generic.List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure)
        Dim list As New List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure)

        Dim comp As New CLS_ComprobanteBAL()
        list.Add(comp.GetBookStructure(m_AssemblyName))

        Dim clbit As New CLS_BitacoraBAL()
        list.Add(clbit.GetBookStructure(m_AssemblyName))

        Dim cls As New CLS_gMaestraBAL()
        list.Add(cls.GetBookStructure(m_AssemblyName))

        Dim clsgmo As New CLS_gMaestraObservaciones_BAL()
        list.Add(clsgmo.GetBookStructure(m_AssemblyName))

        Dim clsgif As New CLS_gImportFail_BAL()
        list.Add(clsgif.GetBookStructure(m_AssemblyName))

        Dim compInfo As New CLS_CompaniaBAL()

        list.Add(compInfo.GetCompanyInfoBookStructure(m_AssemblyName))

        Dim clsag As New CLS_AgrupacionesBAL()
        list.Add(clsag.GetBookStructure(m_AssemblyName))

        Dim clste As New CLS_gTipoComprobante()
        list.Add(clste.GetBookStructure(m_AssemblyName))

        Dim clgor As New CLS_gOrigen()
        list.Add(clgor.GetBookStructure(m_AssemblyName))

        Dim clsConfig As New CLS_GeneralConfigBAL
        list.Add(clsConfig.GetBookStructure(m_AssemblyName))

        Dim clsFA As New CLS_FilesAttachedBAL
        list.Add(clsFA.GetBookStructure(m_AssemblyName))

        Dim recibo As New CLS_ReciboBAL()
        list.Add(recibo.GetBookStructure(m_AssemblyName))

        ' The client and product structures come from the core DefaultBooks classes, not from this
        ' module's own business layer.
        Dim temp As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client()
        list.Add(temp.GetClientsBookStructure(m_AssemblyName))

        Dim cpbal As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL()
        list.Add(cpbal.GetBookStructure(m_AssemblyName))

        Dim cpro As New CLS_SupplierBAL()
        list.Add(cpro.GetBookStructure(m_AssemblyName))

        Dim cbal As New CLS_ProductSupplier
        list.Add(cbal.GetBookStructure(m_AssemblyName))

        Dim cebal As New CLS_EmployeeBAL
        list.Add(cebal.GetEmployeeBookStructure(m_AssemblyName))

        Dim epbal As New CLS_EndUserEmployeeBAL()
        list.Add(epbal.GetEndUserEmployeeBookStructure(m_AssemblyName))

        Dim ctbal As New CLS_ProductTrabajadorBAL
        list.Add(ctbal.GetBookStructure(m_AssemblyName))

        Dim cggc As New CLS_GruposComprobantesBAL()
        list.Add(cggc.GetBookStructure(m_AssemblyName))

        Dim cgn As New CLS_GruposNombresBAL()
        list.Add(cgn.GetBookStructure(m_AssemblyName))

        Dim usBal As New CLS_UserSerieBAL
        list.Add(usBal.GetBookStructure(m_AssemblyName))

        Dim usSBal As New CLS_UserSucursalBAL
        list.Add(usSBal.GetBookStructure(m_AssemblyName))

        Dim cltras As New CLS_gTrasladosBAL
        list.Add(cltras.GetBookStructure(m_AssemblyName))

        Dim clr As New CLS_gRetencionesBAL
        list.Add(clr.GetBookStructure(m_AssemblyName))

        Dim clpBAL As New CLS_ComplementosPagosBAL
        list.Add(clpBAL.GetBookStructure(m_AssemblyName))

        ' Each of the six payment-complement structures is read from its own
        ' CLS_ComplementosPagosBAL instance through a separate GetBookStructureN method.
        Dim clpBAL2 As New CLS_ComplementosPagosBAL
        list.Add(clpBAL2.GetBookStructure2(m_AssemblyName))

        Dim clpBAL3 As New CLS_ComplementosPagosBAL
        list.Add(clpBAL3.GetBookStructure3(m_AssemblyName))

        Dim clpBAL4 As New CLS_ComplementosPagosBAL
        list.Add(clpBAL4.GetBookStructure4(m_AssemblyName))

        Dim clpBAL5 As New CLS_ComplementosPagosBAL
        list.Add(clpBAL5.GetBookStructure5(m_AssemblyName))

        Dim clpBAL6 As New CLS_ComplementosPagosBAL
        list.Add(clpBAL6.GetBookStructure6(m_AssemblyName))

        Dim ccBAL As New CLS_ComConBAL
        list.Add(ccBAL.GetBookStructure(m_AssemblyName))

        Dim cqr As New CLS_QRCodeBAL
        list.Add(cqr.GetBookStructure(m_AssemblyName))

        Dim clstd As New CLS_gTipoDocumentoBAL
        list.Add(clstd.GetBookStructure(m_AssemblyName))

        Dim clswsBAL As New CLS_gConfiguracionWS_BAL
        list.Add(clswsBAL.GetBookStructure(m_AssemblyName))

        ' One foreign-trade instance supplies three structures through GetBookStructure,
        ' GetBookStructure2 and GetBookStructure3.
        Dim clsCE As New CLS_gComercioExteriorBAL
        list.Add(clsCE.GetBookStructure(m_AssemblyName))
        list.Add(clsCE.GetBookStructure2(m_AssemblyName))
        list.Add(clsCE.GetBookStructure3(m_AssemblyName))

        Dim clVirtualMapBAL As New CLS_gConf_ImportVirtualBAL
        list.Add(clVirtualMapBAL.GetBookStructure(m_AssemblyName))

        Dim clsISPBAL As New CLS_Conf_Import_SPBAL
        list.Add(clsISPBAL.GetBookStructure(m_AssemblyName))

        Dim clsgConfigMultiempresaBAL As New CLS_gConfigMultiempresa_BAL
        list.Add(clsgConfigMultiempresaBAL.GetBookStructure(m_AssemblyName))

        Dim clsBitacoraImportacionBAL As New CLS_BitacoraImportacion_BAL
        list.Add(clsBitacoraImportacionBAL.GetBookStructure(m_AssemblyName))

        Dim clsBitacoraMultiempresaBAL As New CLS_BitacoraMultiempresa_BAL
        list.Add(clsBitacoraMultiempresaBAL.GetBookStructure(m_AssemblyName))

        ' The list holds one structure per Add call above, and no entry is filtered out.
        Return list
    End Function

    Public Overrides Function GetAssemblyDescription() As String
        Return m_AssemblyDescription
    End Function

    ''' <summary>
    ''' Returns Nothing, because no image is ever assigned to Icon.
    ''' </summary>
    Public Overrides Function GetAssemblyIcon() As System.Drawing.Image
        Dim Icon As System.Drawing.Image

        Return Icon
    End Function

    Public Overrides Function GetAssemblyName() As String
        Return m_AssemblyName
    End Function

    ''' <summary>
    ''' The module reports an empty URL.
    ''' </summary>
    Public Overrides Function GetAssemblyUrl() As String
        Return String.Empty
    End Function

#End Region

    ''' <summary>
    ''' Builds the module's menu tree under a root item captioned with m_AssemblyName: Configuración
    ''' (with Inicializa Sistema, Configuración Básica and Configuración Avanzada),
    ''' Operación/Diaria, Reportes (with Nómina and Pagos) and Procesos. Every entry goes through
    ''' the find-or-create helpers, so captions already present in the preloaded list are reused.
    ''' </summary>
    Private Sub VerifyZalrevikMenu()
        Try
            Dim m As New CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo()
            m.ProgramCode = m_AssemblyName
            ' The query object asks for menus with this program code and parent 0. The list is
            ' read once here, so entries created later in this run are not in it, and only entries
            ' that existed before the run are found by caption.
            m.ParentId = 0

            Dim cls As New CLS_MENU()
            ' This list is passed to every CreateMenuItem and CreateMenuOption call below as the
            ' lookup source.
            Dim menus As List(Of CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo) = cls.FindBy(m)

            Dim clsR As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim cltrans As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            Dim clsSet As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
            Dim cls_Integratorconfig As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_IntegradorConfigBAL
            ' The employee integrator is read only for its Id, which goes into the "Trabajadores"
            ' parameters. If no such entry exists, reading Id throws and the whole menu step
            ' fails.
            Dim iteminfo As CLS_IntegradorConfigInfo = cls_Integratorconfig.GetEntityObject("eIntegradorEmployee")
            Dim nodoParent As Integer
            Dim groupid As Integer
            Dim groupid2 As Integer
            Dim groupid3 As Integer
            Dim groupid4 As Integer

            ' The returned id, whether reused or new, becomes the parent of the four top-level
            ' groups.
            nodoParent = CreateMenuItem(cls, menus, 0, m_AssemblyName, "", m_AssemblyName)

            groupid = CreateMenuItem(cls, menus, nodoParent, "Configuración", "", m_AssemblyName)
            groupid2 = CreateMenuItem(cls, menus, groupid, "Inicializa Sistema", "", m_AssemblyName)
            ' Option ids are kept in optid but never read. Only the side effect of creating the
            ' option matters.
            Dim optid As Integer = CreateMenuOption(cls, menus, groupid2, "Configuración General", "", "EXE", String.Format("{0}", m_DefaultZalrevikExe), "&USR &PASS GAI",
                                                    CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.Configuration_Wizard, Imaging.ImageFormat.Png), "", m_AssemblyName)
            ' The same captions appear again under Configuración Básica. On a first run both
            ' copies are created, because the lookup list does not include anything created in
            ' this run.
            optid = CreateMenuOption(cls, menus, groupid2, "Datos de la Empresa", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AA",
                                    CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.Company_icon2, Imaging.ImageFormat.Png), "", m_AssemblyName)
            optid = CreateMenuOption(cls, menus, groupid2, "Catalogo de Clasificaciones", "", "EXE", String.Format("{0}", m_DefaultZalrevikExe), "&USR &PASS GAE",
                                    CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.content_tree_icon, Imaging.ImageFormat.Png), "", m_AssemblyName)
            ' groupid2, groupid3 and groupid4 are reused for each top-level branch, so each one
            ' only holds its group's id until the next branch reassigns it.
            groupid3 = CreateMenuItem(cls, menus, groupid, "Configuración Básica", "", m_AssemblyName)
            optid = CreateMenuOption(cls, menus, groupid3, "Configuración General", "", "EXE", String.Format("{0}", m_DefaultZalrevikExe), "&USR &PASS GAI",
                                    CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.Configuration_Wizard, Imaging.ImageFormat.Png), "", m_AssemblyName)
            optid = CreateMenuOption(cls, menus, groupid3, "Datos de la Empresa", "", "EXE", String.Format("{0}", mDefaultFacturakExe), "&USR &PASS AA",
                                   CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.Company_icon2, Imaging.ImageFormat.Png), "", m_AssemblyName)
            ' These catalog options launch an executable other than the module's own, with their
            ' own parameter codes.
            optid = CreateMenuOption(cls, menus, groupid3, "Clientes", "", "EXE", "AuditaNET.exe", "&USR &PASS ANAM",
                                      CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.Group, Imaging.ImageFormat.Png), "", m_AssemblyName)
            optid = CreateMenuOption(cls, menus, groupid3, "Proveedores", "", "EXE", "AuditaNET.exe", "&USR &PASS ANAK",
                                      CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.Group, Imaging.ImageFormat.Png), "", m_AssemblyName)
            ' This option has type INTEGRADOR, and its target is the integrator name rather than
            ' an executable. For example, an integrator Id of 7 gives the parameter string "&USR
            ' &PASS 7".
            optid = CreateMenuOption(cls, menus, groupid3, "Trabajadores", "", "INTEGRADOR", "eIntegradorEmployee", String.Format("&USR &PASS {0}", iteminfo.Id.ToString),
                                   CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.Group, Imaging.ImageFormat.Png), "", m_AssemblyName)
            optid = CreateMenuOption(cls, menus, groupid3, "Ctas contables productos", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GAN",
                                      CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.Order, Imaging.ImageFormat.Png), "", m_AssemblyName)
            optid = CreateMenuOption(cls, menus, groupid3, "Ctas contables Prod-Proveedores", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GAO",
                                      CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.Order, Imaging.ImageFormat.Png), "", m_AssemblyName)
            optid = CreateMenuOption(cls, menus, groupid3, "Ctas contables Per-Ded-Trabajador", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GAQ",
                                     CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.Order, Imaging.ImageFormat.Png), "", m_AssemblyName)
            ' The advanced branch holds only the print-format option.
            groupid4 = CreateMenuItem(cls, menus, groupid, "Configuración Avanzada", "", m_AssemblyName)
            optid = CreateMenuOption(cls, menus, groupid4, "Formatos de Impresión", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GAG",
                                                   CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.Print, Imaging.ImageFormat.Png), "", m_AssemblyName)

            ' The daily-operation options all sit under Operación/Diaria. Several of them pass a
            ' trailing " 0" in their parameter strings.
            groupid = CreateMenuItem(cls, menus, nodoParent, "Operación", "", m_AssemblyName)
            groupid2 = CreateMenuItem(cls, menus, groupid, "Diaria", "", m_AssemblyName)
            optid = CreateMenuOption(cls, menus, groupid2, "Importación de xml", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GAB",
                                    CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.Drive_Cloud_icon, Imaging.ImageFormat.Png), "", m_AssemblyName)
            optid = CreateMenuOption(cls, menus, groupid2, "Comprobantes Importados", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GAD",
                                    CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.Cloud, Imaging.ImageFormat.Png), "", m_AssemblyName)
            optid = CreateMenuOption(cls, menus, groupid2, "Nóminas Importadas", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GAW 0",
                                    CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.Cloud, Imaging.ImageFormat.Png), "", m_AssemblyName)
            optid = CreateMenuOption(cls, menus, groupid2, "Comprobantes con pagos", "", "EXE", "AuditaNET.exe", "&USR &PASS ANBR 0",
                                    CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.Cloud, Imaging.ImageFormat.Png), "", m_AssemblyName)
            optid = CreateMenuOption(cls, menus, groupid2, "Bitacora", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GAJ",
                                    CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.Bitacora, Imaging.ImageFormat.Png), "", m_AssemblyName)
            optid = CreateMenuOption(cls, menus, groupid2, "Grupos Comprobantes", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GAT",
                                    CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.Bitacora, Imaging.ImageFormat.Png), "", m_AssemblyName)
            optid = CreateMenuOption(cls, menus, groupid2, "Comptobantes no contabilizados", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GAU",
                                    CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.Documents_Check_Out, Imaging.ImageFormat.Png), "", m_AssemblyName)
            optid = CreateMenuOption(cls, menus, groupid2, "Complementos de Pagos Emitidos", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GBB",
                                    CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.stamp_up, Imaging.ImageFormat.Png), "", m_AssemblyName)
            optid = CreateMenuOption(cls, menus, groupid2, "Complementos de Pagos Recibidos", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GBA",
                                    CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.stamp_up, Imaging.ImageFormat.Png), "", m_AssemblyName)
            optid = CreateMenuOption(cls, menus, groupid2, "Comprobantes Cancelados", "", "EXE", "AuditaNET.exe", "&USR &PASS ANCG 0",
                                    CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.Documents_Delete, Imaging.ImageFormat.Png), "", m_AssemblyName)
            ' Reportes takes options directly, as well as two sub-groups.
            groupid = CreateMenuItem(cls, menus, nodoParent, "Reportes", "", m_AssemblyName)
            ' This option's id is stored in groupid2, but nothing is ever added under it.
            groupid2 = CreateMenuOption(cls, menus, groupid, "Resumen anual", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GAk",
                                    CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.Chart, Imaging.ImageFormat.Png), "", m_AssemblyName)
            ' Payroll report options are added under a Nómina item inside Reportes.
            groupid3 = CreateMenuItem(cls, menus, groupid, "Nómina", "", m_AssemblyName)
            optid = CreateMenuOption(cls, menus, groupid3, "Recibos de Nóminas Duplicados SAT", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GAX",
                                    CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.Chart, Imaging.ImageFormat.Png), "", m_AssemblyName)
            optid = CreateMenuOption(cls, menus, groupid3, "Recibos de Nóminas Excel SAT", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GAY",
                                    CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.Chart, Imaging.ImageFormat.Png), "", m_AssemblyName)
            groupid4 = CreateMenuItem(cls, menus, groupid, "Pagos", "", m_AssemblyName)
            optid = CreateMenuOption(cls, menus, groupid4, "Resumen Anual de Pagos", "", "EXE", "AuditaNET.exe", "&USR &PASS ANBS 0",
                                    CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.Chart, Imaging.ImageFormat.Png), "", m_AssemblyName)
            ' These report options hang directly off the Reportes item, after its Nómina and Pagos
            ' sub-groups.
            optid = CreateMenuOption(cls, menus, groupid, "Reporte Comprobantes", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GBE 0",
                                     CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.Order, Imaging.ImageFormat.Png), "", m_AssemblyName)
            optid = CreateMenuOption(cls, menus, groupid, "Reporte Ventas Anual", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GBG",
                                    CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.Order, Imaging.ImageFormat.Png), "", m_AssemblyName)
            optid = CreateMenuOption(cls, menus, groupid, "Reporte Compras Anual", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GBH",
                                 CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.Order, Imaging.ImageFormat.Png), "", m_AssemblyName)
            optid = CreateMenuOption(cls, menus, groupid, "Reporte Clientes 80-20", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GJ",
                                  CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.Order, Imaging.ImageFormat.Png), "", m_AssemblyName)
            optid = CreateMenuOption(cls, menus, groupid, "Reporte Proveedores 80-20", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GJA",
                                  CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.Order, Imaging.ImageFormat.Png), "", m_AssemblyName)
            optid = CreateMenuOption(cls, menus, groupid, "Reporte Compras por Producto 80-20", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GJC",
                                CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.Order, Imaging.ImageFormat.Png), "", m_AssemblyName)
            optid = CreateMenuOption(cls, menus, groupid, "Reporte Ventas por Producto 80-20", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GJE",
                                CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.Order, Imaging.ImageFormat.Png), "", m_AssemblyName)
            optid = CreateMenuOption(cls, menus, groupid, "Reporte Anual de Productos", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GJF",
                                CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.Order, Imaging.ImageFormat.Png), "", m_AssemblyName)
            optid = CreateMenuOption(cls, menus, groupid, "Reporte Anual Cliente/Proveedor", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GJG",
                                CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.Order, Imaging.ImageFormat.Png), "", m_AssemblyName)
            optid = CreateMenuOption(cls, menus, groupid, "Reporte Ingresos vs. Egresos", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GJD",
                               CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.Order, Imaging.ImageFormat.Png), "", m_AssemblyName)
            optid = CreateMenuOption(cls, menus, groupid, "Reporte Empresas vs SAT", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GJH",
                               CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.Order, Imaging.ImageFormat.Png), "", m_AssemblyName)

            ' The Procesos branch holds one option, created with Nothing as its icon.
            groupid = CreateMenuItem(cls, menus, nodoParent, "Procesos", "", m_AssemblyName)
            optid = CreateMenuOption(cls, menus, groupid, "Verificación de tablas", "", "EXE", m_DefaultZalrevikExe, "&USR &PASS GAA", Nothing, "", m_AssemblyName)

        Catch ex As Exception

            ' Only the message survives, so a failure in any single CreateMenuItem or
            ' CreateMenuOption call surfaces as a plain Exception to ExecuteAssemblyBookStructure.
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Puts the background image file in the current working directory and registers that path with
    ''' the client configuration. Returns True, or throws with the path in the message.
    ''' </summary>
    Private Function InstallBackgroundImage() As Boolean
        Const mImageFile As String = "FondoZalrevik.jpg"

        Dim strLocalPathFile As String
        ' Environment.CurrentDirectory is the process working directory, so the file's location
        ' depends on how the host was started.
        strLocalPathFile = Path.Combine(Environment.CurrentDirectory, mImageFile)

        Try
            ' An existing file is left untouched, so a changed embedded resource does not replace
            ' an image already on disk.
            If Not File.Exists(strLocalPathFile) Then
                ' The embedded resource is encoded to PNG bytes before being written.
                Dim fileBytes As Byte() = CLS_Image.ConvertImageToByteArray(Global.LORVAVEX.MINETRA.Satelites.Facturak.My.Resources.FondoZalrevik, Drawing.Imaging.ImageFormat.Png)
                CLS_FileAccess.WriteFile(strLocalPathFile, fileBytes)
            End If

            ' Registration happens on every run, even when the file already existed.
            Dim clnfig As New CLS_ClientConfiguration()
            Call clnfig.InstallBackgroundImage(strLocalPathFile)
            Return True
        Catch ex As Exception
            ' The message includes the full local path, so a failure shows which file could not be
            ' written or registered.
            Throw New Exception(String.Format("Error al intentar instalar [{0}]: {1}", strLocalPathFile, ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Builds the module's ribbon page and four groups (Operación, Pagos, Nómina, Configuración),
    ''' then links existing menu options into each group by caption.
    ''' </summary>
    Private Sub VerifyZalrevikRibbon()
        '  Verifica creación de página del Ribbon (dbRibbonConfiguration)

        Dim ribbonConfigBAL As New CLS_RibbonConfiguration()
        ' Read once, outside the Try, so a failure here reaches the caller without the rewrap
        ' below. Ribbon elements inserted later in this run are not added to this table.
        Dim dtRibbonConfig As DataTable = ribbonConfigBAL.GetSimpleTable()

        '----------------------------
        '           Página
        '----------------------------
        Try
            ' The page is looked up or created with its description set to the module name and
            ' ItemType 0.
            Dim pageID As Integer = RibbonAddPage(m_AssemblyName, ribbonConfigBAL, dtRibbonConfig)
            ' Entries under this page that have no program code are given the module's code, in
            ' the database and in the loaded table. Later lookups filter on ProgramCode, so they
            ' find those entries as well.
            RibbonFixProgramCode(pageID, dtRibbonConfig)

            '------------------------------
            ' Grupo  "Operación"
            '------------------------------
            Dim groupID As Integer = RibbonAddGroup("Operación", pageID, ribbonConfigBAL, dtRibbonConfig)

            ' The ribbon captions are written exactly as in VerifyZalrevikMenu, because
            ' RibbonAddItems resolves them against the menu option table.
            Dim optionList As New List(Of String)
            optionList.Add("Catalogo de Clasificaciones")
            optionList.Add("Importación de xml")
            optionList.Add("Comprobantes Importados")
            optionList.Add("Comprobantes Cancelados")
            optionList.Add("Resumen anual")
            optionList.Add("Reporte Comprobantes")

            ' Operación also receives "Catalogo de Clasificaciones" and two report options, even
            ' though in the menu those sit under other branches.
            RibbonAddItems(optionList, groupID, ribbonConfigBAL, dtRibbonConfig)

            ' groupID and optionList are reassigned for each group, and each list is handed to
            ' RibbonAddItems together with its own group id.
            groupID = RibbonAddGroup("Pagos", pageID, ribbonConfigBAL, dtRibbonConfig)
            optionList = New List(Of String)
            optionList.Add("Comprobantes con pagos")
            optionList.Add("Resumen Anual de Pagos")
            optionList.Add("Complementos de Pagos Emitidos")
            optionList.Add("Complementos de Pagos Recibidos")
            RibbonAddItems(optionList, groupID, ribbonConfigBAL, dtRibbonConfig)

            groupID = RibbonAddGroup("Nómina", pageID, ribbonConfigBAL, dtRibbonConfig)
            optionList = New List(Of String)
            optionList.Add("Nóminas Importadas")
            RibbonAddItems(optionList, groupID, ribbonConfigBAL, dtRibbonConfig)

            ' Configuración here is a ribbon group (ItemType 1), which is a different record from
            ' the menu item with the same caption.
            groupID = RibbonAddGroup("Configuración", pageID, ribbonConfigBAL, dtRibbonConfig)
            optionList = New List(Of String)
            optionList.Add("Clientes")
            optionList.Add("Proveedores")
            optionList.Add("Trabajadores")
            optionList.Add("Ctas contables productos")
            optionList.Add("Ctas contables Prod-Proveedores")
            optionList.Add("Ctas contables Per-Ded-Trabajador")
            RibbonAddItems(optionList, groupID, ribbonConfigBAL, dtRibbonConfig)

        Catch ex As Exception
            ' Wraps any ribbon failure, including a caption that has no matching menu option, into
            ' a plain Exception that carries only the message.
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills default rows for origins, voucher types, general configuration and groupings, in that
    ''' order. There is no Try, so errors go straight to ExecuteAssemblyBookStructure.
    ''' </summary>
    Private Sub FillDefaultDataSource()
        Dim clsgor As New CLS_gOrigen()
        clsgor.FillDefaulDataBase()

        Dim clste As New CLS_gTipoComprobante()
        clste.FillDefaulDataBase()

        Dim clsConfig As New CLS_GeneralConfigBAL()
        clsConfig.FillDefaulDataBase()

        Dim clsag As New CLS_AgrupacionesBAL()
        clsag.FillDefaulDataBase()

    End Sub

    ''' <summary>
    ''' Gets or creates the log subset, the default subsets for client, product, supplier,
    ''' product-supplier, worker and product-worker components, the two payment subsets and the
    ''' multi-company log subset.
    ''' </summary>
    Private Sub VerifySubsetConfigurations()
        Try
            Dim clbit As New CLS_BitacoraBAL
            ' The argument 0 is passed to each get-or-create call in this method that takes a
            ' numeric argument.
            Call clbit.GetOrCreateBitacoraSubset(0)

            Dim clc As New CLS_AdditionalComponentsBAL.eClient
            Call clc.GetOrCreateDefaultSubset()

            Dim clp As New CLS_AdditionalComponentsBAL.eProduct
            Call clp.GetOrCreateDefaultSubset()

            Dim clpro As New CLS_AdditionalComponentsBAL.eSupplier
            Call clpro.GetOrCreateDefaultSubset()

            Dim clcp As New CLS_AdditionalComponentsBAL.eProductSupplier
            Call clcp.GetOrCreateDefaultSubset()

            Dim clte As New CLS_AdditionalComponentsBAL.eTrabajador
            Call clte.GetOrCreateDefaultSubset()

            Dim clctrab As New CLS_AdditionalComponentsBAL.eProductTrabajador
            Call clctrab.GetOrCreateDefaultSubset()

            Dim clrpBAL As New Complementos.CLS_RecepcionPagosBAL
            ' The supplier and client payment subsets come from the same generic method, which is
            ' selected by the string argument.
            Dim clsSProv As CLS_SubsetInfo = clrpBAL.GetOrCreateSubsetGenericPagosProveedoresClientes(0, "Proveedores")
            Dim clsSCL As CLS_SubsetInfo = clrpBAL.GetOrCreateSubsetGenericPagosProveedoresClientes(0, "Clientes")
            ' Buttons are added using the Id of the subset returned above, so a subset that cannot
            ' be obtained stops the method before the buttons.
            Call clrpBAL.AddBotonesVisualesToSubsetPagosProveedoresClientes(clsSProv.Id, 0)
            Call clrpBAL.AddBotonesVisualesToSubsetPagosProveedoresClientes(clsSCL.Id, 0)

            Dim clsBMBAL As New CLS_BitacoraMultiempresa_BAL
            Call clsBMBAL.GetOrCreateSubsetGenericBitacoraMultiempresa()

        Catch ex As Exception
            ' Throw ex rethrows the same exception object, and VB restarts its stack trace at this
            ' line.
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Gets or creates the default print formats and every report definition used by the module's
    ''' menu options. There is no Try, so any failure aborts the install run.
    ''' </summary>
    Private Sub VerifyDefaultReports()
        Dim clsCBAL As New CLS_ComprobanteBAL
        Call clsCBAL.GetOrCreateDefaultFormatPrint()

        Dim clsR As New CLS_ReciboBAL
        Call clsR.GetOrCreateDefaultFormatPrint()

        ' A single CLS_gMaestraBAL instance creates all the master-based reports below.
        Dim cls As New CLS_gMaestraBAL

        Call cls.GetOrCreateResumenMensual()
        Call cls.GetOrCreateResumenAnual()
        Call cls.GetOrCreateResumenMensualCancelados()
        ' The payment report and all the generic reports below are given the argument 0.
        Call cls.GetOrCreateGetGenericPayments(0)

        ' The field-name objects are created once and passed into every report builder that needs
        ' them. Each builder receives only the sets for the tables it reads.
        Dim _clsgMFild As New CLS_gMaestraInfo.FieldNames
        Dim _clsCFild As New CLS_gComprobanteInfo.FieldNames
        Dim _clsCDFild As New CLS_gComprobanteDetalleInfo.FieldNames
        Dim _clsRFild As New CLS_ReciboInfo.FieldNames
        Dim _clsPFild As New CLS_Pago.FieldNames
        Dim _clsDRFild As New CLS_DoctoRelacionado.FieldNames


        ' The duplicate-receipt and payroll-Excel reports both use the master, voucher and receipt
        ' field sets.
        Call cls.GetOrCreateGetGenericRecibosDuplicados(0, _clsgMFild, _clsCFild, _clsRFild)

        Call cls.GetOrCreateGetGenericGetNominaExcel(0, _clsgMFild, _clsCFild, _clsRFild)

        ' The supplier and client payment reports come from one generic builder, which is selected
        ' by its string argument and given the payment and related-document field sets.
        Call cls.GetOrCreateGenericPagosProveedoresClientes(0, "Proveedores", _clsgMFild, _clsPFild, _clsDRFild)
        Call cls.GetOrCreateGenericPagosProveedoresClientes(0, "Clientes", _clsgMFild, _clsPFild, _clsDRFild)

        Call cls.GetOrCreateResumenAnualPagosG()

        ' This method's name differs from the GetOrCreate prefix used by its neighbours.
        Call cls.GerCreateGenericComprobantes(0, _clsgMFild, _clsCFild)
        Call cls.GetOrCreateGetReporteFacturasDetallado(0, _clsgMFild, _clsCFild, _clsCDFild)
        Call cls.GetOrCreateGetReporteFacturasResumen(0, _clsgMFild, _clsCFild)
        Call cls.GetOrCreateGetReporteGetVentasCliente_100(0, _clsgMFild, _clsCFild)
        Call cls.GetOrCreateGetReporteGetComprasProveedor_100(0, _clsgMFild, _clsCFild)
        Call cls.GetOrCreateGetReporteGetComprasProducto_100(0, _clsgMFild, _clsCFild, _clsCDFild)
        Call cls.GetOrCreateGetReporteGetVentasProducto_100(0, _clsgMFild)
        Call cls.GetOrCreateGetReporteGetFacturasDuplicadas(0, _clsgMFild)
        Call cls.GetOrCreateGetReporteVentasAnualGeneric(0, _clsgMFild, _clsCFild)
        Call cls.GetOrCreateGetReporteComprasAnualGeneric(0, _clsgMFild, _clsCFild)
        Call cls.GetOrCreateReportVentasCliente8020Generic(0, _clsgMFild)
        Call cls.GetOrCreateReportComprasProveedores8020Generic(0, _clsgMFild, _clsCFild)
        Call cls.GetOrCreateReportComprasProductos8020Generic(0, _clsgMFild, _clsCFild, _clsCDFild)
        Call cls.GetOrCreateReportIngresosVsEgresosGeneric(0)
        Call cls.GetOrCreateReportVentasProducto8020Generic(0, _clsgMFild, _clsCDFild)
        Call cls.GetOrCreateReportProductsAnual2Generic(0, _clsgMFild, _clsCFild, _clsCDFild)
        ' The client-supplier cube receives only the master field set.
        Call cls.GetCreateClientSupplierCube(0, _clsgMFild)

        ' The companies-versus-SAT dashboard builder takes no arguments.
        Call cls.GetOrCreateReportDashBoardEmpresasVsSATAnual()

        ' The invoice-payment reports use the same Proveedores/Clientes split and the same field
        ' sets as the payment reports above.
        Call cls.GetOrCreateGenericFacturasPagosProveedoresClientes(0, "Proveedores", _clsgMFild, _clsPFild, _clsDRFild)
        Call cls.GetOrCreateGenericFacturasPagosProveedoresClientes(0, "Clientes", _clsgMFild, _clsPFild, _clsDRFild)

        ' The import log report and the multi-company log header and detail reports come from
        ' their own business objects.
        Dim clsBitImport = New CLS_BitacoraImportacion_BAL()
        Call clsBitImport.GetOrCreateReporteBitacora()

        Dim clsBitMultIP As New CLS_BitacoraMultiempresa_BAL
        Call clsBitMultIP.GetOrCreateReporteBitacoraEnc()
        Call clsBitMultIP.GetOrCreateReporteBitacoraDet()
    End Sub

    ''' <summary>
    ''' Verifies the receipt functions before the master functions.
    ''' </summary>
    Private Sub VerifyDefaultFunctions()
        Dim clsFunRbal As New CLS_ReciboBAL
        Call clsFunRbal.VerifyDefaultFunctions()
        Dim clsFunbal As New CLS_gMaestraBAL
        Call clsFunbal.VerifyDefaultFunctions()
    End Sub
    ''' <summary>
    ''' Gets or creates the default client, supplier and employee integrators. The returned items
    ''' are not used here; only their creation matters.
    ''' </summary>
    Private Sub VerifyDefaultIntegrador()
        Dim cls As New Client
        Dim itemCli As CLS_IntegradorConfigInfo = cls.GetOrCreateDefaultIntegrador()

        Dim clp As New CLS_SupplierBAL
        Dim itemProv As CLS_IntegradorConfigInfo = clp.GetOrCreateDefaultIntegrador()

        Dim clq As New CLS_EmployeeBAL
        Dim itemEmp As CLS_IntegradorConfigInfo = clq.GetOrCreateDefaultIntegrador()
    End Sub

    ''' <summary>
    ''' Backfills MesGrupo and AnioGrupo on voucher-group name rows where either value is null and
    ''' num_doc is positive. The values are copied from the first matching row of the
    ''' gGruposComprobantes header table. Rows with no matching group keep their nulls and are
    ''' selected again on the next run.
    ''' </summary>
    Private Sub scriptGruposAnioMes()
        Try
            Dim clsMAestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA()
            ' The physical header table name is resolved at run time and concatenated into the
            ' query text.
            Dim table As String = clsMAestra.GetHeaderTableName("gGruposComprobantes")
            Dim strSQL As String = ""
            Dim dt As DataTable = Nothing
            ' The dataset is loaded already filtered, so its HeaderTable holds only the rows that
            ' need the backfill.
            Dim clsgbookDataset As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("gGruposNombre", "(MesGrupo Is NULL OR AnioGrupo Is NULL) and num_doc > 0")
            If clsgbookDataset IsNot Nothing Then
                If clsgbookDataset.HeaderTable.Rows.Count > 0 Then
                    ' Each row's num_doc is matched against GruposNombreId in the group header
                    ' table.
                    For Each row As DataRow In clsgbookDataset.HeaderTable.Rows
                        Dim numdoc As Integer = CInt(row("num_doc"))

                        strSQL = "SELECT * FROM " & table
                        strSQL = strSQL & " WHERE GruposNombreId=" & CStr(numdoc) & " AND num_Doc>0"
                        ' One query runs per row, on the system connection string.
                        dt = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(strSQL, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString.Trim)
                        ' Only the first returned row is used. The query has no ORDER BY, so when
                        ' several rows match, the database decides which one comes first.
                        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                            ' Mes holds a month name in Spanish, which obtenMes converts to a
                            ' number. Año is copied as it is.
                            Dim strMes As String = dt.Rows(0)("Mes")
                            Dim inAnio As Integer = dt.Rows(0)("Año")
                            ' For example, a Mes value of " marzo " becomes "MARZO" inside
                            ' obtenMes and is stored as 3.
                            row("MesGrupo") = obtenMes(strMes)
                            row("AnioGrupo") = inAnio
                        End If
                    Next
                    ' Changes are saved in one Update call after the loop. If any row fails,
                    ' nothing has been saved yet.
                    clsgbookDataset.Update()
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Maps a Spanish month name to 1–12 after trimming it and converting it to upper case. A name
    ''' outside the twelve cases reaches the end of the function, which in VB returns the Integer
    ''' default of 0. A Nothing argument throws at ToUpper.
    ''' </summary>
    Private Function obtenMes(MesNombre As String) As Integer
        Try
            ' Upper-casing and trimming make " Enero" and "ENERO" both match the first case.
            Dim MesBs As String = MesNombre.ToUpper.Trim
            Select Case MesBs
                Case "ENERO"
                    Return 1
                Case "FEBRERO"
                    Return 2
                Case "MARZO"
                    Return 3
                Case "ABRIL"
                    Return 4
                Case "MAYO"
                    Return 5
                Case "JUNIO"
                    Return 6
                Case "JULIO"
                    Return 7
                Case "AGOSTO"
                    Return 8
                Case "SEPTIEMBRE"
                    Return 9
                Case "OCTUBRE"
                    Return 10
                Case "NOVIEMBRE"
                    Return 11
                Case "DICIEMBRE"
                    Return 12
                ' No value is returned here, so the function returns 0.
                Case Else
            End Select
        Catch ex As Exception
            ' Only the ToUpper or Trim calls above can throw here, for example on a Nothing
            ' argument.
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Creates the module's indexes in a fixed order: master id, related-CFDI voucher, receipt
    ''' voucher id, payroll key, three master report indexes and the products index. Each step's
    ''' description is shown on the wait form.
    ''' </summary>
    Private Sub CreaIndicesATablas()
        Try
            ' This method opens its own wait form and closes it in Finally, so it can also run
            ' outside ExecuteAssemblyBookStructure.
            Call DevExpress.XtraSplashScreen.SplashScreenManager.ShowForm(
                                                        New Form,
                                                        GetType(CoreFoundation.WaitForm1),
                                                        True,
                                                        True,
                                                        False)
            If DevExpress.XtraSplashScreen.SplashScreenManager.Default IsNot Nothing Then
                If Not DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible Then
                    DevExpress.XtraSplashScreen.SplashScreenManager.Default.ShowWaitForm()
                End If
                DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Zalrevik: Verificando estructuras...")
            End If

            ' One CLS_ComprobanteBAL instance creates both voucher indexes.
            Dim clsC As New CLS_ComprobanteBAL
            Call clsC.CreateIdgMaestraIndex()

            If DevExpress.XtraSplashScreen.SplashScreenManager.Default IsNot Nothing Then
                If DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible Then
                    DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Creando indice relacion NC...")
                End If
            End If
            Call clsC.CreateIndexComprobanteCFDIRelacionado()

            ' The receipt indexes are created without a progress message.
            Dim clr As New CLS_ReciboBAL
            Call clr.CreateIdComprobanteIndex()
            Call clr.CreateClaveNominaIndex()

            ' The product business object is created here but used only in the last step.
            Dim clsgMaest As New CLS_gMaestraBAL
            Dim clsProd As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL
            If DevExpress.XtraSplashScreen.SplashScreenManager.Default IsNot Nothing Then
                If DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible Then
                    DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Resumen Anual...")
                End If
            End If
            ' The three master indexes support the annual summary, imported-voucher and
            ' voucher-with-payment views, in that order.
            Call clsgMaest.CreateResumenAnualIndex()

            If DevExpress.XtraSplashScreen.SplashScreenManager.Default IsNot Nothing Then
                If DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible Then
                    DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Comprobantes Importados...")
                End If
            End If
            Call clsgMaest.CreateComprobantesImportadosIndex()

            If DevExpress.XtraSplashScreen.SplashScreenManager.Default IsNot Nothing Then
                If DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible Then
                    DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Comprobantes Con Pago...")
                End If
            End If
            Call clsgMaest.CreateComprobantesConPagoIndex()

            If DevExpress.XtraSplashScreen.SplashScreenManager.Default IsNot Nothing Then
                If DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible Then
                    DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Creando el índice para Productos...")
                End If
            End If
            ' This is the only step in the method that passes a connection string explicitly, and
            ' it uses the book connection.
            Call clsProd.CreateIndexProductosNUM_DOCAndClave(LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK)
        Catch ex As Exception
            Throw ex
        Finally
            ' The wait form is closed even when an index step fails, so the caller's own
            ' visibility check finds it hidden.
            If DevExpress.XtraSplashScreen.SplashScreenManager.Default IsNot Nothing Then
                If DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible Then
                    DevExpress.XtraSplashScreen.SplashScreenManager.Default.CloseWaitForm()
                End If
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Find-or-create by MenuConfig.OptionName. An existing entry's id is returned unchanged, and
    ''' otherwise the full menu and option configuration objects are passed to CLS_MENU.
    ''' </summary>
    Public Function CreateMenuItem(MenuBAL As CLS_MENU, Menus As List(Of CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo), MenuConfig As CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo, OptionConfig As CLS_MenuOptionInfo) As Integer
        Dim optid As Object
        ' optid is declared as Object, but MenuFindOptionId returns Integer, so the > 0 test
        ' compares integers at run time.
        optid = MenuFindOptionId(MenuConfig.OptionName, Menus)

        If optid > 0 Then
            Return optid
        Else
            Return MenuBAL.CreateMenuItem(MenuConfig, OptionConfig)
        End If
    End Function
    ''' <summary>
    ''' Find-or-create for a plain menu item. The check uses the caption only, not ParentId, so an
    ''' existing caption anywhere in Menus is reused even if it sits under a different parent.
    ''' </summary>
    Public Function CreateMenuItem(MenuBAL As CLS_MENU, Menus As List(Of CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo), ParentId As Integer, Caption As String,
                                   Description As String, ProgramCode As String) As Integer
        Dim optid As Object
        optid = MenuFindOptionId(Caption, Menus)
        If optid > 0 Then
            Return optid
        Else
            Return MenuBAL.CreateMenuItem(ParentId, Caption, Description, ProgramCode)
        End If
    End Function

    ''' <summary>
    ''' Overload for options that point at an option id rather than an executable path. It uses the
    ''' same caption-only lookup and passes an empty string as the final argument to CLS_MENU.
    ''' </summary>
    Public Function CreateMenuOption(MenuBAL As CLS_MENU, Menus As List(Of CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo), ParentId As Integer, Caption As String,
                                   Description As String, OptionType As String, OptionId As Integer, Icon As Byte(),
                                   UrlDocumentation As String, ProgramCode As String) As Integer

        Dim optid As Object
        optid = MenuFindOptionId(Caption, Menus)
        If optid > 0 Then
            Return optid
        Else
            Return MenuBAL.CreateMenuOption(ParentId, Caption, Description, OptionType,
                                    OptionId, Icon, UrlDocumentation, ProgramCode, "")
        End If
    End Function

    ''' <summary>
    ''' Overload used throughout VerifyZalrevikMenu: the option launches AssemblyPath with
    ''' Parameters. An existing caption returns its id without updating the path, parameters or
    ''' icon.
    ''' </summary>
    Public Function CreateMenuOption(MenuBAL As CLS_MENU, Menus As List(Of CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo), ParentId As Integer, Caption As String,
                                Description As String, OptionType As String, AssemblyPath As String, Parameters As String,
                                Icon As Byte(), UrlDocumentacion As String, ProgramCode As String) As Integer

        Dim optid As Object
        optid = MenuFindOptionId(Caption, Menus)
        If optid > 0 Then
            Return optid
        Else
            ' The final argument is always an empty string.
            Return MenuBAL.CreateMenuOption(ParentId, Caption, Description, OptionType, AssemblyPath, Parameters, Icon,
                                            UrlDocumentacion, ProgramCode, "")
        End If
    End Function

    ''' <summary>
    ''' Returns the Id of the first entry whose OptionName equals the given name, or 0 when Menus is
    ''' Nothing or nothing matches. Callers treat 0 as "create new".
    ''' </summary>
    Public Function MenuFindOptionId(OptionName As String, Menus As List(Of CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo)) As Integer
        If Menus IsNot Nothing Then
            ' List.Find stops at the first match, so when captions are duplicated, the earliest
            ' entry in the list wins.
            Dim Option1 = Menus.Find(Function(x As CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo) x.OptionName = OptionName)
            If Option1 IsNot Nothing Then
                Return Option1.Id
            End If
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Find-or-create for a ribbon page: ItemType 0, ParentId 0 and the module's program code. The
    ''' new or existing id is what groups use as their ParentId.
    ''' </summary>
    Private Function RibbonAddPage(PageName As String, RibbonConfigurationBAL As CLS_RibbonConfiguration, dtRibbonConfig As DataTable) As Integer

        Dim ribbonPageConfig As New CLS_RibbonConfigurationInfo()
        With ribbonPageConfig
            .Descripcion = PageName
            .ParentId = 0
            .Order = 0
            .ItemType = 0
            .ProgramCode = m_AssemblyName
        End With

        ' The lookup matches program code, description and item type. ParentId and Order are not
        ' part of the match.
        Dim pageID As Integer = RibbonFindElementId(dtRibbonConfig, ribbonPageConfig)
        If pageID > 0 Then
            Return pageID
        End If

        ' Only reached when the preloaded table has no matching page. The id comes from
        ' InsertParent.
        pageID = RibbonConfigurationBAL.InsertParent(ribbonPageConfig)
        Return pageID

    End Function

    ''' <summary>
    ''' Find-or-create for a ribbon group (ItemType 1) under PageId. Because the lookup ignores
    ''' ParentId, a group with the same name and program code under another page is reused.
    ''' </summary>
    Private Function RibbonAddGroup(GroupName As String, PageId As Integer, RibbonConfigurationBAL As CLS_RibbonConfiguration,
                                    dtRibbonConfig As DataTable) As Integer
        Dim ribbonGroupConfig As New CLS_RibbonConfigurationInfo()
        With ribbonGroupConfig
            .Descripcion = GroupName
            .ParentId = PageId
            .Order = 0
            .ItemType = 1
            .ProgramCode = m_AssemblyName
        End With

        Dim groupID As Integer = RibbonFindElementId(dtRibbonConfig, ribbonGroupConfig)
        If groupID > 0 Then
            Return groupID
        End If

        ' Groups are inserted with InsertParent, like pages. Items use InsertChild.
        groupID = RibbonConfigurationBAL.InsertParent(ribbonGroupConfig)
        Return groupID
    End Function

    ''' <summary>
    ''' Adds a ribbon item (ItemType 2) under GroupId for each caption, and skips items already in
    ''' the preloaded ribbon table.
    ''' </summary>
    Private Sub RibbonAddItems(MenuOption As List(Of String), GroupId As Integer, RibbonConfigurationBAL As CLS_RibbonConfiguration,
                               dtRibbonConfig As DataTable)
        ' This is reloaded on every call, so options created by VerifyZalrevikMenu earlier in the
        ' same run are visible here.
        Dim dtOptionMenu As DataTable = RibbonConfigurationBAL.GetOptionMenu()

        For Each Op As String In MenuOption
            ' Every caption must already exist as a menu option, which is why VerifyZalrevikMenu
            ' runs before this. With no match, Select returns an empty array and GetValue(0)
            ' throws, which stops the whole ribbon step. Captions go inside quotes in the filter,
            ' so they must not contain a single quote.
            Dim row As DataRow = dtOptionMenu.Select(String.Format("Opcion = '{0}'", Op)).GetValue(0)
            ' Columns are read by position: the first is taken as the menu option id and the
            ' second as its caption.
            Dim MenuId As Integer = row(0)
            Dim Caption As String = row(1)

            ' Order is 0 for every item, the same as for pages and groups.
            Dim ribbonItemConfig As New CLS_RibbonConfigurationInfo()
            With ribbonItemConfig
                .MenuOptionId = MenuId
                .Descripcion = Caption
                .ItemType = 2
                .Order = 0
                .ParentId = GroupId
                .ProgramCode = m_AssemblyName
            End With

            ' Matching on description, program code and ItemType 2 means an item already linked
            ' under a different group is skipped, not added again.
            Dim itemId As Integer = RibbonFindElementId(dtRibbonConfig, ribbonItemConfig)
            If itemId > 0 Then
                Continue For
            End If

            ' The preloaded table is not refreshed after the insert, so a duplicate caption later
            ' in the same list would be inserted again.
            RibbonConfigurationBAL.InsertChild(ribbonItemConfig)
        Next

        Return
    End Sub

    ''' <summary>
    ''' Returns the Id of the first ribbon row matching the element's ProgramCode, Descripcion
    ''' (stored in the Description column) and ItemType, or 0 if the table is Nothing, empty or has
    ''' no match.
    ''' </summary>
    Public Function RibbonFindElementId(dtRibbonConfig As DataTable, RibbonConfigurationInfo As CLS_RibbonConfigurationInfo) As Integer
        If dtRibbonConfig IsNot Nothing AndAlso dtRibbonConfig.Rows.Count > 0 Then
            ' The values are quoted inside a DataTable filter expression, so a description
            ' containing a single quote breaks the filter. ItemType is compared as text and
            ' converted by the DataTable.
            Dim pkData() As DataRow = dtRibbonConfig.Select(String.Format("ProgramCode = '{0}' and Description = '{1}' and ItemType = '{2}'",
                                                RibbonConfigurationInfo.ProgramCode,
                                                RibbonConfigurationInfo.Descripcion,
                                                RibbonConfigurationInfo.ItemType
                                                ))

            ' With several matches, the first row in table order is used.
            If pkData IsNot Nothing AndAlso pkData.Length > 0 Then
                Return pkData(0)("Id")
            End If

        End If

        Return 0
    End Function

    ''' <summary>
    ''' Gives the module's program code to rows under ParentId that have a null or empty
    ''' ProgramCode. It changes both the loaded table and dbRibbonConfiguration, and returns the
    ''' number of database rows updated, or 0 when the loaded table had no such rows.
    ''' </summary>
    Public Function RibbonFixProgramCode(ParentId As Integer, ByRef dtRibbonConfig As DataTable) As Integer
        Try
            ' The database update runs only when the loaded table shows at least one candidate, so
            ' rows added after the table was read are left alone.
            Dim pkData() As DataRow = dtRibbonConfig.Select(String.Format("isnull(ProgramCode,'') = '' and ParentId = {0}", ParentId))
            If pkData IsNot Nothing AndAlso pkData.Length > 0 Then

                ' The in-memory rows are updated as well, so later RibbonFindElementId calls on
                ' this table see the new program code.
                For Each rowItem As DataRow In pkData
                    rowItem("ProgramCode") = m_AssemblyName
                Next

                Dim sqlStr As String
                ' The WHERE clause repeats the filter above, so only rows under this parent that
                ' have no code are changed.
                sqlStr = String.Format("update dbRibbonConfiguration set ProgramCode = '{0}' where isnull(ProgramCode,'') = '' and ParentId = '{1}'",
                                    m_AssemblyName,
                                    ParentId
                                    )
                ' Runs on the Estuder connection string, not the system connection used elsewhere
                ' in this file.
                Return SqlHelper.ExecuteNonQuery(sqlStr, LORVAVEX.PROCNASA.GLOBAL.CONFIG.EstuderConnectionString)

            End If

        Catch ex As Exception
            ' The method name is prefixed to the message, so failures here can be told apart from
            ' other ribbon errors.
            Throw New Exception(String.Format("RibbonFixProgramCode: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Inserts default document-type rows, then default web-service configuration rows. This is the
    ''' last step of the install run.
    ''' </summary>
    Public Sub InsertDefaultRegisters()
        Try
            Dim cltde As New CLS_gTipoDocumentoBAL()
            cltde.InsertDefaultRegisters()

            Dim clpWS As New CLS_gConfiguracionWS_BAL()
            clpWS.InsertDefaultRegisters()
        Catch ex As Exception
            ' Any failure in either insert is reported as a single Exception prefixed with the
            ' method name.
            Throw New Exception(String.Format("InsertDefaultRegisters: {0}", ex.Message))
        End Try
    End Sub
End Class
End Namespace
