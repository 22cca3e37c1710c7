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

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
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
    End Class
End Namespace
