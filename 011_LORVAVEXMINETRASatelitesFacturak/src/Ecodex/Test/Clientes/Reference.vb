' Defines XML data-contract classes for certificate details, two error records (FallaSesion and
' FallaServicio), an issuer record and a registration result that nests a ClaveCertificado. Each
' class keeps its values in private backing fields and exposes them through properties. A setter
' stores a new value only when it differs from the current one, then raises PropertyChanged so
' that observers see the change. DataContractSerializer reads and writes the DataMember properties
' in the order their Order settings give, and it keeps unknown elements in ExtensionData. The
' Serializable marking also lets formatter-based serialization work on the backing fields, where
' OptionalField and NonSerialized decide which fields may be absent or skipped.
Option Strict On
Option Explicit On


Namespace Ecodex.Test.Clientes
    
    ''' <summary>
    ''' The DataContract Name and Namespace fix the element name and namespace the serializer
    ''' expects, so renaming the class leaves the XML unchanged, but editing either argument breaks
    ''' matching. All four members are optional strings, and no date parsing happens here. They are
    ''' written as NoCertificado (no Order), FechaInicial, FechaFinal, Estatus. DebuggerStepThrough
    ''' makes the debugger step over these members.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="CertificadoCargado", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI"),  _
     System.SerializableAttribute()>  _
    Public Class CertificadoCargado
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' ExtensionDataObject is excluded from formatter-based serialization, so unknown elements
        ''' survive a DataContractSerializer read-then-write but are dropped by a formatter round
        ''' trip.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets formatter deserialization accept a stream without this field; the
        ''' field is then left as Nothing instead of the read failing.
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
        ''' On read, DataContractSerializer stores here every element that matches no DataMember,
        ''' and on write it emits them again. Keeping this property lets newer payloads pass through
        ''' unchanged. Browsable(false) hides it from property grids.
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
        ''' A member without Order is sorted ahead of every member that has one, so NoCertificado is
        ''' always the first element written.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property NoCertificado() As String
            Get
                Return Me.NoCertificadoField
            End Get
            Set
                ' ReferenceEquals compares instances, not text. Assigning a different String
                ' object with the same characters still replaces the field and raises
                ' PropertyChanged, while assigning Nothing over Nothing raises nothing.
                If (Object.ReferenceEquals(Me.NoCertificadoField, value) <> true) Then
                    Me.NoCertificadoField = value
                    Me.RaisePropertyChanged("NoCertificado")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Order 1 places FechaInicial directly after NoCertificado. The value stays a plain
        ''' string, so the format is whatever the sender put in the element.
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
        
        ''' <summary>
        ''' FechaFinal is compared with FechaInicial nowhere in this class, so a final value earlier
        ''' than the initial one is accepted as is.
        ''' </summary>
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
        ''' Order 3 makes Estatus the last element of CertificadoCargado.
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
        ''' Consumers such as data bindings subscribe here. The event carries only the property
        ''' name, not the old or new value.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' RaiseEvent is a no-op when nothing is subscribed, so no null check is needed. The name
        ''' passed must match the property name exactly, or listeners keyed on that name miss the
        ''' change.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' RFC is required, while Estatus (an Integer, unlike the String Estatus of CertificadoCargado)
    ''' and Descripcion are optional. Order gives RFC, Estatus, Descripcion.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="FallaSesion", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI"),  _
     System.SerializableAttribute()>  _
    Public Class FallaSesion
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' No OptionalField here, which mirrors IsRequired on the RFC property: formatter-based
        ''' deserialization expects this field in every stream.
        ''' </summary>
        Private RFCField As String
        
        ''' <summary>
        ''' If the Estatus element is absent, this stays 0, which reads the same as an explicit 0.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EstatusField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DescripcionField As String
        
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
        ''' With IsRequired, DataContractSerializer throws a SerializationException when reading XML
        ''' that lacks the RFC element. The check is on presence only, so an empty string passes.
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
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public Property Estatus() As Integer
            Get
                Return Me.EstatusField
            End Get
            Set
                ' Integer.Equals compares values. For example, setting 7 twice stores and notifies
                ' once; the second call changes nothing.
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
                ' Descripcion uses the same reference test as the other string setters, so only a
                ' distinct instance or a change to or from Nothing triggers the event.
                If (Object.ReferenceEquals(Me.DescripcionField, value) <> true) Then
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
    ''' Both RFC and Numero are required on read. Descripcion and Evento may be missing and then
    ''' stay Nothing. Element order is RFC, Numero, Descripcion, Evento.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="FallaServicio", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI"),  _
     System.SerializableAttribute()>  _
    Public Class FallaServicio
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        Private RFCField As String
        
        ''' <summary>
        ''' NumeroField is the only Integer backing field in the file without OptionalField,
        ''' matching IsRequired on Numero.
        ''' </summary>
        Private NumeroField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DescripcionField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EventoField As String
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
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
        ''' Because Numero is required, an absent element makes the read fail. A 0 after a
        ''' successful read therefore came from the XML, not from the Integer default.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=1)>  _
        Public Property Numero() As Integer
            Get
                Return Me.NumeroField
            End Get
            Set
                ' The value comparison means that reassigning the current number raises no
                ' PropertyChanged.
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
        
        ''' <summary>
        ''' Evento is optional and written last. Nothing in this class ties it to Numero or
        ''' Descripcion.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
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
    ''' Every member of Emisor is optional. RFC and RazonSocial carry no Order and are sorted by
    ''' ordinal name comparison: 'F' (0x46) sorts before 'a' (0x61), so RFC comes first. Nombre
    ''' (Order 2) and CorreoElectronico (Order 3) follow. There is no Order 1, and gaps in Order are
    ''' allowed.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Emisor", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI"),  _
     System.SerializableAttribute()>  _
    Public Class Emisor
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RFCField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RazonSocialField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NombreField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CorreoElectronicoField As String
        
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
        ''' Adding an Order to RFC or RazonSocial would move it behind all unordered members and
        ''' change the element sequence receivers see.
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
                ' Notification follows the reference test, so setting the same string instance
                ' again is silent.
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
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public Property CorreoElectronico() As String
            Get
                Return Me.CorreoElectronicoField
            End Get
            Set
                ' The address text is stored unchecked; any string, including an empty one, is
                ' accepted.
                If (Object.ReferenceEquals(Me.CorreoElectronicoField, value) <> true) Then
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
    ''' The result has an Integer Emisor, a Short Estatus and a required nested ClaveCertificado.
    ''' Emisor and Estatus have no Order and are sorted by name ('m' before 's'), so the elements
    ''' are Emisor, Estatus, ClaveCertificado.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ResultadoRegistroEmisor", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI"),  _
     System.SerializableAttribute()>  _
    Public Class ResultadoRegistroEmisor
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EmisorField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EstatusField As Short
        
        ''' <summary>
        ''' No OptionalField, matching IsRequired on ClaveCertificado: formatter-based
        ''' deserialization expects the nested object's field to be in the stream.
        ''' </summary>
        Private ClaveCertificadoField As ClaveCertificado
        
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
        ''' Inside this class the name Emisor refers to this Integer property, so using the Emisor
        ''' class type here requires qualifying it with its namespace.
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
        
        ''' <summary>
        ''' As a Short, Estatus holds -32768 through 32767. An XML value outside that range fails to
        ''' deserialize instead of being truncated.
        ''' </summary>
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
        ''' On read, a missing ClaveCertificado element throws a SerializationException. A present
        ''' element is read into a new ClaveCertificado, whose own required UUID is checked in turn.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true, Order:=2)>  _
        Public Property ClaveCertificado() As ClaveCertificado
            Get
                Return Me.ClaveCertificadoField
            End Get
            Set
                ' The test compares references, so a new ClaveCertificado with identical contents
                ' still raises PropertyChanged. Changes made inside the nested object do not raise
                ' this object's event, because no handler links the two.
                If (Object.ReferenceEquals(Me.ClaveCertificadoField, value) <> true) Then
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
    ''' UUID is the only required member. FechaCreacion and FechaExpiracion are optional Date values
    ''' that keep Date's default when absent. Unlike CertificadoCargado, the dates here are typed,
    ''' so malformed date text fails the read.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ClaveCertificado", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI"),  _
     System.SerializableAttribute()>  _
    Public Class ClaveCertificado
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' No OptionalField, matching IsRequired on UUID, so formatter streams must carry it.
        ''' </summary>
        Private UUIDField As System.Guid
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FechaCreacionField As Date
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FechaExpiracionField As Date
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property UUID() As System.Guid
            Get
                Return Me.UUIDField
            End Get
            Set
                ' Guid.Equals compares all 16 bytes, so assigning an equal Guid built separately
                ' is ignored.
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
                ' Date.Equals compares ticks only and ignores Kind. A value with Ticks = 100 and
                ' Kind Utc replacing Ticks = 100 with Kind Local leaves the field, and its Kind,
                ' unchanged, and no event fires.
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
                ' The same ticks-only comparison applies here. Nothing checks that FechaExpiracion
                ' falls after FechaCreacion.
                If (Me.FechaExpiracionField.Equals(value) <> true) Then
                    Me.FechaExpiracionField = value
                    Me.RaisePropertyChanged("FechaExpiracion")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Raised once per effective change of UUID, FechaCreacion or FechaExpiracion, each
        ''' identified by its property name.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected, so a derived class can announce changes to its own added properties through
        ''' the same event.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
