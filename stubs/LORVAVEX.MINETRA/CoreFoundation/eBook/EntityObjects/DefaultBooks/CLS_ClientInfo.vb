' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_ClientInfo.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
    Public Class CLS_ClientInfo
        Public Property CveCtaContable As String = ""
        Public Property RFC As String = ""
        Public Property NombreComercial As String = ""
        Public Property RazonSocial As String = ""
        Public Property RegimenFiscalReceptor As String = ""
        Public Property CodigoPostal As String = ""
        Public Property Calle As String = ""
        Public Property Colonia As String = ""
        Public Property Estado As String = ""
        Public Property Localidad As String = ""
        Public Property Municipio As String = ""
        Public Property NoExterior As String = ""
        Public Property NoInterior As String = ""
        Public Property Pais As String = ""
        Public Property Referencia As String = ""
        Public Property Email As String = ""
        Public Property NumCtaPago As String = ""
        Public Property UsoCFDI As String = ""
        Public Property Id As Integer
        Public Property Clave As String = ""
        Public Property CoreBusinessId As Integer
        Public Property ExecutiveId As Integer
        Public Property EmpresaPadre As String = ""
        Public Property IdEstado As String = ""
        Public Property IsActive As Boolean
        Public Property MarketSegmentId As Integer
        Public Property RFCType As String = ""
        Public Property StatusId As Integer
        Public Property Web As String = ""
        Public Property Observaciones As String = ""
        Public Property DiasCredito As Decimal
        Public Property Telefono As String = ""
        Public Property Fax As String = ""
        Public Property IdPais As String = ""
        Public Property Telefono2 As String = ""
        Public Property ControlInterno As String = ""
        Public Property RefCliente As String = ""
        Public Property NumRegIdTrib As String = ""
        Public Property ResidenciaFiscal As String = ""
        Public Property DescDepartamento As String = ""
        Public Property Departamento As String = ""
        Public Property DescCtaContable As String = ""
        Public Property ClaveCliente As String = ""
        Public Property ClaveProveedor As String = ""
        Public Property cxpFormaPago As String = ""
        Public Property CtaDestSAT As String = ""
        Public Property BancoDestNalSAT As String = ""
        Public Property BancoDestExtranjeroSAT As String = ""
        Public Property ValidaCtaContable As String = ""
        Public Property Grupo As String = ""
        Public Property CveFlujoPagosClientes As String = ""
        Public Property CveFlujoPagosProv As String = ""
        Public Property ValInterna As String = ""
        Public Property CveEjecutivo As String = ""
    End Class
End Namespace
