Imports System.Xml.Serialization

Namespace EntityObjects.Interfaces

''' <summary>
''' Holds only a column name and has no data properties.
''' </summary>
Public Class CLS_InterfazStoreProcedureInfo
    Public Class FieldName
        ''' <summary>
        ''' Same column name as CLS_InterfazDradaLinInfo.FieldName.StoreProcedure.
        ''' </summary>
        Public Const StoreProcedure = "StoreProcedure"
    End Class
End Class
End Namespace
