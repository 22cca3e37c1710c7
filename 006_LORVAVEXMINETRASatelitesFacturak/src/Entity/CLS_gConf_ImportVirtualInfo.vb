' Describes one virtual import setting as a header record. It holds an origin book and a
' destination book, each with a name and a numeric ID, plus a procedure name and a list of
' CLS_gConf_ImportVirtualDETInfo detail rows. The nested FieldNames class gives the stored column
' name for each scalar property, and the detail list has no entry there. Every property simply
' stores and returns its backing field.
Namespace Entity
    Public Class CLS_gConf_ImportVirtualInfo
        Dim _Id As Integer
        ''' <summary>
        ''' Column names for the scalar properties; the key is read from Num_Doc, not from a column
        ''' named Id.
        ''' </summary>
        Public Class FieldNames
            ''' <summary>
            ''' Has no As clause, so it is a String taken from its literal.
            ''' </summary>
            Public Const Id = "Num_Doc"
            Public Const Destination_Book As String = "Destination_Book"
            Public Const Book_ID_Destino As String = "Book_ID_Destino"
            Public Const Origin_Book As String = "Origin_Book"
            Public Const Book_ID_Origin As String = "Book_ID_Origin"
            Public Const Procedure_Name As String = "Procedure_Name"
        End Class

        Public Property Id As Integer
            Get
                Return _Id
            End Get
            Set(value As Integer)
                _Id = value
            End Set
        End Property

        Dim _Destination_Book As String
        Public Property Destination_Book As String
            Get
                Return _Destination_Book
            End Get
            Set(value As String)
                _Destination_Book = value
            End Set
        End Property

        ''' <summary>
        ''' Book IDs are held as Double, so a whole ID such as 12 is kept as the floating-point
        ''' value 12.0.
        ''' </summary>
        Dim _Book_ID_Destino As Double
        Public Property Book_ID_Destino As Double
            Get
                Return _Book_ID_Destino
            End Get
            Set(value As Double)
                _Book_ID_Destino = value
            End Set
        End Property

        Dim _Origin_Book As String
        Public Property Origin_Book As String
            Get
                Return _Origin_Book
            End Get
            Set(value As String)
                _Origin_Book = value
            End Set
        End Property

        ''' <summary>
        ''' Also a Double, matching Book_ID_Destino.
        ''' </summary>
        Dim _Book_ID_Origin As Double
        Public Property Book_ID_Origin As Double
            Get
                Return _Book_ID_Origin
            End Get
            Set(value As Double)
                _Book_ID_Origin = value
            End Set
        End Property

        Dim _Procedure_Name As String
        Public Property Procedure_Name As String
            Get
                Return _Procedure_Name
            End Get
            Set(value As String)
                _Procedure_Name = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing until a list is assigned. The setter keeps the reference it is given, so later
        ''' changes to that list show through Detalle.
        ''' </summary>
        Dim _Detalle As List(Of CLS_gConf_ImportVirtualDETInfo)
        Public Property Detalle As List(Of CLS_gConf_ImportVirtualDETInfo)
            Get
                Return _Detalle
            End Get
            Set(value As List(Of CLS_gConf_ImportVirtualDETInfo))
                _Detalle = value
            End Set
        End Property

    End Class
End Namespace
