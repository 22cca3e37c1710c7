' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_FileAttach: files attached to a
' program section and row (dbFilesAttach, the table the parts' own queries join).
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
    Public Class CLS_FileAttach
        Public Property ConnectionString As String = ""

        Protected Sub Ensure()
            If Not TableExists("dbFilesAttach", ConnectionString) Then
                Exec("create table dbFilesAttach (Id int not null primary key, ProgramSec nvarchar(100), IdSec int, FileName nvarchar(400), " &
                     "AttachDate datetime, ContentType nvarchar(100), FileSize bigint, FileData varbinary(max))", ConnectionString)
            End If
        End Sub

        ''' <summary>The last file attached to this section and row (its data only when asked); an info of that section and row with Id 0 and no FileName when there is none.</summary>
        Public Function GetFileAttach(programSec As String, idSec As Integer, withData As Boolean) As CLS_FileAttachInfo
            Ensure()
            Dim t = Table(String.Format("select Id, ProgramSec, IdSec, FileName, AttachDate, ContentType, FileSize{0} from dbFilesAttach where ProgramSec = @p0 and IdSec = @p1 order by Id desc",
                                        If(withData, ", FileData", "")), ConnectionString, programSec, idSec)
            If t.Rows.Count = 0 Then Return New CLS_FileAttachInfo With {.ProgramSec = programSec, .IdSec = idSec}
            Dim r = t.Rows(0)
            Return New CLS_FileAttachInfo With {.Id = CInt(r("Id")), .ProgramSec = Convert.ToString(r("ProgramSec")), .IdSec = CInt(r("IdSec")),
                .FileName = Convert.ToString(r("FileName")), .AttachDate = If(IsDBNull(r("AttachDate")), Date.MinValue, CDate(r("AttachDate"))),
                .ContentType = Convert.ToString(r("ContentType")), .FileSize = If(IsDBNull(r("FileSize")), 0L, CLng(r("FileSize"))),
                .FileData = If(withData AndAlso Not IsDBNull(r("FileData")), CType(r("FileData"), Byte()), Nothing)}
        End Function

        ''' <summary>The last file attached to this section and row (lastOnly: the newest one, which is what the three-argument form
        ''' gives as well).</summary>
        Public Function GetFileAttach(programSec As String, idSec As Integer, withData As Boolean, lastOnly As Boolean) As CLS_FileAttachInfo
            Return GetFileAttach(programSec, idSec, withData)
        End Function

        ''' <summary>The stored bytes of attachment id; Nothing when there are none.</summary>
        Public Function GetFileData(id As Integer) As Byte()
            Ensure()
            Dim o = Scalar("select FileData from dbFilesAttach where Id = @p0", ConnectionString, id)
            Return If(o Is Nothing OrElse IsDBNull(o), Nothing, CType(o, Byte()))
        End Function
    End Class
End Namespace
