' Wraps the Facturak SOAP clients behind one class so callers do not pick an endpoint themselves.
' FacturakServiceActive probes the .COM client first and then the .MX client with HelloWorld, and
' stores the first one that answers in ActiveService. Methods such as ExistRequest and
' UploadRPTFile then switch on that value and build a fresh client for each request. Proxy
' credentials come from GeneralCfg, which the constructor reads once, and are applied only in the
' probe and the two validation methods. The date, series and folio lookups always use the .COM
' client, and the CFDI region talks to a separate FacturakCFDIService client.
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Namespace BusinessLayer
Public Class CLS_FacturakServiceProxy

    ''' <summary>
    ''' Source of the proxy settings. It stays Nothing when the constructor finds no connection
    ''' string, which is why every proxy block checks IsNot Nothing before it reads IsProxy.
    ''' </summary>
    Private GeneralCfg As CLS_EstuderConfigurationInfo

    ''' <summary>
    ''' Ninguno is the first member, so its value is 0. A new instance keeps that state until
    ''' FacturakServiceActive finds a service or a caller sets ActiveService.
    ''' </summary>
    Public Enum eActiveService
        Ninguno
        Facturak_Com_Mx
        Facturak_Mx
    End Enum
    Private m_ActiveService As eActiveService
    ''' <summary>
    ''' The dispatching methods read this value. When it is Ninguno, their Select Case matches
    ''' nothing and they return a default: False from ExistRequest, 0 from UploadRPTFile and
    ''' GetStatusForRequest, Nothing from the DataTable and Object methods, and an empty string from
    ''' FoliosIsValid and CertificateIsValid.
    ''' </summary>
    Public Property ActiveService() As eActiveService
        Get
            Return m_ActiveService
        End Get
        Set(value As eActiveService)
            m_ActiveService = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the .COM reply as soon as that call completes, even if the reply is empty. The .MX
    ''' client is tried only when the .COM call throws. Neither attempt applies the proxy settings,
    ''' and ActiveService is never changed here.
    ''' </summary>
    Public Function HelloWorld() As String
        Dim res As String = ""

        'Para validar que esté disponible el servicio .COM
        Try
            Using ws = New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.Service1
                ' Returning from inside the Using still disposes the client before the value
                ' reaches the caller.
                res = ws.HelloWorld()
                Return res
            End Using
        Catch ex As Exception

        End Try

        'Para validar que esté disponible el servicio .MX
        Try
            Using ws = New LORVAVEX.MINETRA.Satelites.Facturak.FacturakMxService.Service1
                res = ws.HelloWorld()
            End Using
        Catch ex As Exception

        End Try

        ' This line is reached only when the .COM call threw. It holds the .MX reply, or the
        ' initial empty string if that call threw too.
        Return res
    End Function

    ''' <summary>
    ''' Probes the endpoints in a fixed order and records the winner in ActiveService, so run it
    ''' before the dispatching methods. Unlike HelloWorld, an empty or null reply from .COM also
    ''' falls through to .MX. All exceptions are swallowed. If neither service answers with text,
    ''' execution reaches End Function and returns Ninguno (0), and ActiveService keeps whatever
    ''' value it held before.
    ''' </summary>
    Public Function FacturakServiceActive() As eActiveService
        Dim oHWResult As String = ""
        'Para validar que esté disponible el servicio .COM
        Try
            Using ws = New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.Service1
                'Datos del proxy para salir a internet
                If GeneralCfg IsNot Nothing AndAlso GeneralCfg.IsProxy Then
                    ' Each new client gets its own proxy object and nothing carries over from an
                    ' earlier instance, which is why this block repeats wherever a proxy is
                    ' wanted.
                    Dim ac = New System.Net.NetworkCredential(GeneralCfg.ProxyLogin, GeneralCfg.ProxyPass)
                    Dim wp = New System.Net.WebProxy(GeneralCfg.ProxyServer, GeneralCfg.SmtpPort)
                    wp.Credentials = ac
                    ws.Proxy = wp
                End If
                ' A non-empty reply is the only success signal. An exception or empty text moves
                ' on to the .MX probe.
                oHWResult = ws.HelloWorld()
                If Not String.IsNullOrEmpty(oHWResult) Then
                    ActiveService = eActiveService.Facturak_Com_Mx
                    Return ActiveService
                End If
            End Using
        Catch ex As Exception

        End Try

        'Para validar que esté disponible el servicio .MX
        Try
            ' Reached when the .COM probe threw or answered with empty text.
            Using ws = New LORVAVEX.MINETRA.Satelites.Facturak.FacturakMxService.Service1
                'Datos del proxy para salir a internet
                If GeneralCfg IsNot Nothing AndAlso GeneralCfg.IsProxy Then
                    Dim ac = New System.Net.NetworkCredential(GeneralCfg.ProxyLogin, GeneralCfg.ProxyPass)
                    Dim wp = New System.Net.WebProxy(GeneralCfg.ProxyServer, GeneralCfg.SmtpPort)
                    wp.Credentials = ac
                    ws.Proxy = wp
                End If
                oHWResult = ws.HelloWorld()
                If Not String.IsNullOrEmpty(oHWResult) Then
                    ActiveService = eActiveService.Facturak_Mx
                    Return ActiveService
                End If
            End Using
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Sends the caller's DataTable of CFDs to the remote validation and returns the table the
    ''' service sends back. With ActiveService = Ninguno, no case matches and the method returns
    ''' Nothing without contacting any service.
    ''' </summary>
    Public Function ValidateSATRequirementsWebService(ByVal eCFDDirection As CLS_ComprobanteInfo.eCFDDirection,
                                  ByVal sProcessedDirectory As String,
                                  ByVal ImportStatusCFD As LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.eImportStatusCFD, ByVal dtCFDIn As DataTable) As DataTable
        Dim ret As DataTable = Nothing
        Try
            Select Case ActiveService
                Case eActiveService.Facturak_Com_Mx
                    Using ws = New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService40.Service1
                        'Datos del proxy para salir a internet
                        If GeneralCfg IsNot Nothing AndAlso GeneralCfg.IsProxy Then
                            Dim ac = New System.Net.NetworkCredential(GeneralCfg.ProxyLogin, GeneralCfg.ProxyPass)
                            Dim wp = New System.Net.WebProxy(GeneralCfg.ProxyServer, GeneralCfg.SmtpPort)
                            wp.Credentials = ac
                            ws.Proxy = wp
                        End If
                        ' CType converts these enums by their numeric value. A member of the
                        ' caller's eCFDDirection or eImportStatusCFD therefore arrives as
                        ' whichever FacturakService40 member has the same number, so the enums
                        ' must stay numerically aligned for the call to mean the same thing.
                        ret = ws.ValidateSATRequirementsWebService(
                                        CType(eCFDDirection, LORVAVEX.MINETRA.Satelites.Facturak.FacturakService40.eCFDDirection),
                                        sProcessedDirectory,
                                        CType(ImportStatusCFD, LORVAVEX.MINETRA.Satelites.Facturak.FacturakService40.eImportStatusCFD), dtCFDIn)
                    End Using
                Case eActiveService.Facturak_Mx
                    Using ws = New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService40.Service1
                        'Datos del proxy para salir a internet
                        If GeneralCfg IsNot Nothing AndAlso GeneralCfg.IsProxy Then
                            Dim ac = New System.Net.NetworkCredential(GeneralCfg.ProxyLogin, GeneralCfg.ProxyPass)
                            Dim wp = New System.Net.WebProxy(GeneralCfg.ProxyServer, GeneralCfg.SmtpPort)
                            wp.Credentials = ac
                            ws.Proxy = wp
                        End If
                        ret = ws.ValidateSATRequirementsWebService(
                                        CType(eCFDDirection, LORVAVEX.MINETRA.Satelites.Facturak.FacturakService40.eCFDDirection),
                                        sProcessedDirectory,
                                        CType(ImportStatusCFD, LORVAVEX.MINETRA.Satelites.Facturak.FacturakService40.eImportStatusCFD), dtCFDIn)
                    End Using
            End Select
        Catch ex As Exception
            'Lanzamos la excepcion para 
            Dim sMsg = String.Format("CLS_LicenseService.ValidateSATRequirementsWebService: {0}", ex.Message)
            Console.WriteLine(sMsg)
            ' The new Exception keeps only the prefixed message. The original exception type,
            ' stack trace and inner exception are not passed on, so callers can inspect only the
            ' text.
            Throw New Exception(sMsg)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Uses the same dispatch, proxy handling and enum conversion as
    ''' ValidateSATRequirementsWebService, but calls the service's Detallado operation. The returned
    ''' table is whatever that operation builds, or Nothing when ActiveService is Ninguno.
    ''' </summary>
    Public Function ValidateSATRequirementsDetallado(ByVal eCFDDirection As CLS_ComprobanteInfo.eCFDDirection,
                                  ByVal sProcessedDirectory As String,
                                  ByVal ImportStatusCFD As LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.eImportStatusCFD, ByVal dtCFDIn As DataTable) As DataTable
        Dim ret As DataTable = Nothing
        Try
            Select Case ActiveService
                Case eActiveService.Facturak_Com_Mx
                    Using ws = New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService40.Service1
                        'Datos del proxy para salir a internet
                        If GeneralCfg IsNot Nothing AndAlso GeneralCfg.IsProxy Then
                            Dim ac = New System.Net.NetworkCredential(GeneralCfg.ProxyLogin, GeneralCfg.ProxyPass)
                            Dim wp = New System.Net.WebProxy(GeneralCfg.ProxyServer, GeneralCfg.SmtpPort)
                            wp.Credentials = ac
                            ws.Proxy = wp
                        End If
                        ret = ws.ValidateSATRequirementsDetallado(
                                        CType(eCFDDirection, LORVAVEX.MINETRA.Satelites.Facturak.FacturakService40.eCFDDirection),
                                        sProcessedDirectory,
                                        CType(ImportStatusCFD, LORVAVEX.MINETRA.Satelites.Facturak.FacturakService40.eImportStatusCFD), dtCFDIn)
                    End Using
                Case eActiveService.Facturak_Mx
                    Using ws = New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService40.Service1
                        'Datos del proxy para salir a internet
                        If GeneralCfg IsNot Nothing AndAlso GeneralCfg.IsProxy Then
                            Dim ac = New System.Net.NetworkCredential(GeneralCfg.ProxyLogin, GeneralCfg.ProxyPass)
                            Dim wp = New System.Net.WebProxy(GeneralCfg.ProxyServer, GeneralCfg.SmtpPort)
                            wp.Credentials = ac
                            ws.Proxy = wp
                        End If
                        ret = ws.ValidateSATRequirementsDetallado(
                                        CType(eCFDDirection, LORVAVEX.MINETRA.Satelites.Facturak.FacturakService40.eCFDDirection),
                                        sProcessedDirectory,
                                        CType(ImportStatusCFD, LORVAVEX.MINETRA.Satelites.Facturak.FacturakService40.eImportStatusCFD), dtCFDIn)
                    End Using
            End Select
        Catch ex As Exception
            'Lanzamos la excepcion para 
            Dim sMsg = String.Format("CLS_LicenseService.ValidateSATRequirementsWebService: {0}", ex.Message)
            Console.WriteLine(sMsg)
            Throw New Exception(sMsg)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Verifica que el cliente tenga alguna solicitud en proceso o esté activa con el fin de no duplicar peticiones
    ''' </summary>
    ''' <param name="ProgramSec"></param>
    ''' <param name="IdSec"></param>
    ''' <param name="RFC"></param>
    ''' <returns></returns>
    Public Function ExistRequest(ByVal ProgramSec As String, ByVal IdSec As Integer, ByVal RFC As String) As Boolean
        Try
            ' From here on, the request methods set no proxy. Each call opens a client on the
            ' chosen endpoint and returns the answer from inside the Using, and the client is
            ' disposed on the way out. With Ninguno, execution passes End Select and the function
            ' returns False, which looks the same as "no request exists".
            Select Case ActiveService
                Case eActiveService.Facturak_Com_Mx
                    Using ws = New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.Service1
                        Return ws.ExistRequest(ProgramSec, IdSec, RFC)
                    End Using
                Case eActiveService.Facturak_Mx
                    Using ws = New LORVAVEX.MINETRA.Satelites.Facturak.FacturakMxService.Service1
                        Return ws.ExistRequest(ProgramSec, IdSec, RFC)
                    End Using
            End Select
        Catch ex As Exception
            'Lanzamos la excepcion para 
            Dim sMsg = String.Format("CLS_LicenseService.ExistRequest: {0}", ex.Message)
            Console.WriteLine(sMsg)
            Throw New Exception(sMsg)
        End Try
    End Function

    ''' <summary>
    ''' Validar si el SerialKey de Minetra es correcto. 
    ''' </summary>
    ''' <param name="serialKey"></param>
    ''' <param name="ProjectId"></param>
    ''' <param name="RFC"></param>
    ''' <param name="fileName"></param>
    ''' <param name="eMail"></param>
    ''' <param name="comment"></param>
    ''' <param name="file"></param>
    ''' <returns>idRequest</returns>
    ''' <remarks></remarks>
    Public Function UploadRPTFile(ByVal serialKey As String,
                                  ByVal ProjectId As String,
                                  ByVal RFC As String, ByVal fileName As String, ByVal eMail As String, ByVal comment As String, ByVal file As Byte(),
                                  ByVal ProgramSec As String, ByVal IdSec As String) As Integer
        Try
            Select Case ActiveService
                Case eActiveService.Facturak_Com_Mx
                    Using ws = New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.Service1
                        ' ProjectId and IdSec arrive as strings and are converted with CInt before
                        ' the call. For example, "42" becomes 42 and "4.6" rounds to 5. A
                        ' non-numeric value such as "A1" throws InvalidCastException, which the
                        ' Catch below rewraps. The returned integer is the idRequest that
                        ' GetStatusForRequest and GetReportInfo take.
                        Return ws.UploadRPTFile(serialKey, CInt(ProjectId), RFC, fileName, eMail, comment, file, ProgramSec, CInt(IdSec))
                    End Using
                Case eActiveService.Facturak_Mx
                    Using ws = New LORVAVEX.MINETRA.Satelites.Facturak.FacturakMxService.Service1
                        Return ws.UploadRPTFile(serialKey, CInt(ProjectId), RFC, fileName, eMail, comment, file, ProgramSec, CInt(IdSec))
                    End Using
            End Select
        Catch ex As Exception
            'Lanzamos la excepcion para 
            Dim sMsg = String.Format("CLS_LicenseService.UploadRPTFile: {0}", ex.Message)
            Console.WriteLine(sMsg)
            Throw New Exception(sMsg)
        End Try
    End Function

    ''' <summary>
    ''' Se consulta el estatus de la solicitud con opciones:
    ''' 0-esperando por facturak; 1-reporte generado correctamente; 2-reporte con error 3-cancelado por Facturak (algun error); 9-no existe la solicitud
    ''' </summary>
    ''' <param name="idRequest"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetStatusForRequest(ByVal idRequest As Integer) As Integer
        Try
            ' With ActiveService = Ninguno, no case matches and the function returns 0. That is
            ' the same number the status list gives for a request still waiting, so
            ' FacturakServiceActive should have run before any polling.
            Select Case ActiveService
                Case eActiveService.Facturak_Com_Mx
                    Using ws = New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.Service1
                        Return ws.GetStatusForRequest(idRequest)
                    End Using
                Case eActiveService.Facturak_Mx
                    Using ws = New LORVAVEX.MINETRA.Satelites.Facturak.FacturakMxService.Service1
                        Return ws.GetStatusForRequest(idRequest)
                    End Using
            End Select
        Catch ex As Exception
            'Lanzamos la excepcion para 
            Dim sMsg = String.Format("CLS_LicenseService.GetStatusForRequest: {0}", ex.Message)
            Console.WriteLine(sMsg)
            Throw New Exception(sMsg)
        End Try
    End Function

    ''' <summary>
    ''' Returns the service's reply untyped, so callers must cast it themselves. The result is
    ''' Nothing when ActiveService is Ninguno.
    ''' </summary>
    Public Function GetReportInfo(ByVal idRequest As Integer) As Object
        Dim oRes As Object = Nothing
        Try
            Select Case ActiveService
                Case eActiveService.Facturak_Com_Mx
                    Using ws = New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.Service1
                        oRes = ws.GetReportInfo(idRequest)
                    End Using
                Case eActiveService.Facturak_Mx
                    Using ws = New LORVAVEX.MINETRA.Satelites.Facturak.FacturakMxService.Service1
                        oRes = ws.GetReportInfo(idRequest)
                    End Using
            End Select
        Catch ex As Exception
            'Lanzamos la excepcion para 
            Dim sMsg = String.Format("CLS_LicenseService.GetReportInfo: {0}", ex.Message)
            Console.WriteLine(sMsg)
            Throw New Exception(sMsg)
        End Try

        Return oRes
    End Function

    ''' <summary>
    ''' Forwards the issuer RFC, approval number and year, series and folio unchanged as strings,
    ''' and returns the service's text verdict. Returns the initial empty string when ActiveService
    ''' is Ninguno.
    ''' </summary>
    Public Function FoliosIsValid(ByVal emisorRFC As String, ByVal numAprobac As String, ByVal anioAprobac As String, ByVal serie As String, ByVal folio As String) As String
        Dim ret As String = ""

        Try
            Select Case ActiveService
                Case eActiveService.Facturak_Com_Mx
                    Using ws = New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.Service1
                        ret = ws.FoliosIsValid(emisorRFC, numAprobac, anioAprobac, serie, folio)
                    End Using
                Case eActiveService.Facturak_Mx
                    Using ws = New LORVAVEX.MINETRA.Satelites.Facturak.FacturakMxService.Service1
                        ret = ws.FoliosIsValid(emisorRFC, numAprobac, anioAprobac, serie, folio)
                    End Using
            End Select
        Catch ex As Exception
            'Lanzamos la excepcion para 
            Dim sMsg = String.Format("CLS_LicenseService.FoliosIsValid: {0}", ex.Message)
            Console.WriteLine(sMsg)
            Throw New Exception(sMsg)
        End Try

        Return ret
    End Function


    ''' <summary>
    ''' Forwards the issuer RFC, certificate number and CFD issue date to the active service,
    ''' passing the Date as is. Returns the initial empty string when ActiveService is Ninguno.
    ''' </summary>
    Public Function CertificateIsValid(ByVal emisorRFC As String, ByVal numCertificado As String, ByVal fechaEmisionCFD As Date) As String
        Dim ret As String = ""

        Try
            Select Case ActiveService
                Case eActiveService.Facturak_Com_Mx
                    Using ws = New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.Service1
                        ret = ws.CertificateIsValid(emisorRFC, numCertificado, fechaEmisionCFD)
                    End Using
                Case eActiveService.Facturak_Mx
                    Using ws = New LORVAVEX.MINETRA.Satelites.Facturak.FacturakMxService.Service1
                        ret = ws.CertificateIsValid(emisorRFC, numCertificado, fechaEmisionCFD)
                    End Using
            End Select
        Catch ex As Exception
            'Lanzamos la excepcion para 
            Dim sMsg = String.Format("CLS_LicenseService.CertificateIsValid: {0}", ex.Message)
            Console.WriteLine(sMsg)
            Throw New Exception(sMsg)
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Always uses the .COM client, whatever ActiveService holds, and sets no proxy. The date range
    ''' is passed straight through, so the service decides whether FechaFin is inclusive.
    ''' </summary>
    Public Function GetCFDIsXFechas(ByVal EmisorRFC As String, ByVal FechaInicio As Date, ByVal FechaFin As Date) As DataTable
        Try
            Using ws = New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.Service1
                Return ws.GetCFDIsXFechas(EmisorRFC, FechaInicio, FechaFin)
            End Using
        Catch ex As Exception
            'Lanzamos la excepcion para 
            Dim sMsg = String.Format("CLS_FacturakServiceProxy.GetCFDIsXFechas: {0}", ex.Message)
            Console.WriteLine(sMsg)
            Throw New Exception(sMsg)
        End Try
    End Function

    ''' <summary>
    ''' The last CFDI the service holds stamped for the issuer in this series (its Folio, UUID, FechaTimbrado).
    ''' </summary>
    Public Function GetLastCFD(ByVal EmisorRFC As String, ByVal Serie As String) As DataTable
        Try
            ' Like GetCFDIsXFechas, this ignores ActiveService and goes to the .COM client.
            ' Failures are rewrapped with this method's name.
            Using ws = New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.Service1
                Return ws.GetLastCFD(EmisorRFC, Serie)
            End Using
        Catch ex As Exception
            Dim sMsg = String.Format("CLS_FacturakServiceProxy.GetLastCFD: {0}", ex.Message)
            Console.WriteLine(sMsg)
            Throw New Exception(sMsg)
        End Try
    End Function

    ''' <summary>
    ''' The CFDIs the service holds stamped for the issuer with this series and folio.
    ''' </summary>
    Public Function GetCFDXSerieFolio(ByVal EmisorRFC As String, ByVal Serie As String, ByVal Folio As Integer) As DataTable
        Try
            ' Folio is sent as an Integer, so callers holding a folio string must convert it
            ' first. Like the other lookups, this call ignores ActiveService.
            Using ws = New LORVAVEX.MINETRA.Satelites.Facturak.FacturakService.Service1
                Return ws.GetCFDXSerieFolio(EmisorRFC, Serie, Folio)
            End Using
        Catch ex As Exception
            Dim sMsg = String.Format("CLS_FacturakServiceProxy.GetCFDXSerieFolio: {0}", ex.Message)
            Console.WriteLine(sMsg)
            Throw New Exception(sMsg)
        End Try
    End Function


#Region "Para validar el servicio que utiliza el cliente CFDI"

    ''' <summary>
    ''' Uses FacturakCFDIService, a client separate from the validation services above, with no
    ''' ActiveService switch and no proxy. The Boolean is the service's answer. A failure is
    ''' rethrown as an Exception rather than reported as False.
    ''' </summary>
    Public Function CancelaCFDI(ByVal EmisorRFC As String, ByVal UUID As String) As Boolean
        Try
            Using ws = New LORVAVEX.MINETRA.Satelites.Facturak.FacturakCFDIService.Service
                Return ws.CancelaCFDI(EmisorRFC, UUID)
            End Using
        Catch ex As Exception
            'Lanzamos la excepcion para 
            Dim sMsg = String.Format("CLS_FacturakServiceProxy.CancelaCFDI: {0}", ex.Message)
            Console.WriteLine(sMsg)
            Throw New Exception(sMsg)
        End Try
    End Function

    ''' <summary>
    ''' Unlike the other methods, this one never throws. Any failure, whether in the CStr conversion
    ''' of EmisorRFC or in the remote call, yields the string "-1", so callers must test for that
    ''' value rather than catch. The RFC is sent to the service operation named GetPACByCFDI.
    ''' </summary>
    Public Function GetPACByRFC(ByVal EmisorRFC As Object) As String
        Try
            Using ws = New LORVAVEX.MINETRA.Satelites.Facturak.FacturakCFDIService.Service
                Return ws.GetPACByCFDI(CStr(EmisorRFC))
            End Using
        Catch ex As Exception
            Return "-1"
        End Try
    End Function

    ''' <summary>
    ''' Checks only whether the CFDI service is available. Unlike FacturakServiceActive, it does not
    ''' touch ActiveService and lets failures propagate as an Exception.
    ''' </summary>
    Public Function HellowWorldCFDI() As String
        Try
            Using ws = New LORVAVEX.MINETRA.Satelites.Facturak.FacturakCFDIService.Service
                Return ws.HelloWorld()
            End Using
        Catch ex As Exception
            'Lanzamos la excepcion para 
            Dim sMsg = String.Format("CLS_FacturakServiceProxy.CancelaCFDI: {0}", ex.Message)
            Console.WriteLine(sMsg)
            Throw New Exception(sMsg)
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Loads GeneralCfg through CLS_ClientConfiguration only when that object reports a non-empty
    ''' ConnectionString. Otherwise GeneralCfg stays Nothing and every client is created without
    ''' proxy settings. No service is probed here, so a new instance starts at Ninguno until
    ''' FacturakServiceActive runs.
    ''' </summary>
    Public Sub New()
        Dim oCfg As New CLS_ClientConfiguration
        If Not String.IsNullOrEmpty(oCfg.ConnectionString) Then
            GeneralCfg = oCfg.GetConfig
        End If
    End Sub

End Class
End Namespace
