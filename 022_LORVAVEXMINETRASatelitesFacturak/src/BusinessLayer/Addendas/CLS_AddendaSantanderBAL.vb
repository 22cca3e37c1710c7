Namespace BusinessLayer.Addendas
Public Class CLS_AddendaSantanderBAL : Inherits CLS_AddendaBAL
    Public Const AddendaTypeCode As String = "Santander"

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Función que mezcla el CFD y la addenda y devuelve el CFD actualizado que
    ''' contiene la addenda del cliente
    ''' </summary>
    Public Overrides Sub MergeCfdAndAddenda(ByVal CfdInfo As CfdLib.Entities.CfdEntity, ByVal Addenda As CLS_AddendaInfo)
        MyBase.MergeCfdAndAddenda(CfdInfo, Addenda)
        'Aqui se requiere arreglar el XML
        If Addenda.Rfc = "BSM970519DU8" Then
            CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("xmlns:xsischemaLocation=", "xsi:schemaLocation=")
        End If
    End Sub

End Class
End Namespace
