' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Sinf.CLS_GeneralConfigInfo: the
' accounting module's (SINF) general configuration, the document of the book eConfigGral: the accounts the invoice entries use.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Sinf
    Public Class CLS_GeneralConfigInfo
        Public Property Id As Integer
        Public Property CveCtaIva16 As String = ""
        Public Property CveCtaIva11 As String = ""
        Public Property CveCtaDescuento As String = ""
        Public Property CveCtaRetencionlocal As String = ""
        Public Property CveCtaISH As String = ""
        Public Property CveCtaISR As String = ""
        Public Property CveCtaIvaRetenido As String = ""
        Public Property CveCtaPropinaFront As String = ""
        Public Property CveCtaAjuste As String = ""
        Public Property CveCtaImpDerecho As String = ""
        ''' <summary>"S": dollar invoices are posted in pesos with a complementary entry.</summary>
        Public Property FacturasAPolizasDolaresAsientoComplementaria As String = ""
        ''' <summary>"S": the invoice entries also post the memo accounts (CtaClienteOrden, CtaDevengarOrden).</summary>
        Public Property CxCContabilizaCtasOrden As String = ""
        Public Property CtaClienteOrden As String = ""
        Public Property CtaDevengarOrden As String = ""
        ''' <summary>The mayor accounts new clients' and products' accounts open under.</summary>
        Public Property CveCtaMayorClientes As String = ""
        Public Property CveCtaMayorProdcts As String = ""
        ''' <summary>The exchange gain and loss accounts of foreign-currency payments.</summary>
        Public Property CveCtaUtilidadUSD As String = ""
        Public Property CveCtaPerdidaUSD As String = ""
    End Class
End Namespace
