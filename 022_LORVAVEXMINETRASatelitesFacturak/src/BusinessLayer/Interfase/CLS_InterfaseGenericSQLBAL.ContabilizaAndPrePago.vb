' Handles the accounting side of invoice and payment operations. It creates a ledger account for a
' client, product or supplier under a parent account set in configuration, and posts the
' cancellation of a payment. It builds log records about generated accounts, picks a company
' configuration by issuer RFC, copies an interface operation onto an operation record, and saves a
' pre-payment. The methods share global state: gGeneralConfig, gSystemConfig and
' gSinfConnectionString, plus the class field m_InterfaseDAO. CuentaContableClieProdAutomatico may
' write the project id into gGeneralConfig and always replaces gSinfConnectionString before it
' reads any book.
Imports System.ServiceModel
Imports System.Windows.Forms
Imports SpreadsheetGear
Imports LORVAVEX.MINETRA.CoreFoundation.exportData.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.PROCNASA.Utilities
Imports LORVAVEX.PROCNASA.Excepciones
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfase
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports System.Data.SqlClient

Namespace BusinessLayer.Interfase

Partial Public Class CLS_InterfaseGenericSQLBAL
    Implements IFacturakGenericSQLInterfase

    ''' <summary>
    ''' Creates a ledger account for master record Num_Doc of type TipoDeAlta ("C", "P" or "PROV").
    ''' It resolves the project, builds the connection string and reads the parent-account keys from
    ''' document 1 of book eConfigGral. It then picks the parent key and master-table field names
    ''' for the type and hands them to AltaCuenta_Automatica. With no project id it only throws when
    ''' GetSatelliteAlert("CxC") is non-empty, and otherwise returns without creating anything.
    ''' Every failure is rethrown with the method name prefixed to the message.
    ''' </summary>
    Private Sub CuentaContableClieProdAutomatico(ByVal TipoDeAlta As String, Num_Doc As Integer)
        Try
            Dim CveCuentaMayor As String = ""
            Dim bisIdProject As Integer = 0

            ' The global ProjectCode is used only when the configured id is still zero. Writing it
            ' into the shared gGeneralConfig makes later calls skip this step.
            If gGeneralConfig.IdSINFProject = 0 And PROCNASA.GLOBAL.CONFIG.ProjectCode IsNot Nothing Then
                gGeneralConfig.IdSINFProject = PROCNASA.GLOBAL.CONFIG.ProjectCode
            End If

            If gGeneralConfig.IdSINFProject > 0 Then '### Hay conexión SINF Disponible 
                bisIdProject = gGeneralConfig.IdSINFProject
                Dim projectBAL As New CLS_Project
                Dim SinfProjectInfo As CLS_ProjectInfo = projectBAL.GetProjectFromSys(bisIdProject)

                ' The license service is the fallback when the project is not found through
                ' GetProjectFromSys. LicenseServiceActive is called before GetProject on the same
                ' proxy. If both lookups give Nothing, reading EbookServer below fails and
                ' surfaces through the Catch.
                If SinfProjectInfo Is Nothing Then
                    Dim t = New CLS_LicenseServiceProxy
                    t.LicenseServiceActive()
                    SinfProjectInfo = t.GetProject(bisIdProject)
                End If

                ' Every call overwrites the global connection string with the resolved project's
                ' server, user, password and database.
                gSinfConnectionString = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(SinfProjectInfo.EbookServer,
                                                                                  SinfProjectInfo.EbookUser,
                                                                                  SinfProjectInfo.EbookPassword,
                                                                                  SinfProjectInfo.EbookDatabase)


                '### Inicio Abre Libro de Configuracion General_SINF 
                Dim bookBAL As New CLS_Book
                ' The general configuration book must exist, or the method stops here before any
                ' account work.
                Dim obj = bookBAL.GetBook("eConfigGral")
                If obj Is Nothing Then Throw New System.Exception("No se encontró el book [eConfigGral].")

                Dim book As New CLS_Book_Document(obj)
                ' Document number 1 holds the general configuration, and its header table must
                ' have at least one row.
                book.SetNumDocto(1)
                If (book.dtEnc Is Nothing OrElse book.dtEnc.Rows.Count <= 0) Then
                    Throw New System.Exception("No se encontró el documento [1] en el book eConfigGral")
                End If
                ' All three parent keys are read whatever the type. Only the key for the chosen
                ' type is checked for emptiness in the Select below. A missing column makes the
                ' DataRow indexer throw.
                Dim CveCtaMayorClientes As String = book.dtEnc.Rows(0)("CveCtaMayorClientes").ToString
                Dim CveCtaMayorProveedores As String = book.dtEnc.Rows(0)("CveCtaMayorProveedores").ToString
                Dim CveCtaMayorProdcts As String = book.dtEnc.Rows(0)("CveCtaMayorProdcts").ToString

                ' These defaults are overwritten by every accepted case, so they only matter if
                ' the Select changes.
                Dim TablaMaestra As String = ""
                Dim CampoName As String = ""
                Dim CampoRfc As String = ""
                Dim CampoEsCte As String = "N"
                Dim CampoIvaTasa As String = ""

                ' Matching is exact and case-sensitive, so "c" or "Prov" falls to Case Else.
                ' Example: "PROV" gives table eSupplier, name field NombreComercial, second field
                ' RazonSocial and CampoEsCte "C". Clients and suppliers share "C"; products get
                ' "N".
                Select Case TipoDeAlta
                    Case "C"
                        If String.IsNullOrEmpty(CveCtaMayorClientes) Then
                            Throw New System.Exception("CveCtaMayorClientes, vacía en Configuracion General CxC.")
                        End If
                        CveCuentaMayor = CveCtaMayorClientes
                        TablaMaestra = "eClient"
                        CampoName = "NombreComercial"
                        CampoRfc = "RazonSocial"
                        CampoEsCte = "C"
                        CampoIvaTasa = "105.01"
                    Case "P"
                        If String.IsNullOrEmpty(CveCtaMayorProdcts) Then
                            Throw New System.Exception("CveCtaMayorProdcts, vacía en Configuracion General CxC.")
                        End If
                        CveCuentaMayor = CveCtaMayorProdcts
                        TablaMaestra = "eProduct"
                        CampoName = "Descripcion"
                        CampoRfc = "DescripcionLarga"
                        CampoEsCte = "N"
                        CampoIvaTasa = "401.01"
                    Case "PROV"
                        If String.IsNullOrEmpty(CveCtaMayorProveedores) Then
                            Throw New System.Exception("CveCtaMayorProveedores, vacía en Configuracion General CxP.")
                        End If
                        CveCuentaMayor = CveCtaMayorProveedores
                        TablaMaestra = "eSupplier"
                        CampoName = "NombreComercial"
                        CampoRfc = "RazonSocial"
                        CampoEsCte = "C"
                        CampoIvaTasa = "201.01"
                    Case Else
                        Throw New System.Exception("Tipo de Alta debe ser Cliente o Producto o Proveedor.")
                End Select

                '*** Aqui va a depender del Tipo de Alta ***
                ' "C" = Cliente ; "P" = Producto ; "PROV" = Proveedor 

                Dim TrabajoBAL As New CLS_CuentaContableBAL
                ' The parent key must already exist in the account catalogue, or the new child
                ' account has nowhere to hang.
                Dim infoFather As CLS_CuentaContableInfo = TrabajoBAL.GetCuentaInfo(CveCuentaMayor)
                If infoFather Is Nothing Then Throw New System.Exception(String.Format("Clave de cuenta mayor {0} configurada no existe en catálogo de cuentas", CveCuentaMayor.Trim))

                ' HelperDataTable is filled with the whole account list on this same TrabajoBAL
                ' instance just before AltaCuenta_Automatica runs.
                TrabajoBAL.HelperDataTable = TrabajoBAL.GetCuentasContablesExt("CveCtaContable", "") ' Debe ser "CveCtaContable" C001,C002,Cn: Buscar la Siguiente 

                ' For Num_Doc = 5 the filter is "num_doc>0 and num_doc = 5". A zero or negative
                ' Num_Doc selects no rows.
                Dim dsMaestro As New CLS_BookDataset(TablaMaestra, String.Format("num_doc>0 and num_doc = {0}", Num_Doc)) 'Cliente, Proveedor o Producto segun el caso 
                Dim NvaCuenta = TrabajoBAL.AltaCuenta_Automatica(dsMaestro, infoFather, Num_Doc, CampoName, CampoRfc, CampoEsCte, CampoIvaTasa)
                ' A Nothing result means no account was created, and the user is told to add it by
                ' hand.
                If NvaCuenta Is Nothing Then Throw New System.Exception("La Cuenta no pudo ser dada de alta; favor de dar de alta manual en el Catálogo de Cuentas.")

            Else
                ' This is the branch with no project id. It fails only when the CxC satellite
                ' alert text is non-empty.
                If GetSatelliteAlert("CxC") <> "" Then 'Tabla Global CxC 
                    Throw New System.Exception("No se pudo establecer la conexión con el proyecto CxC, no se podrá contabilizar el pago.")
                End If
            End If
        Catch ex As Exception
            ' Only the message is kept, so the original exception and its stack do not reach the
            ' caller.
            Throw New Exception("CuentaContableClieProdAutomatico: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only CFDCancelado = 1 enters the branch. Inside it the serie and folio are read, and the
    ''' global general configuration is loaded if it has not been loaded yet.
    ''' </summary>
    Public Sub ContabilizaFactCancelada(ByVal CFDCancelado As Integer, ByVal m_OperationInfo As CLS_OperacionInfo)

        Dim bisCFDCancelado As Boolean = CBool(CFDCancelado)
        ' This line overrides the CBool result. For example, CFDCancelado = 2 converts to True
        ' above but becomes False here, so only exactly 1 counts as canceled.
        If CFDCancelado = 1 Then bisCFDCancelado = True Else bisCFDCancelado = False

        If bisCFDCancelado Then
            Dim FolioSerie As String = m_OperationInfo.FolioSerie.ToString.Trim
            Dim lSerieBAL As New CLS_SerieBAL
            Dim Serieinfo As CLS_SerieInfo = lSerieBAL.GetSeriesBySerie(FolioSerie)

            Dim strFolioNumber As String = m_OperationInfo.FolioNumber.ToString.Trim

            Dim BAL As New CLS_GeneralConfigBAL
            ' The global configuration is loaded lazily, so CxCContabilizaAutomatica can be read
            ' even when nothing has filled gGeneralConfig before.
            If gGeneralConfig Is Nothing Then gGeneralConfig = BAL.LoadGeneralConfiguracion()

            If (gGeneralConfig.CxCContabilizaAutomatica) Then
                Dim CveCuentaIf As String = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Posts the accounting entry for a canceled payment. It loads the payment complement for
    ''' Num_Doc and finds the CxC operation within the comprobante's serie. If the operation has no
    ''' cancellation policy folio yet, it generates one, stores it and persists it. Otherwise it
    ''' tells the user by MessageBox, so this path is interactive.
    ''' </summary>
    Public Sub ContabilizaPagoCancelado(ByVal m_ComprobanteInfo As CLS_ComprobanteInfo, ByVal Num_Doc As String)
        Dim PagoBAL As New CLS_RecepcionPagosBAL
        Dim PagoComled As CLS_Pago = PagoBAL.GetComplementoByNumDoc(Num_Doc)
        Dim FolioSerie As String = m_ComprobanteInfo.FolioSeries
        Dim lSerieBAL As New CLS_SerieBAL
        Dim Serieinfo As CLS_SerieInfo = lSerieBAL.GetSeriesBySerie(FolioSerie)

        Dim m_OperationBAL As New CLS_OperacionBAL
        Dim m_OperationInfo As CLS_OperacionInfo
        ' In VB a Nothing string equals "", so a comprobante with a Nothing UUID is also searched
        ' by folio number.
        If (m_ComprobanteInfo.UUID = "") Then
            m_OperationInfo = m_OperationBAL.GetOperacionPolizaCXCByFolioNumber(Serieinfo, m_ComprobanteInfo.FolioNumber)
        Else
            m_OperationInfo = m_OperationBAL.GetOperacionPolizaCXCByUUID(Serieinfo, m_ComprobanteInfo.UUID)
        End If

        If (Not m_OperationInfo Is Nothing) Then
            ' A non-empty cancellation folio means the cancellation was already posted, which
            ' prevents a second policy for the same payment.
            If (String.IsNullOrEmpty(m_OperationInfo.cxcFolioPolizaCanc)) Then
                ' The folio returned by GenerarPolizaPago is written to the operation and saved
                ' through UpdateFolioPolizaCXC with True.
                Dim strFolioPolizaCxC As String = PagoBAL.GenerarPolizaPago(PagoComled, True, 0, Nothing, Date.MinValue)
                m_OperationInfo.cxcFolioPolizaCanc = strFolioPolizaCxC
                m_OperationBAL.UpdateFolioPolizaCXC(m_OperationInfo, True)
            Else
                MessageBox.Show("La Cancelación del PAGO ya está Contabilizado: " & m_OperationInfo.cxcFolioPolizaCanc, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Else
            MessageBox.Show("No se encontró la Operación, No se Contabilizó", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Builds a log record for an account-generation event, dated today with origin "WelvoNia" and
    ''' the current user's login. Isvalor becomes True only when the looked-up account key is
    ''' non-blank, and it drives both Descripcion and Message. Any other Evento leaves Descripcion
    ''' unset and Message set to the "No" text.
    ''' </summary>
    Public Function FillBitacoraObject(ByVal OperacionInfo As CLS_OperacionInfo, ByVal Evento As String, Optional ByVal Position As Integer = 0) As CLS_BitacoraWelvoNiaInfo
        Dim ClienteInfo As New CLS_ClienteInfo
        Dim ProductoInfo As New CLS_ProductoInfo
        Dim Isvalor As Boolean = False

        Dim InfoBitacora As New CLS_BitacoraWelvoNiaInfo
        Try
            With InfoBitacora
                .Id = 0
                .FechaDeEvento = Now.Date
                .Origen = "WelvoNia"
                .Evento = Evento
                Select Case Evento
                    Case "Genera CtaContable a Cliente"
                        Dim ClienteBAL As New CLS_ClienteBAL
                        ' The client is found by the receptor's RFC, and its current account key
                        ' decides the wording of the description.
                        ClienteInfo = ClienteBAL.GetClienteByRfc(OperacionInfo.Receptor.Rfc)

                        If (Not String.IsNullOrWhiteSpace(ClienteInfo.CveCtaContable)) Then Isvalor = True
                        .Descripcion = If(Isvalor = True, String.Format("Se generó una cuenta contable: {0} al cliente: {1}", ClienteInfo.CveCtaContable.ToString.Trim, OperacionInfo.Receptor.RazonSocial), _
                                                           String.Format("No se generó una cuenta contable al cliente: {0}", OperacionInfo.Receptor.RazonSocial))
                    Case "Genera CtaContable a Producto"
                        Dim ProductoBAL As New CLS_ProductoBAL
                        ' Position picks the detail line, 0 by default. Only the first row of the
                        ' product lookup is used, so an empty result table throws and is wrapped
                        ' by the Catch.
                        Dim dt As DataTable = ProductoBAL.cxc_ObtenProductosByClave(OperacionInfo.Detalle(Position).Codigo)

                        If (Not String.IsNullOrWhiteSpace(dt.Rows(0).Item("CveCtaContable").ToString.Trim)) Then Isvalor = True
                        .Descripcion = IIf(Isvalor = True, String.Format("Se generó una cuenta contable: {0} al Producto: {1}", dt.Rows(0).Item("CveCtaContable").ToString.Trim, OperacionInfo.Detalle(Position).Descripcion), _
                                                           String.Format("No se generó una cuenta contable al Producto: {0}", OperacionInfo.Detalle(Position).Descripcion))

                End Select
                .UsuarioEvento = PROCNASA.GLOBAL.gUsuario.Login
                .Message = IIf(Isvalor = True, "Cuenta contable generada: ok", "Cuenta contable generada: No")
            End With
        Catch ex As Exception
            ' Unlike CuentaContableClieProdAutomatico, the original exception is kept as the inner
            ' exception here.
            Throw New Exception("FillBitacoraObject: " & ex.Message, ex)
        End Try
        Return InfoBitacora
    End Function

    ''' <summary>
    ''' Chooses the company configuration whose RfcCompany equals the row's EmisorRFC. Spaces and
    ''' hyphens are removed from the row value only, both sides are trimmed, and the comparison is
    ''' case-sensitive. Example: "ABC-123 456" becomes "ABC123456". The first match wins, and no
    ''' match returns Nothing. A Nothing row or list returns gSystemConfig.
    ''' </summary>
    Protected Function GetCompanyFacturakDatabasePago(ByVal row As DataRow, ByVal ProjectList As List(Of CLS_ConfiguracionInfo)) As CLS_ConfiguracionInfo
        Dim CompanyInfo As CLS_ConfiguracionInfo = Nothing

        Try
            If (Not row Is Nothing AndAlso Not ProjectList Is Nothing) Then
                Dim RFCEmisor As String = row("EmisorRFC").ToString
                RFCEmisor = Replace(RFCEmisor, " ", "")
                RFCEmisor = Replace(RFCEmisor, "-", "")
                For Each item As CLS_ConfiguracionInfo In ProjectList
                    If (RFCEmisor.Trim = item.RfcCompany.Trim) Then
                        CompanyInfo = item
                        Exit For
                    End If
                Next
            Else
                CompanyInfo = gSystemConfig
            End If
        Catch ex As Exception
            ' Any failure, including a row without an EmisorRFC column, is reported as a missing
            ' issuer RFC.
            Throw New System.Exception("No se indico RFC [Emisor] para esta Operacion", ex)
        End Try
        Return CompanyInfo
    End Function

    ''' <summary>
    ''' Copies the interface operation's header, totals, extra fields and detail onto OperationInfo,
    ''' then returns the same instance it changed. It loads the general configuration fresh instead
    ''' of using the global one. The payment account, e-mail and related-CFDI fields get extra
    ''' handling beyond a plain copy.
    ''' </summary>
    Public Function SetValuesToOperationEventos(ByVal SQLOperacionInfo As CLS_InterfaseGenericOperationInfo, ByVal OperationInfo As CLS_OperacionInfo) As CLS_OperacionInfo
        'Evento 24
        Dim BAL As New CLS_GeneralConfigBAL
        Dim GeneralConfigInfo As New CLS_GeneralConfigInfo
        GeneralConfigInfo = BAL.LoadGeneralConfiguracion

        OperationInfo.FolioSerie = SQLOperacionInfo.FolioSerie
        OperationInfo.FolioNumber = SQLOperacionInfo.FolioNumber
        OperationInfo.InvoiceDate = SQLOperacionInfo.FechaFactura
        OperationInfo.FechaFactura = SQLOperacionInfo.FechaFactura
        OperationInfo.FormaPago = SQLOperacionInfo.FormaPago
        OperationInfo.CondicionesPago = SQLOperacionInfo.CondicionesPago
        OperationInfo.MetodoPago = SQLOperacionInfo.MetodoPago
        ' Only an exact "PUE" sets the payment account and GenPago. Other methods leave both as
        ' they were on OperationInfo.
        If OperationInfo.MetodoPago = "PUE" Then
            OperationInfo.CveCtaContablePago = GeneralConfigInfo.CuentaPagoDefault
            'INICIO OBTENCION DE CUENTAS POR NOMBRE
            If String.IsNullOrEmpty(OperationInfo.CveCtaContablePago) OrElse OperationInfo.CveCtaContablePago.Length < 10 Then
                ' The class field is created lazily, so later calls on this instance reuse the
                ' same DAO.
                If (m_InterfaseDAO Is Nothing) Then
                    m_InterfaseDAO = New DataLayer.Interfaces.CLS_GenericSQLInterfaseDAO
                End If
                OperationInfo.CveCtaContablePago = m_InterfaseDAO.GetCuentaByDescripcion("banco")
            End If
            'FIN OBTENCION DE CUENTAS POR NOMBRE
            If Not String.IsNullOrEmpty(OperationInfo.CveCtaContablePago) Then
                ' GenPago is turned on only when some payment account was found, either from the
                ' default or from the lookup.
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

        Dim Info As New CLS_ImpuestoInfo
        Info.Tasa = SQLOperacionInfo.TasaIva
        Info.Importe = SQLOperacionInfo.TotalIva
        ' Impuestos is appended to, not reset, so calling this twice on the same OperationInfo
        ' leaves two IVA entries.
        OperationInfo.Impuestos.Add(Info)

        OperationInfo.NumCtaPago = SQLOperacionInfo.NumCtaPago

        OperationInfo.SerieFolioFiscalOriginal = SQLOperacionInfo.SerieFolioFiscalOriginal
        OperationInfo.FolioFiscalOriginal = SQLOperacionInfo.FolioFiscalOriginal
        OperationInfo.MontoFolioFiscalOriginal = SQLOperacionInfo.MontoFolioFiscalOriginal
        OperationInfo.FechaFolioFiscalOriginal = SQLOperacionInfo.FechaFolioFiscalOriginal
        OperationInfo.BookId = SQLOperacionInfo.Serie.BookId
        OperationInfo.Complemento = SQLOperacionInfo.Complemento
        OperationInfo.cxcFolioPolizaCanc = 0
        OperationInfo.CCE = SQLOperacionInfo.CCE

        If String.IsNullOrEmpty(OperationInfo.Receptor.Email) Then
            OperationInfo.Receptor.Email = If(Not String.IsNullOrEmpty(gSystemConfig.DefaultMail), gSystemConfig.DefaultMail, String.Empty)
        Else
            If (String.Compare(OperationInfo.Receptor.Email, gSystemConfig.DefaultMail) <> 0) Then OperationInfo.Receptor.Email = String.Format("{0}{1}", OperationInfo.Receptor.Email, If(Not String.IsNullOrEmpty(gSystemConfig.DefaultMail), String.Format(";{0}", gSystemConfig.DefaultMail), String.Empty))
        End If

        OperationInfo.Version = SQLOperacionInfo.Version
        OperationInfo.UsoCFDI = SQLOperacionInfo.UsoCFDI
        OperationInfo.NumRegIdTrib = SQLOperacionInfo.NumRegIdTrib
        OperationInfo.ResidenciaFiscal = SQLOperacionInfo.ResidenciaFiscal
        OperationInfo.TipoRelacionCFDIRelacionado = SQLOperacionInfo.TipoRelacionCFDIRelacionado

        ' Related CFDIs arrive as a comma-separated list. An entry shorter than 36 characters is
        ' treated as a control number and resolved to a UUID; unresolved entries are dropped.
        ' Longer entries are kept as they are, and entries are not trimmed. Example:
        ' "A100,<36-char UUID>" becomes "<resolved UUID>,<36-char UUID>".
        If Not String.IsNullOrEmpty(OperationInfo.TipoRelacionCFDIRelacionado) AndAlso Not String.IsNullOrEmpty(SQLOperacionInfo.UUIDCFDIRelacionado) Then
            If SQLOperacionInfo.UUIDCFDIRelacionado IsNot Nothing Then
                Dim uuidrelacionado As New List(Of String)
                uuidrelacionado = SQLOperacionInfo.UUIDCFDIRelacionado.Split(",").ToList
                Dim UUIDFacturado As String = ""
                For Each item As String In uuidrelacionado
                    If item.Length < 36 Then
                        ' A new DAO and the series BookId list are fetched again for each short
                        ' entry.
                        Dim dao As New CLS_OperacionDAO
                        dao.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                        Dim Series As List(Of Integer) = dao.GetSeriesBookId()
                        Dim UUIDbyNoControl As String = dao.GetUUIDByNoControl(item, Series)
                        If Not String.IsNullOrEmpty(UUIDbyNoControl) Then
                            ' The comma is added only after the first accepted UUID, so the result
                            ' has no leading or trailing separator.
                            UUIDFacturado = UUIDFacturado + If(UUIDFacturado = "", UUIDbyNoControl, $",{UUIDbyNoControl}")
                        End If
                    Else
                        UUIDFacturado = UUIDFacturado + If(UUIDFacturado = "", item, $",{item}")
                    End If
                Next
                OperationInfo.UUIDCFDIRelacionado = UUIDFacturado
            End If
        End If
        ' When no UUID is left, or none was set (Nothing also equals ""), the relation type is
        ' cleared so no relation type is sent without UUIDs.
        If OperationInfo.UUIDCFDIRelacionado = String.Empty Then
            OperationInfo.TipoRelacionCFDIRelacionado = String.Empty
        End If
        Return OperationInfo

    End Function

    ''' <summary>
    ''' Finishes a pre-payment in a fixed order. It marks the interface record processed without
    ''' error and writes that feedback, optionally prints the pre-invoice, and saves the payments.
    ''' It then links the first payment to the operation and finally, when ID_Op_Pago is positive,
    ''' marks that operation as not generated. The m_InterfaseDAO parameter is used here, not the
    ''' class field of the same name. PagoList must hold at least one payment.
    ''' </summary>
    Public Function SavePrePago(ByVal m_GenericOperationInfo As CLS_InterfaseGenericOperationInfo, ByVal m_InterfaseDAO As DataLayer.Interfaces.CLS_GenericSQLInterfaseDAO, ByVal m_OperationBAL As CLS_OperacionBAL, ByVal PagoList As List(Of CLS_Pago), ByVal RecepcionPagosBAL As CLS_RecepcionPagosBAL, ByVal OperationPago As CLS_OperacionInfo, ByVal MessageRow As DataRow, ByVal ID_Op_Pago As Integer)

        m_GenericOperationInfo.IsError = False
        m_GenericOperationInfo.FacturakProcesado = True

        m_InterfaseDAO.UpdateFeedBackPagoInfo(m_GenericOperationInfo)

        SetNewMensaje(MessageRow, 1, True, "Imprimiendo una prefactura...(4)")

        If gSystemConfig.AutoPrintPreInvoice Then
            m_OperationBAL.PrintPrefactura(OperationPago)
        End If
        ' Save receives the whole list, but only the first payment gets the returned id.
        PagoList(0).Id = RecepcionPagosBAL.Save(PagoList)
        PagoList(0).IsGenerated = "0"
        ' OperationPago.Id is read here before ID_Op_Pago overwrites it below, so moving this call
        ' after that block would change which operation the payment is linked to.
        RecepcionPagosBAL.UpdatePagoGen(PagoList(0), OperationPago.Id, OperationPago.Serie.BookId, OperationPago.Id)
        If ID_Op_Pago > 0 Then
            OperationPago.Id = ID_Op_Pago
            OperationPago.IsGenerated = False
            m_OperationBAL.UpdateStatusGenerado(OperationPago)
        End If

        ' Code 888 with False is the final status written to MessageRow for this operation.
        SetNewMensaje(MessageRow, 888, False, "Procesado ...OK.")

    End Function

    ''' <summary>
    ''' Passes the UUID, paid amount, previous balance, outstanding balance and installment number
    ''' to the payment DAO and returns its result string. Failures are rethrown keeping only the
    ''' message.
    ''' </summary>
    Private Function GetValidaCantidadesPagadas(ByVal UUID As String, ByVal TotalFactura As Decimal, ByVal ImpPagado As Decimal, ByVal ImpSaldoAnt As Decimal, ByVal ImpSaldoInsoluto As Decimal, ByVal Parcialidad As Integer) As String
        Try
            Dim BAL As New CLS_RecepcionPagosDAO
            Dim ObjPagoresult As New List(Of CLS_DoctoRelacionado)
            Dim Result As String = BAL.GetValidaCantidadesPagadas(UUID, ImpPagado, ImpSaldoAnt, ImpSaldoInsoluto, Parcialidad)
            Return Result
        Catch ex As Exception
            Throw New System.Exception(ex.Message)
        End Try
    End Function
End Class
End Namespace
