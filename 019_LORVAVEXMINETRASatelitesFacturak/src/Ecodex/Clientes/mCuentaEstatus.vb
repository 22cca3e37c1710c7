' Defines the data contracts that the data contract serializer reads and writes for an electronic
' invoicing service: account status, a list of loaded certificates, login and service fault
' details, issuer data and the issuer registration result. Each class stores its values in private
' fields behind properties. Each setter stores a value and raises PropertyChanged only when the
' new value is not the one already held, so bound views refresh once per actual change. DataMember
' attributes fix the order of the XML elements and mark which elements must be present when a
' message is read. ExtensionData holds any elements that a class does not declare.
' ListaCertificados adds no members to its generic list; its attribute only names each XML item
' CertificadoCargado.
Option Explicit On
Option Strict On
Imports System.Xml.Serialization
Imports System.ServiceModel

Namespace Ecodex.Clientes
''' <summary>
'''  la resolución del servidor al verificar las validaciones de usuario y contraseña
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.Runtime.Serialization.DataContractAttribute(Name:="CuentaEstatus", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")> _
Public Class CuentaEstatus
    Inherits Object
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
    ''' <summary>
    ''' Marked NonSerialized, so the Serializable formatter skips this field. Only the data contract
    ''' serializer uses it. That serializer stores here any XML elements it reads that match no
    ''' DataMember, so they can be written back unchanged when the object is sent again.
    ''' </summary>
    <System.NonSerialized()> _
    Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
    'Representación en cadena, del registro federal de contribuyentes 
    <System.Runtime.Serialization.OptionalField()> _
    Private RFCField As String
    'Codigo de la cuenta
    <System.Runtime.Serialization.OptionalField()> Private CodigoField As String
    'Estatus de la operación
    <System.Runtime.Serialization.OptionalField()> Private EstatusField As String
    ''' <summary>
    ''' Plain pass-through to the field. Unlike the data properties below, it raises no
    ''' PropertyChanged.
    ''' </summary>
    Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
        Get
            Return Me.extensionDataField
        End Get
        Set(value As System.Runtime.Serialization.ExtensionDataObject)
            Me.extensionDataField = value
        End Set
    End Property
    ''' <summary>
    ''' Has no Order, so it is written before Codigo (Order 1) and Estatus (Order 2). Changing any
    ''' Order value changes the element sequence that the other side of the exchange expects.
    ''' </summary>
    <Runtime.Serialization.DataMember()> _
    Public Property RFC() As String
        Get
            Return Me.RFCField
        End Get
        Set(value As String)
            ' Compares references, not text. Setting the same string object twice raises one
            ' event. Assigning a different string object with the same characters still counts as
            ' a change and raises PropertyChanged again. Setting Nothing when the field is already
            ' Nothing raises nothing.
            If (ReferenceEquals(Me.RFCField, value) <> True) Then
                Me.RFCField = value
                ' The name passed must match the property name exactly, or a listener bound to RFC
                ' will not refresh.
                Me.RaisePropertyChanged("RFC")
            End If
        End Set
    End Property
    <Runtime.Serialization.DataMember(Order:=1)> _
    Public Property Codigo() As String
        Get
            Return Me.CodigoField
        End Get
        Set(value As String)
            ' Follows the same reference rule as RFC. Clearing Codigo to Nothing from a
            ' non-Nothing value counts as a change and raises the event.
            If (ReferenceEquals(Me.CodigoField, value) <> True) Then
                Me.CodigoField = value
                Me.RaisePropertyChanged("Codigo")
            End If
        End Set
    End Property
    <Runtime.Serialization.DataMember(Order:=2)> _
    Public Property Estatus() As String
        Get
            Return Me.EstatusField
        End Get
        Set(value As String)
            ' The serializer also fills this property through the setter when it reads a message,
            ' so PropertyChanged fires during reading as well. A freshly created instance has no
            ' listeners yet at that point.
            If (ReferenceEquals(Me.EstatusField, value) <> True) Then
                Me.EstatusField = value
                Me.RaisePropertyChanged("Estatus")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Exposed as the INotifyPropertyChanged event. When nothing has subscribed, RaiseEvent in VB
    ''' simply does nothing, so setters are harmless without listeners.
    ''' </summary>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Protected, so a subclass can signal changes for its own members. Every setter in this class
    ''' funnels through here with its property name.
    ''' </summary>
    Protected Sub RaisePropertyChanged(propertyName As String)
        ' The sender is always this instance, and a new args object is built on each call, so a
        ' handler can read the changed value back through the sender.
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class
''' <summary>
'''  La resolución de la consulta
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.Runtime.Serialization.CollectionDataContractAttribute(Name:="ListaCertificados", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI", ItemName:="CertificadoCargado")> _
Public Class ListaCertificados
    Inherits System.Collections.Generic.List(Of CertificadoCargado)

End Class
''' <summary>
'''  la resolución del servidor al verificar las validaciones de usuario y contraseña
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.Runtime.Serialization.DataContractAttribute(Name:="CertificadoCargado", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")> _
Public Class CertificadoCargado
    Inherits Object
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
    ''' <summary>
    ''' Same round-trip store as in CuentaEstatus. The OptionalField fields below let an older
    ''' Serializable stream that lacks them still load, leaving those values as Nothing.
    ''' </summary>
    <System.NonSerialized()> _
    Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
    'Numero de certificado
    <System.Runtime.Serialization.OptionalField()> Private NoCertificadoField As String
    'Fecha inicial de vigencia del certificado
    <System.Runtime.Serialization.OptionalField()> Private FechaInicialField As String
    'Fecha final de vigencia del certificado
    <System.Runtime.Serialization.OptionalField()> Private FechaFinalField As String
    'Estatus de la operación
    <System.Runtime.Serialization.OptionalField()> Private EstatusField As String
    Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
        Get
            Return Me.extensionDataField
        End Get
        Set(value As System.Runtime.Serialization.ExtensionDataObject)
            Me.extensionDataField = value
        End Set
    End Property
    ''' <summary>
    ''' Elements are written in the order NoCertificado, FechaInicial, FechaFinal, Estatus. This
    ''' follows from the Order values: unset, then 1, 2 and 3.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Property NoCertificado() As String
        Get
            Return Me.NoCertificadoField
        End Get
        Set(value As String)
            If (Object.ReferenceEquals(Me.NoCertificadoField, value) <> True) Then
                Me.NoCertificadoField = value
                Me.RaisePropertyChanged("NoCertificado")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Both validity dates travel as raw strings. Nothing here parses them or checks that
    ''' FechaInicial falls before FechaFinal, so any date logic needs its own conversion.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(Order:=1)> _
    Public Property FechaInicial() As String
        Get
            Return Me.FechaInicialField
        End Get
        Set(value As String)
            If (Object.ReferenceEquals(Me.FechaInicialField, value) <> True) Then
                Me.FechaInicialField = value
                Me.RaisePropertyChanged("FechaInicial")
            End If
        End Set
    End Property
    ''' <summary>
    ''' FechaFinal is the third element because of its Order attribute, not because of where it is
    ''' declared in the class.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(Order:=2)> _
    Public Property FechaFinal() As String
        Get
            Return Me.FechaFinalField
        End Get
        Set(value As String)
            If (Object.ReferenceEquals(Me.FechaFinalField, value) <> True) Then
                Me.FechaFinalField = value
                Me.RaisePropertyChanged("FechaFinal")
            End If
        End Set
    End Property
    <System.Runtime.Serialization.DataMemberAttribute(Order:=3)> _
    Public Property Estatus() As String
        Get
            Return Me.EstatusField
        End Get
        Set(value As String)
            ' This Estatus is text and compares by reference, unlike the numeric Estatus in
            ' FallaSesion, which compares by value.
            If (Object.ReferenceEquals(Me.EstatusField, value) <> True) Then
                Me.EstatusField = value
                Me.RaisePropertyChanged("Estatus")
            End If
        End Set
    End Property
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Separate from the helper in CuentaEstatus; each class keeps its own event and its own
    ''' listeners.
    ''' </summary>
    Protected Sub RaisePropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class
''' <summary>
'''  Esta excepción solo se genera cuando el nombre de usuario, o la contraseña introducidos son incorrectos
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.Runtime.Serialization.DataContractAttribute(Name:="FallaSesion", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")> _
Public Class FallaSesion
    Inherits Object
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
    ''' <summary>
    ''' RFCField below lacks OptionalField, so a Serializable stream without it fails to load.
    ''' Estatus and Descripcion may be absent.
    ''' </summary>
    <System.NonSerialized()> _
    Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
    'Campo con valor "true" cuando la falla se produce por rfc y password incorrectos.
    Private RFCField As String
    'Codigo numérico para identificar el tipo de error.
    <System.Runtime.Serialization.OptionalField()> Private EstatusField As Integer
    'Cadena de caracteres que describe el tipo de error.
    <System.Runtime.Serialization.OptionalField()> Private DescripcionField As String
    Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
        Get
            Return Me.extensionDataField
        End Get
        Set(value As System.Runtime.Serialization.ExtensionDataObject)
            Me.extensionDataField = value
        End Set
    End Property
    ''' <summary>
    ''' IsRequired makes reading fail when the RFC element is absent, rather than leaving RFC as
    ''' Nothing.
    ''' </summary>
    <Runtime.Serialization.DataMember(IsRequired:=True)> _
    Public Property RFC() As String
        Get
            Return Me.RFCField
        End Get
        Set(value As String)
            If (ReferenceEquals(Me.RFCField, value) <> True) Then
                Me.RFCField = value
                Me.RaisePropertyChanged("RFC")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Holds a numeric error code. It is written second, after RFC, which has no Order.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(Order:=1)> _
    Public Property Estatus() As Integer
        Get
            Return Me.EstatusField
        End Get
        Set(value As Integer)
            ' Integers compare by value. On a new instance the field is 0, so setting Estatus to 0
            ' raises no event. Setting it to 5 raises one event, and setting 5 again raises none.
            If (Me.EstatusField.Equals(value) <> True) Then
                Me.EstatusField = value
                Me.RaisePropertyChanged("Estatus")
            End If
        End Set
    End Property
    <System.Runtime.Serialization.DataMemberAttribute(Order:=2)> _
    Public Property Descripcion() As String
        Get
            Return Me.DescripcionField
        End Get
        Set(value As String)
            If (Object.ReferenceEquals(Me.DescripcionField, value) <> True) Then
                Me.DescripcionField = value
                Me.RaisePropertyChanged("Descripcion")
            End If
        End Set
    End Property
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Sub RaisePropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class
''' <summary>
'''  El encabezado que informa sobre los errores que se producen por necesidades técnicas del servicio, este es un problema momentáneo y que debe resolver un operador del servicio
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.Runtime.Serialization.DataContractAttribute(Name:="FallaServicio", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")> _
Public Class FallaServicio
    Inherits Object
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
    ''' <summary>
    ''' RFC and Numero are both IsRequired and both lack OptionalField, so both must be present in
    ''' any message or stream that is read.
    ''' </summary>
    <System.NonSerialized()> _
    Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
    'Representación en cadena, del registro federal de contribuyentes, del emisor. Si este es menor a trece caracteres, se asume que en el campo no se proporcionó un rfc válido.
    Private RFCField As String
    'Número identificador del evento.
    Private NumeroField As Integer
    'Descripción del evento
    <System.Runtime.Serialization.OptionalField()> Private DescripcionField As String
    'Descripción del evento ya traducida al español, de requerirse una traducción diferente, el cliente debe referirse a la propiedad número como identificador de evento.
    <System.Runtime.Serialization.OptionalField()> Private EventoField As String
    Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
        Get
            Return Me.extensionDataField
        End Get
        Set(value As System.Runtime.Serialization.ExtensionDataObject)
            Me.extensionDataField = value
        End Set
    End Property
    ''' <summary>
    ''' The setter checks only reference identity, so an RFC shorter than thirteen characters is
    ''' stored and reported like any other value.
    ''' </summary>
    <Runtime.Serialization.DataMember(IsRequired:=True)> _
    Public Property RFC() As String
        Get
            Return Me.RFCField
        End Get
        Set(value As String)
            If (ReferenceEquals(Me.RFCField, value) <> True) Then
                Me.RFCField = value
                Me.RaisePropertyChanged("RFC")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Because Numero is required, a missing element makes reading fail instead of yielding 0. Any
    ''' 0 seen here was therefore actually sent.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=True, Order:=1)> _
    Public Property Numero() As Integer
        Get
            Return Me.NumeroField
        End Get
        Set(value As Integer)
            ' An Integer compared by value, as in FallaSesion. A repeated number raises no second
            ' event.
            If (Me.NumeroField.Equals(value) <> True) Then
                Me.NumeroField = value
                Me.RaisePropertyChanged("Numero")
            End If
        End Set
    End Property
    <System.Runtime.Serialization.DataMemberAttribute(Order:=2)> _
    Public Property Descripcion() As String
        Get
            Return Me.DescripcionField
        End Get
        Set(value As String)
            If (Object.ReferenceEquals(Me.DescripcionField, value) <> True) Then
                Me.DescripcionField = value
                Me.RaisePropertyChanged("Descripcion")
            End If
        End Set
    End Property
    <System.Runtime.Serialization.DataMemberAttribute(Order:=3)> _
    Public Property Evento() As String
        Get
            Return Me.EventoField
        End Get
        Set(value As String)
            If (Object.ReferenceEquals(Me.EventoField, value) <> True) Then
                Me.EventoField = value
                Me.RaisePropertyChanged("Evento")
            End If
        End Set
    End Property
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Sub RaisePropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class
''' <summary>
'''  Datos adicionales que son requeridos en todos los servicios contenidos en este WSD
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.Runtime.Serialization.DataContractAttribute(Name:="Emisor", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")> _
Public Class Emisor
    Inherits Object
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
    ''' <summary>
    ''' All four data fields are OptionalField and none is IsRequired. An Emisor whose fields are
    ''' all Nothing can therefore be written and read back without error.
    ''' </summary>
    <System.NonSerialized()> _
    Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
    'El RFC del emisor
    <System.Runtime.Serialization.OptionalField()> Private RFCField As String
    'La razón social vendría a ser el primer, segundo y tercer nombre o la razón social denominada en la cedula de identificación fiscal.
    <System.Runtime.Serialization.OptionalField()> Private RazonSocialField As String
    'Este nombre es el nombre comercial, alias o nombre de grupo que se identifica todas las empresas asociadas.
    <System.Runtime.Serialization.OptionalField()> Private NombreField As String
    'Correo electrónico de contacto
    <System.Runtime.Serialization.OptionalField()> Private CorreoElectronicoField As String
    Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
        Get
            Return Me.extensionDataField
        End Get
        Set(value As System.Runtime.Serialization.ExtensionDataObject)
            Me.extensionDataField = value
        End Set
    End Property
    ''' <summary>
    ''' RFC and RazonSocial both lack Order, so both come before Nombre and CorreoElectronico.
    ''' Between those two, the serializer's alphabetical rule for equal order decides.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Property RFC() As String
        Get
            Return Me.RFCField
        End Get
        Set(value As String)
            If (Object.ReferenceEquals(Me.RFCField, value) <> True) Then
                Me.RFCField = value
                Me.RaisePropertyChanged("RFC")
            End If
        End Set
    End Property
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Property RazonSocial() As String
        Get
            Return Me.RazonSocialField
        End Get
        Set(value As String)
            If (Object.ReferenceEquals(Me.RazonSocialField, value) <> True) Then
                Me.RazonSocialField = value
                Me.RaisePropertyChanged("RazonSocial")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Order jumps to 2 with no member at 1. Only the relative order matters, so the gap has no
    ''' effect on the written XML.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(Order:=2)> _
    Public Property Nombre() As String
        Get
            Return Me.NombreField
        End Get
        Set(value As String)
            If (Object.ReferenceEquals(Me.NombreField, value) <> True) Then
                Me.NombreField = value
                Me.RaisePropertyChanged("Nombre")
            End If
        End Set
    End Property
    <System.Runtime.Serialization.DataMemberAttribute(Order:=3)> _
    Public Property CorreoElectronico() As String
        Get
            Return Me.CorreoElectronicoField
        End Get
        Set(value As String)
            If (Object.ReferenceEquals(Me.CorreoElectronicoField, value) <> True) Then
                Me.CorreoElectronicoField = value
                Me.RaisePropertyChanged("CorreoElectronico")
            End If
        End Set
    End Property
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Sub RaisePropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class
''' <summary>
'''  Resolución del registro inicial del emisor
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.Runtime.Serialization.DataContractAttribute(Name:="ResultadoRegistroEmisor", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")> _
Public Class ResultadoRegistroEmisor
    Inherits Object
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
    ''' <summary>
    ''' Emisor and Estatus are value types that read as 0 when their elements are absent.
    ''' ClaveCertificado, by contrast, is required and must be present.
    ''' </summary>
    <System.NonSerialized()> _
    Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
    'El numero que identifica al emisor, esta clave es unica y definitiva en el sistema.
    <System.Runtime.Serialization.OptionalField()> Private EmisorField As Integer
    'Codigo de control interno para efectos de rastreo de errores.
    <System.Runtime.Serialization.OptionalField()> Private EstatusField As Short
    'Si el emisor no cuenta con llaves asignadas y se le va a asignar las llaves, la clave del certificado se va a fijar con la clave 00000000000000000000 y se puede continuar con el procedimiento de asignación de llaves, posterior a esto cuando el contribuyente requiera asignar el certificado se envia un mensaje notificado del vencimiento y se puede reasignar este certificado de empresa fiel o asignar un certificado SAT.
    Private ClaveCertificadoField As ClaveCertificado
    Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
        Get
            Return Me.extensionDataField
        End Get
        Set(value As System.Runtime.Serialization.ExtensionDataObject)
            Me.extensionDataField = value
        End Set
    End Property
    ''' <summary>
    ''' An Integer identifier. Because the element is not required, an absent one leaves 0, which
    ''' cannot be told apart from a 0 that was actually sent.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Property Emisor() As Integer
        Get
            Return Me.EmisorField
        End Get
        Set(value As Integer)
            If (Me.EmisorField.Equals(value) <> True) Then
                Me.EmisorField = value
                Me.RaisePropertyChanged("Emisor")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Typed as Short, so an Estatus value above 32767 in the XML fails to read rather than being
    ''' truncated.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Property Estatus() As Short
        Get
            Return Me.EstatusField
        End Get
        Set(value As Short)
            If (Me.EstatusField.Equals(value) <> True) Then
                Me.EstatusField = value
                Me.RaisePropertyChanged("Estatus")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Required, and written last by its Order.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=True, Order:=2)> _
    Public Property ClaveCertificado() As ClaveCertificado
        Get
            Return Me.ClaveCertificadoField
        End Get
        Set(value As ClaveCertificado)
            ' Compares references on an object type. Assigning a different ClaveCertificado
            ' instance always raises PropertyChanged, even when its contents match the stored one.
            If (Object.ReferenceEquals(Me.ClaveCertificadoField, value) <> True) Then
                Me.ClaveCertificadoField = value
                Me.RaisePropertyChanged("ClaveCertificado")
            End If
        End Set
    End Property
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Sub RaisePropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class
End Namespace
