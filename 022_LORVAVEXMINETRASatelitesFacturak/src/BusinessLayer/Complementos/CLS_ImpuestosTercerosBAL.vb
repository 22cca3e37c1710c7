Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos

Namespace BusinessLayer.Complementos
    ''' <summary>
    ''' Business layer of the taxes of the "por cuenta de terceros" complement: one row per tax of a
    ''' third-party payment (IDPagoTercero), RetencionTraslado telling a withheld tax ("retencion")
    ''' from a transferred one ("traslado"), as CLS_PorCuentadeTercerosDAO reads them.
    ''' </summary>
    Public Class CLS_ImpuestosTercerosBAL
        Private Const _Version As String = "1.1.0.0"

        ''' <summary>The book of the taxes (CLS_PorCuentadeTercerosDAO.BookName2).</summary>
        Public Shared ReadOnly Property BookName As String
            Get
                Return CLS_PorCuentadeTercerosDAO.BookName2
            End Get
        End Property
        ''' <summary>The help of the tax kinds (retencion/traslado), filled by ImpuestosyTipos.</summary>
        Private Const _HelpDescription As String = "AYUDA-ImpuestosyTipos"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return GetComplementoBookStructure(AssemblyName, CLS_PorCuentadeTercerosDAO.BookName2, "Impuestos Por Cuenta de Terceros", _Version, New String(,) {
                {"RetencionTraslado", "TEXTO", "10", "E", ""}, {"Impuesto", "TEXTO", "10", "E", ""}, {"Tasa", "NUMERO", "10", "E", ""},
                {"Importe", "NUMERO", "10", "E", ""}, {"IDPagoTercero", "NUMERO", "10", "E", "1"}})
        End Function

        ''' <summary>
        ''' Gives the RetencionTraslado field of the book the tax-kind help. Nothing changes when the
        ''' book, the field or the help is missing.
        ''' </summary>
        Public Sub VerifyHelpInFieldTipo()
            Dim _Book As CLS_BookInfo = (New CLS_Book).GetBook(CLS_PorCuentadeTercerosDAO.BookName2)
            If _Book Is Nothing Then Return
            Dim _HelpId As Integer = (New CLS_HELP).GetHelpId(_HelpDescription)
            If _HelpId <= 0 Then Return
            Dim _Fields As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.FieldName = "RetencionTraslado", .SectionType = "E"c, .TemplateId = _Book.TemplateId})
            If _Fields Is Nothing OrElse _Fields.Count = 0 Then Return
            _Fields(0).HelpId = _HelpId
            _Fields(0).Save()
        End Sub
    End Class
End Namespace
