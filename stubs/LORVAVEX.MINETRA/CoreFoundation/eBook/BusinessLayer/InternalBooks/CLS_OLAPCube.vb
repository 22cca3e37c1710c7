' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_OLAPCube: the OLAP
' cubes, kept as rows of dbOLAPCube (their layouts are attachments of ProgramSec "OlapCubeLayout").
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
    Public Class CLS_OLAPCube
        Private Const TableName As String = "dbOLAPCube"
        Public Property ConnectionString As String = ""

        ''' <summary>The cubes with the filter's Name (all when it is empty).</summary>
        Public Function FindBy(filter As CLS_OLAPCubeInfo) As List(Of CLS_OLAPCubeInfo)
            Ensure(TableName, GetType(CLS_OLAPCubeInfo), "Id int not null primary key", ConnectionString)
            If String.IsNullOrEmpty(filter?.Name) Then Return Load(Of CLS_OLAPCubeInfo)(TableName, "1 = 1", ConnectionString)
            Return Load(Of CLS_OLAPCubeInfo)(TableName, "Name = @p0", ConnectionString, filter.Name)
        End Function

        ''' <summary>The id of the cube of this name, 0 when there is none.</summary>
        Public Function GetId(name As String) As Integer
            Dim c = FindBy(New CLS_OLAPCubeInfo With {.Name = name}).FirstOrDefault()
            Return If(c Is Nothing, 0, c.Id)
        End Function

        ''' <summary>Stores the cube (new when its Id is 0); returns its id.</summary>
        Public Function Save(info As CLS_OLAPCubeInfo) As Integer
            Return EntityRows.Save(TableName, info, ConnectionString)
        End Function
    End Class
End Namespace
