' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_PolizaInfo.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
    Public Class CLS_PolizaInfo
        Public Property Credito As Decimal
        Public Property Cargo As Decimal
        Public Property CveBusqueda1 As String = ""
        Public Property CveBusqueda2 As String = ""
        Public Property ReferenciaMovto As String = ""
        Public Property FechaPoliza As Date
        Public Property CveCtaContable As String = ""
        Public Property CveDepartamento As String = ""
        Public Property ReferPoliza As String = ""
        Public Property NumReferencia As String = ""
        Public Property DescripCuenta As String = ""
        Public Property Estatus As Boolean
        Public Property EstatusDet As Boolean
        Public Property FechaMovto As Date
        Public Property FolioPoliza As String = ""
        Public Property NumPoliza As Integer
        Public Property IdCapturaContable As String = ""
        Public Property NumMovimiento As Integer
        Public Property MesProceso As Integer
        Public Property AnioProceso As Integer
        Public Property SerieReferencia As String = ""
        Public Property FechaDocumento As Date
        Public Property UUIDxml As String = ""
        Public Property Paridad As Decimal
        Public Property CopaConceptoServicio As String = ""
        Public Property Moneda As String = ""
        Public Property TipoMovimiento As String = ""
        Public Property MontoXML As Decimal
        Public Property RFCxml As String = ""
        Public Property versPoliza As String = ""
        Public Property IdZalrevik As String = ""
    End Class
End Namespace
