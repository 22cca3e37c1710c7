' Holds the data contracts that a client of a SOAP service sends and receives, plus
' ClientesClient, the proxy that calls the service through its Clientes channel. A caller fills a
' request: an RFC string, a SolicitudRegistroCliente or a SolicitudTokenCertificado. The matching
' ClientesClient overload wraps that request in a message object and sends it through the
' interface-typed method to MyBase.Channel. It then unwraps one member of the reply. Each data
' contract class here follows one pattern: every property except ExtensionData raises
' PropertyChanged only when the new value differs. ExtensionData keeps XML elements the contract
' does not know, so they survive a read-then-send round trip.
Namespace Ecodex.Clientes
    
    ''' <summary>
    ''' ClientesClient.TokenCertificado returns this type. The XML name and namespace come from
    ''' DataContractAttribute, so renaming the class in code leaves the wire format alone, while
    ''' changing Name or Namespace stops it matching the service's messages.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ClaveCertificado", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI"),  _
     System.SerializableAttribute()>  _
    Public Class ClaveCertificado
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' NonSerialized keeps this out of [Serializable] formatters. The DataContractSerializer
        ''' fills and reads it through IExtensibleDataObject.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' The field has no OptionalField, unlike the two dates. With IsRequired:=true on UUID, the
        ''' DataContractSerializer rejects a message lacking the element instead of leaving
        ''' Guid.Empty.
        ''' </summary>
        Private UUIDField As System.Guid
        
        ''' <summary>
        ''' An absent date stays at Date's default (DateTime.MinValue), so a caller cannot tell a
        ''' missing element from that value.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FechaCreacionField As Date
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FechaExpiracionField As Date
        
        ''' <summary>
        ''' The Advanced browsable state hides this from ordinary member lists. Its setter assigns
        ''' unconditionally and raises no PropertyChanged, unlike the contract properties.
        ''' </summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' UUID has no Order, so it is written before the ordered members: UUID, then FechaCreacion
        ''' (1), then FechaExpiracion (2).
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property UUID() As System.Guid
            Get
                Return Me.UUIDField
            End Get
            Set
                ' Guid.Equals compares values, so setting the same UUID again raises no event.
                If (Me.UUIDField.Equals(value) <> true) Then
                    Me.UUIDField = value
                    Me.RaisePropertyChanged("UUID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public Property FechaCreacion() As Date
            Get
                Return Me.FechaCreacionField
            End Get
            Set
                ' Date.Equals compares ticks and ignores Kind. Setting the same instant with a
                ' different Kind is therefore not a change: the old value and its Kind are kept
                ' and no event fires.
                If (Me.FechaCreacionField.Equals(value) <> true) Then
                    Me.FechaCreacionField = value
                    Me.RaisePropertyChanged("FechaCreacion")
                End If
            End Set
        End Property
        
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
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' RaiseEvent does nothing when no handler is attached, so setters need no null check.
        ''' Being Protected, a derived class can raise it for its own members.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' RFC and Numero must be present in the XML. The five text members are optional and are
    ''' written in Order 2 to 6 after RFC (no Order) and Numero (1).
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="FallaValidacion", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI"),  _
     System.SerializableAttribute()>  _
    Public Class FallaValidacion
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Required on the wire by IsRequired:=true on RFC; a message without it fails
        ''' deserialization.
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
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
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
                ' ReferenceEquals compares string instances, not text. Two different String
                ' objects with equal text count as a change and raise PropertyChanged, while
                ' assigning Nothing over Nothing raises nothing.
                If (Object.ReferenceEquals(Me.RFCField, value) <> true) Then
                    Me.RFCField = value
                    Me.RaisePropertyChanged("RFC")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=1)>  _
        Public Property Numero() As Integer
            Get
                Return Me.NumeroField
            End Get
            Set
                ' Integer.Equals compares values: setting 7 over 7 raises nothing, but 7 over 0
                ' does.
                If (Me.NumeroField.Equals(value) <> true) Then
                    Me.NumeroField = value
                    Me.RaisePropertyChanged("Numero")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Descripcion through Evento share the reference-based change check used by RFC. Their
        ''' Order values fix their element sequence.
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
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' ClientesClient.Registrar takes this as its input and wraps it in SolicitudRegistroCliente1
    ''' before sending. All three members are optional.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="SolicitudRegistroCliente", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI"),  _
     System.SerializableAttribute()>  _
    Public Class SolicitudRegistroCliente
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EmisorField As Emisor
        
        ''' <summary>
        ''' When the element is absent, both Long members stay 0.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IntegradorField As Long
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TransaccionIdField As Long
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' No member of this class sets Order, so the DataContractSerializer writes them
        ''' alphabetically: Emisor, Integrador, TransaccionId. Renaming a property can reorder the
        ''' XML.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Emisor() As Emisor
            Get
                Return Me.EmisorField
            End Get
            Set
                ' Reassigning the same Emisor instance raises no event, even if that object's
                ' contents changed in between.
                If (Object.ReferenceEquals(Me.EmisorField, value) <> true) Then
                    Me.EmisorField = value
                    Me.RaisePropertyChanged("Emisor")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Integrador() As Long
            Get
                Return Me.IntegradorField
            End Get
            Set
                If (Me.IntegradorField.Equals(value) <> true) Then
                    Me.IntegradorField = value
                    Me.RaisePropertyChanged("Integrador")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property TransaccionId() As Long
            Get
                Return Me.TransaccionIdField
            End Get
            Set
                If (Me.TransaccionIdField.Equals(value) <> true) Then
                    Me.TransaccionIdField = value
                    Me.RaisePropertyChanged("TransaccionId")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' ClientesClient.TokenCertificado takes this as its input. Both members are optional and
    ''' unordered, so they are written alphabetically: ClaveEmisor, then RFC.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="SolicitudTokenCertificado", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI"),  _
     System.SerializableAttribute()>  _
    Public Class SolicitudTokenCertificado
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ClaveEmisorField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RFCField As String
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ClaveEmisor() As String
            Get
                Return Me.ClaveEmisorField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ClaveEmisorField, value) <> true) Then
                    Me.ClaveEmisorField = value
                    Me.RaisePropertyChanged("ClaveEmisor")
                End If
            End Set
        End Property
        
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
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' This is a message contract, not a data contract. IsWrapped puts the body members inside one
    ''' RespuestaEstatusCuenta wrapper element, in Order 0, 1, 2. Its members are public fields with
    ''' no change notification.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="RespuestaEstatusCuenta", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=true)>  _
    Public Class RespuestaEstatusCuenta
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>  _
        Public Estatus As CuentaEstatus
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=1)>  _
        Public ListaCertificados As ListaCertificados
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=2)>  _
        Public TransaccionID As Long
        
        ''' <summary>
        ''' Leaves Estatus and ListaCertificados as Nothing and TransaccionID as 0.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The parameters share the field names, so Me. is needed to assign the fields rather than
        ''' the parameters themselves.
        ''' </summary>
        Public Sub New(ByVal Estatus As CuentaEstatus, ByVal ListaCertificados As ListaCertificados, ByVal TransaccionID As Long)
            MyBase.New
            Me.Estatus = Estatus
            Me.ListaCertificados = ListaCertificados
            Me.TransaccionID = TransaccionID
        End Sub
    End Class
    
    ''' <summary>
    ''' ClientBase(Of Clientes) owns the channel. Each service operation appears twice: an
    ''' Advanced-hidden interface implementation that takes and returns wrapper messages, and a
    ''' public overload that takes and returns the inner objects.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class ClientesClient
        Inherits System.ServiceModel.ClientBase(Of Clientes)
        Implements Clientes
        
        ''' <summary>
        ''' Uses the application's configured endpoint for the Clientes contract. It fails when
        ''' configuration holds none, or more than one, for that contract.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' The given address replaces the one in the named endpoint configuration; the binding
        ''' still comes from configuration.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Needs no configuration file: the binding and address are supplied directly.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EstatusCuenta(ByVal request As SolicitudEstatusCuenta) As RespuestaEstatusCuenta Implements Clientes.EstatusCuenta
            ' Passes the request to the channel unchanged. Service faults and communication
            ' failures surface to the caller as exceptions.
            Return MyBase.Channel.EstatusCuenta(request)
        End Function
        
        ''' <summary>
        ''' TransaccionID is both input and output: it goes out in the request and is overwritten
        ''' from the reply. For example, a caller passing 0 whose reply carries 42 ends up holding
        ''' 42. ListaCertificados is output only; its incoming value is ignored.
        ''' </summary>
        Public Function EstatusCuenta(ByVal RFC As String, ByRef TransaccionID As Long, ByRef ListaCertificados As ListaCertificados) As CuentaEstatus
            Dim inValue As SolicitudEstatusCuenta = New SolicitudEstatusCuenta()
            inValue.RFC = RFC
            inValue.TransaccionID = TransaccionID
            ' The cast routes the call through the Clientes interface implementation, the same
            ' path the other overloads use.
            Dim retVal As RespuestaEstatusCuenta = CType(Me,Clientes).EstatusCuenta(inValue)
            ' The ByRef outputs are assigned only after the call returns. If the call throws, the
            ' caller's variables keep their earlier values.
            ListaCertificados = retVal.ListaCertificados
            TransaccionID = retVal.TransaccionID
            Return retVal.Estatus
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Ecodex_Clientes_Clientes_Registrar(ByVal request As SolicitudRegistroCliente1) As RespuestaRegistroCliente Implements Clientes.Registrar
            Return MyBase.Channel.Registrar(request)
        End Function
        
        Public Function Registrar(ByVal SolicitudRegistroCliente As SolicitudRegistroCliente) As ResultadoRegistroEmisor
            Dim inValue As SolicitudRegistroCliente1 = New SolicitudRegistroCliente1()
            inValue.SolicitudRegistroCliente = SolicitudRegistroCliente
            ' The cast is required: the class has no method named Registrar that accepts
            ' SolicitudRegistroCliente1. The interface member maps to
            ' Ecodex_Clientes_Clientes_Registrar.
            Dim retVal As RespuestaRegistroCliente = CType(Me,Clientes).Registrar(inValue)
            Return retVal.Respuesta
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Ecodex_Clientes_Clientes_TokenCertificado(ByVal request As SolicitudTokenCertificado1) As RespuestaSolicitudTokenCertificado Implements Clientes.TokenCertificado
            ' This implements Clientes.TokenCertificado under another name, leaving
            ' TokenCertificado for the overload that takes the inner request.
            Return MyBase.Channel.TokenCertificado(request)
        End Function
        
        Public Function TokenCertificado(ByVal SolicitudTokenCertificado As SolicitudTokenCertificado) As ClaveCertificado
            Dim inValue As SolicitudTokenCertificado1 = New SolicitudTokenCertificado1()
            inValue.SolicitudTokenCertificado = SolicitudTokenCertificado
            ' As in Registrar, the call goes through the interface because the implementing method
            ' carries a different name. Only the reply's ClaveCertificado member is returned.
            Dim retVal As RespuestaSolicitudTokenCertificado = CType(Me,Clientes).TokenCertificado(inValue)
            Return retVal.ClaveCertificado
        End Function
    End Class
End Namespace
