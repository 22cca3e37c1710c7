' Holds one log entry: an event date, an Origen, an Evento, a description, the user who raised the
' event and a message. Column names are defined twice, as constants in DataBaseFieldName and as
' overridable read-only properties in FieldNames. Both sets map Id to Num_Doc and every other
' value to a name equal to its property. EventType holds two fixed text values for events.
Namespace EntityObjects.Interfaces
    Public Class CLS_BitacoraWelvoNiaInfo
#Region " Attributes "
        ''' <summary>
        ''' Each entry is plain state with no defaults, so FechaDeEvento reads as the Date default
        ''' until it is assigned.
        ''' </summary>
        Private _Id As Integer
        Private _FechaDeEvento As Date
        Private _Origen As String
        Private _Evento As String
        Private _Descripcion As String
        Private _UsuarioEvento As String
        Private _Message As String

#End Region

#Region " Properties "

        Public Property Id() As Integer
            Get
                Return _Id
            End Get
            Set(ByVal Value As Integer)
                _Id = Value
            End Set
        End Property

        Public Property FechaDeEvento() As Date
            Get
                Return _FechaDeEvento
            End Get
            Set(ByVal value As Date)
                _FechaDeEvento = value
            End Set
        End Property

        Public Property Origen() As String
            Get
                Return _Origen
            End Get
            Set(ByVal Value As String)
                _Origen = Value
            End Set
        End Property

        Public Property Evento() As String
            Get
                Return _Evento
            End Get
            Set(ByVal Value As String)
                _Evento = Value
            End Set
        End Property

        Public Property Descripcion() As String
            Get
                Return _Descripcion
            End Get
            Set(ByVal Value As String)
                _Descripcion = Value
            End Set
        End Property

        Public Property UsuarioEvento() As String
            Get
                Return _UsuarioEvento
            End Get
            Set(ByVal Value As String)
                _UsuarioEvento = Value
            End Set
        End Property

        Public Property Message() As String
            Get
                Return _Message
            End Get
            Set(ByVal Value As String)
                _Message = Value
            End Set
        End Property


#End Region

        Class EventType

            ''' <summary>
            ''' These values are full phrases containing spaces, so an ordinal string comparison
            ''' matches them only on identical text and case.
            ''' </summary>
            Public Const GeneraCtaContableCliente As String = "Genera CtaContable a Cliente"
            Public Const GeneraCtaContableProducto As String = "Genera CtaContable a Producto"

        End Class

        Class DataBaseFieldName
            ''' <summary>
            ''' Num_Doc here is written in mixed case, while the catalog classes use NUM_DOC.
            ''' </summary>
            Public Const Id As String = "Num_Doc"
            Public Const FechaDeEvento As String = "FechaDeEvento"
            Public Const Origen As String = "Origen"
            Public Const Evento As String = "Evento"
            Public Const Descripcion As String = "Descripcion"
            Public Const UsuarioEvento As String = "UsuarioEvento"
            Public Const Message As String = "Message"
        End Class

        Class FieldNames
            ''' <summary>
            ''' Unlike the constants in DataBaseFieldName, these are overridable instance
            ''' properties. A caller therefore needs a FieldNames instance, and a derived class can
            ''' return different column names.
            ''' </summary>
            Public Overridable ReadOnly Property Id() As String
                Get
                    Return "Num_Doc"
                End Get

            End Property

            Public Overridable ReadOnly Property FechaDeEvento() As String
                Get
                    Return "FechaDeEvento"
                End Get
            End Property

            Public Overridable ReadOnly Property Origen() As String
                Get
                    Return "Origen"
                End Get
            End Property

            Public Overridable ReadOnly Property Evento() As String
                Get
                    Return "Evento"
                End Get
            End Property

            Public Overridable ReadOnly Property Descripcion() As String
                Get
                    Return "Descripcion"
                End Get
            End Property

            Public Overridable ReadOnly Property UsuarioEvento() As String
                Get
                    Return "UsuarioEvento"
                End Get
            End Property

            ''' <summary>
            ''' This property is named Messsage, but its value is the Message column, the same name
            ''' that DataBaseFieldName.Message gives.
            ''' </summary>
            Public Overridable ReadOnly Property Messsage() As String
                Get
                    Return "Message"
                End Get
            End Property
        End Class


    End Class
End Namespace
