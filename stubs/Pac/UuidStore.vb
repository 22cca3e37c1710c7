' Stand-in's record of what it stamped: DATADIR/timbrados.txt, one line per stamp,
' UUID|RfcEmisor|RfcReceptor|Total|FechaTimbrado (the SAT status stand-in reads it).
Public Class UuidStore
    Private ReadOnly File_ As String
    Private ReadOnly Lock As New Object

    Public Sub New(dataDir As String)
        File_ = Path.Combine(dataDir, "timbrados.txt")
    End Sub

    Public Sub Add(uuid As String, rfcEmisor As String, rfcReceptor As String, total As String, fechaTimbrado As String)
        SyncLock Lock
            File.AppendAllText(File_, String.Join("|", uuid, rfcEmisor, rfcReceptor, total, fechaTimbrado) & vbLf)
        End SyncLock
    End Sub
End Class
