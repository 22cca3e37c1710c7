' Stand-in for the maker's LORVAVEX.PROCNASA.BusinessLayer.CLS_Email: mail through System.Net.Mail (SMTP).
' SendEmailByOutlook writes the message as an unsent .eml and opens it in the system's mail program.
Imports System.Net
Imports System.Net.Mail

Namespace LORVAVEX.PROCNASA.BusinessLayer
    Public Class CLS_Email
        Public Shared Function IsValidEmailAddress(Address As String) As Boolean
            Return Not String.IsNullOrWhiteSpace(Address) AndAlso Text.RegularExpressions.Regex.IsMatch(Address.Trim(), "^[^@\s;,]+@[^@\s;,]+\.[^@\s;,]+$")
        End Function

        ''' <summary>Addresses from a String (separated by ; or ,) or from a list/array of them.</summary>
        Private Shared Function Addresses(Value As Object) As List(Of String)
            If Value Is Nothing Then Return New List(Of String)
            Dim items = If(TypeOf Value Is String, CStr(Value).Split(";"c, ","c), CType(Value, IEnumerable).Cast(Of Object).Select(Function(o) CStr(o)))
            Return items.Where(Function(a) Not String.IsNullOrWhiteSpace(a)).Select(Function(a) a.Trim()).ToList()
        End Function

        Private Shared Function Compose(FromAddress As String, FromName As String, [To] As Object, Subject As String, Body As String, IsHtml As Boolean,
                                        Attachments As Object, Optional CC As Object = Nothing, Optional HighPriority As Boolean = False) As MailMessage
            Dim m As New MailMessage With {.Subject = Subject, .Body = Body, .IsBodyHtml = IsHtml, .Priority = If(HighPriority, MailPriority.High, MailPriority.Normal)}
            If Not String.IsNullOrWhiteSpace(FromAddress) Then m.From = New MailAddress(FromAddress.Trim(), FromName)
            For Each a In Addresses([To]) : m.To.Add(a) : Next
            For Each a In Addresses(CC) : m.CC.Add(a) : Next
            For Each f In Addresses(Attachments)
                If IO.File.Exists(f) Then m.Attachments.Add(New Attachment(f))
            Next
            Return m
        End Function

        Private Shared Function Send(Server As String, Port As Integer, Login As String, Password As String, Ssl As Boolean, Message As MailMessage) As Integer
            Using Message
                Using client As New SmtpClient(Server, Port) With {.EnableSsl = Ssl}
                    If Not String.IsNullOrEmpty(Login) Then client.Credentials = New NetworkCredential(Login, Password)
                    If Message.From Is Nothing Then Message.From = New MailAddress(Login)
                    client.Send(Message)
                    Return Message.To.Count + Message.CC.Count
                End Using
            End Using
        End Function

        ''' <summary>Sends the message; returns how many addresses it went to.</summary>
        Public Shared Function SendEmailMessage(Server As String, Port As Integer, Login As String, Password As String, FromAddress As String, FromName As String,
                                                [To] As Object, Subject As String, Body As String, HighPriority As Boolean, IsHtml As Boolean,
                                                Optional Attachments As Object = Nothing, Optional Ssl As Boolean = False, Optional CC As Object = Nothing) As Integer
            Return Send(Server, Port, Login, Password, Ssl, Compose(FromAddress, FromName, [To], Subject, Body, IsHtml, Attachments, CC, HighPriority))
        End Function

        ''' <summary>Sends through the SendGrid SMTP relay given (Login "apikey", Password the key); HTML body.</summary>
        Public Shared Function SendEmailBySendGrid(Server As String, Port As Integer, Login As String, Password As String, Subject As String, Body As String,
                                                   FromAddress As String, FromName As String, [To] As Object, CC As Object, Attachments As Object) As Integer
            Return Send(Server, Port, Login, Password, True, Compose(FromAddress, FromName, [To], Subject, Body, True, Attachments, CC))
        End Function

        ''' <summary>Leaves the message for the user to send: an unsent .eml in the temp folder, opened in the mail program.</summary>
        Public Shared Function SendEmailByOutlook(Subject As String, Body As String, [To] As Object, CC As Object, Attachments As Object) As Integer
            Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), "OutlookDrafts", Guid.NewGuid().ToString("N"))
            IO.Directory.CreateDirectory(folder)
            Dim m = Compose(Nothing, Nothing, [To], Subject, Body, True, Attachments, CC)
            m.From = New MailAddress("draft@localhost")
            m.Headers.Add("X-Unsent", "1")
            Using m
                Using client As New SmtpClient With {.DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory, .PickupDirectoryLocation = folder}
                    client.Send(m)
                End Using
                Process.Start(New ProcessStartInfo(IO.Directory.GetFiles(folder, "*.eml").First()) With {.UseShellExecute = True})
                Return m.To.Count + m.CC.Count
            End Using
        End Function
    End Class
End Namespace
