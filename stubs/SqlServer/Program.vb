' Stands in for the SQL Server service: listens on 127.0.0.1:PORT and serves each client on its own thread,
' keeping one SQLite file per database name under DATADIR.  Usage: mono SqlServer.exe [PORT [DATADIR]]
' A database exists once CREATE DATABASE made it, or DATADIR/NAME.db exists (an empty file will do); any SQL login
' (User Id/Password) is accepted, without encryption.  SQLSERVER_TRACE=1 prints every batch and RPC received.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Program
    Sub Main(args As String())
        Dim port = If(args.Length > 0, CInt(args(0)), 1433)
        Dim dataDir = Path.GetFullPath(If(args.Length > 1, args(1), "data"))
        Directory.CreateDirectory(dataDir)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("SqlServer stand-in listening on 127.0.0.1:" & port & ", data in " & dataDir)
        Do
            Dim client = listener.AcceptTcpClient()
            client.NoDelay = True
            Dim t As New Thread(Sub() Call New TdsSession(client, dataDir).Run()) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub
End Module
