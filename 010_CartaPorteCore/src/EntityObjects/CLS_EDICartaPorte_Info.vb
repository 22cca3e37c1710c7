' Holds one carta porte EDI record as plain properties: document key, version and UUID, guide
' identification data, the RFC and numeric ID of the sender, contracting party and payer,
' international transit fields, and the raw XML text. The nested FieldName class pairs each
' property with a string constant, so code that reads or writes the record by name can use the
' constant rather than a literal. There is no logic or validation here: until set, strings are
' Nothing, integers are 0 and the weight is 0D.
Namespace EntityObjects
    Public Class CLS_EDICartaPorte_Info

        ''' <summary>
        ''' Its name constant is NUM_DOC, not Id, so lookups by name must go through FieldName.Id
        ''' rather than the property name.
        ''' </summary>
        Public Property Id As Integer
        Public Property CartaPorteId As String
        Public Property Version As String
        Public Property IdentificadorUUID As String
        Public Property S_NumeroGuiaIdentificacion As String
        Public Property S_DescripcionGuiaIdentificacion As String
        ''' <summary>
        ''' As a non-nullable Decimal this defaults to 0D, so an unset weight cannot be told apart
        ''' from a real weight of zero.
        ''' </summary>
        Public Property S_PesoGuiaIdentificacion As Decimal
        Public Property Instruccion As String
        Public Property S_RFCRemitente As String
        Public Property RFCContratante As String
        Public Property RFCPagador As String
        ''' <summary>
        ''' These numeric IDs sit beside the RFC strings above; each is 0 when never assigned.
        ''' </summary>
        Public Property IDRemitente As Integer
        Public Property IDContratante As Integer
        Public Property IDPagador As Integer
        Public Property SecuenciaEntradaOSalidaDelPais As String
        Public Property S_NombreRemitente As String
        Public Property S_NumRegIdTrib As String
        Public Property S_ResidenciaFiscal As String
        Public Property S_TranspInternacional As String
        Public Property S_EntradaMercancia As String
        Public Property S_SalidaMercancia As String
        Public Property S_ViaEntrada As String
        Public Property S_ViaSalida As String
        Public Property S_PaisOrigen As String
        Public Property S_PaisDestino As String
        ''' <summary>
        ''' The XML is held as one String, with no parsing or schema check in this class.
        ''' </summary>
        Public Property EDICPXML As String
        Public Property S_IdCCP As String

        ''' <summary>
        ''' Every member is a Const, so it is a compile-time string referenced as
        ''' CLS_EDICartaPorte_Info.FieldName.X without creating an instance.
        ''' </summary>
        Public Class FieldName
            Public Const Id As String = "NUM_DOC"
            Public Const Version As String = "Version"
            Public Const IdentificadorUUID As String = "IdentificadorUUID"
            Public Const S_NumeroGuiaIdentificacion As String = "S_NumeroGuiaIdentificacion"
            Public Const S_DescripcionGuiaIdentificacion As String = "S_DescripcionGuiaIdentificacion"
            Public Const S_PesoGuiaIdentificacion As String = "S_PesoGuiaIdentificacion"
            Public Const Instruccion As String = "Instruccion"
            Public Const S_RFCRemitente As String = "S_RFCRemitente"
            Public Const RFCContratante As String = "RFCContratante"
            Public Const RFCPagador As String = "RFCPagador"
            Public Const IDRemitente As String = "IDRemitente"
            Public Const IDContratante As String = "IDContratante"
            Public Const IDPagador As String = "IDPagador"
            Public Const SecuenciaEntradaOSalidaDelPais As String = "SecuenciaEntraOSalidaDelPais"
            ''' <summary>
            ''' Several constants leave out the S_ prefix that their property carries
            ''' (NombreRemitente, ViaEntrada, ViaSalida, PaisOrigen, PaisDestino), while others keep
            ''' it, so the name text must always come from the constant.
            ''' </summary>
            Public Const S_NombreRemitente As String = "NombreRemitente"
            Public Const S_NumRegIdTrib As String = "S_NumRegIdTrib"
            Public Const S_ResidenciaFiscal As String = "S_ResidenciaFiscal"
            Public Const S_TranspInternacional As String = "S_TranspInternacional"
            Public Const S_EntradaMercancia As String = "S_EntradaMercancia"
            Public Const S_SalidaMercancia As String = "S_SalidaMercancia"
            Public Const S_ViaEntrada As String = "ViaEntrada"
            Public Const S_ViaSalida As String = "ViaSalida"
            Public Const S_PaisOrigen As String = "PaisOrigen"
            Public Const S_PaisDestino As String = "PaisDestino"
            ''' <summary>
            ''' Declared after the others rather than in property order; the position has no effect,
            ''' and the text uses CartaPorteID casing, not CartaPorteId.
            ''' </summary>
            Public Const CartaPorteId As String = "CartaPorteID"
            Public Const EDICPXML As String = "EDICPXML"
            Public Const S_IdCCP As String = "S_IdCCP"
        End Class

    End Class

End Namespace
