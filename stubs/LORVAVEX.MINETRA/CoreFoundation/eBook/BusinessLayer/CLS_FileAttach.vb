' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_FileAttach (stores attached files, dbFilesAttach).
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
    Public Class CLS_FileAttach
        Inherits DataLayer.CLS_FileAttach

        ''' <summary>Stores the attachment (new when its Id is 0) and returns its id.</summary>
        Public Function Save(info As CLS_FileAttachInfo) As Integer
            Ensure()
            info.FileSize = If(info.FileData Is Nothing, 0, info.FileData.Length)
            Dim data As Object = If(info.FileData Is Nothing, CObj(DBNull.Value), info.FileData)
            ' A record's file of the same name is replaced.
            Dim same = Scalar("select max(Id) from dbFilesAttach where ProgramSec = @p0 and IdSec = @p1 and FileName = @p2", ConnectionString, info.ProgramSec, info.IdSec, info.FileName)
            If info.Id <= 0 AndAlso same IsNot Nothing AndAlso Not IsDBNull(same) Then info.Id = CInt(same)
            If info.Id <= 0 Then
                info.Id = NextId("dbFilesAttach", "Id", ConnectionString)
                Exec("insert into dbFilesAttach (Id, ProgramSec, IdSec, FileName, AttachDate, ContentType, FileSize, FileData) values (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7)",
                     ConnectionString, info.Id, info.ProgramSec, info.IdSec, info.FileName, info.AttachDate, info.ContentType, info.FileSize, data)
            Else
                Exec("update dbFilesAttach set ProgramSec = @p0, IdSec = @p1, FileName = @p2, AttachDate = @p3, ContentType = @p4, FileSize = @p5, FileData = @p6 where Id = @p7",
                     ConnectionString, info.ProgramSec, info.IdSec, info.FileName, info.AttachDate, info.ContentType, info.FileSize, data, info.Id)
            End If
            Return info.Id
        End Function

        ''' <summary>Puts the file's name and bytes in the attachment and stores it.</summary>
        Public Sub UploadFileData(info As CLS_FileAttachInfo, path As String)
            info.FileName = IO.Path.GetFileName(path)
            info.FileData = IO.File.ReadAllBytes(path)
            info.AttachDate = Now
            Save(info)
        End Sub
    End Class
End Namespace
