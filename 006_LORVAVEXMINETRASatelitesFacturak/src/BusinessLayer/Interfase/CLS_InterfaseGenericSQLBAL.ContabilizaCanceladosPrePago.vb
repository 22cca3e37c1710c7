' Handles the accounting side of cancelled invoices, cancelled payments and prepayments for the
' generic SQL interface, plus the lookups and mappings those steps need. New ledger accounts for a
' client, product or supplier are created from keys read from the general-configuration book.
' Cancellations are posted by asking the payment-reception layer for a new policy folio and
' writing it to the operation's cxcFolioPolizaCanc, which is also the marker checked first so an
' operation is not posted twice. Shared state comes from the globals gGeneralConfig,
' gSystemConfig, gSinfConnectionString and gUsuario and from the m_InterfaseDAO field, which is
' created lazily. Several paths report to the user through MessageBox dialogs instead of throwing.
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.GLOBAL.CONFIG
Imports LORVAVEX.PROCNASA.DataAccess
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.Security
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfase.CLS_ComplementoCartaPorteInterfaseBAL
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CartaPorte
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CartaPorte
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.INE
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.INE
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.INE
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace BusinessLayer.Interfase

Partial Public Class CLS_InterfaseGenericSQLBAL
    Implements IFacturakGenericSQLInterfase

    ''' <summary>
    ''' Creates a ledger account for document Num_Doc of the book chosen by TipoDeAlta: "C" for
    ''' clients, "P" for products, "PROV" for suppliers; any other value throws. It resolves the
    ''' project, points gSinfConnectionString at the project's database, reads the major-account
    ''' keys from document 1 of the eConfigGral book, checks that the chosen key exists in the
    ''' account catalogue, and then hands a dataset filtered to Num_Doc to AltaCuenta_Automatica.
    ''' gGeneralConfig must already be loaded, because it is dereferenced at once.
    ''' </summary>
    Private Sub CuentaContableClieProdAutomatico(TipoDeAlta As String, Num_Doc As Int32)
        Try
            Dim tCveCtaMayor As String = ""
            Dim idSINFProject As Integer = 0
            ' A project id of 0 falls back to CONFIG.ProjectCode and is stored back on the global,
            ' so later calls skip this step.
            If gGeneralConfig.IdSINFProject = 0 Then
                gGeneralConfig.IdSINFProject = CONFIG.ProjectCode
            End If
            ' When the id is still 0 or negative, no account is created, and the method throws
            ' only if GetSatelliteAlert("CxC") returns text; otherwise it returns silently.
            If gGeneralConfig.IdSINFProject > 0 Then
                idSINFProject = gGeneralConfig.IdSINFProject
                '---------Conección al Proyecto CxC para obtener las claves de cuentas Mayor------
                Dim ProjectInfo As CoreFoundation.Chk_Net.EntityObjects.CLS_ProjectInfo
                ProjectInfo = (New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project()).GetProjectFromSys(idSINFProject)

                ' When the local system lookup returns Nothing, the license service is activated
                ' first and then asked for the same project.
                If ProjectInfo Is Nothing Then
                    Dim cxcCHK = New CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy()
                    cxcCHK.LicenseServiceActive()
                    ProjectInfo = cxcCHK.GetProject(idSINFProject)
                End If
                ' The shared connection string is replaced before any book is read, so anything
                ' that reads this global sees the project's database from here on.
                gSinfConnectionString = SqlHelper.BuildSQLConnectionString(ProjectInfo.EbookServer,
                        ProjectInfo.EbookUser, ProjectInfo.EbookPassword, ProjectInfo.EbookDatabase)
                Dim BookInfo As Object
                Dim bkconfigGral = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
                BookInfo = bkconfigGral.GetBook("eConfigGral")
                If BookInfo Is Nothing Then
                    Throw New Exception("No se encontró el book [eConfigGral].")
                End If
                Dim BookDocument As CoreFoundation.eBook.BusinessLayer.CLS_Book_Document = New CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(BookInfo)
                ' General configuration lives in document number 1; an empty or missing header
                ' table is treated as a configuration error.
                Dim intNumDocto As Integer = 1
                BookDocument.SetNumDocto(intNumDocto)
                If BookDocument.dtEnc Is Nothing OrElse BookDocument.dtEnc.Rows.Count <= 0 Then
                    Throw New Exception("No se encontró el documento [" & intNumDocto & "] en el book eConfigGral")
                End If
                ' A null major-account column is read as "" and is then rejected only when it is
                ' the one the requested TipoDeAlta needs.
                Dim CveCtaMayorCxC As String = BookDocument.dtEnc.Rows(0)("CveCtaMayorClientes").ToString
                Dim CveCtaMayorCxP As String = CStr(IIf((IsDBNull(BookDocument.dtEnc.Rows(0)("CveCtaMayorProveedores"))), "",
                                               BookDocument.dtEnc.Rows(0)("CveCtaMayorProveedores")))
                Dim CveCtaMayorProduct As String = BookDocument.dtEnc.Rows(0)("CveCtaMayorProdcts").ToString

                Dim TabName As String = "" 'Para el DocDataTable
                Dim InduceDescriptionField As String = ""           'Para el DocDataTable
                Dim InduceLargeDescriptionField As String = ""     'Para el DocDataTable
                ' TipoCuenta stays "N" for products and becomes "C" for clients and suppliers;
                ' TabName and both description field names are always set by the case that does
                ' not throw.
                Dim TipoCuenta As String = "N"                      'Para el DocDataTable
                Dim PadreCuentaContable As String = ""             'Para el DocDataTable

                Dim CveCtaMayor As String = ""
                Dim ParentCuentaContableInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CuentaContableInfo
                Dim CveCtaContableDAO As CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL
                Dim BookDataset As CLS_BookDataset
                ' Each case pairs a configured major key with a fixed parent literal. For example,
                ' "PROV" takes CveCtaMayorCxP, reads eSupplier, describes the account from
                ' NombreComercial and RazonSocial, and passes parent "201.01" whatever key is
                ' configured.
                Select Case TipoDeAlta
                    Case "C"
                        If String.IsNullOrEmpty(CveCtaMayorCxC) Then
                            Throw New Exception("CveCtaMayorClientes, vacía en Configuracion General CxC.")
                        Else
                            CveCtaMayor = CveCtaMayorCxC      '"105.01"
                            TabName = "eClient"
                            InduceDescriptionField = "NombreComercial"
                            InduceLargeDescriptionField = "RazonSocial"
                            TipoCuenta = "C"
                            PadreCuentaContable = "105.01"
                        End If
                    Case "P"
                        If String.IsNullOrEmpty(CveCtaMayorProduct) Then
                            Throw New Exception("CveCtaMayorProdcts, vacía en Configuracion General CxC.")
                        Else
                            CveCtaMayor = CveCtaMayorProduct     '"401.01"
                            TabName = "eProduct"
                            InduceDescriptionField = "Descripcion"
                            InduceLargeDescriptionField = "DescripcionLarga"
                            TipoCuenta = "N"
                            PadreCuentaContable = "401.01"
                        End If
                    Case "PROV"
                        If String.IsNullOrEmpty(CveCtaMayorCxP) Then
                            Throw New Exception("CveCtaMayorProveedores, vacía en Configuracion General CxP.")
                        Else
                            CveCtaMayor = CveCtaMayorCxP          '"201.01"
                            TabName = "eSupplier"
                            InduceDescriptionField = "NombreComercial"
                            InduceLargeDescriptionField = "RazonSocial"
                            TipoCuenta = "C"
                            PadreCuentaContable = "201.01"
                        End If
                    Case Else
                        Throw New Exception("Tipo de Alta debe ser Cliente o Producto o Proveedor.")
                End Select

                CveCtaContableDAO = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL()
                ' The configured key must exist in the catalogue; its info becomes the parent
                ' passed to the creation call.
                ParentCuentaContableInfo = CveCtaContableDAO.GetCuentaInfo(CveCtaMayor)
                If ParentCuentaContableInfo Is Nothing Then
                    Throw New Exception(String.Format("Clave de cuenta mayor {0} configurada no existe en catálogo de cuentas", CveCtaMayor.Trim()))
                End If
                ' The helper table is filled on the same DAO instance, with every account ordered
                ' by CveCtaContable, before AltaCuenta_Automatica runs.
                CveCtaContableDAO.HelperDataTable = CveCtaContableDAO.GetCuentasContablesExt("CveCtaContable", "")
                ' For Num_Doc 42 the filter is "num_doc>0 and num_doc = 42"; a Num_Doc of 0 or
                ' less matches no row.
                BookDataset = New CLS_BookDataset(TabName, String.Format("num_doc>0 and num_doc = {0}", Num_Doc))

                Dim NewCtaResult As String = CveCtaContableDAO.AltaCuenta_Automatica(BookDataset, ParentCuentaContableInfo, Num_Doc, InduceDescriptionField, InduceLargeDescriptionField, TipoCuenta, PadreCuentaContable)
                ' Only Nothing counts as failure; any string returned, even an empty one, is
                ' accepted.
                If NewCtaResult Is Nothing Then
                    Throw New Exception("La Cuenta no pudo ser dada de alta; favor de dar de alta manual en el Catálogo de Cuentas.")
                End If
            Else
                If Not String.IsNullOrEmpty(GetSatelliteAlert("CxC")) Then
                    Throw New Exception("No se pudo establecer la conexión con el proyecto CxC, no se podrá contabilizar el pago.")
                End If
            End If

        Catch ex As Exception
            ' Every error leaves with the method name as a prefix; only the message is carried,
            ' because no inner exception is attached.
            Throw New Exception("CuentaContableClieProdAutomatico: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Posts the cancellation of an invoice's payment policies, but only when CFDCancelado is 1 and
    ''' CxCContabilizaAutomatica is on. The payment-policy operation is found by UUID, and then the
    ''' posted operation by series, folio and UUID. If the posted operation has no cancellation
    ''' folio yet, a cancellation policy is generated for each earlier payment of
    ''' m_OperationInfo.ID. Every stop along the way is reported with a dialog, except the two flag
    ''' checks, which exit silently.
    ''' </summary>
    Public Sub ContabilizaFactCancelada(CFDCancelado As Integer, m_OperationInfo As CLS_OperacionInfo)

        Dim CFDCanceladoOK As Boolean
        ' Only 1 enables posting; 0 and any other value, for example 2, leave CFDCanceladoOK False
        ' and the method does nothing.
        Select Case CFDCancelado
            Case 0
                CFDCanceladoOK = 0
            Case 1
                CFDCanceladoOK = 1
            Case Else
                CFDCanceladoOK = 0
        End Select
        If CFDCanceladoOK Then
            Dim SerieFactura As String = m_OperationInfo.FolioSerie.ToString.Trim
            Dim serieBal As New CLS_SerieBAL
            Dim SerieInfo As CLS_SerieInfo = serieBal.GetSeriesBySerie(SerieFactura)
            Dim FolioNumberFact As String = m_OperationInfo.FolioNumber.ToString.Trim
            Dim configBal As New CLS_GeneralConfigBAL()
            ' Loads the general configuration lazily and stores it on the global for later
            ' callers.
            If gGeneralConfig Is Nothing Then
                gGeneralConfig = configBal.LoadGeneralConfiguracion
            End If
            Dim generalConfig As Boolean = gGeneralConfig.CxCContabilizaAutomatica
            If generalConfig Then
                Dim OperacionBal As New CLS_OperacionBAL()
                Dim OperacionInfoPagos As CLS_OperacionInfo = OperacionBal.GetOperacionPolizaCXCByUUID(SerieInfo, m_OperationInfo.UUID)
                If OperacionInfoPagos IsNot Nothing Then
                    Dim operacionInfo As CLS_OperacionInfo = OperacionBal.GetOperacionContabilizada(SerieInfo, FolioNumberFact, m_OperationInfo.UUID)
                    If operacionInfo IsNot Nothing Then
                        ' An empty cxcFolioPolizaCanc means the cancellation has not been posted;
                        ' a filled one stops a second posting.
                        If String.IsNullOrEmpty(operacionInfo.cxcFolioPolizaCanc) Then 'Si se cancela Contabiliza
                            Dim RecepcionPagosBAL As New CLS_RecepcionPagosBAL
                            Dim PagoList As List(Of CLS_Pago) = RecepcionPagosBAL.GetPreviousPagos(m_OperationInfo.ID)
                            ' Each payment generates its own policy and immediately overwrites and
                            ' saves cxcFolioPolizaCanc, so with three payments the operation is
                            ' updated three times and ends with the third folio. An empty payment
                            ' list posts nothing and shows no message.
                            For Each PagoInfo As CLS_Pago In PagoList
                                Dim IdPago = PagoInfo.Id
                                Dim NotaCredito As Boolean = True
                                ' GenerarPolizaPago receives True here and in
                                ' ContabilizaPagoCancelado, both on cancellation paths.
                                Dim NewFolio = RecepcionPagosBAL.GenerarPolizaPago(PagoInfo, True)
                                operacionInfo.cxcFolioPolizaCanc = NewFolio
                                OperacionBal.UpdateFolioPolizaCXC(operacionInfo, True)
                            Next
                        Else
                            MessageBox.Show("La Cancelación ya está Contabilizada: " & operacionInfo.cxcFolioPolizaCanc, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        MessageBox.Show("No hay operación, No se Contabilizó", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    MessageBox.Show("No hay PAGO asociado a esta factura, No se Contabilizó", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Posts the cancellation of one payment complement, found by Num_Doc. Unlike
    ''' ContabilizaFactCancelada, it does not check CxCContabilizaAutomatica or a cancellation flag;
    ''' it relies only on the operation's cxcFolioPolizaCanc being empty to avoid a second posting.
    ''' </summary>
    Public Sub ContabilizaPagoCancelado(m_ComprobanteInfo As CLS_ComprobanteInfo, Num_Doc As String)
        Dim RecepcionPagosBAL As New CLS_RecepcionPagosBAL
        Dim PagoInfo As CLS_Pago = RecepcionPagosBAL.GetComplementoByNumDoc(Num_Doc)
        Dim SerieFactura As String = m_ComprobanteInfo.FolioSeries
        Dim serieBal As New CLS_SerieBAL
        Dim serieInfo As CLS_SerieInfo = serieBal.GetSeriesBySerie(SerieFactura)
        Dim OperacionBal As New CLS_OperacionBAL()
        Dim OperacionInfoPagos As CLS_OperacionInfo = Nothing
        ' A complement without a UUID is matched by folio number instead. In VB a Nothing string
        ' equals "", so a Nothing UUID also takes this path.
        If m_ComprobanteInfo.UUID = "" Then
            OperacionInfoPagos = OperacionBal.GetOperacionPolizaCXCByFolioNumber(serieInfo, m_ComprobanteInfo.FolioNumber)
        Else
            OperacionInfoPagos = OperacionBal.GetOperacionPolizaCXCByUUID(serieInfo, m_ComprobanteInfo.UUID)
        End If
        If OperacionInfoPagos IsNot Nothing Then
            If String.IsNullOrEmpty(OperacionInfoPagos.cxcFolioPolizaCanc) Then 'Si se cancela Contabiliza
                ' The policy folio is generated first and saved on the operation only afterwards,
                ' so the update never records a folio that was not produced.
                Dim NewFolio = RecepcionPagosBAL.GenerarPolizaPago(PagoInfo, True, 0, Nothing, Date.MinValue)
                OperacionInfoPagos.cxcFolioPolizaCanc = NewFolio
                OperacionBal.UpdateFolioPolizaCXC(OperacionInfoPagos, True)
            Else
                MessageBox.Show("La Cancelación del PAGO ya está Contabilizado: " & OperacionInfoPagos.cxcFolioPolizaCanc, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Else
            MessageBox.Show("No se encontró la Operación, No se Contabilizó", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

    ''' <summary>
    ''' This builds a log entry for account creation. Position indexes Detalle and is used only by
    ''' the product event. Any exception is rethrown with the method name as prefix.
    ''' </summary>
    Public Function FillBitacoraObject(OperacionInfo As CLS_OperacionInfo, Evento As String, Optional Position As Integer = 0) As CLS_BitacoraWelvoNiaInfo
        Dim infoCliente As New CLS_ClienteInfo
        Dim infoProducto As New CLS_ProductoInfo
        Dim tieneCuentaContable As Boolean = False

        Dim BitacoraInfo As New CLS_BitacoraWelvoNiaInfo
        Try
            With BitacoraInfo
                .Id = 0
                ' Only the date part is kept, so every event logged on the same day shares one
                ' FechaDeEvento.
                .FechaDeEvento = Now.Date
                .Origen = "WelvoNia"
                .Evento = Evento

                ' Only these two event texts fill Descripcion; any other Evento leaves it unset,
                ' and Message becomes the "No" text because tieneCuentaContable stays False.
                Select Case Evento
                    Case "Genera CtaContable a Cliente"
                        Dim ClienteBAL As New LORVAVEX.MINETRA.Satelites.Facturak.CLS_ClienteBAL()
                        ' The client is looked up by the receiver's RFC, so the account found is
                        ' whatever the catalogue holds for that RFC right now.
                        infoCliente = ClienteBAL.GetClienteByRfc(OperacionInfo.Receptor.Rfc)
                        If Not String.IsNullOrWhiteSpace(infoCliente.CveCtaContable) Then
                            tieneCuentaContable = True
                        End If
                        ' If evaluates only the chosen branch, so CveCtaContable.ToString.Trim
                        ' runs only when the client has an account.
                        .Descripcion = If(tieneCuentaContable,
                                               String.Format("Se generó una cuenta contable: {0} al cliente: {1}",
                                                             infoCliente.CveCtaContable.ToString.Trim,
                                                             OperacionInfo.Receptor.RazonSocial),
                                           String.Format("No se generó una cuenta contable al cliente: {0}",
                                                         OperacionInfo.Receptor.RazonSocial))
                    Case "Genera CtaContable a Producto"
                        Dim ProductoBAL As New LORVAVEX.MINETRA.Satelites.Facturak.CLS_ProductoBAL()
                        Dim dtProducto As DataTable = ProductoBAL.cxc_ObtenProductosByClave(OperacionInfo.Detalle(Position).Codigo)
                        ' A product code with no rows throws, and the error is rethrown below.
                        If Not String.IsNullOrWhiteSpace(dtProducto.Rows(0).Item("CveCtaContable").ToString.Trim) Then
                            tieneCuentaContable = True
                        End If
                        ' Unlike the If above, IIf evaluates both formats, so both read the same
                        ' row and Detalle item whichever one is kept.
                        .Descripcion = IIf(tieneCuentaContable,
                                               String.Format("Se generó una cuenta contable: {0} al Producto: {1}",
                                                           dtProducto.Rows(0).Item("CveCtaContable").ToString.Trim,
                                                             OperacionInfo.Detalle(Position).Descripcion),
                                           String.Format("No se generó una cuenta contable al Producto: {0}",
                                                         OperacionInfo.Detalle(Position).Descripcion))
                End Select
                ' gUsuario must be set; otherwise the null access is caught and rethrown with the
                ' method prefix.
                .UsuarioEvento = gUsuario.Login
                .Message = IIf(tieneCuentaContable,
                               "Cuenta contable generada: ok",
                               "Cuenta contable generada: No")
            End With
        Catch ex As Exception
            Throw New Exception("FillBitacoraObject: " & ex.Message, ex)
        End Try
        Return BitacoraInfo
    End Function

    ''' <summary>
    ''' Picks the company configuration whose RfcCompany matches the row's EmisorRFC. Spaces and
    ''' hyphens are removed from the row value only, and both sides are trimmed, so "ABC-010101 XY1"
    ''' becomes "ABC010101XY1" and matches a trimmed RfcCompany of the same text. The first match
    ''' wins, and no match returns Nothing. A missing row or list returns gSystemConfig, and any
    ''' error, such as a missing EmisorRFC column, is rethrown as a missing-emitter message with the
    ''' original as the inner exception.
    ''' </summary>
    Protected Function GetCompanyFacturakDatabasePago(ByVal row As DataRow, ByVal ProjectList As List(Of CLS_ConfiguracionInfo)) As CLS_ConfiguracionInfo
        Dim info As CLS_ConfiguracionInfo = Nothing
        Try
            If row IsNot Nothing AndAlso ProjectList IsNot Nothing Then
                Dim rfcCompania As String = row("EmisorRFC").ToString
                rfcCompania = Replace(rfcCompania, " ", "")
                rfcCompania = Replace(rfcCompania, "-", "")

                'Se obtiene la empresa, usando el rfc de la compaañia
                For Each configuracionInfo As CLS_ConfiguracionInfo In ProjectList
                    If rfcCompania.Trim = configuracionInfo.RfcCompany.Trim Then
                        info = configuracionInfo
                        Exit For
                    End If
                Next
            Else
                info = gSystemConfig
            End If
        Catch ex As Exception
            Throw New Exception("No se indico RFC [Emisor] para esta Operacion", ex)
        End Try
        Return info
    End Function

    ''' <summary>
    ''' Copies the interface operation onto OperationInfo and returns that same instance. It derives
    ''' four things along the way: the PUE payment account, one IVA tax entry, the receiver e-mail,
    ''' and the related-CFDI list. The general configuration is loaded fresh on each call instead of
    ''' being taken from gGeneralConfig.
    ''' </summary>
    Public Function SetValuesToOperationEventos(ByVal SQLOperacionInfo As CLS_InterfaseGenericOperationInfo, OperationInfo As CLS_OperacionInfo) As CLS_OperacionInfo
        Dim GeneralBal = New CLS_GeneralConfigBAL
        Dim Impuesto As CLS_ImpuestoInfo
        Dim generalConfig As New CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
        generalConfig = GeneralBal.LoadGeneralConfiguracion

        OperationInfo.FolioSerie = SQLOperacionInfo.FolioSerie
        OperationInfo.FolioNumber = SQLOperacionInfo.FolioNumber

        OperationInfo.InvoiceDate = SQLOperacionInfo.FechaFactura
        OperationInfo.FechaFactura = SQLOperacionInfo.FechaFactura
        OperationInfo.FormaPago = SQLOperacionInfo.FormaPago
        OperationInfo.CondicionesPago = SQLOperacionInfo.CondicionesPago
        OperationInfo.MetodoPago = SQLOperacionInfo.MetodoPago
        ' For "PUE", CuentaPagoDefault is used when it has at least 5 characters; for example,
        ' "102" is too short and is replaced by the account found by the description "banco".
        ' GenPago is set only when an account was found, and other payment methods leave both
        ' fields untouched.
        If OperationInfo.MetodoPago = "PUE" Then
            OperationInfo.CveCtaContablePago = generalConfig.CuentaPagoDefault
            If String.IsNullOrEmpty(OperationInfo.CveCtaContablePago) OrElse OperationInfo.CveCtaContablePago.Length < 5 Then
                ' The interface DAO field is created on first use and kept for later calls.
                If m_InterfaseDAO Is Nothing Then
                    m_InterfaseDAO = New CLS_GenericSQLInterfaseDAO()
                End If
                OperationInfo.CveCtaContablePago = m_InterfaseDAO.GetCuentaByDescripcion("banco")
            End If
            If Not String.IsNullOrEmpty(OperationInfo.CveCtaContablePago) Then
                OperationInfo.GenPago = True
            End If
        End If
        OperationInfo.MotivoDescuento = SQLOperacionInfo.MotivoDescuento
        OperationInfo.Moneda = SQLOperacionInfo.Moneda
        OperationInfo.Paridad = SQLOperacionInfo.Paridad
        OperationInfo.NumeroOrden = SQLOperacionInfo.NumeroOrden

        OperationInfo.NumeroControl = SQLOperacionInfo.NumeroControl

        OperationInfo.NumeroRemision = SQLOperacionInfo.NumeroRemision
        OperationInfo.ExpedidoEn = SQLOperacionInfo.Sucursal

        OperationInfo.Receptor = SQLOperacionInfo.Receptor
        OperationInfo.EntregarA = SQLOperacionInfo.EntregarA
        OperationInfo.Impresiones = SQLOperacionInfo.Impresiones

        OperationInfo.Subtotal = SQLOperacionInfo.Subtotal
        OperationInfo.DescuentoPorciento = SQLOperacionInfo.DescuentoPorciento

        OperationInfo.DescuentoImporte = SQLOperacionInfo.DescuentoImporte
        OperationInfo.IvaRetenido = SQLOperacionInfo.IvaRetenido
        OperationInfo.IsrRetenido = SQLOperacionInfo.IsrRetenido

        OperationInfo.IepsImporte = SQLOperacionInfo.IepsImporte
        OperationInfo.IepsPorciento = SQLOperacionInfo.IepsPorciento
        OperationInfo.TasaIva = SQLOperacionInfo.TasaIva
        OperationInfo.TotalIva = SQLOperacionInfo.TotalIva
        OperationInfo.TotalImporte = SQLOperacionInfo.TotalImporte

        OperationInfo.ISHPorciento = SQLOperacionInfo.ISHPorciento
        OperationInfo.ISHImporte = SQLOperacionInfo.ISHImporte

        OperationInfo.Observaciones1 = SQLOperacionInfo.Observaciones1
        OperationInfo.Observaciones2 = SQLOperacionInfo.Observaciones2
        OperationInfo.Observaciones3 = SQLOperacionInfo.Observaciones3
        OperationInfo.Observaciones4 = SQLOperacionInfo.Observaciones4
        OperationInfo.Observaciones5 = SQLOperacionInfo.Observaciones5
        OperationInfo.Observaciones6 = SQLOperacionInfo.Observaciones6
        OperationInfo.Observaciones7 = SQLOperacionInfo.Observaciones7
        OperationInfo.Observaciones8 = SQLOperacionInfo.Observaciones8
        OperationInfo.Observaciones9 = SQLOperacionInfo.Observaciones9
        OperationInfo.Observaciones10 = SQLOperacionInfo.Observaciones10
        OperationInfo.Observaciones11 = SQLOperacionInfo.Observaciones11
        OperationInfo.Observaciones12 = SQLOperacionInfo.Observaciones12
        OperationInfo.Observaciones13 = SQLOperacionInfo.Observaciones13
        OperationInfo.Observaciones14 = SQLOperacionInfo.Observaciones14
        OperationInfo.Observaciones15 = SQLOperacionInfo.Observaciones15
        OperationInfo.Observaciones16 = SQLOperacionInfo.Observaciones16
        OperationInfo.Observaciones17 = SQLOperacionInfo.Observaciones17
        OperationInfo.Observaciones18 = SQLOperacionInfo.Observaciones18
        OperationInfo.Observaciones19 = SQLOperacionInfo.Observaciones19
        OperationInfo.Observaciones20 = SQLOperacionInfo.Observaciones20
        OperationInfo.Observaciones21 = SQLOperacionInfo.Observaciones21
        OperationInfo.Observaciones22 = SQLOperacionInfo.Observaciones22
        OperationInfo.Observaciones23 = SQLOperacionInfo.Observaciones23
        OperationInfo.Observaciones24 = SQLOperacionInfo.Observaciones24
        OperationInfo.Observaciones25 = SQLOperacionInfo.Observaciones25

        OperationInfo.ExtraNumerico1 = SQLOperacionInfo.ExtraNumerico1
        OperationInfo.ExtraNumerico2 = SQLOperacionInfo.ExtraNumerico2
        OperationInfo.ExtraNumerico3 = SQLOperacionInfo.ExtraNumerico3
        OperationInfo.ExtraNumerico4 = SQLOperacionInfo.ExtraNumerico4
        OperationInfo.ExtraNumerico5 = SQLOperacionInfo.ExtraNumerico5
        OperationInfo.ExtraNumerico6 = SQLOperacionInfo.ExtraNumerico6
        OperationInfo.ExtraNumerico7 = SQLOperacionInfo.ExtraNumerico7
        OperationInfo.ExtraNumerico8 = SQLOperacionInfo.ExtraNumerico8
        OperationInfo.ExtraNumerico9 = SQLOperacionInfo.ExtraNumerico9
        OperationInfo.ExtraNumerico10 = SQLOperacionInfo.ExtraNumerico10

        OperationInfo.PDFFile = SQLOperacionInfo.PDFFile

        OperationInfo.Detalle = SQLOperacionInfo.Detalle


        OperationInfo.TipoComprobante = SQLOperacionInfo.TipoComprobante

        ' Impuestos.Add appends, so calling this twice on the same instance leaves two IVA
        ' entries; the entry mirrors TasaIva and TotalIva.
        Impuesto = New CLS_ImpuestoInfo
        Impuesto.Tasa = SQLOperacionInfo.TasaIva
        Impuesto.Importe = SQLOperacionInfo.TotalIva
        OperationInfo.Impuestos.Add(Impuesto)


        OperationInfo.NumCtaPago = SQLOperacionInfo.NumCtaPago

        OperationInfo.SerieFolioFiscalOriginal = SQLOperacionInfo.SerieFolioFiscalOriginal
        OperationInfo.FolioFiscalOriginal = SQLOperacionInfo.FolioFiscalOriginal
        OperationInfo.MontoFolioFiscalOriginal = SQLOperacionInfo.MontoFolioFiscalOriginal
        OperationInfo.FechaFolioFiscalOriginal = SQLOperacionInfo.FechaFolioFiscalOriginal

        ' SQLOperacionInfo.Serie must be set, because its BookId is read directly.
        OperationInfo.BookId = SQLOperacionInfo.Serie.BookId

        OperationInfo.Complemento = SQLOperacionInfo.Complemento

        OperationInfo.cxcFolioPolizaCanc = 0
        OperationInfo.CCE = SQLOperacionInfo.CCE

        If String.IsNullOrEmpty(OperationInfo.Receptor.Email) Then
            OperationInfo.Receptor.Email = If(Not String.IsNullOrEmpty(gSystemConfig.DefaultMail), gSystemConfig.DefaultMail, String.Empty)
        Else
            If String.Compare(OperationInfo.Receptor.Email, gSystemConfig.DefaultMail) <> 0 Then
                OperationInfo.Receptor.Email = String.Format("{0}{1}",
                                                             OperationInfo.Receptor.Email,
                                                             If(Not String.IsNullOrEmpty(gSystemConfig.DefaultMail),
                                                                String.Format(";{0}", gSystemConfig.DefaultMail),
                                                                String.Empty))
            End If
        End If
        OperationInfo.Version = SQLOperacionInfo.Version
        OperationInfo.UsoCFDI = SQLOperacionInfo.UsoCFDI
        OperationInfo.NumRegIdTrib = SQLOperacionInfo.NumRegIdTrib
        OperationInfo.ResidenciaFiscal = SQLOperacionInfo.ResidenciaFiscal


        OperationInfo.TipoRelacionCFDIRelacionado = SQLOperacionInfo.TipoRelacionCFDIRelacionado
        ' Related CFDIs are read only when a relation type is given. Entries are split on commas
        ' and not trimmed. Entries shorter than 36 characters are treated as control numbers and
        ' resolved to UUIDs across the series book ids; unresolved ones are dropped. Longer
        ' entries are kept as given. For example, "A12,<uuid>" becomes "U1,<uuid>" when A12
        ' resolves to U1.
        If Not String.IsNullOrEmpty(OperationInfo.TipoRelacionCFDIRelacionado) Then
            If Not String.IsNullOrEmpty(SQLOperacionInfo.UUIDCFDIRelacionado) Then
                If SQLOperacionInfo.UUIDCFDIRelacionado IsNot Nothing Then
                    Dim listOfCFDIRelacionados As New List(Of String)
                    listOfCFDIRelacionados = SQLOperacionInfo.UUIDCFDIRelacionado.Split(",").ToList

                    Dim uuidsRelacionados As String = ""
                    For Each uuidRelacionado As String In listOfCFDIRelacionados
                        If uuidRelacionado.Length < 36 Then
                            ' A new DAO and a fresh book-id list are fetched for each short entry,
                            ' on the system connection string.
                            Dim m_operationInfoDAO = New CLS_OperacionDAO
                            m_operationInfoDAO.ConnectionString = CONFIG.SystemConnectionString
                            Dim booksId = m_operationInfoDAO.GetSeriesBookId()
                            Dim uuid As String = m_operationInfoDAO.GetUUIDByNoControl(uuidRelacionado, booksId)
                            If Not String.IsNullOrEmpty(uuid) Then
                                uuidsRelacionados += If(uuidsRelacionados = "", uuid, String.Format(",{0}", uuid))
                            End If
                        Else
                            uuidsRelacionados += If(uuidsRelacionados = "", uuidRelacionado, String.Format(",{0}", uuidRelacionado))
                        End If
                    Next
                    OperationInfo.UUIDCFDIRelacionado = uuidsRelacionados
                End If
            End If
        End If

        ' When nothing is resolved, or no relation list was ever set, the relation type is cleared
        ' so that a type is never left without UUIDs; a Nothing value also compares equal here.
        If OperationInfo.UUIDCFDIRelacionado = String.Empty Then
            OperationInfo.TipoRelacionCFDIRelacionado = String.Empty
        End If

        Return OperationInfo
    End Function

#Region "SavesComplementoPagos"
    ''' <summary>
    ''' Finishes a prepayment in a fixed order: it marks the interface record as processed without
    ''' error and saves that feedback, prints a pre-invoice when AutoPrintPreInvoice is on, saves
    ''' the payments, and marks the first payment as not generated. Then, when ID_Op_Pago is
    ''' positive, it resets the operation's generated status. PagoList must hold at least one item.
    ''' No value is returned, so callers receive Nothing.
    ''' </summary>
    Public Function SavePrePago(m_GenericOperationInfo As CLS_InterfaseGenericOperationInfo, m_InterfaseDAO As CLS_GenericSQLInterfaseDAO, m_OperationBAL As CLS_OperacionBAL, PagoList As List(Of CLS_Pago), RecepcionPagosBAL As CLS_RecepcionPagosBAL, OperationPago As CLS_OperacionInfo, MessageRow As System.Data.DataRow, ID_Op_Pago As Integer) As Object
        'Success
        m_GenericOperationInfo.IsError = False
        m_GenericOperationInfo.FacturakProcesado = True
        m_InterfaseDAO.UpdateFeedBackPagoInfo(m_GenericOperationInfo)

        SetNewMensaje(MessageRow, 1, True, "Imprimiendo una prefactura...(4)")
        If gSystemConfig.AutoPrintPreInvoice Then
            m_OperationBAL.PrintPrefactura(OperationPago)
        End If

        ' The whole list is saved, but only the first payment gets the returned id and is passed
        ' to UpdatePagoGen.
        PagoList.Item(0).Id = RecepcionPagosBAL.Save(PagoList)
        PagoList.Item(0).IsGenerated = "0"
        RecepcionPagosBAL.UpdatePagoGen(PagoList.Item(0), OperationPago.Id, OperationPago.Serie.BookId, OperationPago.Id)

        If ID_Op_Pago > 0 Then
            ' The caller's OperationPago is changed in place: its Id becomes ID_Op_Pago before the
            ' status update.
            OperationPago.Id = ID_Op_Pago
            OperationPago.IsGenerated = False
            m_OperationBAL.UpdateStatusGenerado(OperationPago)
        End If

        SetNewMensaje(MessageRow, 888, False, "Procesado ...OK.")
    End Function

    ''' <summary>
    ''' Delegates the check of paid, previous-balance and unpaid amounts for a UUID and installment
    ''' number to the payment-reception DAO and returns its text. Any error is rethrown as a new
    ''' exception that carries only the message.
    ''' </summary>
    Private Function GetValidaCantidadesPagadas(UUID As String, TotalFactura As Decimal, ImpPagado As Decimal, ImpSaldoAnt As Decimal, ImpSaldoInsoluto As Decimal, Parcialidad As Integer) As String
        Try
            Dim dao As New CLS_RecepcionPagosDAO

            Dim DoctoRelacionadoList As List(Of CLS_DoctoRelacionado)
            DoctoRelacionadoList = New List(Of CLS_DoctoRelacionado)
            Return dao.GetValidaCantidadesPagadas(UUID, ImpPagado, ImpSaldoAnt, ImpSaldoInsoluto, Parcialidad)
        Catch ex As Exception
            Throw New Exception(ex.Message())
        End Try
    End Function

#End Region

End Class

End Namespace
