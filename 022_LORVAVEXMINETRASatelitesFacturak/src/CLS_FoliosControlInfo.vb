''' <summary>
''' Holds a folio control header with consumed and purchased counts, a serial key and its purchase
''' lines. Folios starts as an empty list, not Nothing.
''' </summary>
Public Class CLS_FoliosControlInfo
    Public Property Id As Int32
    Public Property FolioConsumidos As Double
    Public Property FoliosComprados As Double
    Public Property SerialKeyENC As String
    Public Property Folios As New List(Of CLS_FoliosControlDetalleInfo)

    Public Class FieldNames
        ''' <summary>
        ''' Id maps to the column "num_doc".
        ''' </summary>
        Public Const Id = "num_doc"
        ''' <summary>
        ''' The property FolioConsumidos maps to the plural column name "FoliosConsumidos".
        ''' </summary>
        Public Const FolioConsumidos = "FoliosConsumidos"
        Public Const FoliosComprados = "FoliosComprados"
        Public Const SerialKeyENC = "SerialKeyENC"
    End Class

End Class
