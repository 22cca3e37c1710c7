' Holds one document-type entry: a key, a type code, a description and two further values, with
' FieldName naming the column for each.
Namespace Entities.Zalrevik
    Public Class CLS_gTipoDocumentoInfo
        Private _Id As Integer
        Public Property Id() As Integer
            Get
                Return _Id
            End Get
            Set(ByVal value As Integer)
                _Id = value
            End Set
        End Property
        Private _TypeDocument As String
        Public Property TypeDocument() As String
            Get
                Return _TypeDocument
            End Get
            Set(ByVal value As String)
                _TypeDocument = value
            End Set
        End Property
        Private _Description As String
        Public Property Description() As String
            Get
                Return _Description
            End Get
            Set(ByVal Value As String)
                _Description = Value
            End Set
        End Property
        ''' <summary>
        ''' value1 and value2 are plain strings that nothing in this class interprets.
        ''' </summary>
        Private _value1 As String
        Public Property value1() As String
            Get
                Return _value1
            End Get
            Set(ByVal Value As String)
                _value1 = Value
            End Set
        End Property
        Private _value2 As String
        Public Property value2() As String
            Get
                Return _value2
            End Get
            Set(ByVal Value As String)
                _value2 = Value
            End Set
        End Property
        ''' <summary>
        ''' The constants Value1 and Value2 differ from the properties value1 and value2 only in
        ''' letter case, which VB ignores in identifiers. The column strings themselves are "Value1"
        ''' and "Value2".
        ''' </summary>
        Class FieldName
            Public Const Id As String = "NUM_DOC"
            Public Const TypeDocument As String = "TypeDocument"
            Public Const Description As String = "Description"
            Public Const Value1 As String = "Value1"
            Public Const Value2 As String = "Value2"
        End Class
    End Class
End Namespace
