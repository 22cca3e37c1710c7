Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports CartaPorteCore.EntityObjects

Namespace BusinessLayer
    Partial Public MustInherit Class CLS_CartaPorteLibro_BAL(Of T As New)
        ''' <summary>Writes the labels (the captions the capture shows) of the book's fields named in Labels; fields not named keep theirs.</summary>
        Protected Sub SetLabels(Labels As Dictionary(Of String, String))
            Dim Template As New CLS_Template(BookName)
            For Each Field In Template.Fields
                Dim Label As String = Nothing
                If Labels.TryGetValue(Field.FieldName, Label) AndAlso Field.Description <> Label Then
                    Field.Description = Label
                    Field.Save()
                End If
            Next
        End Sub
    End Class

    Partial Public Class CLS_CartaPortePedimento_BAL
        ''' <summary>The default label of the customs-document control (the pedimento of a good).</summary>
        Public Sub CreateDefaultLabel()
            SetLabels(New Dictionary(Of String, String) From {
                {CLS_CartaPortePedimento_Info.FieldName.Details.Pedimento, "Número de pedimento"}})
        End Sub
    End Class

    Partial Public Class CLS_CartaPorteGuiaIdentificacion_BAL
        ''' <summary>The default labels of the identification-guide control (the guides of a good's packages).</summary>
        Public Sub CreateDefaultLabel()
            SetLabels(New Dictionary(Of String, String) From {
                {CLS_CartaPorteGuiaIdentificacion_Info.FieldName.Details.NumeroGuiaIdentificacion, "Número de guía de identificación"},
                {CLS_CartaPorteGuiaIdentificacion_Info.FieldName.Details.Descripcion, "Descripción de la guía"},
                {CLS_CartaPorteGuiaIdentificacion_Info.FieldName.Details.Peso, "Peso de la guía"}})
        End Sub
    End Class
End Namespace
