' Declares seven record classes that the data contract serializer maps to and from XML elements in
' one shared contract namespace: a loaded-certificate record, an emitter record, a registration
' result that nests a certificate-key record, and the three Falla records, each carrying a
' required identifier string and number or status plus optional text. Every class follows the same
' scheme. Private backing fields hold the values. Public properties store a new value and call
' RaisePropertyChanged only when it differs. An ExtensionData slot keeps XML members the class
' does not know, so they survive a read-then-write cycle. Serializable and OptionalField let the
' same classes also pass through formatter serialization.
Option Strict On
Option Explicit On

Imports System
Imports System.Runtime.Serialization

Namespace Ecodex.Test.Clientes
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Serializable(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="CertificadoCargado", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>  _
    Partial Public Class CertificadoCargado
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' NonSerialized keeps this store out of formatter (Serializable) serialization. It is
        ''' filled and written back only by the data contract serializer, so unknown XML members
        ''' round-trip through that path but are dropped by a formatter copy.
        ''' </summary>
        <System.NonSerialized()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets a formatter stream that lacks this field still deserialize, leaving
        ''' it Nothing. In XML the member is optional because its DataMember does not set
        ''' IsRequired.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NoCertificadoField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FechaInicialField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FechaFinalField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EstatusField As String
        
        ''' <summary>
        ''' The compiler backs this event with the hidden PropertyChangedEvent delegate field, which
        ''' RaisePropertyChanged reads.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                ' The setter assigns without raising PropertyChanged, because this slot is
                ' serializer bookkeeping and has no property name to report.
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' With no Order, NoCertificado takes the default position before the members numbered 1 to
        ''' 3. The XML element sequence is therefore NoCertificado, FechaInicial, FechaFinal,
        ''' Estatus, and changing any Order value changes that sequence.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property NoCertificado() As String
            Get
                Return Me.NoCertificadoField
            End Get
            Set
                ' ReferenceEquals compares string instances, not text. A new string with the same
                ' characters is still stored and still raises the event. Assigning the same
                ' instance, or Nothing over Nothing, does nothing.
                If (Object.ReferenceEquals(Me.NoCertificadoField, value) <> true) Then
                    Me.NoCertificadoField = value
                    Me.RaisePropertyChanged("NoCertificado")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' The date is held as a plain String. It is neither parsed nor validated, so whatever text
        ''' arrives is passed on unchanged.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public Property FechaInicial() As String
            Get
                Return Me.FechaInicialField
            End Get
            Set
                If (Object.ReferenceEquals(Me.FechaInicialField, value) <> true) Then
                    Me.FechaInicialField = value
                    Me.RaisePropertyChanged("FechaInicial")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public Property FechaFinal() As String
            Get
                Return Me.FechaFinalField
            End Get
            Set
                If (Object.ReferenceEquals(Me.FechaFinalField, value) <> true) Then
                    Me.FechaFinalField = value
                    Me.RaisePropertyChanged("FechaFinal")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Estatus is a String here, while members of the same name elsewhere in this namespace are
        ''' Integer or Short. Each type is independent, and values cannot be copied between them
        ''' without conversion.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public Property Estatus() As String
            Get
                Return Me.EstatusField
            End Get
            Set
                If (Object.ReferenceEquals(Me.EstatusField, value) <> true) Then
                    Me.EstatusField = value
                    Me.RaisePropertyChanged("Estatus")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Copies the event delegate to a local before the null test, so a handler removed on
        ''' another thread between the test and the call cannot cause a null invocation. With no
        ''' subscribers the call is a no-op. Handlers run synchronously after the setter has already
        ''' stored the value, so an exception from a handler leaves the new value in place.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Serializable(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="FallaSesion", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>  _
    Partial Public Class FallaSesion
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerialized()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' This field has no OptionalField, so a formatter stream missing it fails to deserialize.
        ''' That matches the IsRequired rule on the RFC member in XML.
        ''' </summary>
        Private RFCField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EstatusField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DescripcionField As String
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' IsRequired makes the data contract serializer throw a SerializationException when the
        ''' RFC element is absent. Without an Order it is written first.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property RFC() As String
            Get
                Return Me.RFCField
            End Get
            Set
                If (Object.ReferenceEquals(Me.RFCField, value) <> true) Then
                    Me.RFCField = value
                    Me.RaisePropertyChanged("RFC")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Estatus is an Integer compared by value, so assigning 3 over 3 raises nothing. When the
        ''' optional element is absent the field keeps its default 0, which cannot be told apart
        ''' from a received 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public Property Estatus() As Integer
            Get
                Return Me.EstatusField
            End Get
            Set
                If (Me.EstatusField.Equals(value) <> true) Then
                    Me.EstatusField = value
                    Me.RaisePropertyChanged("Estatus")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public Property Descripcion() As String
            Get
                Return Me.DescripcionField
            End Get
            Set
                If (Object.ReferenceEquals(Me.DescripcionField, value) <> true) Then
                    Me.DescripcionField = value
                    Me.RaisePropertyChanged("Descripcion")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' This is the only point that fires PropertyChanged in this class. Each setter passes its
        ''' own property name as a literal, so renaming a property without updating the string
        ''' leaves bound listeners watching a name that never fires.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Serializable(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="FallaServicio", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>  _
    Partial Public Class FallaServicio
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerialized()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' RFCField and NumeroField below carry no OptionalField, so both must be present in a
        ''' formatter stream, as their DataMembers require them in XML.
        ''' </summary>
        Private RFCField As String
        
        Private NumeroField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DescripcionField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EventoField As String
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property RFC() As String
            Get
                Return Me.RFCField
            End Get
            Set
                If (Object.ReferenceEquals(Me.RFCField, value) <> true) Then
                    Me.RFCField = value
                    Me.RaisePropertyChanged("RFC")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Both RFC (default position) and Numero (Order 1) are required, giving the element
        ''' sequence RFC, Numero, Descripcion, Evento. Numero is a non-nullable Integer, so its
        ''' element must hold a parsable whole number.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=1)>  _
        Public Property Numero() As Integer
            Get
                Return Me.NumeroField
            End Get
            Set
                ' Integer.Equals compares values. Re-assigning the number already held neither
                ' stores nor notifies.
                If (Me.NumeroField.Equals(value) <> true) Then
                    Me.NumeroField = value
                    Me.RaisePropertyChanged("Numero")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public Property Descripcion() As String
            Get
                Return Me.DescripcionField
            End Get
            Set
                If (Object.ReferenceEquals(Me.DescripcionField, value) <> true) Then
                    Me.DescripcionField = value
                    Me.RaisePropertyChanged("Descripcion")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public Property Evento() As String
            Get
                Return Me.EventoField
            End Get
            Set
                ' As with every string member here, the comparison is by reference, so an equal
                ' but separate string still triggers a notification.
                If (Object.ReferenceEquals(Me.EventoField, value) <> true) Then
                    Me.EventoField = value
                    Me.RaisePropertyChanged("Evento")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' The same local-copy pattern as in the other classes. The method is Protected, so a
        ''' derived or partial part can raise the event for its own members through it.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Serializable(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Emisor", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>  _
    Partial Public Class Emisor
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerialized()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' All four Emisor fields carry OptionalField, and none of their DataMembers sets
        ''' IsRequired. An empty Emisor element, or a stream missing any field, still deserializes
        ''' with those values left Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RFCField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RazonSocialField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NombreField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CorreoElectronicoField As String
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' RFC and RazonSocial both lack an Order, so they share the first position and are
        ''' sequenced between themselves by name, ahead of Nombre (2) and CorreoElectronico (3). No
        ''' member uses Order 1, and that gap does not change the relative sequence.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property RFC() As String
            Get
                Return Me.RFCField
            End Get
            Set
                If (Object.ReferenceEquals(Me.RFCField, value) <> true) Then
                    Me.RFCField = value
                    Me.RaisePropertyChanged("RFC")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property RazonSocial() As String
            Get
                Return Me.RazonSocialField
            End Get
            Set
                If (Object.ReferenceEquals(Me.RazonSocialField, value) <> true) Then
                    Me.RazonSocialField = value
                    Me.RaisePropertyChanged("RazonSocial")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public Property Nombre() As String
            Get
                Return Me.NombreField
            End Get
            Set
                If (Object.ReferenceEquals(Me.NombreField, value) <> true) Then
                    Me.NombreField = value
                    Me.RaisePropertyChanged("Nombre")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' CorreoElectronico is stored as given, with no format check.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public Property CorreoElectronico() As String
            Get
                Return Me.CorreoElectronicoField
            End Get
            Set
                If (Object.ReferenceEquals(Me.CorreoElectronicoField, value) <> true) Then
                    Me.CorreoElectronicoField = value
                    Me.RaisePropertyChanged("CorreoElectronico")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Raises for whichever property name the setter supplies. Listeners receive this Emisor
        ''' instance as sender.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Serializable(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ResultadoRegistroEmisor", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>  _
    Partial Public Class ResultadoRegistroEmisor
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerialized()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' This member shares its name with the Emisor class but holds only an Integer, not an
        ''' Emisor record.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EmisorField As Integer
        
        ''' <summary>
        ''' Short covers -32768 to 32767. A wire value outside that range fails to deserialize
        ''' rather than being truncated.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EstatusField As Short
        
        ''' <summary>
        ''' This reference to the nested record has no OptionalField, so a formatter stream must
        ''' include it.
        ''' </summary>
        Private ClaveCertificadoField As ClaveCertificado
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Emisor and Estatus have no Order, so they are written first, Emisor before Estatus by
        ''' name, followed by ClaveCertificado at Order 2.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Emisor() As Integer
            Get
                Return Me.EmisorField
            End Get
            Set
                If (Me.EmisorField.Equals(value) <> true) Then
                    Me.EmisorField = value
                    Me.RaisePropertyChanged("Emisor")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Estatus() As Short
            Get
                Return Me.EstatusField
            End Get
            Set
                If (Me.EstatusField.Equals(value) <> true) Then
                    Me.EstatusField = value
                    Me.RaisePropertyChanged("Estatus")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' IsRequired demands the ClaveCertificado element, and the nested object is read through
        ''' its own contract, so its required UUID must also be present. The setter compares
        ''' references: changing fields on the object already held fires only the nested object's
        ''' own PropertyChanged, not this one.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=2)>  _
        Public Property ClaveCertificado() As ClaveCertificado
            Get
                Return Me.ClaveCertificadoField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ClaveCertificadoField, value) <> true) Then
                    Me.ClaveCertificadoField = value
                    Me.RaisePropertyChanged("ClaveCertificado")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' The local delegate copy guards against a concurrent unsubscribe. Handlers receive this
        ''' result object as sender.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Serializable(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ClaveCertificado", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>  _
    Partial Public Class ClaveCertificado
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerialized()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' The Guid field starts as Guid.Empty and stays so until UUID is assigned or deserialized.
        ''' </summary>
        Private UUIDField As System.Guid
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FechaCreacionField As Date
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FechaExpiracionField As Date
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' UUID is required in XML. Guid.Equals compares the full 128-bit value, so assigning an
        ''' equal Guid is ignored.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property UUID() As System.Guid
            Get
                Return Me.UUIDField
            End Get
            Set
                If (Me.UUIDField.Equals(value) <> true) Then
                    Me.UUIDField = value
                    Me.RaisePropertyChanged("UUID")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Date.Equals compares ticks only and ignores Kind. Assigning the same instant labelled
        ''' Utc instead of Local neither stores nor notifies, so the earlier Kind is kept. When the
        ''' optional element is absent the field stays at Date.MinValue.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public Property FechaCreacion() As Date
            Get
                Return Me.FechaCreacionField
            End Get
            Set
                If (Me.FechaCreacionField.Equals(value) <> true) Then
                    Me.FechaCreacionField = value
                    Me.RaisePropertyChanged("FechaCreacion")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Nothing here checks that FechaExpiracion falls after FechaCreacion. Both are stored
        ''' independently, with the same Kind-blind comparison.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public Property FechaExpiracion() As Date
            Get
                Return Me.FechaExpiracionField
            End Get
            Set
                If (Me.FechaExpiracionField.Equals(value) <> true) Then
                    Me.FechaExpiracionField = value
                    Me.RaisePropertyChanged("FechaExpiracion")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Fires PropertyChanged with the name given by the calling setter. It does nothing when no
        ''' handler is attached.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Serializable(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="FallaValidacion", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>  _
    Partial Public Class FallaValidacion
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerialized()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' RFCField and NumeroField below lack OptionalField, matching their required DataMembers.
        ''' The remaining text fields are optional in both formats.
        ''' </summary>
        Private RFCField As String
        
        Private NumeroField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DescripcionField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NodoField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AntecedenteField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SugerenciaField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EventoField As String
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' RFC is required and, having no Order, comes first. Its absence makes deserialization
        ''' throw a SerializationException.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property RFC() As String
            Get
                Return Me.RFCField
            End Get
            Set
                If (Object.ReferenceEquals(Me.RFCField, value) <> true) Then
                    Me.RFCField = value
                    Me.RaisePropertyChanged("RFC")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Numero is required at Order 1. Absent or non-numeric content fails deserialization,
        ''' while a received 0 is kept as 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=1)>  _
        Public Property Numero() As Integer
            Get
                Return Me.NumeroField
            End Get
            Set
                If (Me.NumeroField.Equals(value) <> true) Then
                    Me.NumeroField = value
                    Me.RaisePropertyChanged("Numero")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Orders 2 through 6 give the element sequence Descripcion, Nodo, Antecedente, Sugerencia,
        ''' Evento after RFC and Numero. Changing any Order value changes the XML layout.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public Property Descripcion() As String
            Get
                Return Me.DescripcionField
            End Get
            Set
                If (Object.ReferenceEquals(Me.DescripcionField, value) <> true) Then
                    Me.DescripcionField = value
                    Me.RaisePropertyChanged("Descripcion")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public Property Nodo() As String
            Get
                Return Me.NodoField
            End Get
            Set
                If (Object.ReferenceEquals(Me.NodoField, value) <> true) Then
                    Me.NodoField = value
                    Me.RaisePropertyChanged("Nodo")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Like the other optional text here, Antecedente stays Nothing when its element is
        ''' missing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=4)>  _
        Public Property Antecedente() As String
            Get
                Return Me.AntecedenteField
            End Get
            Set
                If (Object.ReferenceEquals(Me.AntecedenteField, value) <> true) Then
                    Me.AntecedenteField = value
                    Me.RaisePropertyChanged("Antecedente")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=5)>  _
        Public Property Sugerencia() As String
            Get
                Return Me.SugerenciaField
            End Get
            Set
                If (Object.ReferenceEquals(Me.SugerenciaField, value) <> true) Then
                    Me.SugerenciaField = value
                    Me.RaisePropertyChanged("Sugerencia")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=6)>  _
        Public Property Evento() As String
            Get
                Return Me.EventoField
            End Get
            Set
                If (Object.ReferenceEquals(Me.EventoField, value) <> true) Then
                    Me.EventoField = value
                    Me.RaisePropertyChanged("Evento")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' The same notification helper as the other classes. Setters call it only after storing
        ''' the changed value.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
End Namespace
