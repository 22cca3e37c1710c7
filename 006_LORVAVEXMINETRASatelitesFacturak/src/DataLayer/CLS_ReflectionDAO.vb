' Reads resources embedded in the running assembly, either as raw bytes or as text. The full
' manifest name is built by putting the assembly's fixed prefix before the name the caller gives.
Imports System.Reflection

Namespace DataLayer

''' <summary>
''' Reads files embedded in this assembly. Callers pass only the part of the resource name after the
''' "LORVAVEX.MINETRA.Satelites.Facturak." prefix.
''' </summary>
Public Class CLS_ReflectionDAO

    ''' <summary>
    ''' Hands the manifest stream to CLS_FileAccess.GetStreamAsByteArray for conversion. Any
    ''' exception is logged and rethrown with a message prefix.
    ''' </summary>
    Public Shared Function LoadEmbeddedFileResource(ByVal ResourceName As String) As Byte()
        Dim ResourceData() As Byte = Nothing
        Try
            ResourceData = PROCNASA.BusinessLayer.CLS_FileAccess.GetStreamAsByteArray(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(String.Format("LORVAVEX.MINETRA.Satelites.Facturak.{0}", ResourceName)))
        Catch ex As Exception
            Dim ErrorMsg As String = String.Format("CLS_BasicReports.LoadReport: {0}", ex.Message)
            Console.WriteLine(ErrorMsg)
            Throw New Exception(ErrorMsg)
        End Try
        Return ResourceData
    End Function

    Public Shared Function LoadEmbeddedScript(ByVal ScriptName As String) As String
        Dim EmbeddedScript As String = Nothing
        Try
            ' GetManifestResourceStream returns Nothing for an unknown name, and in that case the
            ' method returns Nothing rather than throwing.
            Dim ScriptStream As IO.Stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(String.Format("LORVAVEX.MINETRA.Satelites.Facturak.{0}", ScriptName))
            If Not ScriptStream Is Nothing Then
                ' Disposing the reader also closes the resource stream.
                Using StreamReader As New IO.StreamReader(ScriptStream)
                    EmbeddedScript = StreamReader.ReadToEnd
                End Using
            End If
        Catch ex As Exception
            Dim Message As String = String.Format("CLS_eFacturacion.InstallBackgroundImage: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
        Return EmbeddedScript
    End Function

End Class
End Namespace
