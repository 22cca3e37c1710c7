' Manages the payment-type book of withholdings: one text field TipoPago and a help over it.
' VerifyDefaults leaves the book's default rows to the data layer object held in m_TipoPagoDAL.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BusinessLayer
    ''' <summary>Withholding payment types (book Retencion_TipoPago, one text field TipoPago); its default rows are kept by CLS_TipoPago_DAL.</summary>
    Public Class CLS_TIpoPago_BAL
        Public Const BookName As String = DataLayer.CLS_TipoPago_DAL.BookName
        Public Const TemplateVersion As String = "1.0.0.0"
        Private m_TipoPagoDAL As New DataLayer.CLS_TipoPago_DAL

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return BuildBook(AssemblyName, BookName, "Tipos de pago de retención", TemplateVersion, {"TipoPago", "TEXTO", "Tipo de pago"})
        End Function

        Public Function GetOrCreateHelp() As Integer
            ' Unlike the Clave/Descripcion catalogues, this help is built over the single TipoPago
            ' field.
            Return MOD_RetencionBooks.GetOrCreateHelp(BookName, "AYUDA-TipoPago-Retencion", "", "TipoPago", "")
        End Function

        Public Sub VerifyDefaults()
            m_TipoPagoDAL.verifyDefaultRegisters()
        End Sub
    End Class
End Namespace
