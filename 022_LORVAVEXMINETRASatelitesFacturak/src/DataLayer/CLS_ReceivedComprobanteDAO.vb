' Reads and writes received invoices in two places: the header table of the eFact_ReceivedCFD
' book, whose name is looked up on each call, and the dbImportCFDXML import table. Most
' single-invoice operations go to a fresh CLS_ComprobanteDAO, which gets either the book name or
' the numeric book id. The lookup by several keys, the existence checks and the reports run their
' own parameterized SQL through the inherited Execute methods. Every helper copies this object's
' ConnectionString, so it must be set before any instance method runs.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Namespace DataLayer
    ''' <summary>
    ''' Received invoices: the eFact_ReceivedCFD book, read and written through CLS_ComprobanteDAO's
    ''' book-name overloads, and the dbImportCFDXML import records behind the received reports.
    ''' </summary>
    Public Class CLS_ReceivedComprobanteDAO
        Inherits CLS_BaseDataObject

        Public Const BookName As String = "eFact_ReceivedCFD"

        Public Enum TipoReporteRecibidos
            Importados
            Errores
        End Enum

        ''' <summary>
        ''' A new CLS_ComprobanteDAO per call shares only the connection string, so nothing is kept
        ''' between calls.
        ''' </summary>
        Private Function Comprobantes() As CLS_ComprobanteDAO
            Return New CLS_ComprobanteDAO With {.ConnectionString = ConnectionString}
        End Function

        ''' <summary>
        ''' Resolved through CLS_MAESTRA each time it is used and spliced into the SQL text, not
        ''' passed as a parameter.
        ''' </summary>
        Private Function HeaderTableName() As String
            Return New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
        End Function

        ''' <summary>
        ''' GetXml and GetXmlAcuseCancelado take the numeric book id rather than the name.
        ''' </summary>
        Private Function BookId() As Integer
            Return New CLS_Conf_Bloq With {.ConnectionString = ConnectionString}.GetBookId(BookName)
        End Function

        Public Function GetComprobante(UUID As String) As CLS_ComprobanteInfo
            Return Comprobantes.GetComprobante(UUID, BookName)
        End Function

        Public Function GetComprobante(ComprobanteId As Integer) As CLS_ComprobanteInfo
            Return Comprobantes.GetComprobanteRecibido(ComprobanteId)
        End Function

        Public Function GetComprobante(UUID As String, EmisorRFC As String, Serie As String, Folio As String) As CLS_ComprobanteInfo
            Dim dao = Comprobantes()
            ' Null arguments become empty strings. A NULL FolioSeries is compared as '', and
            ' FolioNumber is compared as nvarchar text, so Serie Nothing with Folio "15" finds a
            ' row with no series and folio 15.
            Dim dt = ExecuteDatatable($"select {dao.GetComprobanteFieldList(True)} from {HeaderTableName()} where num_doc > 0 and UUID = @UUID and EmisorRFC = @EmisorRFC and isnull(FolioSeries,'') = @Serie and convert(nvarchar(50), FolioNumber) = @Folio",
                                      {"@UUID", "@EmisorRFC", "@Serie", "@Folio"}, {If(UUID, ""), If(EmisorRFC, ""), If(Serie, ""), If(Folio, "")})
            ' Only the first matching row is mapped; no match gives Nothing.
            Return If(dt.Rows.Count > 0, dao.GetComprobante(dt.Rows(0)), Nothing)
        End Function

        Public Function InsertCBB(ComprobanteInfo As CLS_ComprobanteInfo) As Integer
            Return Comprobantes.Insert(ComprobanteInfo, BookName)
        End Function

        Public Function GetComprobanteCBB(ComprobanteInfo As CLS_ComprobanteInfo) As CLS_ComprobanteInfo
            Return Comprobantes.GetComprobanteBySerieFolio(ComprobanteInfo, BookName)
        End Function

        Public Function UpdateReferencia(uuid As String, docsap As String, referencia As String) As Integer
            Return Comprobantes.UpdateReferencia(uuid, docsap, referencia)
        End Function

        Public Function GetXml(UUID As String) As String
            Return Comprobantes.GetXml(UUID, BookId)
        End Function

        Public Function GetXmlAcuseCancelado(UUID As String) As String
            Return Comprobantes.GetXmlAcuseCancelado(UUID, BookId)
        End Function

        Public Function ExisteComprobante(UUID As String) As Boolean
            Return CInt(ExecuteScalar($"select count(*) from {HeaderTableName()} where num_doc > 0 and UUID = @UUID", {"@UUID"}, {If(UUID, "")})) > 0
        End Function

        ''' <summary>True when every UUID of the list is in the book; an empty list is False.</summary>
        Public Function ExisteListaComprobante(UUIDList As List(Of String)) As Boolean
            If UUIDList Is Nothing OrElse UUIDList.Count = 0 Then Return False
            ' Duplicates are removed so the final count comparison holds: for {A, A, B} there are
            ' 2 distinct UUIDs, and finding both gives 2 = 2, True, where the raw count 3 would
            ' give False.
            Dim uuids = UUIDList.Distinct().ToList()
            ' One parameter per distinct UUID, named by index as @U0, @U1 and so on; the same
            ' array serves as placeholders and parameter names.
            Dim names = uuids.Select(Function(u, i) $"@U{i}").ToArray()
            Dim found = CInt(ExecuteScalar($"select count(distinct UUID) from {HeaderTableName()} where num_doc > 0 and UUID in ({String.Join(",", names)})", names, uuids.Cast(Of Object).ToArray()))
            ' count(distinct UUID) reaches the list size only when each UUID has a row with
            ' num_doc > 0.
            Return found = uuids.Count
        End Function

        ''' <summary>Received XML files still waiting in the import queue (active, not imported).</summary>
        Public Function GetPendingCFD() As DataTable
            ' The direction is passed as the integer value of FacturasRecibidas, so issued-invoice
            ' rows of the same table are left out.
            Return ExecuteDatatable("select CreationDate as Fecha, InvoiceDate as FechaFactura, EmisorRFC, EmisorRazonSocial, Serie, Folio, UUID, TotalAmount as Total, CfdFileName as Archivo, ResultMessage as Mensaje from dbImportCFDXML where NUM_DOC > 0 and IsActive = 1 and isnull(Imported,0) = 0 and CFDDirection = @Direccion order by CreationDate",
                                    {"@Direccion"}, {CInt(CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas)})
        End Function

        ''' <summary>
        ''' The received XML files of one day: imported ones, or the ones that failed. Columns: Fecha,
        ''' FechaFactura, EmisorRFC, EmisorRazonSocial, Serie, Folio, UUID, Total (and Mensaje for errors).
        ''' </summary>
        Public Shared Function GetReceivedData(Fecha As Date, tipoReporte As TipoReporteRecibidos, ConnectionString As String) As DataTable
            Dim dao As New CLS_ReceivedComprobanteDAO With {.ConnectionString = ConnectionString}
            ' Errores adds the Mensaje column and selects failures; any other value selects
            ' imported rows.
            Dim errores = tipoReporte = TipoReporteRecibidos.Errores
            ' Both sides of the date test are cut to midnight, so a row created at 10:30 matches a
            ' Fecha of the same day at 18:00. A row not imported but with IsValid = 1 appears in
            ' neither report.
            Return dao.ExecuteDatatable("select CreationDate as Fecha, InvoiceDate as FechaFactura, EmisorRFC, EmisorRazonSocial, Serie, Folio, UUID, TotalAmount as Total" & If(errores, ", ResultMessage as Mensaje", "") &
                                        " from dbImportCFDXML where NUM_DOC > 0 and CFDDirection = @Direccion and dateadd(dd, datediff(dd, 0, CreationDate), 0) = @Fecha and " &
                                        If(errores, "isnull(Imported,0) = 0 and isnull(IsValid,0) = 0", "isnull(Imported,0) = 1") & " order by CreationDate",
                                        {"@Direccion", "@Fecha"}, {CInt(CLS_ComprobanteInfo.eCFDDirection.FacturasRecibidas), Fecha.Date})
        End Function

        ''' <summary>FolioNumber as nvarchar(50) in the received book, as CLS_ComprobanteDAO leaves it in the issued ones.</summary>
        Public Sub AlterTableFieldFolioNumber()
            Dim t = HeaderTableName()
            If String.IsNullOrEmpty(t) Then Return
            ' Runs only while FolioNumber is not nvarchar, so a second call does nothing. The
            ' three indexes are dropped first because SQL Server will not alter a column an index
            ' uses. Only idx_{t}_Serie_Folio is created again afterwards.
            ExecuteNonQuery($"if ((select top 1 data_type from INFORMATION_SCHEMA.COLUMNS where table_name='{t}' and column_name='FolioNumber')<>'nvarchar') begin " &
                            $"IF EXISTS (SELECT name FROM sysindexes WHERE name = 'idx_{t}_Serie_Folio') drop index {t}.[idx_{t}_Serie_Folio]; " &
                            $"IF EXISTS (SELECT name FROM sysindexes WHERE name = 'idx_{t}_Serie_Folio_V2') drop index {t}.[idx_{t}_Serie_Folio_V2]; " &
                            $"IF EXISTS (SELECT name FROM sysindexes WHERE name = 'idx_{t}_Serie_Folio_V3') drop index {t}.[idx_{t}_Serie_Folio_V3]; " &
                            $"ALTER TABLE {t} ALTER COLUMN FolioNumber nvarchar(50); " &
                            $"create index [idx_{t}_Serie_Folio] ON [dbo].[{t}] ([FolioSeries], [FolioNumber]); end", Nothing, Nothing)
        End Sub
    End Class
End Namespace
