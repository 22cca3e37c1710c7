' Reads invoice and payment records from an external SQL interface and supports turning them into
' documents and accounting entries. The date-range readers check the interface connection first
' and then query through a DAO bound to GenericSQLConnectionString. Per-row helpers pick the
' company configuration by matching the issuer RFC, choose the addenda for an operation, and link
' complement data once the operation has an Id. A second group creates ledger accounts
' automatically for clients, products and suppliers and posts cancelled payments. These depend on
' shared globals such as gGeneralConfig, gSystemConfig and gSinfConnectionString, which some of
' them fill lazily. Several methods rewrap failures in a new Exception whose message names the
' method or carries a Spanish user message.
Imports System.Collections.Specialized
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Imports CartaPorteCore.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.Interfases
Imports LORVAVEX.MINETRA.Satelites.Facturak.Interfases.EntityObjects
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace BusinessLayer
Partial Public Class CLS_InterfaseGenericSQLBAL
    Implements LORVAVEX.MINETRA.Satelites.Facturak.IFacturakGenericSQLInterfase

#Region "Attributes"


#End Region
#Region "Methods"

    ''' <summary>
    ''' Loads the template for Book.TemplateId and adds requested header and detail fields as
    ''' hidden, 200-long template fields. A requested name is added only when the template lacks it
    ''' and the operation's header or detail DataTable has a column of that name; other names are
    ''' skipped without error. The book structure is rebuilt only when at least one field was added.
    ''' A Nothing Book or GenericOperation throws.
    ''' </summary>
    Protected Sub VerifyPrefacturaStructure(ByVal Book As CLS_BookInfo,
                                            ByVal GenericOperation As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_InterfaseGenericOperationInfo,
                                            ByVal AdditionalHeaderFields As StringCollection, ByVal AdditionalDetailFields As StringCollection)
        Try
            If Not Book Is Nothing AndAlso Not GenericOperation Is Nothing Then

                Dim template As New CLS_Template(Book.TemplateId)
                Dim modifications As Boolean = False

                ' A Nothing or empty collection skips its section, so either list may be omitted.
                If Not AdditionalHeaderFields Is Nothing AndAlso AdditionalHeaderFields.Count > 0 Then
                    For Each field In AdditionalHeaderFields
                        If Not template.Fields.Contains(field) AndAlso GenericOperation.dtFacturaEncabezado.Columns.Contains(field) Then
                            ' The field configuration is derived from the DataColumn itself, so
                            ' its type comes from the operation table and not from the caller.
                            Dim sec_field = CLS_Template_Fields.GetFieldConfiguration(GenericOperation.dtFacturaEncabezado.Columns(field), Mod_Enums.eSectionType.Header, 0)
                            ' Length and visibility are forced after the configuration is built,
                            ' overriding whatever GetFieldConfiguration derived from the column.
                            sec_field.Length = 200
                            sec_field.Hide = True
                            template.Fields.Add(sec_field)
                            modifications = True
                        End If
                    Next
                End If
                If Not AdditionalDetailFields Is Nothing AndAlso AdditionalDetailFields.Count > 0 Then
                    For Each field In AdditionalDetailFields
                        If Not template.Fields.Contains(field) AndAlso GenericOperation.dtFacturaDetalle.Columns.Contains(field) Then
                            ' Same handling as the header loop, but matched against
                            ' dtFacturaDetalle and configured for the Detail section.
                            Dim sec_field = CLS_Template_Fields.GetFieldConfiguration(GenericOperation.dtFacturaDetalle.Columns(field), Mod_Enums.eSectionType.Detail, 0)
                            sec_field.Length = 200
                            sec_field.Hide = True
                            template.Fields.Add(sec_field)
                            modifications = True
                        End If
                    Next
                End If

                ' VerifyBookStruct runs only when the template actually changed. A call whose
                ' fields all exist already leaves the book untouched.
                If modifications Then
                    Dim book_bl As New CLS_Book
                    book_bl.VerifyBookStruct(Book, template, False)
                End If
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
            End If
        Catch ex As Exception
            ' Every failure, including the missing-parameter one above, is rethrown with only its
            ' message text, prefixed by the class and method name.
            Dim msg As String = String.Format("CLS_InterfaseGenericSQLBAL.VerifyPrefacturaStructure: {0}", ex.Message)
            Throw New Exception(msg)
        End Try
    End Sub


    ''' <summary>
    ''' Returns the interface invoice rows between the two dates as a DataTable produced by the DAO.
    ''' </summary>
    Public Function GetRecordsFromInterfazTable(ByVal FechaInicial As Date, ByVal FechaFinal As Date) As DataTable
        Try
            ' Runs before the DAO is built, so GenericSQLConnectionString is read only after the
            ' connection check.
            VerifyInterfaseConnection()
            Dim dao As New LORVAVEX.MINETRA.Satelites.Facturak.CLS_InterfaseDAO
            dao.ConnectionString = GenericSQLConnectionString

            Return dao.GetRecordsFromInterfazTable(FechaInicial, FechaFinal)

        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Same flow as GetRecordsFromInterfazTable, but reads the payment interface table.
    ''' </summary>
    Public Function GetRecordsFromInterfazPagoTable(ByVal FechaInicial As Date, ByVal FechaFinal As Date) As DataTable
        Try
            VerifyInterfaseConnection()
            Dim dao As New LORVAVEX.MINETRA.Satelites.Facturak.CLS_InterfaseDAO
            dao.ConnectionString = GenericSQLConnectionString

            Return dao.GetRecordsFromInterfazPagoTable(FechaInicial, FechaFinal)

        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Chooses the company configuration for an invoice row. The row's RFC column has its spaces
    ''' and hyphens removed, and the trimmed value is compared with each entry's trimmed RfcCompany.
    ''' The first match wins. Example: "ABC-010101 XY1" becomes "ABC010101XY1" and matches an entry
    ''' whose RfcCompany is "ABC010101XY1 ". With no match it returns Nothing. A Nothing row or list
    ''' falls back to gSystemConfig.
    ''' </summary>
    Protected Function GetCompanyFacturakDatabase(ByVal row As DataRow, ByVal ProjectList As List(Of CartaPorteCore.EntityObjects.CLS_ConfiguracionInfo)) As LORVAVEX.MINETRA.Satelites.Facturak.CLS_ConfiguracionInfo
        Dim SystemConfig As LORVAVEX.MINETRA.Satelites.Facturak.CLS_ConfiguracionInfo = Nothing

        Try
            Dim Rfc As String
            If Not row Is Nothing AndAlso Not ProjectList Is Nothing Then
                Rfc = row("RFC").ToString()
                Rfc = Replace(Rfc, " ", "")
                Rfc = Replace(Rfc, "-", "")
                For Each config As CartaPorteCore.EntityObjects.CLS_ConfiguracionInfo In ProjectList
                    ' A Nothing RfcCompany, or a missing RFC column above, throws here. The catch
                    ' turns it into the "no RFC" message with the original as inner exception.
                    If Rfc.Trim() = config.RfcCompany.Trim Then
                        SystemConfig = config
                        Exit For
                    End If
                Next
            Else
                SystemConfig = gSystemConfig
            End If
        Catch ex As Exception
            Throw New Exception("No se indico RFC [Emisor] para esta Operacion", ex)
        End Try

        Return SystemConfig
    End Function


    ''' <summary>
    ''' Picks the addenda for an operation. It first searches by the receiver RFC. With exactly one
    ''' hit it returns that addenda whatever its voucher type. With several hits it returns the
    ''' first whose TipoComprobante equals the operation's type, or Nothing when none does. Only
    ''' when the receiver has no addenda at all does it search for a general addenda under the
    ''' issuing company's RFC and the operation's type, returning the first hit or Nothing.
    ''' </summary>
    Protected Function GetAddendaToOperacion(ByVal OperacionInfo As LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo) As LORVAVEX.MINETRA.Satelites.Facturak.CLS_AddendaInfo
        Dim addendaResult As LORVAVEX.MINETRA.Satelites.Facturak.CLS_AddendaInfo = Nothing
        ' The same object serves as the search filter for both lookups. The fallback overwrites
        ' its Rfc and adds type and general-flag criteria.
        Dim addenda As New LORVAVEX.MINETRA.Satelites.Facturak.CLS_AddendaInfo
        Dim addendas As List(Of LORVAVEX.MINETRA.Satelites.Facturak.CLS_AddendaInfo)
        Dim addendaBal As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_AddendaBAL()

        addenda.Rfc = OperacionInfo.Receptor.Rfc
        addendas = addendaBal.FindBy(addenda)

        If Not addendas Is Nothing AndAlso addendas.Count >= 1 Then
            ' In this branch a miss leaves Nothing and does not fall back to the general addenda
            ' below.
            If addendas.Count > 1 Then
                For Each ad As LORVAVEX.MINETRA.Satelites.Facturak.CLS_AddendaInfo In addendas
                    If ad.TipoComprobante = OperacionInfo.TipoComprobante.Id Then
                        addendaResult = ad
                        Exit For
                    End If
                Next
            Else
                addendaResult = addendas(0)
            End If
        Else
            ' Reached when the receiver lookup returns Nothing or an empty list.
            Dim c_bal As New LORVAVEX.MINETRA.Satelites.Facturak.CLS_CompaniaBAL
            Dim comp As LORVAVEX.MINETRA.Satelites.Facturak.CLS_CompaniaInfo
            comp = c_bal.GetCompaniaInfo
            addenda.Rfc = comp.Rfc
            addenda.TipoComprobante = OperacionInfo.TipoComprobante.Id
            addenda.IsAddendaGeneral = True

            addendas = addendaBal.FindBy(addenda)
            If Not addendas Is Nothing AndAlso addendas.Count > 0 Then
                addendaResult = addendas(0)
            Else
                addendaResult = Nothing
            End If
        End If

        Return addendaResult
    End Function


    ''' <summary>
    ''' Stamps the operation's Id onto the used-vehicle complement and saves it through the DAO.
    ''' Call it once OperacionInfo.Id holds the saved operation's id, because the complement is
    ''' updated with whatever Id contains. Operations without that complement are left alone.
    ''' </summary>
    Protected Function SetRelationOperationWithComplemento(ByVal m_GenericOperationInfo As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_InterfaseGenericOperationInfo,
                                                           ByVal OperacionInfo As LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo) As Integer
        Try
            'Complemento Vehiculos Usados
            If Not OperacionInfo.Complemento Is Nothing AndAlso Not OperacionInfo.Complemento.VehiculoUsado Is Nothing Then
                Dim vehiculo_dao As New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos.CLS_VehiculosUsadosDAO

                OperacionInfo.Complemento.VehiculoUsado.OperacionId = OperacionInfo.Id
                vehiculo_dao.Update(OperacionInfo.Complemento.VehiculoUsado)
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

    Public Property conv As DataTable
        Get
            Return m_conv
        End Get
        Set(ByVal value As DataTable)
            m_conv = value
        End Set
    End Property
