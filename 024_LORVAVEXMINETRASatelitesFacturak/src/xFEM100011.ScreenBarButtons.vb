' Wires each ribbon button on this form to the action it starts, with one ItemClick handler per
' button grouped in regions by menu. Most handlers either call a Perform-style method of the same
' form, or create a dialog form and show it modally with ShowDialog, which blocks the handler
' until that dialog closes. Five handlers wrap their action in the same guard built on the shared
' bEnableEvents flag: clear the flag, show the wait cursor, run the action, report any exception
' in a message box, then restore flag and cursor in Finally. The remaining handlers neither check
' the flag nor catch exceptions, except the cancellations monitor button, which starts a separate
' eFacturas.exe process and catches its own failure.
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
Imports LORVAVEX.MINETRA.Core.Data
Imports LORVAVEX.MINETRA.Core
Imports LORVAVEX.MINETRA.Core.Text
Imports sdkCFDi
Imports DevExpress.XtraEditors
Imports System.Threading
Imports DevExpress.LookAndFeel
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Core.DateTimes
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.Satelites.Facturak.BL
Imports LORVAVEX.MINETRA.Satelites.Facturak.dsInvoices.dtInvoicesTableAdapters
Imports LORVAVEX.MINETRA.Satelites.Facturak.dsSeries
Imports LORVAVEX.MINETRA.Com.Presentation.Dialogs
Imports LORVAVEX.MINETRA.Satelites.Facturak.Adapter
Imports LORVAVEX.MINETRA.Satelites.Facturak.BL.Services
Imports DevExpress.XtraPrinting.ImageList
Imports LORVAVEX.MINETRA.Satelites.Facturak.dsEmail
Imports LORVAVEX.MINETRA.Satelites.Facturak.dsManager
Imports LORVAVEX.MINETRA.Satelites.Facturak.dsImportCustomers
Imports LORVAVEX.MINETRA.Satelites.Facturak.dsCFDI
Imports LORVAVEX.MINETRA.Satelites.Facturak.dsProducts
Imports LORVAVEX.MINETRA.Satelites.Facturak.dsNotesCredit
Imports System.ServiceModel
Imports LORVAVEX.MINETRA.Satelites.Facturak.dsPayments
Imports System.ServiceModel.Description
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.My.Resources
Imports LORVAVEX.MINETRA.Satelites.Facturak.dsConvertSalesOrdersAPI
Imports LORVAVEX.MINETRA.Satelites.Facturak.dsReferralSlips

Partial Public Class xFEM100011
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

#Region "Variables"
#End Region

#Region "Facturas Recibidas"

#Region "Pendientes por Emitir"

#Region "REC10068 Configuracion General"

    ''' <summary>
    ''' Uses the guarded sequence that the received invoices, restart, InterfaseBeta configuration
    ''' and catalog download handlers repeat step for step, so a change to the pattern has to be
    ''' made in all five.
    ''' </summary>
    Private Sub GeneralConfigBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles GeneralConfigBarButtonItem.ItemClick

        ' bEnableEvents is shared by every guarded handler of the form, not kept per button. While
        ' one guarded action is running the flag is False, and a click on any guarded button
        ' during that time falls through this If and does nothing.
        If bEnableEvents Then

            ' Cleared before the Try, so the guard is already closed for the whole time the action
            ' runs, including anything the action shows or waits on.
            bEnableEvents = False
            ' The wait cursor is set on this form only. It is a visual hint and blocks no input;
            ' the flag is what keeps guarded buttons from starting a second action.
            Cursor = Cursors.WaitCursor
            Try
                ' Receives Me, so the configuration action gets this ribbon form as its argument.
                PerformMenuGeneralConfigClick(Me)
            Catch exc As Exception

                ' Mostrar el mensaje de error pero permitir que el programa siga corriendo.

                MessageBox.Show(String.Format("GeneralConfigBarButtonItem_ItemClick: {0}", exc.Message))

            Finally

                ' Reset in Finally so that an exception, already reported by the Catch above,
                ' cannot leave the flag False. A flag stuck at False would make every guarded
                ' button on the form ignore clicks.
                bEnableEvents = True
                ' Always set back to Default rather than to the cursor that was showing before the
                ' click.
                Cursor = Cursors.Default
            End Try

        End If

    End Sub

#End Region 'REC10068 Configuracion General

#Region "Listado de Facturas Recibidas"

    ''' <summary>
    ''' Same guarded sequence as the general configuration handler. The message box prefix is this
    ''' handler's name, which tells the user which button failed; only exc.Message is shown, without
    ''' the stack trace.
    ''' </summary>
    Private Sub ReceivedInvoicesBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ReceivedInvoicesBarButtonItem.ItemClick

        If bEnableEvents Then

            bEnableEvents = False
            Cursor = Cursors.WaitCursor

            Try
                ' Receives Me like the other guarded actions.
                PerformMenuFacturasRecibidasClick(Me)
            Catch exc As Exception

                ' Mostrar el mensaje de error pero permitir que el programa siga corriendo.

                MessageBox.Show(String.Format("ReceivedInvoicesBarButtonItem_ItemClick: {0}", exc.Message))

            Finally

                bEnableEvents = True
                Cursor = Cursors.Default

            End Try

        End If

    End Sub

