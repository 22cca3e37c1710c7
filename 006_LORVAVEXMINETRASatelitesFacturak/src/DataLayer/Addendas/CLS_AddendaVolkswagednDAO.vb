' Holds only the Volkswagen addenda book name constant and an empty constructor.
Namespace DataLayer.Addendas
    Public Class CLS_AddendaVolkswagednDAO
        Public Const BookName As String = "eFact_AddendaVolkswagen"
        Public Sub New()

        End Sub
    End Class

End Namespace
