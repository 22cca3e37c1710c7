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
