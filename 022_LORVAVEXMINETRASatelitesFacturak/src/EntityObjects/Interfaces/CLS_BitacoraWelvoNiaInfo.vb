' Represents one event record with a date, origin, event text, description, user and message, plus
' three nested sets of names. EventType gives fixed event texts, and DataBaseFieldName gives the
' names as constants. FieldNames returns the same names through overridable read-only properties,
' so a subclass can replace individual names, which the constants cannot allow. Both name sets
' pair Id with "Num_Doc".
Namespace EntityObjects.Interfaces
    Public Class CLS_BitacoraWelvoNiaInfo
        Public Property Id As Integer
        Public Property FechaDeEvento As Date
        Public Property Origen As String
        Public Property Evento As String
        Public Property Descripcion As String
        Public Property UsuarioEvento As String
        Public Property Message As String

        ''' <summary>
        ''' The event texts are full phrases with spaces, so an exact string comparison against
        ''' Evento needs the whole phrase.
        ''' </summary>
        Public Class EventType
            Public Const GeneraCtaContableCliente As String = "Genera CtaContable a Cliente"
            Public Const GeneraCtaContableProducto As String = "Genera CtaContable a Producto"

        End Class

        ''' <summary>
        ''' Constants are fixed at compile time and are copied into calling code.
        ''' </summary>
        Public Class DataBaseFieldName
            Public Const Id As String = "Num_Doc"
            Public Const FechaDeEvento As String = "FechaDeEvento"
            Public Const Origen As String = "Origen"
            Public Const Evento As String = "Evento"
            Public Const Descripcion As String = "Descripcion"
            Public Const UsuarioEvento As String = "UsuarioEvento"
            Public Const Message As String = "Message"
        End Class

        Public Class FieldNames
            ''' <summary>
            ''' Each property returns a fixed literal; the only way to change one is to override it
            ''' in a subclass.
            ''' </summary>
            Public Overridable ReadOnly Property Id As String
                Get
                    Return "Num_Doc"
                End Get
            End Property
            Public Overridable ReadOnly Property FechaDeEvento As String
                Get
                    Return "FechaDeEvento"
                End Get
            End Property
            Public Overridable ReadOnly Property Origen As String
                Get
                    Return "Origen"
                End Get
            End Property
            Public Overridable ReadOnly Property Evento As String
                Get
                    Return "Evento"
                End Get
            End Property
            Public Overridable ReadOnly Property Descripcion As String
                Get
                    Return "Descripcion"
                End Get
            End Property
            Public Overridable ReadOnly Property UsuarioEvento As String
                Get
                    Return "UsuarioEvento"
                End Get
            End Property
            ''' <summary>
            ''' Reached under the name Messsage; the value it returns matches
            ''' DataBaseFieldName.Message.
            ''' </summary>
            Public Overridable ReadOnly Property Messsage As String
                Get
                    Return "Message"
                End Get
            End Property

        End Class
    End Class
End Namespace
