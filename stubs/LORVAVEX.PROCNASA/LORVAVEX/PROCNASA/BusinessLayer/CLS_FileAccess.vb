' Stand-in for the maker's LORVAVEX.PROCNASA.BusinessLayer.CLS_FileAccess: file reading, writing and moving.
Imports System.IO

Namespace LORVAVEX.PROCNASA.BusinessLayer
    Public Class CLS_FileAccess
        Public Shared Sub WriteFile(FileName As String, Data As Byte())
            File.WriteAllBytes(FileName, Data)
        End Sub

        Public Shared Sub WriteTextFile(FileName As String, Text As String)
            File.WriteAllText(FileName, Text)
        End Sub

        Public Shared Function ReadTextFile(FileName As String) As String
            Return File.ReadAllText(FileName)
        End Function

        Public Shared Function GetFileAsByteArray(FileName As String) As Byte()
            Return File.ReadAllBytes(FileName)
        End Function

        Public Shared Function GetStreamAsByteArray(Stream As Stream) As Byte()
            Using ms As New MemoryStream()
                Stream.CopyTo(ms)
                Return ms.ToArray()
            End Using
        End Function

        ''' <summary>Moves the file into TargetPath (created when missing), as TargetFileName or its own name, replacing a file of that name;
        ''' a file that isn't there is nothing to move (callers hand on an XML's PDF and acknowledgement whether or not they came).</summary>
        Public Shared Sub MoveToDirectory(SourceFileName As String, TargetPath As String, Optional TargetFileName As String = Nothing)
            If Not File.Exists(SourceFileName) Then Return
            Directory.CreateDirectory(TargetPath)
            Dim target = Path.Combine(TargetPath, If(String.IsNullOrEmpty(TargetFileName), Path.GetFileName(SourceFileName), TargetFileName))
            If File.Exists(target) Then File.Delete(target)
            File.Move(SourceFileName, target)
        End Sub
    End Class
End Namespace
