Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer
    ''' <summary>Impuestos retenidos de una retención, varios por retención (idRet).</summary>
    Public Class CLS_Retencion_ImpRetenidosBAL
        Public Const BookName As String = DataLayer.CLS_ImpRetenidos_DAL.BookName
        Public Const TemplateVersion As String = "1.0.0.0"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return BuildBook(AssemblyName, BookName, "Impuestos retenidos", TemplateVersion,
                {"idRet", "NUMERO", "Retención"}, {"BaseImp", "NUMERO", "Base del impuesto"}, {"Impuesto", "TEXTO", "Impuesto"}, {"montoRet", "NUMERO", "Monto retenido"}, {"TipoPagoRet", "TEXTO", "Tipo de pago"}, {"TipoPagoRetSAT", "TEXTO", "Tipo de pago (clave SAT)"})
        End Function

        ''' <summary>Links the catalogue helps to the fields that take their keys; False when a field or its help is missing.</summary>
        Public Function VerifyHelpInFields() As Boolean
            Dim ok As Boolean = True
            ok = SetFieldHelp(BookName, "Impuesto", (New CLS_TipoImpuesto_BAL).GetOrCreateHelp()) AndAlso ok
            ok = SetFieldHelp(BookName, "TipoPagoRet", (New CLS_TIpoPago_BAL).GetOrCreateHelp()) AndAlso ok
            Return ok
        End Function

        ''' <summary>
        ''' CFDI 4.0 (2022): the payment type is TipoPagoRetSAT, keyed on the SAT catalogue CFDITipoPagoRetenido,
        ''' so that catalogue's help goes on it; Impuesto keeps its help. False when a field or its help is missing.
        ''' </summary>
        Public Function VerifyHelpInFieldsv_2022() As Boolean
            Dim ok As Boolean = True
            ok = SetFieldHelp(BookName, "Impuesto", (New CLS_TipoImpuesto_BAL).GetOrCreateHelp()) AndAlso ok
            ok = SetFieldHelp(BookName, "TipoPagoRetSAT", MOD_RetencionBooks.GetOrCreateHelp("CFDITipoPagoRetenido", "AYUDA-CFDITipoPagoRetenido", "Descripcion")) AndAlso ok
            Return ok
        End Function
    End Class
End Namespace
