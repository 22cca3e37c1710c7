' Stands in for a mail server: an SMTP receiver on 127.0.0.1:PORT (netDumbster does the SMTP) that writes each message
' it gets, as received, to MAILDIR/<time>_<n>.eml.  Usage: dotnet Smtp.dll [PORT=2525 [MAILDIR=./mail]]
Imports System.Net
Imports netDumbster.smtp

Module Program
    Sub Main(args As String())
        Dim port = If(args.Length > 0, CInt(args(0)), 2525)
        Dim mailDir = Path.GetFullPath(If(args.Length > 1, args(1), "mail"))
        Directory.CreateDirectory(mailDir)
        Dim count = 0
        Dim server = netDumbster.smtp.Configuration.Configure().WithAddress(IPAddress.Loopback).WithPort(port).Build()
        AddHandler server.MessageReceived,
            Sub(sender, e)
                Dim n = Threading.Interlocked.Increment(count)
                File.WriteAllText(Path.Combine(mailDir, $"{Date.Now:yyyyMMddHHmmssfff}_{n}.eml"), e.Message.Data)
                ' netDumbster hands a message on only while it keeps them; what is written is not kept.
                CType(sender, SimpleSmtpServer).ClearReceivedEmail()
            End Sub
        Console.WriteLine("Smtp stand-in listening on 127.0.0.1:" & port & ", messages in " & mailDir)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
