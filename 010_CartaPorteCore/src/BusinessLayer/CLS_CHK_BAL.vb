' Registers the CartaPorte module with a host setup framework. It lists every book structure the
' module needs, then runs the setup that creates or adjusts tables, default records, subsets,
' stored procedures, reports, helps, labels, menus and ribbon entries. GetDefaultBookStruct only
' assembles and returns the list. ExecuteAssemblyBookStructure does the work inside one set of
' connections and transactions, which it shares through SqlHelper.CHKConnections; it commits at
' the end or rolls back on any exception. The private helpers are called only from that run, after
' the base structure step, and SetStatusMessage reports progress through ProgressTable and
' OnStatusMessageChange.
Imports System.Drawing
Imports LORVAVEX.MINETRA
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports CartaPorteCore.BusinessLayer.Catalogos

Namespace BusinessLayer
''' <summary>
''' Overrides CLS_AssemblyStructure's identity and structure members. The string from
''' GetAssemblyName, "CartaPorte", is passed as the owner argument to almost every structure, menu,
''' ribbon and fix call below, so changing it changes the value all of them receive.
''' </summary>
Public Class CLS_CHK_BAL
    Inherits CLS_AssemblyStructure

    ''' <summary>
    ''' Raised with Nothing as its arguments, so a handler gets no text from the event itself. The
    ''' current message is only available in row 0, column "Message", of ProgressTable, where
    ''' SetStatusMessage writes it just before raising.
    ''' </summary>
    Public Event OnStatusMessageChange As EventHandler

    ''' <summary>
    ''' Returns the fixed name used as the owner argument throughout. VerifyMenu appends ".exe" to
    ''' it, giving "CartaPorte.exe" as the program code of every menu option.
    ''' </summary>
    Public Overrides Function GetAssemblyName() As String
        Return "CartaPorte"
    End Function

    Public Overrides Function GetAssemblyDescription() As String
        Return "CartaPorte"
    End Function

    Public Overrides Function GetAssemblyIcon() As Image
        Return Nothing
    End Function

    ''' <summary>
    ''' The empty string returned here is passed as the URL argument of every menu option created in
    ''' VerifyMenu.
    ''' </summary>
    Public Overrides Function GetAssemblyUrl() As String
        Return ""
    End Function

    ''' <summary>
    ''' Builds the module's list of book structures. Company, invoicing and product books come
    ''' first, then cancellation, currency, addenda, mail and print books, then the tax catalogues,
    ''' then the carta porte catalogues and entity books, and finally configuration, interface, QR
    ''' and cancellation-reason books. Each entry comes from a BAL object created just for that
    ''' call. The list order is exactly the order of the Add calls.
    ''' </summary>
    Public Overrides Function GetDefaultBookStruct() As List(Of CLS_BookStructure)

        Dim Result As New List(Of CLS_BookStructure)

        '###### ============================================================== ###
        '### contabilidad se realizó en la configuración inicial
        '###### ============================================================== ###

        '###### ============================================================== ###
        '### Base de datos estructurada
        Dim busCompania As New DefaultBooks.CLS_CompaniaBAL
        ' Most structure calls receive the assembly name. The two calls directly below take no
        ' argument.
        Result.Add(busCompania.GetCompanyInfoBookStructure(Me.GetAssemblyName))

        Dim busTipoCFD As New Satelites.Facturak.CLS_TipoComprobanteBAL
        Result.Add(busTipoCFD.GetTipoOperacionBookStructure)

        Dim busTipoOperacion As New Satelites.Facturak.CLS_TipoOperacionBAL
        Result.Add(busTipoOperacion.GetTipoOperacionBookStructure)

        Dim busSucursal As New Satelites.Facturak.BusinessLayer.CLS_SucursalBAL
        Result.Add(busSucursal.GetSucursalesBookStructure(Me.GetAssemblyName))

        Dim busCertificado As New Satelites.Facturak.CLS_CertificadoBAL
        Result.Add(busCertificado.GetCertificateBookStructure(Me.GetAssemblyName))

        Dim busSerie As New Satelites.Facturak.BusinessLayer.CLS_SerieBAL
        Result.Add(busSerie.GetSeriesBookStructure(Me.GetAssemblyName))


        Dim busConfig As New Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL
        Result.Add(busConfig.GetBookStructure(Me.GetAssemblyName))

        Dim busSuc As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.Sucursal
        Result.Add(busSuc.GetSucursalBookStructure(Me.GetAssemblyName))

        Dim busCli As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client
        Result.Add(busCli.GetClientsBookStructure(Me.GetAssemblyName))

        Dim busProdCat As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductCategoryBAL
        Result.Add(busProdCat.GetBookStructure(Me.GetAssemblyName))

        Dim busProdServLE As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_ProductBAL
        Result.Add(busProdServLE.GetBookStructure(Me.GetAssemblyName))

        Dim busFolios As New Satelites.Facturak.BusinessLayer.CLS_FoliosControlBAL
        Result.Add(busFolios.GetBookStructure(Me.GetAssemblyName))

        Dim busTipoRelacion As New Satelites.Facturak.BusinessLayer.CLS_TipoRelacionBAL
        Result.Add(busTipoRelacion.GetBookStructure(Me.GetAssemblyName))

        Dim busDocumentoRelacion As New Satelites.Facturak.CLS_DocumentoRelacionBAL
        Result.Add(busDocumentoRelacion.GetBookStructure(Me.GetAssemblyName))

        ' Unlike its neighbours, the CLS_ConfiguracionPacBAL structure comes from a Shared method,
        ' so no instance is created.
        Result.Add(Satelites.Facturak.BusinessLayer.CLS_ConfiguracionPacBAL.GetBookStructure(Me.GetAssemblyName))

        Dim busUserSeries As New Satelites.Facturak.BusinessLayer.CLS_UserSerieBAL
        Result.Add(busUserSeries.GetBookStructure(Me.GetAssemblyName))

        Dim busUserSucursal = New Satelites.Facturak.BusinessLayer.CLS_UserSucursalBAL
        Result.Add(busUserSucursal.GetBookStructure(Me.GetAssemblyName))

        Dim busQR = New Satelites.Facturak.BusinessLayer.CLS_QRCodeBAL
        Result.Add(busQR.GetBookStructure(Me.GetAssemblyName))

        '###### ============================================================== ###
        '### Conversiones de Versiones
        Dim busFacturasCancel = New Satelites.Facturak.BusinessLayer.CLS_FacturasCancelacion_BAL
        Result.Add(busFacturasCancel.GetBookStructure(Me.GetAssemblyName))

        Dim busCoin = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_Currency
        Result.Add(busCoin.GetBookStructure(Me.GetAssemblyName))

        '### Adendas
        Dim busAddendaType = New Satelites.Facturak.BusinessLayer.CLS_AddendaTypeBAL
        Result.Add(busAddendaType.GetBookStructure(Me.GetAssemblyName))

        Dim busAdenda = New Satelites.Facturak.BusinessLayer.CLS_AddendaBAL
        Result.Add(busAdenda.GetBookStructure(Me.GetAssemblyName))

        '###### ============================================================== ###
        '### Envio de datos por correo
        Dim bus2 As New Satelites.Facturak.BusinessLayer.CLS_EmailRulerBAL
        Result.Add(bus2.GetBookStructure(Me.GetAssemblyName))

        Dim busPrtTmp As New Satelites.Facturak.BusinessLayer.CLS_MailTemplateBAL
        Result.Add(busPrtTmp.GetEmailBookStructure(Me.GetAssemblyName))

        '###### ============================================================== ###
        '### Impresión automática
        Dim bus3 As New Satelites.Facturak.CLS_PrintTemplateBAL
        Result.Add(bus3.GetPrintTemplatesBookStructure(Me.GetAssemblyName))
        Dim bus4 As New Satelites.Facturak.CLS_PrintRuleBAL
        Result.Add(bus4.GetPrintRulesBookStructure(Me.GetAssemblyName))

        '###### ============================================================== ###
        '### Catalagos
        Dim busCFDI33CFDIAduana As New Satelites.Facturak.BusinessLayer.CLS_CFDIAduanaBAL
        Dim busCFDI33CFDIClaveProdServ As New Satelites.Facturak.BusinessLayer.CLS_CFDIClaveProdServBAL
        Dim busCFDI33CFDIClaveUnidad As New Satelites.Facturak.BusinessLayer.CLS_CFDIClaveUnidadBAL
        Dim busCFDI33CFDICodigoPostal As New Satelites.Facturak.BusinessLayer.CLS_CFDICodigoPostalBAL
        Dim busCFDI33CFDICodigoPostal2 As New Satelites.Facturak.BusinessLayer.CLS_CFDICodigoPostal2BAL
        Dim busCFDI33CFDIFormaPago As New Satelites.Facturak.BusinessLayer.CLS_CFDIFormaPagoBAL
        Dim busCFDI33CFDIImpuesto As New Satelites.Facturak.BusinessLayer.CLS_CFDIImpuestoBAL
        Dim busCFDI33CFDIMetodoPago As New Satelites.Facturak.BusinessLayer.CLS_CFDIMetodoPagoBAL
        Dim busCFDI33CFDIMoneda As New Satelites.Facturak.BusinessLayer.CLS_CFDIMonedaBAL
        Dim busCFDI33CFDINumPedimentoAduana As New Satelites.Facturak.BusinessLayer.CLS_CFDINumPedimentoAduanaBAL
        ' This type and CLS_CFDIObjetoImpuestoBAL live in a namespace ending in Business rather
        ' than BusinessLayer. Mind this when adding or moving catalogue types.
        Dim busCFDI33CFDIPais As New Satelites.Facturak.Business.CLS_CFDIPaisBAL
        Dim busCFDI33CFDIPatenteAduanal As New Satelites.Facturak.BusinessLayer.CLS_CFDIPatenteAduanalBAL
        Dim busCFDI33CFDIRegimenFiscal As New Satelites.Facturak.BusinessLayer.CLS_CFDIRegimenFiscalBAL
        Dim busCFDI33CFDITipoComprobante As New Satelites.Facturak.BusinessLayer.CLS_CFDITipoComprobanteBAL
        Dim busCFDI33CFDITipoFactor As New Satelites.Facturak.BusinessLayer.CLS_CFDITipoFactorBAL
        Dim busCFDI33CFDITipoRelacion As New Satelites.Facturak.BusinessLayer.CLS_CFDITipoRelacionBAL
        Dim busCFDI33CFDIUsoCfdi As New Satelites.Facturak.BusinessLayer.CLS_CFDIUsoCfdiBAL
        Dim busCFDI33CFDIExportacion As New Satelites.Facturak.BusinessLayer.CLS_CFDIExportacionBAL
        Dim busCFDI33CFDIPeriodicidad As New Satelites.Facturak.BusinessLayer.CLS_CFDIPeriodicidadBAL
        Dim busCFDI33CFDIMeses As New Satelites.Facturak.BusinessLayer.CLS_CDFIMesesBAL
        Dim busCFDI33CFDIObjetoImpuesto As New Satelites.Facturak.Business.CLS_CFDIObjetoImpuestoBAL

        Dim busCCEColonia As New Satelites.Facturak.BusinessLayer.CLS_CCEColoniaBAL
        Dim busCCEEstado As New Satelites.Facturak.BusinessLayer.CLS_CCEEstadoBAL
        Dim busCCEIncoterm As New Satelites.Facturak.BusinessLayer.CLS_CCEIncotermBAL
        Dim busCCELocalidad As New Satelites.Facturak.BusinessLayer.CLS_CCELocalidadBAL
        Dim busCCEMotivoTraslado As New Satelites.Facturak.BusinessLayer.CLS_CCEMotivoTrasladoBAL
        Dim busCCEMunicipio As New Satelites.Facturak.BusinessLayer.CLS_CCEMunicipioBAL
        Dim busCCEUnidadAduana As New Satelites.Facturak.BusinessLayer.CLS_CCEUnidadAduanaBAL
        Dim busCCEFraccionArancelaria As New Satelites.Facturak.BusinessLayer.CLS_CCEFraccionArancelariaBAL


        'CagaPorte
        Result.Add(busCFDI33CFDIAduana.GetBookStructure(Me.GetAssemblyName))
        Result.Add(busCFDI33CFDIClaveProdServ.GetBookStructure(Me.GetAssemblyName))
        Result.Add(busCFDI33CFDIClaveUnidad.GetBookStructure(Me.GetAssemblyName))
        Result.Add(busCFDI33CFDICodigoPostal.GetBookStructure(Me.GetAssemblyName))
        Result.Add(busCFDI33CFDICodigoPostal2.GetBookStructure(Me.GetAssemblyName))
        Result.Add(busCFDI33CFDIFormaPago.GetBookStructure(Me.GetAssemblyName))
        Result.Add(busCFDI33CFDIImpuesto.GetBookStructure(Me.GetAssemblyName))
        Result.Add(busCFDI33CFDIMetodoPago.GetBookStructure(Me.GetAssemblyName))
        Result.Add(busCFDI33CFDIMoneda.GetBookStructure(Me.GetAssemblyName))
        Result.Add(busCFDI33CFDINumPedimentoAduana.GetBookStructure(Me.GetAssemblyName))
        Result.Add(busCFDI33CFDIPais.GetBookStructure(Me.GetAssemblyName))
        Result.Add(busCFDI33CFDIPatenteAduanal.GetBookStructure(Me.GetAssemblyName))
        Result.Add(busCFDI33CFDIRegimenFiscal.GetBookStructure(Me.GetAssemblyName))
        Result.Add(busCFDI33CFDITipoComprobante.GetBookStructure(Me.GetAssemblyName))
        Result.Add(busCFDI33CFDITipoFactor.GetBookStructure(Me.GetAssemblyName))
        Result.Add(busCFDI33CFDITipoRelacion.GetBookStructure(Me.GetAssemblyName))
        Result.Add(busCFDI33CFDIUsoCfdi.GetBookStructure(Me.GetAssemblyName))
        Result.Add(busCFDI33CFDIExportacion.GetBookStructure(Me.GetAssemblyName))
        Result.Add(busCFDI33CFDIPeriodicidad.GetBookStructure(Me.GetAssemblyName))
        Result.Add(busCFDI33CFDIMeses.GetBookStructure(Me.GetAssemblyName))
        Result.Add(busCFDI33CFDIObjetoImpuesto.GetBookStructure(Me.GetAssemblyName))

        Result.Add(busCCEColonia.GetBookStructure(Me.GetAssemblyName))
        Result.Add(busCCEEstado.GetBookStructure(Me.GetAssemblyName))
        Result.Add(busCCEIncoterm.GetBookStructure(Me.GetAssemblyName))
        Result.Add(busCCELocalidad.GetBookStructure(Me.GetAssemblyName))
        Result.Add(busCCEMotivoTraslado.GetBookStructure(Me.GetAssemblyName))
        Result.Add(busCCEMunicipio.GetBookStructure(Me.GetAssemblyName))
        Result.Add(busCCEUnidadAduana.GetBookStructure(Me.GetAssemblyName))
        Result.Add(busCCEFraccionArancelaria.GetBookStructure(Me.GetAssemblyName))

        '############### CARTA PORTE
        Result.Add(New Catalogos.CLS_RegimenAduanero_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New Catalogos.CLS_DocumentoAduanero_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New Catalogos.CLS_TipoMateria_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New Catalogos.CLS_SectorCOFEPRIS_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New Catalogos.CLS_FormaFarmaceutica_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New Catalogos.CLS_CondicionesEspeciales_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New Catalogos.CLS_RegistroISTMO_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New Catalogos.CLS_ClaveProdServCP_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New Catalogos.CLS_ClaveProdSTCC_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New Catalogos.CLS_ClaveTipoCarga_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New Catalogos.CLS_ClaveUnidadPeso_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New Catalogos.CLS_ConfigAutoTransporte_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New Catalogos.CLS_Contenedor_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New Catalogos.CLS_ContenedorMaritimo_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New Catalogos.CLS_CveTransporte_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New Catalogos.CLS_DerechosDePaso_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New Catalogos.CLS_Estaciones_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New Catalogos.CLS_MaterialPeligroso_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New Catalogos.CLS_NumAutorizacionNaviero_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New Catalogos.CLS_SubTipoRem_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New Catalogos.CLS_TipoCarro_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New Catalogos.CLS_TipoDeServicio_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New Catalogos.CLS_TipoEmbalaje_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New Catalogos.CLS_TipoEstacion_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New Catalogos.CLS_TipoPermiso_BAL().GetBookStructure(Me.GetAssemblyName))

        Result.Add(New Catalogos.CLS_CodigoTransporteAereo_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New Catalogos.CLS_ConfigMaritima_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New Catalogos.CLS_Localidad_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New Catalogos.CLS_Municipio_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New Catalogos.CLS_Colonia_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New Catalogos.CLS_TipoDeTrafico_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New Catalogos.CLS_ParteTransporte_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New Catalogos.CLS_FiguraTransporte_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New Catalogos.CLS_CartaPorteCatalogosVersiones_BAL().GetBookStructure(Me.GetAssemblyName))

        '############### Operador
        Result.Add(New CLS_CartaPorteOperador_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New CLS_CartaPortePropietario_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New CLS_CartaPorteArrendatario_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New CLS_CartaPorteNotificado_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New CLS_CartaPortePedimento_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New CLS_CartaPorteGuiaIdentificacion_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New CLS_CartaPorteAutoTransporteFederal_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New CLS_CartaPorteTransporteMaritimo_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New CLS_CartaPorteTransporteAereo_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New CLS_CartaPorteTransporteFerroviario_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New CLS_CartaPorteTransporteFerroviarioCarro_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New CLS_CartaPorteUbicacion_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New CLS_CartaPorteMercancia_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New CLS_CartaPorteRegimenAduaneroCCP_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New CLS_CartaPorteRemolqueCCP_BAL().GetBookStructure(Me.GetAssemblyName))

        Result.Add(New CLS_ComplementoCartaPorte_BAL().GetBookStructure(Me.GetAssemblyName))

        ' The seven CLS_e* classes get their own structures here. The same seven classes also get
        ' default subsets in VerifySubConjuntos and help entries in CreateHelpBooks.
        Result.Add(New CLS_eOperador_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New CLS_ePropietario_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New CLS_eArrendatario_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New CLS_eNotificado_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New CLS_eUbicacion_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New CLS_eAutoTransporteFederal_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New CLS_eMercancia_BAL().GetBookStructure(Me.GetAssemblyName))

        Result.Add(New CLS_EDICartaPorte_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New CLS_GeneralConfig_BAL().GetBookStructure(Me.GetAssemblyName))

        Result.Add(New CLS_AyudasGenerales_BAL().GetBookStructure(Me.GetAssemblyName))
        Result.Add(New CLS_RelacionSerieIntegrador_BAL().GetBookStructure(Me.GetAssemblyName))

        Result.Add(New Satelites.Facturak.CLS_ConfiguracionBAL().GetBookStructure(Me.GetAssemblyName))

        Result.Add(New Satelites.Facturak.BusinessLayer.Interfaces.CLS_BitacoraWelvoNiaBAL().GetBookStructure(Me.GetAssemblyName))

        Result.Add(New CLS_CP_QRCode_BAL().GetBookStructure(Me.GetAssemblyName))

        ' The CLS_CFDIMotivoCancelacionBAL structure is added last. Another instance of the same
        ' type later supplies, through GetData, the rows that ExecuteAssemblyBookStructure saves
        ' as the "MotivoCancelacion" catalogue.
        Dim busCFDIMotivoCancel As New Satelites.Facturak.BusinessLayer.CLS_CFDIMotivoCancelacionBAL
        Result.Add(busCFDIMotivoCancel.GetBookStructure(Me.GetAssemblyName))

        Return Result
    End Function

    ''' <summary>
    ''' Runs the whole module setup as one unit of work and returns the integer from the base
    ''' implementation. The order is: open connections and transactions, share them through
    ''' SqlHelper, run the base structure step, apply fixes, create and alter tables, ensure default
    ''' records, then build subsets, stored procedures, reports, helps, complementary controls,
    ''' menus and ribbon, and commit. Any exception along the way triggers the rollback. When no
    ''' connection could be obtained, it returns 0 without running any step.
    ''' </summary>
    Public Overrides Function ExecuteAssemblyBookStructure() As Integer

        ' Stays 0 unless the base step returns. That 0 is also what the early exit returns.
        Dim Result As Integer = 0

        '#### Creamos las conexiones a las bases de datos
        Dim connections As New LORVAVEX.EVRERA.Clases.CLS_CHKConnections
        ' The connection holder is declared before the Try because only then is it visible in the
        ' Catch for the rollback. StartConnectionsAndTransactions runs inside the Try, so a
        ' failure while opening also goes through the rollback path.
        Try

            '#### Iniciamos la transaccion.
            connections.StartConnectionsAndTransactions()

            ' Uses reflection over every public property of the holder. The method stops and
            ' returns 0 only when each property is Nothing; a single non-null property is enough
            ' to continue. This early return happens inside the Try, before the holder is shared,
            ' and neither CloseWithCommit nor CloseWithRollBack is called for it.
            If connections.GetType().GetProperties().All(Function(p) p.GetValue(connections) Is Nothing) Then Return Result

            ' This is set before any step below runs. The catch block rolls back this call's own
            ' connections, whether or not this assignment was reached.
            SqlHelper.CHKConnections = connections

            ' The base class does the generic book work while the shared connections are in place.
            ' Its integer becomes the method's return value. An exception there goes straight to
            ' the rollback, so the later steps only run after it returns.
            Result = MyBase.ExecuteAssemblyBookStructure()

            ' Each SetStatusMessage call only updates the progress text. Any failure inside it is
            ' swallowed and never interrupts the setup.
            SetStatusMessage("Realizando ajustes...")
            ' Fixes runs right after the base structure step and before any table alteration or
            ' default-record check. Whatever it changes is therefore in place for everything that
            ' follows.
            Fixes()

            '################ CONTROL DE FACTURAS
            Call Satelites.Facturak.BusinessLayer.Interfaces.CLS_InvoiceControlBAL.CreateInvoiceControlTable()

            SetStatusMessage("Ajustando books...")

            '################# BOOKS
            CLS_ComprobanteCartaPorte_BAL.VerifyDataBase()

            ' The certificate table is altered first, and CheckFields then runs against the table
            ' as altered.
            Dim busCertificates As New Satelites.Facturak.CLS_CertificadoBAL
            busCertificates.AlterTableCertificateTable()
            busCertificates.CheckFields()

            ' This instance is kept and reused further down for VerifyDefaultCFDTypes, so both
            ' calls go through one object.
            Dim busTipoCFD As New Satelites.Facturak.CLS_TipoComprobanteBAL
            busTipoCFD.AlterTableFieldReport()

            ' Both QR code classes alter their QR fields through Shared methods, the general one
            ' first and CLS_CP_QRCode_BAL second.
            Satelites.Facturak.BusinessLayer.CLS_QRCodeBAL.AlterTableFieldQRCode()
            CLS_CP_QRCode_BAL.AlterTableFieldQRCode()

            Dim busAddenda = New Satelites.Facturak.BusinessLayer.CLS_AddendaBAL
            busAddenda.AlterTableFieldAddenda()

            Dim busTemplate As New Satelites.Facturak.CLS_PrintTemplateBAL
            busTemplate.AlterTableFieldTemplate()

            '#################
            SetStatusMessage("Verificando registros default...")
            ' Default-record checks start only after all the table alterations above have returned
            ' in this run.
            Call busTipoCFD.VerifyDefaultCFDTypes()

            Dim busTipoOper As New Satelites.Facturak.CLS_TipoOperacionBAL
            ' VerifyDefaultCFDTypes is called on two different BAL types, first
            ' CLS_TipoComprobanteBAL and then CLS_TipoOperacionBAL.
            Call busTipoOper.VerifyDefaultCFDTypes()

            Call Satelites.Facturak.CLS_ClienteBAL.VerifyDefaultClients()

            Dim busProdCat = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductCategoryBAL
            Call busProdCat.VerifyDefaultCategories()


            Satelites.Facturak.CLS_ProductoBAL.VerifyDefaultProduct()


            Satelites.Facturak.BusinessLayer.CLS_ConfiguracionPacBAL.DefaultValue()

            Dim busRel = New Satelites.Facturak.BusinessLayer.CLS_TipoRelacionBAL
            Call busRel.VerifyDefault()


            Dim busCFDAyudas As New CLS_AyudasGenerales_BAL()
            busCFDAyudas.VerifyDefault()

            Satelites.Facturak.BusinessLayer.CLS_CancelacionCFDI.VerifySeriesCancelacionEmitidas()

            CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_Currency.VerifyData()

            '### Tipos de Adendas
            Satelites.Facturak.BusinessLayer.CLS_AddendaTypeBAL.VerifyData()

            '### TEMPLATE DE CORREOS
            Satelites.Facturak.BusinessLayer.CLS_MailTemplateBAL.VerifyDefaultTemplatesCfg()

            '### Motivo de cancelación
            Dim busCFDI33 = New Satelites.Facturak.Business.CLS_CFDIMaster40
            Dim busMotCancel = New Satelites.Facturak.BusinessLayer.CLS_CFDIMotivoCancelacionBAL
            ' GetData is evaluated first, and its result is saved under the key
            ' "MotivoCancelacion". A failure in either call sends the whole run to the rollback.
            busCFDI33.SaveCatalogo("MotivoCancelacion", busMotCancel.GetData)

            '################################ /CONVERSIONES

            SetStatusMessage("Verificando subconjuntos...")
            ' From here on each step is preceded by its own status message. The steps run in a
            ' fixed sequence: subsets, stored procedures, reports, helps, complementary controls,
            ' menus, ribbon.
            Call VerifySubConjuntos()

            SetStatusMessage("Verificando procedimientos almacenados...")
            Call VerifyStoreProcedure()

            SetStatusMessage("Verificando reportes...")
            Call VerifyReport()

            SetStatusMessage("Verificando ayudas...")
            Call CreateHelpBooks()

            SetStatusMessage("Verificando controles complementarios...")
            Call VerifyComplementaryControls()

            SetStatusMessage("Verificando menús...")
            Call VerifyMenu()

            SetStatusMessage("Verificando accesos rápidos...")
            ' VerifyRibbon runs after VerifyMenu. Its items use the same captions as the options
            ' under the Operación menu.
            Call VerifyRibbon()

            SetStatusMessage("Finalizando...")

            '#### Se cierra la transacción
            connections.CloseWithCommit()

        Catch ex As Exception
            '#### Se cancela transacción

            connections.CloseWithRollBack()
            ' After the rollback, the message is written to the console and rethrown as a plain
            ' Exception prefixed with the method's name. For example, an original message
            ' "Timeout" becomes "CLS_CHK_BAL.ExecuteAssemblyBookStructure: Timeout". Only that
            ' text travels to the caller.
            Dim errror = $"CLS_CHK_BAL.ExecuteAssemblyBookStructure: {ex.Message}"
            Console.WriteLine(errror)
            Throw New Exception(errror)
        End Try

        ' Reached only after a successful commit, carrying the base step's integer.
        Return Result
    End Function

    ''' <summary>
    ''' Writes the text into row 0, column "Message", of ProgressTable, then raises
    ''' OnStatusMessageChange. The assignment comes first, so handlers see the new text. If the
    ''' assignment fails, for example because ProgressTable has no rows or no "Message" column, the
    ''' event is not raised. That failure, and any exception from a handler, is swallowed, so status
    ''' reporting never aborts the setup.
    ''' </summary>
    Public Sub SetStatusMessage(message As String)
        Try
            ProgressTable.Rows(0)("Message") = message
            RaiseEvent OnStatusMessageChange(Me, Nothing)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Builds the CartaPorte menu tree and its options. CreateMenuItem returns the id of the item
    ''' it creates, and that id is the parent argument for the next level, so each parent is created
    ''' before its children. The tree is: root (parent 0), then Configuración, then Configuración
    ''' inicial and Configuración básica, then Cátalogos complementarios; Operación sits under the
    ''' root. Options hang off three items: eight under Configuración inicial, ten under Cátalogos
    ''' complementarios and three under Operación.
    ''' </summary>
    Private Sub VerifyMenu()

        Dim busMenu As New CoreFoundation.Estuder.BusinessLayer.CLS_MENU
        ' With GetAssemblyName returning "CartaPorte", this is "CartaPorte.exe", the executable
        ' passed to every option.
        Dim ProgramCode As String = GetAssemblyName() & ".exe"

        ' The ids start at 0, which is also the parent passed for the root item.
        Dim menuPadre As Integer = 0
        Dim menuDef As Integer = 0

        Dim menuconfig As Integer = 0
        Dim menuBasica As Integer = 0
        Dim menuCatalogos As Integer = 0
        Dim menuOperacion As Integer = 0

        '---
        menuPadre = busMenu.CreateMenuItem(0, GetAssemblyName, "", GetAssemblyName)

        '################################################################
        '### Menú de Configuración
        menuconfig = busMenu.CreateMenuItem(menuPadre, "Configuración", "", GetAssemblyName)

        '### Menú de Configuración inicial
        menuDef = busMenu.CreateMenuItem(menuconfig, "Configuración inicial", "", GetAssemblyName)

        '### Menú de Configuración básica
        menuBasica = busMenu.CreateMenuItem(menuconfig, "Configuración básica", "", GetAssemblyName)
        menuCatalogos = busMenu.CreateMenuItem(menuBasica, "Cátalogos complementarios", "", GetAssemblyName)

        '################################################################
        '### Menú de Operación
        menuOperacion = busMenu.CreateMenuItem(menuPadre, "Operación", "", GetAssemblyName)

        ' Every option is of kind "EXE", launches ProgramCode with its own argument string, and
        ' takes its icon from a project resource converted to bytes by BmpToBytes. Every option
        ' also carries GetAssemblyUrl's empty string and the assembly name. Options differ only in
        ' parent, caption, argument string and icon.
        busMenu.CreateMenuOption(menuDef, "Asistente de Configuración", "", "EXE", ProgramCode, "&USR &PASS CPAJ", General.CLS_Funciones.BmpToBytes(My.Resources.ico_Asistente), GetAssemblyUrl, GetAssemblyName, "")
        busMenu.CreateMenuOption(menuDef, "Datos de la empresa", "", "EXE", ProgramCode, "&USR &PASS CPAA", General.CLS_Funciones.BmpToBytes(My.Resources.ico_DatosEmpresa), GetAssemblyUrl, GetAssemblyName, "")
        busMenu.CreateMenuOption(menuDef, "Certificados", "", "EXE", ProgramCode, "&USR &PASS CPAB", General.CLS_Funciones.BmpToBytes(My.Resources.ico_Certificados), GetAssemblyUrl, GetAssemblyName, "")
        busMenu.CreateMenuOption(menuDef, "Configuración general", "", "EXE", ProgramCode, "&USR &PASS CPAC", General.CLS_Funciones.BmpToBytes(My.Resources.ico_GeneralConfig), GetAssemblyUrl, GetAssemblyName, "")
        busMenu.CreateMenuOption(menuDef, "Series/Folios", "", "EXE", ProgramCode, "&USR &PASS CPAD", General.CLS_Funciones.BmpToBytes(My.Resources.ico_SeriesFolios), GetAssemblyUrl, GetAssemblyName, "")
        busMenu.CreateMenuOption(menuDef, "Config. de Capturas", "", "EXE", ProgramCode, "&USR &PASS CPAU", General.CLS_Funciones.BmpToBytes(My.Resources.ico_ControlCapturas), GetAssemblyUrl, GetAssemblyName, "")
        busMenu.CreateMenuOption(menuDef, "Control de Folios", "", "EXE", ProgramCode, "&USR &PASS CPAE", General.CLS_Funciones.BmpToBytes(My.Resources.ico_ControlFolios), GetAssemblyUrl, GetAssemblyName, "")
        busMenu.CreateMenuOption(menuDef, "Descargar Catálogos", "", "EXE", ProgramCode, "&USR &PASS CPAI", General.CLS_Funciones.BmpToBytes(My.Resources.ico_ControlCatalogos), GetAssemblyUrl, GetAssemblyName, "")

        ' These options go under Cátalogos complementarios. Configuración básica itself receives
        ' no options, only that submenu.
        busMenu.CreateMenuOption(menuCatalogos, "Sucursales", "", "EXE", ProgramCode, "&USR &PASS CPAQ", General.CLS_Funciones.BmpToBytes(My.Resources.ico_Sucursal), GetAssemblyUrl, GetAssemblyName, "")
        busMenu.CreateMenuOption(menuCatalogos, "Clientes", "", "EXE", ProgramCode, "&USR &PASS CPAP", General.CLS_Funciones.BmpToBytes(My.Resources.ico_Cliente), GetAssemblyUrl, GetAssemblyName, "")
        busMenu.CreateMenuOption(menuCatalogos, "Productos", "", "EXE", ProgramCode, "&USR &PASS CPAR", General.CLS_Funciones.BmpToBytes(My.Resources.ico_Producto), GetAssemblyUrl, GetAssemblyName, "")
        busMenu.CreateMenuOption(menuCatalogos, "Mercancias CP", "", "EXE", ProgramCode, "&USR &PASS CPAW", General.CLS_Funciones.BmpToBytes(My.Resources.ico_Mercancias), GetAssemblyUrl, GetAssemblyName, "")
        busMenu.CreateMenuOption(menuCatalogos, "Ubicaciones", "", "EXE", ProgramCode, "&USR &PASS CPAO", General.CLS_Funciones.BmpToBytes(My.Resources.ico_Ubicaciones), GetAssemblyUrl, GetAssemblyName, "")
        busMenu.CreateMenuOption(menuCatalogos, "Operadores", "", "EXE", ProgramCode, "&USR &PASS CPAK", General.CLS_Funciones.BmpToBytes(My.Resources.ico_Operador), GetAssemblyUrl, GetAssemblyName, "")
        busMenu.CreateMenuOption(menuCatalogos, "Propietarios", "", "EXE", ProgramCode, "&USR &PASS CPAL", General.CLS_Funciones.BmpToBytes(My.Resources.ico_Propietario), GetAssemblyUrl, GetAssemblyName, "")
        busMenu.CreateMenuOption(menuCatalogos, "Arrendatarios", "", "EXE", ProgramCode, "&USR &PASS CPAM", General.CLS_Funciones.BmpToBytes(My.Resources.ico_Arrendatario), GetAssemblyUrl, GetAssemblyName, "")
        busMenu.CreateMenuOption(menuCatalogos, "Notificados", "", "EXE", ProgramCode, "&USR &PASS CPAN", General.CLS_Funciones.BmpToBytes(My.Resources.ico_Notificado), GetAssemblyUrl, GetAssemblyName, "")
        busMenu.CreateMenuOption(menuCatalogos, "Autotransportes", "", "EXE", ProgramCode, "&USR &PASS CPAS", General.CLS_Funciones.BmpToBytes(My.Resources.ico_ATF), GetAssemblyUrl, GetAssemblyName, "")

        ' This option's argument string is the only one with an extra trailing token after its
        ' code.
        busMenu.CreateMenuOption(menuOperacion, "Captura de Prefactura", "", "EXE", ProgramCode, "&USR &PASS CPAF 1", General.CLS_Funciones.BmpToBytes(My.Resources.ico_CapturaPrefactura), GetAssemblyUrl, GetAssemblyName, "")
        busMenu.CreateMenuOption(menuOperacion, "Pendientes por Emitir", "", "EXE", ProgramCode, "&USR &PASS CPAG", General.CLS_Funciones.BmpToBytes(My.Resources.ico_PendientesPorEmitir), GetAssemblyUrl, GetAssemblyName, "")
        busMenu.CreateMenuOption(menuOperacion, "Comprobantes Emitidos", "", "EXE", ProgramCode, "&USR &PASS CPAH", General.CLS_Funciones.BmpToBytes(My.Resources.ico_Emitidos), GetAssemblyUrl, GetAssemblyName, "")

    End Sub

    ''' <summary>
    ''' Adds a ribbon page named after the assembly and one group captioned Operación holding three
    ''' items. The item strings are the same captions as the three options under Operación in
    ''' VerifyMenu, so the two lists carry the same text and should be changed together.
    ''' </summary>
    Private Sub VerifyRibbon()

        Dim busRibbon As New CoreFoundation.Estuder.BusinessLayer.CLS_RibbonConfiguration

        Dim RibbonPageID = busRibbon.RibbonAddPage(GetAssemblyName, GetAssemblyName)
        ' The group program code fix is applied to the page id returned just above, before the new
        ' group is added.
        busRibbon.RibbonFixGroupProgramCode(RibbonPageID, GetAssemblyName)

        Dim GroupID As Integer
        Dim OptionList As List(Of String)

        '---- 
        GroupID = busRibbon.RibbonAddGroup(RibbonPageID, 1, "Operación", GetAssemblyName)
        OptionList = New List(Of String)
        OptionList.Add("Captura de Prefactura")
        OptionList.Add("Pendientes por Emitir")
        OptionList.Add("Comprobantes Emitidos")

        Call busRibbon.RibbonAddItems(GroupID, OptionList, GetAssemblyName)

    End Sub

    ''' <summary>
    ''' Calls GetOrCreateDefaultSubset on ten BAL objects one after another. Seven are the CLS_e*
    ''' classes; the others are the Client, CLS_SucursalBAL and CLS_ProductoBAL types. In
    ''' ExecuteAssemblyBookStructure this comes after the default-record checks.
    ''' </summary>
    Private Sub VerifySubConjuntos()
        Dim busOperador As New CLS_eOperador_BAL
        busOperador.GetOrCreateDefaultSubset()
        Dim busPropietario As New CLS_ePropietario_BAL
        busPropietario.GetOrCreateDefaultSubset()
        Dim busArrendatario As New CLS_eArrendatario_BAL
        busArrendatario.GetOrCreateDefaultSubset()
        Dim busNotificado As New CLS_eNotificado_BAL
        busNotificado.GetOrCreateDefaultSubset()
        Dim busUbicacion As New CLS_eUbicacion_BAL
        busUbicacion.GetOrCreateDefaultSubset()
        Dim busMercancia As New CLS_eMercancia_BAL
        busMercancia.GetOrCreateDefaultSubset()

        Dim busClient As New CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.Client
        busClient.GetOrCreateDefaultSubset()

        Dim busSucursal As New Satelites.Facturak.BusinessLayer.CLS_SucursalBAL
        busSucursal.GetOrCreateDefaultSubset()

        Dim busProducto As New Satelites.Facturak.CLS_ProductoBAL
        busProducto.GetOrCreateDefaultSubset()

        Dim busAutoTransporte As New CLS_eAutoTransporteFederal_BAL
        busAutoTransporte.GetOrCreateDefaultSubset()

    End Sub


    ''' <summary>
    ''' Creates or alters stored procedures through three BALs. CLS_OperacionCartaPorte_BAL makes
    ''' three procedures. CLS_ComprobanteCartaPorte_BAL makes two procedures and then runs thirteen
    ''' AlterCreate calls. CLS_EDICartaPorte_BAL makes three.
    ''' </summary>
    Private Sub VerifyStoreProcedure()

        Dim bus As New CLS_OperacionCartaPorte_BAL
        bus.CreateProcedure_GetOperacionCartaPorte()
        bus.CreateProcedure_SetOperacionCartaPorteId()
        bus.CreateProcedure_CartaPorteMercanciasAConceptos()

        Dim busCanPor As New CLS_ComprobanteCartaPorte_BAL
        busCanPor.CreateProcedure_GetFolAct()
        busCanPor.CreateProcedure_CopyOperation()

        Dim busCanPorDet As New CLS_EDICartaPorte_BAL
        busCanPorDet.CreateProcedure_GetCartaPorteById()
        busCanPorDet.CreateProcedure_SetCartaPorteOperacionId()
        busCanPorDet.CreateProcedure_DeleteCartaPorte()

        ' These AlterCreate calls run after the CLS_EDICartaPorte_BAL procedures exist. They use
        ' the same instance as the two creates above.
        busCanPor.AlterCreateProcedure_USP_CP_FK_Comprobante()
        busCanPor.AlterCreateProcedure_USP_CP_FK_Conceptos()
        busCanPor.AlterCreateProcedure_USP_CP_FK_Mercancias()
        busCanPor.AlterCreateProcedure_USP_CP_FK_Ubicacion()
        busCanPor.AlterCreateProcedure_USP_CP_FK_Ubicaciones()
        busCanPor.AlterCreateProcedure_USP_CP_FK_Autotransporte()
        busCanPor.AlterCreateProcedure_USP_CP_FK_AutotransporteDet()
        busCanPor.AlterCreateProcedure_USP_CP_FK_CartaPorte()
        busCanPor.AlterCreateProcedure_USP_CP_FK_TiposFigura()
        busCanPor.AlterCreateProcedure_USP_CP_FK_QrCode()
        busCanPor.AlterCreateProcedure_USP_CP_GETCOMPROBANTE()
        busCanPor.AlterCreateProcedure_USP_RPT_CP_Retenciones()
        busCanPor.AlterCreateProcedure_USP_RPT_CP_GETDOMICILIO()

    End Sub

    ''' <summary>
    ''' Both report checks go through one CLS_ComprobanteCartaPorte_BAL instance and run after the
    ''' stored procedures have been created.
    ''' </summary>
    Private Sub VerifyReport()

        Dim busReportes As New CLS_ComprobanteCartaPorte_BAL
        busReportes.GetOrCreateReporteCartaPorte()
        busReportes.GetOrCreateReporteComplementoCartaPorteTraslado()

    End Sub

    ''' <summary>
    ''' Creates default labels only for CLS_CartaPortePedimento_BAL and
    ''' CLS_CartaPorteGuiaIdentificacion_BAL. This runs after the helps and before the menus.
    ''' </summary>
    Private Sub VerifyComplementaryControls()

        Dim busPedimento As New CLS_CartaPortePedimento_BAL
        Call busPedimento.CreateDefaultLabel()

        Dim busGuia As New CLS_CartaPorteGuiaIdentificacion_BAL
        Call busGuia.CreateDefaultLabel()

    End Sub


    ''' <summary>
    ''' Creates help entries. It starts with the two addenda-field helps on one CLS_AddendaBAL. It
    ''' then makes one GetOrCreateHelps call each for eleven CLS_CartaPorte* classes, for
    ''' CLS_ComplementoCartaPorte_BAL and for the seven CLS_e* classes. Each call uses a new
    ''' instance.
    ''' </summary>
    Private Sub CreateHelpBooks()
        Dim busAdenda As New Satelites.Facturak.BusinessLayer.CLS_AddendaBAL
        Call busAdenda.VerifyClientHelpInFieldAddenda()
        Call busAdenda.VerifyHelpInFieldAddendaType()


        Dim busCartaPorteMercancia = New CLS_CartaPorteMercancia_BAL()
        Call busCartaPorteMercancia.GetOrCreateHelpsMercancia()

        Dim busCartaPorteUbicacion = New CLS_CartaPorteUbicacion_BAL()
        Call busCartaPorteUbicacion.GetOrCreateHelpsUbicacion()

        Dim busCartaPorteAutoTransporteFederal = New CLS_CartaPorteAutoTransporteFederal_BAL()
        Call busCartaPorteAutoTransporteFederal.GetOrCreateHelpsAutoTransporteFederal()

        Dim busCartaPorteOperador = New CLS_CartaPorteOperador_BAL()
        Call busCartaPorteOperador.GetOrCreateHelpsOperador()

        Dim busCartaPortePropietario = New CLS_CartaPortePropietario_BAL()
        Call busCartaPortePropietario.GetOrCreateHelpsPropietario()

        Dim busCartaPorteArrendatario = New CLS_CartaPorteArrendatario_BAL()
        Call busCartaPorteArrendatario.GetOrCreateHelpsArrendatario()

        Dim busCartaPorteNotificado = New CLS_CartaPorteNotificado_BAL()
        Call busCartaPorteNotificado.GetOrCreateHelpsNotificado()

        Dim busOperador = New CLS_eOperador_BAL()
        Call busOperador.GetOrCreateHelpsOperador()

        Dim busPropietario = New CLS_ePropietario_BAL()
        Call busPropietario.GetOrCreateHelpsPropietario()

        Dim busArrendatario = New CLS_eArrendatario_BAL()
        Call busArrendatario.GetOrCreateHelpsArrendatario()

        Dim busNotificado = New CLS_eNotificado_BAL()
        Call busNotificado.GetOrCreateHelpsNotificado()

        Dim busTransporteMaritimo = New CLS_CartaPorteTransporteMaritimo_BAL()
        Call busTransporteMaritimo.GetOrCreateHelpsTransporteMaritimo()


        Dim busTransporteAereo = New CLS_CartaPorteTransporteAereo_BAL()
        Call busTransporteAereo.GetOrCreateHelpsTransporteAereo()

        Dim busTransporteFerroviario = New CLS_CartaPorteTransporteFerroviario_BAL()
        Call busTransporteFerroviario.GetOrCreateHelpsTransporteFerroviario()



        Dim busTransporteFerroviarioCarro = New CLS_CartaPorteTransporteFerroviarioCarro_BAL()
        Call busTransporteFerroviarioCarro.GetOrCreateHelpsTransporteFerroviarioCarro()


        Dim busComplementoCartaPorte = New CLS_ComplementoCartaPorte_BAL()
        Call busComplementoCartaPorte.GetOrCreateHelpsComplementoCartaPorte()


        Dim busUbicacion = New CLS_eUbicacion_BAL()
        Call busUbicacion.GetOrCreateHelpseUbicacion()

        Dim busTransporte = New CLS_eAutoTransporteFederal_BAL()
        Call busTransporte.GetOrCreateHelpsAutoTransporteFederal()


        Dim busMercancia = New CLS_eMercancia_BAL()
        Call busMercancia.GetOrCreateHelpsMercancia()

    End Sub

    ''' <summary>
    ''' Applies two CLS_Fixes_DAL fixes in order: FixSatelliteName with the assembly name, then
    ''' CreateTableTypeDomilio. It is called once per run, right after the base structure step.
    ''' </summary>
    Private Sub Fixes()
        CartaPorteCore.DataLayer.CLS_Fixes_DAL.FixSatelliteName(Me.GetAssemblyName)
        CartaPorteCore.DataLayer.CLS_Fixes_DAL.CreateTableTypeDomilio()
    End Sub

End Class
End Namespace