#End Region

#Region "VCPR-10094 Listado de Proveedores"

    ''' <summary>
    ''' Not guarded: no flag check, no wait cursor and no Try, so an exception from
    ''' PerformMenuProveedoresClick propagates out of this handler.
    ''' </summary>
    Private Sub SuppliersBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SuppliersBarButtonItem.ItemClick

        PerformMenuProveedoresClick()

    End Sub

#End Region

#Region "ADMI-10010 Reiniciar eFacturas"

    ''' <summary>
    ''' Guarded like the handlers above. If RestartFacturakProject throws, the message names this
    ''' handler, and Finally reopens the guard so the form's buttons keep working.
    ''' </summary>
    Private Sub ReiniciarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ReiniciarBarButtonItem.ItemClick

        If bEnableEvents Then

            bEnableEvents = False
            Cursor = Cursors.WaitCursor

            Try
                RestartFacturakProject()

            Catch exc As Exception

                ' Mostrar el mensaje de error pero permitir que el programa siga corriendo.

                MessageBox.Show(String.Format("ReiniciarBarButtonItem_ItemClick: {0}", exc.Message))

            Finally

                bEnableEvents = True
                Cursor = Cursors.Default

            End Try

        End If

    End Sub

#End Region

#End Region

#End Region

#Region "FACT-10052 Configuración InterfaseBeta"

    ''' <summary>
    ''' Guarded sequence for the InterfaseBeta configuration action, with this handler's name as the
    ''' error prefix.
    ''' </summary>
    Private Sub InterfaseBetaConfigBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles InterfaseBetaConfigBarButtonItem.ItemClick

        If bEnableEvents Then

            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                PerformMenuInterfaseBetaConfigClick(Me)
            Catch exc As Exception

                ' Mostrar el mensaje de error pero permitir que el programa siga corriendo.

                MessageBox.Show(String.Format("InterfaseBetaConfigBarButtonItem_ItemClick: {0}", exc.Message))

            Finally

                bEnableEvents = True
                Cursor = Cursors.Default
            End Try

        End If

    End Sub

#End Region 'FACT-10052 Configuración InterfaseBeta

#Region "PENR-10330 Facturas por poblar"

    ''' <summary>
    ''' Unguarded call with no arguments. The envio handler just below passes Me to its own method
    ''' instead.
    ''' </summary>
    Private Sub ConcentradorBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ConcentradorBarButtonItem.ItemClick

        PerformConcentradorClick()

    End Sub

#End Region

#Region "PENR-10071 Envio de Facturas por Concentrar"

    ''' <summary>
    ''' Unguarded. PerformEnvioConcentradorClick receives this form as its only argument.
    ''' </summary>
    Private Sub EnvioConcentradorBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EnvioConcentradorBarButtonItem.ItemClick

        PerformEnvioConcentradorClick(Me)

    End Sub

#End Region

#Region "Pendientes por Enviar"

    ''' <summary>
    ''' Passes Me and two empty strings. Any filtering those last two parameters do is decided
    ''' inside PerformMenuPendientesPorEnviarClick.
    ''' </summary>
    Private Sub PendienteEnvioBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PendienteEnvioBarButtonItem.ItemClick

        PerformMenuPendientesPorEnviarClick(Me, "", "")

    End Sub

#End Region

#Region "ADMI-10045 CFDIs Emitidos - eFacturas.Factura"

    ''' <summary>
    ''' Unguarded; the issued CFDI action receives this form.
    ''' </summary>
    Private Sub CFDIFacturakBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles CFDIFacturakBarButtonItem.ItemClick

        PerformMenuCFDIsEmitidosClick(Me)

    End Sub

