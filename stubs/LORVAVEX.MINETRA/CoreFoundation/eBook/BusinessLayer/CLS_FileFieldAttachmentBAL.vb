' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL: the file
' kept in a file field of a book's record (book, section "E"/"D", record, field), stored in dbFileFieldAttachment.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
    Public Class CLS_FileFieldAttachmentBAL
        Private Const TableName As String = "dbFileFieldAttachment"
        Private Const Key As String = "BookId = @p0 and Section = @p1 and RecordId = @p2 and FieldName = @p3"
        Public Property ConnectionString As String = ""

        Private Sub EnsureTable()
            If Not TableExists(TableName, ConnectionString) Then
                Exec("create table dbFileFieldAttachment (BookId int not null, Section nvarchar(1) not null, RecordId int not null, FieldName nvarchar(100) not null, " &
                     "FileName nvarchar(400), UserName nvarchar(100), AttachDate datetime, FileData varbinary(max))", ConnectionString)
            End If
        End Sub

        ''' <summary>Stores the file at filePath in the field (replacing what it held); True when stored.</summary>
        Public Function UploadFile(bookId As Integer, section As String, recordId As Integer, fieldName As String, userName As String, filePath As String) As Boolean
            If String.IsNullOrEmpty(filePath) OrElse Not IO.File.Exists(filePath) Then Return False
            DeleteFile(bookId, section, recordId, fieldName)
            Exec("insert into dbFileFieldAttachment (BookId, Section, RecordId, FieldName, FileName, UserName, AttachDate, FileData) values (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7)",
                 ConnectionString, bookId, section, recordId, fieldName, IO.Path.GetFileName(filePath), userName, Now, IO.File.ReadAllBytes(filePath))
            Return True
        End Function

        ''' <summary>The file's bytes, Nothing when the field holds none.</summary>
        Public Function GetFileData(bookId As Integer, section As String, recordId As Integer, fieldName As String) As Byte()
            EnsureTable()
            Dim o = Scalar("select FileData from dbFileFieldAttachment where " & Key, ConnectionString, bookId, section, recordId, fieldName)
            Return If(o Is Nothing OrElse IsDBNull(o), Nothing, DirectCast(o, Byte()))
        End Function

        ''' <summary>The file's name, "" when the field holds none.</summary>
        Public Function GetFileName(bookId As Integer, section As String, recordId As Integer, fieldName As String) As String
            EnsureTable()
            Dim o = Scalar("select FileName from dbFileFieldAttachment where " & Key, ConnectionString, bookId, section, recordId, fieldName)
            Return If(o Is Nothing OrElse IsDBNull(o), "", CStr(o))
        End Function

        Public Sub DeleteFile(bookId As Integer, section As String, recordId As Integer, fieldName As String)
            EnsureTable()
            Exec("delete from dbFileFieldAttachment where " & Key, ConnectionString, bookId, section, recordId, fieldName)
        End Sub

        ''' <summary>Stores the file in its field (replacing what the field held).</summary>
        Public Sub Save(info As EntityObjects.CLS_FileFieldAttachInfo)
            EnsureTable()
            DeleteFile(info.BookId, info.SectionType, info.RowId, info.FieldName)
            Exec("insert into dbFileFieldAttachment (BookId, Section, RecordId, FieldName, FileName, UserName, AttachDate, FileData) values (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7)",
                 ConnectionString, info.BookId, info.SectionType, info.RowId, info.FieldName, info.FileName, info.UserInitials, info.UploadDate, If(info.FileData, CObj(DBNull.Value)))
        End Sub
    End Class
End Namespace
