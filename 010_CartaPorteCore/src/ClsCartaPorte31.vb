' Maps one XML complement onto plain classes that XmlSerializer reads and writes through their
' public property getters and setters. None of these classes holds any logic beyond backing
' fields. The rail types nest: TransporteFerroviario holds DerechosDePaso and Carro arrays, and
' each Carro holds a Contenedor array. FiguraTransporte holds a wrapped list of operators plus
' repeated owner, lessee and notified-party entries, and each of these has one address of its own
' class. The only order the code imposes is the order of the property declarations, which sets the
' order of attributes and child elements on output.
Imports System.Data.SqlClient
Imports System.Xml.Schema
Imports System.Xml
Imports System.Xml.XPath
Imports MinetraLogic
Imports System.Xml.Serialization
' The CP 1.0 schema classes; their own namespace keeps them from hiding CFDLib's CartaPorte20/30 classes that the converters import.
Namespace CartaPorte10

#Region "Complementos"
''' <summary>
''' Air-transport data, kept entirely as XML attributes with no child elements. Every class here
''' carries the same five class attributes. Serializable also allows runtime serialization.
''' DebuggerStepThrough makes the debugger step over these accessors. DesignerCategory opens the
''' file in the code editor. XmlType with AnonymousType set to True keeps the type's name out of the
''' XML, so only element and attribute names carry meaning. All types share the same XML namespace.
''' </summary>
<System.Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.7.3081.0"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte")>
Public Class CartaPorteMercanciasTransporteAereo

    ''' <summary>
    ''' Backing fields, one per attribute. Because every one is a String, the serializer copies
    ''' attribute text exactly as it appears, and nothing checks its length, format or allowed
    ''' values.
    ''' </summary>
    Private permSCTField As String
    Private numPermisoSCTField As String
    Private matriculaAeronaveField As String
    Private nombreAsegField As String
    Private numPolizaSeguroField As String
    Private numeroGuiaField As String
    Private lugarContratoField As String
    Private rFCTransportistaField As String
    Private codigoTransportistaField As String
    Private numRegIdTribTransporField As String
    Private residenciaFiscalTransporField As String
    Private nombreTransportistaField As String
    Private rFCEmbarcadorField As String
    Private numRegIdTribEmbarcField As String
    Private residenciaFiscalEmbarcField As String
    Private nombreEmbarcadorField As String

    ''' <summary>
    ''' With no name given, XmlAttribute uses the property name, so the attribute is written as
    ''' PermSCT with that exact casing. Renaming the property renames the attribute and stops
    ''' existing documents from filling it on read. Attributes are written without a namespace
    ''' prefix.
    ''' </summary>
    <System.Xml.Serialization.XmlAttribute()>
    Public Property PermSCT() As String
        Get
            Return Me.permSCTField
        End Get
        Set(value As String)
            Me.permSCTField = value
        End Set
    End Property

    ''' <summary>
    ''' A property left as Nothing is omitted from the output entirely, while an empty string is
    ''' written as an empty attribute. Reading back keeps that difference: an absent attribute stays
    ''' Nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlAttribute()>
    Public Property NumPermisoSCT() As String
        Get
            Return Me.numPermisoSCTField
        End Get
        Set(value As String)
            Me.numPermisoSCTField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property MatriculaAeronave() As String
        Get
            Return Me.matriculaAeronaveField
        End Get
        Set(value As String)
            Me.matriculaAeronaveField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property NombreAseg() As String
        Get
            Return Me.nombreAsegField
        End Get
        Set(value As String)
            Me.nombreAsegField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property NumPolizaSeguro() As String
        Get
            Return Me.numPolizaSeguroField
        End Get
        Set(value As String)
            Me.numPolizaSeguroField = value
        End Set
    End Property

    ''' <summary>
    ''' Declaration order is the order in which these attributes are written. Moving a property
    ''' changes the output text but not its meaning, since XML attribute order carries no meaning.
    ''' </summary>
    <System.Xml.Serialization.XmlAttribute()>
    Public Property NumeroGuia() As String
        Get
            Return Me.numeroGuiaField
        End Get
        Set(value As String)
            Me.numeroGuiaField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property LugarContrato() As String
        Get
            Return Me.lugarContratoField
        End Get
        Set(value As String)
            Me.lugarContratoField = value
        End Set
    End Property

    ''' <summary>
    ''' The value is stored and written as given. Any casing or spacing in the input survives a read
    ''' and write round trip unchanged.
    ''' </summary>
    <System.Xml.Serialization.XmlAttribute()>
    Public Property RFCTransportista() As String
        Get
            Return Me.rFCTransportistaField
        End Get
        Set(value As String)
            Me.rFCTransportistaField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property CodigoTransportista() As String
        Get
            Return Me.codigoTransportistaField
        End Get
        Set(value As String)
            Me.codigoTransportistaField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property NumRegIdTribTranspor() As String
        Get
            Return Me.numRegIdTribTransporField
        End Get
        Set(value As String)
            Me.numRegIdTribTransporField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property ResidenciaFiscalTranspor() As String
        Get
            Return Me.residenciaFiscalTransporField
        End Get
        Set(value As String)
            Me.residenciaFiscalTransporField = value
        End Set
    End Property

    ''' <summary>
    ''' The name is stored as plain text. XmlSerializer escapes characters such as ampersand or
    ''' quote when writing and unescapes them when reading, so the property always holds the
    ''' unescaped text.
    ''' </summary>
    <System.Xml.Serialization.XmlAttribute()>
    Public Property NombreTransportista() As String
        Get
            Return Me.nombreTransportistaField
        End Get
        Set(value As String)
            Me.nombreTransportistaField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property RFCEmbarcador() As String
        Get
            Return Me.rFCEmbarcadorField
        End Get
        Set(value As String)
            Me.rFCEmbarcadorField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property NumRegIdTribEmbarc() As String
        Get
            Return Me.numRegIdTribEmbarcField
        End Get
        Set(value As String)
            Me.numRegIdTribEmbarcField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property ResidenciaFiscalEmbarc() As String
        Get
            Return Me.residenciaFiscalEmbarcField
        End Get
        Set(value As String)
            Me.residenciaFiscalEmbarcField = value
        End Set
    End Property

    ''' <summary>
    ''' Last attribute of the air-transport element. If a new attribute is added below it, it is
    ''' written after this one on output.
    ''' </summary>
    <System.Xml.Serialization.XmlAttribute()>
    Public Property NombreEmbarcador() As String
        Get
            Return Me.nombreEmbarcadorField
        End Get
        Set(value As String)
            Me.nombreEmbarcadorField = value
        End Set
    End Property
End Class

''' <summary>
''' Rail-transport data. It holds two repeated child element lists plus four attributes. On output
''' the four attributes go on this element first. Then come all DerechosDePaso elements, then all
''' Carro elements, following the property order.
''' </summary>
<System.Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.7.3081.0"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte")>
Public Class CartaPorteMercanciasTransporteFerroviario

    ''' <summary>
    ''' Arrays rather than lists, so callers must build a new array to add an entry. A Nothing array
    ''' writes no elements of that kind.
    ''' </summary>
    Private derechosDePasoField() As CartaPorteMercanciasTransporteFerroviarioDerechosDePaso
    Private carroField() As CartaPorteMercanciasTransporteFerroviarioCarro
    Private tipoDeServicioField As String
    Private nombreAsegField As String
    Private numPolizaSeguroField As String
    Private concesionarioField As String

    ''' <summary>
    ''' XmlElement on an array writes each item as its own sibling element, with no wrapper. For
    ''' example, an array of two entries produces two DerechosDePaso elements directly inside this
    ''' element. Because this property is declared before Carro, these elements come first, and
    ''' swapping the two properties would reverse that order in the output.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("DerechosDePaso")>
    Public Property DerechosDePaso() As CartaPorteMercanciasTransporteFerroviarioDerechosDePaso()
        Get
            Return Me.derechosDePasoField
        End Get
        Set(value As CartaPorteMercanciasTransporteFerroviarioDerechosDePaso())
            Me.derechosDePasoField = value
        End Set
    End Property

    ''' <summary>
    ''' Repeated Carro elements, also unwrapped. Each Carro owns its own Contenedor array, so
    ''' containers are grouped by car in the XML.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("Carro")>
    Public Property Carro() As CartaPorteMercanciasTransporteFerroviarioCarro()
        Get
            Return Me.carroField
        End Get
        Set(value As CartaPorteMercanciasTransporteFerroviarioCarro())
            Me.carroField = value
        End Set
    End Property

    ''' <summary>
    ''' Plain string attribute. Whatever code text the caller sets is written unchanged.
    ''' </summary>
    <System.Xml.Serialization.XmlAttribute()>
    Public Property TipoDeServicio() As String
        Get
            Return Me.tipoDeServicioField
        End Get
        Set(value As String)
            Me.tipoDeServicioField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property NombreAseg() As String
        Get
            Return Me.nombreAsegField
        End Get
        Set(value As String)
            Me.nombreAsegField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property NumPolizaSeguro() As String
        Get
            Return Me.numPolizaSeguroField
        End Get
        Set(value As String)
            Me.numPolizaSeguroField = value
        End Set
    End Property

    ''' <summary>
    ''' Plain string attribute, omitted when Nothing and written empty when set to an empty string.
    ''' </summary>
    <System.Xml.Serialization.XmlAttribute()>
    Public Property Concesionario() As String
        Get
            Return Me.concesionarioField
        End Get
        Set(value As String)
            Me.concesionarioField = value
        End Set
    End Property
