' Keeps client records through CLS_ClienteDAO: it looks clients up by Rfc, ClaveCliente or a field
' filter and inserts or updates them, creates an accounting account for an existing client in a
' linked project, and adds toolbar buttons to an integrator configuration. The only shared state
' is m_ClienteDAO, whose ConnectionString also backs this class's ConnectionString property.
' Almost every method replaces that DAO with a fresh one that carries the same string, so a string
' set once after construction stays in effect. The save methods share ExisteCliente, which writes
' the matched Id (or 0) back onto the CLS_ClienteInfo passed in; later steps use that Id to target
' an Update or as the return value. Errors go back to the caller, and
' CuentaContableClienAutomatico also rewraps them.
Imports LORVAVEX.MINETRA.Satelites.Facturak.CLS_Extensions
Imports CFDLib
Imports System.IO


Public Class CLS_ClienteBAL
    ''' <summary>
    ''' Current data-access object; it is the only holder of the connection string between calls,
    ''' because methods keep replacing it with copies.
    ''' </summary>
    Private m_ClienteDAO As CLS_ClienteDAO
    Public ApplicationPath As String = ""

    Public Sub New()
        ' Creating the DAO here gives the ConnectionString property a backing object before
        ' anything is assigned to it.
        m_ClienteDAO = New CLS_ClienteDAO()
    End Sub

    ''' <summary>
    ''' Reads and writes straight through to the current DAO, so the value survives each replacement
    ''' only because every replacement copies it.
    ''' </summary>
    Public Property ConnectionString As String
        Get
            Return m_ClienteDAO.ConnectionString
        End Get
        Set(ByVal value As String)
            m_ClienteDAO.ConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' Upserts on the ExisteCliente match and returns the result of the DAO's Insert or Update. On
    ''' update, the CveCtaContable of the stored record with the same Rfc overwrites the incoming
    ''' one, so an account key already assigned is kept rather than taken from the caller's data.
    ''' </summary>
    Public Function SaveOrUpdate(ByVal ClienteInfo As CLS_ClienteInfo) As Integer
        Dim id_ As Integer

        Try
            ' Copies the connection string from the DAO being replaced; most methods below repeat
            ' this pattern.
            m_ClienteDAO = New CLS_ClienteDAO() With {.ConnectionString = Me.ConnectionString}
            ' Besides choosing the branch, ExisteCliente sets ClienteInfo.Id to the matched
            ' record's Id, which Update then uses to target the existing row.
            If Not ExisteCliente(ClienteInfo, "") Then
                id_ = m_ClienteDAO.Insert(ClienteInfo, "")
            Else
                Dim tmpInfo As CLS_ClienteInfo = m_ClienteDAO.GetClienteByRfc(ClienteInfo.Rfc)
                ClienteInfo.CveCtaContable = tmpInfo.CveCtaContable

                id_ = m_ClienteDAO.Update(ClienteInfo, "")
            End If
            Return id_
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same upsert as SaveOrUpdate, except that on update every incoming field is written,
    ''' CveCtaContable included.
    ''' </summary>
    Public Function Save(ByVal ClienteInfo As CLS_ClienteInfo) As Integer
        Dim id_ As Integer

        Try
            m_ClienteDAO = New CLS_ClienteDAO() With {.ConnectionString = Me.ConnectionString}

            If Not ExisteCliente(ClienteInfo, "") Then
                id_ = m_ClienteDAO.Insert(ClienteInfo, "")
            Else
                id_ = m_ClienteDAO.Update(ClienteInfo, "")
            End If

            Return id_
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Inserts only missing clients and never updates existing ones. It returns either the new id
    ''' or the Id that ExisteCliente found. A blank or whitespace Rfc skips all database work and
    ''' returns 0, and a Nothing Rfc makes Trim throw.
    ''' </summary>
    Public Function SaveToFillCatalog(ClienteInfo As CLS_ClienteInfo) As Integer
        Dim id_ As Integer
        Try
            m_ClienteDAO = New CLS_ClienteDAO() With {.ConnectionString = Me.ConnectionString}

            If ClienteInfo.Rfc.Trim() <> "" Then

                If Not ExisteCliente(ClienteInfo, "") Then
                    ' Event log entries go to the Application log under the source Interfase; the
                    ' entry written after the insert appends the returned id, for example NRES=15
                    ' when Insert gives 15.
                    PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog("No existe: " & ClienteInfo.Rfc.ToString, "Interfase", System.Diagnostics.EventLogEntryType.Information, "Application")

                    ' Defaults applied before the insert: a blank NombreComercial takes
                    ' RazonSocial, and a blank Email becomes "@". A Nothing value in either field
                    ' makes Trim throw.
                    ClienteInfo.NombreComercial = IIf(ClienteInfo.NombreComercial.Trim() = String.Empty, ClienteInfo.RazonSocial, ClienteInfo.NombreComercial)
                    ClienteInfo.Email = IIf(ClienteInfo.Email.Trim() = String.Empty, "@", ClienteInfo.Email)
                    id_ = m_ClienteDAO.Insert(ClienteInfo, "")

                    PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog("Salgo Insert: " & ClienteInfo.Rfc.ToString & " NRES=" & id_, "Interfase", System.Diagnostics.EventLogEntryType.Information, "Application")
                Else
                    ' This Id was written onto ClienteInfo by the ExisteCliente call just above.
                    id_ = ClienteInfo.Id
                End If
            End If
            Return id_
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Matches on ClaveCliente alone, so a stored record with the same Rfc under a different
    ''' ClaveCliente does not count as a match. When a client is found, its Id is returned without
    ''' being copied onto ClienteInfo.
    ''' </summary>
    Public Function SaveToFillCatalogByClave(ClienteInfo As CLS_ClienteInfo) As Integer
        Dim id_ As Integer
        Try
            m_ClienteDAO = New CLS_ClienteDAO() With {.ConnectionString = Me.ConnectionString}

            Dim clienteByClave As CLS_ClienteInfo = m_ClienteDAO.GetClienteByClave(ClienteInfo.ClaveCliente)

            If clienteByClave Is Nothing Then
                PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog("No existe: " & ClienteInfo.Rfc.ToString, "Interfase", System.Diagnostics.EventLogEntryType.Information, "Application")

                ClienteInfo.NombreComercial = IIf(ClienteInfo.NombreComercial.Trim() = String.Empty, ClienteInfo.RazonSocial, ClienteInfo.NombreComercial)
                ClienteInfo.Email = IIf(ClienteInfo.Email.Trim() = String.Empty, "@", ClienteInfo.Email)
                id_ = m_ClienteDAO.Insert(ClienteInfo, "")

                PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog("Salgo Insert: " & ClienteInfo.Rfc.ToString & " NRES=" & id_, "Interfase", System.Diagnostics.EventLogEntryType.Information, "Application")
            Else
                id_ = clienteByClave.Id
            End If

            Return id_
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Searches with a probe that holds only Rfc, NombreComercial, RazonSocial and DomicilioFical,
    ''' and takes the first match's Id when the DAO returns several. Nothing and an empty list both
    ''' mean not found. Unlike the other fill-catalog paths, this one applies no NombreComercial or
    ''' Email defaults before inserting.
    ''' </summary>
    Public Function SaveToFillCatalogByFind(ClienteInfo As CLS_ClienteInfo) As Integer
        Dim id_ As Integer
        Try
            Dim FindClientes As List(Of CLS_ClienteInfo)

            Dim FindClient As New CLS_ClienteInfo()
            FindClient.Rfc = ClienteInfo.Rfc
            FindClient.NombreComercial = ClienteInfo.NombreComercial
            FindClient.RazonSocial = ClienteInfo.RazonSocial
            FindClient.DomicilioFical = ClienteInfo.DomicilioFical

            m_ClienteDAO = New CLS_ClienteDAO() With {.ConnectionString = Me.ConnectionString}
            FindClientes = m_ClienteDAO.FindBy(FindClient)

            If FindClientes Is Nothing OrElse FindClientes.Count = 0 Then
                PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog("No existe: " & ClienteInfo.Rfc.ToString, "Interfase", System.Diagnostics.EventLogEntryType.Information, "Application")

                id_ = m_ClienteDAO.Insert(ClienteInfo, "")

                PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog("Salgo Insert: " & ClienteInfo.Rfc.ToString & " NRES=" & id_, "Interfase", System.Diagnostics.EventLogEntryType.Information, "Application")
            Else
                id_ = FindClientes(0).Id
            End If

            Return id_
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Creates an accounting account for a client that already exists by Rfc, under the configured
    ''' major account, in the linked project. The function never assigns its return value, so
    ''' callers get 0 whenever it does not throw. Its effects are the global gSinfConnectionString
    ''' it sets and whatever AltaCuenta_Automatica creates.
    ''' </summary>
    Public Function CuentaContableClienAutomatico(ByVal Cliente As CLS_ClienteInfo) As Integer
        Try
            Dim CveCtaContableParam As String = ""
            Dim SinfProjectId As Integer = 0
            Dim dao As New CLS_ClienteDAO

            ' A project id of 0 in the global config is first filled from the global project code,
            ' so the positive check below sees that fallback value.
            If gGeneralConfig.IdSINFProject = 0 Then
                gGeneralConfig.IdSINFProject = PROCNASA.GLOBAL.CONFIG.ProjectCode
            End If

            'Validamos que tengamos un proyecto contabelizar
            If gGeneralConfig.IdSINFProject > 0 Then
                SinfProjectId = gGeneralConfig.IdSINFProject

                ' This project record supplies the Ebook server, user, password and database for
                ' the global gSinfConnectionString set next; the global is overwritten on every
                ' call that gets this far.
                Dim projectSinf As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = _
                    New CoreFoundation.CHK_NET.BusinessLayer.CLS_Project().GetProject(SinfProjectId)

                'Obtengo la información del cual Conectar la Base de datos a contabelizar
                gSinfConnectionString = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(projectSinf.EbookServer, _
                                                                                            projectSinf.EbookUser, _
                                                                                            projectSinf.EbookPassword, _
                                                                                            projectSinf.EbookDatabase)

                ' Document 1 of the eConfigGral book holds general settings, and header row 0
                ' supplies CveCtaMayorClientes below. A missing document or an empty header
                ' therefore aborts the whole call.
                Dim tmpConfigGeneralBook As New CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook("eConfigGral"))
                tmpConfigGeneralBook.SetNumDocto(1)
                If tmpConfigGeneralBook.dtEnc Is Nothing OrElse tmpConfigGeneralBook.dtEnc.Rows.Count <= 0 Then
                    Throw New Exception("No encontré el documento [1] en el book eConfigGral")
                End If

                'Ahora obtenemos los datos de los clientes(Receptor) que ya han sido previamente capturados
                If Not (String.IsNullOrEmpty(Cliente.Rfc)) Then
                    ' Nothing is created for an empty Rfc, for an Rfc with no stored client, or
                    ' for a client whose CveCtaContable is already filled.
                    Dim tmpClienteInfo As CLS_ClienteInfo = dao.GetClienteByRfc(Cliente.Rfc)

                    If Not tmpClienteInfo Is Nothing AndAlso String.IsNullOrEmpty(tmpClienteInfo.CveCtaContable) Then

                        Dim CveCtaMayor As String = ""
                        Dim CveCtaBook As String = ""
                        Dim CveCtaRef1 As String = ""
                        Dim CveCtaRef2 As String = ""
                        Dim CveCtaRef3 As String = ""
                        Dim CveCtaOrden As String = ""
                        Dim IndDebCred As String = "N"

                        ' This order key, the IndDebCred value, and the book and field names set
                        ' below are all passed as plain strings to AltaCuenta_Automatica.
                        CveCtaOrden = "105.01"
                        'Todo lo que tiene que ver con la Cuenta Contable
                        CveCtaMayor = tmpConfigGeneralBook.dtEnc.Rows(0).Item("CveCtaMayorClientes").ToString().Trim()
                        ' An empty configured major account is fatal rather than skipped.
                        If String.IsNullOrEmpty(CveCtaMayor) Then
                            Throw New Exception("CveCtaMayorClientes, vacía en Configuracion General CxC.")
                        End If
                        CveCtaContableParam = CveCtaMayor
                        CveCtaBook = "eClient"
                        CveCtaRef1 = "NombreComercial"
                        CveCtaRef2 = "RazonSocial"
                        'CveCtaRef3 && CveCtaOrden. Solo son parametros de entrada
                        IndDebCred = "C"

                        Dim bll_CuentaContable As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL
                        Dim tmpCuentaContableInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CuentaContableInfo

                        ' The major account has to exist already in the account catalog; otherwise
                        ' the call fails, and the message contains its key.
                        tmpCuentaContableInfo = bll_CuentaContable.GetCuentaInfo(CveCtaContableParam)
                        If tmpCuentaContableInfo Is Nothing Then
                            Throw New Exception(String.Format("Clave de cuenta mayor {0} configurada no existe en catálogo de cuentas", CveCtaContableParam.Trim()))
                        End If

                        ' Fills HelperDataTable on the same BAL instance that performs the account
                        ' creation below.
                        bll_CuentaContable.HelperDataTable = bll_CuentaContable.GetCuentasContablesExt()

                        ' The filter selects the client's record in the eClient book by document
                        ' number. For client Id 42 it reads num_doc>0 and num_doc = 42; an Id of 0
                        ' matches nothing.
                        Dim BookSinf_ As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CveCtaBook, "num_doc>0 and num_doc = " & tmpClienteInfo.Id)

                        'Aquí congelamos la cuenta que nos pasaron como parametro
                        Dim CveCuentaCalculado As String = bll_CuentaContable.AltaCuenta_Automatica(BookSinf_, _
                                                    tmpCuentaContableInfo, tmpClienteInfo.Id, CveCtaRef1, CveCtaRef2, IndDebCred, CveCtaOrden)

                        ' A Nothing key means no account was created, and the message tells the
                        ' user to add it manually.
                        If CveCuentaCalculado Is Nothing Then
                            Throw New Exception("La Cuenta no pudo ser dada de alta; favor de dar de alta manual en el Catálogo de Cuentas.")
                        End If
                    End If
                End If
            Else
                ' With no positive project id, the call fails only when GetSatelliteAlert(1,
                ' "CxC") returns text; otherwise account creation is skipped without notice.
                If Not String.IsNullOrEmpty(MOD_Funciones.GetSatelliteAlert(1, "CxC")) Then
                    Throw New Exception("No se pudo establecer la conexión con el proyecto CxC, no se podrá contabilizar.")
                End If
            End If

        Catch ex As Exception
            ' Every failure, including those thrown above, is rethrown as a plain Exception that
            ' carries only this prefix and the original message, so callers can tell failures
            ' apart only by their text.
            Throw New Exception("CuentaContableClienAutomatico: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Variant for a remote store. The match goes through GetClienteByRfc_Concentrador against
    ''' remoteConnection, and a missing client is inserted there together with a contact user whose
    ''' UserName and Password are both the Rfc. When the client already exists, nothing is written
    ''' and 0 is returned; the found Id ends up only on ClienteInfo.Id.
    ''' </summary>
    Public Function SaveToFillCatalog(ClienteInfo As CLS_ClienteInfo, remoteConnection As String) As Integer
        Dim id_ As Integer
        Try
            m_ClienteDAO = New CLS_ClienteDAO() With {.ConnectionString = Me.ConnectionString}

            If Not ExisteCliente(ClienteInfo, remoteConnection) Then

                ClienteInfo.NombreComercial = IIf(ClienteInfo.NombreComercial.Trim() = String.Empty, ClienteInfo.RazonSocial, ClienteInfo.NombreComercial)
                ClienteInfo.Email = IIf(ClienteInfo.Email.Trim() = String.Empty, "@", ClienteInfo.Email)
                id_ = m_ClienteDAO.Insert(ClienteInfo, remoteConnection)

                Dim idUser As Integer
                ' The contact user is linked through ClientId to the id returned by the insert,
                ' and takes Name, Empresa and Email from the client fields after the defaults
                ' above.
                Dim enduser As New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ContactUserInfo
                enduser.ClientId = id_
                enduser.Name = ClienteInfo.NombreComercial
                enduser.Empresa = ClienteInfo.RazonSocial
                enduser.Email = ClienteInfo.Email
                enduser.UserName = ClienteInfo.Rfc
                enduser.Password = ClienteInfo.Rfc
                idUser = m_ClienteDAO.InsertEndUser(enduser, remoteConnection)
            End If

            Return id_
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' The single-record lookups below each get a fresh DAO with the current connection string and
    ''' return the DAO's result unchanged.
    ''' </summary>
    Public Function GetClienteByClave(ClaveCliente As String) As CLS_ClienteInfo
        Try
            m_ClienteDAO = New CLS_ClienteDAO() With {.ConnectionString = Me.ConnectionString}
            Return m_ClienteDAO.GetClienteByClave(ClaveCliente)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetClienteByReferencia(Referencia As String) As CLS_ClienteInfo
        Try
            m_ClienteDAO = New CLS_ClienteDAO() With {.ConnectionString = Me.ConnectionString}
            Return m_ClienteDAO.GetClienteByReferencia(Referencia)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetClienteByRfc(RFC As String) As CLS_ClienteInfo
        Try
            m_ClienteDAO = New CLS_ClienteDAO() With {.ConnectionString = Me.ConnectionString}
            Return m_ClienteDAO.GetClienteByRfc(RFC)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Calls the two-argument GetClienteByRfc overload with NumeroDocumento as its second argument.
    ''' </summary>
    Public Function GetClienteByRfcNum_Doc(RFC As String, NumeroDocumento As String) As CLS_ClienteInfo
        Try
            m_ClienteDAO = New CLS_ClienteDAO() With {.ConnectionString = Me.ConnectionString}
            Return m_ClienteDAO.GetClienteByRfc(RFC, NumeroDocumento)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Shared existence test. A ClaveCliente of "0" or empty means there is no key, so only Rfc is
    ''' matched; otherwise Rfc and ClaveCliente must both match. With remoteConnection set, the key
    ''' goes to GetClienteByRfc_Concentrador as an integer (0 for none), so a non-numeric
    ''' ClaveCliente makes CInt throw. ClienteInfo.Id is also rewritten: it becomes the match's Id,
    ''' or 0 when nothing matches.
    ''' </summary>
    Private Function ExisteCliente(ClienteInfo As CLS_ClienteInfo, Optional remoteConnection As String = "") As Boolean
        Try
            ' This also replaces the DAO the calling method just created; the caller goes on using
            ' m_ClienteDAO, which keeps the same connection string.
            m_ClienteDAO = New CLS_ClienteDAO() With {.ConnectionString = Me.ConnectionString}
            Dim clientePresente As CLS_ClienteInfo
            If remoteConnection = "" Then
                If ClienteInfo.ClaveCliente = "0" OrElse String.IsNullOrEmpty(ClienteInfo.ClaveCliente) Then
                    clientePresente = m_ClienteDAO.GetClienteByRfc(ClienteInfo.Rfc)
                Else
                    clientePresente = m_ClienteDAO.GetClienteByRfcClave(ClienteInfo.Rfc, ClienteInfo.ClaveCliente)
                End If

            Else
                If ClienteInfo.ClaveCliente = "0" OrElse String.IsNullOrEmpty(ClienteInfo.ClaveCliente) Then
                    clientePresente = m_ClienteDAO.GetClienteByRfc_Concentrador(ClienteInfo.Rfc, remoteConnection, 0)
                Else
                    clientePresente = m_ClienteDAO.GetClienteByRfc_Concentrador(ClienteInfo.Rfc, remoteConnection, CInt(ClienteInfo.ClaveCliente))
                End If

            End If

            If Not clientePresente Is Nothing Then
                ClienteInfo.Id = clientePresente.Id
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
            m_ClienteDAO = New CLS_ClienteDAO() With {.ConnectionString = Me.ConnectionString}
            Return m_ClienteDAO.GetCatalogoDeClientes()
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Uses its own local DAO and leaves m_ClienteDAO untouched.
    ''' </summary>
    Public Function FindBy(ClientInfo As CLS_ClienteInfo) As List(Of CLS_ClienteInfo)
        Dim m_ClientDAO As New CLS_ClienteDAO
        Return m_ClientDAO.FindBy(ClientInfo)
    End Function

    ''' <summary>
    ''' Adds a Facturas x Cliente button to both the IntegradorPrincipal and IntegradorDetalle
    ''' sections of the given integrator configuration. A section is skipped if it already has a
    ''' button with the same config id, program, section and prompt, so repeated calls add nothing.
    ''' Nothing happens when the satellite checked below is installed or when IntegradorId is not
    ''' positive. True is returned on every path that does not throw.
    ''' </summary>
    Public Function AddInvoicesByClientButtonToIntegrador(IntegradorId As Integer) As Boolean

        Dim archivoIcono As String = ""
        Dim IdBtn As Integer = 0
        Dim bllSatellite As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_AppExtAssemblyBookConfig

        If Not bllSatellite.SatelliteIsInstalled("AuditaNet") Then

            If IntegradorId > 0 Then
                Dim bllButton As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_Button
                Dim ButtonInfo As New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo

                ' These four fields alone form the FindBy search key; the remaining fields are
                ' filled only when a new button is saved.
                With ButtonInfo
                    .IdConfiguracion = IntegradorId
                    .ProgramName = "Integrador"
                    .ProgramSectionName = "IntegradorPrincipal"
                    .Prompt = "Facturas x Cliente"
                End With

                Dim btnList As List(Of CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo) = bllButton.FindBy(ButtonInfo)
                If btnList Is Nothing OrElse btnList.Count <= 0 Then

                    'Ahora si creamos los Botones
                    With ButtonInfo
                        ' The saved button carries the same key fields as the search above, which
                        ' is what lets a later FindBy detect it.
                        .IdConfiguracion = IntegradorId 'la posición 0 se usa para el Master (tmpMaestros) del Integrador
                        .ProgramName = "Integrador"
                        .ProgramSectionName = "IntegradorPrincipal"
                        .Prompt = "Facturas x Cliente"
                        .MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.SetVariable
                        .Description = "Mediante esta opción usted podrá ver las facturas emitidas a este cliente."
                        .ExeFullPath = "eFacturas.exe"
                        .ExeParameters = "&USR &PASS CCB2 &RFC"
                        .OptionTypeId = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.SetVariable
                        .Order = 1
                        .ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.OpcionTipoId
                        .UpdateAfterExecution = False
                    End With

                    ' Save returns the new button id, which the icon upload needs.
                    IdBtn = bllButton.Save(ButtonInfo)
                    ' The icon is written to a temporary file, uploaded against the button, and
                    ' then deleted. An empty path or a missing file just leaves the button without
                    ' an icon.
                    archivoIcono = GetResourceIcon_Path("BtnFacturasXCliente")
                    If Not String.IsNullOrEmpty(archivoIcono) Then
                        If File.Exists(archivoIcono) Then
                            bllButton.UploadIconImageFile(IdBtn, archivoIcono, PROCNASA.GLOBAL.gUsuario.Iniciales)
                            File.Delete(archivoIcono)
                        End If
                    End If
                End If

                'Hacemos lo mismo pero con la seccion de IntegradorDetalle
                ButtonInfo = New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo()
                ' A fresh object, so the detail-section search starts from only the four key
                ' fields.
                With ButtonInfo
                    .IdConfiguracion = IntegradorId 'La posición 0 se usa para el Master (tmpMaestros) del Integrador
                    .ProgramName = "Integrador"
                    .ProgramSectionName = "IntegradorDetalle"
                    .Prompt = "Facturas x Cliente"
                End With
                btnList = bllButton.FindBy(ButtonInfo)
                If btnList Is Nothing OrElse btnList.Count <= 0 Then

                    'Ahora si creamos los Botones
                    With ButtonInfo
                        .IdConfiguracion = IntegradorId 'la posición 0 se usa para el Master (tmpMaestros) del Integrador
                        .ProgramName = "Integrador"
                        .ProgramSectionName = "IntegradorDetalle"
                        .Prompt = "Facturas x Cliente"
                        .MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.SetVariable
                        .Description = "Mediante esta opción usted podrá ver las facturas emitidas a este cliente."
                        .ExeFullPath = "eFacturas.exe"
                        .ExeParameters = "&USR &PASS CCB2 &RFC"
                        .OptionTypeId = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.SetVariable
                        .Order = 1
                        .ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.OpcionTipoId
                        .UpdateAfterExecution = False
                    End With

                    IdBtn = bllButton.Save(ButtonInfo)

                    archivoIcono = GetResourceIcon_Path("BtnFacturasXCliente")
                    If Not String.IsNullOrEmpty(archivoIcono) Then
                        If File.Exists(archivoIcono) Then
                            bllButton.UploadIconImageFile(IdBtn, archivoIcono, PROCNASA.GLOBAL.gUsuario.Iniciales)
                            File.Delete(archivoIcono)
                        End If
                    End If
                End If
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Adds a Productos x Cliente button as a report-filter option at order 2, only to
    ''' IntegradorPrincipal. Unlike the invoices method, it makes no satellite check. It is skipped
    ''' when IntegradorId is not positive or the button already exists, and returns True in every
    ''' case that does not throw.
    ''' </summary>
    Public Function AddInvoicesProdByClientButtonToIntegrador(IntegradorId As Integer) As Boolean

        Dim archivoIcono As String = ""
        Dim IdBtn As Integer = 0
        Dim bllSatellite As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_AppExtAssemblyBookConfig

        If IntegradorId > 0 Then
            Dim bllButton As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_Button
            Dim ButtonInfo As New CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo

            With ButtonInfo
                .IdConfiguracion = IntegradorId
                .ProgramName = "Integrador"
                .ProgramSectionName = "IntegradorPrincipal"
                .Prompt = "Productos x Cliente"
            End With

            Dim btnList As List(Of CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo) = bllButton.FindBy(ButtonInfo)
            If btnList Is Nothing OrElse btnList.Count <= 0 Then

                'Ahora si creamos los Botones
                With ButtonInfo
                    .IdConfiguracion = IntegradorId 'la posición 0 se usa para el Master (tmpMaestros) del Integrador
                    .ProgramName = "Integrador"
                    .ProgramSectionName = "IntegradorPrincipal"
                    .Prompt = "Productos x Cliente"
                    .MinetraOptionType = CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.MinetraForm
                    .Description = "Mediante esta opción usted podrá ver productos por cliente."
                    .MinetraParameters = "FILTER_RESP03=&RFC"

                    Dim bllReportes As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                    Dim ReporteInfo As New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
                    ' The report is looked up by name, and its Id becomes the button's
                    ' OptionTypeId, to go with ProcessType OpcionReporteId_FILTER.
                    ReporteInfo = bllReportes.GetReport("GENERATABLAPRODUCTOXCLIENTES")

                    .Order = 2
                    .ProcessType = CoreFoundation.eBOOK.EntityObjects.InternalBooks.CLS_ButtonInfo.eType.OpcionReporteId_FILTER
                    .OptionTypeId = ReporteInfo.Id
                    .UpdateAfterExecution = False
                End With

                IdBtn = bllButton.Save(ButtonInfo)
                ' Reuses the same icon resource as the invoices button.
                archivoIcono = GetResourceIcon_Path("BtnFacturasXCliente")
                If Not String.IsNullOrEmpty(archivoIcono) Then
                    If File.Exists(archivoIcono) Then
                        bllButton.UploadIconImageFile(IdBtn, archivoIcono, PROCNASA.GLOBAL.gUsuario.Iniciales)
                        File.Delete(archivoIcono)
                    End If
                End If
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Writes an embedded bitmap to a PNG file under CXCTmp in the current working directory and
    ''' returns its path, or "" for an icon name that is not mapped. Only BtnFacturasXCliente is
    ''' mapped. The file name is the icon name, an underscore and a 14-digit timestamp with
    ''' one-second resolution; callers delete the file after uploading it.
    ''' </summary>
    Private Function GetResourceIcon_Path(btnIcon As String) As String
        Try
            Dim tmpIcons As String = System.IO.Path.Combine(System.Environment.CurrentDirectory, "CXCTmp")

            Dim tmpIconFile As String = String.Format("{0}_{1}.PNG", btnIcon, Format(Now, "yyyyMMddHHmmss"))
            Dim tmpIconPath As String = System.IO.Path.Combine(tmpIcons, tmpIconFile)

            ' The folder is created before the icon name is checked, so even an unmapped name
            ' leaves the folder in place.
            If Not (System.IO.Directory.Exists(tmpIcons)) Then System.IO.Directory.CreateDirectory(tmpIcons)

            Dim tmpIconImage As System.Drawing.Bitmap = Nothing
            Select Case btnIcon
                Case "BtnFacturasXCliente"
                    tmpIconImage = My.Resources.Documents_Search
                Case Else
                    Return ""
            End Select

            ' Using disposes the bitmap once it has been saved.
            Using tmpIconImage
                tmpIconImage.Save(tmpIconPath)
            End Using

            Return tmpIconPath

        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Delegates to a fresh DAO that carries the current connection string.
    ''' </summary>
    Public Sub VerifyValidaCtaContable()
        Try
            m_ClienteDAO = New CLS_ClienteDAO() With {.ConnectionString = Me.ConnectionString}
            m_ClienteDAO.VerifyValidaCtaContable()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' This overload passes an integer IDCliente as the DAO's second argument, where
    ''' GetClienteByRfcNum_Doc passes a string NumeroDocumento.
    ''' </summary>
    Public Function GetClienteByRfc(RFC As String, IDCliente As Integer) As CLS_ClienteInfo
        Try
            m_ClienteDAO = New CLS_ClienteDAO() With {.ConnectionString = Me.ConnectionString}
            Return m_ClienteDAO.GetClienteByRfc(RFC, IDCliente)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Passes IDCliente to GetClienteByRfcClave as an integer, whereas ExisteCliente passes
    ''' ClaveCliente as a string.
    ''' </summary>
    Public Function GetClienteByRfcClave(RFC As String, IDCliente As Integer) As CLS_ClienteInfo
        Try
            m_ClienteDAO = New CLS_ClienteDAO() With {.ConnectionString = Me.ConnectionString}
            Return m_ClienteDAO.GetClienteByRfcClave(RFC, IDCliente)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns whatever object the DAO's UpdateClientEmail returns.
    ''' </summary>
    Public Function UpdateClientEmail(Id As Integer, Email As String) As Object
        Try
            m_ClienteDAO = New CLS_ClienteDAO() With {.ConnectionString = Me.ConnectionString}
            Return m_ClienteDAO.UpdateClientEmail(Id, Email)

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Sub UpdateFieldsClient()

        Try

            ' Unlike the other instance methods, this one creates no fresh DAO; it runs on
            ' whichever instance the last call left in m_ClienteDAO, or on the constructor's one.
            m_ClienteDAO.UpdateFieldsClient()

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Shared, so it uses no instance state and does not see the ConnectionString set on any
    ''' CLS_ClienteBAL.
    ''' </summary>
    Public Shared Sub VerifyDefaultClients()
        CLS_ClienteDAO.VerifyDefaultClients()
    End Sub

End Class
