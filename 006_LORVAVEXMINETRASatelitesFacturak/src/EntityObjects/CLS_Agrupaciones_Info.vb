Namespace EntityObjects
''' -----------------------------------------------------------------------------
''' Project	 : MinetraLogic
''' Class	 : EntityObjects.CLS_Agrupaciones_Info
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' Mantiene la información relativa a la clase CLS_Agrupaciones
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Public Class CLS_Agrupaciones_Info
    ''' <summary>
    ''' Obtiene o establece el identificador.
    ''' </summary>
    ''' <value>Identificador del objeto.</value>
    ''' <remarks>
    ''' </remarks>
    Public Property Id() As String
        Get
            Return _Id
        End Get
        Set(ByVal value As String)
            _Id = value
        End Set
    End Property
    ''' <summary>
    ''' Id is a String here, not an Integer as in the other info classes, and it stays Nothing until
    ''' set.
    ''' </summary>
    Private _Id As String

    ''' <summary>
    ''' Obtiene o establece el descripcion.
    ''' </summary>
    ''' <value>Descripcion del objeto.</value>
    ''' <remarks>
    ''' </remarks>
    Public Property Descripcion() As String
        Get
            Return _Descripcion
        End Get
        Set(ByVal value As String)
            _Descripcion = value
        End Set
    End Property
    ''' <summary>
    ''' There is no initial value, so Descripcion is Nothing on a new object.
    ''' </summary>
    Private _Descripcion As String

    ''' -----------------------------------------------------------------------------
    ''' Class	 : CLS_Agrupaciones_Info
    ''' 
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Clase donde se guarda como string el nombre de cada campo.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Class FieldName

        ''' <summary>
        ''' Each constant equals its property name. Renaming a property does not change the field
        ''' name it is read from, so change both together.
        ''' </summary>
        Public Const Id As String = "Id"
        Public Const Descripcion As String = "Descripcion"

    End Class

End Class
End Namespace
