' Declares the wire shapes for a SOAP client: data contracts for a warning, three failure records
' and a cancellation result, plus wrapped request and response message contracts for the
' TimbraXML, CancelaTimbrado and ObtenerTimbrado operations. Each Solicitud message carries
' ClaveEmisor, RFC and a Long TransaccionID along with its payload: a ComprobanteXML, a Guid array
' or a UUID. The matching Respuesta message returns a TransaccionID with a ComprobanteXML, a list
' of AdvertenciaValidacion warnings or a list of ResultadoCancelacion entries. All XML names and
' namespaces come from the attribute arguments, not the VB identifiers, so renaming a class or
' member is invisible on the wire, while changing a Name, Namespace or Order breaks matching with
' the service. The data contract classes hold no shared state; each one only raises
' PropertyChanged on its own instance when a property changes.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.ServiceModel

Namespace Ecodex.Timbrado

    ''' <summary>
    ''' A single validation warning. The DataContract Name and Namespace fix the XML element name
    ''' and namespace. Serializable also lets the type go through runtime serialization, which is
    ''' the only path that NonSerialized and OptionalField affect. The DataContractSerializer builds
    ''' received instances without running a constructor, so any field initializer added here would
    ''' not apply to incoming data.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
        System.Diagnostics.DebuggerStepThroughAttribute(), _
        System.SerializableAttribute(), _
        System.Runtime.Serialization.DataContractAttribute(Name:="AdvertenciaValidacion", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>
    Public Class AdvertenciaValidacion
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Excluded from runtime serialization; the DataContractSerializer fills it through the
        ''' ExtensionData property instead.
        ''' </summary>
        <System.NonSerializedAttribute()>
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' This field has no OptionalField mark, unlike Antecedente and Sugerencia, so runtime
        ''' serialization treats it as always present in older streams.
        ''' </summary>
        Private NodoField As String

        Private DescripcionField As String

        ''' <summary>
        ''' OptionalField tells version-tolerant runtime deserialization that this field may be
        ''' absent from older data; it then stays Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>
        Private AntecedenteField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()>
        Private SugerenciaField As String

        ''' <summary>
        ''' Holds any incoming elements that match no member, so reserializing the object writes
        ''' them back unchanged. Browsable(False) keeps it out of property grids. Replacing or
        ''' clearing it drops those unknown elements on the next send.
        ''' </summary>
        <Global.System.ComponentModel.BrowsableAttribute(False)>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        ''' <summary>
        ''' With no Order, this member sorts before every ordered member, so Nodo is written first,
        ''' then Descripcion (1), Antecedente (2) and Sugerencia (3). IsRequired makes
        ''' deserialization throw a SerializationException when the Nodo element is missing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=True)>
        Public Property Nodo() As String
            Get
                Return Me.NodoField
            End Get
            Set(ByVal value As String)
                ' Strings are compared by reference, not by text. A different String instance with
                ' the same characters still counts as a change and raises PropertyChanged.
                ' Assigning Nothing when the field is already Nothing raises nothing.
                If (Object.ReferenceEquals(Me.NodoField, value) <> True) Then
                    Me.NodoField = value
                    Me.RaisePropertyChanged("Nodo")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Also required, so an incoming warning lacking either Nodo or Descripcion fails to
        ''' deserialize as a whole.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=True, Order:=1)>
        Public Property Descripcion() As String
            Get
                Return Me.DescripcionField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.DescripcionField, value) <> True) Then
                    Me.DescripcionField = value
                    Me.RaisePropertyChanged("Descripcion")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Not required: when the element is absent the field keeps its default of Nothing, so
        ''' callers must allow for Nothing here and in Sugerencia.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>
        Public Property Antecedente() As String
            Get
                Return Me.AntecedenteField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.AntecedenteField, value) <> True) Then
                    Me.AntecedenteField = value
                    Me.RaisePropertyChanged("Antecedente")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Order 3 places this element last. Inserting a new member requires an Order that keeps
        ''' the existing sequence intact.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>
        Public Property Sugerencia() As String
            Get
                Return Me.SugerenciaField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.SugerenciaField, value) <> True) Then
                    Me.SugerenciaField = value
                    Me.RaisePropertyChanged("Sugerencia")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Handlers receive the property name exactly as passed to RaisePropertyChanged, for
        ''' example "Sugerencia".
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' VB's RaiseEvent does nothing when no handler is attached, so no null check is needed.
        ''' Because the method is Protected, a derived class can raise notifications for its own
        ''' properties.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' A List of warnings serialized as an AdvertenciasValidacion element, with each entry written
    ''' as an AdvertenciaValidacion element. It adds no members, so adding, removing and enumerating
    ''' are plain List behavior. An empty list serializes as an empty wrapper element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
        System.Diagnostics.DebuggerStepThroughAttribute(), _
        System.SerializableAttribute(), _
        System.Runtime.Serialization.CollectionDataContractAttribute(Name:="AdvertenciasValidacion", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI", ItemName:="AdvertenciaValidacion")>
    Public Class AdvertenciasValidacion
        Inherits System.Collections.Generic.List(Of LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.AdvertenciaValidacion)

    End Class

    ''' <summary>
    ''' A session failure record with a required RFC and an optional Integer Estatus and
    ''' Descripcion. The same Serializable and ExtensionData rules as in AdvertenciaValidacion
    ''' apply.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
        System.Diagnostics.DebuggerStepThroughAttribute(), _
        System.SerializableAttribute(), _
        System.Runtime.Serialization.DataContractAttribute(Name:="FallaSesion", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>
    Public Class FallaSesion
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        <System.NonSerializedAttribute()>
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        Private RFCField As String

        ''' <summary>
        ''' An Integer has no Nothing state, so a missing Estatus element leaves 0. A received 0
        ''' cannot be told apart from an absent value.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>
        Private EstatusField As Integer

        <System.Runtime.Serialization.OptionalFieldAttribute()>
        Private DescripcionField As String

        <Global.System.ComponentModel.BrowsableAttribute(False)>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        ''' <summary>
        ''' The only required member; with no Order it is written before Estatus and Descripcion.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=True)>
        Public Property RFC() As String
            Get
                Return Me.RFCField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.RFCField, value) <> True) Then
                    Me.RFCField = value
                    Me.RaisePropertyChanged("RFC")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Unlike ResultadoCancelacion.Estatus, which is a String, this Estatus is an Integer, so
        ''' the two are not interchangeable.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>
        Public Property Estatus() As Integer
            Get
                Return Me.EstatusField
            End Get
            Set(ByVal value As Integer)
                ' Integers are compared by value: setting 5 when the field already holds 5 raises
                ' no event. This differs from the reference test used for strings.
                If (Me.EstatusField.Equals(value) <> True) Then
                    Me.EstatusField = value
                    Me.RaisePropertyChanged("Estatus")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Optional and ordered after Estatus; it stays Nothing when not sent.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>
        Public Property Descripcion() As String
            Get
                Return Me.DescripcionField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.DescripcionField, value) <> True) Then
                    Me.DescripcionField = value
                    Me.RaisePropertyChanged("Descripcion")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Raised only on the instance whose setter changed the value. Handlers are not serialized
        ''' with the object.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' A service failure record. It matches FallaSesion in shape, except that its number field,
    ''' Numero, is required and an optional Evento is added after Descripcion.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
        System.Diagnostics.DebuggerStepThroughAttribute(), _
        System.SerializableAttribute(), _
        System.Runtime.Serialization.DataContractAttribute(Name:="FallaServicio", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>
    Public Class FallaServicio
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        <System.NonSerializedAttribute()>
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        Private RFCField As String

        ''' <summary>
        ''' No OptionalField here, in line with Numero being a required data member.
        ''' </summary>
        Private NumeroField As Integer

        <System.Runtime.Serialization.OptionalFieldAttribute()>
        Private DescripcionField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()>
        Private EventoField As String

        <Global.System.ComponentModel.BrowsableAttribute(False)>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=True)>
        Public Property RFC() As String
            Get
                Return Me.RFCField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.RFCField, value) <> True) Then
                    Me.RFCField = value
                    Me.RaisePropertyChanged("RFC")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Because it is required, a missing Numero element makes deserialization throw instead of
        ''' quietly leaving 0, unlike FallaSesion.Estatus.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=True, Order:=1)>
        Public Property Numero() As Integer
            Get
                Return Me.NumeroField
            End Get
            Set(ByVal value As Integer)
                ' Value comparison: only a different number raises the "Numero" notification.
                If (Me.NumeroField.Equals(value) <> True) Then
                    Me.NumeroField = value
                    Me.RaisePropertyChanged("Numero")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Optional; an absent element leaves Nothing, so display code needs a fallback.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>
        Public Property Descripcion() As String
            Get
                Return Me.DescripcionField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.DescripcionField, value) <> True) Then
                    Me.DescripcionField = value
                    Me.RaisePropertyChanged("Descripcion")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Order 3 makes Evento the last element, after RFC, Numero and Descripcion.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>
        Public Property Evento() As String
            Get
                Return Me.EventoField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.EventoField, value) <> True) Then
                    Me.EventoField = value
                    Me.RaisePropertyChanged("Evento")
                End If
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Passes Me as the sender, so a handler shared across several failure objects can tell
        ''' which one changed.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' A validation failure record that joins the FallaServicio members (RFC, Numero, Descripcion,
    ''' Evento) with the Nodo, Antecedente and Sugerencia members of AdvertenciaValidacion. Only RFC
    ''' and Numero are required.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
        System.Diagnostics.DebuggerStepThroughAttribute(), _
        System.SerializableAttribute(), _
        System.Runtime.Serialization.DataContractAttribute(Name:="FallaValidacion", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>
    Public Class FallaValidacion
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        <System.NonSerializedAttribute()>
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        Private RFCField As String

        Private NumeroField As Integer

        <System.Runtime.Serialization.OptionalFieldAttribute()>
        Private DescripcionField As String

        ''' <summary>
        ''' All five optional string fields carry OptionalField, so older runtime-serialized data
        ''' without them still loads, with each left as Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>
        Private NodoField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()>
        Private AntecedenteField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()>
        Private SugerenciaField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()>
        Private EventoField As String

        <Global.System.ComponentModel.BrowsableAttribute(False)>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        ''' <summary>
        ''' Unordered, so it comes first on the wire, ahead of Order 1 through 6.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=True)>
        Public Property RFC() As String
            Get
                Return Me.RFCField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.RFCField, value) <> True) Then
                    Me.RFCField = value
                    Me.RaisePropertyChanged("RFC")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Required like FallaServicio.Numero; an incoming failure without it is rejected during
        ''' deserialization.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=True, Order:=1)>
        Public Property Numero() As Integer
            Get
                Return Me.NumeroField
            End Get
            Set(ByVal value As Integer)
                If (Me.NumeroField.Equals(value) <> True) Then
                    Me.NumeroField = value
                    Me.RaisePropertyChanged("Numero")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>
        Public Property Descripcion() As String
            Get
                Return Me.DescripcionField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.DescripcionField, value) <> True) Then
                    Me.DescripcionField = value
                    Me.RaisePropertyChanged("Descripcion")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Here Nodo is optional and fourth in order (Order 3). In AdvertenciaValidacion it is
        ''' required and first, so the two types do not share one XML shape.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>
        Public Property Nodo() As String
            Get
                Return Me.NodoField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.NodoField, value) <> True) Then
                    Me.NodoField = value
                    Me.RaisePropertyChanged("Nodo")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Optional, Order 4; it sits between Nodo and Sugerencia on the wire.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=4)>
        Public Property Antecedente() As String
            Get
                Return Me.AntecedenteField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.AntecedenteField, value) <> True) Then
                    Me.AntecedenteField = value
                    Me.RaisePropertyChanged("Antecedente")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Order 5. Order numbers only need to increase, not to be contiguous, but changing an
        ''' existing one reorders the XML.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=5)>
        Public Property Sugerencia() As String
            Get
                Return Me.SugerenciaField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.SugerenciaField, value) <> True) Then
                    Me.SugerenciaField = value
                    Me.RaisePropertyChanged("Sugerencia")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Evento comes last here (Order 6), the same relative position it holds in FallaServicio.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=6)>
        Public Property Evento() As String
            Get
                Return Me.EventoField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.EventoField, value) <> True) Then
                    Me.EventoField = value
                    Me.RaisePropertyChanged("Evento")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Each instance carries its own handler list; handlers attached to one failure record are
        ''' not shared with any other.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' A List of cancellation outcomes serialized with each entry as a ResultadoCancelacion
    ''' element. RespuestaCancelaTimbrado.Resultado uses this list.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
        System.Diagnostics.DebuggerStepThroughAttribute(), _
        System.SerializableAttribute(), _
        System.Runtime.Serialization.CollectionDataContractAttribute(Name:="ListaResultadoCancelacion", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI", ItemName:="ResultadoCancelacion")>
    Public Class ListaResultadoCancelacion
        Inherits System.Collections.Generic.List(Of LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.ResultadoCancelacion)

    End Class

    ''' <summary>
    ''' One cancellation outcome: a required UUID string and an optional Estatus string.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
        System.Diagnostics.DebuggerStepThroughAttribute(), _
        System.SerializableAttribute(), _
        System.Runtime.Serialization.DataContractAttribute(Name:="ResultadoCancelacion", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>
    Public Class ResultadoCancelacion
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        <System.NonSerializedAttribute()>
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        Private UUIDField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()>
        Private EstatusField As String

        <Global.System.ComponentModel.BrowsableAttribute(False)>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        ''' <summary>
        ''' This is a String, whereas SolicitudCancelaTimbrado sends Guid values. To match a result
        ''' with a requested Guid, parse this string or compare it against each Guid's text form
        ''' rather than using direct equality.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=True)>
        Public Property UUID() As String
            Get
                Return Me.UUIDField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.UUIDField, value) <> True) Then
                    Me.UUIDField = value
                    Me.RaisePropertyChanged("UUID")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Optional: a result without an Estatus element deserializes with Nothing here, not an
        ''' empty string.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>
        Public Property Estatus() As String
            Get
                Return Me.EstatusField
            End Get
            Set(ByVal value As String)
                ' The reference comparison means that reassigning an equal but separate string
                ' still raises "Estatus".
                If (Object.ReferenceEquals(Me.EstatusField, value) <> True) Then
                    Me.EstatusField = value
                    Me.RaisePropertyChanged("Estatus")
                End If
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' The request body for TimbraXML. IsWrapped puts the body members inside a SolicitudTimbraXML
    ''' element in the given namespace, ordered ClaveEmisor (0), ComprobanteXML (1), RFC (2) and
    ''' TransaccionID (3). The members are public fields with no change notification.
    ''' EditorBrowsable(Advanced) can hide the class from IntelliSense listings.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
        System.Diagnostics.DebuggerStepThroughAttribute(), _
        System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
        System.ServiceModel.MessageContractAttribute(WrapperName:="SolicitudTimbraXML", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=True)>
    Public Class SolicitudTimbraXML

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>
        Public ClaveEmisor As String

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=1)>
        Public ComprobanteXML As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.ComprobanteXML

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=2)>
        Public RFC As String

        ''' <summary>
        ''' A Long defaults to 0, so an unset TransaccionID is still sent, with the value 0.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=3)>
        Public TransaccionID As Long

        ''' <summary>
        ''' Creates an empty message whose fields are filled one at a time; any field left unset is
        ''' sent as Nothing or 0.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The parameters follow the body Order; every field is assigned directly, with no
        ''' validation, so Nothing arguments pass straight through.
        ''' </summary>
        Public Sub New(ByVal ClaveEmisor As String, ByVal ComprobanteXML As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.ComprobanteXML, ByVal RFC As String, ByVal TransaccionID As Long)
            MyBase.New()
            Me.ClaveEmisor = ClaveEmisor
            Me.ComprobanteXML = ComprobanteXML
            Me.RFC = RFC
            Me.TransaccionID = TransaccionID
        End Sub
    End Class

    ''' <summary>
    ''' The TimbraXML response body: Advertencias, ComprobanteXML and TransaccionID inside a
    ''' RespuestaTimbraXML wrapper, in that order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
        System.Diagnostics.DebuggerStepThroughAttribute(), _
        System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
        System.ServiceModel.MessageContractAttribute(WrapperName:="RespuestaTimbraXML", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=True)>
    Public Class RespuestaTimbraXML

        ''' <summary>
        ''' When the response carries no Advertencias element, this field stays Nothing rather than
        ''' an empty list, so check for Nothing before iterating.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>
        Public Advertencias As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.AdvertenciasValidacion

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=1)>
        Public ComprobanteXML As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.ComprobanteXML

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=2)>
        Public TransaccionID As Long

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Assigns the list reference as given; the message and the caller then share the same
        ''' AdvertenciasValidacion instance.
        ''' </summary>
        Public Sub New(ByVal Advertencias As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.AdvertenciasValidacion, ByVal ComprobanteXML As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.ComprobanteXML, ByVal TransaccionID As Long)
            MyBase.New()
            Me.Advertencias = Advertencias
            Me.ComprobanteXML = ComprobanteXML
            Me.TransaccionID = TransaccionID
        End Sub
    End Class

    ''' <summary>
    ''' The CancelaTimbrado request: ClaveEmisor, the Guids to cancel, RFC and TransaccionID,
    ''' wrapped in a SolicitudCancelaTimbrado element in Order 0 to 3.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
        System.Diagnostics.DebuggerStepThroughAttribute(), _
        System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
        System.ServiceModel.MessageContractAttribute(WrapperName:="SolicitudCancelaTimbrado", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=True)>
    Public Class SolicitudCancelaTimbrado

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>
        Public ClaveEmisor As String

        ''' <summary>
        ''' An array of Guids. Each Guid is written in its standard text form; the
        ''' ResultadoCancelacion entries returned for them carry UUIDs as strings.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=1)>
        Public ListadoCancelar As Global.System.Guid()

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=2)>
        Public RFC As String

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=3)>
        Public TransaccionID As Long

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Stores the array reference itself, so changes the caller makes to that array before the
        ''' message is sent show up in the request.
        ''' </summary>
        Public Sub New(ByVal ClaveEmisor As String, ByVal ListadoCancelar As Global.System.Guid(), ByVal RFC As String, ByVal TransaccionID As Long)
            MyBase.New()
            Me.ClaveEmisor = ClaveEmisor
            Me.ListadoCancelar = ListadoCancelar
            Me.RFC = RFC
            Me.TransaccionID = TransaccionID
        End Sub
    End Class

    ''' <summary>
    ''' The CancelaTimbrado response: a ListaResultadoCancelacion and a TransaccionID, wrapped in a
    ''' RespuestaCancelaTimbrado element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
        System.Diagnostics.DebuggerStepThroughAttribute(), _
        System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
        System.ServiceModel.MessageContractAttribute(WrapperName:="RespuestaCancelaTimbrado", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=True)>
    Public Class RespuestaCancelaTimbrado

        ''' <summary>
        ''' Nothing when the element is absent. Otherwise it holds ResultadoCancelacion entries to
        ''' be matched against the requested Guids by UUID text.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>
        Public Resultado As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.ListaResultadoCancelacion

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=1)>
        Public TransaccionID As Long

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Takes the result list and transaction number in wire order; like the other message
        ''' constructors, it copies references and values without checks.
        ''' </summary>
        Public Sub New(ByVal Resultado As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.ListaResultadoCancelacion, ByVal TransaccionID As Long)
            MyBase.New()
            Me.Resultado = Resultado
            Me.TransaccionID = TransaccionID
        End Sub
    End Class

    ''' <summary>
    ''' The ObtenerTimbrado request, with five body members in Order 0 to 4: ClaveEmisor, RFC,
    ''' TransaccionID, TransaccionOriginal and UUID, inside a SolicitudObtenerTimbrado wrapper.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
        System.Diagnostics.DebuggerStepThroughAttribute(), _
        System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
        System.ServiceModel.MessageContractAttribute(WrapperName:="SolicitudObtenerTimbrado", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=True)>
    Public Class SolicitudObtenerTimbrado

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>
        Public ClaveEmisor As String

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=1)>
        Public RFC As String

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=2)>
        Public TransaccionID As Long

        ''' <summary>
        ''' A second Long, separate from TransaccionID. Leaving it unset sends 0, because a Long
        ''' cannot be Nothing.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=3)>
        Public TransaccionOriginal As Long

        ''' <summary>
        ''' Unlike ListadoCancelar in the cancel request, this UUID is a plain String, so no Guid
        ''' formatting is applied to it.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=4)>
        Public UUID As String

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The argument order mirrors the body Order; swapping TransaccionID and
        ''' TransaccionOriginal compiles silently because both are Long.
        ''' </summary>
        Public Sub New(ByVal ClaveEmisor As String, ByVal RFC As String, ByVal TransaccionID As Long, ByVal TransaccionOriginal As Long, ByVal UUID As String)
            MyBase.New()
            Me.ClaveEmisor = ClaveEmisor
            Me.RFC = RFC
            Me.TransaccionID = TransaccionID
            Me.TransaccionOriginal = TransaccionOriginal
            Me.UUID = UUID
        End Sub
    End Class

    ''' <summary>
    ''' The ObtenerTimbrado response: a ComprobanteXML and a TransaccionID inside a
    ''' RespuestaObtenerTimbrado wrapper, Order 0 then 1.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
        System.Diagnostics.DebuggerStepThroughAttribute(), _
        System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
        System.ServiceModel.MessageContractAttribute(WrapperName:="RespuestaObtenerTimbrado", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=True)>
    Public Class RespuestaObtenerTimbrado

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>
        Public ComprobanteXML As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.ComprobanteXML

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=1)>
        Public TransaccionID As Long

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Sets both body members; the parameterless constructor above leaves ComprobanteXML as
        ''' Nothing and TransaccionID as 0.
        ''' </summary>
        Public Sub New(ByVal ComprobanteXML As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Timbrado.ComprobanteXML, ByVal TransaccionID As Long)
            MyBase.New()
            Me.ComprobanteXML = ComprobanteXML
            Me.TransaccionID = TransaccionID
        End Sub
    End Class

End Namespace
