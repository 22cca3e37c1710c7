' Wraps the generated Facturak web-service clients so callers can reach whichever of two endpoints
' answers. FacturakServiceActive probes the FacturakService endpoint and then the
' FacturakMxService endpoint, and stores the first that replies in ActiveService. Most other
' methods switch on that stored value and create a new client for each call inside a Using block.
' Until ActiveService is set it holds Ninguno, so those methods match no case and return their
' type's default. Client failures are written to the console and rethrown, except in HelloWorld,
' FacturakServiceActive and GetPACByRFC, which swallow them.
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.FacturakService
Imports LORVAVEX.MINETRA.Satelites.Facturak.FacturakService40

Imports System.Net

Namespace BusinessLayer

    Public Class CLS_FacturakServiceProxy

        ''' <summary>
        ''' Holds the proxy settings from the client configuration. It stays Nothing when the
        ''' constructor finds no connection string; every proxy block below checks for Nothing
        ''' first, so in that case no WebProxy is attached.
        ''' </summary>
        Private GeneralCfg As CLS_EstuderConfigurationInfo

        ''' <summary>
        ''' Records which endpoint answered the probe. Ninguno is 0, the default of an unset enum
        ''' field, so a newly constructed instance points at no endpoint.
        ''' </summary>
        Public Enum eActiveService
            Ninguno = 0
            ''' <summary>
            ''' Set by FacturakServiceActive when the FacturakService client returns a non-empty
            ''' HelloWorld.
            ''' </summary>
            Facturak_Com_Mx = 1
            ''' <summary>
            ''' Set by FacturakServiceActive when only the FacturakMxService client returns a
            ''' non-empty HelloWorld.
            ''' </summary>
            Facturak_Mx = 2
        End Enum

        ''' <summary>
        ''' Backing field read by every dispatching Select Case. It is written only by
        ''' FacturakServiceActive or through the property setter.
        ''' </summary>
        Private m_ActiveService As eActiveService
        Public Property ActiveService() As eActiveService
            Get
                Return m_ActiveService
            End Get
            Set(ByVal value As eActiveService)
                m_ActiveService = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the first endpoint's greeting even when it is empty; only an exception moves on
        ''' to the FacturakMxService client. If both clients throw, the empty string from the first
        ''' line is returned. ActiveService is not changed here.
        ''' </summary>
        Public Function HelloWorld() As String
            Dim sResult = ""
            Try
                ' Returning inside Using still disposes the client before the value leaves the
                ' method.
                Using objProxy As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.Service1
                    sResult = objProxy.HelloWorld
                    Return sResult
                End Using
            Catch ex As Exception
            End Try

            Try
                Using objProxy As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakMxService.Service1
                    sResult = objProxy.HelloWorld
                    Return sResult
                End Using
            Catch ex As Exception
            End Try

            Return sResult
        End Function

        ''' <summary>
        ''' Records the first endpoint whose HelloWorld reply is non-empty. A null or empty reply
        ''' counts as a failure and falls through to the next probe. If neither answers, the
        ''' function reaches its end without a Return, so VB returns the default, Ninguno.
        ''' ActiveService keeps whatever value it had before. Call this, or set ActiveService
        ''' directly, before using the dispatching methods.
        ''' </summary>
        Public Function FacturakServiceActive() As eActiveService
            Try
                Using objProxy As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.Service1

                    ' The proxy must be attached before HelloWorld below, because that call is the
                    ' first request this client sends.
                    If Me.GeneralCfg IsNot Nothing AndAlso Me.GeneralCfg.IsProxy Then
                        Dim myCreadential As _
                            New NetworkCredential(Me.GeneralCfg.ProxyLogin, _
                                                  Me.GeneralCfg.ProxyPass)
                        ' The WebProxy is built from the configured server and port, with the
                        ' login and password as credentials. This same construction is repeated in
                        ' all six proxied blocks, so any change to it must be made in each of
                        ' them.
                        Dim myProxy As New WebProxy(Me.GeneralCfg.ProxyServer, Me.GeneralCfg.SmtpPort)
                        myProxy.Credentials = myCreadential
                        objProxy.Proxy = myProxy
                    End If

                    ' An exception from this call is swallowed by the Catch below, which leads on
                    ' to the second probe, just as an empty reply does.
                    If (Not String.IsNullOrEmpty(objProxy.HelloWorld)) Then
                        Me.ActiveService = eActiveService.Facturak_Com_Mx
                        Return Me.ActiveService
                    End If
                End Using
            Catch ex As Exception
            End Try

            ' Reached when the first client threw an exception or replied with an empty string.
            Try
                Using objProxy As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakMxService.Service1
                    If GeneralCfg IsNot Nothing AndAlso Me.GeneralCfg.IsProxy Then
                        Dim myCreadential As _
                            New NetworkCredential(GeneralCfg.ProxyLogin, _
                                                  GeneralCfg.ProxyPass)
                        Dim myProxy As New WebProxy(GeneralCfg.ProxyServer, GeneralCfg.SmtpPort)
                        myProxy.Credentials = myCreadential
                        objProxy.Proxy = myProxy
                    End If

                    If (Not String.IsNullOrEmpty(objProxy.HelloWorld)) Then
                        Me.ActiveService = eActiveService.Facturak_Mx
                        Return Me.ActiveService
                    End If
                End Using
            Catch ex As Exception
            End Try
        End Function
        ''' <summary>
        ''' Sends dtCFDIn to the validation service and returns the table the service sends back.
        ''' Both ActiveService cases build a FacturakService40 client with the same proxy setup.
        ''' With Ninguno, neither case runs and Nothing is returned without any request.
        ''' </summary>
        Public Function ValidateSATRequirementsWebService(ByVal eCFDDirection As CLS_ComprobanteInfo.eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.eImportStatusCFD, ByVal dtCFDIn As DataTable) As DataTable
            Dim updatedDatatable As DataTable = Nothing
            Try
                Select Case Me.ActiveService
                    Case eActiveService.Facturak_Com_Mx
                        Using objProxy As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService40.Service1

                            If Me.GeneralCfg IsNot Nothing AndAlso Me.GeneralCfg.IsProxy Then
                                Dim myCreadential As _
                                    New NetworkCredential(Me.GeneralCfg.ProxyLogin, _
                                                          Me.GeneralCfg.ProxyPass)
                                Dim myProxy As New WebProxy(Me.GeneralCfg.ProxyServer, _
                                                            Me.GeneralCfg.SmtpPort)
                                myProxy.Credentials = myCreadential
                                objProxy.Proxy = myProxy
                            End If

                            ' The table returned by the service becomes the result; dtCFDIn is
                            ' only passed in as input here.
                            updatedDatatable = objProxy.ValidateSATRequirementsWebService(eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn)

                        End Using
                    Case eActiveService.Facturak_Mx
                        Using objProxy As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService40.Service1

                            If Me.GeneralCfg IsNot Nothing AndAlso Me.GeneralCfg.IsProxy Then
                                Dim myCreadential As _
                                    New NetworkCredential(Me.GeneralCfg.ProxyLogin, _
                                                          Me.GeneralCfg.ProxyPass)
                                Dim myProxy As New WebProxy(Me.GeneralCfg.ProxyServer, _
                                                            Me.GeneralCfg.SmtpPort)
                                myProxy.Credentials = myCreadential
                                objProxy.Proxy = myProxy
                            End If

                            updatedDatatable = objProxy.ValidateSATRequirementsWebService(eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn)
                        End Using
                End Select

            Catch ex As Exception
                ' Callers get a plain Exception whose message is this prefix plus the original
                ' message. The original exception is not attached as its inner exception.
                Dim msg = String.Format("CLS_LicenseService.ValidateSATRequirementsWebService: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

            Return updatedDatatable
        End Function


        ''' <summary>
        ''' Uses the same dispatch and proxy setup as ValidateSATRequirementsWebService but calls
        ''' the service's detailed validation operation. Nothing is returned when ActiveService is
        ''' Ninguno. Failures are logged and rethrown under the ValidateSATRequirementsWebService
        ''' message text.
        ''' </summary>
        Public Function ValidateSATRequirementsDetallado(ByVal eCFDDirection As CLS_ComprobanteInfo.eCFDDirection, ByVal sProcessedDirectory As String, ByVal ImportStatusCFD As LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.eImportStatusCFD, ByVal dtCFDIn As DataTable) As DataTable
            Dim updatedDatatable As DataTable = Nothing
            Try
                Select Case Me.ActiveService
                    Case eActiveService.Facturak_Com_Mx
                        Using objProxy As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService40.Service1

                            If Me.GeneralCfg IsNot Nothing AndAlso Me.GeneralCfg.IsProxy Then
                                Dim myCreadential As _
                                    New NetworkCredential(Me.GeneralCfg.ProxyLogin, _
                                                          Me.GeneralCfg.ProxyPass)
                                Dim myProxy As New WebProxy(Me.GeneralCfg.ProxyServer, _
                                                            Me.GeneralCfg.SmtpPort)
                                myProxy.Credentials = myCreadential
                                objProxy.Proxy = myProxy
                            End If

                            updatedDatatable = objProxy.ValidateSATRequirementsDetallado(eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn)


                        End Using
                    Case eActiveService.Facturak_Mx

                        Using objProxy As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService40.Service1
                            If Me.GeneralCfg IsNot Nothing AndAlso Me.GeneralCfg.IsProxy Then
                                Dim myCreadential As _
                                    New NetworkCredential(Me.GeneralCfg.ProxyLogin, _
                                                          Me.GeneralCfg.ProxyPass)
                                Dim myProxy As New WebProxy(Me.GeneralCfg.ProxyServer, _
                                                            Me.GeneralCfg.SmtpPort)
                                myProxy.Credentials = myCreadential
                                objProxy.Proxy = myProxy
                            End If

                            updatedDatatable = objProxy.ValidateSATRequirementsDetallado(eCFDDirection, sProcessedDirectory, ImportStatusCFD, dtCFDIn)

                        End Using


                End Select

            Catch ex As Exception
                Dim msg = String.Format("CLS_LicenseService.ValidateSATRequirementsWebService: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

            Return updatedDatatable
        End Function

        ''' <summary>
        ''' Asks the active endpoint whether a request exists for the given ProgramSec, IdSec and
        ''' RFC. The result is assigned to the function name, so with Ninguno the function returns
        ''' the Boolean default, False, without calling any service. No proxy settings are applied
        ''' to these clients.
        ''' </summary>
        Public Function ExistRequest(ByVal ProgramSec As String, _
                                 ByVal IdSec As Integer, _
                                 ByVal RFC As String) As Boolean

            Try

                Select Case Me.ActiveService
                    Case eActiveService.Facturak_Com_Mx

                        Using objProxy As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.Service1

                            ' Assigning to the function name sets the return value. End Using then
                            ' disposes the client and the function ends normally.
                            ExistRequest = objProxy.ExistRequest(ProgramSec, IdSec, RFC)

                        End Using
                    Case eActiveService.Facturak_Mx

                        Using objProxy As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakMxService.Service1

                            ExistRequest = objProxy.ExistRequest(ProgramSec, IdSec, RFC)
                        End Using


                End Select

            Catch ex As Exception
                ' The error is logged and rethrown, so a failed call never reports False as if no
                ' request existed.
                Dim msg = String.Format("CLS_LicenseService.ExistRequest: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)

            End Try

        End Function

        ''' <summary>
        ''' Uploads the file bytes and their metadata to the active endpoint and returns the
        ''' service's integer result. When ActiveService is Ninguno, 0 is returned and nothing is
        ''' sent. IdSec is passed as a String here, while ExistRequest takes it as an Integer.
        ''' </summary>
        Public Function UploadRPTFile(ByVal serialKey As String, _
                                             ByVal ProjectId As String, _
                                             ByVal RFC As String, _
                                             ByVal fileName As String, _
                                             ByVal eMail As String, _
                                             ByVal comment As String, _
                                             ByVal file As Byte(), _
                                             ByVal ProgramSec As String, _
                                             ByVal IdSec As String) As Integer
            Try

                Select Case Me.ActiveService
                    Case eActiveService.Facturak_Com_Mx

                        Using objProxy As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.Service1

                            UploadRPTFile = objProxy.UploadRPTFile(serialKey, ProjectId, RFC, fileName, eMail, comment, file, ProgramSec, IdSec)

                        End Using
                    Case eActiveService.Facturak_Mx

                        Using objProxy As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakMxService.Service1

                            UploadRPTFile = objProxy.UploadRPTFile(serialKey, ProjectId, RFC, fileName, eMail, comment, file, ProgramSec, IdSec)
                        End Using


                End Select

            Catch ex As Exception
                Dim msg = String.Format("CLS_LicenseService.UploadRPTFile: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)

            End Try
        End Function

        ''' <summary>
        ''' Returns the service's status code for idRequest from the active endpoint. If
        ''' ActiveService is Ninguno, no call is made and 0 is returned.
        ''' </summary>
        Public Function GetStatusForRequest(ByVal idRequest As Integer) As Integer
            Try

                Select Case Me.ActiveService
                    Case eActiveService.Facturak_Com_Mx

                        Using objProxy As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.Service1

                            GetStatusForRequest = objProxy.GetStatusForRequest(idRequest)

                        End Using
                    Case eActiveService.Facturak_Mx

                        Using objProxy As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakMxService.Service1

                            GetStatusForRequest = objProxy.GetStatusForRequest(idRequest)
                        End Using

                End Select

            Catch ex As Exception
                Dim msg = String.Format("CLS_LicenseService.GetStatusForRequest: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)

            End Try
        End Function

        ''' <summary>
        ''' No return type is declared, so the function returns Object carrying whatever the client
        ''' returns. When ActiveService is Ninguno, it returns Nothing.
        ''' </summary>
        Public Function GetReportInfo(ByVal idRequest As Integer)
            Try

                Select Case Me.ActiveService
                    Case eActiveService.Facturak_Com_Mx

                        Using objProxy As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.Service1

                            GetReportInfo = objProxy.GetReportInfo(idRequest)

                        End Using
                    Case eActiveService.Facturak_Mx

                        Using objProxy As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakMxService.Service1

                            GetReportInfo = objProxy.GetReportInfo(idRequest)
                        End Using

                End Select

            Catch ex As Exception
                Dim msg = String.Format("CLS_LicenseService.GetReportInfo: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)

            End Try
        End Function

        ''' <summary>
        ''' Forwards the issuer RFC, approval number and year, series and folio unchanged to the
        ''' active endpoint and returns its string reply as is.
        ''' </summary>
        Public Function FoliosIsValid(ByVal emisorRFC As String, _
                                      ByVal numAprobac As String, _
                                      ByVal anioAprobac As String, _
                                      ByVal serie As String, _
                                      ByVal folio As String) As String
            ' Starting from the empty string means a Ninguno service returns "" rather than
            ' Nothing.
            FoliosIsValid = ""
            Try

                Select Case Me.ActiveService
                    Case eActiveService.Facturak_Com_Mx

                        Using objProxy As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.Service1

                            FoliosIsValid = objProxy.FoliosIsValid(emisorRFC, numAprobac, anioAprobac, serie, folio)

                        End Using
                    Case eActiveService.Facturak_Mx

                        Using objProxy As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakMxService.Service1

                            FoliosIsValid = objProxy.FoliosIsValid(emisorRFC, numAprobac, anioAprobac, serie, folio)
                        End Using

                End Select

            Catch ex As Exception
                Dim msg = String.Format("CLS_LicenseService.FoliosIsValid: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)

            End Try
        End Function

        ''' <summary>
        ''' Forwards the issuer RFC, certificate number and issue date to the active endpoint and
        ''' returns its string reply.
        ''' </summary>
        Public Function CertificateIsValid(ByVal emisorRFC As String, _
                                           ByVal numCertificado As String, _
                                           ByVal fechaEmisionCFD As Date) As String
            ' As in FoliosIsValid, this initial value makes the result "" rather than Nothing when
            ' no endpoint is active.
            CertificateIsValid = ""
            Try

                Select Case Me.ActiveService
                    Case eActiveService.Facturak_Com_Mx

                        Using objProxy As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.Service1

                            CertificateIsValid = objProxy.CertificateIsValid(emisorRFC, numCertificado, fechaEmisionCFD)

                        End Using
                    Case eActiveService.Facturak_Mx

                        Using objProxy As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakMxService.Service1

                            CertificateIsValid = objProxy.CertificateIsValid(emisorRFC, numCertificado, fechaEmisionCFD)
                        End Using

                End Select

            Catch ex As Exception
                Dim msg = String.Format("CLS_LicenseService.CertificateIsValid: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)

            End Try
        End Function

        ''' <summary>
        ''' Ignores ActiveService and always uses the FacturakService client, with no proxy
        ''' settings. It returns the service's table of CFDIs for the issuer between the two dates.
        ''' </summary>
        Public Function GetCFDIsXFechas(ByVal EmisorRFC As String, ByVal FechaInicio As Date, ByVal FechaFin As Date) As DataTable
            Try

                Using objProxy As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.Service1

                    Return objProxy.GetCFDIsXFechas(EmisorRFC, FechaInicio, FechaFin)

                End Using


            Catch ex As Exception
                Dim msg = String.Format("CLS_FacturakServiceProxy.GetCFDIsXFechas: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)

            End Try
        End Function

        ''' <summary>
        ''' Uses the separate FacturakCFDIService client, independent of ActiveService and of the
        ''' proxy configuration, and returns the service's Boolean result for cancelling the given
        ''' UUID.
        ''' </summary>
        Public Function CancelaCFDI(ByVal EmisorRFC As String, ByVal UUID As String) As Boolean
            Try

                Using objProxy As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakCFDIService.Service

                    Return objProxy.CancelaCFDI(EmisorRFC, UUID)

                End Using

            Catch ex As Exception
                Dim msg = String.Format("CLS_FacturakServiceProxy.CancelaCFDI: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)

            End Try
        End Function

        ''' <summary>
        ''' EmisorRFC has no declared type, so it arrives as Object, and CStr converts it before the
        ''' service call.
        ''' </summary>
        Public Function GetPACByRFC(ByVal EmisorRFC) As String

            ' The conversion and the call share this Try, so a value CStr cannot convert also ends
            ' in the "-1" result.
            Try

                Using objProxy As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakCFDIService.Service
                    ' The argument is passed to the service operation named GetPACByCFDI.
                    Return objProxy.GetPACByCFDI(CStr(EmisorRFC))
                End Using

            Catch ex As Exception
                ' Any failure returns "-1" instead of throwing, so callers must test for this
                ' value rather than catch an exception.
                Return "-1"
            End Try


        End Function

        ''' <summary>
        ''' Connectivity check for the FacturakCFDIService endpoint. Unlike HelloWorld, it rethrows
        ''' failures instead of returning an empty string.
        ''' </summary>
        Public Function HellowWorldCFDI() As String

            Try

                Using objProxy As New LORVAVEX.MINETRA.Satelites.Facturak.FacturakCFDIService.Service

                    Return objProxy.HelloWorld()

                End Using

            Catch ex As Exception
                Dim msg = String.Format("CLS_FacturakServiceProxy.CancelaCFDI: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)

            End Try
        End Function

        ''' <summary>
        ''' Reads the client configuration once, so GeneralCfg stays fixed for the life of the
        ''' instance. ActiveService is left at Ninguno, so FacturakServiceActive, or an explicit
        ''' set, must come before the dispatching calls.
        ''' </summary>
        Public Sub New()
            Dim oConfigUser As New CLS_ClientConfiguration
            ' GetConfig is only called when a connection string is present. Otherwise GeneralCfg
            ' stays Nothing and every client connects without a proxy.
            If Not String.IsNullOrEmpty(oConfigUser.ConnectionString) Then
                Me.GeneralCfg = oConfigUser.GetConfig()
            End If

        End Sub
    End Class
End Namespace
