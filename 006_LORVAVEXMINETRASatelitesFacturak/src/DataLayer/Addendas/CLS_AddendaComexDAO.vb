' Holds only the Comex addenda book name constant and an empty constructor.
Namespace DataLayer.Addendas

    Public Class CLS_AddendaComexDAO
        Public Const BookName As String = "eFact_AddendaComex"
        Public Sub New()

        End Sub
    End Class

End Namespace
