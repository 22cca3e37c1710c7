''' <summary>
''' Pairs a field name with a text value and a Type describing it. As a structure, each copy is
''' independent, and a default instance holds Nothing in all three members.
''' </summary>
Public Structure FieldValue
    Private _fieldName As String
    Private _fieldValue As String
    Private _fieldType As Type

    Public Property FieldName As String
        Get
            Return _fieldName
        End Get
        Set(ByVal Value As String)
            _fieldName = Value
        End Set
    End Property
    Public Property Value As String
        Get
            Return _fieldValue
        End Get
        Set(ByVal Value As String)
            _fieldValue = Value
        End Set
    End Property
    Public Property FieldType As Type
        Get
            Return _fieldType
        End Get
        Set(ByVal Value As Type)
            _fieldType = Value
        End Set
    End Property
End Structure
