' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Business.Persistence.Instances:
' the installations of a licence, kept as XML in the machine's common data folder (Minetra\MinetraUpdater\Instances_<licence>.xml).
Imports System.IO
Imports System.Xml.Serialization
Imports LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Entities

Namespace LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Business.Persistence
    Public Class Instances
        Private ReadOnly FileName As String
        Private Shared ReadOnly Serializer As New XmlSerializer(GetType(List(Of Instance)))

        Public Sub New(license As String)
            FileName = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Minetra", "MinetraUpdater", $"Instances_{license}.xml")
        End Sub

        ''' <summary>The stored installations; empty while none was saved.</summary>
        Public Function Deserialize() As List(Of Instance)
            If Not File.Exists(FileName) Then Return New List(Of Instance)
            Using s = File.OpenRead(FileName)
                Return CType(Serializer.Deserialize(s), List(Of Instance))
            End Using
        End Function

        Public Sub Save(list As List(Of Instance))
            Directory.CreateDirectory(Path.GetDirectoryName(FileName))
            Using s = File.Create(FileName)
                Serializer.Serialize(s, list)
            End Using
        End Sub
    End Class
End Namespace