End Class

''' <summary>
''' One DerechosDePaso entry: a string attribute and a Decimal attribute, with no child elements.
''' </summary>
<System.Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.7.3081.0"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte")>
Public Class CartaPorteMercanciasTransporteFerroviarioDerechosDePaso

    Private tipoDerechoDePasoField As String
    ''' <summary>
    ''' Decimal is a value type and starts at 0, so it can never be Nothing.
    ''' </summary>
    Private kilometrajePagadoField As Decimal

    <System.Xml.Serialization.XmlAttribute()>
    Public Property TipoDerechoDePaso() As String
        Get
            Return Me.tipoDerechoDePasoField
        End Get
        Set(value As String)
            Me.tipoDerechoDePasoField = value
        End Set
    End Property

    ''' <summary>
    ''' Having no companion Specified property, this Decimal attribute is always written. An entry
    ''' created without setting it outputs KilometrajePagado as "0". Decimals are written in
    ''' invariant form, so 1234.5 becomes "1234.5" whatever the thread culture. On read, text that
    ''' is not a valid decimal makes Deserialize throw an InvalidOperationException.
    ''' </summary>
    <System.Xml.Serialization.XmlAttribute()>
    Public Property KilometrajePagado() As Decimal
        Get
            Return Me.kilometrajePagadoField
        End Get
        Set(value As Decimal)
            Me.kilometrajePagadoField = value
        End Set
    End Property
