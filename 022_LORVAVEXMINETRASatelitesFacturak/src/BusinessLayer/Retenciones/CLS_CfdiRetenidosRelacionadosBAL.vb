Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer
    ''' <summary>The CFDIs related to a withholding (retenciones) document, one row per UUID; see CLS_CfdiRetenidosRelacionadosInfo.</summary>
    Public Class CLS_CfdiRetenidosRelacionadosBAL
        Public Const BookName As String = "CfdiRetenidosRelacionados"
        Public Const TemplateVersion As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return BuildBook(AssemblyName, BookName, "CFDI relacionados de retenciones", TemplateVersion,
                {EntityObjects.CLS_CfdiRetenidosRelacionadosInfo.Fieldname.OperacionId, "NUMERO", "Retención"},
                {EntityObjects.CLS_CfdiRetenidosRelacionadosInfo.Fieldname.OperacionBookId, "NUMERO", "Book de la retención"},
                {EntityObjects.CLS_CfdiRetenidosRelacionadosInfo.Fieldname.TipoRelacion, "TEXTO", "Tipo de relación"},
                {EntityObjects.CLS_CfdiRetenidosRelacionadosInfo.Fieldname.UUID, "TEXTO", "UUID"})
        End Function
    End Class
End Namespace
