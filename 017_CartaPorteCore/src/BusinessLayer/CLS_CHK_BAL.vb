' Registers the CartaPorte module with a host framework by overriding the hooks of
' CLS_AssemblyStructure. The overrides supply identity values, a list of book structures and a
' setup routine. ExecuteAssemblyBookStructure opens connections with transactions and returns 0
' early if none exist. Otherwise it publishes them on the shared SqlHelper.CHKConnections, calls
' the base implementation, runs table, default-data, menu, ribbon, subset, stored-procedure,
' report, help and label steps in a fixed order, and commits once at the end. The private helpers
' are called only from that routine, inside its single Try block, so an exception in any of them
' rolls everything back and is rethrown.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports CartaPorteCore.BusinessLayer.Catalogos
Imports CartaPorteCore.General
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.PROCNASA.Clases
Imports LORVAVEX.PROCNASA.DataAccess

Namespace BusinessLayer
''' <summary>
''' Each override is a hook of CLS_AssemblyStructure. The string from GetAssemblyName is passed to
''' nearly every structure, menu and ribbon call below, so changing it changes the value all of
''' those calls receive.
''' </summary>
Public Class CLS_CHK_BAL
    Inherits CLS_AssemblyStructure
    ''' <summary>
    ''' Returns the literal "CartaPorte". VerifyMenu appends ".exe" to it, so "CartaPorte.exe" is
    ''' the program every menu option points at.
    ''' </summary>
    Public Overrides Function GetAssemblyName() As String
        Return "CartaPorte"
    End Function

    Public Overrides Function GetAssemblyDescription() As String
        Return "CartaPorte"
    End Function

    Public Overrides Function GetAssemblyIcon() As System.Drawing.Image
        Return Nothing
    End Function

    ''' <summary>
    ''' This return value is what each CreateMenuOption call in VerifyMenu receives as its URL
    ''' argument.
    ''' </summary>
    Public Overrides Function GetAssemblyUrl() As String
        Return ""
    End Function
    ''' <summary>
    ''' Builds a new list on every call and adds entries in a fixed order, with no filtering or
    ''' deduplication. Counting the Add calls gives 99 entries: 20 shared structures, 17 CFDI, 8
    ''' CCE, 27 Catalogos, 14 CLS_CartaPorte detail, 10 e-prefixed and module config, then
    ''' integrator, XSLT and log entries. A structure added twice would appear twice.
    ''' </summary>
    Public Overrides Function GetDefaultBookStruct() As System.Collections.Generic.List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure)
        Dim _lista As New System.Collections.Generic.List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure)
        Dim _bal As New DefaultBooks.CLS_CompaniaBAL

        _lista.Add(_bal.GetCompanyInfoBookStructure(Me.GetAssemblyName))

        Dim _bal_tipoComprobante As New LORVAVEX.MINETRA.Satelites.Facturak.CLS_TipoComprobanteBAL
        ' These two structure methods are the only ones in the list that take no assembly-name
        ' argument. Every other entry receives GetAssemblyName.
        _lista.Add(_bal_tipoComprobante.GetTipoOperacionBookStructure)

        Dim _bal_tiposOperacion As New LORVAVEX.MINETRA.Satelites.Facturak.CLS_TipoOperacionBAL
        _lista.Add(_bal_tiposOperacion.GetTipoOperacionBookStructure)

        Dim _bal_Sucursales As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SucursalBAL
        _lista.Add(_bal_Sucursales.GetSucursalesBookStructure(Me.GetAssemblyName))

        Dim _cert_Bal As New LORVAVEX.MINETRA.Satelites.Facturak.CLS_CertificadoBAL
        _lista.Add(_cert_Bal.GetCertificateBookStructure(Me.GetAssemblyName))

        Dim _bal_Series As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL
        _lista.Add(_bal_Series.GetSeriesBookStructure(Me.GetAssemblyName))

        Dim _genbal As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL
        _lista.Add(_genbal.GetBookStructure(Me.GetAssemblyName))

        ' The With block creates a throwaway DefaultBooks.Sucursal instance only to read its
        ' structure. This entry is separate from the CLS_SucursalBAL structure added a few lines
        ' above.
        With New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.Sucursal
            _lista.Add(.GetSucursalBookStructure(Me.GetAssemblyName))
        End With

        'TABLA DE CLIENTES
        Dim _bal_clients As New DefaultBooks.Client
        _lista.Add(_bal_clients.GetClientsBookStructure(Me.GetAssemblyName))
        Dim _bal_productcategory As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductCategoryBAL
        _lista.Add(_bal_productcategory.GetBookStructure(Me.GetAssemblyName))
        Dim _bal_product As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_ProductBAL
        _lista.Add(_bal_product.GetBookStructure(Me.GetAssemblyName))

        'configuracion de series
        Dim _bal_Series_Series As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_FoliosControlBAL
        ' CLS_FoliosControlBAL is a different class from the CLS_SerieBAL used earlier, and each
        ' contributes its own entry.
        _lista.Add(_bal_Series_Series.GetBookStructure(Me.GetAssemblyName))

        Dim _bal_TipoRelacion As New LORVAVEX.MINETRA.Satelites.Facturak.CLS_TipoRelacionBAL
        _lista.Add(_bal_TipoRelacion.GetBookStructure(Me.GetAssemblyName))

        Dim _bal_DocumentoRelacion As New LORVAVEX.MINETRA.Satelites.Facturak.CLS_DocumentoRelacionBAL
        _lista.Add(_bal_DocumentoRelacion.GetBookStructure(Me.GetAssemblyName))


        'CONFIGURACION DEL PAC
        _lista.Add(CLS_ConfiguracionPacBAL.GetBookStructure(Me.GetAssemblyName))

        Dim _bal_UserSerie As New CLS_UserSerieBAL
        _lista.Add(_bal_UserSerie.GetBookStructure(Me.GetAssemblyName))

        Dim _bal_UserSucursal As New CLS_UserSucursalBAL
        _lista.Add(_bal_UserSucursal.GetBookStructure(Me.GetAssemblyName))


        'TABLA DE QR CODE
        Dim _qr_bal As New CLS_QRCodeBAL
        _lista.Add(_qr_bal.GetBookStructure(Me.GetAssemblyName))

        Dim _CFDCancel_bal As New CLS_FacturasCancelacion_BAL
        _lista.Add(_CFDCancel_bal.GetBookStructure(Me.GetAssemblyName))

        Dim _bal_monedas As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_Currency
        _lista.Add(_bal_monedas.GetBookStructure(Me.GetAssemblyName))

        ' The CFDI and CCE objects are all declared first and then added in the same order they
        ' were declared. When inserting a catalog, add both a declaration and a matching Add call,
        ' or the object is created but never contributes a structure.
        Dim _bal_aduana As New Business.CLS_CFDIAduanaBAL
        Dim _bal_prodserv As New Business.CLS_CFDIClaveProdServBAL
        Dim _bal_unidad As New Business.CLS_CFDIClaveUnidadBAL
        Dim _bal_codigopostal As New Business.CLS_CFDICodigoPostalBAL
        Dim _bal_codigopostal2 As New Business.CLS_CFDICodigoPostal2BAL
        Dim _bal_fomapago As New Business.CLS_CFDIFormaPagoBAL
        Dim _bal_impuesto As New Business.CLS_CFDIImpuestoBAL
        Dim _bal_metodopago As New Business.CLS_CFDIMetodoPagoBAL
        Dim _bal_moneda As New Business.CLS_CFDIMonedaBAL
        Dim _bal_pedimento As New Business.CLS_CFDINumPedimentoAduanaBAL
        Dim _bal_pais As New Business.CLS_CFDIPaisBAL
        Dim _bal_patente As New Business.CLS_CFDIPatenteAduanalBAL
        Dim _bal_regfis As New Business.CLS_CFDIRegimenFiscalBAL
        Dim _bal_tipocomp As New Business.CLS_CFDITipoComprobanteBAL
        Dim _bal_tipofactor As New Business.CLS_CFDITipoFactorBAL
        Dim _bal_relacion As New Business.CLS_CFDITipoRelacionBAL
        Dim _bal_usocfdi As New Business.CLS_CFDIUsoCfdiBAL

        Dim _bal_cce_colonia As New Business.CLS_CCEColoniaBAL
        Dim _bal_cce_estado As New Business.CLS_CCEEstadoBAL
        Dim _bal_cce_incoterm As New Business.CLS_CCEIncotermBAL
        Dim _bal_cce_localidad As New Business.CLS_CCELocalidadBAL
        Dim _bal_cce_motivotraslado As New Business.CLS_CCEMotivoTrasladoBAL
        Dim _bal_cce_municipio As New Business.CLS_CCEMunicipioBAL
        Dim _bal_cce_unidadaduana As New Business.CLS_CCEUnidadAduanaBAL
        Dim _bal_cce_fraccionarancelaria As New Business.CLS_CCEFraccionArancelariaBAL

        _lista.Add(_bal_aduana.GetBookStructure(Me.GetAssemblyName))
        _lista.Add(_bal_prodserv.GetBookStructure(Me.GetAssemblyName))
        _lista.Add(_bal_unidad.GetBookStructure(Me.GetAssemblyName))
        _lista.Add(_bal_codigopostal.GetBookStructure(Me.GetAssemblyName))
        _lista.Add(_bal_codigopostal2.GetBookStructure(Me.GetAssemblyName))
        _lista.Add(_bal_fomapago.GetBookStructure(Me.GetAssemblyName))
        _lista.Add(_bal_impuesto.GetBookStructure(Me.GetAssemblyName))
        _lista.Add(_bal_metodopago.GetBookStructure(Me.GetAssemblyName))
        _lista.Add(_bal_moneda.GetBookStructure(Me.GetAssemblyName))
        _lista.Add(_bal_pedimento.GetBookStructure(Me.GetAssemblyName))
        _lista.Add(_bal_pais.GetBookStructure(Me.GetAssemblyName))
        _lista.Add(_bal_patente.GetBookStructure(Me.GetAssemblyName))
        _lista.Add(_bal_regfis.GetBookStructure(Me.GetAssemblyName))
        _lista.Add(_bal_tipocomp.GetBookStructure(Me.GetAssemblyName))
        _lista.Add(_bal_tipofactor.GetBookStructure(Me.GetAssemblyName))
        _lista.Add(_bal_relacion.GetBookStructure(Me.GetAssemblyName))
        _lista.Add(_bal_usocfdi.GetBookStructure(Me.GetAssemblyName))

        _lista.Add(_bal_cce_colonia.GetBookStructure(Me.GetAssemblyName))
        _lista.Add(_bal_cce_estado.GetBookStructure(Me.GetAssemblyName))
        _lista.Add(_bal_cce_incoterm.GetBookStructure(Me.GetAssemblyName))
        _lista.Add(_bal_cce_localidad.GetBookStructure(Me.GetAssemblyName))
        _lista.Add(_bal_cce_motivotraslado.GetBookStructure(Me.GetAssemblyName))
        _lista.Add(_bal_cce_municipio.GetBookStructure(Me.GetAssemblyName))
        _lista.Add(_bal_cce_unidadaduana.GetBookStructure(Me.GetAssemblyName))
        _lista.Add(_bal_cce_fraccionarancelaria.GetBookStructure(Me.GetAssemblyName))

        ' From here each catalog object is created inline and discarded right after its structure
        ' is read, since nothing else in this method needs it.
        _lista.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_ClaveProdServCP_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_ClaveProdSTCC_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_ClaveTipoCarga_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_ClaveUnidadPeso_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_ConfigAutoTransporte_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_Contenedor_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_ContenedorMaritimo_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_CveTransporte_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_DerechosDePaso_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_Estaciones_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_MaterialPeligroso_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_NumAutorizacionNaviero_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_SubTipoRem_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_TipoCarro_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_TipoDeServicio_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_TipoEmbalaje_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_TipoEstacion_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_TipoPermiso_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_CodigoTransporteAereo_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_ConfigMaritima_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_Localidad_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_Municipio_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_Colonia_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_TipoDeTrafico_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_ParteTransporte_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_FiguraTransporte_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CartaPorteCore.BusinessLayer.Catalogos.CLS_CartaPorteCatalogosVersiones_BAL().GetBookStructure(Me.GetAssemblyName()))

        'Tablas relacionadas con la carta porte
        _lista.Add(New CLS_CartaPorteOperador_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CLS_CartaPortePropietario_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CLS_CartaPorteArrendatario_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CLS_CartaPorteNotificado_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CLS_CartaPortePedimento_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CLS_CartaPorteGuiaIdentificacion_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CLS_CartaPorteAutoTransporteFederal_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CLS_CartaPorteTransporteMaritimo_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CLS_CartaPorteTransporteAereo_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CLS_CartaPorteTransporteFerroviario_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CLS_CartaPorteTransporteFerroviarioCarro_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CLS_CartaPorteUbicacion_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CLS_CartaPorteMercancia_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CLS_ComplementoCartaPorte_BAL().GetBookStructure(Me.GetAssemblyName()))

        'Tablas relacionadas con la carta porte
        _lista.Add(New CLS_eOperador_BAL().GetBookStructure(Me.GetAssemblyName()))
        ' The e-prefixed classes reuse names from the CLS_CartaPorte group above (Operador,
        ' Propietario, Arrendatario, Notificado, Ubicacion, AutoTransporteFederal, Mercancia).
        ' They are separate classes, and each adds its own entry.
        _lista.Add(New CLS_ePropietario_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CLS_eArrendatario_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CLS_eNotificado_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CLS_eUbicacion_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CLS_eAutoTransporteFederal_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CLS_eMercancia_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CLS_EDICartaPorte_BAL().GetBookStructure(Me.GetAssemblyName()))
        ' CLS_GeneralConfig_BAL is this module's class, distinct from the CLS_GeneralConfigBAL
        ' structure added near the top of the list, so both appear.
        _lista.Add(New CLS_GeneralConfig_BAL().GetBookStructure(Me.GetAssemblyName()))
        _lista.Add(New CLS_AyudasGenerales_BAL().GetBookStructure(Me.GetAssemblyName()))

        'RELACION DE LAS SERIES CON EL INTEGRADOR
        _lista.Add(New CLS_RelacionSerieIntegrador_BAL().GetBookStructure(Me.GetAssemblyName()))

        'Tablas relacionadas a la configuracion de XSLT
        _lista.Add(New CLS_ConfiguracionBAL().GetBookStructure(Me.GetAssemblyName()))

        'bitacora de acciones en el web service de alpha
        _lista.Add(New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_BitacoraWelvoNiaBAL().GetBookStructure(Me.GetAssemblyName()))

        ' The caller receives the entries in exactly the order of the Add calls above.
        Return _lista
    End Function

    ''' <summary>
    ''' Returns the change count reported by the base implementation, or 0 when the connection check
    ''' finds nothing to work with. On any exception it rolls back and throws instead of returning.
    ''' </summary>
    Public Overrides Function ExecuteAssemblyBookStructure() As Integer
        Dim _cantidadCambiosRealizados As Integer = 0
        ' Declared before the Try so that the Catch can close this same object.
        Dim _conexiones As New CLS_CHKConnections
        Try
            _conexiones.StartConnectionsAndTransactions() 'Iniciar todas las conexiones con sus respectivas transacciones.

            ' Reflection reads every public property of the connection holder. All is True only
            ' when each value is Nothing. It is also True when the type exposes no properties,
            ' since All on an empty sequence is True. In either case the method returns 0 without
            ' calling the base, committing or rolling back.
            Dim _NoHayConexionesSqlNull = _conexiones.GetType.GetProperties().All(Function(p) p.GetValue(_conexiones) Is Nothing)
            'Si todas las conexiones son Nulas, entonces no hay conexión con CHK_
            If _NoHayConexionesSqlNull Then Return _cantidadCambiosRealizados

            ' This assignment on the shared SqlHelper.CHKConnections happens before the base call
            ' and every later step. Anything in those steps that reads that shared value therefore
            ' sees this call's connections.
            SqlHelper.CHKConnections = _conexiones
            ' The base result is the only value assigned to the count after its initial 0. None of
            ' the setup steps that follow change it.
            _cantidadCambiosRealizados = MyBase.ExecuteAssemblyBookStructure()

            'Inicializacion de tablas 
            LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces.CLS_InvoiceControlBAL.CreateInvoiceControlTable()
            CLS_ComprobanteCartaPorte_BAL.VerifyDataBase()


            Dim _certificadoBAL = New LORVAVEX.MINETRA.Satelites.Facturak.CLS_CertificadoBAL
            ' Both certificate calls run on one instance, the table alteration first. Like the
            ' other table and field changes, they run after the base call and before the
            ' default-data checks.
            _certificadoBAL.AlterTableCertificateTable()
            _certificadoBAL.CheckFields()

            Dim _tipoComprobanteBAL = New CLS_TipoComprobanteBAL
            ' AlterTableFieldReport runs on this instance before VerifyDefaultCFDTypes is called
            ' on the same instance, with the QR field alteration in between.
            _tipoComprobanteBAL.AlterTableFieldReport()
            CLS_QRCodeBAL.AlterTableFieldQRCode()

            _tipoComprobanteBAL.VerifyDefaultCFDTypes()


            Dim _tipoOperacionBAL = New CLS_TipoOperacionBAL
            _tipoOperacionBAL.VerifyDefaultCFDTypes()

            ' CLS_ClienteBAL, CLS_ProductoBAL and CLS_ConfiguracionPacBAL are used through shared
            ' methods called on the class. Product categories and relation types need an instance.
            CLS_ClienteBAL.VerifyDefaultClients()

            Dim _productCategoryBAL = New DefaultBooks.CLS_ProductCategoryBAL
            _productCategoryBAL.VerifyDefaultCategories()

            CLS_ProductoBAL.VerifyDefaultProduct()
            CLS_ConfiguracionPacBAL.DefaultValue()

            Dim _TipoRelacionBAL As New CLS_TipoRelacionBAL
            _TipoRelacionBAL.VerifyDefault()

            ' The variable name mentions the series-integrator relation, but the object is
            ' CLS_AyudasGenerales_BAL, so its VerifyDefault is what runs here.
            Dim _BalRelacionSerieIntegrador As New CLS_AyudasGenerales_BAL
            _BalRelacionSerieIntegrador.VerifyDefault()


            'VERIFICACION DE EXISTENCIA DE SERIE CANCELACIONES
            CLS_CancelacionCFDI.VerifySeriesCancelacionEmitidas()

            DefaultBooks.CLS_Currency.VerifyData()

            ' Setup then runs in this order: menu, then ribbon (whose item captions match menu
            ' options), then subsets, stored procedures, reports, help books, and last the
            ' complementary labels.
            VerifyMenu()
            VerifyRibbon()
            VerifySubConjuntos()
            VerifyStoreProcedure()
            VerifyReport()

            CreateHelpBooks()
            VerifyComplementaryControls()

            ' The commit is reached only after every step above has returned without throwing. The
            ' early return at the connection check skips both commit and rollback.
            _conexiones.CloseWithCommit()

        Catch ex As Exception
            ' This call's own _conexiones is rolled back, even when the exception comes before
            ' the assignment to SqlHelper.CHKConnections.
            _conexiones.CloseWithRollBack()
            ' The original text is kept but prefixed. For example, an exception with message
            ' "Timeout" becomes "CLS_CHK_BAL.ExecuteAssemblyBookStructure: Timeout". That text is
            ' written to the console, then thrown as a plain Exception without the original
            ' attached as InnerException.
            Dim _errMsg = String.Format("CLS_CHK_BAL.ExecuteAssemblyBookStructure: {0}", ex.Message)
            Console.WriteLine(_errMsg)
            Throw New Exception(_errMsg)
        End Try

        ' Reached only when the Try completes, since the Catch always throws. The value is the
        ' base count.
        Return _cantidadCambiosRealizados
    End Function

    ''' <summary>
    ''' Each CreateMenuItem returns an id that becomes the parent of the next level, and 0 is passed
    ''' as the parent of the top item. The resulting tree is Carta Porte &gt; Configuración &gt;
    ''' (Configuración inicial, Configuración básica &gt; Cátalogos complementarios), plus Carta
    ''' Porte &gt; Operación.
    ''' </summary>
    Private Sub VerifyMenu()
        Dim _menuBal As New CLS_MENU
        Dim _exe = (GetAssemblyName() + ".exe")

        Dim _parentId1 = _menuBal.CreateMenuItem(0, "Carta Porte", "", GetAssemblyName())

        Dim _parentId2 = _menuBal.CreateMenuItem(_parentId1, "Configuración", "", GetAssemblyName())
        Dim _parentId2_1 = _menuBal.CreateMenuItem(_parentId2, "Configuración inicial", "", GetAssemblyName())
        ' Configuración básica gets no options of its own. Its only child is the Cátalogos
        ' complementarios submenu, which holds the catalog options.
        Dim _parentId2_2 = _menuBal.CreateMenuItem(_parentId2, "Configuración básica", "", GetAssemblyName())
        Dim _parentId2_3 = _menuBal.CreateMenuItem(_parentId2_2, "Cátalogos complementarios", "", GetAssemblyName())

        Dim _parentId3 = _menuBal.CreateMenuItem(_parentId1, "Operación", "", GetAssemblyName())

        'OPCIONES DE MENU:  CONFIGURACION INICIAL
        _menuBal.CreateMenuOption(_parentId2_1, "Asistente de Configuración", "", "EXE", _exe, "&USR &PASS CPAJ",
                                  CLS_Funciones.BmpToBytes(My.Resources.ico_Asistente), GetAssemblyUrl(), GetAssemblyName, "")

        ' Every option has kind "EXE", points at _exe, and passes "&USR &PASS " followed by a
        ' code, with its icon converted from an embedded resource by CLS_Funciones.BmpToBytes.
        ' Each code in this method is different, and only the prefactura capture option adds a
        ' trailing " 1".
        _menuBal.CreateMenuOption(_parentId2_1, "Datos de la empresa", "", "EXE", _exe, "&USR &PASS CPAA",
                          CLS_Funciones.BmpToBytes(My.Resources.ico_DatosEmpresa), GetAssemblyUrl(), GetAssemblyName, "")

        _menuBal.CreateMenuOption(_parentId2_1, "Certificados", "", "EXE", _exe, "&USR &PASS CPAB",
                          CLS_Funciones.BmpToBytes(My.Resources.ico_Certificados), GetAssemblyUrl(), GetAssemblyName, "")

        _menuBal.CreateMenuOption(_parentId2_1, "Configuración general", "", "EXE", _exe, "&USR &PASS CPAC",
                          CLS_Funciones.BmpToBytes(My.Resources.ico_GeneralConfig), GetAssemblyUrl(), GetAssemblyName, "")

        _menuBal.CreateMenuOption(_parentId2_1, "Series/Folios", "", "EXE", _exe, "&USR &PASS CPAD",
                  CLS_Funciones.BmpToBytes(My.Resources.ico_SeriesFolios), GetAssemblyUrl(), GetAssemblyName, "")

        _menuBal.CreateMenuOption(_parentId2_1, "Config. de Capturas", "", "EXE", _exe, "&USR &PASS CPAU",
                          CLS_Funciones.BmpToBytes(My.Resources.ico_ControlCapturas), GetAssemblyUrl(), GetAssemblyName, "")

        _menuBal.CreateMenuOption(_parentId2_1, "Control de Folios", "", "EXE", _exe, "&USR &PASS CPAE",
                          CLS_Funciones.BmpToBytes(My.Resources.ico_ControlFolios), GetAssemblyUrl(), GetAssemblyName, "")

        _menuBal.CreateMenuOption(_parentId2_1, "Descargar Catálogos", "", "EXE", _exe, "&USR &PASS CPAI",
                          CLS_Funciones.BmpToBytes(My.Resources.ico_ControlCatalogos), GetAssemblyUrl(), GetAssemblyName, "")

        'OPCIONES DE MENU:  CONFIGURACION BASICA - catalogos complementarios
        _menuBal.CreateMenuOption(_parentId2_3, "Sucursales", "", "EXE", _exe, "&USR &PASS CPAQ",
                                   CLS_Funciones.BmpToBytes(My.Resources.ico_Sucursal), GetAssemblyUrl(), GetAssemblyName, "")

        ' The options in this block hang under _parentId2_3, the catalog submenu, not directly
        ' under Configuración básica.
        _menuBal.CreateMenuOption(_parentId2_3, "Clientes", "", "EXE", _exe, "&USR &PASS CPAP",
                                   CLS_Funciones.BmpToBytes(My.Resources.ico_Cliente), GetAssemblyUrl(), GetAssemblyName, "")

        _menuBal.CreateMenuOption(_parentId2_3, "Productos", "", "EXE", _exe, "&USR &PASS CPAR",
                                   CLS_Funciones.BmpToBytes(My.Resources.ico_Producto), GetAssemblyUrl(), GetAssemblyName, "")

        _menuBal.CreateMenuOption(_parentId2_3, "Mercancias CP", "", "EXE", _exe, "&USR &PASS CPAW",
                                   CLS_Funciones.BmpToBytes(My.Resources.ico_Mercancias), GetAssemblyUrl(), GetAssemblyName, "")

        _menuBal.CreateMenuOption(_parentId2_3, "Ubicaciones", "", "EXE", _exe, "&USR &PASS CPAO",
                                   CLS_Funciones.BmpToBytes(My.Resources.ico_Ubicaciones), GetAssemblyUrl(), GetAssemblyName, "")

        _menuBal.CreateMenuOption(_parentId2_3, "Operadores", "", "EXE", _exe, "&USR &PASS CPAK",
                                   CLS_Funciones.BmpToBytes(My.Resources.ico_Operador), GetAssemblyUrl(), GetAssemblyName, "")

        _menuBal.CreateMenuOption(_parentId2_3, "Propietarios", "", "EXE", _exe, "&USR &PASS CPAL",
                                   CLS_Funciones.BmpToBytes(My.Resources.ico_Propietario), GetAssemblyUrl(), GetAssemblyName, "")

        _menuBal.CreateMenuOption(_parentId2_3, "Arrendatarios", "", "EXE", _exe, "&USR &PASS CPAM",
                                   CLS_Funciones.BmpToBytes(My.Resources.ico_Arrendatario), GetAssemblyUrl(), GetAssemblyName, "")

        _menuBal.CreateMenuOption(_parentId2_3, "Notificados", "", "EXE", _exe, "&USR &PASS CPAN",
                                   CLS_Funciones.BmpToBytes(My.Resources.ico_Notificado), GetAssemblyUrl(), GetAssemblyName, "")

        _menuBal.CreateMenuOption(_parentId2_3, "Autotransportes", "", "EXE", _exe, "&USR &PASS CPAS",
                                   CLS_Funciones.BmpToBytes(My.Resources.ico_ATF), GetAssemblyUrl(), GetAssemblyName, "")

        'OPCION: CAPTURA DE PREFACTURAS
        _menuBal.CreateMenuOption(_parentId3, "Captura de Prefactura", "", "EXE", _exe, "&USR &PASS CPAF 1",
                                   CLS_Funciones.BmpToBytes(My.Resources.ico_CapturaPrefactura), GetAssemblyUrl(), GetAssemblyName, "")

        ' These three options under Operación carry the exact captions that VerifyRibbon later
        ' lists by name.
        _menuBal.CreateMenuOption(_parentId3, "Pendientes por Emitir", "", "EXE", _exe, "&USR &PASS CPAG",
                                   CLS_Funciones.BmpToBytes(My.Resources.ico_PendientesPorEmitir), GetAssemblyUrl(), GetAssemblyName, "")

        _menuBal.CreateMenuOption(_parentId3, "Comprobantes Emitidos", "", "EXE", _exe, "&USR &PASS CPAH",
                                   CLS_Funciones.BmpToBytes(My.Resources.ico_Emitidos), GetAssemblyUrl(), GetAssemblyName, "")
    End Sub

    ''' <summary>
    ''' Creates a ribbon page, then fixes its group program code, adds one group and lists its
    ''' items. The page id feeds both the fix call and the group, and the group id feeds
    ''' RibbonAddItems.
    ''' </summary>
    Private Sub VerifyRibbon()
        Dim _lst As List(Of String) = Nothing
        Dim _ribbonCFDConfig As New CLS_RibbonConfiguration

        Dim _page As Integer = _ribbonCFDConfig.RibbonAddPage("Carta Porte", Me.GetAssemblyName())

        _ribbonCFDConfig.RibbonFixGroupProgramCode(_page, Me.GetAssemblyName)

        Dim _gropup As Integer = _ribbonCFDConfig.RibbonAddGroup(_page, 1, "Operación", Me.GetAssemblyName())
        _lst = New List(Of String)
        ' These strings are spelled exactly like the captions of the three Operación options that
        ' VerifyMenu creates. ExecuteAssemblyBookStructure runs VerifyMenu before this method.
        _lst.Add("Captura de Prefactura")
        _lst.Add("Pendientes por Emitir")
        _lst.Add("Comprobantes Emitidos")
        _ribbonCFDConfig.RibbonAddItems(_gropup, _lst, Me.GetAssemblyName())
    End Sub


    ''' <summary>
    ''' Calls GetOrCreateDefaultSubset on ten business objects, one instance each, and keeps
    ''' nothing. Six are the module's e-prefixed classes, and the rest are the shared client, branch
    ''' and product classes plus the e-prefixed federal autotransport class.
    ''' </summary>
    Private Sub VerifySubConjuntos()
        Dim _subsetBal01 As New CLS_eOperador_BAL
        _subsetBal01.GetOrCreateDefaultSubset()

        Dim _subsetBal02 As New CLS_ePropietario_BAL
        _subsetBal02.GetOrCreateDefaultSubset()

        Dim _subsetBal03 As New CLS_eArrendatario_BAL
        _subsetBal03.GetOrCreateDefaultSubset()

        Dim _subsetBal04 As New CLS_eNotificado_BAL
        _subsetBal04.GetOrCreateDefaultSubset()

        Dim _subsetBal05 As New CLS_eUbicacion_BAL
        _subsetBal05.GetOrCreateDefaultSubset()

        Dim _subsetBal06 As New CLS_eMercancia_BAL
        _subsetBal06.GetOrCreateDefaultSubset()

        Dim _subsetBal07 As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.Client
        _subsetBal07.GetOrCreateDefaultSubset()

        Dim _subsetBal08 As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SucursalBAL
        _subsetBal08.GetOrCreateDefaultSubset()

        Dim _subsetBal09 As New LORVAVEX.MINETRA.Satelites.Facturak.CLS_ProductoBAL
        _subsetBal09.GetOrCreateDefaultSubset()

        Dim _subsetBal10 As New CLS_eAutoTransporteFederal_BAL
        _subsetBal10.GetOrCreateDefaultSubset()

    End Sub

    ''' <summary>
    ''' Creates three procedures through CLS_OperacionCartaPorte_BAL, three through
    ''' CLS_ComprobanteCartaPorte_BAL and one through CLS_EDICartaPorte_BAL. It then goes back to
    ''' the CLS_ComprobanteCartaPorte_BAL instance for the AlterCreate calls.
    ''' </summary>
    Private Sub VerifyStoreProcedure()
        Dim _bal As New CLS_OperacionCartaPorte_BAL
        _bal.CreateProcedure_GetOperacionCartaPorte()
        _bal.CreateProcedure_SetOperacionCartaPorteId()
        _bal.CreateProcedure_CartaPorteMercanciasAConceptos()

        Dim _bal2 As New CLS_ComprobanteCartaPorte_BAL
        _bal2.CreateProcedure_DatosMercanciasCartaPorte()
        _bal2.CreateProcedure_GetFolAct()
        _bal2.CreateProcedure_CopyOperation()

        Dim _bal3 As New CLS_EDICartaPorte_BAL
        _bal3.CreateProcedure_GetCartaPorteById()

        ' _bal2 is reused after the EDI procedure. These twelve calls use the AlterCreate methods
        ' rather than the Create methods above, one per USP_CP_FK_ procedure named in each method.
        _bal2.AlterCreateProcedure_USP_CP_FK_Maestra()
        _bal2.AlterCreateProcedure_USP_CP_FK_Comprobante()
        _bal2.AlterCreateProcedure_USP_CP_FK_Conceptos()
        _bal2.AlterCreateProcedure_USP_CP_FK_Mercancias()
        _bal2.AlterCreateProcedure_USP_CP_FK_Ubicacion()
        _bal2.AlterCreateProcedure_USP_CP_FK_Ubicaciones()
        _bal2.AlterCreateProcedure_USP_CP_FK_EsMaterialPeligroso()
        _bal2.AlterCreateProcedure_USP_CP_FK_Autotransporte()
        _bal2.AlterCreateProcedure_USP_CP_FK_AutotransporteDet()
        _bal2.AlterCreateProcedure_USP_CP_FK_CartaPorte()
        _bal2.AlterCreateProcedure_USP_CP_FK_TiposFigura()
        _bal2.AlterCreateProcedure_USP_CP_FK_QrCode()

    End Sub

    ''' <summary>
    ''' A single CLS_ComprobanteCartaPorte_BAL instance handles both reports, the carta porte report
    ''' before the ComplementoCartaPorteTraslado one.
    ''' </summary>
    Private Sub VerifyReport()
        Dim _cp_bal As New CLS_ComprobanteCartaPorte_BAL
        _cp_bal.GetOrCreateReporteCartaPorte()
        _cp_bal.GetOrCreateReporteComplementoCartaPorteTraslado()
    End Sub

    ''' <summary>
    ''' Only the pedimento and guía de identificación classes get a default label here. This is the
    ''' last step before the commit in ExecuteAssemblyBookStructure.
    ''' </summary>
    Private Sub VerifyComplementaryControls()
        Dim _bal1 As New CLS_CartaPortePedimento_BAL
        _bal1.CreateDefaultLabel()

        Dim _bal2 As New CLS_CartaPorteGuiaIdentificacion_BAL
        _bal2.CreateDefaultLabel()

    End Sub

    ''' <summary>
    ''' Runs the help-book method of nineteen business objects: eleven CLS_CartaPorte detail
    ''' classes, seven e-prefixed classes and CLS_ComplementoCartaPorte_BAL. Each has its own method
    ''' name, for example GetOrCreateHelpseUbicacion on CLS_eUbicacion_BAL.
    ''' </summary>
    Private Sub CreateHelpBooks()
        Dim _bal1 As New CLS_CartaPorteMercancia_BAL
        _bal1.GetOrCreateHelpsMercancia()

        Dim _bal2 As New CLS_CartaPorteUbicacion_BAL
        _bal2.GetOrCreateHelpsUbicacion()

        Dim _bal3 As New CLS_CartaPorteAutoTransporteFederal_BAL
        _bal3.GetOrCreateHelpsAutoTransporteFederal()

        Dim _bal4 As New CLS_CartaPorteOperador_BAL
        _bal4.GetOrCreateHelpsOperador()

        Dim _bal5 As New CLS_CartaPortePropietario_BAL
        _bal5.GetOrCreateHelpsPropietario()

        Dim _bal6 As New CLS_CartaPorteArrendatario_BAL
        _bal6.GetOrCreateHelpsArrendatario()

        Dim _bal7 As New CLS_CartaPorteNotificado_BAL
        _bal7.GetOrCreateHelpsNotificado()

        ' The e-prefixed classes expose help methods with the same names as the CLS_CartaPorte
        ' classes above, but each call runs on its own class and instance.
        Dim _bal8 As New CLS_eOperador_BAL
        _bal8.GetOrCreateHelpsOperador()

        Dim _bal9 As New CLS_ePropietario_BAL
        _bal9.GetOrCreateHelpsPropietario()

        Dim _bal10 As New CLS_eArrendatario_BAL
        _bal10.GetOrCreateHelpsArrendatario()

        Dim _bal11 As New CLS_eNotificado_BAL
        _bal11.GetOrCreateHelpsNotificado()

        Dim _bal12 As New CLS_CartaPorteTransporteMaritimo_BAL
        _bal12.GetOrCreateHelpsTransporteMaritimo()

        Dim _bal13 As New CLS_CartaPorteTransporteAereo_BAL
        _bal13.GetOrCreateHelpsTransporteAereo()

        Dim _bal14 As New CLS_CartaPorteTransporteFerroviario_BAL
        _bal14.GetOrCreateHelpsTransporteFerroviario()

        Dim _bal15 As New CLS_CartaPorteTransporteFerroviarioCarro_BAL
        _bal15.GetOrCreateHelpsTransporteFerroviarioCarro()

        Dim _bal16 As New CLS_ComplementoCartaPorte_BAL
        _bal16.GetOrCreateHelpsComplementoCartaPorte()

        Dim _bal17 As New CLS_eUbicacion_BAL
        _bal17.GetOrCreateHelpseUbicacion()

        Dim _bal18 As New CLS_eAutoTransporteFederal_BAL
        _bal18.GetOrCreateHelpsAutoTransporteFederal()

        Dim _bal19 As New CLS_eMercancia_BAL
        _bal19.GetOrCreateHelpsMercancia()

    End Sub


End Class
End Namespace
