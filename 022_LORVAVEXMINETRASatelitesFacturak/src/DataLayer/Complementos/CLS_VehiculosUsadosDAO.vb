' Stores and reads the used-vehicle complement of an operation in the VehiculosUsados book. Insert
' and Update send the field list from Values to the framework's book functions, and Insert writes
' the new id back into the object. Both lookups go through GetFirst, which resolves the header
' table, runs a filtered query and maps the first row back into a CLS_VehiculoUsadoInfo, turning
' nulls into defaults.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Namespace DataLayer.Complementos
    ''' <summary>
    ''' Data layer of the used-vehicle complement (the book CLS_VehiculosUsadosBAL lays out): one row per
    ''' operation, found by the operation or by the generic-interface operation it came from.
    ''' </summary>
    Public Class CLS_VehiculosUsadosDAO
        Inherits CLS_BaseDataObject

        ''' <summary>
        ''' Shared, so every instance uses the same book, and GetFirst resolves its header table
        ''' from it.
        ''' </summary>
        Public Shared ReadOnly Property BookName As String = "VehiculosUsados"

        ''' <summary>
        ''' The two amounts and Valor are typed Numero, the three operation ids INT, and AduanaFecha
        ''' DATETIME; the rest use the constructor's default type. NumeroMotor is saved to NoMotor
        ''' and NumeroSerie to NoSerie. Id is omitted: Insert receives it, and Update passes it
        ''' apart.
        ''' </summary>
        Private Function Values(Info As CLS_VehiculoUsadoInfo) As List(Of CLS_FieldValues)
            With Info
                Return New List(Of CLS_FieldValues) From {
                    New CLS_FieldValues(CLS_VehiculoUsadoInfo.Fields.Version, .Version),
                    New CLS_FieldValues(CLS_VehiculoUsadoInfo.Fields.MontoAdquisicion, .MontoAdquisicion, eBOOK.DataLayer.ModEnums.FieldType.Numero),
                    New CLS_FieldValues(CLS_VehiculoUsadoInfo.Fields.MontoEnajenacion, .MontoEnajenacion, eBOOK.DataLayer.ModEnums.FieldType.Numero),
                    New CLS_FieldValues(CLS_VehiculoUsadoInfo.Fields.ClaveVehicular, .ClaveVehicular),
                    New CLS_FieldValues(CLS_VehiculoUsadoInfo.Fields.Marca, .Marca),
                    New CLS_FieldValues(CLS_VehiculoUsadoInfo.Fields.Tipo, .Tipo),
                    New CLS_FieldValues(CLS_VehiculoUsadoInfo.Fields.Modelo, .Modelo),
                    New CLS_FieldValues(CLS_VehiculoUsadoInfo.Fields.NoMotor, .NumeroMotor),
                    New CLS_FieldValues(CLS_VehiculoUsadoInfo.Fields.NoSerie, .NumeroSerie),
                    New CLS_FieldValues(CLS_VehiculoUsadoInfo.Fields.NIV, .NIV),
                    New CLS_FieldValues(CLS_VehiculoUsadoInfo.Fields.Valor, .Valor, eBOOK.DataLayer.ModEnums.FieldType.Numero),
                    New CLS_FieldValues(CLS_VehiculoUsadoInfo.Fields.OperacionId, .OperacionId, eBOOK.DataLayer.ModEnums.FieldType.INT),
                    New CLS_FieldValues(CLS_VehiculoUsadoInfo.Fields.OperacionBookId, .OperacionBookId, eBOOK.DataLayer.ModEnums.FieldType.INT),
                    New CLS_FieldValues(CLS_VehiculoUsadoInfo.Fields.OperacionGenericId, .OperacionGenericId, eBOOK.DataLayer.ModEnums.FieldType.INT),
                    New CLS_FieldValues(CLS_VehiculoUsadoInfo.Fields.AduanaNumero, .AduanaNumero),
                    New CLS_FieldValues(CLS_VehiculoUsadoInfo.Fields.AduanaFecha, .AduanaFecha, eBOOK.DataLayer.ModEnums.FieldType.DATETIME),
                    New CLS_FieldValues(CLS_VehiculoUsadoInfo.Fields.Aduana, .Aduana)}
            End With
        End Function

        Public Function Insert(Info As CLS_VehiculoUsadoInfo) As Integer
            ' Storing the returned id lets the caller pass the same object to Update later.
            Info.Id = eBOOK.DataLayer.Functions.InsertinBook(BookName, Values(Info), Nothing, Me.ConnectionString)
            Return Info.Id
        End Function

        Public Function Update(Info As CLS_VehiculoUsadoInfo) As Integer
            Return eBOOK.DataLayer.Functions.UpdateinBook(BookName, Values(Info), Nothing, Info.Id, Me.ConnectionString)
        End Function

        Public Function GetComplementoByOperationId(OperationBookId As Integer, OperationId As Integer) As CLS_VehiculoUsadoInfo
            ' Both the operation id and its book id must match.
            Return GetFirst("OperacionId = @Id AND OperacionBookId = @BookId", {"@Id", "@BookId"}, {OperationId, OperationBookId})
        End Function

        Public Function GetComplementoByGenericId(GenericOperationId As Integer) As CLS_VehiculoUsadoInfo
            ' Looks up by the generic-interface operation id alone.
            Return GetFirst("OperacionGenericId = @Id", {"@Id"}, {GenericOperationId})
        End Function

        ''' <summary>
        ''' Condition is spliced into the WHERE text, so only the two callers' fixed condition
        ''' strings reach it, with their values passed as parameters.
        ''' </summary>
        Private Function GetFirst(Condition As String, Names As String(), Args As Object()) As CLS_VehiculoUsadoInfo
            Dim TableName As String = New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName(BookName)
            ' A book without a header table gives Nothing instead of a query error.
            If String.IsNullOrEmpty(TableName) Then Return Nothing
            ' Ordering by NUM_DOC means that when several rows with NUM_DOC > 0 match, the one
            ' with the lowest NUM_DOC is used.
            Dim dt As DataTable = ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE NUM_DOC > 0 AND {1} ORDER BY NUM_DOC", TableName, Condition), Names, Args)
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
            Dim R As DataRow = dt.Rows(0)
            ' V turns DBNull into Nothing, so the If(value, default) calls below can supply
            ' defaults.
            Dim V = Function(c As String) If(IsDBNull(R(c)), Nothing, R(c))
            ' Null numbers come back as 0, null texts as Nothing, and a null AduanaFecha as the
            ' current time from Now. For a row with Valor NULL and OperacionId 7, the result has
            ' Valor 0 and OperacionId 7. Id is read without the null check.
            Return New CLS_VehiculoUsadoInfo With {
                .Id = CInt(R(CLS_VehiculoUsadoInfo.Fields.ID)), .Version = CStr(V(CLS_VehiculoUsadoInfo.Fields.Version)),
                .MontoAdquisicion = CDec(If(V(CLS_VehiculoUsadoInfo.Fields.MontoAdquisicion), 0D)), .MontoEnajenacion = CDec(If(V(CLS_VehiculoUsadoInfo.Fields.MontoEnajenacion), 0D)),
                .ClaveVehicular = CStr(V(CLS_VehiculoUsadoInfo.Fields.ClaveVehicular)), .Marca = CStr(V(CLS_VehiculoUsadoInfo.Fields.Marca)),
                .Tipo = CStr(V(CLS_VehiculoUsadoInfo.Fields.Tipo)), .Modelo = CStr(V(CLS_VehiculoUsadoInfo.Fields.Modelo)),
                .NumeroMotor = CStr(V(CLS_VehiculoUsadoInfo.Fields.NoMotor)), .NumeroSerie = CStr(V(CLS_VehiculoUsadoInfo.Fields.NoSerie)),
                .NIV = CStr(V(CLS_VehiculoUsadoInfo.Fields.NIV)), .Valor = CDec(If(V(CLS_VehiculoUsadoInfo.Fields.Valor), 0D)),
                .OperacionId = CInt(If(V(CLS_VehiculoUsadoInfo.Fields.OperacionId), 0)), .OperacionBookId = CInt(If(V(CLS_VehiculoUsadoInfo.Fields.OperacionBookId), 0)),
                .OperacionGenericId = CInt(If(V(CLS_VehiculoUsadoInfo.Fields.OperacionGenericId), 0)), .AduanaNumero = CStr(V(CLS_VehiculoUsadoInfo.Fields.AduanaNumero)),
                .AduanaFecha = CDate(If(V(CLS_VehiculoUsadoInfo.Fields.AduanaFecha), Now)), .Aduana = CStr(V(CLS_VehiculoUsadoInfo.Fields.Aduana))}
        End Function
    End Class
End Namespace
