Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace DataLayer
    ''' <summary>
    ''' Reads the TipoFactorProducto catalogue: the IVA/IEPS factor type each ClaveProdServ carries.
    ''' </summary>
    Public Class CLS_TipoFactorProducto_DAL
        Inherits CLS_BaseDataObject

        Public Const BookName As String = "TipoFactorProducto"

        ''' <summary>ClaveProdServ, TipoImpuesto and TipoFactor of every live row of the catalogue.</summary>
        Public Function ValidClavProdAndTipFactor() As DataTable
            Dim table As String = New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
            Return ExecuteDatatable($"select {EntityObjects.CLS_TipoFactorProducto_Info.FieldNames.ClaveProdServ}, {EntityObjects.CLS_TipoFactorProducto_Info.FieldNames.TipoImpuesto}, {EntityObjects.CLS_TipoFactorProducto_Info.FieldNames.TipoFactor} from {table} where NUM_DOC > 0", Nothing, Nothing)
        End Function
    End Class
End Namespace
