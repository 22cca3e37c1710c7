' Describes one virtual import definition: origin and destination books with their numeric IDs, a
' procedure name, and a Detalle list of field mappings of type CLS_gConf_ImportVirtualDETInfo.
' Here the Id column is Num_Doc, while the detail entity uses NUM_DOC.
Imports System
Imports System.Collections.Generic
Imports System.Data.Sql
Imports System.Data.SqlClient

Namespace Entity

Public Class CLS_gConf_ImportVirtualInfo

    Public Sub New()
    End Sub

    Public Class FieldNames
        
        Public Const Id As String = "Num_Doc"
        
        Public Const Destination_Book As String = "Destination_Book"

        Public Const Book_ID_Destino As String = "Book_ID_Destino"

        Public Const Origin_Book As String = "Origin_Book"

        Public Const Book_ID_Origin As String = "Book_ID_Origin"

        Public Const Procedure_Name As String = "Procedure_Name"
        
    End Class

    Public Property Id As Integer

    Public Property Destination_Book As String

    Public Property Book_ID_Destino As Double

    Public Property Origin_Book As String

    Public Property Book_ID_Origin As Double

    Public Property Procedure_Name As String

    ''' <summary>
    ''' Stays Nothing until a caller assigns a list, because the constructor does not create one.
    ''' </summary>
    Public Property Detalle As List(Of CLS_gConf_ImportVirtualDETInfo)

End Class

End Namespace
