' Defines the serializable shapes exchanged with a remote CFDI service in its 2011 CFDI model
' namespace, plus the event arguments that carry results of its asynchronous calls back to
' callers. Three data-contract classes (a validation failure and two request bodies) keep each
' member in a private backing field. Each exposes the field through a property whose setter raises
' PropertyChanged only when the stored value changes. A message-contract class maps a wrapped
' status response straight onto public fields. Three AsyncCompletedEventArgs subclasses keep an
' untyped results array and cast fixed positions to typed values, throwing the call's error first
' if it failed or was cancelled.
Option Strict On
Option Explicit On


Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Runtime.Serialization
Imports System.ServiceModel

Namespace Ecodex.Real.Clientes
    
    ''' <summary>
    ''' Describes one validation failure reported by the service. DataContractSerializer writes RFC
    ''' first because it has no Order, then Numero through Evento by Order 1 to 6, and it expects
    ''' incoming XML in that same element order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Serializable(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="FallaValidacion", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>  _
    Public Class FallaValidacion
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds XML elements the serializer did not recognise when reading, so writing the same
        ''' object back keeps them. NonSerialized leaves it out of the [Serializable] formatter
        ''' path, where only the plain fields below travel.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' RFCField and NumeroField lack OptionalField, so a version-tolerant formatter reading a
        ''' [Serializable] stream that omits them fails, while the five OptionalField strings below
        ''' may be absent.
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
        
        ''' <summary>
        ''' Browsable(false) hides this from property grids; its setter raises no PropertyChanged,
        ''' unlike every data property in this class.
        ''' </summary>
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' IsRequired means reading a FallaValidacion whose XML has no RFC element throws a
        ''' SerializationException instead of leaving the property Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property RFC() As String
            Get
                Return Me.RFCField
            End Get
            Set
                ' ReferenceEquals compares string instances, not text. Assigning a different
                ' String object with the same characters still stores it and raises
                ' PropertyChanged, while assigning the very same instance, or Nothing over
                ' Nothing, does nothing.
                If (Object.ReferenceEquals(Me.RFCField, value) <> true) Then
                    Me.RFCField = value
                    Me.RaisePropertyChanged("RFC")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Also required, so a missing element fails deserialization rather than silently leaving
        ''' the default 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=1)>  _
        Public Property Numero() As Integer
            Get
                Return Me.NumeroField
            End Get
            Set
                ' Value comparison for the Integer: with Numero at 5, setting 5 raises nothing,
                ' while setting 7 stores 7 and raises PropertyChanged with the name "Numero".
                If (Me.NumeroField.Equals(value) <> true) Then
                    Me.NumeroField = value
                    Me.RaisePropertyChanged("Numero")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Optional in XML: when the element is absent the property stays Nothing after reading.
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
        
        ''' <summary>
        ''' Raised synchronously on the thread that runs the setter. With no subscribers RaiseEvent
        ''' does nothing, so the setters work before anyone binds.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Takes the property name as a literal string, so renaming a property means updating the
        ''' matching string in its setter, otherwise listeners receive the old name.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Request body for registering a client. No member sets Order or IsRequired, so they are
    ''' written alphabetically as Emisor, Integrador, TransaccionId and each may be missing when
    ''' read.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Serializable(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="SolicitudRegistroCliente", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>  _
    Public Class SolicitudRegistroCliente
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EmisorField As Emisor
        
        ''' <summary>
        ''' Long members default to 0 when absent from the XML, so a 0 here cannot be told apart
        ''' from an omitted value.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IntegradorField As Long
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TransaccionIdField As Long
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Emisor() As Emisor
            Get
                Return Me.EmisorField
            End Get
            Set
                ' Compares object references, so replacing Emisor with a separate but
                ' equal-looking instance still raises PropertyChanged. Changing the existing
                ' Emisor in place raises nothing here.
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
                ' With Integrador at 0, assigning 0 raises nothing; assigning 42 stores it and
                ' notifies once with "Integrador".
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
                ' Same value check as Integrador; only an actual change of the Long triggers the
                ' "TransaccionId" notification.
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
    ''' Request body for a certificate token, identified by ClaveEmisor and RFC. Both are optional
    ''' strings, written in that alphabetical order because neither sets Order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Serializable(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="SolicitudTokenCertificado", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>  _
    Public Class SolicitudTokenCertificado
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ClaveEmisorField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RFCField As String
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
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
                ' The RFC here is a separate member from FallaValidacion.RFC: it is optional and
                ' carries no Order, so it follows ClaveEmisor in the XML.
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
    ''' Unlike the data contracts, this response maps onto SOAP through MessageContract. Its members
    ''' are public fields with no change notification, and the body is one RespuestaEstatusCuenta
    ''' wrapper element whose children appear by Order 0, 1, 2. EditorBrowsable Advanced hides the
    ''' type from default IntelliSense lists.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="RespuestaEstatusCuenta", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=true)>  _
    Public Class RespuestaEstatusCuenta
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>  _
        Public Estatus As CuentaEstatus
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=1)>  _
        Public ListaCertificados As ListaCertificados
        
        ''' <summary>
        ''' Order 2 places the transaction id last inside the wrapper, after Estatus and
        ''' ListaCertificados.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=2)>  _
        Public TransaccionID As Long
        
        ''' <summary>
        ''' Leaves Estatus and ListaCertificados at their type defaults and TransaccionID at 0 until
        ''' assigned.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Fills all three body members at once, in the same order they take in the message.
        ''' </summary>
        Public Sub New(ByVal Estatus As CuentaEstatus, ByVal ListaCertificados As ListaCertificados, ByVal TransaccionID As Long)
            MyBase.New
            Me.Estatus = Estatus
            Me.ListaCertificados = ListaCertificados
            Me.TransaccionID = TransaccionID
        End Sub
    End Class
    
    ''' <summary>
    ''' Carries the outcome of an asynchronous status call. The results array holds output values
    ''' first and the return value last: index 0 is ListaCertificados, 1 is TransaccionID and 2 is
    ''' the CuentaEstatus result. That layout differs from RespuestaEstatusCuenta, where Estatus
    ''' comes first.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class EstatusCuentaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' On success the results array must hold at least three entries in the order above.
        ''' Exception and cancelled go to the base class, which the getters consult before touching
        ''' results.
        ''' </summary>
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property ListaCertificados() As ListaCertificados
            Get
                ' RaiseExceptionIfNecessary throws a TargetInvocationException wrapping the call's
                ' error, or an InvalidOperationException when cancelled, so results is never read
                ' for a failed or cancelled call.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ListaCertificados)
            End Get
        End Property
        
        Public ReadOnly Property TransaccionID() As Long
            Get
                Me.RaiseExceptionIfNecessary
                ' CType converts the boxed entry at index 1 to Long. An entry that cannot be
                ' converted throws InvalidCastException.
                Return CType(Me.results(1),Long)
            End Get
        End Property
        
        Public ReadOnly Property Result() As CuentaEstatus
            Get
                Me.RaiseExceptionIfNecessary
                ' DirectCast requires the entry at index 2 to already be a CuentaEstatus, with no
                ' conversion attempted, unlike the CType calls above.
                Return DirectCast(Me.results(2),CuentaEstatus)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Outcome of an asynchronous registration call; its single result sits at index 0 of the
    ''' results array.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class RegistrarCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Throws the recorded error or cancellation before reading, so on success the caller gets
        ''' the ResultadoRegistroEmisor the call produced.
        ''' </summary>
        Public ReadOnly Property Result() As ResultadoRegistroEmisor
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ResultadoRegistroEmisor)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Outcome of an asynchronous token request; the ClaveCertificado result is the only entry, at
    ''' index 0.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class TokenCertificadoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ClaveCertificado
            Get
                Me.RaiseExceptionIfNecessary
                ' As with the other getters, reading Result after a failed call throws rather than
                ' returning Nothing.
                Return CType(Me.results(0),ClaveCertificado)
            End Get
        End Property
    End Class
End Namespace
