' Declares the data contracts that carry account status, uploaded certificates, issuer
' registration results and two fault shapes between this client and a CFDI web service. Each class
' serves two serializers: data contract attributes shape the XML exchanged with the service, and
' the Serializable attribute with OptionalField markers governs binary formatting. Every class
' follows the same pattern. A private backing field sits behind a public property whose setter
' stores the value and raises PropertyChanged only when the value differs. ExtensionData keeps XML
' elements the contract does not map, so they survive a read-then-write round trip through the
' data contract serializer.
Namespace Ecodex.Real.Clientes

    ''' <summary>
    ''' Holds the status reported for one account. It has three string members, RFC, Codigo and
    ''' Estatus, serialized in that order. RFC has no explicit Order and is written before the Order
    ''' 1 and Order 2 members. Nothing here parses or validates the strings, so callers must
    ''' interpret Codigo and Estatus themselves.
    ''' </summary>
    <System.Serializable(),
     System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"),
     System.Runtime.Serialization.DataContractAttribute(Name:="CuentaEstatus", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>
    Public Class CuentaEstatus
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Excluded from binary serialization. Unknown elements captured from XML are therefore
        ''' lost when an instance goes through a binary formatter, and are kept only on the data
        ''' contract path.
        ''' </summary>
        <System.NonSerialized()>
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' OptionalField lets a binary stream that lacks this field still deserialize, leaving the
        ''' field Nothing instead of failing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalField()>
        Private RFCField As String

        <System.Runtime.Serialization.OptionalField()>
        Private CodigoField As String

        <System.Runtime.Serialization.OptionalField()>
        Private EstatusField As String

        ''' <summary>
        ''' The data contract serializer fills this property with unmapped incoming elements and
        ''' writes them back out on serialization. Its setter raises no PropertyChanged, unlike the
        ''' data members.
        ''' </summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        ''' <summary>
        ''' No IsRequired flag, so a missing RFC element deserializes as Nothing rather than
        ''' throwing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property RFC() As String
            Get
                Return Me.RFCField
            End Get
            Set(ByVal value As String)
                ' Strings are compared by reference, not content. Assigning a different string
                ' instance with the same text still stores it and raises PropertyChanged, while
                ' assigning the same instance or Nothing over Nothing does not.
                If Not Object.ReferenceEquals(Me.RFCField, value) Then
                    Me.RFCField = value
                    Me.RaisePropertyChanged("RFC")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Order 1 places Codigo after RFC, which carries the default order. Changing these numbers
        ''' changes the element order the service sees.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>
        Public Property Codigo() As String
            Get
                Return Me.CodigoField
            End Get
            Set(ByVal value As String)
                If Not Object.ReferenceEquals(Me.CodigoField, value) Then
                    Me.CodigoField = value
                    Me.RaisePropertyChanged("Codigo")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Estatus is a string here, whereas FallaSesion uses an Integer for the same name. Values
        ''' cannot be copied between them without a conversion.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>
        Public Property Estatus() As String
            Get
                Return Me.EstatusField
            End Get
            Set(ByVal value As String)
                If Not Object.ReferenceEquals(Me.EstatusField, value) Then
                    Me.EstatusField = value
                    Me.RaisePropertyChanged("Estatus")
                End If
            End Set
        End Property

        ''' <summary>
        ''' In Visual Basic, RaiseEvent with no subscribers does nothing. Setters can therefore
        ''' raise this event even when no binding is attached.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected so derived types can announce changes. The name passed must match the property
        ''' name exactly, because bindings match on that string.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub

    End Class

    ''' <summary>
    ''' Serializes as a collection element whose children are each named CertificadoCargado. Because
    ''' it inherits List, all list operations are available, and Nothing items are not filtered out.
    ''' </summary>
    <System.Serializable(),
     System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"),
     System.Runtime.Serialization.CollectionDataContractAttribute(Name:="ListaCertificados", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI", ItemName:="CertificadoCargado")>
    Public Class ListaCertificados
        Inherits System.Collections.Generic.List(Of LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Real.Clientes.CertificadoCargado)
    End Class

    ''' <summary>
    ''' Describes one certificate known to the service: its number, validity bounds and status. The
    ''' bounds FechaInicial and FechaFinal are kept as raw strings, not dates, so no date format is
    ''' enforced on the way in or out.
    ''' </summary>
    <System.Serializable(),
     System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"),
     System.Runtime.Serialization.DataContractAttribute(Name:="CertificadoCargado", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>
    Public Class CertificadoCargado
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        <System.NonSerialized()>
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' Each optional string field here defaults to Nothing when absent from an older binary
        ''' stream.
        ''' </summary>
        <System.Runtime.Serialization.OptionalField()>
        Private NoCertificadoField As String

        <System.Runtime.Serialization.OptionalField()>
        Private FechaInicialField As String

        <System.Runtime.Serialization.OptionalField()>
        Private FechaFinalField As String

        <System.Runtime.Serialization.OptionalField()>
        Private EstatusField As String

        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        ''' <summary>
        ''' NoCertificado has no Order and is emitted first. FechaInicial, FechaFinal and Estatus
        ''' follow as Order 1, 2 and 3.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property NoCertificado() As String
            Get
                Return Me.NoCertificadoField
            End Get
            Set(ByVal value As String)
                ' As in the other string setters, the change check is by reference. Reassigning
                ' equal text in a new string instance raises a notification again.
                If Not Object.ReferenceEquals(Me.NoCertificadoField, value) Then
                    Me.NoCertificadoField = value
                    Me.RaisePropertyChanged("NoCertificado")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Being a string, this value is compared and stored as text. Any date comparison must
        ''' first parse it in the caller.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>
        Public Property FechaInicial() As String
            Get
                Return Me.FechaInicialField
            End Get
            Set(ByVal value As String)
                If Not Object.ReferenceEquals(Me.FechaInicialField, value) Then
                    Me.FechaInicialField = value
                    Me.RaisePropertyChanged("FechaInicial")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Paired with FechaInicial as the end of the certificate's validity. Nothing ties the two
        ''' together, so an end before the start is accepted as is.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>
        Public Property FechaFinal() As String
            Get
                Return Me.FechaFinalField
            End Get
            Set(ByVal value As String)
                If Not Object.ReferenceEquals(Me.FechaFinalField, value) Then
                    Me.FechaFinalField = value
                    Me.RaisePropertyChanged("FechaFinal")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Order 3 makes this the last element of CertificadoCargado.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>
        Public Property Estatus() As String
            Get
                Return Me.EstatusField
            End Get
            Set(ByVal value As String)
                If Not Object.ReferenceEquals(Me.EstatusField, value) Then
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
    ''' Carries session failure details: the RFC, an integer status and a description. RFC is the
    ''' only required member, so XML without it fails to deserialize, while a missing Estatus leaves
    ''' 0.
    ''' </summary>
    <System.Serializable(),
     System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"),
     System.Runtime.Serialization.DataContractAttribute(Name:="FallaSesion", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>
    Public Class FallaSesion
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        <System.NonSerialized()>
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' No OptionalField marker, matching IsRequired on RFC. A binary stream lacking this field
        ''' fails to deserialize instead of defaulting.
        ''' </summary>
        Private RFCField As String

        ''' <summary>
        ''' An integer, so an absent value reads as 0 and cannot be told apart from a status
        ''' explicitly sent as 0.
        ''' </summary>
        <System.Runtime.Serialization.OptionalField()>
        Private EstatusField As Integer

        <System.Runtime.Serialization.OptionalField()>
        Private DescripcionField As String

        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        ''' <summary>
        ''' IsRequired makes the data contract serializer throw a SerializationException when the
        ''' RFC element is missing from incoming XML.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=True)>
        Public Property RFC() As String
            Get
                Return Me.RFCField
            End Get
            Set(ByVal value As String)
                If Not Object.ReferenceEquals(Me.RFCField, value) Then
                    Me.RFCField = value
                    Me.RaisePropertyChanged("RFC")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>
        Public Property Estatus() As Integer
            Get
                Return Me.EstatusField
            End Get
            Set(ByVal value As Integer)
                ' Integers are compared by value. Setting the current number again raises nothing,
                ' unlike the string properties, which compare by instance.
                If Not Me.EstatusField.Equals(value) Then
                    Me.EstatusField = value
                    Me.RaisePropertyChanged("Estatus")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>
        Public Property Descripcion() As String
            Get
                Return Me.DescripcionField
            End Get
            Set(ByVal value As String)
                If Not Object.ReferenceEquals(Me.DescripcionField, value) Then
                    Me.DescripcionField = value
                    Me.RaisePropertyChanged("Descripcion")
                End If
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub

    End Class

    ''' <summary>
    ''' Carries service failure details. RFC and Numero are required, Descripcion and Evento are
    ''' optional, and they are serialized as RFC, Numero, Descripcion, Evento by their Order values.
    ''' </summary>
    <System.Serializable(),
     System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"),
     System.Runtime.Serialization.DataContractAttribute(Name:="FallaServicio", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>
    Public Class FallaServicio
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        <System.NonSerialized()>
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' Required on both paths: no OptionalField for binary streams, and IsRequired on the data
        ''' member for XML.
        ''' </summary>
        Private RFCField As String

        ''' <summary>
        ''' Also lacks OptionalField, because Numero is required. An old binary stream without it is
        ''' rejected rather than read as 0.
        ''' </summary>
        Private NumeroField As Integer

        <System.Runtime.Serialization.OptionalField()>
        Private DescripcionField As String

        <System.Runtime.Serialization.OptionalField()>
        Private EventoField As String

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
                If Not Object.ReferenceEquals(Me.RFCField, value) Then
                    Me.RFCField = value
                    Me.RaisePropertyChanged("RFC")
                End If
            End Set
        End Property

        ''' <summary>
        ''' With IsRequired, a missing Numero element throws during deserialization, so a parsed
        ''' fault always carries an explicit number, even if that number is 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=True, Order:=1)>
        Public Property Numero() As Integer
            Get
                Return Me.NumeroField
            End Get
            Set(ByVal value As Integer)
                If Not Me.NumeroField.Equals(value) Then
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
                If Not Object.ReferenceEquals(Me.DescripcionField, value) Then
                    Me.DescripcionField = value
                    Me.RaisePropertyChanged("Descripcion")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Evento is the last element (Order 3) and may be absent, leaving Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>
        Public Property Evento() As String
            Get
                Return Me.EventoField
            End Get
            Set(ByVal value As String)
                If Not Object.ReferenceEquals(Me.EventoField, value) Then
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
    ''' Describes an issuer by RFC, business name, name and email. RFC and RazonSocial both lack an
    ''' Order and are written first in ordinal name order. Nombre (Order 2) and CorreoElectronico
    ''' (Order 3) follow, and no member uses Order 1.
    ''' </summary>
    <System.Serializable(),
     System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"),
     System.Runtime.Serialization.DataContractAttribute(Name:="Emisor", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>
    Public Class Emisor
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        <System.NonSerialized()>
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        <System.Runtime.Serialization.OptionalField()>
        Private RFCField As String

        <System.Runtime.Serialization.OptionalField()>
        Private RazonSocialField As String

        <System.Runtime.Serialization.OptionalField()>
        Private NombreField As String

        <System.Runtime.Serialization.OptionalField()>
        Private CorreoElectronicoField As String

        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        ''' <summary>
        ''' Shares the default order with RazonSocial. Ordinal comparison puts RFC first because
        ''' uppercase F (70) sorts before lowercase a (97).
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property RFC() As String
            Get
                Return Me.RFCField
            End Get
            Set(ByVal value As String)
                If Not Object.ReferenceEquals(Me.RFCField, value) Then
                    Me.RFCField = value
                    Me.RaisePropertyChanged("RFC")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Renaming this property or RFC could swap their element order on the wire, since their
        ''' relative position comes from name sorting, not from an Order value.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property RazonSocial() As String
            Get
                Return Me.RazonSocialField
            End Get
            Set(ByVal value As String)
                If Not Object.ReferenceEquals(Me.RazonSocialField, value) Then
                    Me.RazonSocialField = value
                    Me.RaisePropertyChanged("RazonSocial")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Order 2 with no Order 1 member. Only the relative order matters, so the gap has no
        ''' effect on output.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>
        Public Property Nombre() As String
            Get
                Return Me.NombreField
            End Get
            Set(ByVal value As String)
                If Not Object.ReferenceEquals(Me.NombreField, value) Then
                    Me.NombreField = value
                    Me.RaisePropertyChanged("Nombre")
                End If
            End Set
        End Property

        ''' <summary>
        ''' No format check is made on the address; any string, including Nothing, is stored.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>
        Public Property CorreoElectronico() As String
            Get
                Return Me.CorreoElectronicoField
            End Get
            Set(ByVal value As String)
                If Not Object.ReferenceEquals(Me.CorreoElectronicoField, value) Then
                    Me.CorreoElectronicoField = value
                    Me.RaisePropertyChanged("CorreoElectronico")
                End If
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub

    End Class

    ''' <summary>
    ''' Returned when an issuer is registered. It holds an integer issuer id, a short status code
    ''' and a required ClaveCertificado. Emisor and Estatus share the default order and are written
    ''' alphabetically (Emisor, then Estatus) before ClaveCertificado at Order 2.
    ''' </summary>
    <System.Serializable(),
     System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"),
     System.Runtime.Serialization.DataContractAttribute(Name:="ResultadoRegistroEmisor", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>
    Public Class ResultadoRegistroEmisor
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        <System.NonSerialized()>
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' The issuer is held as an Integer id, not an Emisor object, despite sharing that type's
        ''' name. An absent value reads as 0.
        ''' </summary>
        <System.Runtime.Serialization.OptionalField()>
        Private EmisorField As Integer

        ''' <summary>
        ''' Short holds only -32768 to 32767. A larger status in the XML fails to deserialize rather
        ''' than being truncated.
        ''' </summary>
        <System.Runtime.Serialization.OptionalField()>
        Private EstatusField As Short

        ''' <summary>
        ''' Not marked OptionalField because the matching data member is required. The nested object
        ''' must also be binary-serializable, which ClaveCertificado is through its Serializable
        ''' attribute.
        ''' </summary>
        Private ClaveCertificadoField As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Real.Clientes.ClaveCertificado

        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        ''' <summary>
        ''' Emisor sorts before Estatus ordinally ('m' 109 before 's' 115), which fixes their
        ''' element order.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property Emisor() As Integer
            Get
                Return Me.EmisorField
            End Get
            Set(ByVal value As Integer)
                If Not Me.EmisorField.Equals(value) Then
                    Me.EmisorField = value
                    Me.RaisePropertyChanged("Emisor")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Value comparison on a Short. Setting the same code twice raises one notification, not
        ''' two.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property Estatus() As Short
            Get
                Return Me.EstatusField
            End Get
            Set(ByVal value As Short)
                If Not Me.EstatusField.Equals(value) Then
                    Me.EstatusField = value
                    Me.RaisePropertyChanged("Estatus")
                End If
            End Set
        End Property

        ''' <summary>
        ''' IsRequired means incoming XML must contain the ClaveCertificado element, or
        ''' deserialization throws.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=True, Order:=2)>
        Public Property ClaveCertificado() As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Real.Clientes.ClaveCertificado
            Get
                Return Me.ClaveCertificadoField
            End Get
            Set(ByVal value As LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Ecodex.Real.Clientes.ClaveCertificado)
                ' The comparison is by object reference. Changing a member of the current
                ' ClaveCertificado instance raises no event here; the nested object raises its own
                ' PropertyChanged instead.
                If Not Object.ReferenceEquals(Me.ClaveCertificadoField, value) Then
                    Me.ClaveCertificadoField = value
                    Me.RaisePropertyChanged("ClaveCertificado")
                End If
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub

    End Class

    ''' <summary>
    ''' A certificate key: a required Guid plus creation and expiry timestamps. All three members
    ''' are value types, so absent optional dates read as DateTime.MinValue rather than Nothing.
    ''' </summary>
    <System.Serializable(),
     System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"),
     System.Runtime.Serialization.DataContractAttribute(Name:="ClaveCertificado", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI")>
    Public Class ClaveCertificado
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        <System.NonSerialized()>
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' Required on the binary path as well, so streams without a UUID are rejected. Guid.Empty
        ''' is still a storable value.
        ''' </summary>
        Private UUIDField As System.Guid

        <System.Runtime.Serialization.OptionalField()>
        Private FechaCreacionField As DateTime

        <System.Runtime.Serialization.OptionalField()>
        Private FechaExpiracionField As DateTime

        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        ''' <summary>
        ''' IsRequired forces the UUID element to be present in XML. A present but empty Guid is
        ''' still accepted.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=True)>
        Public Property UUID() As System.Guid
            Get
                Return Me.UUIDField
            End Get
            Set(ByVal value As System.Guid)
                ' Guid equality compares all 16 bytes, so only a genuinely different identifier
                ' raises the event.
                If Not Me.UUIDField.Equals(value) Then
                    Me.UUIDField = value
                    Me.RaisePropertyChanged("UUID")
                End If
            End Set
        End Property

        ''' <summary>
        ''' When omitted from incoming XML, this stays at DateTime.MinValue, which callers should
        ''' treat as "not supplied".
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>
        Public Property FechaCreacion() As DateTime
            Get
                Return Me.FechaCreacionField
            End Get
            Set(ByVal value As DateTime)
                ' DateTime.Equals compares ticks only and ignores Kind. Replacing a Local value
                ' with a Utc value of the same ticks stores nothing and raises no event.
                If Not Me.FechaCreacionField.Equals(value) Then
                    Me.FechaCreacionField = value
                    Me.RaisePropertyChanged("FechaCreacion")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Like FechaCreacion, an absent value leaves MinValue. Nothing here checks that expiry
        ''' falls after creation.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>
        Public Property FechaExpiracion() As DateTime
            Get
                Return Me.FechaExpiracionField
            End Get
            Set(ByVal value As DateTime)
                If Not Me.FechaExpiracionField.Equals(value) Then
                    Me.FechaExpiracionField = value
                    Me.RaisePropertyChanged("FechaExpiracion")
                End If
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Creates a new PropertyChangedEventArgs on every change. Handlers receive this instance
        ''' as sender and can read the new value from the named property.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub

    End Class

End Namespace
