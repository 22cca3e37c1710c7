' Holds one delivery address record keyed by an integer Id. Every text property starts as an empty
' string, so it reads "" rather than Nothing until assigned. The nested FieldName class gives the
' column name used to read or write each property.
#Region " Option "

Option Strict On
Option Explicit On

#End Region

#Region " Imports "

#End Region

Namespace EntityObjects

    Public Class CLS_DeliveryInfo
        Public Property Id As Integer 'Num_Doc
        Public Property RFC As String = ""
        Public Property Clave As String = ""
        Public Property NombreSucursal As String = ""
        Public Property Calle As String = ""
        Public Property NumeroExterior As String = ""
        Public Property NumeroInterior As String = ""
        Public Property Colonia As String = ""
        Public Property CodigoPostal As String = ""
        Public Property Ciudad As String = ""
        Public Property Estado As String = ""
        Public Property Pais As String = ""

        ''' <summary>
        ''' Each constant matches its property name except Id, which maps to the column "num_doc"
        ''' rather than "Id".
        ''' </summary>
        Public Class FieldName
            Public Const Id As String = "num_doc"
            Public Const RFC As String = "RFC"
            Public Const Clave As String = "Clave"
            Public Const NombreSucursal As String = "NombreSucursal"
            Public Const Calle As String = "Calle"
            Public Const NumeroExterior As String = "NumeroExterior"
            Public Const NumeroInterior As String = "NumeroInterior"
            Public Const Colonia As String = "Colonia"
            Public Const CodigoPostal As String = "CodigoPostal"
            Public Const Ciudad As String = "Ciudad"
            Public Const Estado As String = "Estado"
            Public Const Pais As String = "Pais"
        End Class
    End Class

End Namespace