#End Region

#Region "NOMI-10013 Asistente de Configuración Inicial"

    Private Sub AsistenteBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AsistenteBarButtonItem.ItemClick

        ' Builds a new wizard instance on every click and shows it modally. IsReciboNET is left at
        ' its default here, while the ADMI-20005 button further down sets it to True on the same
        ' form type.
        Dim factBIdasistenteConf As New eFacturasWinForms.xFEC790010
        factBIdasistenteConf.ShowDialog()


    End Sub

#End Region

#Region "VCPR-10117 Listado de Facturas Emitidas"

    ''' <summary>
    ''' Takes no arguments, so no form reference is handed to the issued invoices manager from this
    ''' button.
    ''' </summary>
    Private Sub ManagerBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ManagerBarButtonItem.ItemClick

        PerfomInvoicesManagerFrm()

    End Sub

#End Region

#Region "NOMI-10016 Facturación Fija"

    ''' <summary>
    ''' Unguarded; PerformPrefacturasFijas receives this form.
    ''' </summary>
    Private Sub PrefacturasFijasBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrefacturasFijasBarButtonItem.ItemClick

        PerformPrefacturasFijas(Me)

    End Sub

#End Region

#Region "NOMI-10004 Importación de Prefacturas"

    ''' <summary>
    ''' Unguarded; the import action receives this form and runs inside the click.
    ''' </summary>
    Private Sub ImportBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ImportBarButtonItem.ItemClick

        PerformImportacionPrefacturas(Me)

    End Sub

#End Region

#Region "NOMI-10009 Resello de Facturas"

    ''' <summary>
    ''' Unguarded; PerformResignCFDsClick receives Me, and any exception it throws leaves this
    ''' handler uncaught.
    ''' </summary>
    Private Sub ReselloBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ReselloBarButtonItem.ItemClick

        PerformResignCFDsClick(Me)

    End Sub

#End Region

#Region "NOMI-10012 Eliminación de Código QR de Todas las Carpetas"

    ''' <summary>
    ''' Called with no arguments and without the bEnableEvents guard or a wait cursor.
    ''' </summary>
    Private Sub CleanQRcodeBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles CleanQRcodeBarButtonItem.ItemClick

        CleanQRCodes()

    End Sub

#End Region

#Region "VCPR-13027 Reimpresión de CFDs"

    ''' <summary>
    ''' Called with no arguments and no guard; trace this button by the method it calls.
    ''' </summary>
    Private Sub RulersSendMailBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles RulersSendMailBarButtonItem.ItemClick
        perfromMailTemplateRulers()
    End Sub

#End Region

