' Records one failed import: the document's UUID, series and folio plus a message. FieldName gives
' each column name, and Id is read from NUM_DOC.
Imports System
Imports System.Data.Sql
Imports System.Data.SqlClient

Namespace Entity

Public Class CLS_gImportFail_Info

    Public Sub New()
    End Sub

    Public Class FieldName

        Public Const Id As String = "NUM_DOC"

        Public Const UUID As String = "UUID"

        Public Const Serie As String = "Serie"

        Public Const Folio As String = "Folio"

        Public Const Mensaje As String = "Mensaje"

    End Class

    Public Property Id As Integer

    Public Property UUID As String

    Public Property Serie As String

    Public Property Folio As String

    Public Property Mensaje As String

End Class

End Namespace
