' Holds a named group with a description and the month and year it belongs to, all as plain
' pass-through properties. Two nested classes name the same columns in different ways.
' DataBaseFieldName gives them as constants. FieldNames gives them as Overridable read-only
' properties, which need an instance but let a subclass return different names. Both map Id to
' "NUM_DOC".
Namespace Entity
Public Class CLS_GruposNombresInfo
    Private m_Id As Integer
    Private m_Nombre As String
    Private m_Descripcion As String
    ''' <summary>
    ''' MesGrupo and AnioGrupo default to 0 and accept any Integer; nothing here limits the month to
    ''' 1 to 12.
    ''' </summary>
    Private m_MesGrupo As Integer
    Private m_AnioGrupo As Integer

    Property Id() As Integer
        Get
            Return Me.m_Id
        End Get
        Set(ByVal Value As Integer)
            Me.m_Id = Value
        End Set
    End Property
    Property Nombre() As String
        Get
            Return Me.m_Nombre
        End Get
        Set(ByVal Value As String)
            Me.m_Nombre = Value
        End Set
    End Property
    Property Descripcion() As String
        Get
            Return Me.m_Descripcion
        End Get
        Set(ByVal Value As String)
            Me.m_Descripcion = Value
        End Set
    End Property
    Property MesGrupo() As Integer
        Get
            Return Me.m_MesGrupo
        End Get
        Set(ByVal Value As Integer)
            Me.m_MesGrupo = Value
        End Set
    End Property
    Property AnioGrupo() As Integer
        Get
            Return Me.m_AnioGrupo
        End Get
        Set(ByVal Value As Integer)
            Me.m_AnioGrupo = Value
        End Set
    End Property

#Region "Nombre de los campos en la tabla de la base de datos"
    Public Class DataBaseFieldName
        ''' <summary>
        ''' The Id property maps to the column "NUM_DOC".
        ''' </summary>
        Public Const Id = "NUM_DOC"
        Public Const Nombre = "Nombre"
        Public Const Descripcion = "Descripcion"
        Public Const MesGrupo = "MesGrupo"
        Public Const AnioGrupo = "AnioGrupo"

    End Class
#End Region
#Region "Field Names"
    Public Class FieldNames
        ''' <summary>
        ''' Each property returns a literal that matches the constant of the same name in
        ''' DataBaseFieldName. Nothing links the two classes, so a column rename must be made in
        ''' both places.
        ''' </summary>
        Public Overridable ReadOnly Property Id As String
            Get
                Return "NUM_DOC"
            End Get
        End Property
        Public Overridable ReadOnly Property Nombre As String
            Get
                Return "Nombre"
            End Get
        End Property
        Public Overridable ReadOnly Property Descripcion As String
            Get
                Return "Descripcion"
            End Get
        End Property
        Public Overridable ReadOnly Property MesGrupo As String
            Get
                Return "MesGrupo"
            End Get
        End Property
        Public Overridable ReadOnly Property AnioGrupo As String
            Get
                Return "AnioGrupo"
            End Get
        End Property
    End Class
#End Region
End Class
End Namespace
