' Describes one grouping record as settable properties, and names each field's key twice: as
' constants in DataBaseFieldName and as overridable getters in FieldNames that return the same
' literals. The two maps are independent copies, so editing a key in one leaves the other
' unchanged. Counter and Total appear in neither map.
Namespace Entity
Public Class CLS_AgrupacionesInfo

    ''' <summary>
    ''' Constants can be used where a compile-time value is required, such as attribute arguments,
    ''' which FieldNames' instance getters cannot supply.
    ''' </summary>
    Public Class DataBaseFieldName

        Public Const Id As String = "Num_Doc"
        Public Const Nombre As String = "Nombre"
        Public Const Descripcion As String = "Descripcion"
        Public Const PrintFormaName As String = "PrintFormaName"
        Public Const ParentId As String = "ParentId"
        Public Const Origen As String = "Origen"
        Public Const TipoComprobante As String = "TipoComprobante"
        Public Const IsDefault As String = "IsDefault"
        Sub New()

        End Sub
    End Class

    ''' <summary>
    ''' Needs an instance; a derived class can override any getter to map a property to another key
    ''' without touching the constants.
    ''' </summary>
    Public Class FieldNames

        Public Overridable ReadOnly Property Id() As String
            Get
                Return "Num_Doc"
            End Get
        End Property

        Public Overridable ReadOnly Property Nombre() As String
            Get
                Return "Nombre"
            End Get
        End Property

        Public Overridable ReadOnly Property IsDefault() As String
            Get
                Return "IsDefault"
            End Get

        End Property

        Public Overridable ReadOnly Property Descripcion() As String
            Get
                Return "Descripcion"
            End Get
        End Property

        Public Overridable ReadOnly Property PrintFormaName() As String
            Get
                Return "PrintFormaName"
            End Get
        End Property

        Public Overridable ReadOnly Property ParentId() As String
            Get
                Return "ParentId"
            End Get
        End Property

        Public Overridable ReadOnly Property Origen() As String
            Get
                Return "Origen"
            End Get
        End Property

        Public Overridable ReadOnly Property TipoComprobante() As String
            Get
                Return "TipoComprobante"
            End Get
        End Property

        Sub New()

        End Sub
    End Class

    Sub New()

    End Sub
    ''' <summary>
    ''' Integer properties start at 0 and IsDefault at False until set, so 0 is the only "not
    ''' assigned" marker for Id and ParentId.
    ''' </summary>
    Public Property Id() As Integer
    Public Property Nombre() As String
    Public Property IsDefault() As Boolean
    Public Property Descripcion() As String
    Public Property PrintFormaName As String
    Public Property ParentId() As Integer
    Public Property Origen() As String
    Public Property TipoComprobante() As String
    Public Property Counter() As Integer
    Public Property Total() As Double

End Class
End Namespace
