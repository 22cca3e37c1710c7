' Saves invoice records into book tables and reads sale-note headers. The Insert overloads either
' open and commit their own transaction or use one the caller passes in. They can derive the book
' name from the invoice date as the prefix plus a four-digit year and two-digit month. That name
' is then handed to the three-argument Insert. InsertaNota looks up the book id, cleans the XML
' text, maps each invoice property to a named, typed field, inserts the row and writes the new id
' back. The shown methods read ConnectionString from the base class, so it must be set before any
' call.
Option Strict Off
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.Logic
Imports LORVAVEX.PROCNASA.DataAccess

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Monthly book names are this prefix followed by year and month; an invoice dated March 2024
    ''' goes to "eFact_Cfds202403".
    ''' </summary>
    Public Const m_BookNamePrefix As String = "eFact_Cfds"

    ''' <summary>
    ''' Returns only the bare prefix, never a month-specific book name; Insert builds those from the
    ''' invoice date.
    ''' </summary>
    Public Shared ReadOnly Property BookName() As String
        Get
            Return m_BookNamePrefix
        End Get
    End Property

    Public Property Transaction As CLS_SqlCommandWithTransaction

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Transaccion is typed CLS_SqlCommandWithTransaction, so the inner call binds to the overload
    ''' that derives the book from the invoice date, not to the one taking a string. The commit runs
    ''' only if that call returns; an exception skips it and leaves the Using block to dispose the
    ''' transaction.
    ''' </summary>
    Public Function Insert(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Integer
        Using Transaccion As New CLS_SqlCommandWithTransaction(Me.ConnectionString)
            Insert = Insert(ComprobanteInfo, Transaccion)
            Transaccion.CommitTransaction()
        End Using
    End Function

    Public Function Insert(ByVal ComprobanteInfo As CLS_ComprobanteInfo,
                           ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer

        Try
            Dim Book_Name As String
            Dim MesFormateado As String
            Dim Anyo As String

            ' The "0#" pattern pads to at least two digits but keeps every digit, so a four-digit
            ' year such as 2024 passes through as "2024".
            Anyo = Format(ComprobanteInfo.InvoiceDate.Year, "0#")
            ' Pads single-digit months so names sort and match by month: 3 becomes "03", 11 stays
            ' "11". IIf returns Object, and Option Strict Off lets it convert to String
            ' implicitly.
            MesFormateado = IIf(ComprobanteInfo.InvoiceDate.Month < 10, String.Format("0{0}", ComprobanteInfo.InvoiceDate.Month), ComprobanteInfo.InvoiceDate.Month.ToString)
            Book_Name = String.Format("{0}{1}{2}", m_BookNamePrefix, Anyo, MesFormateado)
            ' The caller's transaction is passed through unchanged and is not committed here;
            ' committing is left to whoever owns it.
            Return Insert(ComprobanteInfo, Book_Name, Transaction)

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Uses Book_Name exactly as given, with no date derivation, inside a transaction this method
    ''' opens and commits itself.
    ''' </summary>
    Public Function Insert(ByVal ComprobanteInfo As CLS_ComprobanteInfo, Book_Name As String) As Integer
        Try
            Using Transaccion As New CLS_SqlCommandWithTransaction(Me.ConnectionString)
                Insert = Insert(ComprobanteInfo, Book_Name, Transaccion)
                Transaccion.CommitTransaction()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetNotaVenta(filtro As String) As DataTable
        Dim SQL As String = ""

        Dim maestra As New CLS_MAESTRA
        maestra.ConnectionString = ConnectionString
        ' The header table name is looked up at run time under the key "NOTAVENTA", using this
        ' object's connection string.
        Dim Header_Table_Name As String = maestra.GetHeaderTableName("NOTAVENTA")

        ' filtro is appended verbatim after "and", so it must be a complete, non-empty SQL
        ' condition, or the statement ends in a dangling "and". Rows whose num_doc is zero or
        ' negative are always excluded.
        SQL = String.Format("select * from {0} where num_doc>0 and {1} ", Header_Table_Name, filtro)
        Dim dt As DataTable = SqlHelper.ExecuteDatatable(SQL, ConnectionString)
        Return dt
    End Function

    Public Function InsertaNota(ComprobanteInfo As CLS_ComprobanteInfo, Book_Name As String, ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer
        Try
            Dim CONF_BLOQ As New CLS_Conf_Bloq
            Dim BookId As Integer

            CONF_BLOQ.ConnectionString = Me.ConnectionString
            ' The book id is resolved from the name up front but is only stored on ComprobanteInfo
            ' after the insert succeeds.
            BookId = CONF_BLOQ.GetBookId(Book_Name)

            ' Each entry pairs a book column name with a value and a ModEnums.FieldType tag.
            ' Columns are matched by these strings, not by property names.
            Dim ListFields As New List(Of CLS_FieldValues)
            Dim lastpos As Int32
            ' Drops any text before the first "<". IndexOf gives -1 when there is no "<" and 0
            ' when the text already starts with one, and both leave it unchanged. For "  <cfdi" it
            ' gives 2, so the two leading spaces go. The change is made on the caller's object.
            lastpos = ComprobanteInfo.CFDXML.IndexOf("<")
            If lastpos > 0 Then ComprobanteInfo.CFDXML = ComprobanteInfo.CFDXML.Substring(lastpos, ComprobanteInfo.CFDXML.Length - lastpos)
            With ComprobanteInfo
                ListFields.Add(New CLS_FieldValues("CertificateSerialNumber",
                                                     .CertificateSerialNumber, ModEnums.FieldType.CampoString))
                ListFields.Add(New CLS_FieldValues("CFDXML",
                                                       .CFDXML.Trim, ModEnums.FieldType.CampoString))
                ListFields.Add(New CLS_FieldValues("DigitalSeal", .DigitalSeal, ModEnums.FieldType.CampoString))
                ListFields.Add(New CLS_FieldValues("FolioApprovalNumber",
                                                   .FolioApprovalNumber, ModEnums.FieldType.CampoNumerico))
                ListFields.Add(New CLS_FieldValues("FolioNumber",
                                                   .FolioNumber, ModEnums.FieldType.CampoString))
                ListFields.Add(New CLS_FieldValues("FolioApprovalYear",
                                                   .FolioApprovalYear, ModEnums.FieldType.CampoNumerico))
                ListFields.Add(New CLS_FieldValues("FolioSeries",
                                                      .FolioSeries, ModEnums.FieldType.CampoString))
                ListFields.Add(New CLS_FieldValues("OriginalString",
                                          .OriginalString, ModEnums.FieldType.CampoString))
                ListFields.Add(New CLS_FieldValues("Version",
                                                   .Version, ModEnums.FieldType.CampoString))
                ListFields.Add(New CLS_FieldValues("Email",
                                           .Email, ModEnums.FieldType.CampoString))

                'Accesos directos en la tabla general
                ListFields.Add(New CLS_FieldValues("InvoiceDate",
                                                       .InvoiceDate, ModEnums.FieldType.CampoFecha))
                ListFields.Add(New CLS_FieldValues("OperationType",
                                                   .OperationType, ModEnums.FieldType.CampoNumerico))
                ListFields.Add(New CLS_FieldValues("SerieId",
                                                   .SerieId, ModEnums.FieldType.CampoNumerico))
                ListFields.Add(New CLS_FieldValues("OperationBookId",
                                                   .OperationBookId, ModEnums.FieldType.CampoNumerico))
                ListFields.Add(New CLS_FieldValues("OperationId",
                                                   .OperationId, ModEnums.FieldType.CampoNumerico))

                'Receptor
                ListFields.Add(New CLS_FieldValues("ReceptorRFC",
                                                   .ReceptorRfc, ModEnums.FieldType.CampoString))
                ListFields.Add(New CLS_FieldValues("ReceptorName",
                                                      .ReceptorName, ModEnums.FieldType.CampoString))
                ListFields.Add(New CLS_FieldValues("ReceptorResponse",
                                                   .ReceptorResponse, ModEnums.FieldType.CampoString))

                'Totales
                ListFields.Add(New CLS_FieldValues("SubTotal",
                                                      .SubTotal, ModEnums.FieldType.CampoNumerico))
                ListFields.Add(New CLS_FieldValues("Descuento",
                                                      .Descuento, ModEnums.FieldType.CampoNumerico))
                ListFields.Add(New CLS_FieldValues("TasaIVA",
                                                     .TasaIVA, ModEnums.FieldType.CampoNumerico))
                ListFields.Add(New CLS_FieldValues("IVA",
                                                   .Iva, ModEnums.FieldType.CampoNumerico))
                ListFields.Add(New CLS_FieldValues("IvaRetenido",
                                                   .IvaRetenido, ModEnums.FieldType.CampoNumerico))
                ListFields.Add(New CLS_FieldValues("IsrRetenido",
                                                   .IsrRetenido, ModEnums.FieldType.CampoNumerico))
                ListFields.Add(New CLS_FieldValues("Total",
                                                   .Total, ModEnums.FieldType.CampoNumerico))

                'Estatus
                ListFields.Add(New CLS_FieldValues("IsCancelled",
                                                       IIf(.IsCancelled, 1, 0), ModEnums.FieldType.CampoNumerico))
                ' Boolean flags, here and for IsCancelled just above, are stored as numeric 1 or 0
                ' rather than as booleans.
                ListFields.Add(New CLS_FieldValues("IsSent",
                                                   IIf(.IsSent, 1, 0), ModEnums.FieldType.CampoNumerico))
                ' These column names differ from the property names (NumeroControl to NoControl
                ' and so on), so renaming either side breaks the mapping.
                ListFields.Add(New CLS_FieldValues("NoControl", .NumeroControl, ModEnums.FieldType.CampoString))
                ListFields.Add(New CLS_FieldValues("NoDeOrden", .NumeroOrden, ModEnums.FieldType.CampoString))
                ListFields.Add(New CLS_FieldValues("NoRemision", .NumeroRemision, ModEnums.FieldType.CampoString))
                ListFields.Add(New CLS_FieldValues("Pedimento", .Pedimento, ModEnums.FieldType.CampoString))
                ' FechaPedimento is sent with the string field type, unlike InvoiceDate, which
                ' uses CampoFecha.
                ListFields.Add(New CLS_FieldValues("FhaPedimento", .FechaPedimento, ModEnums.FieldType.CampoString))
                ListFields.Add(New CLS_FieldValues("Aduana", .Aduana, ModEnums.FieldType.CampoString))

                ListFields.Add(New CLS_FieldValues("IsPaid", IIf(.IsPaid, 1, 0), ModEnums.FieldType.CampoNumerico))
                ListFields.Add(New CLS_FieldValues("UUID", .UUID, ModEnums.FieldType.CampoString))
                ' FechaTimbrado is added only when it is later than 1 January 1950. An unset Date,
                ' which defaults to year 1, therefore leaves this column out of the insert
                ' entirely.
                If .FechaTimbrado > #1/1/1950# Then ListFields.Add(New CLS_FieldValues("FechaTimbrado", .FechaTimbrado, ModEnums.FieldType.CampoFecha))
                ListFields.Add(New CLS_FieldValues("EmisorClave", .EmisorClave, ModEnums.FieldType.CampoString))
                ListFields.Add(New CLS_FieldValues("EmisorRFC", .EmisorRFC, ModEnums.FieldType.CampoString))
                ListFields.Add(New CLS_FieldValues("EmisorName", .EmisorName, ModEnums.FieldType.CampoString))

                'IMPORTACION
                ListFields.Add(New CLS_FieldValues("Moneda", .Moneda, ModEnums.FieldType.CampoString))
                ListFields.Add(New CLS_FieldValues("Paridad", .Paridad, ModEnums.FieldType.CampoNumerico))

                'CLIENTE
                ListFields.Add(New CLS_FieldValues("ClaveCliente", .ClaveCliente, ModEnums.FieldType.CampoString))
                ListFields.Add(New CLS_FieldValues("Departamento", .Departamento, ModEnums.FieldType.CampoString))

                ' The Zalrevik status flags follow the same 1/0 numeric convention as the other
                ' booleans.
                ListFields.Add(New CLS_FieldValues("IsInZalrevik",
                                                   IIf(.IsInZalrevik, 1, 0), ModEnums.FieldType.CampoNumerico))
                ListFields.Add(New CLS_FieldValues("IsValid",
                                                   IIf(.IsValid, 1, 0), ModEnums.FieldType.CampoNumerico))
                ListFields.Add(New CLS_FieldValues("IsCancelledInZalrevik",
                                                       IIf(.IsCancelledInZalrevik, 1, 0), ModEnums.FieldType.CampoNumerico))

                'SATELITE
                ListFields.Add(New CLS_FieldValues("IDCliente", .IDCliente, ModEnums.FieldType.CampoNumerico))
                ListFields.Add(New CLS_FieldValues("OpearationIdRefacturado", .OpearationIdRefacturado, ModEnums.FieldType.CampoNumerico))

            End With
            Dim _Comprobante_ID As Integer
            ' InsertinBook returns the id of the new record, and this method also returns it as
            ' its result.
            _Comprobante_ID = Functions.InsertinBook(Book_Name, ListFields, Nothing, ConnectionString)
            ' Writing both ids back lets the caller use the same ComprobanteInfo afterwards
            ' without another lookup.
            ComprobanteInfo.Id = _Comprobante_ID
            ComprobanteInfo.ComprobanteBookId = BookId
            Return _Comprobante_ID
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