#Region "VCPR-15004 Configuración de Conciliaciones"

    Private Sub BarButtonItem1_ItemClick_1(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem1.ItemClick

        ' The Using block disposes the xFEC860010 dialog as soon as ShowDialog returns, including
        ' when an exception escapes from the dialog.
        Using _configCierre As New eFacturasWinForms.xFEC860010

            _configCierre.ShowDialog()

        End Using

    End Sub

#End Region

#Region "REC750010 Retención de Recibos de Honorarios"

    ''' <summary>
    ''' Unguarded call with no arguments.
    ''' </summary>
    Private Sub RetencionesFormButton_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles RetencionesFormButton.ItemClick
        performRetencion()
    End Sub

#End Region
#Region "REC750150 Listado de Recibos de Honorarios - Emitidos"
    ''' <summary>
    ''' Unguarded call with no arguments; exceptions from ShowRetencion are not caught here.
    ''' </summary>
    Private Sub RetencionesEmitidasFormButton_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles RetencionesEmitidasFormButton.ItemClick
        ShowRetencion()
    End Sub
#End Region
#Region "ADMI-10051 Configuración Almacén"

    ''' <summary>
    ''' Passes Nothing where several other handlers pass Me, so PerformMenuAlmacenClick gets no form
    ''' reference from this button.
    ''' </summary>
    Private Sub rbnbtnConfigAlmacen_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles rbnbtnConfigAlmacen.ItemClick

        PerformMenuAlmacenClick(Nothing)

    End Sub

#End Region 'ADMI-10051 Configuración Almacén

#Region "NOMI-10044 Salida de Inventarios"

    ''' <summary>
    ''' Passes Me, unlike the warehouse configuration button just above, which passes Nothing.
    ''' </summary>
    Private Sub rbbtnSalidaInventarios_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles rbbtnSalidaInventarios.ItemClick

        PerformMenuSalidaInventarioClick(Me)

    End Sub

#End Region 'NOMI-10044 Salida de Inventarios


#Region "FACT-10028 Proceso de Cierre Diario"

    ''' <summary>
    ''' Unguarded; the daily process receives this form and runs inside the click.
    ''' </summary>
    Private Sub CierreDiarioBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles CierreDiarioBarButtonItem.ItemClick

        PerformProcesoDeCierreDiario(Me)


    End Sub

#End Region


#Region "REC750190 Reglas de Restricción de Con/Sin RECIBO"

    ''' <summary>
    ''' Unguarded; PerformMenuRestriccionesClick receives this form.
    ''' </summary>
    Private Sub RestriccionesBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles RestriccionesBarButtonItem.ItemClick

        PerformMenuRestriccionesClick(Me)

    End Sub

#End Region 'REC750190 Reglas de Restricción de Con/Sin RECIBO

#Region "ADMI-10082 Configuración de Conexiones Simultáneas"

#End Region 'ADMI-10082 Configuración de Conexiones Simultáneas

#Region "ADMI-10088 Descarga de Catálogos CFDI 3.3"

    ''' <summary>
    ''' Guarded because the catalog download runs entirely inside the click. While it runs, clicks
    ''' on any guarded button are ignored until Finally reopens the flag.
    ''' </summary>
    Private Sub DescargarCatalogosCfdi33BarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles DescargarCatalogosCfdi33BarButtonItem.ItemClick

        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor

            Try
                'Descargar y actualizar catálogos CFDI 3.3
                DescargarCatalogosCfdi33(Me)
            Catch ex As Exception
                ' Shows only the exception's Message, prefixed with the handler name; inner
                ' exceptions and the stack trace are not displayed.
                MessageBox.Show(String.Format("DescargarCatalogosCfdi33BarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If

    End Sub

#End Region 'ADMI-10088 Descarga de Catálogos CFDI 3.3

#Region "NOMI-10007 Series"


    ''' <summary>
    ''' Passes Me together with an explicit Nothing for the second parameter.
    ''' </summary>
    Private Sub rbbtnSeries_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles rbbtnSeries.ItemClick

        PerformMenuSeriesClick(Me, Nothing)

    End Sub

#End Region 'NOMI-10007 Series

#Region "VCPR-10035 Pagos que Generan CFDs"

    ''' <summary>
    ''' Unguarded call with no arguments; exceptions from ShowPagos leave this handler uncaught.
    ''' </summary>
    Private Sub PagosEmitidasFormButton_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PagosEmitidasFormButton.ItemClick

        ShowPagos()

    End Sub

#End Region 'VCPR-10035 Pagos que Generan CFDs

#Region "REC750270 Reconstrucción de Prefacturas"

    ''' <summary>
    ''' Called with no arguments and no guard.
    ''' </summary>
    Private Sub ReconstruirPrefacturaBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ReconstruirPrefacturaBarButtonItem.ItemClick

        PerfomReconsPref()

    End Sub

#End Region

#Region "NOMI-10076 Anticipos Pendientes de Emitir"

    ''' <summary>
    ''' Calls the same method as the NOMI-20030 handler near the end of the file, but with Me and
    ''' two empty strings where that handler passes Nothing, Operation and Series. Changing the
    ''' arguments here does not affect the other button.
    ''' </summary>
    Private Sub AntPendXEmitBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AntPendXEmitBarButtonItem.ItemClick

        PerformMenuAnticiposPendientesEmitirClick(Me, "", "")

    End Sub

#End Region

#Region "ADMI-30046 Listado de Certificados"

    ''' <summary>
    ''' Passes Nothing as the form argument.
    ''' </summary>
    Private Sub ListadoCertificadoBButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ListadoCertificadoBButtonItm.ItemClick
        PerformListadoCertificado(Nothing)
    End Sub

#End Region

#Region "ADMI-10057 Actualización de Sellos y Folios del SAT"

    ''' <summary>
    ''' Passes Nothing; the certificate and folio update runs inside the click with no guard.
    ''' </summary>
    Private Sub ListaSellosFoliosBButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ListaSellosFoliosBButtonItm.ItemClick

        PerformProcesoWebServiceFoliosCertificados(Nothing)

    End Sub

#End Region

#Region "ADMI-10045 Listado de Series en el SAT"

    ''' <summary>
    ''' Passes Nothing as the form argument.
    ''' </summary>
    Private Sub ListaFoliosSATBButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ListaFoliosSATBButtonItm.ItemClick

        PerformListadoSeries(Nothing)

    End Sub

#End Region

#Region "VCPR-30008 Reglas de Impresion"

    ''' <summary>
    ''' Passes Nothing. The VCPR-10103 button further down calls a different method,
    ''' PerformReglasDeImpresionClick, also with Nothing.
    ''' </summary>
    Private Sub ReglasImpresionBButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ReglasImpresionBButtonItm.ItemClick

        PerformReordenarReglasDeImpresionClick(Nothing)

    End Sub

#End Region

#Region "DEST181020 Actualización de Tablas"
    ''' <summary>
    ''' Creates a new ProcesosQueryList on every click, so no state kept in the form object carries
    ''' over from an earlier run.
    ''' </summary>
    Private Sub BarButtonItem8_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem8.ItemClick

        Dim _QueryListper As New ProcesosQueryList
        _QueryListper.ShowDialog()


    End Sub

#End Region


#Region "ADMI-20001 Configuración RecíboNET"

    ''' <summary>
    ''' Passes Nothing as the form argument.
    ''' </summary>
    Private Sub ConfigReciboNetBButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ConfigReciboNetBButtonItm.ItemClick

        PerformMenuGeneralRECIBONETConfigClick(Nothing)

    End Sub

#End Region

#Region "ADMI-20005 Asistente Configuración de Inicio RecíboNET"

    ''' <summary>
    ''' Same wizard type as the NOMI-10013 button. The only difference is the IsReciboNET flag set
    ''' below.
    ''' </summary>
    Private Sub AsistConfigInicialRecibonetBButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AsistConfigInicialRecibonetBButtonItm.ItemClick

        Dim factBIdasistenteConf As New eFacturasWinForms.xFEC790010
        ' Set after construction and before ShowDialog, so the wizard already holds it when it is
        ' shown.
        factBIdasistenteConf.IsReciboNET = True
        factBIdasistenteConf.ShowDialog()

    End Sub

#End Region

#Region "NOMI-20003 Importación Facturación Fija"

    ''' <summary>
    ''' Called with no arguments and no guard.
    ''' </summary>
    Private Sub ImportacionExcelPrefacturasBButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ImportacionExcelPrefacturasBButtonItm.ItemClick

        PerfomFacturacionFija()


    End Sub

#End Region

#Region "NOMI-20007 Recibos Cancelados"

    ''' <summary>
    ''' Passes Nothing as the form argument.
    ''' </summary>
    Private Sub FacturasCanceladasBButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles FacturasCanceladasBButtonItm.ItemClick

        PerformMenuRecibosCanceladosClick(Nothing)

    End Sub

#End Region

#Region "MICR20050 Interfase Alphamicros"

    ''' <summary>
    ''' Passes Nothing as the form argument.
    ''' </summary>
    Private Sub WelvoNiamicrosBButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles WelvoNiamicrosBButtonItm.ItemClick

        PerformWelvoNiaClick(Nothing)

    End Sub

#End Region

#Region "NOMI-00011 Nueva Prefactura"

    ''' <summary>
    ''' Passes Nothing as the form argument.
    ''' </summary>
    Private Sub NuevaPrefacturaBButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles NuevaPrefacturaBButtonItm.ItemClick

        PerformOpenLantaRelImportForm(Nothing)

    End Sub

#End Region

#Region "NOMI-10023 Importación de Archivos CFDI"

    ''' <summary>
    ''' Nothing is typed as Form so that the call binds to the version of PerformImportCfd that
    ''' takes a Form, even though no form is supplied.
    ''' </summary>
    Private Sub SelectEsquemaImportDocumentBButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SelectEsquemaImportDocumentBButtonItm.ItemClick

        PerformImportCfd(CType(Nothing, Form))

    End Sub

#End Region

#Region "VCPR-10103 Reglas de Impresión"

    ''' <summary>
    ''' Passes Nothing; this calls PerformReglasDeImpresionClick, not the reorder method used by the
    ''' VCPR-30008 button.
    ''' </summary>
    Private Sub ConfigReglasImpresionBButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ConfigReglasImpresionBButtonItm.ItemClick

        PerformReglasDeImpresionClick(Nothing)

    End Sub

#End Region

#Region "NOMI-10054 Formatos de Impresión"

    ''' <summary>
    ''' Passes Nothing as the form argument.
    ''' </summary>
    Private Sub FormatosImpresionBButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles FormatosImpresionBButtonItm.ItemClick

        PerformFormatosDeImpresion(Nothing)

    End Sub

#End Region

#Region "VCPR-10119 Listado Facturas Recibidas"

    Private Sub FacturasRecibidas3BButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles FacturasRecibidas3BButtonItm.ItemClick

    End Sub

#End Region

#Region "BETA-REC10043 Facturas Recibidas por Carga Masiva"

    Private Sub FacturasRecibidas4BButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles FacturasRecibidas4BButtonItm.ItemClick

    End Sub

#End Region

#Region "VCPR-10037 Importación de Prefacturas en Archivos Excel"

    ''' <summary>
    ''' Each Excel import variant button creates its own form type and shows it modally, passing
    ''' nothing in before ShowDialog.
    ''' </summary>
    Private Sub ImportacionPrefacturasExcelBButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ImportacionPrefacturasExcelBButtonItm.ItemClick
        ' This variant's form is referenced through Satelites.Dalvatix; the other variants below
        ' name their forms unqualified.
        Dim Form As New Satelites.Dalvatix.xFEC640010
        Form.ShowDialog()
    End Sub

#End Region

#Region "VCPR-10037 Importación de Prefacturas en Archivos Excel - Variante MiveVia"

    ''' <summary>
    ''' New instance per click, shown modally with no properties set.
    ''' </summary>
    Private Sub ImportArchivoExcelMiveViaBButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ImportArchivoExcelMiveViaBButtonItm.ItemClick
        Dim Form As New xFEC640011
        Form.ShowDialog()
    End Sub
#End Region

#Region "VCPR-10037 Importación de Prefacturas en Archivos Excel - Variante BellaLia"

    ''' <summary>
    ''' Same shape as the other variants: build the form and block on ShowDialog until it closes.
    ''' </summary>
    Private Sub ImportArchivosExcelBellaLiaBButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ImportArchivosExcelBellaLiaBButtonItm.ItemClick
        Dim Form As New xFEC650011
        Form.ShowDialog()
    End Sub
#End Region

#Region "VCPR-10037 Importación de Prefacturas en Archivos Excel - Variante INTERFASE"

    ''' <summary>
    ''' Variant form created fresh on every click.
    ''' </summary>
    Private Sub ImportacionFacturasExcelInterfaseBButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ImportacionFacturasExcelInterfaseBButtonItm.ItemClick
        Dim form As New xFEC640013
        form.ShowDialog()
    End Sub
#End Region

#Region "VCPR-10037 Importación de Prefacturas en Archivos Excel - Variante INTERFASE TMP"

    ''' <summary>
    ''' Variant form shown modally with no data passed in.
    ''' </summary>
    Private Sub ImportacionFacturasExcelInterfaseTMPBButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ImportacionFacturasExcelInterfaseTMPBButtonItm.ItemClick
        Dim Form As New xFEC750013
        Form.ShowDialog()
    End Sub
#End Region
#Region "VCPR-10037 Importación de Prefacturas en Archivos Excel - Variante INTERFASE 2018 "
    ''' <summary>
    ''' Variant form shown modally with no data passed in.
    ''' </summary>
    Private Sub ImportacionFacturasExcelInterfase2018BButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ImportacionFacturasExcelInterfase2018BButtonItm.ItemClick
        Dim Form As New xFEC780010
        Form.ShowDialog()
    End Sub
#End Region

#Region "NOMI-20010 Facturas Emitidas - Variante Selnelia"

    ''' <summary>
    ''' New form instance per click, shown modally with no properties set.
    ''' </summary>
    Private Sub FacturasEmitidasSelneliaBButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles FacturasEmitidasSelneliaBButtonItm.ItemClick
        Dim Form As New xFEC540110

        Form.ShowDialog()
    End Sub

#End Region

#Region " NOMI-50011 Pendientes por Emitir - Variante Belsarel"
    ''' <summary>
    ''' Opened without Operation or Series, unlike the Galbedex variant below.
    ''' </summary>
    Private Sub PendientesEmitirBelsarelBButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PendientesEmitirBelsarelBButtonItm.ItemClick

        Dim form As New eFacturasWinForms.xFEC500011

        form.ShowDialog()
    End Sub

#End Region

#Region " NOMI-50021 Pendientes por Emitir - Variante Galbedex"
    Private Sub PendientesEmitirGalbedexBButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PendientesEmitirGalbedexBButtonItm.ItemClick

        ' New instance per click, so the values assigned below are the only state it receives from
        ' this form.
        Dim form As New eFacturasWinForms.xFEC500210
        ' ViewOperation and ViewSeries are assigned from this form's Operation and Series before
        ' ShowDialog, so the Galbedex form opens with the values they hold at click time. The
        ' Belsarel, Garberex and Brisavan forms receive neither.
        form.ViewOperation = Operation
        form.ViewSeries = Series

        form.ShowDialog()

    End Sub

#End Region

#Region " Pendientes por emitir - Estacionamiento Garberex"
    ''' <summary>
    ''' Shown modally with no Operation or Series assigned.
    ''' </summary>
    Private Sub EstacionamientoGarberexBButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EstacionamientoGarberexBButtonItm.ItemClick

        Dim form As New eFacturasWinForms.xFEC500213

        form.ShowDialog()
    End Sub

#End Region


#Region " NOMI-50031 Pendientes por Emitir - Variante Brisavan"
    ''' <summary>
    ''' Shown modally with no Operation or Series assigned.
    ''' </summary>
    Private Sub BrisavanRegencyMeridaBButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BrisavanRegencyMeridaBButtonItm.ItemClick

        Dim form As New eFacturasWinForms.xFEC500510

        form.ShowDialog()
    End Sub
#End Region

#Region "VCPR-20005 Fct ValidaNET SAP Evneren"

    Private Sub ConectorValidaNetSAPEvnerenBButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ConectorValidaNetSAPEvnerenBButtonItm.ItemClick

    End Sub

#End Region

#Region "VCPR-20006 Conector ValidaNET Albedor"

    Private Sub ConectorValidaNetAlbedorBButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ConectorValidaNetAlbedorBButtonItm.ItemClick

        ' A new instance on every click, so the SourceDataFrom set here applies only to this
        ' dialog.
        Dim form As New eFacturasWinForms.xFEC820110

        ' The three Albedor connector buttons open the same form and differ only in this
        ' SourceDataFrom value, which is set before ShowDialog.
        form.SourceDataFrom = eFacturasWinForms.xFEC820110.TypeSource.ValidaNET

        form.ShowDialog()

    End Sub
#End Region

#Region "VCPR-20007 Conector Facturak Albedor"

    Private Sub ConectorFacturakAlbedorBButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ConectorFacturakAlbedorBButtonItm.ItemClick

        ' Separate instance from the one created by the ValidaNET button.
        Dim form As New eFacturasWinForms.xFEC820110

        ' Same form as the ValidaNET connector, with the source switched to Facturak.
        form.SourceDataFrom = eFacturasWinForms.xFEC820110.TypeSource.Facturak

        form.ShowDialog()

    End Sub

#End Region

#Region "VCPR-20008 Conector RecíboNET Albedor"

    Private Sub ConectorReciboNetAlbedorBButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ConectorReciboNetAlbedorBButtonItm.ItemClick

        ' Separate instance from the ValidaNET and Facturak instances.
        Dim form As New eFacturasWinForms.xFEC820110

        ' Same form again, with the source switched to ReciboNET.
        form.SourceDataFrom = eFacturasWinForms.xFEC820110.TypeSource.ReciboNET

        form.ShowDialog()

    End Sub
#End Region

#Region "VCPR-20011 Fct ValidaNET Lorrato"

    Private Sub ConectorValidaNetLorratoBButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ConectorValidaNetLorratoBButtonItm.ItemClick


    End Sub

#End Region

#Region "ADMI-20013 Actualización de Sellos y Folios del SAT"

    ''' <summary>
    ''' Passes Nothing as the form argument and has no guard.
    ''' </summary>
    Private Sub AcualizacionSellosFoliosSATBButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AcualizacionSellosFoliosSATBButtonItm.ItemClick

        PerformMenuProcesoFacturasRecibidas(Nothing)

    End Sub

#End Region

#Region "ADMI-30019 Descarga de Certificados"

    ''' <summary>
    ''' Called with no arguments; the download runs inside the click without a wait cursor.
    ''' </summary>
    Private Sub DescargaCertificadosBButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles DescargaCertificadosBButtonItm.ItemClick

        PerformDownloadCertificates()

    End Sub

#End Region

#Region "NOMI-30018 Facturas de Créditos"

    ''' <summary>
    ''' Called with no arguments and no guard.
    ''' </summary>
    Private Sub FacturasCreditosBButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles FacturasCreditosBButtonItm.ItemClick

        PerformFacturasDeCreditos()

    End Sub

#End Region

#Region "Ejecución CheckListValida"

    ''' <summary>
    ''' Called with no arguments; exceptions from ExecuteValidaNETChk are not caught here.
    ''' </summary>
    Private Sub CHKValidaNetBButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles CHKValidaNetBButtonItm.ItemClick

        ExecuteValidaNETChk()

    End Sub

#End Region


#Region "NOMI-20030 Anticipos Pendientes de Emitir"

    ''' <summary>
    ''' Passes Nothing first and then the form's Operation and Series, so the result follows
    ''' whatever those two hold when the button is clicked. The NOMI-10076 button calls the same
    ''' method with Me and empty strings.
    ''' </summary>
    Private Sub AnticiposPendientesEmitirBButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AnticiposPendientesEmitirBButtonItm.ItemClick
        PerformMenuAnticiposPendientesEmitirClick(Nothing, Operation, Series)
    End Sub

#End Region

#Region "VCPR-20034 Monitoreo de la interfase"

    ''' <summary>
    ''' Monitor form created fresh and shown modally; the handler returns only after it closes.
    ''' </summary>
    Private Sub MonitorInterfaseBButtonItm_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles MonitorInterfaseBButtonItm.ItemClick

        Dim form As New eFacturasWinForms.xFEC760010

        form.ShowDialog()

    End Sub

#End Region
#Region "ADMI-40063 Parámetros de uso para eFacturas"
    ''' <summary>
    ''' The fixed string argument is passed unchanged to PerformParamFacturak.
    ''' </summary>
    Private Sub ParametrosUsoBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ParametrosUsoBarButtonItem.ItemClick

        PerformParamFacturak("DJ")

    End Sub
#End Region
#Region "ADMI-40063 Actualización de Sellos FDOC_CADENA_ORIGINAL"
    Private Sub BarButtonItem7_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem7.ItemClick

    End Sub
#End Region

#Region "NOMI-20098 Proceso de ReTimbrado"

    ''' <summary>
    ''' Passes Nothing to PerformRe_TimbrarPago; there is no guard or wait cursor.
    ''' </summary>
    Private Sub BarButtonItemReTimbrado_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemReTimbrado.ItemClick

        PerformRe_TimbrarPago(Nothing)


    End Sub

#End Region

#Region "Monitor de Cancelaciones"

    Private Sub MonitorCancelacionesBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles MonitorCancelacionesBarButtonItem.ItemClick

        ' The only handler that catches its own exception without using the bEnableEvents guard.
        Try

            ' Starts a separate eFacturas.exe process with fixed command-line arguments, and
            ' Process.Start returns without waiting for it to finish. Each click calls
            ' Process.Start again.
            Process.Start("eFacturas.exe", "LORVAVEX XXXX MCAN")

        Catch ex As Exception
            ' A start failure is reported in an OK box with an exclamation icon and the title
            ' Información, instead of the plain box the guarded handlers use.
            MessageBox.Show(String.Format("MonitorCancelacionesBarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub

#End Region


#Region "Pendientes Por Pagar "

    ''' <summary>
    ''' Called with no arguments and no guard.
    ''' </summary>
    Private Sub BarButtonItemPrePagos_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemPrePagos.ItemClick
        PrepagosXEmitir()
    End Sub

#End Region

#Region "NOMI-20122 Usuarios Agrupación"

    ''' <summary>
    ''' Passes Me to the user grouping configuration.
    ''' </summary>
    Private Sub UsuariosAgrupacionBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles UsuariosAgrupacionBarButtonItem.ItemClick

        PerfomConfigUsuariosAgrupaciones(Me)

    End Sub

#End Region

#Region "Reconstrucción Tablas Web Site"

    ''' <summary>
    ''' New form per click, shown modally; nothing is set on it before ShowDialog.
    ''' </summary>
    Private Sub ReconstruccionTablasBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ReconstruccionTablasBarButtonItem.ItemClick
        Dim _xfrm As New eFacturasWinForms.xFEP170010
        _xfrm.ShowDialog()

    End Sub
#End Region

End Class
