' Installs and verifies the Facturak invoicing module. ExecuteAssemblyBookStructure opens a CHK
' connection set and publishes it on SqlHelper. It then runs one long ordered chain of table
' alterations, catalog seeding, help-field wiring, and report, subset, integrador, menu and ribbon
' setup, and either commits or rolls back and rethrows. GetDefaultBookStruct lists the book
' structures the module owns, and VerifyStruct merges each one with the stored book of that name
' and registers it. _AssemblyName is the shared key for menu and ribbon program codes and for book
' module names. Later steps find menu options by their display text, so the menu must exist before
' the ribbon and SetInitialOption read it.
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports DevExpress.XtraSplashScreen
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.Clases
Imports LORVAVEX.PROCNASA.DataAccess


Namespace BusinessLayer.AssemblyStructures
    ''' <summary>
    ''' Module descriptor that the host calls through the CLS_AssemblyStructure overrides. The host
    ''' gets identity data from the Get* overrides and does the setup work through
    ''' ExecuteAssemblyBookStructure.
    ''' </summary>
    Public Class CLS_eFacturacion
        Inherits CLS_AssemblyStructure

        ''' <summary>
        ''' Used as the menu ProgramCode, the book ModuleName and the argument to the
        ''' GetBookStructure calls. Menu lookups search by this value, so changing it makes existing
        ''' menus invisible to VerifyFacturakMenu, and the whole tree would be created again.
        ''' </summary>
        Private Const _AssemblyName = "Facturak"
        Private Const _AssemblyDescription = "Módulo Integral de Facturación Electronica."

        ''' <summary>
        ''' Executable that most menu options launch. Each option passes it a parameter string such
        ''' as "&amp;USR &amp;PASS AE". UpdateOldVersionSteps also searches menu entries by this
        ''' path.
        ''' </summary>
        Private Const mDefaultFacturakExe As String = "eFacturas.exe"


        'Static Constant
        Private Const CppInstaller As String = "vcredist_x86.exe"
        ''' <summary>
        ''' Both installer names are relative, so Install resolves them against the process working
        ''' directory, not the application folder.
        ''' </summary>
        Private Const OpenSSLInstaller As String = "Win32OpenSSL_Light-0_9_8i.exe"
        ''' <summary>
        ''' Only this fixed path decides whether the OpenSSL installers run. An OpenSSL copy
        ''' installed anywhere else is not detected.
        ''' </summary>
        Private Const OpenSSLExecutablePath As String = "C:\OpenSSL\bin\openssl.exe"

        ''' <summary>
        ''' Image file name passed to CLS_ClientConfiguration.InstallBackgroundImage during setup.
        ''' </summary>
        Private Const FacturakDefaultImageFile As String = "FondoFacturak.jpg"


        ''' <summary>
        ''' Every step below runs inside the connection set that ec opens, and the order matters.
        ''' Menu creation needs the reports, subsets and integradores created before it. The ribbon,
        ''' SetInitialOption and UpdateOldVersionSteps read menu rows that VerifyFacturakMenu
        ''' creates.
        ''' </summary>
        Public Overrides Function ExecuteAssemblyBookStructure() As Integer
            'Validar que se haya ejecutado el proceso de inicio
            Dim ec As New CLS_CHKConnections
            Try

                ' Must run before anything that goes through SqlHelper, because the check below
                ' and the SqlHelper registration both depend on the connections it opens.
                ec.StartConnectionsAndTransactions()

                ' Reflection reads every public property of ec. When all of them are Nothing, no
                ' connection was opened, and the method leaves quietly with no commit, no base
                ' call and no splash form. All() also returns True for a type with no public
                ' properties.
                If ec.GetType.GetProperties().All(Function(p) p.GetValue(ec) Is Nothing) Then
                    Exit Function
                Else
                    ' From here on SqlHelper.CHKConnections holds ec. The catch block tests this
                    ' shared value to decide whether to roll back.
                    SqlHelper.CHKConnections = ec
                End If

                ' First pass of the eClient RegimenFiscalReceptor layout change. It runs before
                ' the base class verifies books. Its SQL only acts when the old row exists, so the
                ' second pass near the end is harmless when nothing needs changing.
                FixCFDIv40()

                ' Base class work runs before the wait form is shown, so it gets no progress text
                ' from this method.
                MyBase.ExecuteAssemblyBookStructure()

                ' A throwaway Form is passed as the splash owner. The Finally block closes the
                ' splash only when it is visible, which also covers runs that fail before this
                ' line.
                SplashScreenManager.ShowForm(New Form, GetType(LORVAVEX.MINETRA.CoreFoundation.WaitForm1), True, True, False)
                SplashScreenManager.Default.SetWaitFormDescription("Facturak: Verificando estructuras...")


                VerifyDataBase()

                ' Table alterations for certificates, report fields, print templates, addendas, QR
                ' codes, received-document folios and product help fields come before the
                ' default-data steps below.
                Dim bal1 As New CLS_CertificadoBAL
                bal1.AlterTableCertificateTable()


                Dim bal2 As New CLS_TipoComprobanteBAL
                bal2.AlterTableFieldReport()

                Dim bal3 As New CLS_PrintTemplateBAL
                bal3.AlterTableFieldTemplate()


                Dim bal4 As New CLS_AddendaBAL
                bal4.AlterTableFieldAddenda()

                CLS_QRCodeBAL.AlterTableFieldQRCode()

                Dim bal5 As New CLS_ReceivedComprobanteDAO
                bal5.AlterTableFieldFolioNumber()

                ' Call allows a method to be invoked directly on a New expression without naming a
                ' variable. The same pattern appears at several later steps.
                Call (New CLS_ProductBAL).VerifyHelpinFields()

                Dim bal6 As New CLS_TipoFactorProducto_BAL
                ' Only the side effects are kept. The book structure this returns is discarded
                ' here, although GetDefaultBookStruct also adds one for the same type.
                bal6.GetBookStructure(_AssemblyName)


                ' Country, state and currency catalogs are seeded before the CFD types, clients,
                ' products and PAC configuration defaults that follow.
                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.Country.VerifyCountryData()
                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.State.VerifyStateData()
                CLS_Currency.VerifyData()

                CLS_AddendaTypeBAL.VerifyData()
                ' bal2 is reused later for help fields, the type import and the type help book, so
                ' one instance serves all those calls.
                bal2.VerifyDefaultCFDTypes()

                CLS_MailTemplateBAL.VerifyDefaultTemplatesCfg()

                Dim bal7 As New CLS_TipoOperacionBAL
                bal7.VerifyDefaultCFDTypes()

                CLS_ClienteBAL.VerifyDefaultClients()

                Call (New CLS_ProductCategoryBAL).VerifyDefaultCategories()

                CLS_ProductoBAL.VerifyDefaultProduct()

                CLS_ConfiguracionPacBAL.DefaultValue()

                Dim bal8 As New CLS_CFDIZonaHorariaBAL
                bal8.InsertarRegistrosDefault()


                ' Help fields for comprobante types are checked before the default types are
                ' imported on the next call.
                bal2.VerifyHelpInFields()

                'Importar los tipos de comprobante default
                bal2.ImportTypeCFD()

                Dim bal9 As New CLS_TipoRelacionBAL
                bal9.VerifyDefault()


                Dim bal10 As New CLS_SucursalBAL
                bal10.VerifyCompanyHelpInFieldSucursal()

                bal4.VerifyClientHelpInFieldAddenda()
                bal4.VerifyHelpInFieldAddendaType()


                Dim bal11 As New CLS_DeliveryBAL
                bal11.VerifyClientHelpInFieldDelivery()

                ' Fills the notary, federal-entity and property help books and then wires the
                ' fields that use them. See PerformNotariosHelps.
                PerformNotariosHelps()

                bal10.AyudaZonaHoraria()

                Dim bal12 As New CLS_EstatusCobranzaBAL
                bal12.InstallDefaultValues()

                Dim bal13 As New CLS_AlmacenaBAL
                bal13.AyudaAlmacen()

                'Verificar si existe la información del módulo de integrador
                Dim info As CLS_IntegradorConfigInfo = (New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client).GetOrCreateDefaultIntegrador
                bal13.ImportAlmacen()
                bal13.GetOrCreateDefaultSubset()

                ' ApplicationPath is set to the host's startup folder before the integrador
                ' buttons are added.
                Dim clienteBAL As New CLS_ClienteBAL With {
                        .ApplicationPath = System.Windows.Forms.Application.StartupPath
                    }

                clienteBAL.AddInvoicesByClientButtonToIntegrador(info.Id)
                clienteBAL.VerifyValidaCtaContable()

                Dim bal14 As New CLS_BasicReportsBAL

                bal14.VerifyGetCFDIProcedure()
                bal14.VerifyGetCFDIRecibidoProcedure()

                ' One of only two progress texts this method sets. After this the wait form keeps
                ' this text until it closes.
                SplashScreenManager.Default.SetWaitFormDescription("Verificando los reportes básicos...")

                'Crear los reportes básicos
                CLS_BasicReportsBAL.CreateFacturakReports()

                ' The by-product invoices button is added only after the basic reports exist,
                ' while the by-client button was added before them.
                clienteBAL.AddInvoicesProdByClientButtonToIntegrador(info.Id)


                Dim bal15 As New CLS_QRCodeBAL
                bal15.VerifyQRCodeProcedure()


                Dim bal16 As New CLS_ReceivedComprobanteBAL
                bal16.VerifyReceivedCFDRows(False)
                bal16.VerifySeriePAG()

                Dim bal17 As New CLS_RetencionesBAL
                bal17.AlterREtencionesTable()
                ' The view name "RetencionGeneradaView" must match the subset lookup below and the
                ' one in VerifyFacturakMenu. All three use the same literal.
                bal17.GetOrCreateView("RetencionGeneradaView")


                ' Seeds the retention catalogs (tax, dividend, retention and taxpayer types,
                ' states and countries) in one block through InsertarRegistrosDefault.
                Dim balTipoImpuesto As New CLS_TipoImpuesto_BAL
                balTipoImpuesto.InsertarRegistrosDefault()

                Dim balTipoDividendo As New CLS_TipoDividendo_BAL
                balTipoDividendo.InsertarRegistrosDefault()
                Dim balTipoRetencion As New CLS_TipoRetencion_BAL
                balTipoRetencion.InsertarRegistrosDefault()
                Dim balTipoContribuyente As New CLS_TipoContribuyente_BAL
                balTipoContribuyente.InsertarRegistrosDefault()
                Dim balEstado As New CLS_Estado_BAL
                balEstado.InsertarRegistrosDefault()
                Dim balPais As New CLS_Pais_BAL
                balPais.InsertarRegistrosDefault()

                Dim bal18 As New CLS_TIpoPago_BAL
                bal18.VerifyDefaults()

                Dim bal19 As New CLS_CuentaPagoBAL
                bal19.GetDefaultData()

                Dim bal20 As New CLS_TipoNacionalidad_BAL
                bal20.VerifyDefaults()

                Dim bal21 As New CLS_RecepcionPagosBAL
                ' Report subconsultas for payment receipts are prepared before the payment subset
                ' is fetched or created and its buttons are attached.
                bal21.RepSubConPagos()
                bal21.GetReportePAGRec() 'invocado el 07042020

                bal21.RepSubFacPagos()

                Dim subset As New CLS_SubSet
                ' Both button calls depend on SinfactSubsetInfo.Id. A Nothing subset throws here
                ' and rolls back the run.
                Dim SinfactSubsetInfo As CLS_SubsetInfo = bal21.GetOrCreateSubset()
                bal21.AddBotonesVisualesToSubset(SinfactSubsetInfo.Id)

                Call bal21.AddBotonesVisualesToSubset2(SinfactSubsetInfo.Id)

                ' Looks up or creates the subset over the retention view made above, then attaches
                ' the report button to it.
                Dim subsetInfo As CLS_SubsetInfo = bal17.GetOrCreateSubset("RetencionGeneradaView")
                bal17.AddVisualizarRPTRetnecionButtonToSubset(subsetInfo.Id)

                bal17.VerifyHelpInFields()

                Dim bal22 As New CLS_Retencion_ImpRetenidosBAL
                bal22.VerifyHelpInFields()

                Dim bal23 As New CLS_DividendosBAL
                bal23.VerifyHelpInFields()

                Dim bal24 As New CLS_PagosaExtranjerosBAL
                bal24.VerifyHelpInFields()

                Dim bal25 As New CLS_PremiosBAL
                bal25.VerifyHelpInFields()


                bal2.GetOrCreateTipoComprobanteHelp()

                Dim bal26 As New ImpuestosyTipos
                bal26.FillHelpBook()

                Dim bal27 = New CLS_ImpuestosTercerosBAL
                bal27.VerifyHelpInFieldTipo()


                ' A second integrador, obtained from the retentions BAL, receives the
                ' emit-retention button. It is separate from the client integrador in info.
                Dim h_info As CLS_IntegradorConfigInfo = bal17.GetOrCreateDefaultIntegrador

                bal17.AddEmitirRetnecionButtonToIntegrador(h_info.Id)
                bal17.SaveReportRetencion()

                ' The menu must be created before the ribbon. VerifyFacturakRibbon looks up option
                ' texts in the menu table and skips any it cannot find.
                VerifyFacturakMenu()
                VerifyFacturakRibbon()

                ' Failures here are only written to the console, so a missing installer never
                ' stops the setup.
                InstallOpenSSLLibrary()

                Dim estuderBAL As New CLS_ClientConfiguration
                estuderBAL.InstallBackgroundImage(FacturakDefaultImageFile)
                ' Relies on the "Verificar Folios" option that VerifyFacturakMenu ensures. Without
                ' it, SetInitialOption leaves the client configuration unchanged.
                Call SetInitialOption()

                'Verificar los permisos default del sistema
                Dim permissionBAL As New CLS_PermissionBAL
                ' Default permissions are verified after the menu exists.
                permissionBAL.VerifyFacturakPermissions()

                Dim bal28 = New CLS_GenericSQLInterfaseDAO
                bal28.VerifyInterfaseFields()

                CLS_InvoiceControlBAL.CreateInvoiceControlTable()

                'Cola de archivos de la interfase (WelvoNia)
                CLS_InterfaseDAO.CreateFilesProcessedTable()

                Dim bal29 As New CLS_SpecificScriptsDAO
                ' Final script updates run late, after the books, menus and permissions above are
                ' in place.
                bal29.ExecuteFinalScriptUpdate()
                bal29.ExecuteFinalScriptUpdateMenu()

                Dim bal30 As New CLS_ProductoBAL
                bal30.cxcCampo_CveCtaContable()

                ' The shared counterpart on the default Client book runs right after the instance
                ' call on the product BAL.
                LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client.cxcCampo_CveCtaContable()

                Dim bal31 As New CLS_OperacionBAL
                bal31.cxcCampo_StatusSemaforo()

                Dim bal32 As New CLS_FoliosControlBAL
                bal32.SetFoliosControl()

                ' Runs after VerifyFacturakMenu, so the client integrador it may link to already
                ' exists.
                UpdateOldVersionSteps()


                Dim bal33 As New CLS_RecepcionPagosBAL
                bal33.GetOrCreateDefaultFormatPrint()

                'Obtener la configuración general del módulo
                gGeneralConfig = (New CLS_GeneralConfigBAL).LoadGeneralConfiguracion

                ' The version update runs only for a loaded configuration with a positive Id. Any
                ' CFDVersion other than CFDI33 or CFDI40 falls through with no book changes.
                If Not gGeneralConfig Is Nothing AndAlso gGeneralConfig.Id > 0 Then
                    Select Case gGeneralConfig.CFDVersion
                        Case CLS_GeneralConfigInfo.eCFDVersion.CFDI33
                            Dim bal34 As New CLS_CFDIMaster
                            ' A new Form is passed as the owner argument. The CFDI 3.3 path
                            ' updates the general, client and product books separately.
                            bal34.ActualizarBooksCFDI33(New Form)
                            bal34.ActualizarBookClientesCfdi333()
                            bal34.ActualizarBookProductosCfdi333()
                            bal30.DeleteUnnecessaryFieldsFromTable()
                            bal30.DeleteUnnecessaryFieldsFromTemplate()
                        Case CLS_GeneralConfigInfo.eCFDVersion.CFDI40
                            Dim bal34 As New CLS_CFDIMaster40
                            ' The CFDI 4.0 path updates all book structures in one call. Both
                            ' version paths then drop the same unneeded product fields and
                            ' template entries.
                            bal34.UpdateBookStructures(New Form)
                            bal30.DeleteUnnecessaryFieldsFromTable()
                            bal30.DeleteUnnecessaryFieldsFromTemplate()
                    End Select
                End If

                Dim bal35 As New CLS_SerieBAL
                bal35.UpdateGeneraISHFieldFromTable()
                bal35.DeleteUnnecessaryFieldsFromTemplate()
                VerifyMailTemplates()


                ' Same sequence as the payment-receipt block above, but for the Almacen Drogas
                ' variants of the reports and subset.
                Dim bal36 As New CLS_RecepcionPagosBAL
                bal36.RepSubConPagosAlmacenDrogas()
                bal36.RepSubConFACPAG_AlmacenDrogas()
                Dim subsetInfoAlmacenDrogas As CLS_SubsetInfo = bal36.GetOrCreateSubsetAlmacenDrogas()
                bal36.AddBotonesVisualesToSubset(subsetInfoAlmacenDrogas.Id)
                Call bal36.AddBotonesVisualesToSubset2(subsetInfoAlmacenDrogas.Id)

                Dim bal37 As New CLS_FacturasCancelacion_BAL

                bal37.UpdateFields()

                CLS_CancelacionCFDI.VerifySeriesCancelacionEmitidas()

                bal37.CreateStoredProcedureCancelacionesPendientes()
                CLS_FacturasCancelacion_BAL.GetOrCreateReportCancelacionesPendientes()

                Dim bal38 As New CLS_CFDIMaster40

                Dim bal39 As New CLS_CFDIMotivoCancelacionBAL
                ' The cancellation-reason catalog is read through its BAL and stored by name
                ' through the CFDI 4.0 master.
                bal38.SaveCatalogo("MotivoCancelacion", bal39.GetData)

                Dim bal40 As New CLS_GeneralConfigBAL

                bal40.UpdateConfigIdIntegradorColumn()

                ' Client and product fields are updated just before the second
                ' RegimenFiscalReceptor pass. Any layout these updates bring back is then handled
                ' once more.
                Call (New CLS_ClienteBAL).UpdateFieldsClient()
                Call (New CLS_ProductoBAL).UpdateFieldsProduct()

                ' Second pass of the same conditional SQL. It acts only if a RegimenFiscalReceptor
                ' row exists again for the active eClient book.
                FixCFDIv40()

                ' Commit happens only when every step succeeded. Exit Function still runs the
                ' Finally block that closes the splash.
                ec.CloseWithCommit()

                Exit Function

            Catch ex As Exception
                If SqlHelper.CHKConnections IsNot Nothing Then ec.CloseWithRollBack()
                ' For example, an error "Timeout" becomes
                ' "CLS_eFacturacion.ExecuteAssemblyBookStructure: Timeout". The new exception
                ' carries only this text, not the caught exception's type or stack trace.
                Dim msg As String = String.Format("CLS_eFacturacion.ExecuteAssemblyBookStructure: {0}", ex.Message)
                Console.WriteLine(msg)

                Throw New Exception(msg)
            Finally
                ' SplashScreenManager.Default is Nothing when no splash was ever shown, so it is
                ' tested before IsSplashFormVisible.
                If SplashScreenManager.Default IsNot Nothing AndAlso SplashScreenManager.Default.IsSplashFormVisible Then
                    SplashScreenManager.CloseForm()
                End If
            End Try


        End Function

        Public Overrides Function GetAssemblyDescription() As String
            Return _AssemblyDescription
        End Function

        Public Overrides Function GetAssemblyName() As String
            Return _AssemblyName
        End Function

        Public Overrides Function GetAssemblyIcon() As System.Drawing.Image
            ' The icon comes from the project's embedded resources, not from a file.
            Return My.Resources.facturak_02
        End Function

        Public Overrides Function GetAssemblyUrl() As String
            Return "http://www.invoicing-suite.example"
        End Function

        ''' <summary>
        ''' Each entry is built fresh by its BAL, and the list order is the order VerifyStruct
        ''' processes them. There is no duplicate check, so a type added twice gives two entries.
        ''' Any error is rethrown with the prefix "eFacturak.GetDefaultBookStruct:".
        ''' </summary>
        Public Overrides Function GetDefaultBookStruct() As List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure)


            Try

                Dim list As New List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure)

                Dim bal0 As New CLS_EmailRulerBAL
                list.Add(bal0.GetBookStructure(_AssemblyName))

                Dim bal00 As New CLS_AlmacenaBAL
                list.Add(bal00.GetAlmacenInfoBookStructure(_AssemblyName))

                Dim bal1 As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
                list.Add(bal1.GetCompanyInfoBookStructure(_AssemblyName))

                Dim bal5 As New CLS_TipoComprobanteBAL
                ' These two calls take no assembly name, unlike most others in this list.
                list.Add(bal5.GetTipoOperacionBookStructure)

                Dim bal51 As New CLS_TipoOperacionBAL
                list.Add(bal51.GetTipoOperacionBookStructure)

                Dim bal2 As New CLS_SucursalBAL
                list.Add(bal2.GetSucursalesBookStructure(_AssemblyName))

                Dim bal3 As New CLS_CertificadoBAL
                list.Add(bal3.GetCertificateBookStructure(_AssemblyName))

                Dim bal4 As New CLS_SerieBAL
                list.Add(bal4.GetSeriesBookStructure(_AssemblyName))
                Dim bal9 As New CLS_MailTemplateBAL
                list.Add(bal9.GetEmailBookStructure(_AssemblyName))

                Dim bal90 As New CLS_CatalogosBAL
                ' One catalog BAL gives both the payment-form and payment-method structures.
                list.Add(bal90.GetFormaPagoBookStructure())
                list.Add(bal90.GetMetodoPagoBookStructure())

                Dim bal10 As New CLS_PrintTemplateBAL
                list.Add(bal10.GetPrintTemplatesBookStructure(_AssemblyName))

                Dim bal11 As New CLS_PrintRuleBAL
                list.Add(bal11.GetPrintRulesBookStructure(_AssemblyName))

                Dim bal12 As New CLS_ConfiguracionBAL
                list.Add(bal12.GetBookStructure(_AssemblyName))

                Dim bal13 As New CLS_GeneralConfigBAL
                list.Add(bal13.GetBookStructure(_AssemblyName))

                Dim bal14 As New CLS_AddendaTypeBAL
                list.Add(bal14.GetBookStructure(_AssemblyName))

                Dim bal15 As New CLS_AddendaBAL
                list.Add(bal15.GetBookStructure(_AssemblyName))

                Dim bal16 As New CLS_DeliveryBAL
                list.Add(bal16.GetBookStructure(_AssemblyName))

                Dim bal17 As New CLS_QRCodeBAL
                list.Add(bal17.GetBookStructure(_AssemblyName))

                Dim bal18 As New CLS_InfoSATBAL()

                Dim bal19 As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.Country
                list.Add(bal19.GetBookStructure(_AssemblyName))

                Dim bal20 As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.State
                list.Add(bal20.GetBookStructure(_AssemblyName))

                Dim bal21 As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_Currency
                list.Add(bal21.GetBookStructure(_AssemblyName))

                Dim bal22 As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.Sucursal
                list.Add(bal22.GetSucursalBookStructure(_AssemblyName))

                Dim bal23 As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client
                list.Add(bal23.GetClientsBookStructure(_AssemblyName))

                Dim bal24 As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.EndUser
                list.Add(bal24.GetEndUserBookStructure(_AssemblyName))

                Dim bal25 As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductCategoryBAL
                list.Add(bal25.GetBookStructure(_AssemblyName))


                Dim bal26 As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL
                list.Add(bal26.GetBookStructure(_AssemblyName))

                Dim bal27 As New CLS_TipoImpuesto_BAL
                list.Add(bal27.GetBookStructure(_AssemblyName))

                Dim bal28 As New CLS_TipoDividendo_BAL
                list.Add(bal28.GetBookStructure(_AssemblyName))

                Dim bal29 As New CLS_TipoRetencion_BAL
                list.Add(bal29.GetBookStructure(_AssemblyName))

                Dim bal30 As New CLS_TipoContribuyente_BAL
                list.Add(bal30.GetBookStructure(_AssemblyName))

                Dim bal31 As New CLS_Estado_BAL
                list.Add(bal31.GetBookStructure(_AssemblyName))

                Dim bal32 As New CLS_Pais_BAL
                list.Add(bal32.GetBookStructure(_AssemblyName))

                Dim bal33 As New CLS_RetencionesBAL
                list.Add(bal33.GetBookStructure(_AssemblyName))

                Dim bal333 As New CLS_Retencion_ImpRetenidosBAL
                list.Add(bal333.GetBookStructure(_AssemblyName))

                Dim bal34 As New CLS_ArrendamientoenFideicomisoBAL
                list.Add(bal34.GetBookStructure(_AssemblyName))

                Dim bal35 As New CLS_DividendosBAL
                list.Add(bal35.GetBookStructure(_AssemblyName))

                Dim bal36 As New CLS_EnajenaciondeAccionesBAL
                list.Add(bal36.GetBookStructure(_AssemblyName))

                Dim bal37 As New CLS_FideicomisoNoEmpresarialBAL
                list.Add(bal37.GetBookStructure(_AssemblyName))

                Dim bal38 As New CLS_InteresesBAL
                list.Add(bal38.GetBookStructure(_AssemblyName))

                Dim bal39 As New CLS_InteresesHipotecariosBAL
                list.Add(bal39.GetBookStructure(_AssemblyName))

                Dim bal40 As New CLS_OperacionesConDerivadosBAL
                list.Add(bal40.GetBookStructure(_AssemblyName))

                Dim bal41 As New CLS_PagosaExtranjerosBAL
                list.Add(bal41.GetBookStructure(_AssemblyName))

                Dim bal42 As New CLS_PlanesDeRetiroBAL
                list.Add(bal42.GetBookStructure(_AssemblyName))

                Dim bal43 As New CLS_PremiosBAL
                list.Add(bal43.GetBookStructure(_AssemblyName))

                Dim bal44 As New CLS_SectorFinacieroBAL
                list.Add(bal44.GetBookStructure(_AssemblyName))

                Dim bal45 As New CLS_TIpoPago_BAL
                list.Add(bal45.GetBookStructure(_AssemblyName))

                Dim bal46 As New CLS_TipoNacionalidad_BAL
                list.Add(bal46.GetBookStructure(_AssemblyName))

                Dim bal47 As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL
                list.Add(bal47.GetBookStructure(_AssemblyName))

                ' A second supplier BAL instance supplies the supplier-users book, separate from
                ' the supplier book above.
                Dim bal48 As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL
                list.Add(bal48.GetBookStructureSupplierUsers(_AssemblyName))

                Dim bal481 As New CLS_InterfaseBetaConfigBAL
                list.Add(bal481.GetBookStructure(_AssemblyName))

                Dim bal4811 As New CLS_RequestTemplateBAL
                list.Add(bal4811.GetBookStructure(_AssemblyName))

                Dim bal49 As New CLS_EstatusCobranzaBAL
                list.Add(bal49.GetEstatusCobranzaBookStructure(_AssemblyName))

                Dim bal50 As New CLS_DatosAdquirientesBAL()
                list.Add(bal50.GetBookStructure(_AssemblyName))

                Dim balEnajenantes As New CLS_DatosEnajenantesBAL()
                list.Add(balEnajenantes.GetBookStructure(_AssemblyName))

                Dim bal52 As New CLS_DatosNotarioBAL()
                list.Add(bal52.GetBookStructure(_AssemblyName))

                Dim bal53 As New CLS_DatosOperacionBAL()
                list.Add(bal53.GetBookStructure(_AssemblyName))

                Dim bal54 As New CLS_DescInmueblesBAL()
                list.Add(bal54.GetBookStructure(_AssemblyName))

                Dim Notario As New NotariosPaises
                list.Add(Notario.GetBookStructure(_AssemblyName))

                Dim entidades As New EntidadesFederativas
                list.Add(entidades.GetBookStructure(_AssemblyName))

                Dim tipo As New TipoInmuebleEnajenante
                list.Add(tipo.GetBookStructure(_AssemblyName))

                Dim enajenantes As New EnajenanteYAdquirientes
                list.Add(enajenantes.GetBookStructure(_AssemblyName))

                Dim bal55 As New CLS_VehiculosUsadosBAL

                list.Add(bal55.GetBookStructure(_AssemblyName))

                Dim bal56 As New CLS_VentaVehiculosBAL

                list.Add(bal56.GetBookStructure(_AssemblyName))

                ' Shared method, called on the type without an instance.
                list.Add(CLS_ConfiguracionPacBAL.GetBookStructure(_AssemblyName))

                Dim bal57 As New CLS_RetencionesBAL

                list.Add(bal57.GetBookStructure(_AssemblyName))

                Dim bal58 As New CLS_ServiciosParcialesBAL

                list.Add(bal58.GetBookStructure(_AssemblyName))

                Dim bal59 As New CLS_INEBAL

                list.Add(bal59.GetBookStructure(_AssemblyName))

                Dim bal60 As New CLS_EntidadBAL

                list.Add(bal60.GetBookStructure(_AssemblyName))

                Dim bal61 As New CLS_ContabilidadBAL

                list.Add(bal61.GetBookStructure(_AssemblyName))

                Dim bal62 As New CLS_UserSerieBAL

                list.Add(bal62.GetBookStructure(_AssemblyName))

                Dim bal63 As New CLS_UserSucursalBAL

                list.Add(bal63.GetBookStructure(_AssemblyName))

                Dim bal64 As New CLS_ListanegraBAL

                list.Add(bal64.GetBookStructure(_AssemblyName))

                Dim bal65 As New CLS_BitacoraWelvoNiaBAL

                list.Add(bal65.GetBookStructure(_AssemblyName))

                Dim bal66 As New CLS_RecepcionPagosBAL

                ' One payment-receipt BAL gives six structures through its numbered
                ' GetBookStructure variants, added in order.
                list.Add(bal66.GetBookStructure(_AssemblyName))
                list.Add(bal66.GetBookStructure2(_AssemblyName))
                list.Add(bal66.GetBookStructure3(_AssemblyName))
                list.Add(bal66.GetBookStructure4(_AssemblyName))
                list.Add(bal66.GetBookStructure5(_AssemblyName))
                list.Add(bal66.GetBookStructure6(_AssemblyName))

                ' The type is written with its full namespace to pick the Facturak CoreFoundation
                ' CLS_CuentaPagoBAL explicitly.
                Dim bal67 As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak.CLS_CuentaPagoBAL

                list.Add(bal67.GetBookStructure(_AssemblyName))

                Dim bal68 As New CLS_FoliosControlBAL

                list.Add(bal68.GetBookStructure(_AssemblyName))

                Dim bal69 As New CLS_FoliosConsumidos_BAL

                list.Add(bal69.GetBookStructure(_AssemblyName))

                Dim bal70 As New CLS_TipoRelacionBAL

                list.Add(bal70.GetBookStructure(_AssemblyName))

                Dim bal71 As New CLS_DocumentoRelacionBAL

                list.Add(bal71.GetBookStructure(_AssemblyName))

                Dim bal72 As New CLS_CFDIMotivoCancelacionBAL

                list.Add(bal72.GetBookStructure(_AssemblyName))

                Dim bal73 As New CLS_FacturasCancelacion_BAL

                list.Add(bal73.GetBookStructure(_AssemblyName))
                '------------------------------------------------------------------------------------------
                'NUEVAS ESTRUCTURAS PARA CFDI 4.0

                Dim bal74 As New CLS_PorCuentadeTercerosBAL()
                list.Add(bal74.GetBookStructure(_AssemblyName))

                Dim bal75 As New CLS_ImpuestosTercerosBAL()
                list.Add(bal75.GetBookStructure(_AssemblyName))

                Dim bal76 As New CLS_PartesTercerosBAL()
                list.Add(bal76.GetBookStructure(_AssemblyName))

                Dim bal77 As New CLS_AduanaTercerosBAL()
                list.Add(bal77.GetBookStructure(_AssemblyName))

                Dim balImpuestosTipos = New ImpuestosyTipos
                list.Add(balImpuestosTipos.GetBookStructure(_AssemblyName))

                Dim bal78 As New CLS_LeyendasFiscalesBAL()
                list.Add(bal78.GetBookStructure(_AssemblyName))

                Dim bal79 As New CLS_CFDIZonaHorariaBAL()
                list.Add(bal79.GetBookStructure(_AssemblyName))

                Dim bal80 As New CLS_CFDIPeriodicidadBAL()
                list.Add(bal80.GetBookStructure(_AssemblyName))

                Dim bal81 As New CLS_CDFIMesesBAL()
                list.Add(bal81.GetBookStructure(_AssemblyName))

                Dim bal82 As New CLS_CFDIExportacionBAL()
                list.Add(bal82.GetBookStructure(_AssemblyName))

                Dim bal83 As New CLS_CfdiRetenidosRelacionadosBAL
                list.Add(bal83.GetBookStructure(_AssemblyName))

                Dim bal84 As New CLS_FieldsImport_BAL("")
                list.Add(bal84.GetBookStructure(_AssemblyName))


                'TIPO FACTOR PRODUCTO.
                Dim bal85 As New CLS_TipoFactorProducto_BAL
                list.Add(bal85.GetBookStructure(_AssemblyName))


                ' CARGAS IMPUESTOS LOCALES 01112022

                Dim bal86 As New CLS_RetencionesLocalesBAL
                list.Add(bal86.GetBookStructure(_AssemblyName))

                Dim bal87 As New CLS_ImpuestosLocalesBAL
                list.Add(bal87.GetBookStructure(_AssemblyName))

                Dim bal88 As New CLS_TrasladosLocalesBAL
                list.Add(bal88.GetBookStructure(_AssemblyName))


                Return list

            Catch ex As Exception
                Dim msg As String = String.Format("eFacturak.GetDefaultBookStruct: {0}", ex.Message)
                Console.WriteLine(msg)

                Throw New Exception(msg)
            End Try

        End Function

        Public Function UpdateOldVersionSteps() As Boolean
            'Corregir la version de estuder

            Dim estuderInfoBAL As New CLS_ProductInfo
            Dim v As String = estuderInfoBAL.GetEntityObject().EstuderVersion

            Dim ver As Version = Nothing
            If Version.TryParse(v, ver) AndAlso ver <= New Version("3.6.6.3") Then
                'Cambiar el menu original de eFactura por la forma original de Clientes
                Dim menu As New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_MENU_FILE
                ' The entry is matched by executable and parameter string together. Both must
                ' match the values the menu was given.
                Dim info = New LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_MenuOptionInfo With {
                    .FileFullPath = mDefaultFacturakExe,
                    .Parameters = "&USR &PASS BA"
                }

                Dim res = menu.FindBy(info, False)

                If Not res Is Nothing AndAlso res.Count > 0 Then
                    ' Only the first match is rewritten. Any other entries with the same path and
                    ' parameters stay as they are.
                    info = res(0)

                    'Buscar la información de integrador de clientes
                    Dim optionId = (New CLS_OptionType).GetId("INTEGRADOR")

                    Dim h_info = (New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client).GetOrCreateDefaultIntegrador

                    ' The path is cleared and the integrador id is written into both
                    ' LongDescription and Parameters, so the entry opens the client integrador
                    ' instead of the executable.
                    info.FileFullPath = ""
                    info.ShortDescription = "Clientes"
                    info.ItemType = optionId
                    info.LongDescription = h_info.Id
                    info.Parameters = h_info.Id

                    menu.Save(info)


                End If

            End If

            Return True
        End Function

        ''' <summary>
        ''' Builds a four-field book, "eFact_Bitacora", with date, time, origin and message fields.
        ''' All four are in section E on row Y=10 at X positions 50, 80, 110 and 140. The global
        ''' gUsuario must be set, because its Login is read for LastUser.
        ''' </summary>
        Private Function GetBitacoraBookStructure() As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure

            Try
                Dim infoBook As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                infoBook.ActualFolio = 1
                infoBook.InitialFolio = 1
                infoBook.LastUser = LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Login
                infoBook.Name = "eFact_Bitacora"
                infoBook.Description = "Bitacora"
                infoBook.Status = CLS_BookInfo.eStatus.Activo

                Dim CollectionFields As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection()
                Dim Fields As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()

                ' The first field sets no Width, unlike the three that follow.
                Fields.Coord_X = 50
                Fields.Coord_Y = 10
                Fields.Description = "Fecha"
                Fields.FieldName = "fecha"
                Fields.FieldType = "FECHA"
                Fields.isMandatory = False
                Fields.Length = 50
                Fields.Letter = ""
                Fields.Read_Only = False
                Fields.SectionType = "E"c
                Fields.TabIndex = 0
                CollectionFields.Add(Fields)

                ' A new Fields instance is created before each field is filled and added.
                Fields = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                Fields.Coord_X = 80
                Fields.Coord_Y = 10
                Fields.Description = "Hora"
                Fields.FieldName = "hora"
                Fields.FieldType = "TEXTO"
                Fields.isMandatory = False
                Fields.Length = 50
                Fields.Letter = ""
                Fields.Read_Only = False
                Fields.SectionType = "E"c
                Fields.TabIndex = 0
                Fields.Width = 112
                CollectionFields.Add(Fields)

                Fields = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                Fields.Coord_X = 110
                Fields.Coord_Y = 10
                Fields.Description = "Origen"
                Fields.FieldName = "origen"
                Fields.FieldType = "TEXTO"
                ' Origin and message are the only mandatory fields, each up to 250 characters.
                Fields.isMandatory = True
                Fields.Length = 250
                Fields.Letter = ""
                Fields.Read_Only = False
                Fields.SectionType = "E"c
                Fields.TabIndex = 0
                Fields.Width = 500
                CollectionFields.Add(Fields)

                Fields = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                Fields.Coord_X = 140
                Fields.Coord_Y = 10
                Fields.Description = "Mensaje"
                Fields.FieldName = "mensaje"
                Fields.FieldType = "TEXTO"
                Fields.isMandatory = True
                Fields.Length = 250
                Fields.Letter = ""
                Fields.Read_Only = False
                Fields.SectionType = "E"c
                Fields.TabIndex = 0
                Fields.Width = 500
                CollectionFields.Add(Fields)

                Dim Template As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template
                ' The template carries the book name as its description.
                Template.Description = infoBook.Name
                Template.Fields = CollectionFields

                Return New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(_AssemblyName, infoBook, "Bitacora de eventos/errores en el sistema eFacturacion", Template)

            Catch ex As Exception
                Dim msg As String = String.Format("CLS_eFacturacion.GetBitacoraBookStructure: {0}", ex.Message)
                Console.WriteLine(msg)

                Throw New Exception(msg)
            End Try


        End Function

        'Proceso que da de alta un menú
        Private Sub VerifyFacturakMenu()

            Try

                ' The root is searched by program code with ParentId 0. The whole tree below is
                ' built only when no root exists, so an installed module never gets new options
                ' from that block. Only "Verificar Folios" is checked on every run.
                Dim fInfo As New CLS_MenuInfo With {
                    .ProgramCode = _AssemblyName,
                    .ParentId = 0
                }

                Dim menu As New CLS_MENU

                Dim list = menu.FindBy(fInfo)

                Dim ProcesosId As Integer = 0


                If list Is Nothing OrElse list.Count = 0 Then
                    Dim idFile As Integer
                    ' CreateMenuItem returns the new item's id, which becomes the parent for the
                    ' next level of folders.
                    idFile = menu.CreateMenuItem(0, _AssemblyName, , _AssemblyName)
                    Dim book As New CLS_Book
                    Dim reportBAL As New CLS_ReportBAL
                    Dim integradorConfigBAL As New CLS_IntegradorConfigBAL
                    Dim bal4 As New CLS_RetencionesBAL
                    Dim pagosBAL As New CLS_RecepcionPagosBAL

                    ' Both subsets are created or fetched first, because their Ids are embedded in
                    ' the "Retenciones Emitidas" and "Pagos Emitidos" options.
                    Dim SubsetInfoRet = bal4.GetOrCreateSubset("RetencionGeneradaView")
                    Dim SubsetInfoSinfact = pagosBAL.GetOrCreateSubset() 'Consulta el subset si se encuentra en la configuración

                    Dim SubSet As New CLS_SubSet
                    ' Layout under the root: Configuración (Inicializa Sistema, Básica, Avanzada),
                    ' Operacion (Diaria, Mensual), Reportes, Procesos, and Manuales y Videos.
                    Dim idFolder = menu.CreateMenuItem(idFile, "Configuración", , _AssemblyName)
                    Dim idFolder0 = menu.CreateMenuItem(idFolder, "Inicializa Sistema", , _AssemblyName)
                    menu.CreateMenuOption(idFolder0, "Asistente de configuración inicial", , "EXE", $"{mDefaultFacturakExe}", "&USR &PASS AAL", , "http://www.screencast.com/users/minetra/folders/Facturak/media/5bf63980-afaa-429d-8c81-6c4bdc14dc5e", _AssemblyName)
                    menu.CreateMenuOption(idFolder0, "Video Introducción a Facturak", , "WEB", "http://www.screencast.com/t/XFd2fGThbOqx", "", , "http://www.screencast.com/users/minetra/folders/Facturak/media/d311dbc7-605d-4b4e-bfbc-f81af8030093", GetAssemblyName())
                    menu.CreateMenuOption(idFolder0, "Configuracion General", , "EXE", $"{mDefaultFacturakExe}", "&USR &PASS AAK", , "http://www.screencast.com/users/minetra/folders/Facturak/media/7a65afc1-a21d-430d-8d18-092c9af938be", _AssemblyName)
                    menu.CreateMenuOption(idFolder0, "Datos de la Empresa", , "EXE", $"{mDefaultFacturakExe}", "&USR &PASS AA", , "http://www.screencast.com/users/minetra/folders/Facturak/media/2bc25db8-911c-4f6b-b23f-bad5fb636636", _AssemblyName)
                    menu.CreateMenuOption(idFolder0, "Sucursales", , "EXE", $"{mDefaultFacturakExe}", "&USR &PASS AC", , "http://www.screencast.com/users/minetra/folders/Facturak/media/06cdc78f-d495-408b-9336-74f929b849fb", _AssemblyName)
                    menu.CreateMenuOption(idFolder0, "Certificados", , "EXE", $"{mDefaultFacturakExe}", "&USR &PASS AD", , "http://www.screencast.com/users/minetra/folders/Facturak/media/fd714afa-1609-48d9-9a2d-44d20f1f1e7b", _AssemblyName)
                    menu.CreateMenuOption(idFolder0, "Series/Folios", , "EXE", $"{mDefaultFacturakExe}", "&USR &PASS AE", , "http://www.screencast.com/users/minetra/folders/Facturak/media/1427778d-c70b-4023-8745-8038bc9fc8e3", _AssemblyName)
                    menu.CreateMenuOption(idFolder0, "Control de Folios", , "EXE", $"{mDefaultFacturakExe}", "&USR &PASS AE3", , , _AssemblyName)
                    Dim idFolder00 = menu.CreateMenuItem(idFolder, "Configuracion Básica", , _AssemblyName)
                    menu.CreateMenuOption(idFolder00, "Configuracion General", , "EXE", $"{mDefaultFacturakExe}", "&USR &PASS AAK", , "http://www.screencast.com/users/minetra/folders/Facturak/media/7a65afc1-a21d-430d-8d18-092c9af938be", _AssemblyName)
                    menu.CreateMenuOption(idFolder00, "Datos de la Empresa", , "EXE", $"{mDefaultFacturakExe}", "&USR &PASS AA", , "http://www.screencast.com/users/minetra/folders/Facturak/media/2bc25db8-911c-4f6b-b23f-bad5fb636636", _AssemblyName)
                    menu.CreateMenuOption(idFolder00, "Tipos de Operación", , "EXE", $"{mDefaultFacturakExe}", "&USR &PASS AB", , "http://www.screencast.com/users/minetra/folders/Facturak/media/2609dc5c-3a97-4651-bc32-d79f07831544", _AssemblyName)
                    menu.CreateMenuOption(idFolder00, "Sucursales", , "EXE", $"{mDefaultFacturakExe}", "&USR &PASS AC", , "http://www.screencast.com/users/minetra/folders/Facturak/media/06cdc78f-d495-408b-9336-74f929b849fb", _AssemblyName)
                    menu.CreateMenuOption(idFolder00, "Certificados", , "EXE", $"{mDefaultFacturakExe}", "&USR &PASS AD", , "http://www.screencast.com/users/minetra/folders/Facturak/media/fd714afa-1609-48d9-9a2d-44d20f1f1e7b", _AssemblyName)
                    menu.CreateMenuOption(idFolder00, "Series/Folios", , "EXE", $"{mDefaultFacturakExe}", "&USR &PASS AE", , "http://www.screencast.com/users/minetra/folders/Facturak/media/1427778d-c70b-4023-8745-8038bc9fc8e3", _AssemblyName)
                    ' BOOK options store the id of the book named "eCurrency", so that book must
                    ' already exist.
                    menu.CreateMenuOption(idFolder00, "Divisas", "", "BOOK", book.GetId("eCurrency"), Nothing, "http://www.screencast.com/users/minetra/folders/Facturak/media/69656462-8ae6-4493-be88-1010e363148b", _AssemblyName, "")
                    menu.CreateMenuOption(idFolder00, "Plantillas de Email", , "EXE", $"{mDefaultFacturakExe}", "&USR &PASS AF", , "http://www.screencast.com/users/minetra/folders/Facturak/media/ace56f78-417b-4720-bfeb-2da8ab7e3035", _AssemblyName)
                    menu.CreateMenuOption(idFolder00, "Formatos de Impresión", , "EXE", $"{mDefaultFacturakExe}", "&USR &PASS AG", , "http://www.screencast.com/users/minetra/folders/Facturak/media/5e2a6dfb-dd5f-4432-8146-e3e5cb78f323", _AssemblyName)
                    menu.CreateMenuOption(idFolder00, "Control de Folios", , "EXE", $"{mDefaultFacturakExe}", "&USR &PASS AE3", , , _AssemblyName)
                    Dim idFolder01 = menu.CreateMenuItem(idFolder, "Configuracion Avanzada", , _AssemblyName)
                    menu.CreateMenuOption(idFolder01, "Registro de Addendas", , "EXE", $"{mDefaultFacturakExe}", "&USR &PASS AH", , , _AssemblyName)
                    menu.CreateMenuOption(idFolder01, "Reglas de impresión", , "EXE", $"{mDefaultFacturakExe}", "&USR &PASS AAJ", , "http://www.screencast.com/users/minetra/folders/Facturak/media/5db39d46-c12a-4306-906a-074557dffa34", _AssemblyName)
                    menu.CreateMenuOption(idFolder01, "Reglas de envio de correo", , "EXE", $"{mDefaultFacturakExe}", "&USR &PASS DIJ", , , _AssemblyName)
                    ' The subset configuration "SubSet-eFact_Almacen" must exist. A Nothing result
                    ' throws on .Id, and the error is rethrown to the caller.
                    menu.CreateMenuOption(idFolder01, "Manejo de Inventarios", "", "SUBSET", SubSet.GetSubSetConfiguration("SubSet-eFact_Almacen").Id, Nothing, "", _AssemblyName, "")
                    menu.CreateMenuOption(idFolder01, "Restricciones de Usuarios", , "EXE", $"{mDefaultFacturakExe}", "&USR &PASS XFER130010", , , _AssemblyName)

                    Dim idFolder2 = menu.CreateMenuItem(idFile, "Operacion", , _AssemblyName)

                    Dim idFolder20 = menu.CreateMenuItem(idFolder2, "Diaria", , _AssemblyName)
                    ' INTEGRADOR options store the integrador id found by name. The icon is stored
                    ' as PNG bytes converted from a resource image.
                    menu.CreateMenuOption(idFolder20, "Clientes", "", "INTEGRADOR", integradorConfigBAL.GetId("eIntegradorClientes"), CLS_Image.ConvertImageToByteArray(My.Resources.Group, ImageFormat.Png), "http://www.screencast.com/users/minetra/folders/Facturak/media/20c91f90-e09e-42e7-8d8e-66f0b11a7c5f", _AssemblyName, "")
                    menu.CreateMenuOption(idFolder20, "Productos", , "EXE", $"{mDefaultFacturakExe}", "&USR &PASS BB", CLS_Image.ConvertImageToByteArray(My.Resources.Shipping_2, ImageFormat.Png), "http://www.screencast.com/users/minetra/folders/Facturak/media/9d25abef-0cff-4b8d-b22d-904039b0a9ec", _AssemblyName)
                    menu.CreateMenuOption(idFolder20, "Nueva Pre-factura", , "EXE", $"{mDefaultFacturakExe}", "&USR &PASS CA", CLS_Image.ConvertImageToByteArray(My.Resources.Documents_New, ImageFormat.Png), "http://www.screencast.com/users/minetra/folders/Facturak/media/e6e56795-9fa5-4bdc-9329-9da00dbf0803", _AssemblyName)
                    menu.CreateMenuOption(idFolder20, "Facturas Pendientes x Emitir", , "EXE", $"{mDefaultFacturakExe}", "&USR &PASS CB", CLS_Image.ConvertImageToByteArray(My.Resources.Documents_Timestamp, ImageFormat.Png), "http://www.screencast.com/users/minetra/folders/Facturak/media/5ca68567-5a7f-4800-bbd8-b008351228b5", _AssemblyName)
                    menu.CreateMenuOption(idFolder20, "Facturas Pendientes de Enviar", , "EXE", $"{mDefaultFacturakExe}", "&USR &PASS CCA", CLS_Image.ConvertImageToByteArray(My.Resources.Documents_Check_Out, ImageFormat.Png), "http://www.screencast.com/users/minetra/folders/Facturak/media/22e64291-0641-49cd-bbef-5b97bef17c52", _AssemblyName)
                    menu.CreateMenuOption(idFolder20, "Facturas Emitidas", , "EXE", $"{mDefaultFacturakExe}", "&USR &PASS CCB", CLS_Image.ConvertImageToByteArray(My.Resources.Documents_Check, ImageFormat.Png), "http://www.screencast.com/users/minetra/folders/Facturak/media/1ce4382f-20cb-4eae-9fce-1ec3da2f17d6", _AssemblyName)
                    menu.CreateMenuOption(idFolder20, "Facturas Canceladas", , "EXE", $"{mDefaultFacturakExe}", "&USR &PASS CCC", , "http://www.screencast.com/users/minetra/folders/Facturak/media/b2be56d8-36fc-47ec-b673-944e19e56051", _AssemblyName)
                    ' This option launches a different executable with its own parameter string.
                    menu.CreateMenuOption(idFolder20, "Facturas Pendientes x Contabilizar", , "EXE", "SINF.EXE", "&USR &PASS INTERFASE_PEND_CONT", CLS_Image.ConvertImageToByteArray(My.Resources.Invoices, ImageFormat.Png), , _AssemblyName)
                    menu.CreateMenuOption(idFolder20, "Administrador de Facturas", , "EXE", $"{mDefaultFacturakExe}", "&USR &PASS CCAB", CLS_Image.ConvertImageToByteArray(My.Resources.Manager_01, ImageFormat.Png), , _AssemblyName)
                    menu.CreateMenuOption(idFolder20, "Facturacion Fija", , "EXE", $"{mDefaultFacturakExe}", "&USR &PASS XFEC8400", CLS_Image.ConvertImageToByteArray(My.Resources.Invoice009, ImageFormat.Png), , _AssemblyName)
                    menu.CreateMenuOption(idFolder20, "Nueva Retencion", "", "INTEGRADOR", integradorConfigBAL.GetId("eIntegradorRetenciones"), CLS_Image.ConvertImageToByteArray(My.Resources.Documents_New, ImageFormat.Png), "", _AssemblyName, "")
                    menu.CreateMenuOption(idFolder20, "Retenciones Emitidas", "", "SUBSET", SubsetInfoRet.Id, CLS_Image.ConvertImageToByteArray(My.Resources.stamp_up, ImageFormat.Png), "", _AssemblyName, "")
                    menu.CreateMenuOption(idFolder20, "Pagos Emitidos", "", "SUBSET", SubsetInfoSinfact.Id, CLS_Image.ConvertImageToByteArray(My.Resources.stamp_up, ImageFormat.Png), "", _AssemblyName, "")
                    menu.CreateMenuOption(idFolder20, "Generar Salida de Inventario", , "EXE", $"{mDefaultFacturakExe}", "&USR &PASS XFEC760010", , , _AssemblyName)

                    Dim idFolder2Retenciones = menu.CreateMenuItem(idFolder2, "Mensual", , _AssemblyName)
                    menu.CreateMenuOption(idFolder2Retenciones, "Facturacion Fija", , "EXE", $"{mDefaultFacturakExe}", "&USR &PASS CCACD", , , _AssemblyName)
                    menu.CreateMenuOption(idFolder2Retenciones, "Reporte Mensual al SAT", , "EXE", $"{mDefaultFacturakExe}", "&USR &PASS CCD", , "http://www.screencast.com/users/minetra/folders/Facturak/media/0efb1879-1e6e-44a4-8cbf-24e75b8b508f", _AssemblyName)
                    Dim facturaBalGenericView As New CLS_OLAPCube

                    Dim idFolder3 = menu.CreateMenuItem(idFile, "Reportes", , _AssemblyName)

                    Dim idFolder30 = menu.CreateMenuItem(idFolder3, "Operativos", , _AssemblyName)
                    ' REPORTE options store report ids found by name. The reports come from
                    ' CreateFacturakReports, which runs earlier in the setup.
                    menu.CreateMenuOption(idFolder30, CLS_BasicReportsBAL.REPORTNAME_INVOICE_CONSECUTIVE, _AssemblyName, "REPORTE", reportBAL.GetId("ConsecutivodeFacturas"), Nothing, "", _AssemblyName, "")

                    menu.CreateMenuOption(idFolder30, "Reporte de Facturas Emitidas", "", "REPORTE", reportBAL.GetId("GeneraTablaFactura"), Nothing, "http://www.screencast.com/users/minetra/folders/Facturak/media/423ac010-86db-441c-beca-03427cbdc819", _AssemblyName, "")
                    menu.CreateMenuOption(idFolder30, "Facturas Emitidas por Cliente", "", "REPORTE", reportBAL.GetId("GeneraTablaFacturaClientes"), Nothing, "http://www.screencast.com/users/minetra/folders/Facturak/media/b513a081-a053-452e-81e2-126057d0e233", _AssemblyName, "")
                    menu.CreateMenuOption(idFolder30, "Clientes con Mayor Facturación", "", "REPORTE", reportBAL.GetId("GeneraTablaFacturaClientesMayor"), Nothing, "http://www.screencast.com/users/minetra/folders/Facturak/media/2427d6ec-c56f-4961-9ed0-95886face50b", _AssemblyName, "")

                    Dim idFolder31 = menu.CreateMenuItem(idFolder3, "Gerenciales", , _AssemblyName)
                    ' OLAPCUBE options store cube ids found by the cube titles given here.
                    menu.CreateMenuOption(idFolder31, "Facturas X Cliente", "", "OLAPCUBE", facturaBalGenericView.GetId("FACTURAS X CLIENTE"), Nothing, "", _AssemblyName, "")
                    menu.CreateMenuOption(idFolder31, "Facturas X Cliente Detalle", "", "OLAPCUBE", facturaBalGenericView.GetId("FACTURAS X CLIENTE DETALLADO"), Nothing, "", _AssemblyName, "")
                    menu.CreateMenuOption(idFolder31, "Facturas X Serie - Cliente", "", "OLAPCUBE", facturaBalGenericView.GetId("FACTURAS X SERIE - CLIENTE"), Nothing, "", _AssemblyName, "")
                    menu.CreateMenuOption(idFolder31, "Facturas X Cliente - Mes/Mes", "", "OLAPCUBE", facturaBalGenericView.GetId("FACTURAS X CLIENTE - MES"), Nothing, "", _AssemblyName, "")
                    menu.CreateMenuOption(idFolder31, "Facturas X Anio - Mes", "", "OLAPCUBE", facturaBalGenericView.GetId("FACTURAS X ANIO-MES"), Nothing, "", _AssemblyName, "")

                    ' Created as an empty folder. No options are added under it here.
                    Dim idFolder32 = menu.CreateMenuItem(idFolder3, "Exclusivos del Cliente", , _AssemblyName)

                    Dim idFolder4 = menu.CreateMenuItem(idFile, "Procesos", , _AssemblyName)
                    ' ProcesosId is captured on the first build so that "Verificar Folios" is
                    ' placed under Procesos.
                    ProcesosId = idFolder4
                    menu.CreateMenuOption(idFolder4, "Verificación de tablas", , "EXE", $"{mDefaultFacturakExe}", "&USR &PASS DC", , , _AssemblyName)
                    menu.CreateMenuOption(idFolder4, "Descarga catálogos de SAT", , "EXE", $"{mDefaultFacturakExe}", "&USR &PASS DD", , , _AssemblyName)

                    Dim idFolder5 = menu.CreateMenuItem(idFile, "Manuales y Videos", , _AssemblyName)
                End If

                'validar si ya existe el menu padre y continuamos con su proceso normal
                Dim arrMnu As List(Of CLS_MenuInfo) = Nothing

                ' On later runs the Procesos folder is found by option name. If no such entry
                ' exists, ProcesosId stays 0 and the option below is created with parent 0.
                If ProcesosId <= 0 Then
                    arrMnu = menu.FindBy(New CLS_MenuInfo With {.ProgramCode = _AssemblyName, .OptionName = "Procesos"})

                    If Not arrMnu Is Nothing AndAlso arrMnu.Count > 0 Then
                        ProcesosId = arrMnu(0).Id
                    End If
                End If

                ' Idempotent check by option name, so repeated runs add "Verificar Folios" only
                ' once.
                arrMnu = menu.FindBy(New CLS_MenuInfo With {.ProgramCode = _AssemblyName, .OptionName = "Verificar Folios"})
                If arrMnu Is Nothing OrElse arrMnu.Count <= 0 Then
                    menu.CreateMenuOption(ProcesosId, "Verificar Folios", , "EXE", $"{mDefaultFacturakExe}", "&USR &PASS CHECARFOLIOS", , , _AssemblyName)
                End If


            Catch ex As Exception
                ' Rethrown, so a menu failure rolls back the whole setup in
                ' ExecuteAssemblyBookStructure.
                Dim msg As String = String.Format("CLS_eFacturacion.VerifyFacturakMenu: {0}", ex.Message)
                Console.WriteLine(msg)

                Throw New Exception(msg)
            End Try

        End Sub

        ''' <summary>
        ''' The installers run only when the OpenSSL executable is missing from its fixed path,
        ''' runtime first and then OpenSSL, each with "/verysilent". If the runtime installer file
        ''' is missing, Install throws and the OpenSSL installer is not attempted.
        ''' </summary>
        Public Shared Sub InstallOpenSSLLibrary()
            Try

                Dim exists As Boolean = System.IO.File.Exists(OpenSSLExecutablePath)

                If Not exists Then
                    'Install Visual C++ 2005
                    Install(CppInstaller, "/verysilent")
                    Install(OpenSSLInstaller, "/verysilent")
                End If

            Catch ex As Exception
                ' Written only: the setup goes on and commits, and the next start tries again.
                Dim msg As String = String.Format("CLS_eFacturacion.InstallOpenSSLLibrary: {0}", ex.Message)
                Console.WriteLine(msg)
            End Try
        End Sub

        ''' <summary>
        ''' Blocks until the started installer exits. A missing installer file raises an exception,
        ''' and the caller catches it.
        ''' </summary>
        Private Shared Sub Install(ByVal InstallerFullPath As String, ByVal Parameters As String)
            Try

                Dim exists As Boolean = System.IO.File.Exists(InstallerFullPath)

                If exists Then
                    ' The Using block disposes the Process object after WaitForExit returns.
                    Using open_ssl_process As New Process
                        Dim start_info As New ProcessStartInfo(InstallerFullPath, Parameters)
                        open_ssl_process.StartInfo = start_info
                        open_ssl_process.Start()
                        open_ssl_process.WaitForExit()
                    End Using
                Else
                    Throw New Exception(String.Format("No fue posible encontrar el instalador del open SSL {0}", InstallerFullPath))
                End If

            Catch ex As Exception
                Dim msg As String = String.Format("CLS_eFacturacion.InstallerFullPath: {0}", ex.Message)
                Console.WriteLine(msg)

                Throw New Exception(msg)
            End Try
        End Sub

        ''' <summary>
        ''' GetSimpleTable runs before the Try, so an error while loading the table reaches the
        ''' caller and rolls back the setup. Errors inside the Try are shown in a message box
        ''' instead.
        ''' </summary>
        Private Sub VerifyFacturakRibbon()

            Dim bal As New CLS_RibbonConfiguration
            Dim dt = bal.GetSimpleTable()
            Dim items As DataRow()
            Dim parentId As Integer
            Dim Info As CLS_RibbonConfigurationInfo

            Try
                ' DataTable.Select compares case-insensitively by default, so the "FACTURAK"
                ' description written below matches 'Facturak' on later runs, as does the
                ' ProgramCode.
                items = dt.Select("Description = 'Facturak' or ProgramCode = 'Facturak'")

                ' The ribbon is built only when nothing matches. It has a root (ItemType 0), one
                ' "Operación Diaria" group (ItemType 1) and option children (ItemType 2).
                If Not items.Length > 0 Then
                    Info = New CLS_RibbonConfigurationInfo
                    Info.Descripcion = "FACTURAK"
                    Info.ParentId = 0
                    Info.Order = 0
                    Info.ItemType = 0
                    Info.ProgramCode = My.Resources.AssemblyName

                    parentId = bal.InsertParent(Info)

                    Info = New CLS_RibbonConfigurationInfo
                    Info.Descripcion = "Operación Diaria"
                    Info.ParentId = parentId
                    Info.Order = 0
                    Info.ItemType = 1
                    Info.ProgramCode = My.Resources.AssemblyName

                    ' parentId now holds the group id, so all option children attach to the group
                    ' and not to the root.
                    parentId = bal.InsertParent(Info)

                    'Revisar la lista de opciones
                    Dim options As New List(Of String)
                    ' These texts must equal menu option names created in VerifyFacturakMenu. For
                    ' example, "Clientes" matches the Diaria option, while "Facturas Canceladas"
                    ' is not listed and gets no ribbon item.
                    options.Add("Clientes")
                    options.Add("Productos")
                    options.Add("Nueva Pre-factura")
                    options.Add("Facturas Pendientes x Emitir")
                    options.Add("Facturas Pendientes de Enviar")
                    options.Add("Facturas Emitidas")
                    options.Add("Facturas Pendientes x Contabilizar")
                    options.Add("Administrador de Facturas")
                    options.Add("Nueva Retencion")
                    options.Add("Retenciones Emitidas")
                    options.Add("Pagos Emitidos")

                    ' The option-menu table is read once and searched in memory for each name.
                    Dim dtOptions As DataTable = bal.GetOptionMenu

                    For Each itm In options

                        Info = New CLS_RibbonConfigurationInfo

                        ' Select returns an empty array when the option text is not in the menu
                        ' table; such options are skipped. Column 0
                        ' is read as the menu id and column 1 as its text. Option names must
                        ' contain no apostrophe, because each is placed between quotes in the
                        ' filter.
                        Dim found As DataRow() = dtOptions.Select($"Opcion = '{itm}'")
                        If found.Length = 0 Then Continue For
                        Dim row As DataRow = found(0)
                        ' The row values are converted implicitly to Integer and String when
                        ' assigned.
                        Dim menuId As Integer = row(0)
                        Dim menuOption As String = row(1)

                        Info.Descripcion = menuOption
                        Info.ItemType = 2
                        Info.MenuOptionId = menuId
                        Info.Order = 0
                        Info.ParentId = parentId
                        Info.ProgramCode = My.Resources.AssemblyName

                        bal.InsertChild(Info)
                    Next
                End If
            Catch ex As Exception
                ' Ribbon errors are shown to the user and not rethrown. The setup goes on and can
                ' still commit, unlike failures in VerifyFacturakMenu.
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End Sub

        ''' <summary>
        ''' Points the client configuration's OptionTypeId at the "Verificar Folios" menu id. When
        ''' that option is missing the configuration is not touched. Returns True in both cases.
        ''' </summary>
        Public Function SetInitialOption() As Boolean

            'Obtener el item de verificar folios
            Dim bal As New CLS_MENU

            Dim items = bal.FindBy(New CLS_MenuInfo With {.ProgramCode = _AssemblyName, .OptionName = "Verificar Folios"})

            If Not items Is Nothing AndAlso items.Count > 0 Then
                Dim estuderBal As New CLS_ClientConfiguration
                Dim info = estuderBal.GetConfig
                info.OptionTypeId = items(0).Id
                estuderBal.Save(info)
            End If

            Return True
        End Function

        ''' <summary>
        ''' Returns Nothing when the satellite is installed and active. Otherwise it returns a
        ''' message. For example, "Facturak" registered but inactive gives "No se encuentra activado
        ''' Facturak". Any exception, including a failed lookup, gives the connection message.
        ''' </summary>
        Public Shared Function GetSatelliteAlert(ByVal ProgramCode As String) As String
            Try
                Dim satelliteBAL As New CLS_SatelliteBAL
                Dim satellite As CLS_SatelliteInfo = satelliteBAL.GetSatellite(ProgramCode)

                If satellite Is Nothing Then
                    Return $"No se encuentra instalado {ProgramCode}"
                Else
                    If Not satellite.IsActive Then
                        Return $"No se encuentra activado {ProgramCode}"
                    End If
                End If
                Return Nothing
            Catch
                Return "No se pudo establecer la conexión con el proyecto"
            End Try

        End Function

        ''' <summary>
        ''' Runs the cancellation mail template check and then the fixed-invoice one. It is called
        ''' late in the setup, after the series updates.
        ''' </summary>
        Sub VerifyMailTemplates()
            CLS_CancelacionCFDI.VerifyMailTemplate()
            CLS_FacturasFijasBAL.VerifyMailTemplates()
        End Sub

        ''' <summary>
        ''' Finds the CVE_DOC of the active eClient book. If that book has a RegimenFiscalReceptor
        ''' row in dbDOC_CVE02, the row is deleted and a field row using the AYUDA-CFDIRegimenFiscal
        ''' help table is inserted into dbDOC_GRL01. The INSERT has no column list, so its values
        ''' must match that table's column order and count. With no active eClient book, EXISTS is
        ''' false and nothing changes.
        ''' </summary>
        Sub FixCFDIv40()
            Try
                ' The SQL runs on the system connection string passed explicitly, not through the
                ' ec instance created in ExecuteAssemblyBookStructure.
                SqlHelper.ExecuteNonQuery("
                    DECLARE @CVE_DOC AS INT
                    SELECT @CVE_DOC = CVE_DOC FROM dbMaestra m INNER JOIN dbconf_bloq b ON m.cve_bloq = b.cve_bloq WHERE b.estatus = 'A' and b.des_bloq =  'eClient'

                    IF EXISTS (SELECT * FROM dbDOC_CVE02 WHERE ID_CVE02 > 0 AND CVE_DOC = @CVE_DOC AND (NOM_COL = 'RegimenFiscalReceptor')) 
                    BEGIN
	                    DELETE FROM dbDOC_CVE02 WHERE ID_CVE02 > 0 AND CVE_DOC = @CVE_DOC AND (NOM_COL = 'RegimenFiscalReceptor')
	                    DECLARE @TAB_ID AS INT
	                    SELECT @TAB_ID = TAB_ID FROM dbtab_est WHERE DESCRIP = 'AYUDA-CFDIRegimenFiscal'
	                    INSERT INTO dbDOC_GRL01
	                    VALUES (@CVE_DOC,	'Regimen Fiscal', 0, @TAB_ID, 1, 600, 290, 'E', 150,	156, 150, 'RegimenFiscalReceptor', '', '', @CVE_DOC, '', 'No', 0,	0, 'No', 0,	0, 'No', 0,	0, 'RegimenFiscalReceptor',	'Regimen Fiscal del Receptor', '', '', 'No', '', 0,	0, 0, 0, '', '', '', 'Si')
                    END", LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
            Catch ex As Exception
                ' Only the message is kept, prefixed with "FixCFDIv40:". The caller's catch then
                ' adds its own prefix before rolling back.
                Throw New Exception($"FixCFDIv40: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        ''' The four help books are filled first. Then the property, notary, buyer and seller fields
        ''' that use them are checked.
        ''' </summary>
        Private Sub PerformNotariosHelps()
            Dim balTipoSA As New EntidadesFederativas
            balTipoSA.FillHelpBook()

            Dim Notario As New NotariosPaises
            Notario.FillHelpBook()

            Dim tipo As New TipoInmuebleEnajenante
            tipo.FillHelpBook()

            Dim enajenantes As New EnajenanteYAdquirientes
            enajenantes.FillHelpBook()

            Dim bal1 As New CLS_DescInmueblesBAL
            bal1.VerifyHelpInFieldTipoInmueble()
            bal1.VerifyHelpInFieldPais()

            Dim bal2 As New CLS_DatosNotarioBAL
            bal2.VerifyHelpInFieldEntidadFederativa()

            Dim bal3 As New CLS_DatosAdquirientesBAL
            bal3.VerifyHelpInFieldCoproSocConyugalE()

            Dim bal4 As New CLS_DatosEnajenantesBAL
            bal4.VerifyHelpInFieldCoproSocConyugalE()
        End Sub

        ''' <summary>
        ''' Mutates each structure in the list. If a book with the same name is stored, it replaces
        ''' .Book, so stored ids and settings are kept. Each book is then marked as a module book
        ''' under _AssemblyName, verified and registered with the id VerifyBookStruct returns. Wait
        ''' may be Nothing.
        ''' </summary>
        Public Sub VerifyStruct(ByVal BookStructList As List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure), ByVal Wait As SplashScreenManager)
            Dim bookBAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            For Each Bk As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure In BookStructList
                With Bk
                    ' The progress text uses the book Description and falls back to Name when
                    ' Description is empty.
                    Dim msg As String = $"Verificando book {IIf(String.IsNullOrEmpty(.Book.Description), .Book.Name, .Book.Description)}..."
                    If Wait IsNot Nothing Then Wait.SetWaitFormDescription(msg)

                    Dim bookInfo As CLS_BookInfo = bookBAL.GetBook(.Book.Name)
                    If bookInfo IsNot Nothing Then .Book = bookInfo

                    Dim tstart As Date = Date.Now()
                    Dim IsNewBook As Boolean = False
                    .Book.IsForModule = True
                    .Template.TemplateType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TemplateInfo.eType.Modulo

                    .Book.ModuleName = _AssemblyName

                    Dim BookId As Integer = bookBAL.VerifyBookStruct(.Book, .Template, IsNewBook)
                    LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_AppExtAssemblyBookConfig.RegisterBookStruct(_AssemblyName, BookId, Bk)
                    ' DoEvents after each book lets the wait form repaint during a long list.
                    Application.DoEvents()
                    msg = $" libro verificado en {DateDiff(DateInterval.Second, tstart, Date.Now()).ToString()} seg. "
                End With

            Next
        End Sub

        ''' <summary>
        ''' Loads the book by id and finds the named field in section E of its template. Nothing
        ''' happens if the field is not there. For "Moneda" it first maps PESOS, DOLARES and EUROS
        ''' to MXN, USD and EUR. It then swaps the help's field and header pairs and saves the help
        ''' and the field.
        ''' </summary>
        Public Sub ChangeHelpField(ByVal BookId As Integer, ByVal Field As String)


            Dim BookInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo = (New CLS_Book).GetBook(BookId)
            Dim FieldsBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Try
                FieldsBAL.FieldName = Field
                FieldsBAL.SectionType = "E"c
                FieldsBAL.TemplateId = BookInfo.TemplateId

                ' The field lookup uses the name, section and template id set on FieldsBAL as
                ' criteria. Only the first match is changed.
                Dim col As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(FieldsBAL)

                If Not col Is Nothing AndAlso col.Count > 0 Then
                    FieldsBAL = col.Item(0)

                    If Field = "Moneda" Then
                        If FieldsBAL.DefaultValue = "PESOS" Then FieldsBAL.DefaultValue = "MXN"
                        If FieldsBAL.DefaultValue = "DOLARES" Then FieldsBAL.DefaultValue = "USD"
                        If FieldsBAL.DefaultValue = "EUROS" Then FieldsBAL.DefaultValue = "EUR"
                    End If


                    Dim bal As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_HELP


                    Dim B As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo

                    B = bal.GetHelp(FieldsBAL.HelpId)

                    ' The swap reads from the field's Help object and writes into the separately
                    ' loaded record B. For example, with Help Field1 "Clave" and Field2
                    ' "Descripcion", B is saved with Field1 "Descripcion" and Field2 "Clave".
                    B.Field1 = FieldsBAL.Help.Field2
                    B.Header1 = FieldsBAL.Help.Header2
                    B.Field2 = FieldsBAL.Help.Field1
                    B.Header2 = FieldsBAL.Help.Header1

                    bal.Save(B)

                    ' The field is saved after the help, so a changed Moneda default is written
                    ' even when the help values stay the same.
                    FieldsBAL.Save()


                End If

                Exit Sub

            Catch ex As Exception
                Throw ex
            End Try

        End Sub

    End Class

End Namespace
