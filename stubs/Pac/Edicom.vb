' Stands in for Edicom's CFDi service (getCfdiTest, getCfdi): a zip holding the sealed CFDI comes in, a zip holding
' the stamped CFDI goes back.
Imports System.IO.Compression

Public Module Edicom
    Private ReadOnly Ns As XNamespace = "http://cfdi.service.ediwinws.edicom.com"

    Public Function GetCfdi(call_ As XElement) As XElement
        Account.Check(Param(call_, "user"), Param(call_, "password"))
        Dim xml, name As String
        Using zip As New ZipArchive(New MemoryStream(Convert.FromBase64String(Param(call_, "file"))), ZipArchiveMode.Read)
            name = zip.Entries(0).Name
            Using reader As New StreamReader(zip.Entries(0).Open(), Encoding.UTF8)
                xml = reader.ReadToEnd()
            End Using
        End Using
        Dim stamped = Stamper.Stamp(xml)
        Dim result As New MemoryStream()
        Using zip As New ZipArchive(result, ZipArchiveMode.Create, True)
            Using writer As New StreamWriter(zip.CreateEntry("SIGNED_" & name).Open(), New UTF8Encoding(False))
                writer.Write(stamped)
            End Using
        End Using
        Return New XElement(Ns + (call_.Name.LocalName & "Response"), New XElement(Ns + (call_.Name.LocalName & "Result"), Convert.ToBase64String(result.ToArray())))
    End Function

    Private Function Param(call_ As XElement, name As String) As String
        Return CStr(call_.Elements().FirstOrDefault(Function(e) e.Name.LocalName = name))
    End Function
End Module