End Class

''' <summary>
''' One rail car. It has four attributes, one of them a Decimal, and any number of Contenedor child
''' elements.
''' </summary>
<System.Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.7.3081.0"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte")>
Public Class CartaPorteMercanciasTransporteFerroviarioCarro

    ''' <summary>
    ''' The container array comes first among the members. It is still written after the car's
    ''' attributes, because XmlSerializer writes every attribute before any child content.
    ''' </summary>
    Private contenedorField() As CartaPorteMercanciasTransporteFerroviarioCarroContenedor
    Private tipoCarroField As String
    Private matriculaCarroField As String
    Private guiaCarroField As String
    Private toneladasNetasCarroField As Decimal

    ''' <summary>
    ''' Each container becomes a separate Contenedor element inside this Carro, with no wrapper.
    ''' Nothing or an empty array writes none.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("Contenedor")>
    Public Property Contenedor() As CartaPorteMercanciasTransporteFerroviarioCarroContenedor()
        Get
            Return Me.contenedorField
        End Get
        Set(value As CartaPorteMercanciasTransporteFerroviarioCarroContenedor())
            Me.contenedorField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property TipoCarro() As String
        Get
            Return Me.tipoCarroField
        End Get
        Set(value As String)
            Me.tipoCarroField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property MatriculaCarro() As String
        Get
            Return Me.matriculaCarroField
        End Get
        Set(value As String)
            Me.matriculaCarroField = value
        End Set
    End Property

    ''' <summary>
    ''' String attribute. No link to the containers or to other cars is checked, so duplicates
    ''' across cars are accepted.
    ''' </summary>
    <System.Xml.Serialization.XmlAttribute()>
    Public Property GuiaCarro() As String
        Get
            Return Me.guiaCarroField
        End Get
        Set(value As String)
            Me.guiaCarroField = value
        End Set
    End Property

    ''' <summary>
    ''' Always written, like every Decimal here. An unset value outputs ToneladasNetasCarro as "0",
    ''' and an absent attribute reads back as 0. A car that lacked the attribute therefore gains it
    ''' on its next write.
    ''' </summary>
    <System.Xml.Serialization.XmlAttribute()>
    Public Property ToneladasNetasCarro() As Decimal
        Get
            Return Me.toneladasNetasCarroField
        End Get
        Set(value As Decimal)
            Me.toneladasNetasCarroField = value
        End Set
    End Property
