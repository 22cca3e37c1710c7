' Defines CuentaEstatus, a data contract carrying three optional strings (RFC, Codigo, Estatus) in
' the same XML namespace as the service contracts. Each property raises PropertyChanged on change,
' and ExtensionData keeps unknown elements for round trips.
Namespace Ecodex.Test.Clientes
    
    ''' <summary>
    ''' All three members are optional: a missing element leaves its property as Nothing instead of
    ''' failing deserialization.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="CuentaEstatus", [Namespace]:="http://Ecodex.WS.Model/2011/CFDI"),  _
     System.SerializableAttribute()>  _
    Public Class CuentaEstatus
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' NonSerialized keeps this out of [Serializable] formatters. The DataContractSerializer
        ''' uses it through IExtensibleDataObject.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RFCField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CodigoField As String
        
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
        
        ''' <summary>
        ''' RFC has no Order, so it is written before Codigo (1) and Estatus (2).
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property RFC() As String
            Get
                Return Me.RFCField
            End Get
            Set
                ' ReferenceEquals compares instances: a different String with equal text still
                ' raises PropertyChanged, while Nothing over Nothing does not.
                If (Object.ReferenceEquals(Me.RFCField, value) <> true) Then
                    Me.RFCField = value
                    Me.RaisePropertyChanged("RFC")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public Property Codigo() As String
            Get
                Return Me.CodigoField
            End Get
            Set
                If (Object.ReferenceEquals(Me.CodigoField, value) <> true) Then
                    Me.CodigoField = value
                    Me.RaisePropertyChanged("Codigo")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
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
        
        ''' <summary>
        ''' RaiseEvent does nothing when no handler is attached, so setters need no null check.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
