' Stands in for the maker's CFDI rules service client (CfdiVal.Classes.CLS_ReglasCFDI) that CFDLib's
' CFD40.ValidarReglasCFDI calls. It posts the XML to the rules service named by the appSettings key
' "CfdiVal.Url" (this machine when unset) and returns the service's answer: "" when the XML passes.
Imports System.Configuration
Imports System.Net

Namespace CfdiVal.Classes
    Public Class CLS_ReglasCFDI
        Private ReadOnly _user As String
        Private ReadOnly _password As String

        Public Sub New(user As String, password As String)
            _user = user
            _password = password
        End Sub

        Public Function ValidarXml(rfc As String, xml As Byte()) As String
            Dim url As String = ConfigurationManager.AppSettings("CfdiVal.Url")
            If String.IsNullOrEmpty(url) Then url = "http://127.0.0.1/CfdiVal/ValidarXml"
            Using wc As New WebClient()
                wc.Credentials = New NetworkCredential(_user, _password)
                wc.Headers("RFC") = rfc
                Return System.Text.Encoding.UTF8.GetString(wc.UploadData(url, "POST", xml)).Trim()
            End Using
        End Function
    End Class
End Namespace