End Class

''' <summary>
''' Leaf type for one container on a rail car: a string type plus two Decimal weights, with no child
''' elements.
''' </summary>
<System.Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.7.3081.0"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte")>
Public Class CartaPorteMercanciasTransporteFerroviarioCarroContenedor

    Private tipoContenedorField As String
    ''' <summary>
    ''' The two weight fields are independent. Nothing relates the empty-container weight to the net
    ''' goods weight, and negative values are stored as given.
    ''' </summary>
    Private pesoContenedorVacioField As Decimal
    Private pesoNetoMercanciaField As Decimal

    <System.Xml.Serialization.XmlAttribute()>
    Public Property TipoContenedor() As String
        Get
            Return Me.tipoContenedorField
        End Get
        Set(value As String)
            Me.tipoContenedorField = value
        End Set
    End Property

    ''' <summary>
    ''' Always written. An unset value appears as PesoContenedorVacio "0", not as a missing
    ''' attribute.
    ''' </summary>
    <System.Xml.Serialization.XmlAttribute()>
    Public Property PesoContenedorVacio() As Decimal
        Get
            Return Me.pesoContenedorVacioField
        End Get
        Set(value As Decimal)
            Me.pesoContenedorVacioField = value
        End Set
    End Property

    ''' <summary>
    ''' Always written, and read back as 0 when absent. A container with both weights unset
    ''' therefore writes both as "0".
    ''' </summary>
    <System.Xml.Serialization.XmlAttribute()>
    Public Property PesoNetoMercancia() As Decimal
        Get
            Return Me.pesoNetoMercanciaField
        End Get
        Set(value As Decimal)
            Me.pesoNetoMercanciaField = value
        End Set
    End Property
End Class