#Region "anteriores"

    ''' <summary>
    ''' Creates a ledger account automatically for record Num_Doc of the client, product or supplier
    ''' book. It resolves the project and its connection string, reads the major-account keys from
    ''' document 1 of eConfigGral, and chooses the book and name columns by TipoDeAlta. It then
    ''' checks that the configured major account exists and calls AltaCuenta_Automatica. Success
    ''' produces no return value, and every failure surfaces as an exception prefixed with the
    ''' method name.
    ''' </summary>
    Private Sub CuentaContableClieProdAutomatico(ByVal TipoDeAlta As String, ByVal Num_Doc As Integer)

        Try
            Dim NumDocumento As String = ""
            Dim IdProject As Integer = 0

            ' A zero project id is replaced by the global project code and written back into
            ' gGeneralConfig, so later calls skip this step.
            If gGeneralConfig.IdSINFProject = 0 Then
                gGeneralConfig.IdSINFProject = [GLOBAL].CONFIG.ProjectCode
            End If

            ' If the id is still zero or negative, the method takes the else branch at the end and
            ' creates no account.
            If gGeneralConfig.IdSINFProject > 0 Then
                IdProject = gGeneralConfig.IdSINFProject
                Dim bal As New CLS_Project
                Dim project As CLS_ProjectInfo

                project = bal.GetProjectFromSys(IdProject)


                ' A project missing from the local system is requested from the license service.
                ' If neither source returns one, reading its properties below throws and the catch
                ' rewraps it.
                If project Is Nothing Then
                    Dim proxy As New CLS_LicenseServiceProxy
                    proxy.LicenseServiceActive()
                    project = proxy.GetProject(IdProject)
                End If

                Dim sinfConnStr = SqlHelper.BuildSQLConnectionString(
                                project.EbookServer,
                                project.EbookUser,
                                project.EbookPassword,
                                project.EbookDatabase)


                ' The shared connection string is set before the configuration and account books
                ' below are opened.
                gSinfConnectionString = sinfConnStr

                '*********************

                Dim BookConfGral As New CLS_Book_Document(New CLS_Book().GetBook("eConfigGral"))

                '*********************

                BookConfGral.SetNumDocto(1)

                If BookConfGral.dtEnc Is Nothing OrElse BookConfGral.dtEnc.Rows.Count <= 0 Then
                    Throw New Exception("No se encontró el documento [1] en el book eConfigGral")
                End If

                ' All three keys are read whatever TipoDeAlta is. A DBNull in any of these columns
                ' is read as an empty string.
                Dim CveCtaMayorClientes As String = BookConfGral.dtEnc.Rows(0)("CveCtaMayorClientes").ToString()
                Dim CveCtaMayorProveedores As String = BookConfGral.dtEnc.Rows(0)("CveCtaMayorProveedores").ToString()
                Dim CveCtaMayorProdcts As String = BookConfGral.dtEnc.Rows(0)("CveCtaMayorProdcts").ToString()

                '*********************
                Dim BookName As String = ""
                Dim BookName_Uso_Nombre As String = ""
                Dim BookName_Uso_Nombre_Largo As String = ""
                ' Starts as "N" and is switched to "C" for clients and suppliers. Products keep
                ' "N".
                Dim BookName_Uso_NombreComercial As String = "N"
                Dim CveCtaMayor As String = ""
                ' Only "C", "P" and "PROV" are accepted. Any other value, including an empty one,
                ' throws. Each branch checks only the key it uses.
                Select Case TipoDeAlta
                    Case "C"
                        If String.IsNullOrEmpty(CveCtaMayorClientes) Then
                            Throw New Exception("CveCtaMayorClientes, vacía en Configuracion General CxC.")
                        End If
                        ' NumDocumento receives the configured major-account key, and
                        ' GetCuentaInfo looks up that key.
                        NumDocumento = CveCtaMayorClientes
                        BookName = "eClient"
                        BookName_Uso_Nombre = "NombreComercial"
                        BookName_Uso_Nombre_Largo = "RazonSocial"
                        BookName_Uso_NombreComercial = "C"
                        ' A fixed literal passed as the last argument to AltaCuenta_Automatica. It
                        ' is independent of the configured key looked up below.
                        CveCtaMayor = "105.01"
                    Case "P"
                        If String.IsNullOrEmpty(CveCtaMayorProdcts) Then
                            Throw New Exception("CveCtaMayorProdcts, vacía en Configuracion General CxC.")
                        End If
                        NumDocumento = CveCtaMayorProdcts
                        BookName = "eProduct"
                        BookName_Uso_Nombre = "Descripcion"
                        BookName_Uso_Nombre_Largo = "DescripcionLarga"
                        BookName_Uso_NombreComercial = "N"
                        CveCtaMayor = "401.01"
                    Case "PROV"
                        If String.IsNullOrEmpty(CveCtaMayorProveedores) Then
                            Throw New Exception("CveCtaMayorProveedores, vacía en Configuracion General CxP.")
                        End If
                        NumDocumento = CveCtaMayorProveedores
                        BookName = "eSupplier"
                        BookName_Uso_Nombre = "NombreComercial"
                        BookName_Uso_Nombre_Largo = "RazonSocial"
                        BookName_Uso_NombreComercial = "C"
                        CveCtaMayor = "201.01"
                    Case Else
                        Throw New Exception("Tipo de Alta debe ser Cliente o Producto o Proveedor.")
                End Select
                '*********************

                Dim bal_conta As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL
                ' The configured key must exist in the account catalog, otherwise the method stops
                ' before creating anything.
                Dim CtaMayor = bal_conta.GetCuentaInfo(NumDocumento)

                If CtaMayor Is Nothing Then
                    Throw New Exception(String.Format("Clave de cuenta mayor {0} configurada no existe en catálogo de cuentas", NumDocumento.Trim()))
                End If

                ' HelperDataTable is filled before AltaCuenta_Automatica, which runs on the same
                ' BAL instance.
                bal_conta.HelperDataTable = bal_conta.GetCuentasContablesExt("CveCtaContable", "")

                'Alta Automatica
                Dim bookDataset As New CLS_BookDataset(BookName, "num_doc>0 and num_doc = " & Num_Doc)


                ' The dataset above selects only the row whose num_doc equals Num_Doc. With
                ' Num_Doc of 0 or below the num_doc>0 condition leaves it empty. A Nothing result
                ' is treated as a failed creation.
                Dim NumMayor = bal_conta.AltaCuenta_Automatica(bookDataset, CtaMayor,
                                           Num_Doc,
                                           BookName_Uso_Nombre, BookName_Uso_Nombre_Largo,
                                           BookName_Uso_NombreComercial, CveCtaMayor)

                If NumMayor Is Nothing Then
                    Throw New Exception("La Cuenta no pudo ser dada de alta; favor de dar de alta manual en el Catálogo de Cuentas.")
                End If
            Else
                ' Without a project, the method throws only when the CxC satellite reports an
                ' alert. An empty alert returns quietly with no account created.
                Dim message As String = GetSatelliteAlert("CxC")
                If Not String.IsNullOrEmpty(message) Then
                    Throw New Exception("No se pudo establecer la conexión con el proyecto CxC, no se podrá contabilizar el pago.")
                End If
            End If

        Catch ex As Exception
            ' Only the inner message text is kept, prefixed with the method name.
            Throw New Exception("CuentaContableClieProdAutomatico: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Acts only when CFDCancelado is 1. It resolves the operation's folio series and number, loads
    ''' gGeneralConfig if it is still Nothing, and checks whether CxC posting is automatic.
    ''' </summary>
    Public Sub ContabilizaFactCancelada(ByVal CFDCancelado As Integer, ByVal m_OperationInfo As LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo)

        Dim blnCancel As Boolean = CFDCancelado

        ' Only exactly 1 counts as cancelled. A value such as 2 or -1 ends up False here, even
        ' though the implicit conversion above would make it True.
        If CFDCancelado = 1 Then
            blnCancel = True
        Else
            blnCancel = False
        End If

        If blnCancel Then

            Dim SerieStr As String = m_OperationInfo.FolioSerie.ToString.Trim
            Dim serieBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL
            Dim serieInfo As LORVAVEX.MINETRA.Satelites.Facturak.CLS_SerieInfo = serieBAL.GetSeriesBySerie(SerieStr)

            Dim NumberStr As String = m_OperationInfo.FolioNumber.ToString.Trim

            Dim NumDocto As String
            Dim generalconfigBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_GeneralConfigBAL()
            ' Lazily loads the shared general configuration so the check below never reads a
            ' Nothing gGeneralConfig.
            If gGeneralConfig Is Nothing Then
                gGeneralConfig = generalconfigBAL.LoadGeneralConfiguracion()
            End If

            If gGeneralConfig.CxCContabilizaAutomatica Then

                NumDocto = ""

            End If

        End If

    End Sub


    ''' <summary>
    ''' Posts the cancellation of a payment. It loads the payment complement for Num_Doc and finds
    ''' the CxC operation by UUID, or by series and folio number when the UUID is empty. It
    ''' generates a cancellation policy only if the operation has none yet, then stores the folio on
    ''' the operation. Results and refusals are shown in message boxes, so the method expects an
    ''' interactive UI.
    ''' </summary>
    Public Sub ContabilizaPagoCancelado(ByVal m_ComprobanteInfo As LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComprobanteInfo, ByVal Num_Doc As String)

        Dim RecepcionPagosBAL As New CLS_RecepcionPagosBAL
        Dim complementoPago As CLS_Pago = RecepcionPagosBAL.GetComplementoByNumDoc(Num_Doc)

        Dim SerieStr As String = m_ComprobanteInfo.FolioSeries
        Dim serieBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL
        Dim serieInfo As LORVAVEX.MINETRA.Satelites.Facturak.CLS_SerieInfo = serieBAL.GetSeriesBySerie(SerieStr)

        Dim operacionBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_OperacionBAL
        Dim operacion As LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo

        ' Receipts without a UUID are matched by series plus folio number instead.
        If m_ComprobanteInfo.UUID = "" Then
            operacion = operacionBAL.GetOperacionPolizaCXCByFolioNumber(serieInfo, m_ComprobanteInfo.FolioNumber)
        Else
            operacion = operacionBAL.GetOperacionPolizaCXCByUUID(serieInfo, m_ComprobanteInfo.UUID)
        End If

        If operacion IsNot Nothing Then
            ' A stored cancellation folio marks the payment as already posted. Repeated calls show
            ' a message instead of generating a second policy.
            If String.IsNullOrEmpty(operacion.cxcFolioPolizaCanc) Then

                Dim FolioPoliza As String = RecepcionPagosBAL.GenerarPolizaPago(complementoPago, True, 0, Nothing, Date.MinValue)

                ' The folio is set on the operation before the update call, so the update persists
                ' the new cancellation folio.
                operacion.cxcFolioPolizaCanc = FolioPoliza
                operacionBAL.UpdateFolioPolizaCXC(operacion, True)

            Else
                MessageBox.Show("La Cancelación del PAGO ya está Contabilizado: " & operacion.cxcFolioPolizaCanc, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Else
            MessageBox.Show("No se encontró la Operación, No se Contabilizó", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If


    End Sub


    ''' <summary>
    ''' Builds a log entry for the accounting-account events. Any exception is rethrown with the
    ''' method name as prefix.
    ''' </summary>
    Function FillBitacoraObject(ByVal OperacionInfo As LORVAVEX.MINETRA.Satelites.Facturak.CLS_OperacionInfo, ByVal Evento As String, Optional ByVal Position As Integer = 0) As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces.CLS_BitacoraWelvoNiaInfo
        ' Only the two event texts matched below fill Descripcion. Any other event leaves it unset
        ' and sets Message to the "No" text.
        Dim cliente As New LORVAVEX.MINETRA.Satelites.Facturak.CLS_ClienteInfo
        Dim producto As New LORVAVEX.MINETRA.Satelites.Facturak.CLS_ProductoInfo
        Dim cuenta As Boolean = False

        Dim objBitacora As New LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces.CLS_BitacoraWelvoNiaInfo

        Try
            With objBitacora
                .Id = 0
                ' Now.Date drops the time of day, so the entry carries only the date.
                .FechaDeEvento = Now.Date
                .Origen = "WelvoNia"
                .Evento = Evento

                Select Case Evento
                    Case "Genera CtaContable a Cliente"
                        Dim clienteBAL As New LORVAVEX.MINETRA.Satelites.Facturak.CLS_ClienteBAL
                        ' The client is looked up by the receiver RFC. If the lookup returns
                        ' Nothing, reading CveCtaContable throws and the catch rewraps it.
                        cliente = clienteBAL.GetClienteByRfc(OperacionInfo.Receptor.Rfc)
                        If Not String.IsNullOrWhiteSpace(cliente.CveCtaContable) Then
                            cuenta = True
                        End If

                        ' If evaluates only the chosen branch, so CveCtaContable.ToString runs
                        ' only when the client has an account.
                        .Descripcion = If(cuenta, String.Format("Se generó una cuenta contable: {0} al cliente: {1}", cliente.CveCtaContable.ToString.Trim, OperacionInfo.Receptor.RazonSocial), String.Format("No se generó una cuenta contable al cliente: {0}", OperacionInfo.Receptor.RazonSocial))


                    Case "Genera CtaContable a Producto"
                        Dim productoBAL As New LORVAVEX.MINETRA.Satelites.Facturak.CLS_ProductoBAL
                        Dim tblProd As DataTable
                        ' Position indexes OperacionInfo.Detalle and defaults to 0. An empty
                        ' product table makes Rows(0) throw, which the catch below rethrows.
                        tblProd = productoBAL.cxc_ObtenProductosByClave(OperacionInfo.Detalle(Position).Codigo)
                        If Not String.IsNullOrWhiteSpace(tblProd.Rows(0).Item("CveCtaContable").ToString.Trim) Then
                            cuenta = True
                        End If

                        ' Unlike the If used for the client, IIf evaluates both formatted strings
                        ' every time. This cannot fail here because Rows(0) was already read on
                        ' the previous line.
                        .Descripcion = IIf(cuenta, String.Format("Se generó una cuenta contable: {0} al Producto: {1}", tblProd.Rows(0).Item("CveCtaContable").ToString.Trim, OperacionInfo.Detalle(Position).Descripcion), String.Format("No se generó una cuenta contable al Producto: {0}", OperacionInfo.Detalle(Position).Descripcion))


                End Select

                .UsuarioEvento = LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login
                ' cuenta stays False for unmatched events or blank accounts, so Message is then
                ' the "No" text.
                .Message = IIf(cuenta, "Cuenta contable generada: ok", "Cuenta contable generada: No")

            End With
        Catch ex As Exception
            Throw New Exception("FillBitacoraObject: " & ex.Message, ex)
        End Try

        Return objBitacora
    End Function

    ''' <summary>
    ''' Same matching as GetCompanyFacturakDatabase, but reads the EmisorRFC column of payment rows.
    ''' Spaces and hyphens are removed, the first trimmed RfcCompany match is returned, and a miss
    ''' returns Nothing. A Nothing row or list falls back to gSystemConfig.
    ''' </summary>
    Protected Function GetCompanyFacturakDatabasePago(ByVal row As DataRow, ByVal ProjectList As List(Of CartaPorteCore.EntityObjects.CLS_ConfiguracionInfo)) As LORVAVEX.MINETRA.Satelites.Facturak.CLS_ConfiguracionInfo
        Dim SystemConfig As LORVAVEX.MINETRA.Satelites.Facturak.CLS_ConfiguracionInfo = Nothing

        Try
            Dim Rfc As String
            If Not row Is Nothing AndAlso Not ProjectList Is Nothing Then
                Rfc = row("EmisorRFC").ToString()
                Rfc = Replace(Rfc, " ", "")
                Rfc = Replace(Rfc, "-", "")
                For Each config As CartaPorteCore.EntityObjects.CLS_ConfiguracionInfo In ProjectList
                    If Rfc.Trim() = config.RfcCompany.Trim Then
                        SystemConfig = config
                        Exit For
                    End If
                Next
            Else
                SystemConfig = gSystemConfig
            End If
        Catch ex As Exception
            Throw New Exception("No se indico RFC [Emisor] para esta Operacion", ex)
        End Try

        Return SystemConfig
    End Function

#End Region


End Class
End Namespace
