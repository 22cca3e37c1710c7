' Carries the maritime transport details of a vehicle unit, all as attributes of a single element
' with no nested parts. String attributes are omitted when Nothing. Four numeric members,
' S_AnioEmbarcacion, S_Eslora, S_Manga and S_Calado, are optional through paired Specified flags
' that the serializer reads when writing and sets when reading. S_UnidadesDeArqBruto and
' S_TipoCarga have no such flag and, being value types, are written on every serialization using
' whatever their fields hold, defaults included.
Imports System.Xml.Serialization

<Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.7.3081.0")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTransporteMaritimo
    Private s_ParteTransporteField As String

    Private s_PermSCTField As String

    Private s_NumPermisoSCTField As String

    Private s_TipoEmbarcacionField As String

    Private s_MatriculaField As String

    Private s_NumeroOMIField As String

    Private s_AnioEmbarcacionField As Integer

    ''' <summary>
    ''' Starts False, like the other three Specified fields, so a fresh object writes none of the
    ''' optional numeric attributes until callers set the flags.
    ''' </summary>
    Private s_AnioEmbarcacionFieldSpecified As Boolean

    Private s_NombreEmbarcField As String

    Private s_NacionalidadEmbarcField As Cat_Pais

    ''' <summary>
    ''' Decimal defaults to 0, so an unassigned S_UnidadesDeArqBruto is written as "0" rather than
    ''' omitted.
    ''' </summary>
    Private s_UnidadesDeArqBrutoField As Decimal

    ''' <summary>
    ''' The field defaults to CGS, the first Cat_ClaveTipoCarga member, so an object whose
    ''' S_TipoCarga is never assigned still serializes S_TipoCarga="CGS".
    ''' </summary>
    Private s_TipoCargaField As Cat_ClaveTipoCarga

    Private s_NumCertITCField As String

    Private s_EsloraField As Decimal

    Private s_EsloraFieldSpecified As Boolean

    Private s_MangaField As Decimal

    Private s_MangaFieldSpecified As Boolean

    Private s_CaladoField As Decimal

    Private s_CaladoFieldSpecified As Boolean

    Private s_LineaNavieraField As String

    Private s_NombreAgenteNavieroField As String

    Private s_NumAutorizacionNavieroField As String

    Private s_NumViajeField As String

    Private s_NumConocEmbarcField As String

    ''' <summary>
    ''' Each string attribute here stands alone: Nothing omits it, and no code ties related values
    ''' such as S_PermSCT and S_NumPermisoSCT together.
    ''' </summary>
    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_ParteTransporte() As String
        Get
            Return Me.s_ParteTransporteField
        End Get
        Set(ByVal value As String)
            Me.s_ParteTransporteField = value
        End Set
    End Property

    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_PermSCT() As String
        Get
            Return Me.s_PermSCTField
        End Get
        Set(ByVal value As String)
            Me.s_PermSCTField = value
        End Set
    End Property

    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_NumPermisoSCT() As String
        Get
            Return Me.s_NumPermisoSCTField
        End Get
        Set(ByVal value As String)
            Me.s_NumPermisoSCTField = value
        End Set
    End Property

    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_TipoEmbarcacion() As String
        Get
            Return Me.s_TipoEmbarcacionField
        End Get
        Set(ByVal value As String)
            Me.s_TipoEmbarcacionField = value
        End Set
    End Property

    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_Matricula() As String
        Get
            Return Me.s_MatriculaField
        End Get
        Set(ByVal value As String)
            Me.s_MatriculaField = value
        End Set
    End Property

    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_NumeroOMI() As String
        Get
            Return Me.s_NumeroOMIField
        End Get
        Set(ByVal value As String)
            Me.s_NumeroOMIField = value
        End Set
    End Property

    ''' <summary>
    ''' Written only when S_AnioEmbarcacionSpecified is True. Example: 2015 with the flag True
    ''' serializes as S_AnioEmbarcacion="2015", and with the flag False the attribute is absent.
    ''' </summary>
    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_AnioEmbarcacion() As Integer
        Get
            Return Me.s_AnioEmbarcacionField
        End Get
        Set(ByVal value As Integer)
            Me.s_AnioEmbarcacionField = value
        End Set
    End Property

    ''' <summary>
    ''' On reading, the serializer sets this True only when S_AnioEmbarcacion was present, so a
    ''' False flag with a year of 0 means the attribute was missing.
    ''' </summary>
    <Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property S_AnioEmbarcacionSpecified() As Boolean
        Get
            Return Me.s_AnioEmbarcacionFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.s_AnioEmbarcacionFieldSpecified = value
        End Set
    End Property

    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_NombreEmbarc() As String
        Get
            Return Me.s_NombreEmbarcField
        End Get
        Set(ByVal value As String)
            Me.s_NombreEmbarcField = value
        End Set
    End Property

    ''' <summary>
    ''' No Specified companion exists for this member, so the serializer gives callers no switch to
    ''' omit it.
    ''' </summary>
    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_NacionalidadEmbarc() As Cat_Pais
        Get
            Return Me.s_NacionalidadEmbarcField
        End Get
        Set(ByVal value As Cat_Pais)
            Me.s_NacionalidadEmbarcField = value
        End Set
    End Property

    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_UnidadesDeArqBruto() As Decimal
        Get
            Return Me.s_UnidadesDeArqBrutoField
        End Get
        Set(ByVal value As Decimal)
            Me.s_UnidadesDeArqBrutoField = value
        End Set
    End Property

    ''' <summary>
    ''' Written as the Cat_ClaveTipoCarga member name, for example S_TipoCarga="GMN"; input text
    ''' that matches no member makes deserialization fail.
    ''' </summary>
    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_TipoCarga() As Cat_ClaveTipoCarga
        Get
            Return Me.s_TipoCargaField
        End Get
        Set(ByVal value As Cat_ClaveTipoCarga)
            Me.s_TipoCargaField = value
        End Set
    End Property

    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_NumCertITC() As String
        Get
            Return Me.s_NumCertITCField
        End Get
        Set(ByVal value As String)
            Me.s_NumCertITCField = value
        End Set
    End Property

    ''' <summary>
    ''' Decimals are written in invariant format, so 85.5 becomes "85.5" regardless of the machine's
    ''' culture; the attribute appears only while S_EsloraSpecified is True.
    ''' </summary>
    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_Eslora() As Decimal
        Get
            Return Me.s_EsloraField
        End Get
        Set(ByVal value As Decimal)
            Me.s_EsloraField = value
        End Set
    End Property

    ''' <summary>
    ''' Paired with S_Eslora by the Specified suffix; XmlIgnore keeps the flag itself out of the
    ''' XML.
    ''' </summary>
    <Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property S_EsloraSpecified() As Boolean
        Get
            Return Me.s_EsloraFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.s_EsloraFieldSpecified = value
        End Set
    End Property

    ''' <summary>
    ''' Same optional pattern as S_Eslora: the value is emitted only when S_MangaSpecified is True.
    ''' </summary>
    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_Manga() As Decimal
        Get
            Return Me.s_MangaField
        End Get
        Set(ByVal value As Decimal)
            Me.s_MangaField = value
        End Set
    End Property

    <Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property S_MangaSpecified() As Boolean
        Get
            Return Me.s_MangaFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.s_MangaFieldSpecified = value
        End Set
    End Property

    ''' <summary>
    ''' Same optional pattern: S_CaladoSpecified must be True for this attribute to be written, and
    ''' the serializer sets it True when the attribute is read.
    ''' </summary>
    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_Calado() As Decimal
        Get
            Return Me.s_CaladoField
        End Get
        Set(ByVal value As Decimal)
            Me.s_CaladoField = value
        End Set
    End Property

    <Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property S_CaladoSpecified() As Boolean
        Get
            Return Me.s_CaladoFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.s_CaladoFieldSpecified = value
        End Set
    End Property

    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_LineaNaviera() As String
        Get
            Return Me.s_LineaNavieraField
        End Get
        Set(ByVal value As String)
            Me.s_LineaNavieraField = value
        End Set
    End Property

    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_NombreAgenteNaviero() As String
        Get
            Return Me.s_NombreAgenteNavieroField
        End Get
        Set(ByVal value As String)
            Me.s_NombreAgenteNavieroField = value
        End Set
    End Property

    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_NumAutorizacionNaviero() As String
        Get
            Return Me.s_NumAutorizacionNavieroField
        End Get
        Set(ByVal value As String)
            Me.s_NumAutorizacionNavieroField = value
        End Set
    End Property

    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_NumViaje() As String
        Get
            Return Me.s_NumViajeField
        End Get
        Set(ByVal value As String)
            Me.s_NumViajeField = value
        End Set
    End Property

    <Xml.Serialization.XmlAttributeAttribute()> _
    Public Property S_NumConocEmbarc() As String
        Get
            Return Me.s_NumConocEmbarcField
        End Get
        Set(ByVal value As String)
            Me.s_NumConocEmbarcField = value
        End Set
    End Property
End Class