''' <summary>
''' Transport parties. It has one CveTransporte attribute and four party collections. The operators
''' are wrapped in an Operadores element. Owners, lessees and notified parties are written as bare
''' repeated elements, in the order Propietario, Arrendatario, Notificado after the operators.
''' </summary>
<System.Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.7.3081.0"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte")>
Public Class CartaPorteFiguraTransporte

    ''' <summary>
    ''' Four party arrays plus the code string. Each array is independent, and any of them may be
    ''' Nothing.
    ''' </summary>
    Private operadoresField() As CartaPorteFiguraTransporteOperadoresOperador
    Private propietarioField() As CartaPorteFiguraTransportePropietario
    Private arrendatarioField() As CartaPorteFiguraTransporteArrendatario
    Private notificadoField() As CartaPorteFiguraTransporteNotificado
    Private cveTransporteField As String

    ''' <summary>
    ''' XmlArrayItem without XmlElement makes this property a wrapper element named Operadores,
    ''' whose items are Operador children. For example, two operators produce one Operadores element
    ''' holding two Operador elements. A Nothing array omits the wrapper, while a zero-length array
    ''' writes an empty Operadores element. IsNullable set to False makes null entries in the array
    ''' be skipped instead of written as nil elements.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItem("Operador", GetType(CartaPorteFiguraTransporteOperadoresOperador), IsNullable:=False)>
    Public Property Operadores() As CartaPorteFiguraTransporteOperadoresOperador()
        Get
            Return Me.operadoresField
        End Get
        Set(value As CartaPorteFiguraTransporteOperadoresOperador())
            Me.operadoresField = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike Operadores, there is no wrapper here. Each owner becomes a Propietario element placed
    ''' directly after the operators.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("Propietario")>
    Public Property Propietario() As CartaPorteFiguraTransportePropietario()
        Get
            Return Me.propietarioField
        End Get
        Set(value As CartaPorteFiguraTransportePropietario())
            Me.propietarioField = value
        End Set
    End Property

    ''' <summary>
    ''' Unwrapped repeated Arrendatario elements, written after all Propietario elements.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("Arrendatario")>
    Public Property Arrendatario() As CartaPorteFiguraTransporteArrendatario()
        Get
            Return Me.arrendatarioField
        End Get
        Set(value As CartaPorteFiguraTransporteArrendatario())
            Me.arrendatarioField = value
        End Set
    End Property

    ''' <summary>
    ''' Unwrapped repeated Notificado elements, the last child elements of this type.
    ''' </summary>
    <System.Xml.Serialization.XmlElement("Notificado")>
    Public Property Notificado() As CartaPorteFiguraTransporteNotificado()
        Get
            Return Me.notificadoField
        End Get
        Set(value As CartaPorteFiguraTransporteNotificado())
            Me.notificadoField = value
        End Set
    End Property

    ''' <summary>
    ''' Declared after the arrays but written before them, since attributes precede child elements.
    ''' Left as Nothing, the attribute is omitted.
    ''' </summary>
    <System.Xml.Serialization.XmlAttribute()>
    Public Property CveTransporte() As String
        Get
            Return Me.cveTransporteField
        End Get
        Set(value As String)
            Me.cveTransporteField = value
        End Set
    End Property
End Class

''' <summary>
''' One operator. It has a single Domicilio child element and five string attributes, and it appears
''' only inside the Operadores wrapper.
''' </summary>
<System.Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.7.3081.0"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte")>
Public Class CartaPorteFiguraTransporteOperadoresOperador

    ''' <summary>
    ''' A single address reference, not an array. When it is Nothing, no Domicilio element is
    ''' written.
    ''' </summary>
    Private domicilioField As CartaPorteFiguraTransporteOperadoresOperadorDomicilio
    Private rFCOperadorField As String
    Private numLicenciaField As String
    Private nombreOperadorField As String
    Private numRegIdTribOperadorField As String
    Private residenciaFiscalOperadorField As String

    ''' <summary>
    ''' With no XML attribute on it, the property becomes a child element named Domicilio. Its type
    ''' is specific to operators. The four address classes have identical members but are distinct
    ''' types, so moving an address between parties means copying its ten values.
    ''' </summary>
    Public Property Domicilio() As CartaPorteFiguraTransporteOperadoresOperadorDomicilio
        Get
            Return Me.domicilioField
        End Get
        Set(value As CartaPorteFiguraTransporteOperadoresOperadorDomicilio)
            Me.domicilioField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property RFCOperador() As String
        Get
            Return Me.rFCOperadorField
        End Get
        Set(value As String)
            Me.rFCOperadorField = value
        End Set
    End Property

    ''' <summary>
    ''' Only operators carry this license attribute. The other party types have no equivalent
    ''' member.
    ''' </summary>
    <System.Xml.Serialization.XmlAttribute()>
    Public Property NumLicencia() As String
        Get
            Return Me.numLicenciaField
        End Get
        Set(value As String)
            Me.numLicenciaField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property NombreOperador() As String
        Get
            Return Me.nombreOperadorField
        End Get
        Set(value As String)
            Me.nombreOperadorField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property NumRegIdTribOperador() As String
        Get
            Return Me.numRegIdTribOperadorField
        End Get
        Set(value As String)
            Me.numRegIdTribOperadorField = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as free text. No rule ties it to the RFC or the NumRegIdTrib values, so any
    ''' combination round-trips.
    ''' </summary>
    <System.Xml.Serialization.XmlAttribute()>
    Public Property ResidenciaFiscalOperador() As String
        Get
            Return Me.residenciaFiscalOperadorField
        End Get
        Set(value As String)
            Me.residenciaFiscalOperadorField = value
        End Set
    End Property
End Class

