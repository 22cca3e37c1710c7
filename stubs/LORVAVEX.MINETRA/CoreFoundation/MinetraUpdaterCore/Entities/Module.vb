' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Entities.Module: one installed
' program of an instance, its version, files and executables.
Imports LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Enums

Namespace LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Entities
    Public Class [Module]
        Public Property Name As String
        Public Property Version As String
        Public Property FilesPath As String
        Public Property ProcessStatus As ProcessStatus
        Public Property UpdateType As UpdateType
        Public Property Files As New List(Of ModuleFile)
        Public Property Executables As New List(Of Executable)
    End Class
End Namespace
