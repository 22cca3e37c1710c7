' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Classes.Win32Process: the running
' processes with the full path of their executable (System.Diagnostics; "" where the path can't be read).
Namespace LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Classes
    Public Class Win32Process
        Public Property ProcessId As Integer
        Public Property ExecutablePath As String = ""

        Public Shared Function GetProcesses() As List(Of Win32Process)
            Dim r As New List(Of Win32Process)
            For Each p In Process.GetProcesses()
                Dim w As New Win32Process With {.ProcessId = p.Id}
                Try
                    w.ExecutablePath = p.MainModule.FileName
                Catch ex As Exception
                End Try
                r.Add(w)
            Next
            Return r
        End Function
    End Class
End Namespace
