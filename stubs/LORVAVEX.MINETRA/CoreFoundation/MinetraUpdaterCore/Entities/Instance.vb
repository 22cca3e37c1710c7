' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Entities.Instance: one Minetra
' installation (licence, folder, name) and the modules the updater keeps current in it.
Namespace LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Entities
    Public Class Instance
        Public Property License As String
        Public Property FolderPathInstallation As String
        Public Property NameInstallation As String
        Public Property Modules As New List(Of [Module])
    End Class
End Namespace
