' Lists, inserts, updates and deletes users' grouping rows in the eFact_UsuarioAgrupacion book.
' Reads and deletes run SQL against the header table resolved from the book name. Insert and
' Update go through the framework's InsertinBook and UpdateinBook with the field list that Values
' builds.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace DataLayer
    ''' <summary>
    ''' Data access of the users' groupings (book eFact_UsuarioAgrupacion): one row per user and
    ''' group of projects the user may work with.
    ''' </summary>
    Public Class CLS_UsuarioAgrupacion_DAL
        Inherits CLS_BaseDataObject

        Public Const BookName As String = "eFact_UsuarioAgrupacion"

        Private ReadOnly Property HeaderTableName As String
            Get
                ' Resolved on every access, so each query uses the table name the framework
                ' returns at that moment.
                Return Functions.GetHeaderTableName(BookName, ConnectionString)
            End Get
        End Property

        ''' <summary>
        ''' Every user's grouping rows.
        ''' </summary>
        Public Function GetEntityObjects() As List(Of CLS_UsuarioAgrupacion_Info)
            Dim Sql As String = String.Format("select {1}, {2}, {3}, {4} from {0} where NUM_DOC > 0", HeaderTableName, CLS_UsuarioAgrupacion_Info.FieldName.Id,
                                              CLS_UsuarioAgrupacion_Info.FieldName.IdUsuario, CLS_UsuarioAgrupacion_Info.FieldName.IdAgrupacion, CLS_UsuarioAgrupacion_Info.FieldName.NombreAgrupacion)
            Dim Result As New List(Of CLS_UsuarioAgrupacion_Info)
            ' Only rows with NUM_DOC > 0 are read, one CLS_UsuarioAgrupacion_Info per row.
            For Each Row As DataRow In ExecuteDatatable(Sql, Nothing, Nothing).Rows
                ' Id is converted directly. A null IdUsuario or NombreAgrupacion becomes "", and a
                ' null IdAgrupacion becomes 0.
                Result.Add(New CLS_UsuarioAgrupacion_Info With {
                    .Id = CInt(Row(CLS_UsuarioAgrupacion_Info.FieldName.Id)),
                    .IdUsuario = If(IsDBNull(Row(CLS_UsuarioAgrupacion_Info.FieldName.IdUsuario)), "", Row(CLS_UsuarioAgrupacion_Info.FieldName.IdUsuario).ToString()),
                    .IdAgrupacion = If(IsDBNull(Row(CLS_UsuarioAgrupacion_Info.FieldName.IdAgrupacion)), 0, CInt(Row(CLS_UsuarioAgrupacion_Info.FieldName.IdAgrupacion))),
                    .NombreAgrupacion = If(IsDBNull(Row(CLS_UsuarioAgrupacion_Info.FieldName.NombreAgrupacion)), "", Row(CLS_UsuarioAgrupacion_Info.FieldName.NombreAgrupacion).ToString())})
            Next
            Return Result
        End Function

        ''' <summary>
        ''' Id is left out: Insert receives it from InsertinBook, and Update passes it separately to
        ''' find the row.
        ''' </summary>
        Private Shared Function Values(ByVal Info As CLS_UsuarioAgrupacion_Info) As List(Of CLS_FieldValues)
            Return New List(Of CLS_FieldValues) From {
                New CLS_FieldValues(CLS_UsuarioAgrupacion_Info.FieldName.IdUsuario, Info.IdUsuario, ModEnums.FieldType.eType_String),
                New CLS_FieldValues(CLS_UsuarioAgrupacion_Info.FieldName.IdAgrupacion, Info.IdAgrupacion, ModEnums.FieldType.eType_Integer),
                New CLS_FieldValues(CLS_UsuarioAgrupacion_Info.FieldName.NombreAgrupacion, Info.NombreAgrupacion, ModEnums.FieldType.eType_String)}
        End Function

        Public Function Insert(ByVal Info As CLS_UsuarioAgrupacion_Info) As Integer
            ' The new id is written back into Info, so the same object can be passed to Update
            ' afterwards.
            Info.Id = Functions.InsertinBook(BookName, Values(Info), Nothing, ConnectionString)
            Return Info.Id
        End Function

        Public Function Update(ByVal Info As CLS_UsuarioAgrupacion_Info) As Integer
            Return Functions.UpdateinBook(BookName, Values(Info), Nothing, Info.Id, ConnectionString)
        End Function

        ''' <summary>
        ''' Deletes the user's grouping rows (only the given group's when IdAgrupacion is set).
        ''' </summary>
        Public Function Delete(ByVal Info As CLS_UsuarioAgrupacion_Info) As Integer
            Dim Sql As String = String.Format("delete from {0} where NUM_DOC > 0 and {1} = @IdUsuario", HeaderTableName, CLS_UsuarioAgrupacion_Info.FieldName.IdUsuario)
            ' An IdAgrupacion of 0 or less deletes every row with NUM_DOC > 0 for the user. A
            ' positive one, for example 3, deletes only that user's rows of group 3.
            If Info.IdAgrupacion > 0 Then
                Return ExecuteNonQuery(Sql & String.Format(" and {0} = @IdAgrupacion", CLS_UsuarioAgrupacion_Info.FieldName.IdAgrupacion), {"@IdUsuario", "@IdAgrupacion"}, {CObj(Info.IdUsuario), CObj(Info.IdAgrupacion)})
            End If
            Return ExecuteNonQuery(Sql, {"@IdUsuario"}, {CObj(Info.IdUsuario)})
        End Function
    End Class
End Namespace
