' Probes two web-service clients in a fixed order by calling HelloWorld on each:
' MinetraToolService first, then MinetraMxToolService. HelloWorld returns the first reply, and
' MinetraToolServiceActive records in ActiveService which client gave a non-empty reply.
' Exceptions from either client are swallowed, so an unreachable service simply moves the probe on
' to the next one.
Namespace BusinessLayer
    Public Class CLS_MinetraServiceProxy

        ''' <summary>
        ''' Ninguno is the first member and therefore the default value, meaning no service
        ''' answered.
        ''' </summary>
        Enum eActiveService
            Ninguno
            Minetra_Com_Mx
            Minetra_Mx
        End Enum

        ''' <summary>
        ''' Stays Ninguno until MinetraToolServiceActive finds a responding service; a failed probe
        ''' leaves any earlier value in place.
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
        ''' Tries the MinetraToolService client first and falls back to MinetraMxToolService.
        ''' Errors from either call are swallowed, so "" means neither one answered. Returning
        ''' inside Using still disposes the client.
        ''' </summary>
        Public Function HelloWorld() As String
            Dim Result As String = ""
            Try

                Using serviceCom As New MinetraToolService.Service1
                    With serviceCom
                        Result = .HelloWorld()
                        Return Result
                    End With
                End Using

            Catch ex As System.Exception

            End Try
            Try
                Using serviceMx As New MinetraMxToolService.Service1
                    With serviceMx
                        Result = .HelloWorld()
                        Return Result
                    End With
                End Using
            Catch ex As System.Exception

            End Try

            Return Result
        End Function

        ''' <summary>
        ''' A reply counts only when it is non-empty, so an empty reply from the first client also
        ''' moves the probe on to the second. When neither answers, the function ends without a
        ''' Return and yields the enum default, Ninguno.
        ''' </summary>
        Public Function MinetraToolServiceActive() As eActiveService

            Try
                Using serviceCom As New MinetraToolService.Service1
                    With serviceCom
                        Dim Result As String
                        Result = .HelloWorld()
                        If Not String.IsNullOrEmpty(Result) Then
                            ActiveService = eActiveService.Minetra_Com_Mx
                            Return ActiveService
                        End If
                    End With
                End Using
            Catch ex As System.Exception

            End Try

            Try
                Using serviceMx As New MinetraMxToolService.Service1
                    With serviceMx
                        Dim Result As String
                        Result = .HelloWorld()
                        If Not String.IsNullOrEmpty(Result) Then
                            ActiveService = eActiveService.Minetra_Mx
                            Return ActiveService
                        End If
                    End With
                End Using
            Catch ex As System.Exception

            End Try
        End Function

    End Class
End Namespace
