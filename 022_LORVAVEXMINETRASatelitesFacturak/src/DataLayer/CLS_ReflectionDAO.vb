' Reads resources embedded in the running assembly, whose manifest names are the given name with
' "LORVAVEX.MINETRA.Satelites.Facturak." in front. One shared function returns a resource as raw
' bytes and the other as text, and both log a failure to the console and rethrow it with a
' prefixed message.
Imports System
Imports System.IO
Imports System.Reflection
Imports LORVAVEX.PROCNASA.BusinessLayer
Namespace DataLayer
Public Class CLS_ReflectionDAO

#Region " Funciones Declaraciones "

    ''' <summary>
    ''' GetManifestResourceStream returns Nothing when no resource has that name, and that Nothing
    ''' goes on to CLS_FileAccess.GetStreamAsByteArray unchanged.
    ''' </summary>
    Public Shared Function LoadEmbeddedFileResource(ByVal ResourceName As String) As Byte()
        Dim Resource As Byte() = Nothing

        Try
            Dim Stream As Stream = Assembly.GetExecutingAssembly().GetManifestResourceStream(String.Format("LORVAVEX.MINETRA.Satelites.Facturak.{0}", ResourceName))
            Resource = CLS_FileAccess.GetStreamAsByteArray(Stream)
        Catch ex As Exception
            Dim Msg As String = String.Format("CLS_BasicReports.LoadReport: {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try

        Return Resource

    End Function

    Public Shared Function LoadEmbeddedScript(ByVal ScriptName As String) As String
        Dim Sql As String = Nothing

        Try
            Dim Stream As Stream = Assembly.GetExecutingAssembly().GetManifestResourceStream(String.Format("LORVAVEX.MINETRA.Satelites.Facturak.{0}", ScriptName))

            ' A missing resource leaves the result Nothing instead of throwing; Using closes the
            ' reader and with it the resource stream.
            If Not Stream Is Nothing Then
                Using SRReader As New StreamReader(Stream)
                    Sql = SRReader.ReadToEnd()
                End Using
            End If
        Catch ex As Exception
            Dim Msg As String = String.Format("CLS_eFacturacion.InstallBackgroundImage: {0}", ex.Message)
            Console.WriteLine(Msg)
            Throw New Exception(Msg)
        End Try

        Return Sql

    End Function

#End Region

End Class
End Namespace
