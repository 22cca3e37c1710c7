' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.Client: the clients of
' the default book eClient.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
    Public Class Client
        Public Const BookName As String = "eClient"
        Public Property ConnectionString As String = BookDb.SystemConnectionString()

        ''' <summary>The documents of eClient matching the filter's given values.</summary>
        Public Function FindBy(filter As CLS_ClientInfo, Optional transaction As Object = Nothing) As List(Of CLS_ClientInfo)
            Return EntityBook.FindBy(BookName, filter, ConnectionString)
        End Function

        ''' <summary>The client with this RFC (and id, when given); Nothing when there is none.</summary>
        Public Function GetClient(rfc As String, Optional id As Integer = 0) As CLS_ClientInfo
            Return FindBy(New CLS_ClientInfo With {.Rfc = rfc, .Id = id}).FirstOrDefault()
        End Function

        ''' <summary>The client of this document id (the IdCliente an operation keeps); Nothing when there is none.</summary>
        Public Function GetClient(id As Long) As CLS_ClientInfo
            If id <= 0 Then Return Nothing
            Return FindBy(New CLS_ClientInfo With {.Id = CInt(id)}).FirstOrDefault()
        End Function

        Public Function Save(info As CLS_ClientInfo) As Integer
            Return EntityBook.Save(BookName, info, ConnectionString)
        End Function
        ''' <summary>The help listing the clients by RFC (with their business name); made when missing.</summary>
        Public Shared Function GetOrCreateRFCHelp() As Integer
            Return New CoreFoundation.eBOOK.DataLayer.CLS_TAB_EST().GetBindingId(BookName, "RFC", "RazonSocial")
        End Function
        ''' <summary>All the clients.</summary>
        Public Function GetClients() As List(Of CLS_ClientInfo)
            Return FindBy(New CLS_ClientInfo)
        End Function

        ''' <summary>Writes the client's Observaciones.</summary>
        Public Sub UpdateObservacion(id As Integer, observacion As String)
            EntityBook.UpdateColumn(BookName, id, "Observaciones", observacion, ConnectionString)
        End Sub
        ''' <summary>The structure of the default book eClient (one field per client property).</summary>
        Public Function GetClientsBookStructure(assemblyName As String) As CLS_BookStructure
            Return EntityBook.BookStructure(BookName, "Clientes", assemblyName, GetType(CLS_ClientInfo), EntityBook.FieldsOf(GetType(CLS_ClientInfo)))
        End Function
        ''' <summary>The help listing the clients by RFC (with their business name); made when missing.</summary>
        Public Shared Function GetOrCreateHelp() As Integer
            Return GetOrCreateRFCHelp()
        End Function

        ''' <summary>The clients' default integrator (eIntegradorClientes), made when missing.</summary>
        Public Function GetOrCreateDefaultIntegrador() As CLS_IntegradorConfigInfo
            Return DefaultIntegrador.GetOrCreate("eIntegradorClientes", "Clientes", BookName, ConnectionString)
        End Function

        ''' <summary>Binds the client's accounting account field (CveCtaContable) to the accounts help AYUDA-eCuentas(Nivel8), when both exist.</summary>
        Public Shared Sub cxcCampo_CveCtaContable()
            CatalogBook.SetFieldHelp(BookName, "CveCtaContable", "AYUDA-eCuentas(Nivel8)")
        End Sub
        ''' <summary>Every client of the book (all its columns, and its id and Name, as the screens read them: NUM_DOC and RazonSocial);
        ''' an empty table while the book is missing.</summary>
        Public Function GetSimpleHelpTable() As DataTable
            Dim tbl = New CLS_Book(ConnectionString).GetBook(BookName)?.HeaderTableName
            If String.IsNullOrEmpty(tbl) Then Return New DataTable(BookName)
            Return Table(String.Format("select *, NUM_DOC as id, RazonSocial as Name from {0} where NUM_DOC > 0", tbl), ConnectionString)
        End Function

        Public Const DefaultSubsetCode As String = "Subset_Clientes"

        ''' <summary>The default listing (subset) of the clients over eClient, made or refreshed; 0 when the book is not registered.</summary>
        Public Function GetOrCreateDefaultSubset() As Integer
            Dim subSet As New InternalBooks.CLS_SubSet
            Dim info As CLS_SubsetInfo = subSet.GetSubSetConfiguration(DefaultSubsetCode)
            Dim bookId = New CLS_Book(ConnectionString).GetId(BookName)
            If bookId <= 0 Then Return 0
            If info Is Nothing Then info = New CLS_SubsetInfo
            With info
                .Code = DefaultSubsetCode : .Title = "Clientes registrados"
                .AllowEdit = True : .AllowNew = True : .AllowDelete = True
                .DisplayEmailButton = False : .DisplayExcelButton = False : .DisplayPreviewButton = False
                .SourceId = bookId : .SourceType = CLS_SubsetInfo.eSubSetSourceType.eBook
            End With
            Return subSet.Save(info)
        End Function
    End Class
End Namespace
