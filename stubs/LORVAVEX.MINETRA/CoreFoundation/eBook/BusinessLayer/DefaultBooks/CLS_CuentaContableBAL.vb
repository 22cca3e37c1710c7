' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL:
' reads the chart of accounts, the default book eCuentaContable.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
    Public Class CLS_CuentaContableBAL
        Public Const BookName As String = "eCuentaContable"
        ''' <summary>The book of the chart of accounts (BookName), as the screens read it.</summary>
        Public ReadOnly Property Book_Name As String
            Get
                Return BookName
            End Get
        End Property
        Public Property ConnectionString As String = ""
        ''' <summary>The accounts AltaCuenta_Automatica numbers against (filled by the caller from GetCuentasContablesExt).</summary>
        Public Property HelperDataTable As DataTable

        ''' <summary>The chart of accounts ordered by keyField; filter (a where condition) narrows it when given.</summary>
        Public Function GetCuentasContablesExt(keyField As String, filter As String) As DataTable
            Dim tbl = New CLS_Book(ConnectionString).GetBook(BookName).HeaderTableName
            Return Table(String.Format("select * from {0} where NUM_DOC > 0{1} order by [{2}]", tbl, If(String.IsNullOrWhiteSpace(filter), "", " and (" & filter & ")"), keyField), ConnectionString)
        End Function

        ''' <summary>Opens the next sub-account of parent (defaultParent when parent is Nothing) for the book's document docId, described by
        ''' its descField (largeDescField when empty), and writes the new key into the document's account column. Returns the key, Nothing
        ''' when the key is already taken or there is no parent.</summary>
        Public Function AltaCuenta_Automatica(book As CLS_BookDataset, parent As CLS_CuentaContableInfo, docId As Integer, descField As String,
                                              largeDescField As String, accountType As String, defaultParent As String) As String
            If parent Is Nothing Then parent = GetCuentaInfo(defaultParent)
            If parent Is Nothing OrElse book Is Nothing OrElse book.Tables.Count = 0 OrElse book.Tables(0).Rows.Count = 0 Then Return Nothing
            Dim accounts = If(HelperDataTable, GetCuentasContablesExt("CveCtaContable", ""))
            Dim prefix = parent.CveCtaContable.Trim() & "."
            Dim keys = accounts.Rows.Cast(Of DataRow)().Select(Function(r) Convert.ToString(r("CveCtaContable")).Trim()).ToList()
            Dim last = keys.Where(Function(k) k.StartsWith(prefix) AndAlso IsNumeric(k.Substring(prefix.Length))).Select(Function(k) CInt(k.Substring(prefix.Length))).DefaultIfEmpty(0).Max()
            Dim key = prefix & (last + 1).ToString("000")
            If keys.Contains(key) Then Return Nothing
            Dim row = book.Tables(0).Rows(0)
            Dim desc = If(row.Table.Columns.Contains(descField), Convert.ToString(row(descField)), "")
            If desc.Trim() = "" AndAlso row.Table.Columns.Contains(largeDescField) Then desc = Convert.ToString(row(largeDescField))
            EntityBook.Save(BookName, New CLS_CuentaContableInfo With {.CveCtaContable = key, .Descripcion = desc.Trim(), .TipoCuenta = accountType,
                            .NivelSum = parent.CveCtaContable, .CategoriaCuenta = parent.CategoriaCuenta}, ConnectionString)
            Dim added = accounts.NewRow() : added("CveCtaContable") = key : accounts.Rows.Add(added)
            Dim col = {"AccountNumber", "CuentaContable", "CveCtaContable"}.FirstOrDefault(Function(c) row.Table.Columns.Contains(c))
            If col IsNot Nothing Then row(col) = key : book.Update()
            Return key
        End Function

        ''' <summary>The account of this key, Nothing when there is none.</summary>
        Public Function GetCuentaInfo(cveCtaContable As String) As CLS_CuentaContableInfo
            If String.IsNullOrWhiteSpace(cveCtaContable) Then Return Nothing
            Return EntityBook.FindBy(BookName, New CLS_CuentaContableInfo With {.CveCtaContable = cveCtaContable.Trim()}, ConnectionString).FirstOrDefault()
        End Function

        ''' <summary>Makes sure the chart holds the accounts the posting falls back on: the adjustment account 6300000002 that
        ''' CxC writes into eConfigGral when none is set. A missing one is added as a level 8 account.</summary>
        Public Sub VerifyCuentasContables()
            For Each cta In {"6300000002"}
                If GetCuentaInfo(cta) Is Nothing Then
                    EntityBook.Save(BookName, New CLS_CuentaContableInfo With {.CveCtaContable = cta, .Descripcion = "AJUSTES", .Nivel = 8}, ConnectionString)
                End If
            Next
        End Sub

        ''' <summary>The id of the help listing the level 8 accounts (the posting ones) of the book (eCuentaContable when not given),
        ''' over the view v{header table}_Nivel8; view and help are made when missing.</summary>
        Public Shared Function GetHelp_CuentaNivel8(Optional book As String = BookName) As Integer
            Dim tbl = New CLS_Book("").GetBook(book)?.HeaderTableName
            If String.IsNullOrEmpty(tbl) Then Return 0
            Dim view = "v" & tbl & "_Nivel8"
            ' A chart without the Nivel column can't tell the levels apart: the view then lists every account.
            Dim nivel8 = If(Columns(tbl, "").Contains("Nivel"), " and Nivel = 8", "")
            If Not TableExists(view, "") Then Exec(String.Format("create view {0} as select * from {1} where NUM_DOC > 0{2}", view, tbl, nivel8), "")
            Dim help As New CoreFoundation.eBOOK.BusinessLayer.CLS_HELP
            Dim description = "AYUDA-CuentaNivel8-" & book
            Dim id = help.GetHelpId(description)
            If id > 0 Then Return id
            Return help.Save(New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo With {.Description = description, .Code = view, .TableName = view,
                             .Field1 = "CveCtaContable", .Header1 = "Cuenta", .Field2 = "Descripcion", .Header2 = "Descripción"})
        End Function
        ''' <summary>The chart of accounts, every account of the book (the help the screens check new keys against).</summary>
        Public Function GetSimpleHelpTable() As DataTable
            Return GetCuentasContablesExt("CveCtaContable", "")
        End Function

        ''' <summary>Stores the account (new when its Id is 0) under its mayor account, whose category it takes when it has none;
        ''' returns its id.</summary>
        Public Function Save(info As CLS_CuentaContableInfo, mayor As CLS_CuentaContableInfo) As Integer
            If mayor IsNot Nothing AndAlso String.IsNullOrEmpty(info.CategoriaCuenta) Then info.CategoriaCuenta = mayor.CategoriaCuenta
            Return EntityBook.Save(BookName, info, ConnectionString)
        End Function

        ''' <summary>Opens the accounts a session (CLS_SESS_VARS) lists: each value's name is a client (its eClient document id) and
        ''' its value the mayor account the client's own account opens under; the new key is written into the client. filter
        ''' narrows the clients (a where condition) when given.</summary>
        Public Sub AltaCuentaBySCR(sessionId As String, filter As String)
            For Each v In CLS_SESS_VARS.GetVars(sessionId, ConnectionString)
                Dim mayor = GetCuentaInfo(v.Value)
                If mayor Is Nothing OrElse Not IsNumeric(v.Key) Then Continue For
                Dim clientBook As New CLS_BookDataset(Client.BookName, "1 = 0", Nothing, ConnectionString)
                clientBook.HeaderTable = Table(String.Format("select * from {0} where NUM_DOC = @p0{1}", clientBook.HeaderTableName,
                                               If(String.IsNullOrWhiteSpace(filter), "", " and (" & filter & ")")), ConnectionString, CInt(v.Key))
                AltaCuenta_Automatica(clientBook, mayor, CInt(v.Key), "RazonSocial", "Nombre", mayor.TipoCuenta, Nothing)
            Next
        End Sub
    End Class
End Namespace