''' <summary>
''' Operator address. Ten string attributes, no child elements and no checks, so any subset may be
''' set and unset ones are left out of the output.
''' </summary>
<System.Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.7.3081.0"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte")>
Public Class CartaPorteFiguraTransporteOperadoresOperadorDomicilio

    ''' <summary>
    ''' All ten fields are String. Numeric-looking values such as house numbers are never converted.
    ''' </summary>
    Private calleField As String
    Private numeroExteriorField As String
    Private numeroInteriorField As String
    Private coloniaField As String
    Private localidadField As String
    Private referenciaField As String
    Private municipioField As String
    Private estadoField As String
    Private paisField As String
    Private codigoPostalField As String

    <System.Xml.Serialization.XmlAttribute()>
    Public Property Calle() As String
        Get
            Return Me.calleField
        End Get
        Set(value As String)
            Me.calleField = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as text, so values such as "12-B" survive unchanged.
    ''' </summary>
    <System.Xml.Serialization.XmlAttribute()>
    Public Property NumeroExterior() As String
        Get
            Return Me.numeroExteriorField
        End Get
        Set(value As String)
            Me.numeroExteriorField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property NumeroInterior() As String
        Get
            Return Me.numeroInteriorField
        End Get
        Set(value As String)
            Me.numeroInteriorField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property Colonia() As String
        Get
            Return Me.coloniaField
        End Get
        Set(value As String)
            Me.coloniaField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property Localidad() As String
        Get
            Return Me.localidadField
        End Get
        Set(value As String)
            Me.localidadField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property Referencia() As String
        Get
            Return Me.referenciaField
        End Get
        Set(value As String)
            Me.referenciaField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property Municipio() As String
        Get
            Return Me.municipioField
        End Get
        Set(value As String)
            Me.municipioField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property Estado() As String
        Get
            Return Me.estadoField
        End Get
        Set(value As String)
            Me.estadoField = value
        End Set
    End Property

    ''' <summary>
    ''' Written as given. Nothing maps or checks the country text against any list.
    ''' </summary>
    <System.Xml.Serialization.XmlAttribute()>
    Public Property Pais() As String
        Get
            Return Me.paisField
        End Get
        Set(value As String)
            Me.paisField = value
        End Set
    End Property

    ''' <summary>
    ''' String rather than a number, so leading zeros are kept. For example, "01000" is written as
    ''' five characters instead of becoming 1000.
    ''' </summary>
    <System.Xml.Serialization.XmlAttribute()>
    Public Property CodigoPostal() As String
        Get
            Return Me.codigoPostalField
        End Get
        Set(value As String)
            Me.codigoPostalField = value
        End Set
    End Property
End Class

''' <summary>
''' Owner entry. It has the operator's shape minus the license attribute, with its own address type,
''' and is written as a bare Propietario element.
''' </summary>
<System.Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.7.3081.0"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte")>
Public Class CartaPorteFiguraTransportePropietario

    ''' <summary>
    ''' Same pattern as the other parties: one optional address reference and four string
    ''' attributes.
    ''' </summary>
    Private domicilioField As CartaPorteFiguraTransportePropietarioDomicilio
    Private rFCPropietarioField As String
    Private nombrePropietarioField As String
    Private numRegIdTribPropietarioField As String
    Private residenciaFiscalPropietarioField As String

    ''' <summary>
    ''' Child element named Domicilio, omitted when Nothing. It takes only the owner-specific
    ''' address class.
    ''' </summary>
    Public Property Domicilio() As CartaPorteFiguraTransportePropietarioDomicilio
        Get
            Return Me.domicilioField
        End Get
        Set(value As CartaPorteFiguraTransportePropietarioDomicilio)
            Me.domicilioField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property RFCPropietario() As String
        Get
            Return Me.rFCPropietarioField
        End Get
        Set(value As String)
            Me.rFCPropietarioField = value
        End Set
    End Property

    ''' <summary>
    ''' Free-text name, escaped and unescaped by XmlSerializer as needed.
    ''' </summary>
    <System.Xml.Serialization.XmlAttribute()>
    Public Property NombrePropietario() As String
        Get
            Return Me.nombrePropietarioField
        End Get
        Set(value As String)
            Me.nombrePropietarioField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property NumRegIdTribPropietario() As String
        Get
            Return Me.numRegIdTribPropietarioField
        End Get
        Set(value As String)
            Me.numRegIdTribPropietarioField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property ResidenciaFiscalPropietario() As String
        Get
            Return Me.residenciaFiscalPropietarioField
        End Get
        Set(value As String)
            Me.residenciaFiscalPropietarioField = value
        End Set
    End Property
End Class

''' <summary>
''' Owner address, with the same ten attributes as the operator address. Changing one address class
''' does not change the others, so a new address attribute has to be added to each of the four
''' separately.
''' </summary>
<System.Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.7.3081.0"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte")>
Public Class CartaPorteFiguraTransportePropietarioDomicilio

    Private calleField As String
    Private numeroExteriorField As String
    Private numeroInteriorField As String
    Private coloniaField As String
    Private localidadField As String
    Private referenciaField As String
    Private municipioField As String
    Private estadoField As String
    Private paisField As String
    Private codigoPostalField As String

    <System.Xml.Serialization.XmlAttribute()>
    Public Property Calle() As String
        Get
            Return Me.calleField
        End Get
        Set(value As String)
            Me.calleField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property NumeroExterior() As String
        Get
            Return Me.numeroExteriorField
        End Get
        Set(value As String)
            Me.numeroExteriorField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property NumeroInterior() As String
        Get
            Return Me.numeroInteriorField
        End Get
        Set(value As String)
            Me.numeroInteriorField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property Colonia() As String
        Get
            Return Me.coloniaField
        End Get
        Set(value As String)
            Me.coloniaField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property Localidad() As String
        Get
            Return Me.localidadField
        End Get
        Set(value As String)
            Me.localidadField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property Referencia() As String
        Get
            Return Me.referenciaField
        End Get
        Set(value As String)
            Me.referenciaField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property Municipio() As String
        Get
            Return Me.municipioField
        End Get
        Set(value As String)
            Me.municipioField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property Estado() As String
        Get
            Return Me.estadoField
        End Get
        Set(value As String)
            Me.estadoField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property Pais() As String
        Get
            Return Me.paisField
        End Get
        Set(value As String)
            Me.paisField = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as text, so leading zeros survive as they do in the other address classes.
    ''' </summary>
    <System.Xml.Serialization.XmlAttribute()>
    Public Property CodigoPostal() As String
        Get
            Return Me.codigoPostalField
        End Get
        Set(value As String)
            Me.codigoPostalField = value
        End Set
    End Property
