' Stands in for the maker's PacService (contract PacService.IService): GetCredentials hands out the account this
' stamping stand-in accepts, for whichever provider is asked; SaveClientPacConfig records which provider a program
' uses for a job.
Public Module PacService
    Private ReadOnly Ns As XNamespace = "http://tempuri.org/"
    Private ReadOnly Dc As XNamespace = "http://schemas.datacontract.org/2004/07/PacService"

    Public Function GetCredentials(call_ As XElement) As XElement
        ' Data members in the order the contract's serializer reads them (alphabetical).
        Return New XElement(Ns + "GetCredentialsResponse", New XElement(Ns + "GetCredentialsResult",
            New XElement(Dc + "PacCode", CStr(call_.Element(Ns + "pac_code"))),
            New XElement(Dc + "Password", Account.Password),
            New XElement(Dc + "Username", Account.User)))
    End Function

    ' Program|job -> provider code, as the clients last recorded it.
    Private ReadOnly ClientPac As New Concurrent.ConcurrentDictionary(Of String, String)

    Public Function SaveClientPacConfig(call_ As XElement) As XElement
        Dim info = call_.Element(Ns + "config_info")
        ClientPac(CStr(info.Element(Dc + "Program")) & "|" & CStr(info.Element(Dc + "Type"))) = CStr(info.Element(Dc + "PacCode"))
        Return New XElement(Ns + "SaveClientPacConfigResponse", New XElement(Ns + "SaveClientPacConfigResult", 1))
    End Function
End Module
