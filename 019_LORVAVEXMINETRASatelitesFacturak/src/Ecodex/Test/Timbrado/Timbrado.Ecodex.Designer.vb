Namespace Ecodex.Test.Timbrado
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="FallaServicio", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI"),  _
     System.SerializableAttribute()>  _
    Public Class FallaServicio
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        Private RFCField As String
        
        Private NumeroField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DescripcionField As String
        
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
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="FallaValidacion", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI"),  _
     System.SerializableAttribute()>  _
    Public Class FallaValidacion
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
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
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ResultadoCancelacion", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI"),  _
     System.SerializableAttribute()>  _
    Public Class ResultadoCancelacion
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        Private UUIDField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EstatusField As String
        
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
        Public Property UUID() As String
            Get
                Return Me.UUIDField
            End Get
            Set
                If (Object.ReferenceEquals(Me.UUIDField, value) <> true) Then
                    Me.UUIDField = value
                    Me.RaisePropertyChanged("UUID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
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
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SolicitudTimbraXML", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=true)>  _
    Public Class SolicitudTimbraXML
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>  _
        Public ClaveEmisor As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=1)>  _
        Public ComprobanteXML As ComprobanteXML
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=2)>  _
        Public RFC As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=3)>  _
        Public TransaccionID As Long
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal ClaveEmisor As String, ByVal ComprobanteXML As ComprobanteXML, ByVal RFC As String, ByVal TransaccionID As Long)
            MyBase.New
            Me.ClaveEmisor = ClaveEmisor
            Me.ComprobanteXML = ComprobanteXML
            Me.RFC = RFC
            Me.TransaccionID = TransaccionID
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="RespuestaTimbraXML", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=true)>  _
    Public Class RespuestaTimbraXML
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>  _
        Public Advertencias As AdvertenciasValidacion
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=1)>  _
        Public ComprobanteXML As ComprobanteXML
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=2)>  _
        Public TransaccionID As Long
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Advertencias As AdvertenciasValidacion, ByVal ComprobanteXML As ComprobanteXML, ByVal TransaccionID As Long)
            MyBase.New
            Me.Advertencias = Advertencias
            Me.ComprobanteXML = ComprobanteXML
            Me.TransaccionID = TransaccionID
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SolicitudCancelaTimbrado", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=true)>  _
    Public Class SolicitudCancelaTimbrado
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>  _
        Public ClaveEmisor As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=1)>  _
        Public ListadoCancelar() As System.Guid
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=2)>  _
        Public RFC As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=3)>  _
        Public TransaccionID As Long
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal ClaveEmisor As String, ByVal ListadoCancelar() As System.Guid, ByVal RFC As String, ByVal TransaccionID As Long)
            MyBase.New
            Me.ClaveEmisor = ClaveEmisor
            Me.ListadoCancelar = ListadoCancelar
            Me.RFC = RFC
            Me.TransaccionID = TransaccionID
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="RespuestaCancelaTimbrado", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=true)>  _
    Public Class RespuestaCancelaTimbrado
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>  _
        Public Resultado As ListaResultadoCancelacion
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=1)>  _
        Public TransaccionID As Long
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Resultado As ListaResultadoCancelacion, ByVal TransaccionID As Long)
            MyBase.New
            Me.Resultado = Resultado
            Me.TransaccionID = TransaccionID
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="RespuestaObtenerTimbrado", WrapperNamespace:="http://Ecodex.WS.Model/2011/CFDI", IsWrapped:=true)>  _
    Public Class RespuestaObtenerTimbrado
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=0)>  _
        Public ComprobanteXML As ComprobanteXML
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://Ecodex.WS.Model/2011/CFDI", Order:=1)>  _
        Public TransaccionID As Long
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal ComprobanteXML As ComprobanteXML, ByVal TransaccionID As Long)
            MyBase.New
            Me.ComprobanteXML = ComprobanteXML
            Me.TransaccionID = TransaccionID
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class TimbradoClient
        Inherits System.ServiceModel.ClientBase(Of LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Timbrado.Timbrado)
        Implements LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Timbrado.Timbrado
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function TimbraXML(ByVal request As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Timbrado.SolicitudTimbraXML) As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Timbrado.RespuestaTimbraXML Implements LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Timbrado.Timbrado.TimbraXML
            Return MyBase.Channel.TimbraXML(request)
        End Function
        
        Public Function TimbraXML(ByVal ClaveEmisor As String, ByRef ComprobanteXML As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Timbrado.ComprobanteXML, ByVal RFC As String, ByRef TransaccionID As Long) As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Timbrado.AdvertenciasValidacion
            Dim inValue As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Timbrado.SolicitudTimbraXML = New LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Timbrado.SolicitudTimbraXML()
            inValue.ClaveEmisor = ClaveEmisor
            inValue.ComprobanteXML = ComprobanteXML
            inValue.RFC = RFC
            inValue.TransaccionID = TransaccionID
            Dim retVal As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Timbrado.RespuestaTimbraXML = CType(Me,LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Timbrado.Timbrado).TimbraXML(inValue)
            ComprobanteXML = retVal.ComprobanteXML
            TransaccionID = retVal.TransaccionID
            Return retVal.Advertencias
        End Function
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function CancelaTimbrado(ByVal request As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Timbrado.SolicitudCancelaTimbrado) As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Timbrado.RespuestaCancelaTimbrado Implements LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Timbrado.Timbrado.CancelaTimbrado
            Return MyBase.Channel.CancelaTimbrado(request)
        End Function
        
        Public Function CancelaTimbrado(ByVal ClaveEmisor As String, ByVal ListadoCancelar() As System.Guid, ByVal RFC As String, ByRef TransaccionID As Long) As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Timbrado.ListaResultadoCancelacion
            Dim inValue As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Timbrado.SolicitudCancelaTimbrado = New LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Timbrado.SolicitudCancelaTimbrado()
            inValue.ClaveEmisor = ClaveEmisor
            inValue.ListadoCancelar = ListadoCancelar
            inValue.RFC = RFC
            inValue.TransaccionID = TransaccionID
            Dim retVal As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Timbrado.RespuestaCancelaTimbrado = CType(Me,LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Timbrado.Timbrado).CancelaTimbrado(inValue)
            TransaccionID = retVal.TransaccionID
            Return retVal.Resultado
        End Function
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function ObtenerTimbrado(ByVal request As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Timbrado.SolicitudObtenerTimbrado) As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Timbrado.RespuestaObtenerTimbrado Implements LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Timbrado.Timbrado.ObtenerTimbrado
            Return MyBase.Channel.ObtenerTimbrado(request)
        End Function
        
        Public Function ObtenerTimbrado(ByVal ClaveEmisor As String, ByVal RFC As String, ByRef TransaccionID As Long, ByVal TransaccionOriginal As Long, ByVal UUID As String) As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Timbrado.ComprobanteXML
            Dim inValue As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Timbrado.SolicitudObtenerTimbrado = New LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Timbrado.SolicitudObtenerTimbrado()
            inValue.ClaveEmisor = ClaveEmisor
            inValue.RFC = RFC
            inValue.TransaccionID = TransaccionID
            inValue.TransaccionOriginal = TransaccionOriginal
            inValue.UUID = UUID
            Dim retVal As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Timbrado.RespuestaObtenerTimbrado = CType(Me,LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Timbrado.Timbrado).ObtenerTimbrado(inValue)
            TransaccionID = retVal.TransaccionID
            Return retVal.ComprobanteXML
        End Function
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function Ecodex_Test_Timbrado_Timbrado_ObtenerHoraServidor(ByVal request As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Timbrado.SolicitudHora) As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Timbrado.RespuestaHoraSistema Implements LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Timbrado.Timbrado.ObtenerHoraServidor
            Return MyBase.Channel.ObtenerHoraServidor(request)
        End Function
        
        Public Function ObtenerHoraServidor(ByVal TransaccionID As Long) As String
            Dim inValue As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Timbrado.SolicitudHora = New LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Timbrado.SolicitudHora()
            inValue.TransaccionID = TransaccionID
            Dim retVal As LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Timbrado.RespuestaHoraSistema = CType(Me,LORVAVEX.MINETRA.Satelites.Facturak.Ecodex.Test.Timbrado.Timbrado).ObtenerHoraServidor(inValue)
            Return retVal.FechaHora
        End Function
    End Class
End Namespace

Namespace Ecodex.Timbrado
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ComprobanteXML", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI"),  _
     System.SerializableAttribute()>  _
    Public Class ComprobanteXML
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DatosXMLField As String
        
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
        Public Property DatosXML() As String
            Get
                Return Me.DatosXMLField
            End Get
            Set
                If (Object.ReferenceEquals(Me.DatosXMLField, value) <> true) Then
                    Me.DatosXMLField = value
                    Me.RaisePropertyChanged("DatosXML")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