End Class

''' <summary>
''' Lessee entry, shaped like the owner entry. It is written as a bare Arrendatario element between
''' the owner and notified-party elements.
''' </summary>
<System.Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.7.3081.0"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte")>
Public Class CartaPorteFiguraTransporteArrendatario

    ''' <summary>
    ''' Optional address reference plus four string attributes. Any of them may be Nothing, and a
    ''' Nothing value is left out of the output.
    ''' </summary>
    Private domicilioField As CartaPorteFiguraTransporteArrendatarioDomicilio
    Private rFCArrendatarioField As String
    Private nombreArrendatarioField As String
    Private numRegIdTribArrendatarioField As String
    Private residenciaFiscalArrendatarioField As String

    ''' <summary>
    ''' Child Domicilio element of the lessee-specific address type, omitted when Nothing.
    ''' </summary>
    Public Property Domicilio() As CartaPorteFiguraTransporteArrendatarioDomicilio
        Get
            Return Me.domicilioField
        End Get
        Set(value As CartaPorteFiguraTransporteArrendatarioDomicilio)
            Me.domicilioField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property RFCArrendatario() As String
        Get
            Return Me.rFCArrendatarioField
        End Get
        Set(value As String)
            Me.rFCArrendatarioField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property NombreArrendatario() As String
        Get
            Return Me.nombreArrendatarioField
        End Get
        Set(value As String)
            Me.nombreArrendatarioField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property NumRegIdTribArrendatario() As String
        Get
            Return Me.numRegIdTribArrendatarioField
        End Get
        Set(value As String)
            Me.numRegIdTribArrendatarioField = value
        End Set
    End Property

    ''' <summary>
    ''' Free text, written only when not Nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlAttribute()>
    Public Property ResidenciaFiscalArrendatario() As String
        Get
            Return Me.residenciaFiscalArrendatarioField
        End Get
        Set(value As String)
            Me.residenciaFiscalArrendatarioField = value
        End Set
    End Property
End Class

''' <summary>
''' Lessee address. The ten attributes match the other three address classes name for name, but the
''' type is separate.
''' </summary>
<System.Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.7.3081.0"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte")>
Public Class CartaPorteFiguraTransporteArrendatarioDomicilio

    Private calleField As String
    Private numeroExteriorField As String
    Private numeroInteriorField As String
    Private coloniaField As String
    Private localidadField As String
    Private referenciaField As String
    Private municipioField As String
    Private estadoField As String
    Private paisField As String
    Private codigoPostalField As String

    <System.Xml.Serialization.XmlAttribute()>
    Public Property Calle() As String
        Get
            Return Me.calleField
        End Get
        Set(value As String)
            Me.calleField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property NumeroExterior() As String
        Get
            Return Me.numeroExteriorField
        End Get
        Set(value As String)
            Me.numeroExteriorField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property NumeroInterior() As String
        Get
            Return Me.numeroInteriorField
        End Get
        Set(value As String)
            Me.numeroInteriorField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property Colonia() As String
        Get
            Return Me.coloniaField
        End Get
        Set(value As String)
            Me.coloniaField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property Localidad() As String
        Get
            Return Me.localidadField
        End Get
        Set(value As String)
            Me.localidadField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property Referencia() As String
        Get
            Return Me.referenciaField
        End Get
        Set(value As String)
            Me.referenciaField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property Municipio() As String
        Get
            Return Me.municipioField
        End Get
        Set(value As String)
            Me.municipioField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property Estado() As String
        Get
            Return Me.estadoField
        End Get
        Set(value As String)
            Me.estadoField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property Pais() As String
        Get
            Return Me.paisField
        End Get
        Set(value As String)
            Me.paisField = value
        End Set
    End Property

    ''' <summary>
    ''' String keeps the exact digits and any leading zero.
    ''' </summary>
    <System.Xml.Serialization.XmlAttribute()>
    Public Property CodigoPostal() As String
        Get
            Return Me.codigoPostalField
        End Get
        Set(value As String)
            Me.codigoPostalField = value
        End Set
    End Property
