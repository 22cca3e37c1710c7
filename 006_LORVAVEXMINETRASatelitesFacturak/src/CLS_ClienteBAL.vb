' Customer business layer over a customer DAO. It decides between insert and update by looking a
' customer up by RFC, or by RFC plus customer key. The found Id is written back onto the incoming
' object, and storage is left to the DAO. Most public methods replace the m_ClienteDAO field with
' a fresh DAO from NewClienteDAO, so a connection string set through the property carries over to
' later calls. It also creates a ledger account for a stored customer from the eConfigGral book,
' registers customer buttons for an integrator configuration, and writes a button icon to a
' temporary folder.
Imports LORVAVEX.MINETRA.Satelites.Facturak.CLS_PagoBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataAccessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports System.IO
Imports System.Drawing
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Public Class CLS_ClienteBAL
    ''' <summary>
    ''' DAO shared by all instance methods. Most methods overwrite it with NewClienteDAO() before
    ''' use. GetClient, UpdateFieldsClient, AddColumnDefault and UpdateKeyClient use whatever the
    ''' constructor or the last call left here.
    ''' </summary>
    Dim m_ClienteDAO As CLS_ClienteDAO
    Public ApplicationPath As String = ""
    ''' <summary>
    ''' The getter reads the current DAO, not m_ConnectionString. The setter writes both: the
    ''' current DAO is updated at once, and the stored copy reaches every DAO built later by
    ''' NewClienteDAO.
    ''' </summary>
    Public Property ConnectionString As String
        Get
            Return m_ClienteDAO.ConnectionString
        End Get
        Set(value As String)
            m_ClienteDAO.ConnectionString = value
            m_ConnectionString = value
        End Set
    End Property
    ''' <summary>
    ''' Stays Nothing until the ConnectionString setter runs. While it is Nothing, NewClienteDAO
    ''' leaves each new DAO with its own default connection string.
    ''' </summary>
    Dim m_ConnectionString As String = Nothing
    ''' <summary>
    ''' Builds a new DAO for each operation and applies the remembered connection string when one
    ''' was set, so replacing m_ClienteDAO does not lose the caller's connection.
    ''' </summary>
    Private Function NewClienteDAO() As CLS_ClienteDAO
        Dim dao As New CLS_ClienteDAO()
        If m_ConnectionString IsNot Nothing Then
            dao.ConnectionString = m_ConnectionString
        End If
        Return dao
    End Function
    ''' <summary>
    ''' Returns the DAO's Insert or Update result. ExisteCliente runs first and writes the stored Id
    ''' into ClienteInfo.Id, which is what lets the Update below target the existing row.
    ''' </summary>
    Public Function SaveOrUpdate(ClienteInfo As CLS_ClienteInfo) As Integer
        Try
            m_ClienteDAO = NewClienteDAO()
            Dim result As Integer
            If Not ExisteCliente(ClienteInfo) Then
                result = m_ClienteDAO.Insert(ClienteInfo, "")
            Else
                Dim ClientInfo As CLS_ClienteInfo
                ' The stored record is looked up as in ExisteCliente, and its CveCtaContable is copied
                ' over the incoming one. An update through this path therefore keeps the
                ' ledger account already assigned, including one created by
                ' CuentaContableClienAutomatico.
                If ClienteInfo.ClaveCliente = "0" OrElse String.IsNullOrEmpty(ClienteInfo.ClaveCliente) Then
                    ClientInfo = m_ClienteDAO.GetClienteByRfc(ClienteInfo.Rfc)
                Else
                    ClientInfo = m_ClienteDAO.GetClienteByRfcClave(ClienteInfo.Rfc, ClienteInfo.ClaveCliente)
                End If
                ClienteInfo.CveCtaContable = ClientInfo.CveCtaContable
                result = m_ClienteDAO.Update(ClienteInfo, "")
            End If
            Return result
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Same insert-or-update decision as SaveOrUpdate, including the Id filled in by ExisteCliente.
    ''' The Update here writes the caller's CveCtaContable as given, so an empty value replaces the
    ''' stored account.
    ''' </summary>
    Public Function Save(ClienteInfo As CLS_ClienteInfo) As Integer
        Try
            m_ClienteDAO = NewClienteDAO()
            Dim result As Integer
            If Not ExisteCliente(ClienteInfo) Then
                result = m_ClienteDAO.Insert(ClienteInfo, "")
            Else
                result = m_ClienteDAO.Update(ClienteInfo, "")
            End If
            Return result
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Insert-only catalog fill keyed by RFC (plus ClaveCliente when it is neither empty nor "0").
    ''' A new customer gets the Insert result; an existing one gets the Id that ExisteCliente copied
    ''' into ClienteInfo.
    ''' </summary>
    Public Function SaveToFillCatalog(ClienteInfo As CLS_ClienteInfo) As Integer
        Try
            m_ClienteDAO = NewClienteDAO()
            ' A blank RFC skips everything and returns 0. Any exception in this method is
            ' passed on to the caller.
            If ClienteInfo.Rfc.Trim <> "" Then

                If Not ExisteCliente(ClienteInfo) Then
                    LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog("No existe: " & ClienteInfo.Rfc.ToString, "Interfase", EventLogEntryType.Information, "Application")
                    ' Defaults applied only on insert: a blank trade name takes the legal name,
                    ' and a blank e-mail becomes "@". For example, NombreComercial "  " with
                    ' RazonSocial "ACME SA" is stored as "ACME SA". IIf evaluates both branches
                    ' and its Object result is converted back to String.
                    ClienteInfo.NombreComercial = IIf(ClienteInfo.NombreComercial.Trim = String.Empty, ClienteInfo.RazonSocial, ClienteInfo.NombreComercial)
                    ClienteInfo.Email = IIf(ClienteInfo.Email.Trim = String.Empty, "@", ClienteInfo.Email)
                    Dim Result = m_ClienteDAO.Insert(ClienteInfo, "")
                    LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog("Salgo Insert: " & ClienteInfo.Rfc.ToString & " NRES=" & Result, "Interfase", EventLogEntryType.Information, "Application")
                    Return Result
                Else
                    ' ClienteInfo.Id was set by ExisteCliente when it found the record; nothing is
                    ' written to the DAO on this branch.
                    Return ClienteInfo.Id
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Existence is decided by ClaveCliente alone; the RFC is used only in the log text. The same
    ''' trade-name and e-mail defaults as SaveToFillCatalog are applied before the insert.
    ''' </summary>
    Public Function SaveToFillCatalogByClave(ClienteInfo As CLS_ClienteInfo) As Integer
        Try
            m_ClienteDAO = NewClienteDAO()
            Dim lstCliente As CLS_ClienteInfo = m_ClienteDAO.GetClienteByClave(ClienteInfo.ClaveCliente)
            ' The record is inserted only when the key is not found. For an existing key the
            ' function returns the existing Id.
            If lstCliente Is Nothing Then ' No Existe
                LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog("No existe: " & ClienteInfo.Rfc.ToString, "Interfase", EventLogEntryType.Information, "Application")
                ClienteInfo.NombreComercial = IIf(ClienteInfo.NombreComercial.Trim = String.Empty, ClienteInfo.RazonSocial, ClienteInfo.NombreComercial)
                ClienteInfo.Email = IIf(ClienteInfo.Email.Trim = String.Empty, "@", ClienteInfo.Email)
                Dim Result = m_ClienteDAO.Insert(ClienteInfo, "")
                LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog("Salgo Insert: " & ClienteInfo.Rfc.ToString & " NRES=" & Result, "Interfase", EventLogEntryType.Information, "Application")
                Return Result
            Else
                Return lstCliente.Id
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' The search object carries only RFC, trade name, legal name and fiscal address, so the match
    ''' ignores the key and every other field of the incoming record.
    ''' </summary>
    Public Function SaveToFillCatalogByFind(ClienteInfo As CLS_ClienteInfo) As Integer
        Try
            Dim oClientInfo As New CLS_ClienteInfo
            oClientInfo.Rfc = ClienteInfo.Rfc
            oClientInfo.NombreComercial = ClienteInfo.NombreComercial
            oClientInfo.RazonSocial = ClienteInfo.RazonSocial
            oClientInfo.DomicilioFical = ClienteInfo.DomicilioFical

            m_ClienteDAO = NewClienteDAO()
            Dim lstCliente As List(Of CLS_ClienteInfo) = m_ClienteDAO.FindBy(oClientInfo)
            ' An insert happens only when FindBy returns Nothing (no match). A match returns the
            ' first found Id.
            If lstCliente Is Nothing Then ' No Existe
                LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog("No existe: " & ClienteInfo.Rfc.ToString, "Interfase", EventLogEntryType.Information, "Application")
                ' The original ClienteInfo is inserted as received; unlike the other catalog
                ' fills, no trade-name or e-mail defaults are applied here.
                Dim Result = m_ClienteDAO.Insert(ClienteInfo, "")
                LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog("Salgo Insert: " & ClienteInfo.Rfc.ToString & " NRES=" & Result, "Interfase", EventLogEntryType.Information, "Application")
                Return Result
            Else
                Return lstCliente(0).Id
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Creates a ledger account for a stored customer that has none. It first resolves the project
    ''' Id, then finds the project through the system lookup or the license service, and sets the
    ''' global eBook connection string. It then requires document 1 of eConfigGral before building
    ''' the account. Any failure is rethrown as a plain Exception whose message is prefixed with the
    ''' method name.
    ''' </summary>
    Public Function CuentaContableClienAutomatico(Cliente As CLS_ClienteInfo) As Integer
        Try
            Dim cveCtaMayor As String = ""
            Dim idSINF As Integer = 0

            ' Built directly, not through NewClienteDAO, so this DAO keeps its own default
            ' connection string even when ConnectionString was set on this instance.
            Dim Clientdao As New CLS_ClienteDAO
            Dim boConfigGral As CLS_Book_Document
            ' A zero project Id is filled from the global project code through CInt. A non-numeric
            ' code throws there, and the error is rewrapped by the Catch.
            If gGeneralConfig.IdSINFProject = 0 Then
                gGeneralConfig.IdSINFProject = CInt(LORVAVEX.PROCNASA.[GLOBAL].CONFIG.ProjectCode)
            End If
            If gGeneralConfig.IdSINFProject > 0 Then
                idSINF = gGeneralConfig.IdSINFProject
                ' Two-step lookup: the system first. If that yields Nothing, the license service
                ' is activated and asked for the same Id; a second Nothing stops the method.
                Dim ProyectoSesion = (New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project).GetProjectFromSys(idSINF)
                If ProyectoSesion Is Nothing Then
                    Dim litactivo = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy()
                    litactivo.LicenseServiceActive()
                    ProyectoSesion = litactivo.GetProject(idSINF)
                End If
                If ProyectoSesion Is Nothing Then
                    Throw New Exception($"No encontré el proyecto [{idSINF}]")
                End If
                ' Replaces the global gSinfConnectionString with one built from the project's
                ' eBook server, user, password and database. This happens before any eConfigGral
                ' book is opened in this method.
                gSinfConnectionString = LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(ProyectoSesion.EbookServer,
                                                                                               ProyectoSesion.EbookUser,
                                                                                               ProyectoSesion.EbookPassword,
                                                                                               ProyectoSesion.EbookDatabase)
                boConfigGral = New CLS_Book_Document((New CLS_Book).GetBook("eConfigGral"))
                boConfigGral.SetNumDocto(1)

                ' Document 1 must have at least one header row; the later read of Rows(0) on the
                ' second instance of the same book depends on this check.
                If boConfigGral.dtEnc Is Nothing OrElse boConfigGral.dtEnc.Rows.Count <= 0 Then
                    Throw New Exception("No encontré el documento [1] en el book eConfigGral")
                End If

                'Camputar la cuenta contable para el cliente
                If Not String.IsNullOrEmpty(Cliente.Rfc) Then ''Si viene utilizando el button
                    ' Only a customer found by RFC whose stored CveCtaContable is empty gets an
                    ' account. An empty RFC, an unknown RFC or a customer that already has an
                    ' account ends the method without any change or error.
                    Dim ClientCompute As CLS_ClienteInfo = Clientdao.GetClienteByRfc(Cliente.Rfc)
                    If ClientCompute IsNot Nothing AndAlso String.IsNullOrEmpty(ClientCompute.CveCtaContable) Then
                        Dim ebookHelper As String = ""
                        Dim clientAccountCharacters As String = ""
                        Dim wordsExcludedFromPayee As String = ""
                        Dim CLabel As String = "N"

                        ' Passed unchanged to AltaCuenta_Automatica as its last argument.
                        Dim defaultAccount As String = "105.01"

                        ' Busco cuenta contable por default para la alta automática
                        Dim configGralCxC = New CLS_Book_Document((New CLS_Book).GetBook("eConfigGral"))

                        configGralCxC.SetNumDocto(1)
                        ' The configured major account under which the customer account is
                        ' created. A blank value stops the method with an error naming the field.
                        Dim cveCtaMayorClientes = configGralCxC.dtEnc.Rows(0)("CveCtaMayorClientes").ToString.Trim

                        If String.IsNullOrEmpty(cveCtaMayorClientes) Then
                            Throw New Exception($"CveCtaMayorClientes, vacía en Configuracion General CxC.")
                        End If

                        cveCtaMayor = cveCtaMayorClientes
                        'Si llegó aquí, ejecuta la alta automática en eClient y en eConfigGral
                        ebookHelper = "eClient"
                        clientAccountCharacters = "NombreComercial"
                        wordsExcludedFromPayee = "RazonSocial" 'Variable de configuracion
                        CLabel = "C"

                        ' Se deja de validar la Cuenta Mayor por rfc, se utiliza configuraciòn simplificada.

                        ' Si no existe en el catálogo de cuentas
                        Dim ctaconcliente As CLS_CuentaContableBAL
                        ctaconcliente = New CLS_CuentaContableBAL

                        ' The configured major account must exist in the account catalog;
                        ' GetCuentaInfo returning Nothing stops the method.
                        Dim cuentanew = ctaconcliente.GetCuentaInfo(cveCtaMayor)
                        If cuentanew Is Nothing Then
                            Throw New Exception($"Clave de cuenta mayor {cveCtaMayor.Trim} configurada no existe en catálogo de cuentas")
                        End If
                        ' The helper table of existing accounts is loaded on the BAL before
                        ' AltaCuenta_Automatica runs, which uses the same instance.
                        ctaconcliente.HelperDataTable = ctaconcliente.GetCuentasContablesExt("CveCtaContable", "")

                        ' Dataset filtered to the customer's own eClient document, e.g. Id 57
                        ' gives the filter "num_doc>0 and num_doc = 57".
                        Dim ebook As New CLS_BookDataset(ebookHelper, $"num_doc>0 and num_doc = {ClientCompute.Id}")
                        Dim cuentacontable = ctaconcliente.AltaCuenta_Automatica(ebook,
                                                                            cuentanew,
                                                                            ClientCompute.Id,
                                                                            clientAccountCharacters,
                                                                            wordsExcludedFromPayee,
                                                                            CLabel,
                                                                            defaultAccount)
                        If cuentacontable Is Nothing Then
                            Throw New Exception("La Cuenta no pudo ser dada de alta; favor de dar de alta manual en el Catálogo de Cuentas.")
                        End If
                    End If
                End If
            Else
                ' Reached when the project Id is still not positive. A non-empty result from
                ' GetSatelliteAlert(1, "CxC") raises the connection error; an empty one lets the
                ' method return without doing anything.
                Dim controlAlerta = GetSatelliteAlert(1, "CxC")
                If Not String.IsNullOrEmpty(controlAlerta) Then
                    Throw New Exception("No se pudo establecer la conexión con el proyecto CxC, no se podrá contabilizar.")
                End If
            End If
        Catch ex As Exception
            Throw New Exception("CuentaContableClienAutomatico: " & ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Remote variant: the existence check and both inserts go through remoteConnection, and a
    ''' portal user is created for each new customer. ClienteInfo.Id is updated by ExisteCliente
    ''' either way.
    ''' </summary>
    Public Function SaveToFillCatalog(ClienteInfo As CLS_ClienteInfo, remoteConnection As String) As Integer
        Try
            m_ClienteDAO = NewClienteDAO()
            If Not ExisteCliente(ClienteInfo, remoteConnection) Then
                ClienteInfo.NombreComercial = IIf(ClienteInfo.NombreComercial.Trim = String.Empty, ClienteInfo.RazonSocial, ClienteInfo.NombreComercial)
                ClienteInfo.Email = IIf(ClienteInfo.Email.Trim = String.Empty, "@", ClienteInfo.Email)
                Dim ClientId = m_ClienteDAO.Insert(ClienteInfo, remoteConnection)
                ' The contact uses values after the defaults above, so its name is the defaulted
                ' trade name. Both user name and password are the customer's RFC.
                Dim oContactUserInfo As New CLS_ContactUserInfo
                oContactUserInfo.ClientId = ClientId
                oContactUserInfo.Name = ClienteInfo.NombreComercial
                oContactUserInfo.Empresa = ClienteInfo.RazonSocial
                oContactUserInfo.Email = ClienteInfo.Email
                oContactUserInfo.UserName = ClienteInfo.Rfc
                oContactUserInfo.Password = ClienteInfo.Rfc
                ' The portal user is inserted only after the client row exists. If this call
                ' throws, the client stays inserted and the exception reaches the caller.
                m_ClienteDAO.InsertEndUser(oContactUserInfo, remoteConnection)

                Return ClientId
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' The lookup wrappers below each take a fresh DAO and return the DAO result unchanged;
    ''' exceptions pass through to the caller.
    ''' </summary>
    Public Function GetClienteByClave(ClaveCliente As String) As CLS_ClienteInfo
        Try
            m_ClienteDAO = NewClienteDAO()
            Return m_ClienteDAO.GetClienteByClave(ClaveCliente)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function GetClienteByReferencia(Referencia As String) As CLS_ClienteInfo
        Try
            m_ClienteDAO = NewClienteDAO()
            Return m_ClienteDAO.GetClienteByReferencia(Referencia)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function GetClienteByRfc(RFC As String) As CLS_ClienteInfo
        Try
            m_ClienteDAO = NewClienteDAO()
            Return m_ClienteDAO.GetClienteByRfc(RFC)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' The document number is passed as a string to the DAO's two-argument GetClienteByRfc
    ''' overload.
    ''' </summary>
    Public Function GetClienteByRfcNum_Doc(RFC As String, NumeroDocumento As String) As CLS_ClienteInfo
        Try
            m_ClienteDAO = NewClienteDAO()
            Return m_ClienteDAO.GetClienteByRfc(RFC, NumeroDocumento)
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Picks the lookup from the key: an empty key or "0" means RFC only, any other key means RFC
    ''' plus key. With remoteConnection the concentrator lookup is used and the key goes through
    ''' CInt, e.g. "12" becomes 12 and an empty key becomes 0. A non-numeric key throws.
    ''' </summary>
    Private Function ExisteCliente(ClienteInfo As CLS_ClienteInfo, Optional remoteConnection As String = "") As Boolean
        Try
            Dim Cliente As CLS_ClienteInfo
            m_ClienteDAO = NewClienteDAO()
            If remoteConnection = "" Then
                If ClienteInfo.ClaveCliente = "0" OrElse String.IsNullOrEmpty(ClienteInfo.ClaveCliente) Then
                    Cliente = m_ClienteDAO.GetClienteByRfc(ClienteInfo.Rfc)
                Else
                    Cliente = m_ClienteDAO.GetClienteByRfcClave(ClienteInfo.Rfc, ClienteInfo.ClaveCliente)
                End If
            Else
                If ClienteInfo.ClaveCliente = "0" OrElse String.IsNullOrEmpty(ClienteInfo.ClaveCliente) Then
                    Cliente = m_ClienteDAO.GetClienteByRfc_Concentrador(ClienteInfo.Rfc, remoteConnection, 0)
                Else
                    Cliente = m_ClienteDAO.GetClienteByRfc_Concentrador(ClienteInfo.Rfc, remoteConnection, CInt(ClienteInfo.ClaveCliente))
                End If

            End If


            ' Writing Id back is a deliberate side effect: found gives the stored Id, not found
            ' gives 0. The Save methods and catalog fills rely on it.
            If Cliente IsNot Nothing Then
                ClienteInfo.Id = Cliente.Id
                Return True
            Else
                ClienteInfo.Id = 0
                Return False
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Function
    Public Function GetCatalogoDeClientes() As DataTable
        Try
            m_ClienteDAO = NewClienteDAO()
            Return m_ClienteDAO.GetCatalogoDeClientes()
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Uses a local DAO, so m_ClienteDAO is left untouched; no Try block, so exceptions surface
    ''' directly.
    ''' </summary>
    Public Function FindBy(ClientInfo As CLS_ClienteInfo) As List(Of CLS_ClienteInfo)
        Dim clientdao As CLS_ClienteDAO = NewClienteDAO()
        Return clientdao.FindBy(ClientInfo)
    End Function
    ''' <summary>
    ''' When AuditaNet is not installed and IntegradorId is positive, adds the "Facturas x Cliente"
    ''' executable button to the main and detail sections. Each button is created only if missing.
    ''' FindBy on configuration, program, section and prompt makes repeated calls add nothing once
    ''' both exist. Returns True on every path that does not throw.
    ''' </summary>
    Public Function AddInvoicesByClientButtonToIntegrador(IntegradorId As Integer) As Boolean
        Dim ResourceIconPath As String = ""
        Dim idresult As Integer = 0
        Dim aeac = New CLS_AppExtAssemblyBookConfig
        Dim IsInstalled As Boolean = aeac.SatelliteIsInstalled("AuditaNet")
        If Not IsInstalled Then ''Si no esta instalado el AuditaNet
            If IntegradorId > 0 Then
                ' Button_Directory
                Dim oButtonBAL As New CLS_Button
                Dim oButtonInfo As New CLS_ButtonInfo
                oButtonInfo.IdConfiguracion = IntegradorId
                oButtonInfo.ProgramName = "Integrador"
                oButtonInfo.ProgramSectionName = "IntegradorPrincipal"
                oButtonInfo.Prompt = "Facturas x Cliente"

                Dim lst As List(Of CLS_ButtonInfo) = oButtonBAL.FindBy(oButtonInfo)
                If lst Is Nothing OrElse lst.Count <= 0 Then
                    oButtonInfo.IdConfiguracion = IntegradorId
                    oButtonInfo.ProgramName = "Integrador"
                    oButtonInfo.ProgramSectionName = "IntegradorPrincipal"
                    oButtonInfo.Prompt = "Facturas x Cliente"
                    oButtonInfo.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Executable
                    oButtonInfo.Description = "Mediante esta opción usted podrá ver las facturas emitidas a este cliente."
                    oButtonInfo.ExeFullPath = "eFacturas.exe"
                    oButtonInfo.ExeParameters = "&USR &PASS CCB2 &RFC"
                    oButtonInfo.OptionTypeId = "0"
                    oButtonInfo.Order = 1
                    oButtonInfo.ProcessType = CLS_ButtonInfo.eType.Minetra
                    oButtonInfo.UpdateAfterExecution = False
                    idresult = oButtonBAL.Save(oButtonInfo)
                    ' The icon file is produced here. If the main-section button already
                    ' existed, the detail button below produces it instead.
                    ResourceIconPath = Me.GetResourceIcon_Path("BtnFacturasXCliente")
                    If Not String.IsNullOrEmpty(ResourceIconPath) Then
                        If File.Exists(ResourceIconPath) Then
                            oButtonBAL.UploadIconImageFile(idresult, ResourceIconPath, LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Iniciales)
                        End If
                    End If
                End If

                ' A fresh object keeps the detail-section filter limited to the four fields set
                ' below instead of carrying the main button's settings.
                oButtonInfo = New CLS_ButtonInfo
                oButtonInfo.IdConfiguracion = IntegradorId
                oButtonInfo.ProgramName = "Integrador"
                oButtonInfo.ProgramSectionName = "IntegradorDetalle"
                oButtonInfo.Prompt = "Facturas x Cliente"
                lst = oButtonBAL.FindBy(oButtonInfo)
                If lst Is Nothing OrElse lst.Count <= 0 Then
                    oButtonInfo.IdConfiguracion = IntegradorId
                    oButtonInfo.ProgramName = "Integrador"
                    oButtonInfo.ProgramSectionName = "IntegradorDetalle"
                    oButtonInfo.Prompt = "Facturas x Cliente"
                    oButtonInfo.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Executable
                    oButtonInfo.Description = "Mediante esta opción usted podrá ver las facturas emitidas a este cliente."
                    oButtonInfo.ExeFullPath = "eFacturas.exe"
                    oButtonInfo.ExeParameters = "&USR &PASS CCB2 &RFC"
                    oButtonInfo.OptionTypeId = "0"
                    oButtonInfo.Order = 1
                    oButtonInfo.ProcessType = CLS_ButtonInfo.eType.Minetra
                    oButtonInfo.UpdateAfterExecution = False
                    idresult = oButtonBAL.Save(oButtonInfo)
                    ' Reuses the icon file made for the main button when it was just created. Each
                    ' call to GetResourceIcon_Path writes another timestamped file.
                    If String.IsNullOrEmpty(ResourceIconPath) Then
                        ResourceIconPath = Me.GetResourceIcon_Path("BtnFacturasXCliente")
                    End If
                    If Not String.IsNullOrEmpty(ResourceIconPath) Then
                        If File.Exists(ResourceIconPath) Then
                            oButtonBAL.UploadIconImageFile(idresult, ResourceIconPath, LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Iniciales)
                        End If
                    End If
                End If
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Adds one report button, "Productos x Cliente", to the main section only, when missing and
    ''' IntegradorId is positive. Unlike the invoices button, it is not gated on AuditaNet. It
    ''' reuses the invoices icon and always returns True when nothing throws.
    ''' </summary>
    Public Function AddInvoicesProdByClientButtonToIntegrador(IntegradorId As Integer) As Boolean
        Dim ResourceIconPath As String = ""
        Dim idresult As Integer = 0
        Dim aeac = New CLS_AppExtAssemblyBookConfig
        If IntegradorId > 0 Then
            ' Button_Directory
            Dim oButtonBAL As New CLS_Button
            Dim oButtonInfo As New CLS_ButtonInfo
            oButtonInfo.IdConfiguracion = IntegradorId
            oButtonInfo.ProgramName = "Integrador"
            oButtonInfo.ProgramSectionName = "IntegradorPrincipal"
            oButtonInfo.Prompt = "Productos x Cliente"

            Dim lst As List(Of CLS_ButtonInfo) = oButtonBAL.FindBy(oButtonInfo)
            If lst Is Nothing OrElse lst.Count <= 0 Then
                oButtonInfo.IdConfiguracion = IntegradorId
                oButtonInfo.ProgramName = "Integrador"
                oButtonInfo.ProgramSectionName = "IntegradorPrincipal"
                oButtonInfo.Prompt = "Productos x Cliente"
                oButtonInfo.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Report
                oButtonInfo.Description = "Mediante esta opción usted podrá ver productos por cliente."
                oButtonInfo.MinetraParameters = "FILTER_RESP03=&RFC"
                With oButtonInfo
                    Dim rb As New CLS_ReportBAL
                    Dim oReportInfo As New CLS_ReportInfo
                    ' The report's Id becomes the button's OptionTypeId, linking the button to the
                    ' report named GENERATABLAPRODUCTOXCLIENTES; the order is 2, after the
                    ' invoices button.
                    oReportInfo = rb.GetReport("GENERATABLAPRODUCTOXCLIENTES")
                    .Order = 2
                    .ProcessType = CLS_ButtonInfo.eType.Report
                    .OptionTypeId = oReportInfo.Id
                    .UpdateAfterExecution = False
                End With

                idresult = oButtonBAL.Save(oButtonInfo)
                ResourceIconPath = Me.GetResourceIcon_Path("BtnFacturasXCliente")
                If Not String.IsNullOrEmpty(ResourceIconPath) Then
                    If File.Exists(ResourceIconPath) Then
                        oButtonBAL.UploadIconImageFile(idresult, ResourceIconPath, LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Iniciales)
                    End If
                End If
            End If

        End If
        Return True
    End Function
    ''' <summary>
    ''' Writes the embedded icon for a known button name into a CXCTmp folder under the current
    ''' directory and returns the file path. The file name is "&lt;btnIcon&gt;_yyyyMMddHHmmss.PNG".
    ''' Two calls in the same second produce the same name, and the second write replaces the first.
    ''' </summary>
    Private Function GetResourceIcon_Path(ByVal btnIcon As String) As String
        Try
            Dim ImagesDirPath As String = Path.Combine(System.Environment.CurrentDirectory, "CXCTmp")
            Dim ImageResFileName As String = $"{btnIcon}_{Format(Now, "yyyyMMddHHmmss")}.PNG"
            Dim ImageResPath As String = Path.Combine(ImagesDirPath, ImageResFileName)
            ' The folder is created before the name check, so an unknown name still leaves the
            ' folder behind while returning an empty string.
            If Not Directory.Exists(ImagesDirPath) Then
                Directory.CreateDirectory(ImagesDirPath)
            End If
            Dim GetImagen As Bitmap = Nothing
            Select Case btnIcon
                Case "BtnFacturasXCliente"
                    GetImagen = My.Resources.Documents_Search
                Case Else
                    Return ""
            End Select
            ' The bitmap is disposed once it has been written to the file.
            Using GetImagen
                GetImagen.Save(ImageResPath)
            End Using
            Return ImageResPath
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Sub VerifyValidaCtaContable()
        Try
            m_ClienteDAO = NewClienteDAO()
            m_ClienteDAO.VerifyValidaCtaContable()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Function GetClienteByRfc(RFC As String, IDCliente As Integer) As CLS_ClienteInfo
        Try
            m_ClienteDAO = NewClienteDAO()
            Return m_ClienteDAO.GetClienteByRfc(RFC, IDCliente)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetClienteByRfcClave(RFC As String, IDCliente As Integer) As CLS_ClienteInfo
        Try
            m_ClienteDAO = NewClienteDAO()
            Return m_ClienteDAO.GetClienteByRfcClave(RFC, IDCliente)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Uses m_ClienteDAO as it stands, without NewClienteDAO, and returns the DAO's CLS_ClientInfo
    ''' list.
    ''' </summary>
    Public Function GetClient(RFC As String) As List(Of CLS_ClientInfo)
        Return m_ClienteDAO.GetClient(RFC)
    End Function
    ''' <summary>
    ''' Returns the DAO's Object result unchanged.
    ''' </summary>
    Public Function UpdateClientEmail(Id As Integer, Email As String) As Object
        Try
            m_ClienteDAO = NewClienteDAO()
            Return m_ClienteDAO.UpdateClientEmail(Id, Email)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Actualiza los campos numericos AlmacenamientoUsado y MaxAlmacenamiento 
    ''' de registros que tengan vacios o nulos.
    ''' </summary>
    Public Sub UpdateFieldsClient()
        Try
            ' Uses m_ClienteDAO without renewing it, as do AddColumnDefault and UpdateKeyClient
            ' below, so the connection is that of the constructor or the last method that replaced
            ' the DAO.
            m_ClienteDAO.UpdateFieldsClient()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Public Sub AddColumnDefault(NameColumn As String)
        Try
            m_ClienteDAO.AddColumnDefault(NameColumn)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Public Sub UpdateKeyClient()
        Try
            m_ClienteDAO.UpdateKeyClient()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Shared call straight to the DAO class, so a ConnectionString set on an instance has no
    ''' effect on it.
    ''' </summary>
    Public Shared Sub VerifyDefaultClients()
        CLS_ClienteDAO.VerifyDefaultClients()
    End Sub
    ''' <summary>
    ''' The constructor's DAO lets the ConnectionString property and the non-renewing methods work
    ''' before any other call.
    ''' </summary>
    Public Sub New()
        m_ClienteDAO = New CLS_ClienteDAO
    End Sub
End Class
