' Saves invoice records into "books" named from a fixed prefix, and reads sale-note rows from a
' header table. The Insert overloads that take no transaction open their own
' CLS_SqlCommandWithTransaction, hand it to a transaction-taking overload, and commit only after
' that call returns. The date-based overload builds a month-specific book name from the invoice
' date and passes it on to the three-argument Insert. InsertaNota turns each invoice property into
' a name, value and type entry, writes the row through Functions.InsertinBook, and then copies the
' new row Id and the book id back onto the object it was given.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums
Imports LORVAVEX.MINETRA.CoreFoundation.Security.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Security.LogicLayer
Imports LORVAVEX.PROCNASA.DataAccess

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject
    ''' <summary>
    ''' Prefix shared by every monthly book name; the date-based Insert appends a four-digit year
    ''' and a two-digit month, so March 2024 gives "eFact_Cfds202403".
    ''' </summary>
    Public Const m_BookNamePrefix As String = "eFact_Cfds"
    ''' <summary>
    ''' Backing field for the Transaction property.
    ''' </summary>
    Private _Transaction As CLS_SqlCommandWithTransaction

#Region "Atributos y Propiedades"

    ''' <summary>
    ''' Returns only the bare prefix, never a month-specific name; callers that need the real book
    ''' must build it the way the date-based Insert does.
    ''' </summary>
    Public Shared ReadOnly Property BookName As String
        Get
            Return m_BookNamePrefix
        End Get
    End Property

    Property Transaction As CLS_SqlCommandWithTransaction
        Get
            Return Me._Transaction
        End Get
        Set(value As CLS_SqlCommandWithTransaction)
            _Transaction = value
        End Set
    End Property

#End Region

    Public Sub New()
    End Sub

#Region "Core"
    ''' <summary>
    ''' Commit runs only if the inner Insert returns normally; if it throws, Using disposes the
    ''' transaction without committing.
    ''' </summary>
    Public Overloads Function Insert(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Using transaction As New CLS_SqlCommandWithTransaction(Me.ConnectionString)
            Dim Id As Integer = Me.Insert(ComprobanteInfo, transaction)
            transaction.CommitTransaction()
            Return Id
        End Using
    End Function

    Public Overloads Function Insert(ByVal ComprobanteInfo As CLS_ComprobanteInfo,
                                     ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer
        Try
            ' The "0#" pattern pads to at least two digits, so a four-digit year such as 2024
            ' stays "2024".
            Dim Year As String = Format(ComprobanteInfo.InvoiceDate.Year, "0#")
            Dim Month As String

            ' Months 1 to 9 get a leading zero so the suffix is always two digits, e.g. month 3
            ' becomes "03" and month 11 stays "11".
            If ComprobanteInfo.InvoiceDate.Month < 10 Then
                Month = String.Format("0{0}", ComprobanteInfo.InvoiceDate.Month)
            Else
                Month = ComprobanteInfo.InvoiceDate.Month.ToString
            End If

            ' For an InvoiceDate of 15 March 2024 this yields "eFact_Cfds202403", so each invoice
            ' goes into the book for its own month.
            Dim BookName As String = String.Format("{0}{1}{2}", m_BookNamePrefix, Year, Month)
            Return Me.Insert(ComprobanteInfo, BookName, Transaction)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same commit pattern as the first overload, but it uses the caller's book name instead of
    ''' deriving one from InvoiceDate.
    ''' </summary>
    Public Overloads Function Insert(ByVal ComprobanteInfo As CLS_ComprobanteInfo, ByVal Book_Name As String) As Integer
        Dim BookId As Integer
        Try
            Using transaction As New CLS_SqlCommandWithTransaction(Me.ConnectionString)
                BookId = Me.Insert(ComprobanteInfo, Book_Name, transaction)
                transaction.CommitTransaction()
                Return BookId
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Resolves the real header table for "NOTAVENTA" through CLS_MAESTRA on the same connection
    ''' and returns its rows with num_doc above zero. The filtro text is pasted into the WHERE
    ''' clause after "and", so it must be a complete SQL condition; an empty string leaves a
    ''' dangling "and".
    ''' </summary>
    Public Function GetNotaVenta(ByVal filtro As String) As DataTable
        Dim MaestraDAO As New CLS_MAESTRA
        MaestraDAO.ConnectionString = ConnectionString
        Dim tableNV As String
        tableNV = MaestraDAO.GetHeaderTableName("NOTAVENTA")

        Dim sqlQuery As String = String.Format("select * from {0} where num_doc>0 and {1} ", tableNV, filtro)

        Return SqlHelper.ExecuteDatatable(sqlQuery, ConnectionString)
    End Function

    ''' <summary>
    ''' The Transaction argument is not passed on; InsertinBook receives Nothing in its third
    ''' argument together with the connection string.
    ''' </summary>
    Public Overloads Function InsertaNota(ByVal ComprobanteInfo As CLS_ComprobanteInfo,
                                      ByVal Book_Name As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer
        Try
            Dim BookDAO As New CLS_Conf_Bloq
            BookDAO.ConnectionString = Me.ConnectionString
            ' The book id is looked up by name before the insert and stored on ComprobanteBookId
            ' afterwards.
            Dim BookId As Integer = BookDAO.GetBookId(Book_Name)
            Dim myFieldValuesList As New List(Of CLS_FieldValues)
            Dim xmlstart As Integer

            ' Drops any characters before the first "<" so the stored XML starts at its first tag.
            ' A result of 0 means it already does, and -1 (no "<") leaves the text as it is. This
            ' changes the caller's CFDXML in place.
            xmlstart = ComprobanteInfo.CFDXML.IndexOf("<")
            If xmlstart > 0 Then
                ComprobanteInfo.CFDXML = ComprobanteInfo.CFDXML.Substring(xmlstart, ComprobanteInfo.CFDXML.Length - xmlstart)
            End If

            With ComprobanteInfo
                ' Each entry pairs a column name with a value and a FieldType; column names do not
                ' always match property names (for example NoControl comes from NumeroControl).
                myFieldValuesList.Add(New CLS_FieldValues("CertificateSerialNumber", .CertificateSerialNumber, FieldType.String))
                ' The XML is also trimmed here, so trailing whitespace never reaches the column.
                myFieldValuesList.Add(New CLS_FieldValues("CFDXML", .CFDXML.Trim, FieldType.String))
                myFieldValuesList.Add(New CLS_FieldValues("DigitalSeal", .DigitalSeal, FieldType.String))
                myFieldValuesList.Add(New CLS_FieldValues("FolioApprovalNumber", .FolioApprovalNumber, FieldType.Numeric))
                myFieldValuesList.Add(New CLS_FieldValues("FolioNumber", .FolioNumber, FieldType.String))
                myFieldValuesList.Add(New CLS_FieldValues("FolioApprovalYear", .FolioApprovalYear, FieldType.Numeric))
                myFieldValuesList.Add(New CLS_FieldValues("FolioSeries", .FolioSeries, FieldType.String))
                myFieldValuesList.Add(New CLS_FieldValues("OriginalString", .OriginalString, FieldType.String))
                myFieldValuesList.Add(New CLS_FieldValues("Version", .Version, FieldType.String))
                myFieldValuesList.Add(New CLS_FieldValues("Email", .Email, FieldType.String))
                myFieldValuesList.Add(New CLS_FieldValues("InvoiceDate", .InvoiceDate, FieldType.DateTime))
                myFieldValuesList.Add(New CLS_FieldValues("OperationType", .OperationType, FieldType.Numeric))
                myFieldValuesList.Add(New CLS_FieldValues("SerieId", .SerieId, FieldType.Numeric))
                myFieldValuesList.Add(New CLS_FieldValues("OperationBookId", .OperationBookId, FieldType.Numeric))
                myFieldValuesList.Add(New CLS_FieldValues("OperationId", .OperationId, FieldType.Numeric))
                myFieldValuesList.Add(New CLS_FieldValues("ReceptorRFC", .ReceptorRfc, FieldType.String))
                myFieldValuesList.Add(New CLS_FieldValues("ReceptorName", .ReceptorName, FieldType.String))
                myFieldValuesList.Add(New CLS_FieldValues("ReceptorResponse", .ReceptorResponse, FieldType.String))
                myFieldValuesList.Add(New CLS_FieldValues("SubTotal", .SubTotal, FieldType.Numeric))
                myFieldValuesList.Add(New CLS_FieldValues("Descuento", .Descuento, FieldType.Numeric))
                myFieldValuesList.Add(New CLS_FieldValues("TasaIVA", .TasaIVA, FieldType.Numeric))
                myFieldValuesList.Add(New CLS_FieldValues("IVA", .Iva, FieldType.Numeric))
                myFieldValuesList.Add(New CLS_FieldValues("IvaRetenido", .IvaRetenido, FieldType.Numeric))
                myFieldValuesList.Add(New CLS_FieldValues("IsrRetenido", .IsrRetenido, FieldType.Numeric))
                myFieldValuesList.Add(New CLS_FieldValues("Total", .Total, FieldType.Numeric))
                ' Booleans are stored as Byte 1 or 0 with FieldType.Numeric; IsSent, IsPaid,
                ' IsInZalrevik, IsValid and IsCancelledInZalrevik follow the same pattern.
                myFieldValuesList.Add(New CLS_FieldValues("IsCancelled", IIf(.IsCancelled = True, Byte.Parse("1"), Byte.Parse("0")), FieldType.Numeric))
                myFieldValuesList.Add(New CLS_FieldValues("IsSent", IIf(.IsSent = True, Byte.Parse("1"), Byte.Parse("0")), FieldType.Numeric))
                myFieldValuesList.Add(New CLS_FieldValues("NoControl", .NumeroControl, FieldType.String))
                myFieldValuesList.Add(New CLS_FieldValues("NoDeOrden", .NumeroOrden, FieldType.String))
                myFieldValuesList.Add(New CLS_FieldValues("NoRemision", .NumeroRemision, FieldType.String))
                myFieldValuesList.Add(New CLS_FieldValues("Pedimento", .Pedimento, FieldType.String))
                ' FechaPedimento is sent with FieldType.String rather than DateTime, unlike
                ' InvoiceDate and FechaTimbrado.
                myFieldValuesList.Add(New CLS_FieldValues("FhaPedimento", .FechaPedimento, FieldType.String))
                myFieldValuesList.Add(New CLS_FieldValues("Aduana", .Aduana, FieldType.String))
                myFieldValuesList.Add(New CLS_FieldValues("IsPaid", IIf(.IsPaid = True, Byte.Parse("1"), Byte.Parse("0")), FieldType.Numeric))
                myFieldValuesList.Add(New CLS_FieldValues("UUID", .UUID, FieldType.String))
                ' FechaTimbrado is added only when it is later than 1 January 1950, so an unset
                ' default date leaves the column out of the insert.
                If .FechaTimbrado > #1/1/1950# Then
                    myFieldValuesList.Add(New CLS_FieldValues("FechaTimbrado", .FechaTimbrado, FieldType.DateTime))
                End If

                myFieldValuesList.Add(New CLS_FieldValues("EmisorClave", .EmisorClave, FieldType.String))
                myFieldValuesList.Add(New CLS_FieldValues("EmisorRFC", .EmisorRFC, FieldType.String))
                myFieldValuesList.Add(New CLS_FieldValues("EmisorName", .EmisorName, FieldType.String))
                myFieldValuesList.Add(New CLS_FieldValues("Moneda", .Moneda, FieldType.String))
                myFieldValuesList.Add(New CLS_FieldValues("Paridad", .Paridad, FieldType.Numeric))
                myFieldValuesList.Add(New CLS_FieldValues("ClaveCliente", .ClaveCliente, FieldType.String))
                myFieldValuesList.Add(New CLS_FieldValues("Departamento", .Departamento, FieldType.String))
                myFieldValuesList.Add(New CLS_FieldValues("IsInZalrevik", IIf(.IsInZalrevik = True, Byte.Parse("1"), Byte.Parse("0")), FieldType.Numeric))
                myFieldValuesList.Add(New CLS_FieldValues("IsValid", IIf(.IsValid = True, Byte.Parse("1"), Byte.Parse("0")), FieldType.Numeric))
                myFieldValuesList.Add(New CLS_FieldValues("IsCancelledInZalrevik", IIf(.IsCancelledInZalrevik = True, Byte.Parse("1"), Byte.Parse("0")), FieldType.Numeric))
                myFieldValuesList.Add(New CLS_FieldValues("IDCliente", .IDCliente, FieldType.Numeric))
                myFieldValuesList.Add(New CLS_FieldValues("OpearationIdRefacturado", .OpearationIdRefacturado, FieldType.Numeric))

            End With
            ' InsertinBook returns the Id of the new row in the named book.
            Dim Id As Integer = Functions.InsertinBook(Book_Name, myFieldValuesList, Nothing, ConnectionString)


            ' The Id and BookId are written back onto the passed object, so the caller can read
            ' them after the call returns.
            ComprobanteInfo.Id = Id
            ComprobanteInfo.ComprobanteBookId = BookId

            Return Id

        Catch ex As Exception
            Throw ex
        End Try

    End Function
#End Region
End Class