End Class

''' <summary>
''' Notified-party entry, the last repeated child of FiguraTransporte. Same shape as the owner and
''' lessee entries.
''' </summary>
<System.Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.7.3081.0"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte")>
Public Class CartaPorteFiguraTransporteNotificado

    Private domicilioField As CartaPorteFiguraTransporteNotificadoDomicilio
    Private rFCNotificadoField As String
    Private nombreNotificadoField As String
    Private numRegIdTribNotificadoField As String
    Private residenciaFiscalNotificadoField As String

    ''' <summary>
    ''' Child Domicilio element using the notified-party address class. When Nothing, no address
    ''' element is written.
    ''' </summary>
    Public Property Domicilio() As CartaPorteFiguraTransporteNotificadoDomicilio
        Get
            Return Me.domicilioField
        End Get
        Set(value As CartaPorteFiguraTransporteNotificadoDomicilio)
            Me.domicilioField = value
        End Set
    End Property

    ''' <summary>
    ''' Plain string attribute, omitted when Nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlAttribute()>
    Public Property RFCNotificado() As String
        Get
            Return Me.rFCNotificadoField
        End Get
        Set(value As String)
            Me.rFCNotificadoField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property NombreNotificado() As String
        Get
            Return Me.nombreNotificadoField
        End Get
        Set(value As String)
            Me.nombreNotificadoField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property NumRegIdTribNotificado() As String
        Get
            Return Me.numRegIdTribNotificadoField
        End Get
        Set(value As String)
            Me.numRegIdTribNotificadoField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property ResidenciaFiscalNotificado() As String
        Get
            Return Me.residenciaFiscalNotificadoField
        End Get
        Set(value As String)
            Me.residenciaFiscalNotificadoField = value
        End Set
    End Property
End Class

''' <summary>
''' Notified-party address. Ten optional string attributes, identical in name and order to the other
''' three address classes.
''' </summary>
<System.Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.7.3081.0"),
 System.Diagnostics.DebuggerStepThrough(),
 System.ComponentModel.DesignerCategory("code"),
 System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/CartaPorte")>
Public Class CartaPorteFiguraTransporteNotificadoDomicilio

    Private calleField As String
    Private numeroExteriorField As String
    Private numeroInteriorField As String
    Private coloniaField As String
    Private localidadField As String
    Private referenciaField As String
    Private municipioField As String
    Private estadoField As String
    Private paisField As String
    Private codigoPostalField As String

    <System.Xml.Serialization.XmlAttribute()>
    Public Property Calle() As String
        Get
            Return Me.calleField
        End Get
        Set(value As String)
            Me.calleField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property NumeroExterior() As String
        Get
            Return Me.numeroExteriorField
        End Get
        Set(value As String)
            Me.numeroExteriorField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property NumeroInterior() As String
        Get
            Return Me.numeroInteriorField
        End Get
        Set(value As String)
            Me.numeroInteriorField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property Colonia() As String
        Get
            Return Me.coloniaField
        End Get
        Set(value As String)
            Me.coloniaField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property Localidad() As String
        Get
            Return Me.localidadField
        End Get
        Set(value As String)
            Me.localidadField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property Referencia() As String
        Get
            Return Me.referenciaField
        End Get
        Set(value As String)
            Me.referenciaField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property Municipio() As String
        Get
            Return Me.municipioField
        End Get
        Set(value As String)
            Me.municipioField = value
        End Set
    End Property

    ''' <summary>
    ''' Free text. No list of allowed values is applied on read or write.
    ''' </summary>
    <System.Xml.Serialization.XmlAttribute()>
    Public Property Estado() As String
        Get
            Return Me.estadoField
        End Get
        Set(value As String)
            Me.estadoField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttribute()>
    Public Property Pais() As String
        Get
            Return Me.paisField
        End Get
        Set(value As String)
            Me.paisField = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as text, so "01000" stays five characters on read and write.
    ''' </summary>
    <System.Xml.Serialization.XmlAttribute()>
    Public Property CodigoPostal() As String
        Get
            Return Me.codigoPostalField
        End Get
        Set(value As String)
            Me.codigoPostalField = value
        End Set
    End Property
End Class
#End Region
End Namespace
