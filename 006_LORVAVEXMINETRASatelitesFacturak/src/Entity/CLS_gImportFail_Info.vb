' Carries one failed import entry: an Id key, the document's UUID, Serie and Folio, and a Mensaje
' text. FieldName lists the stored column names. Each property simply stores and returns its own
' field, so strings read Nothing and Id reads 0 until set.
Namespace Entity
    Public Class CLS_gImportFail_Info
        Public Class FieldName
            ''' <summary>
            ''' Upper-case NUM_DOC here, unlike the Num_Doc used by the configuration classes. None
            ''' of these constants has an As clause, so each is a String taken from its literal.
            ''' </summary>
            Public Const Id = "NUM_DOC"
            Public Const UUID = "UUID"
            Public Const Serie = "Serie"
            Public Const Folio = "Folio"
            Public Const Mensaje = "Mensaje"
        End Class

        Dim _Id As Integer
        Public Property Id As Integer
            Get
                Return _Id
            End Get
            Set(value As Integer)
                _Id = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as given; nothing checks its format.
        ''' </summary>
        Dim _UUID As String
        Public Property UUID As String
            Get
                Return _UUID
            End Get
            Set(value As String)
                _UUID = value
            End Set
        End Property

        Dim _Serie As String
        Public Property Serie As String
            Get
                Return _Serie
            End Get
            Set(value As String)
                _Serie = value
            End Set
        End Property

        Dim _Folio As String
        Public Property Folio As String
            Get
                Return _Folio
            End Get
            Set(value As String)
                _Folio = value
            End Set
        End Property

        Dim _Mensaje As String
        Public Property Mensaje As String
            Get
                Return _Mensaje
            End Get
            Set(value As String)
                _Mensaje = value
            End Set
        End Property

    End Class
End Namespace
