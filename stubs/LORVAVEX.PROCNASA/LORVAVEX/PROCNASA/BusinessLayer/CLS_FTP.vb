' Stand-in for the maker's LORVAVEX.PROCNASA.BusinessLayer.CLS_FTP: FTP download through FtpWebRequest.
Imports System.Net

Namespace LORVAVEX.PROCNASA.BusinessLayer
    Public Class CLS_FTP
        ''' <summary>Downloads Url to LocalFile (anonymous when User is empty).</summary>
        Public Shared Sub DownLoadFile(Url As String, LocalFile As String, User As String, Password As String)
            Dim req = CType(WebRequest.Create(Url), FtpWebRequest)
            req.Method = WebRequestMethods.Ftp.DownloadFile
            req.UseBinary = True
            If Not String.IsNullOrEmpty(User) Then req.Credentials = New NetworkCredential(User, Password)
            Using resp = req.GetResponse(), s = resp.GetResponseStream(), fs = IO.File.Create(LocalFile)
                s.CopyTo(fs)
            End Using
        End Sub
    End Class
End Namespace
