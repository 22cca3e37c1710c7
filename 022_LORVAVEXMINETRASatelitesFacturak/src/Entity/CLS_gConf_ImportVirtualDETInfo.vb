' Holds one field mapping for a virtual import: a destination field name paired with an origin
' field name, keyed by NUM_DOC, with FieldNames giving the column names used to load it.
Imports System
Imports System.Data.Sql
Imports System.Data.SqlClient

Namespace Entity

Public Class CLS_gConf_ImportVirtualDETInfo

    Public Sub New()
    End Sub

    Public Class FieldNames
        
        Public Const Id As String = "NUM_DOC"
        
        Public Const Destination_Field As String = "Destination_Field"
        
        Public Const Origin_Field As String = "Origin_Field"
        
    End Class

    Public Property Id As Integer

    Public Property Destination_Field As String

    Public Property Origin_Field As String

End Class

End Namespace
