' Stands in for the maker's framework class LORVAVEX.MINETRA.WinForms.eBook.CLS_eBookElement: opens the framework's elements
' from a program; here a subset (a configured view over a book or report), in the subset window xEBC560013.
Namespace LORVAVEX.MINETRA.WinForms.eBook
    Public Class CLS_eBookElement
        Public Property ConnectionString As String = ""

        ''' <summary>Shows subset subsetId; documentId is the document it is opened from (0: none), modal waits for the window to
        ''' close.</summary>
        Public Sub ExecuteSubSet(subsetId As Integer, documentId As Integer, modal As Boolean)
            Dim f As New Forms.xEBC560013(subsetId) With {.ConnectionString = ConnectionString}
            If modal Then
                Using f
                    f.ShowDialog()
                End Using
            Else
                f.Show()
            End If
        End Sub
    End Class
End Namespace
