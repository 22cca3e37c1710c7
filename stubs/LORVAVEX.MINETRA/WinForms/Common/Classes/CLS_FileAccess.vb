' Stands in for the maker's framework class LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_FileAccess: the open and save file dialogs.
Namespace LORVAVEX.MINETRA.WinForms.Common.Classes
    Public Class CLS_FileAccess
        ''' <summary>The chosen file ("" when cancelled), or with multiSelect the chosen files (none when cancelled).</summary>
        Public Shared Function PerformOpenFileDialog(title As String, filter As String, defaultExtension As String, Optional multiSelect As Boolean = False) As Object
            Using d As New OpenFileDialog With {.Title = title, .Filter = filter, .DefaultExt = defaultExtension, .Multiselect = multiSelect}
                Dim ok = d.ShowDialog() = DialogResult.OK
                If multiSelect Then Return If(ok, d.FileNames, New String() {})
                Return If(ok, d.FileName, "")
            End Using
        End Function

        ''' <summary>The file name to save to, "" when cancelled.</summary>
        Public Shared Function PerformSaveFileDialog(title As String, filter As String, defaultExtension As String) As String
            Using d As New SaveFileDialog With {.Title = title, .Filter = filter, .DefaultExt = defaultExtension, .AddExtension = True}
                Return If(d.ShowDialog() = DialogResult.OK, d.FileName, "")
            End Using
        End Function
    End Class
End Namespace
