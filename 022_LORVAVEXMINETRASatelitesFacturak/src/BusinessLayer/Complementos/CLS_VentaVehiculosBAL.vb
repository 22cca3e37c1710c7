Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Namespace BusinessLayer.Complementos
''' <summary>
''' The venta de vehiculos complement of an operation (OperacionId, OperacionBookId), one document
''' per operation; see CLS_VentaVehiculosInfo.
''' </summary>
Public Class CLS_VentaVehiculosBAL
    Public Const TemplateVersion As String = "1.0.0.0"
    Public _BookName As String = "VentaVehiculos"

    ''' <summary>The complement of an operation of the given book, Nothing when it has none.</summary>
    Public Function GetComplementoByOperationId(OperationBookId As Integer, OperationId As Integer) As CLS_VentaVehiculosInfo
        Dim ds As New CLS_BookDataset(_BookName, String.Format("{0} = {1} and {2} = {3}", CLS_VentaVehiculosInfo.Fields.OperacionId, OperationId,
                                                               CLS_VentaVehiculosInfo.Fields.OperacionBookId, OperationBookId))
        If ds.HeaderTable Is Nothing OrElse ds.HeaderTable.Rows.Count = 0 Then Return Nothing
        Dim row As DataRow = ds.HeaderTable.Rows(0)
        Dim info As New CLS_VentaVehiculosInfo
        With info
            .Id = CInt(row(CLS_VentaVehiculosInfo.Fields.ID))
            If Not IsDBNull(row(CLS_VentaVehiculosInfo.Fields.Version)) Then .Version = row(CLS_VentaVehiculosInfo.Fields.Version).ToString
            If Not IsDBNull(row(CLS_VentaVehiculosInfo.Fields.ClaveVehicular)) Then .ClaveVehicular = row(CLS_VentaVehiculosInfo.Fields.ClaveVehicular).ToString
            If Not IsDBNull(row(CLS_VentaVehiculosInfo.Fields.NIV)) Then .NIV = row(CLS_VentaVehiculosInfo.Fields.NIV).ToString
            .OperacionId = OperationId
            .OperacionBookId = OperationBookId
            If Not IsDBNull(row(CLS_VentaVehiculosInfo.Fields.OperacionGenericId)) Then .OperacionGenericId = CInt(row(CLS_VentaVehiculosInfo.Fields.OperacionGenericId))
            If Not IsDBNull(row(CLS_VentaVehiculosInfo.Fields.AduanaNumero)) Then .AduanaNumero = row(CLS_VentaVehiculosInfo.Fields.AduanaNumero).ToString
            If Not IsDBNull(row(CLS_VentaVehiculosInfo.Fields.AduanaFecha)) Then .AduanaFecha = CDate(row(CLS_VentaVehiculosInfo.Fields.AduanaFecha))
            If Not IsDBNull(row(CLS_VentaVehiculosInfo.Fields.Aduana)) Then .Aduana = row(CLS_VentaVehiculosInfo.Fields.Aduana).ToString
        End With
        Return info
    End Function

    Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        Return MOD_RetencionBooks.BuildBook(AssemblyName, _BookName, "Complemento Venta de Vehículos", TemplateVersion,
            {CLS_VentaVehiculosInfo.Fields.OperacionId, "NUMERO", "Operación"}, {CLS_VentaVehiculosInfo.Fields.OperacionBookId, "NUMERO", "Book de la operación"},
            {CLS_VentaVehiculosInfo.Fields.OperacionGenericId, "NUMERO", "Operación genérica"}, {CLS_VentaVehiculosInfo.Fields.Version, "TEXTO", "Versión"},
            {CLS_VentaVehiculosInfo.Fields.ClaveVehicular, "TEXTO", "Clave vehicular"}, {CLS_VentaVehiculosInfo.Fields.NIV, "TEXTO", "NIV"},
            {CLS_VentaVehiculosInfo.Fields.AduanaNumero, "TEXTO", "Número de pedimento"}, {CLS_VentaVehiculosInfo.Fields.AduanaFecha, "FECHA", "Fecha del pedimento"},
            {CLS_VentaVehiculosInfo.Fields.Aduana, "TEXTO", "Aduana"})
    End Function
End Class
End Namespace
