' Stands in for the maker's framework class LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Directory: choosing a folder.
Namespace LORVAVEX.MINETRA.WinForms.Common.Classes
    Public Class CLS_Directory
        ''' <summary>The folder the user chose, "" when cancelled.</summary>
        Public Shared Function SelectPath() As String
            Using d As New FolderBrowserDialog With {.ShowNewFolderButton = True}
                Return If(d.ShowDialog() = DialogResult.OK, d.SelectedPath, "")
            End Using
        End Function
    End Class
End Namespace
