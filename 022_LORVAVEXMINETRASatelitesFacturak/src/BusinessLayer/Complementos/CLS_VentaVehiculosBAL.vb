' Lays out the vehicle-sale complement book through GetComplementoBookStructure and reads one
' complement back per operation. The three operation links (OperacionId, OperacionBookId,
' OperacionGenericId) are hidden numeric fields. GetComplementoByOperationId finds a record by the
' first two links, filtering the book's header table through CLS_BookDataset and copying the first
' match into a CLS_VentaVehiculosInfo.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Namespace BusinessLayer.Complementos
    ''' <summary>
    ''' Business layer of the vehicle sale complement (VentaVehiculos 1.1): the vehicle key, NIV and
    ''' customs data of a concept, linked to its operation.
    ''' </summary>
    Public Class CLS_VentaVehiculosBAL
        Public Const BookName As String = "VentaVehiculos"
        Private Const _Version As String = "1.1.0.0"
        ''' <summary>The book's name, as the edit forms read it from an instance.</summary>
        Public ReadOnly _BookName As String = BookName

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            ' Numeric fields take letters in their order, so OperacionId, OperacionBookId and
            ' OperacionGenericId get A, B and C.
            Return GetComplementoBookStructure(AssemblyName, BookName, "Complemento Venta de Vehículos", _Version, New String(,) {
                {CLS_VentaVehiculosInfo.Fields.Version, "TEXTO", "10", "E", "1"},
                {CLS_VentaVehiculosInfo.Fields.ClaveVehicular, "TEXTO", "50", "E", ""},
                {CLS_VentaVehiculosInfo.Fields.NIV, "TEXTO", "17", "E", ""},
                {CLS_VentaVehiculosInfo.Fields.AduanaNumero, "TEXTO", "21", "E", ""},
                {CLS_VentaVehiculosInfo.Fields.AduanaFecha, "FECHA", "10", "E", ""},
                {CLS_VentaVehiculosInfo.Fields.Aduana, "TEXTO", "100", "E", ""},
                {CLS_VentaVehiculosInfo.Fields.OperacionId, "NUMERO", "10", "E", "1"},
                {CLS_VentaVehiculosInfo.Fields.OperacionBookId, "NUMERO", "10", "E", "1"},
                {CLS_VentaVehiculosInfo.Fields.OperacionGenericId, "NUMERO", "10", "E", "1"}})
        End Function

        ''' <summary>
        ''' The vehicle sale complement of the operation (its book and id), Nothing when it has none.
        ''' </summary>
        Public Function GetComplementoByOperationId(ByVal OperationBookId As Integer, ByVal OperationId As Integer) As CLS_VentaVehiculosInfo
            ' The filter is built from the raw integers: book 12 and operation 345 give
            ' "OperacionBookId's field = 12 and OperacionId's field = 345".
            Dim Book As New CLS_BookDataset(BookName, String.Format("{0} = {1} and {2} = {3}", CLS_VentaVehiculosInfo.Fields.OperacionBookId, OperationBookId, CLS_VentaVehiculosInfo.Fields.OperacionId, OperationId))
            If Book.HeaderTable Is Nothing OrElse Book.HeaderTable.Rows.Count = 0 Then Return Nothing
            ' When several rows match, only the first one is used.
            Dim Row As DataRow = Book.HeaderTable.Rows(0)
            ' Text columns that hold DBNull become an empty string instead of reaching ToString.
            Dim Text = Function(Field As String) If(IsDBNull(Row(Field)), String.Empty, Row(Field).ToString())
            Dim Info As New CLS_VentaVehiculosInfo
            With Info
                ' The ID column is converted with no DBNull check.
                .Id = CInt(Row(CLS_VentaVehiculosInfo.Fields.ID))
                .Version = Text(CLS_VentaVehiculosInfo.Fields.Version)
                .ClaveVehicular = Text(CLS_VentaVehiculosInfo.Fields.ClaveVehicular)
                .NIV = Text(CLS_VentaVehiculosInfo.Fields.NIV)
                .AduanaNumero = Text(CLS_VentaVehiculosInfo.Fields.AduanaNumero)
                ' A null date leaves AduanaFecha at its default value.
                If Not IsDBNull(Row(CLS_VentaVehiculosInfo.Fields.AduanaFecha)) Then .AduanaFecha = CDate(Row(CLS_VentaVehiculosInfo.Fields.AduanaFecha))
                .Aduana = Text(CLS_VentaVehiculosInfo.Fields.Aduana)
                ' Both links come from the arguments, which the filter has already matched, not
                ' from the row.
                .OperacionId = OperationId
                .OperacionBookId = OperationBookId
                ' A null generic id leaves OperacionGenericId at its default value.
                If Not IsDBNull(Row(CLS_VentaVehiculosInfo.Fields.OperacionGenericId)) Then .OperacionGenericId = CInt(Row(CLS_VentaVehiculosInfo.Fields.OperacionGenericId))
            End With
            Return Info
        End Function
    End Class
End Namespace
