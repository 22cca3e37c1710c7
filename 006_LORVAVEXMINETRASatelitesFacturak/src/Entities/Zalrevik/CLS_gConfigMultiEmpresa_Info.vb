' Describes one company entry for multi-company work: a key, a project number, the company's RFC,
' its RazonSocial and a directory path, with FieldName giving the column for each. The object only
' stores these values.
Namespace Entities.Zalrevik
    Public Class CLS_gConfigMultiempresa_Info
        Private _Id As Integer
        Public Property Id() As Integer
            Get
                Return _Id
            End Get
            Set(ByVal value As Integer)
                _Id = value
            End Set
        End Property
        ''' <summary>
        ''' IdProject is a separate integer from Id and defaults to 0; nothing here links it to
        ''' another record.
        ''' </summary>
        Private _IdProject As Integer
        Public Property IdProject() As Integer
            Get
                Return _IdProject
            End Get
            Set(ByVal Value As Integer)
                _IdProject = Value
            End Set
        End Property
        Private _RFC As String
        Public Property RFC() As String
            Get
                Return _RFC
            End Get
            Set(ByVal Value As String)
                _RFC = Value
            End Set
        End Property
        Private _RazonSocial As String
        Public Property RazonSocial() As String
            Get
                Return _RazonSocial
            End Get
            Set(ByVal Value As String)
                _RazonSocial = Value
            End Set
        End Property
        ''' <summary>
        ''' Directory is stored exactly as given, with no path check or normalising.
        ''' </summary>
        Private _Directory As String
        Public Property Directory() As String
            Get
                Return _Directory
            End Get
            Set(ByVal Value As String)
                _Directory = Value
            End Set
        End Property

        Class FieldName
            Public Const Id As String = "NUM_DOC"
            Public Const IdProject As String = "IdProject"
            Public Const RFC As String = "RFC"
            Public Const RazonSocial As String = "RazonSocial"
            ''' <summary>
            ''' The column string is "Diretory", spelled differently from the property, so a row
            ''' must carry that exact column name for the value to map.
            ''' </summary>
            Public Const Directory As String = "Diretory"
        End Class
    End Class
End Namespace
