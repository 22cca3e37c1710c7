Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer
    ''' <summary>
    ''' The tax factor of each product key (book TipoFactorProducto of CLS_TipoFactorProducto_DAL):
    ''' ClaveProdServ, TipoFactor and TipoImpuesto; see CLS_TipoFactorProducto_Info.
    ''' </summary>
    Public Class CLS_TipoFactorProducto_BAL
        Public Const TemplateVersion As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return BuildBook(AssemblyName, DataLayer.CLS_TipoFactorProducto_DAL.BookName, "Tipo Factor por Producto", TemplateVersion,
                {EntityObjects.CLS_TipoFactorProducto_Info.FieldNames.ClaveProdServ, "TEXTO", "Clave producto/servicio"},
                {EntityObjects.CLS_TipoFactorProducto_Info.FieldNames.TipoFactor, "TEXTO", "Tipo factor"},
                {EntityObjects.CLS_TipoFactorProducto_Info.FieldNames.TipoImpuesto, "TEXTO", "Tipo impuesto"})
        End Function
    End Class
End Namespace
