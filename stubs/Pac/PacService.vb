' Stands in for the maker's PacService (contract PacService.IService): GetCredentials hands out the account this
' stamping stand-in accepts, for whichever provider is asked.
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
End Module
