' Reads and writes invoice numbering series kept in an eBook book named by m_BookNamePrefix. The
' book's header table holds one row per series, with its name, NextFolio counter, Rfc,
' OperationType, linked BookId and flags, and its detail table holds the approved folio ranges of
' each series. A lookup queries the header by trimmed series name, maps the first row through
' GetSerieHeader, appends the detail rows to SerieInfo.Folios, and then lets GetSerieRange copy
' the range that covers a folio number onto the series. Folio numbers are handed out by
' GetFolioNumber, a single T-SQL batch that reads and advances NextFolio. Most operations have
' overloads that take either the instance ConnectionString or a CLS_SqlCommandWithTransaction, so
' a caller can keep the allocation and its own writes in one transaction. Further methods change
' the schema of linked books, reset numbering and data in RestartProject, and set up templates and
' subsets for series views.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.[GLOBAL]
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation

Namespace DataLayer

    ''' <summary>
    ''' Most methods resolve physical table names at call time through CLS_MAESTRA, using the
    ''' instance ConnectionString, and then run their SQL on that same connection, on an explicit
    ''' connection string, or on a caller-supplied transaction.
    ''' </summary>
    Public Class CLS_SerieDAO
        Inherits CLS_BaseDataObject

        ''' <summary>
        ''' Logical book name of the series book. It is passed to GetHeaderTableName and
        ''' GetDetailTableName to find the real tables, and to InsertinBook and UpdateinBook, which
        ''' write rows into the book.
        ''' </summary>
        Private Const m_BookNamePrefix As String = "eFact_Folios"
        ''' <summary>
        ''' Literal table name used as is by the SATfolios methods. It is not resolved through
        ''' CLS_MAESTRA, and it is checked for on CONFIG.SystemConnectionString.
        ''' </summary>
        Private Const SatFoliosTableName As String = "SATfolios"

        ''' <summary>
        ''' Exposes the book prefix so that other code, such as GetSeriesPAG through
        ''' CLS_SerieDAO.BookName(), resolves the same tables. The property has no declared type, so
        ''' it returns Object.
        ''' </summary>
        Public Shared ReadOnly Property BookName()
            Get
                Return m_BookNamePrefix
            End Get
        End Property

        ''' <summary>
        ''' Doubles every single quote so that a value can be placed inside a T-SQL '...' literal:
        ''' O'Brien becomes O''Brien. Series names, RFCs and UUIDs pass through here before they are
        ''' put into query text.
        ''' </summary>
        Private Shared Function EscapeSqlText(ByVal Value As String) As String
            Return Replace(Value, "'", "''")
        End Function

        ''' <summary>
        ''' Creates a series: one header field list plus one detail field list per folio range,
        ''' written in a single InsertinBook call. The document number that InsertinBook returns
        ''' becomes SerieInfo.Id and is also the return value, so the caller's object can be used
        ''' with Update and SetNextFolio right away.
        ''' </summary>
        Public Function Insert(ByVal SerieInfo As CLS_SerieInfo) As Integer
            Try
                Dim Fields As New List(Of CLS_FieldValues)
                With SerieInfo
                    ' Series is stored trimmed because every lookup compares ltrim(rtrim(series))
                    ' with a trimmed name.
                    Fields.Add(New CLS_FieldValues("Series", IIf(IsDBNull(.Serie.Trim), String.Empty, .Serie.Trim()), ModEnums.FieldType.Str))
                    ' The counter is seeded from FirstFolio, not from NextFolio. With FirstFolio
                    ' 100, the first GetFolioNumber call with folio 0 returns 100 and moves the
                    ' counter to 101.
                    Fields.Add(New CLS_FieldValues("NextFolio", .FirstFolio, ModEnums.FieldType.Int))
                    Fields.Add(New CLS_FieldValues("Rfc", .Rfc, ModEnums.FieldType.Str))
                    ' OperationType is stored as its Int32 value. GetSerieHeader reads it back and
                    ' falls back to 1 when the column is NULL.
                    Fields.Add(New CLS_FieldValues("OperationType", Convert.ToInt32(.OperationType), ModEnums.FieldType.Int))
                    Fields.Add(New CLS_FieldValues("BookId", .BookId, ModEnums.FieldType.Int))
                    ' Booleans are stored as 1/0 integers. The list queries filter on Active=1 and
                    ' on ISNULL(IsRetencion,0)<>1.
                    Fields.Add(New CLS_FieldValues("Active", IIf(.Active, 1, 0), ModEnums.FieldType.Int))
                    Fields.Add(New CLS_FieldValues("IsRetencion", IIf(.IsRetencion, 1, 0), ModEnums.FieldType.Int))
                    ' Both flags are sent with the Str field type. When read back through
                    ' GetSerieHeader, a NULL TimbraFactura becomes "" and a NULL OmitirFactura
                    ' becomes True.
                    Fields.Add(New CLS_FieldValues("TimbraFactura", .TimbraFactura, ModEnums.FieldType.Str))
                    Fields.Add(New CLS_FieldValues("OmitirFactura", .OmitirFactura, ModEnums.FieldType.Str))
                End With
                ' One inner list per range, in the order of SerieInfo.Folios. Each list becomes
                ' one detail row of the new document.
                Dim FieldsCollection As New List(Of List(Of CLS_FieldValues))
                For Each Folio As CLS_FoliosInfo In SerieInfo.Folios
                    Dim DetFields As New List(Of CLS_FieldValues)
                    With Folio
                        DetFields.Add(New CLS_FieldValues("ApprovalNumber", .ApprovalNumber, ModEnums.FieldType.Int))
                        DetFields.Add(New CLS_FieldValues("ApprovalYear", .ApprovalYear, ModEnums.FieldType.Int))
                        DetFields.Add(New CLS_FieldValues("FirstFolio", .FirstFolio, ModEnums.FieldType.Int))
                        DetFields.Add(New CLS_FieldValues("LastFolio", .LastFolio, ModEnums.FieldType.Int))
                        DetFields.Add(New CLS_FieldValues("SerialKey", .SerialKey, ModEnums.FieldType.Str))
                        ' XmlFolios is written only here. Update's detail lists do not include it.
                        DetFields.Add(New CLS_FieldValues("XmlFolios", .XmlFolios, ModEnums.FieldType.Str))
                    End With
                    FieldsCollection.Add(DetFields)
                Next
                ' InsertinBook writes the header and the detail rows under the book prefix and
                ' returns the new document number.
                Dim SerieId As Integer = eBOOK.DataLayer.Functions.InsertinBook(m_BookNamePrefix, Fields, FieldsCollection, ConnectionString)
                SerieInfo.Id = SerieId
                If SerieInfo.Serie = String.Empty Then
                    Dim DocName As New List(Of CLS_FieldValues)
                    DocName.Add(New CLS_FieldValues("Series", SerieInfo.Serie, ModEnums.FieldType.Str))
                    eBOOK.DataLayer.Functions.UpdateinBook(m_BookNamePrefix, DocName, Nothing, SerieId, ConnectionString)
                End If
                Return SerieId
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Rewrites an existing series, identified by SerieInfo.Id, which must already hold the
        ''' document number (from Insert or one of the Get methods). Unlike Insert, it writes
        ''' NextFolio from the current counter rather than from FirstFolio. It does not send Active
        ''' or IsRetencion, and its detail lists carry no XmlFolios. The value from UpdateinBook is
        ''' returned unchanged.
        ''' </summary>
        Public Function Update(ByVal SerieInfo As CLS_SerieInfo) As Integer
            Try
                Dim Fields As New List(Of CLS_FieldValues)
                With SerieInfo
                    Fields.Add(New CLS_FieldValues("Series", IIf(IsDBNull(.Serie.Trim), "", .Serie.Trim), ModEnums.FieldType.Str))
                    ' Here the live counter is written back. Passing an object whose NextFolio was
                    ' changed in memory moves the stored counter to that value.
                    Fields.Add(New CLS_FieldValues("NextFolio", .NextFolio, ModEnums.FieldType.Int))
                    Fields.Add(New CLS_FieldValues("Rfc", .Rfc, ModEnums.FieldType.Str))
                    Fields.Add(New CLS_FieldValues("OperationType", Convert.ToInt32(.OperationType), ModEnums.FieldType.Int))
                    Fields.Add(New CLS_FieldValues("BookId", .BookId, ModEnums.FieldType.Int))
                    Fields.Add(New CLS_FieldValues("TimbraFactura", .TimbraFactura, ModEnums.FieldType.Str))
                    Fields.Add(New CLS_FieldValues("OmitirFactura", .OmitirFactura, ModEnums.FieldType.Str))
                End With
                ' Rebuilds the detail lists from SerieInfo.Folios. How UpdateinBook matches them
                ' to the existing detail rows is decided inside UpdateinBook.
                Dim FieldsCollection As New List(Of List(Of CLS_FieldValues))
                For Each Folio As CLS_FoliosInfo In SerieInfo.Folios
                    Dim DetFields As New List(Of CLS_FieldValues)
                    With Folio
                        DetFields.Add(New CLS_FieldValues("ApprovalNumber", .ApprovalNumber, ModEnums.FieldType.Int))
                        DetFields.Add(New CLS_FieldValues("ApprovalYear", .ApprovalYear, ModEnums.FieldType.Int))
                        DetFields.Add(New CLS_FieldValues("FirstFolio", .FirstFolio, ModEnums.FieldType.Int))
                        DetFields.Add(New CLS_FieldValues("LastFolio", .LastFolio, ModEnums.FieldType.Int))
                        DetFields.Add(New CLS_FieldValues("SerialKey", .SerialKey, ModEnums.FieldType.Str))
                    End With
                    FieldsCollection.Add(DetFields)
                Next
                Return eBOOK.DataLayer.Functions.UpdateinBook(m_BookNamePrefix, Fields, FieldsCollection, SerieInfo.Id, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Looks up a series by name on the instance ConnectionString. It returns Nothing when no
        ''' header row with num_doc&gt;0 matches. A NULL series column is compared as '', so an
        ''' empty name finds a series stored with NULL. If several rows share the name, only the
        ''' first returned row is used. Any failure is rethrown as a new exception that keeps only
        ''' the original message, prefixed with the method name.
        ''' </summary>
        Public Function GetSerieBySerie(ByVal SerieName As String) As CLS_SerieInfo
            Try
                Dim ENC As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim TableHead As String = ENC.GetHeaderTableName(m_BookNamePrefix)
                Dim Query As String
                ' The num_doc>0 condition means a header row with a document number of 0 or less
                ' is never returned as a series.
                Query = String.Format("select * from {0} where num_doc>0 and (ltrim(rtrim(isnull(series,'')))='{1}');", TableHead.Trim, EscapeSqlText(SerieName.Trim))
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(Query, ConnectionString)
                Dim SerieInfo As CLS_SerieInfo = Nothing
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim Row As DataRow
                    Row = dt.Rows(0)
                    ' GetSerieHeader creates the CLS_SerieInfo because SerieInfo is still Nothing
                    ' at this point.
                    SerieInfo = GetSerieHeader(SerieInfo, Row)
                    ' Ranges must be loaded before GetSerieRange runs. GetSerieRange throws when
                    ' Folios is Nothing and does nothing with an empty list.
                    GetSerieFolios(SerieInfo)
                    ' The range is chosen for the stored counter, so the result describes the
                    ' range that the next folio falls in.
                    GetSerieRange(SerieInfo, SerieInfo.NextFolio)
                End If
                Return SerieInfo
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_SerieDAO.GetSerieBySerie: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Same lookup, but the header query runs on connectionString_. The table name is still
        ''' resolved through CLS_MAESTRA with connectionString_, while GetSerieFolios reads the
        ''' ranges through the instance ConnectionString.
        ''' </summary>
        Public Function GetSerieBySerie(ByVal SerieName As String, ByVal connectionString_ As String) As CLS_SerieInfo
            Dim myConnectionString As String = connectionString_
            Try
                Dim ENC As New CLS_MAESTRA With {.ConnectionString = myConnectionString}
                Dim TableHead As String = ENC.GetHeaderTableName(m_BookNamePrefix)
                Dim Query As String
                Query = String.Format("select * from {0} where (num_doc>0)and(ltrim(rtrim(isnull(series,'')))='{1}');", TableHead, EscapeSqlText(SerieName.Trim))
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(Query, myConnectionString)
                Dim SerieInfo As CLS_SerieInfo = Nothing
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim Row As DataRow
                    Row = dt.Rows(0)
                    SerieInfo = GetSerieHeader(SerieInfo, Row)
                    GetSerieFolios(SerieInfo)
                    GetSerieRange(SerieInfo, SerieInfo.NextFolio)
                End If
                Return SerieInfo

            Catch ex As Exception
                Throw New Exception(String.Format("CLS_SerieDAO.GetSerieBySerie: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Maps one header row onto a CLS_SerieInfo. A new instance is created when none is passed.
        ''' Each DBNull column gets a fixed default: Id 0, Rfc "", OperationType 1, Serie "", Active
        ''' 0, NextFolio 1, BookId 0, IsRetencion 0, TimbraFactura "", OmitirFactura True. Every
        ''' column named here must exist in the result set, or Row(...) throws. All the series
        ''' loaders in this class share this mapping. The caller gets back the same object, with
        ''' only header fields set.
        ''' </summary>
        Private Function GetSerieHeader(ByVal SerieInfo As CLS_SerieInfo, ByVal Row As DataRow) As CLS_SerieInfo
            If SerieInfo Is Nothing Then SerieInfo = New CLS_SerieInfo
            With SerieInfo
                .Id = IIf(Not IsDBNull(Row("num_doc")), Row("num_doc"), 0)
                .Rfc = IIf(Not IsDBNull(Row("rfc")), Row("rfc"), "")
                .OperationType = IIf(Not IsDBNull(Row("operationtype")), Row("operationtype"), 1)
                ' The stored name is trimmed on load, so SerieInfo.Serie matches the trimmed text
                ' that the lookups and GetFolioNumber compare against.
                .Serie = IIf(Not IsDBNull(Row("series")), Row("series").ToString.Trim, "")
                .Active = IIf(Not IsDBNull(Row("active")), Row("active"), 0)
                ' A NULL counter becomes 1, so folio allocation for such a series starts at 1.
                .NextFolio = IIf(Not IsDBNull(Row("nextFolio")), Row("nextFolio"), 1)
                .BookId = IIf(Not IsDBNull(Row("BookId")), Row("BookId"), 0)
                .IsRetencion = IIf(Not IsDBNull(Row("IsRetencion")), Row("IsRetencion"), 0)
                .TimbraFactura = IIf(Not IsDBNull(Row("TimbraFactura")), Row("TimbraFactura"), "")
                .OmitirFactura = IIf(Not IsDBNull(Row("OmitirFactura")), Row("OmitirFactura"), True)
            End With
            Return SerieInfo
        End Function

        ''' <summary>
        ''' Copies onto the series the range that covers FolioNumber. A FolioNumber of 0 is replaced
        ''' by SerieInfo.NextFolio. A range qualifies when FirstFolio &lt;= n and LastFolio &gt;=
        ''' n-1, and a later qualifying range overwrites an earlier one. Example with ranges 1–50
        ''' and 51–100, n = 60 and SerieInfo.LastFolio at 0: the first range fails the test, but the
        ''' max check sets LastFolio 50 and FirstFolio 60. The second range then qualifies and sets
        ''' FirstFolio 51 and LastFolio 100.
        ''' </summary>
        Private Sub GetSerieRange(ByVal SerieInfo As CLS_SerieInfo, ByVal FolioNumber As Long)
            If SerieInfo IsNot Nothing Then
                If SerieInfo.Folios IsNot Nothing Then
                    For Each Folio As CLS_FoliosInfo In SerieInfo.Folios
                        If FolioNumber = 0 Then
                            FolioNumber = SerieInfo.NextFolio
                        End If
                        ' The n-1 bound also accepts a range that ends one below n. With range
                        ' 1–100 and a counter of 101, which is just past the last folio, the range
                        ' still matches.
                        If Folio IsNot Nothing And Folio.FirstFolio <= FolioNumber And Folio.LastFolio >= FolioNumber - 1 Then
                            With SerieInfo
                                .ApprovalNumber = Folio.ApprovalNumber
                                .ApprovalYear = Folio.ApprovalYear
                                .FirstFolio = Folio.FirstFolio
                                .LastFolio = Folio.LastFolio
                                .SerialKey = Folio.SerialKey
                                .XmlFolios = Folio.XmlFolios
                            End With
                        End If
                        ' Tracks the highest LastFolio seen across the ranges. When it grows,
                        ' FirstFolio is set to the folio number being resolved rather than to the
                        ' range's own start.
                        If SerieInfo.LastFolio < Folio.LastFolio Then
                            SerieInfo.LastFolio = Folio.LastFolio
                            SerieInfo.FirstFolio = FolioNumber
                        End If
                    Next
                Else
                    ' Raised only when Folios is Nothing. A series with an empty range list
                    ' returns without any range fields being copied.
                    Throw New Exception("La serie especificada no tiene rangos activos. Favor de revisar con su administrador del sistema.")
                End If
            Else
                Throw New Exception("No recibí los datos de la serie a cargar.")
            End If
        End Sub

        ''' <summary>
        ''' Resolves a series and allocates a folio inside the caller's transaction. The header, the
        ''' allocation and the ranges all go through Transaction. The allocated number is stored in
        ''' SerieInfo.NextFolio, and the range is then chosen for the requested FolioNumber. With
        ''' FolioNumber "0", GetSerieRange falls back to that allocated number: if the counter is
        ''' 25, folio 25 is taken, the counter becomes 26, and the range that holds 25 is copied.
        ''' FolioNumber must be numeric text, because it is converted to Long.
        ''' </summary>
        Public Function GetSerieFolio(ByVal SerieName As String, ByVal FolioNumber As String, ByVal Transaction As CLS_SqlCommandWithTransaction, Optional Re_Timbrar As Boolean = False) As CLS_SerieInfo
            Try
                Dim ENC As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim TableHead As String = ENC.GetHeaderTableName(m_BookNamePrefix)
                Dim Query As String
                Query = String.Format("select * from {0} where (num_doc>0)and(ltrim(rtrim(isnull(series,'')))='{1}');", TableHead, EscapeSqlText(SerieName.Trim))
                Dim dt As DataTable = Transaction.ExecuteDatable(Query)
                Dim SerieInfo As CLS_SerieInfo = Nothing
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim Row As DataRow
                    Row = dt.Rows(0)
                    SerieInfo = GetSerieHeader(SerieInfo, Row)
                    Dim NextFolio As Long = 0
                    ' When Re_Timbrar is True, no number is taken and the counter is left alone.
                    ' SerieInfo.NextFolio is then 0 instead of the stored value.
                    If Not Re_Timbrar Then
                        NextFolio = GetFolioNumber(SerieInfo.Serie, FolioNumber, Transaction)
                    End If
                    SerieInfo.NextFolio = NextFolio
                    ' The ranges are read through the same transaction as the header and the
                    ' counter update.
                    GetSerieFoliosWithTransact(SerieInfo, Transaction)
                    GetSerieRange(SerieInfo, FolioNumber)
                End If
                Return SerieInfo
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_SerieDAO.GetSerieBySerie: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Same flow without a caller transaction. GetFolioNumber then runs its own begin/commit
        ''' batch, so the counter change is committed immediately, whatever the caller does
        ''' afterwards.
        ''' </summary>
        Public Function GetSerieFolio(ByVal SerieName As String, ByVal FolioNumber As String, Optional Re_Timbrar As Boolean = False) As CLS_SerieInfo
            Try
                Dim ENC As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim TableHead As String = ENC.GetHeaderTableName(m_BookNamePrefix)
                Dim Query As String
                Query = String.Format("select * from {0} where (num_doc>0)and(ltrim(rtrim(isnull(series,'')))='{1}');", TableHead, EscapeSqlText(SerieName.Trim))
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(Query, ConnectionString)
                Dim SerieInfo As CLS_SerieInfo = Nothing
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim Row As DataRow
                    Row = dt.Rows(0)
                    SerieInfo = GetSerieHeader(SerieInfo, Row)
                    Dim NextFolio As Long = 0
                    If Not Re_Timbrar Then
                        NextFolio = GetFolioNumber(SerieInfo.Serie, FolioNumber)
                    End If
                    SerieInfo.NextFolio = NextFolio
                    GetSerieFolios(SerieInfo)
                    GetSerieRange(SerieInfo, FolioNumber)
                End If
                Return SerieInfo
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_SerieDAO.GetSerieBySerie: {0}", ex.Message))
            End Try
        End Function


        ''' <summary>
        ''' Allocates a folio inside the caller's transaction by running one T-SQL batch through
        ''' ExecuteScalar. The batch has no begin/commit of its own. The number returned is the
        ''' scalar selected as [Folio]. The function has no declared return type, so the Long is
        ''' returned as Object.
        ''' </summary>
        Public Function GetFolioNumber(ByVal Serie As String, ByVal FolioNumber As String, ByVal Transact As CLS_SqlCommandWithTransaction)
            Dim ENC As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim TableEnc As String = ENC.GetHeaderTableName(m_BookNamePrefix)
            Dim SerieText As String = EscapeSqlText(Serie)
            Dim Builder As New Text.StringBuilder
            Builder.AppendFormat("declare @FolioNumber bigint {0}", vbCrLf)
            Builder.AppendFormat("declare @FolioActual bigint {0}", vbCrLf)
            ' CLng requires numeric text. A non-numeric FolioNumber throws before anything is sent
            ' to the database.
            Builder.AppendFormat("set @FolioNumber = {1} {0}", vbCrLf, CLng(FolioNumber))
            Builder.AppendFormat("set @FolioActual = (Select NextFolio from {1} where IsNull(Series,'') = '{2}' AND NUM_DOC > 0) {0}", vbCrLf, TableEnc, SerieText)
            ' This IF EXISTS guards only the If/Else block that follows. When no header row
            ' matches the series, the batch selects nothing.
            Builder.AppendFormat("If exists (select num_doc from {1} where IsNull(Series,'') = '{2}' AND NUM_DOC > 0) {0}", vbCrLf, TableEnc, SerieText)
            ' A positive requested folio is returned as given, and the counter moves only forward.
            ' With a counter of 10, a request for 15 returns 15 and sets the counter to 16, while
            ' a request for 5 returns 5 and leaves the counter at 10.
            Builder.AppendFormat("If @FolioNumber > 0 {0}", vbCrLf)
            Builder.AppendFormat("Begin {0}", vbCrLf)
            Builder.AppendFormat("If @FolioNumber >= @FolioActual {0}", vbCrLf)
            Builder.AppendFormat("Begin {0}", vbCrLf)
            Builder.AppendFormat("Update {1} set NextFolio = @FolioNumber + 1 where IsNull(Series,'') = '{2}' {0}", vbCrLf, TableEnc, SerieText)
            Builder.AppendFormat("End {0}", vbCrLf)
            Builder.AppendFormat("Select @FolioNumber As [Folio]", vbCrLf)
            Builder.AppendFormat("End {0}", vbCrLf)
            ' A request of 0 or less takes the current counter. With a counter of 10, the batch
            ' returns 10 and leaves the counter at 11.
            Builder.AppendFormat("Else {0}", vbCrLf)
            Builder.AppendFormat("Begin {0}", vbCrLf)
            Builder.AppendFormat("Update {1} set NextFolio = NextFolio + 1 where IsNull(Series,'') = '{2}' {0}", vbCrLf, TableEnc, SerieText)
            Builder.AppendFormat("Select @FolioActual As [Folio] {0}", vbCrLf)
            Builder.AppendFormat("End {0}", vbCrLf)
            Dim FolioNextNumber As Long = Transact.ExecuteScalar(Builder.ToString)
            Return FolioNextNumber
        End Function

        ''' <summary>
        ''' Standalone version of the allocation batch, run on the instance ConnectionString. It
        ''' reads NextFolio WITH (UPDLOCK, HOLDLOCK) inside its own transaction, so a second caller
        ''' waits on the header row until the commit and cannot read the same counter value. SET
        ''' XACT_ABORT ON makes any run-time error roll back the whole batch, so the counter is
        ''' never left half updated.
        ''' </summary>
        Public Function GetFolioNumber(ByVal Serie As String, ByVal FolioNumber As String)
            Dim ENC As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim TableEnc As String = ENC.GetHeaderTableName(m_BookNamePrefix)
            Dim SerieText As String = EscapeSqlText(Serie)
            Dim Builder As New Text.StringBuilder
            Builder.AppendFormat("declare @FolioNumber bigint {0}", vbCrLf)
            Builder.AppendFormat("declare @FolioActual bigint {0}", vbCrLf)
            Builder.AppendFormat("set xact_abort on {0}", vbCrLf)
            Builder.AppendFormat("begin tran {0}", vbCrLf)
            Builder.AppendFormat("set @FolioNumber = {1} {0}", vbCrLf, CLng(FolioNumber))
            Builder.AppendFormat("set @FolioActual = (Select NextFolio from {1} with (updlock, holdlock) where IsNull(Series,'') = '{2}' AND NUM_DOC > 0) {0}", vbCrLf, TableEnc, SerieText)
            Builder.AppendFormat("If exists (select num_doc from {1} where IsNull(Series,'') = '{2}' AND NUM_DOC > 0) {0}", vbCrLf, TableEnc, SerieText)
            Builder.AppendFormat("If @FolioNumber > 0 {0}", vbCrLf)
            Builder.AppendFormat("Begin {0}", vbCrLf)
            Builder.AppendFormat("If @FolioNumber >= @FolioActual {0}", vbCrLf)
            Builder.AppendFormat("Begin {0}", vbCrLf)
            Builder.AppendFormat("Update {1} set NextFolio = @FolioNumber + 1 where IsNull(Series,'') = '{2}' {0}", vbCrLf, TableEnc, SerieText)
            Builder.AppendFormat("End {0}", vbCrLf)
            Builder.AppendFormat("Select @FolioNumber As [Folio]", vbCrLf)
            Builder.AppendFormat("End {0}", vbCrLf)
            Builder.AppendFormat("Else {0}", vbCrLf)
            Builder.AppendFormat("Begin {0}", vbCrLf)
            Builder.AppendFormat("Update {1} set NextFolio = NextFolio + 1 where IsNull(Series,'') = '{2}' {0}", vbCrLf, TableEnc, SerieText)
            Builder.AppendFormat("Select @FolioActual As [Folio] {0}", vbCrLf)
            Builder.AppendFormat("End {0}", vbCrLf)
            Builder.AppendFormat("commit tran {0}", vbCrLf)
            ' The [Folio] value is converted to Long here and returned as Object, like the
            ' transactional overload.
            Dim FolioNextNumber As Long = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteScalar(Builder.ToString, ConnectionString)
            Return FolioNextNumber
        End Function

        ''' <summary>
        ''' Returns the active series whose operation type has the exact description "RECIBOS DE
        ''' NOMINA". Each series needs one CLS_TipoComprobanteDAO lookup. The result is an empty
        ''' list when active series exist but none match, and Nothing when there are no active
        ''' series at all. Only header fields are filled, as in GetSeries.
        ''' </summary>
        Public Function GetSeriesReciboNET() As List(Of CLS_SerieInfo)
            Try
                Dim Series As New List(Of CLS_SerieInfo)
                Dim SeriesReciboNet As New List(Of CLS_SerieInfo)
                Series = GetSeries()
                If Series IsNot Nothing Then
                    If Series.Count > 0 Then
                        Dim cls_TipoComprobanteDAO As New CLS_TipoComprobanteDAO
                        For Each serie As CLS_SerieInfo In Series
                            Dim nuevoTipoComp As New CLS_TipoComprobanteInfo
                            nuevoTipoComp = cls_TipoComprobanteDAO.GetTipoComprobante(serie.OperationType)
                            If nuevoTipoComp.Descripcion = "RECIBOS DE NOMINA" Then
                                SeriesReciboNet.Add(serie)
                            End If
                        Next
                        Return SeriesReciboNet
                    End If
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Transactional version of the name lookup. The header and the ranges are read through the
        ''' given transaction, while the table name is resolved with the instance ConnectionString.
        ''' The range is chosen for the stored NextFolio, and no folio is allocated.
        ''' </summary>
        Public Function GetSerieBySerie(ByVal SerieName As String, ByVal CLS_SqlCommandWithTransaction As CLS_SqlCommandWithTransaction) As CLS_SerieInfo
            Try
                Dim ENC As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim TableHead As String = ENC.GetHeaderTableName(m_BookNamePrefix)
                Dim Query As String
                Query = String.Format("select * from {0} where (num_doc>0)and(ltrim(rtrim(isnull(series,'')))='{1}');", TableHead, EscapeSqlText(SerieName.Trim))
                Dim dt As DataTable = CLS_SqlCommandWithTransaction.ExecuteDatable(Query)
                Dim SerieInfo As CLS_SerieInfo = Nothing
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim Row As DataRow
                    Row = dt.Rows(0)
                    SerieInfo = GetSerieHeader(SerieInfo, Row)
                    GetSerieFoliosWithTransact(SerieInfo, CLS_SqlCommandWithTransaction)
                    GetSerieRange(SerieInfo, SerieInfo.NextFolio)
                End If
                Return SerieInfo
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_SerieDAO.GetSerieBySerie: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Loads a series by name and selects the range that covers a given folio number without
        ''' allocating anything. Passing 0 gives the same result as GetSerieBySerie, because
        ''' GetSerieRange then uses NextFolio.
        ''' </summary>
        Public Function GetSerieBySerieFolio(ByVal SerieName As String, ByVal FolioNumber As Long) As CLS_SerieInfo
            Try
                Dim ENC As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim TableHead As String = ENC.GetHeaderTableName(m_BookNamePrefix)
                Dim Query As String
                Query = String.Format("select * from {0} where (num_doc>0)and(ltrim(rtrim(isnull(series,'')))='{1}');", TableHead, EscapeSqlText(SerieName.Trim))
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(Query, ConnectionString)
                Dim SerieInfo As CLS_SerieInfo = Nothing
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim Row As DataRow
                    Row = dt.Rows(0)
                    SerieInfo = GetSerieHeader(SerieInfo, Row)
                    GetSerieFolios(SerieInfo)
                    GetSerieRange(SerieInfo, FolioNumber)
                End If
                Return SerieInfo
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_SerieDAO.GetSerieBySerieFolio: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Appends one CLS_FoliosInfo per detail row of the series' document (num_doc =
        ''' SerieInfo.Id) to SerieInfo.Folios. The list is not cleared first, so calling this twice
        ''' on one object repeats the ranges. Only serialKey and XmlFolios get defaults for NULL.
        ''' The approval and folio columns are assigned directly, so they must hold values. The
        ''' function returns Nothing.
        ''' </summary>
        Private Function GetSerieFolios(ByVal SerieInfo As CLS_SerieInfo)
            Dim result As Object = Nothing
            Try
                Dim ENC As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim TableDet As String = ENC.GetDetailTableName(m_BookNamePrefix)
                Dim Query As String
                Query = String.Format("select * from {0} where (num_doc>0)and(num_doc={1});", TableDet, SerieInfo.Id)
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(Query, ConnectionString)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim Row As DataRow
                    For Each Row In dt.Rows
                        Dim Folio As CLS_FoliosInfo
                        Folio = New CLS_FoliosInfo
                        Folio.Id = Row("idDet")
                        Folio.ApprovalNumber = Row("approvalNumber")
                        Folio.ApprovalYear = Row("approvalYear")
                        Folio.FirstFolio = Row("firstFolio")
                        Folio.LastFolio = Row("lastFolio")
                        Folio.SerialKey = IIf(IsDBNull(Row("serialKey")), "", Row("serialKey"))
                        Folio.XmlFolios = IIf(IsDBNull(Row("XmlFolios")), "", Row("XmlFolios"))
                        SerieInfo.Folios.Add(Folio)
                    Next
                End If
            Catch ex As Exception
                Throw ex
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Same mapping as GetSerieFolios, with the detail query run through the caller's
        ''' transaction. It also returns Nothing, and it also appends to SerieInfo.Folios without
        ''' clearing it.
        ''' </summary>
        Private Function GetSerieFoliosWithTransact(ByVal SerieInfo As CLS_SerieInfo, ByVal Transaction As CLS_SqlCommandWithTransaction)
            Dim result As Object = Nothing
            Try
                Dim ENC As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim TableDet As String = ENC.GetDetailTableName(m_BookNamePrefix)
                Dim Query As String
                Query = String.Format("select * from {0} where (num_doc>0)and(num_doc={1});", TableDet, SerieInfo.Id)
                Dim dt As DataTable = Transaction.ExecuteDatable(Query)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim Row As DataRow
                    For Each Row In dt.Rows
                        Dim Folio As CLS_FoliosInfo
                        Folio = New CLS_FoliosInfo
                        Folio.Id = Row("idDet")
                        Folio.ApprovalNumber = Row("approvalNumber")
                        Folio.ApprovalYear = Row("approvalYear")
                        Folio.FirstFolio = Row("firstFolio")
                        Folio.LastFolio = Row("lastFolio")
                        Folio.SerialKey = IIf(IsDBNull(Row("serialKey")), "", Row("serialKey"))
                        Folio.XmlFolios = IIf(IsDBNull(Row("XmlFolios")), "", Row("XmlFolios"))
                        SerieInfo.Folios.Add(Folio)
                    Next
                End If
            Catch ex As Exception
                Throw ex
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Returns the raw rows of the active series (Active=1, num_doc&gt;0) from the header
        ''' table. GetSeries maps these rows.
        ''' </summary>
        Public Function GetSeriesTable() As DataTable
            Try
                Dim ENC As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim TableEnc As String = ENC.GetHeaderTableName(m_BookNamePrefix)
                Dim Query As String
                Query = String.Format("select * from {0} where (num_doc>0) and (Active=1)", TableEnc)
                Return SqlHelper.ExecuteDatatable(Query, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Active series that are not marked IsRetencion. A NULL IsRetencion counts as 0, so those
        ''' series are included.
        ''' </summary>
        Public Function GetSeriesComprobantesTables() As DataTable
            Try
                Dim Query As String
                Dim ENC As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim TableEnc As String = ENC.GetHeaderTableName(m_BookNamePrefix)
                Query = String.Format("select * from {0} where (num_doc>0) and (Active=1) and (ISNULL(IsRetencion,0)<>1)", TableEnc)
                Return SqlHelper.ExecuteDatatable(Query, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Active, non-IsRetencion series joined with the user–series book on s.series = us.serie.
        ''' Filtro is placed into the WHERE clause verbatim, so it must be a complete condition
        ''' written against the aliases s and us. A series is returned once for each matching
        ''' user–series row.
        ''' </summary>
        Public Function GetSeriesComprobantesTables(ByVal Filtro As String) As DataTable
            Try
                Dim Query As String
                Dim ENC As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim TableEnc As String = ENC.GetHeaderTableName(m_BookNamePrefix)
                Dim UserSerieTable As String = ENC.GetHeaderTableName("eFact_UserSerie")
                Query = String.Format("select s.* from {0} s inner join {1} us on s.series=us.serie where {2} and (s.num_doc>0) and (s.Active=1) and (ISNULL(s.IsRetencion,0)<>1)", TableEnc, UserSerieTable, Filtro)
                Return SqlHelper.ExecuteDatatable(Query, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Every range row of every series, with no Active filter, as raw detail rows.
        ''' </summary>
        Public Function GetSeriesDetailsTable() As DataTable
            Try
                Dim Query As String
                Dim TableDet As String
                Dim ENC As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                TableDet = ENC.GetDetailTableName(m_BookNamePrefix)
                Query = String.Format("select * from {0} where (num_doc>0)", TableDet)
                Return SqlHelper.ExecuteDatatable(Query, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Maps each active header row through GetSerieHeader. Folios and the range fields are not
        ''' loaded, so each SerieInfo carries header data only. The result is an empty list when
        ''' there are no active series.
        ''' </summary>
        Public Function GetSeries() As List(Of CLS_SerieInfo)
            Dim Series As List(Of CLS_SerieInfo)
            Dim SerieInfo As CLS_SerieInfo = Nothing
            Dim dt As DataTable
            Try
                Series = New List(Of CLS_SerieInfo)
                dt = GetSeriesTable()
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    For Each Row As DataRow In dt.Rows
                        SerieInfo = New CLS_SerieInfo
                        SerieInfo = GetSerieHeader(SerieInfo, Row)
                        Series.Add(SerieInfo)
                    Next
                End If
                Return Series
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' For each active non-IsRetencion series, alters the detail table of its linked book (by
        ''' BookId): it drops any default constraint on GeneraISH and then changes the column to
        ''' FLOAT if it exists. The constraint is dropped first because SQL Server refuses to alter
        ''' a column that a default constraint is bound to. Result holds only the last series'
        ''' ExecuteNonQuery count as a Boolean (nonzero is True), and it stays False when there are
        ''' no series.
        ''' </summary>
        Public Function UpdateGeneraISHFieldFromTable() As Boolean
            Dim ENC As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim Series As List(Of CLS_SerieInfo) = GetSeriesComprobantes()
            Dim Params As String()
            Dim Result As Boolean
            Dim Query As String = String.Empty
            Dim TableDet As String
            Try
                For Each Serie As CLS_SerieInfo In Series
                    TableDet = ENC.GetDetailTableName(Serie.BookId)
                    Params = New String() {TableDet}
                    Dim Builder As New Text.StringBuilder
                    ' @Val starts as '', so when no default constraint is found, OBJECT_ID(@Val)
                    ' is NULL and the drop is skipped.
                    Builder.AppendLine(String.Format("DECLARE @Val VARCHAR(50); "))
                    Builder.AppendLine(String.Format("SET @Val='' ", Params))
                    Builder.AppendLine(String.Format("SELECT @Val = name FROM sys.default_constraints WHERE parent_object_id = object_id(N'{0}') AND col_name(parent_object_id, parent_column_id) = 'GeneraISH';", Params))
                    Builder.AppendLine(String.Format("IF OBJECT_ID(@Val) IS NOT NULL "))
                    Builder.AppendLine(String.Format("BEGIN "))
                    ' EXECUTE with built text is needed because the constraint name is known only
                    ' at run time.
                    Builder.AppendLine(String.Format("EXECUTE ('ALTER TABLE {0} DROP CONSTRAINT ' + @Val) ", Params))
                    Builder.AppendLine(String.Format("END; "))
                    Builder.AppendLine(String.Format("IF EXISTS ("))
                    Builder.AppendLine(String.Format("SELECT * "))
                    Builder.AppendLine(String.Format("FROM INFORMATION_SCHEMA.COLUMNS "))
                    ' The column is looked up by bare TABLE_NAME, so the test matches the detail
                    ' table name exactly as GetDetailTableName returns it.
                    Builder.AppendLine(String.Format("WHERE COLUMN_NAME = 'GeneraISH' and TABLE_NAME='{0}'", Params))
                    Builder.AppendLine(String.Format(") "))
                    Builder.AppendLine(String.Format("BEGIN"))
                    Builder.AppendLine(String.Format("ALTER TABLE {0} ALTER COLUMN GeneraISH FLOAT ", Params))
                    Builder.AppendLine(String.Format("END;"))
                    Query = Builder.ToString
                    Result = CBool(SqlHelper.ExecuteNonQuery(Query, ConnectionString))
                    Query = String.Empty
                Next
                Return Result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function DeleteUnnecessaryFieldsFromTemplate() As Boolean
            Dim Series As List(Of CLS_SerieInfo) = GetSeriesComprobantes()
            Dim Result As Boolean
            Dim Query As String = String.Empty
            Try
                For Each Serie As CLS_SerieInfo In Series
                    Dim Builder As New Text.StringBuilder
                    Builder.AppendLine(String.Format("DECLARE @IdPlantilla INT; "))
                    Builder.AppendLine(String.Format("SELECT @IdPlantilla = ISNULL(CVE_DOC, 0) FROM dbCONF_BLOQ WHERE CVE_BLOQ = {0}; ", Serie.BookId))
                    Builder.AppendLine(String.Format("DELETE FROM dbDOC_CVE02 WHERE NOMBRE='GeneraISH' and cve_doc=@IdPlantilla;"))
                    Query = Builder.ToString
                    Result = CBool(SqlHelper.ExecuteNonQuery(Query, ConnectionString))
                    Query = String.Empty
                Next
                Return Result
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Header-only series list built from GetSeriesComprobantesTables, so series marked
        ''' IsRetencion are left out. UpdateGeneraISHFieldFromTable and
        ''' DeleteUnnecessaryFieldsFromTemplate iterate over this list.
        ''' </summary>
        Public Function GetSeriesComprobantes() As List(Of CLS_SerieInfo)
            Dim Series As List(Of CLS_SerieInfo)
            Dim SerieInfo As CLS_SerieInfo = Nothing
            Dim dt As DataTable
            Try
                Series = New List(Of CLS_SerieInfo)
                dt = GetSeriesComprobantesTables()
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    For Each Row As DataRow In dt.Rows
                        SerieInfo = New CLS_SerieInfo
                        SerieInfo = GetSerieHeader(SerieInfo, Row)
                        Series.Add(SerieInfo)
                    Next
                End If
                Return Series
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Filtered version: Filtro goes unchanged into GetSeriesComprobantesTables, and each row
        ''' produced by the user–series join becomes one SerieInfo.
        ''' </summary>
        Public Function GetSeriesComprobantes(ByVal Filtro As String) As List(Of CLS_SerieInfo)
            Dim Series As List(Of CLS_SerieInfo)
            Dim SerieInfo As CLS_SerieInfo = Nothing
            Dim dt As DataTable
            Try
                Series = New List(Of CLS_SerieInfo)
                dt = GetSeriesComprobantesTables(Filtro)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    For Each Row As DataRow In dt.Rows
                        SerieInfo = New CLS_SerieInfo
                        SerieInfo = GetSerieHeader(SerieInfo, Row)
                        Series.Add(SerieInfo)
                    Next
                End If
                Return Series
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Loads a series by document number, with ranges, and picks the range for NextFolio.
        ''' Unlike the name lookups, there is no num_doc&gt;0 condition. The result is Nothing when
        ''' no row has that id.
        ''' </summary>
        Public Function GetSerie(ByVal ID As Integer) As CLS_SerieInfo
            Try
                Dim ENC As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim TableHead As String = ENC.GetHeaderTableName(m_BookNamePrefix)
                Dim Query As String = String.Format("select * from {0} where num_doc={1}", TableHead, ID)
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(Query, ConnectionString)
                Dim SerieInfo As CLS_SerieInfo = Nothing
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim Row As DataRow
                    Row = dt.Rows(0)
                    SerieInfo = GetSerieHeader(SerieInfo, Row)
                    GetSerieFolios(SerieInfo)
                    GetSerieRange(SerieInfo, SerieInfo.NextFolio)
                End If
                Return SerieInfo
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Adds 1 to the stored counter of the series with SerieInfo.Id and returns the number of
        ''' rows affected: 1 when the id exists, 0 otherwise. The counter is not read back, and the
        ''' caller's SerieInfo.NextFolio is left as it was.
        ''' </summary>
        Public Function SetNextFolio(ByVal SerieInfo As CLS_SerieInfo) As Integer
            Try
                Dim Query As String
                Dim ENC As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim TableEnc As String = ENC.GetHeaderTableName(m_BookNamePrefix)
                Query = String.Format("update {0} set NextFolio=NextFolio+1 where(num_doc={1});", TableEnc, SerieInfo.Id.ToString)
                Return SqlHelper.ExecuteNonQuery(Query, ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_SerieDAO.SetNextFolio: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Same increment, run through the caller's transaction, so it commits or rolls back with
        ''' the rest of that transaction's work.
        ''' </summary>
        Public Function SetNextFolio(ByVal SerieInfo As CLS_SerieInfo, ByVal CLS_SQLCommandWithTransaction As CLS_SqlCommandWithTransaction) As Integer
            Try
                Dim Query As String
                Dim ENC As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim TableEnc As String = ENC.GetHeaderTableName(m_BookNamePrefix)
                Query = String.Format("update {0} set NextFolio=NextFolio+1 where(num_doc={1});", TableEnc, SerieInfo.Id.ToString)
                Return CLS_SQLCommandWithTransaction.ExecuteNonQuery(Query)
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_SerieDAO.SetNextFolio: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Sets the counter to an exact value, with no check against the current value or the
        ''' ranges. After SetNextFolioTo(s, 200), a GetFolioNumber call with folio 0 returns 200.
        ''' </summary>
        Public Function SetNextFolioTo(ByVal SerieInfo As CLS_SerieInfo, ByVal NextFolio As Long) As Integer
            Try
                Dim Query As String
                Dim ENC As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim TableEnc As String = ENC.GetHeaderTableName(m_BookNamePrefix)
                Query = String.Format("update {0} set NextFolio={2} where(num_doc={1});", TableEnc, SerieInfo.Id.ToString, NextFolio)
                Return SqlHelper.ExecuteNonQuery(Query, ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_SerieDAO.SetNextFolio: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Exact-value version run through the caller's transaction.
        ''' </summary>
        Public Function SetNextFolioTo(ByVal SerieInfo As CLS_SerieInfo, ByVal NextFolio As Long, ByVal CLS_SQLComandWithTransact As CLS_SqlCommandWithTransaction) As Integer
            Try
                Dim Query As String
                Dim ENC As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim TableEnc As String = ENC.GetHeaderTableName(m_BookNamePrefix)
                Query = String.Format("update {0} set NextFolio={2} where(num_doc={1});", TableEnc, SerieInfo.Id.ToString, NextFolio)
                Return CLS_SQLComandWithTransact.ExecuteNonQuery(Query)
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_SerieDAO.SetNextFolio: {0}", ex.Message))
            End Try
        End Function

        Public Shared Function CreateFolioSATDatabaseTables(completeLocalPath As String) As Boolean
            Dim ret As Boolean = False
            Dim Query As String
            Try
                Query = My.Resources.FoliosSATBulkInsert
                Query = Replace(Query, "@@FilePath", completeLocalPath)
                If Not String.IsNullOrEmpty(Query) Then
                    SqlHelper.ExecuteNonQuery(Query, CONFIG.SystemConnectionString, 999)
                    ret = True
                End If
            Catch ex As Exception
                Dim errMSG As String = String.Format("CLS_CertificadoDAO.CreateFolioSATDatabaseTables: {0}", ex.Message)
                Console.WriteLine(errMSG)
                Throw New Exception(errMSG)
            End Try
            Return ret
        End Function

        ''' <summary>
        ''' Returns the SATfolios rows for one RFC. The query runs through the inherited
        ''' ExecuteDatatable with Nothing for both of its other arguments.
        ''' </summary>
        Public Function GetFoliosSATbyRFC(ByVal emisorRFC As String) As DataTable
            Dim query As String
            Dim TableName As String = SatFoliosTableName
            Try
                query = "SELECT * FROM " & TableName & " WHERE rfc='" & EscapeSqlText(emisorRFC) & "'"
                Return ExecuteDatatable(query, Nothing, Nothing)
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_SerieDAO.GetFoliosSATbyRFC: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Every SATfolios row, through the same inherited ExecuteDatatable call.
        ''' </summary>
        Public Function GetFoliosListadoSAT() As DataTable
            Dim query As String
            Dim TableName As String = SatFoliosTableName
            Try
                query = "SELECT * FROM " & TableName
                Return ExecuteDatatable(query, Nothing, Nothing)
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_SerieDAO.GetFoliosListadoSAT: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Resets the project's numbering and data, with each statement sent as a separate call and
        ''' no surrounding transaction. An error partway through leaves the earlier truncations
        ''' done. The steps, in order: all series counters go back to 1; the header and detail
        ''' tables of each series' linked book are emptied and their block counters reset; the same
        ''' is done for every table listed by CLS_ComprobanteBAL; the eFact_QRCode table is emptied;
        ''' and dbInvoiceControl is emptied if it exists. The return value is the last call's
        ''' result.
        ''' </summary>
        Public Function RestartProject() As Integer
            Try
                Dim ENC As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim TableEnc As String = ENC.GetHeaderTableName(m_BookNamePrefix)
                Dim Query As String = String.Format("Update {0} set NextFolio = 1 where(num_doc > 0);", TableEnc)
                ' The series rows themselves stay. Only their counters return to 1, so allocation
                ' starts again at folio 1.
                Dim Result As Integer = ExecuteNonQuery(Query.ToString, Nothing, Nothing)

                'eFact_Folios
                Dim SerieBAL As New Satelites.Facturak.BusinessLayer.CLS_SerieBAL
                ' The series come from the business layer rather than from GetSeries in this
                ' class.
                Dim Series As List(Of CLS_SerieInfo) = SerieBAL.GetSeries
                Dim Tab_Det As String
                Dim CVE_BLOQ As String
                For Each Serie As CLS_SerieInfo In Series
                    TableEnc = ENC.GetHeaderTableName(Serie.BookId).ToString.Trim
                    Tab_Det = ENC.GetDetailTableName(Serie.BookId).ToString.Trim
                    ' The block key is looked up as a scalar subquery in dbMaestra by the book's
                    ' header and detail table names. If more than one dbMaestra row matches, the
                    ' UPDATE fails with a subquery error.
                    CVE_BLOQ = String.Format("Select CVE_BLOQ From dbMaestra where TAB_ENC = '{0}' and TAB_DET = '{1}'", TableEnc, Tab_Det)
                    Dim queryBuilder As New Text.StringBuilder
                    queryBuilder.AppendFormat("Truncate Table {0}; Truncate Table {1} {2};", TableEnc, Tab_Det, vbCrLf)
                    queryBuilder.AppendFormat("Update dbConf_Bloq set Fol_Act = 1 where cve_Bloq = ({0})", CVE_BLOQ)
                    Result = ExecuteNonQuery(queryBuilder.ToString, Nothing, Nothing)
                Next

                'Comprobantes Timbrados - Para todas las empresas
                Dim CompBAL As New Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL
                Dim Comprobantes As DataTable = CompBAL.GetComprobantesTables
                For Each row As DataRow In Comprobantes.Rows
                    ' Here the table names and the block key come straight from the listed rows,
                    ' so the block is updated by its key in dbConf_Bloq with no dbMaestra lookup.
                    TableEnc = row("tab_enc").ToString.Trim
                    Tab_Det = row("tab_det").ToString.Trim
                    CVE_BLOQ = row("cve_bloq").ToString.Trim
                    Dim queryBuilder As New Text.StringBuilder
                    queryBuilder.AppendFormat("Truncate Table {0}; Truncate Table {1} {2};", TableEnc, Tab_Det, vbCrLf)
                    queryBuilder.AppendFormat("Update dbConf_Bloq set Fol_Act = 1 where cve_Bloq = '{0}';", CVE_BLOQ)
                    Result = ExecuteNonQuery(queryBuilder.ToString, Nothing, Nothing)
                Next

                'eFact_QrCode
                TableEnc = ENC.GetHeaderTableName("eFact_QRCode".ToString)
                Comprobantes = CompBAL.GetComprobantesTables
                Dim QRQueryBuilder As New Text.StringBuilder
                QRQueryBuilder.AppendFormat("Truncate Table {0} {1};", TableEnc, vbCrLf)
                ' The QR code block is found by its description, Des_Bloq, rather than by key.
                QRQueryBuilder.AppendFormat("Update dbConf_Bloq set Fol_Act = 1 where Des_Bloq = '{0}';", "eFact_QRCode".ToString)
                Result = ExecuteNonQuery(QRQueryBuilder.ToString, Nothing, Nothing)

                'Asignacion de folios
                Dim queryDeleteControl As New Text.StringBuilder
                ' The existence check comes first because dbInvoiceControl may not exist, and
                ' TRUNCATE on a missing table would raise an error.
                If SqlHelper.TableExists("dbInvoiceControl", CONFIG.SystemConnectionString) Then
                    queryDeleteControl.AppendFormat("Truncate Table {0} {1};", "dbInvoiceControl", vbCrLf)
                    Result = ExecuteNonQuery(queryDeleteControl.ToString, Nothing, Nothing)
                End If

                Return Result
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_SerieDAO.RestartProject: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Checks for the SATfolios table on CONFIG.SystemConnectionString. Failures are written to
        ''' the console and rethrown with only the message.
        ''' </summary>
        Public Function SatFoliosTableExists() As Boolean
            Try
                Return SqlHelper.TableExists(SatFoliosTableName, CONFIG.SystemConnectionString)
            Catch ex As Exception
                Dim errMSG As String = String.Format("CLS_SerieDAO.SatFoliosTableExists: {0}", ex.Message)
                Console.WriteLine(errMSG)
                Throw New Exception(errMSG)
            End Try
        End Function

        ''' <summary>
        ''' Returns the SERIALKEY of every range row with num_doc&gt;0, and the caller checks those
        ''' values for a match.
        ''' </summary>
        Public Function VerifyIfExistSerialKey(ByVal SerialKey As String) As DataTable
            Try
                Dim ENC As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim TableDet As String = ENC.GetDetailTableName(m_BookNamePrefix)
                Dim Query As String
                Query = String.Format("SELECT SERIALKEY FROM {0} where num_doc > 0", TableDet)
                Return SqlHelper.ExecuteDatatable(Query, ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_SerieDAO.SetNextFolio: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Lists the documents in dbconf_doc whose description contains eFact_S, except three named
        ''' books, as Id/BookName columns. In a LIKE pattern the underscore matches any single
        ''' character, so eFact_S also matches descriptions such as eFactXS.
        ''' </summary>
        Public Function GetSimpleSeriesTemplateTable() As DataTable
            Try
                Dim builder As New Text.StringBuilder
                builder.AppendLine("select cve_doc as Id, desc_doc as BookName")
                builder.AppendLine("from dbconf_doc where desc_doc like '%eFact_S%' and desc_doc <> 'eFact_Sucursales' and desc_doc <> 'eFact_SRecibidas09' and desc_doc <> 'efact_Supplier'")
                Return SqlHelper.ExecuteDatatable(builder.ToString, ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_SerieDAO.SetNextFolio: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Builds a WHERE fragment for other queries: the series linked to operation types with
        ''' TipoOperacion = 2 become " or (ep.SerieReferencia in (''NC'',''NCB''))". Quotes are
        ''' written doubled, so the fragment is meant to sit inside a quoted SQL string, and the
        ''' outer query must define the alias ep. The result is an empty string when there are no
        ''' rows, when the query returns Nothing, or on any error.
        ''' </summary>
        Public Function GetSeriesNotasCreditoQueryPart() As String
            Dim ENC As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim TableName As String = ENC.GetHeaderTableName(m_BookNamePrefix)
            Dim OperationTypeTable As String = ENC.GetHeaderTableName("eFact_OperType")
            Dim Condition As String = String.Empty
            Try
                ' The left outer join keeps operation types that have no series. Their NULL Series
                ' becomes "" and adds an empty entry to the list.
                Dim Query As String = String.Format("select F.Series,F.OperationType from {0} OT left outer join {1} F on F.OperationType= OT.num_doc where OT.TipoOperacion={2} and OT.num_doc>0", OperationTypeTable, TableName, 2)
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(Query, ConnectionString)
                If dt Is Nothing Then Return String.Empty
                For Each row As DataRow In dt.Rows
                    If String.IsNullOrEmpty(Condition) Then
                        Condition = String.Format("''{0}''", row("Series").ToString)
                    Else
                        Condition = Condition + String.Format(",''{0}''", row("Series").ToString)
                    End If
                Next
                If Not String.IsNullOrEmpty(Condition) Then
                    Condition = String.Format(" or (ep.SerieReferencia in ({0}))", Condition)
                End If
                GetSeriesNotasCreditoQueryPart = Condition
            Catch ex As Exception
                GetSeriesNotasCreditoQueryPart = String.Empty
            End Try

        End Function

        ''' <summary>
        ''' Active series whose OperationType is the eFact_OperType row with TypeDescription
        ''' 'PAGOS', as Series and BookId columns only. The = subquery fails if more than one row
        ''' has that description.
        ''' </summary>
        Public Function GetSeriesPAG() As DataTable
            Dim ENC As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim TableEnc As String = ENC.GetHeaderTableName(CLS_SerieDAO.BookName())
            Dim OperTypeTable As String = ENC.GetHeaderTableName("eFact_OperType")
            Dim SqlQuery As String = String.Format("SELECT Series,BookId FROM {0} WHERE Active=1 AND num_doc > 0 AND OperationType=(select NUM_DOC from {1} where TypeDescription = 'PAGOS')", TableEnc, OperTypeTable)
            Return SqlHelper.ExecuteDatatable(SqlQuery, ConnectionString)
        End Function

        ''' <summary>
        ''' Sums TotalAPagar over the non-cancelled documents in the series' linked book (by BookId)
        ''' whose UUIDCFDIRelacionado matches, and rounds the total to 2 decimals. For example,
        ''' 120.5 plus 79.25 gives 199.75. The table name is resolved with the instance
        ''' ConnectionString, but the sum runs on CONFIG.SystemConnectionString. The result is 0
        ''' when the table name is empty.
        ''' </summary>
        Public Function GetMontosNotasByUUIDCFDIRelacional(ByVal SerieInfo As CLS_SerieInfo, ByVal UUIDCFDIRelacional As String) As Decimal
            Try
                Dim ENC As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim TableNC As String = ENC.GetHeaderTableName(SerieInfo.BookId)
                Dim notasCreditoAcumulado As Double = 0
                If Not String.IsNullOrEmpty(TableNC) Then
                    Dim SqlQuery As String = String.Format("SELECT SUM(TotalAPagar) FROM {0} WHERE UUIDCFDIRelacionado = '{1}' AND NUM_DOC > 0 AND IsCancelled = 0;", TableNC, EscapeSqlText(UUIDCFDIRelacional))
                    Dim result As Object = SqlHelper.ExecuteScalar(SqlQuery, CONFIG.SystemConnectionString)
                    ' SUM over no matching rows yields NULL. Its text is empty, TryParse fails and
                    ' sets the value to 0, so the method returns 0.
                    If Double.TryParse(result.ToString(), notasCreditoAcumulado) Then
                        Return Math.Round(notasCreditoAcumulado, 2)
                    End If
                End If
                Return notasCreditoAcumulado
            Catch ex As Exception
                Throw New Exception(String.Format("GetMontosNotasByUUIDCFDIRelacional: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Saves a view template for a series book and returns the result of Save. The template
        ''' named DefaultView is loaded, and if it has no parent (ParentTemplate &lt;= 0), a blank
        ''' template is used instead. Book, parent, empty version, description and the field list
        ''' are then set, with the fields taken from the book's template and adjusted for
        ''' OperationType by GetTemplateFields.
        ''' </summary>
        Public Function CreateViewSerie(ByVal DefaultView As String, ByVal BookInfo As CLS_BookInfo, ByVal OperationType As Integer) As Integer
            Try
                Dim Template As New CLS_Template(DefaultView)
                If Template.ParentTemplate <= 0 Then
                    Template = New CLS_Template
                End If
                With Template
                    .BookId = BookInfo.Id
                    .ParentTemplate = BookInfo.TemplateId
                    .Version = String.Empty
                    .Description = DefaultView
                    .Fields = GetTemplateFields(BookInfo, OperationType)
                    Return .Save
                End With
            Catch ex As Exception
                Throw New Exception(String.Format("CreateViewSerie: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Takes the book template's fields sorted by tab index and adjusts them by operation type.
        ''' For type 1 it hides EstadoPagado and Observaciones. For type 5 it also hides the payment
        ''' and order fields, and sets UsoCFDI to P01 and Moneda to XXX as hidden defaults. Every
        ''' field it hides is also made not mandatory, so a hidden field is never required. Any
        ''' other operation type leaves all fields as they are.
        ''' </summary>
        Private Function GetTemplateFields(ByVal BookInfo As CLS_BookInfo, ByVal OperationType As Integer) As eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Dim ParentTemplate As New CLS_Template(BookInfo.TemplateId)
            Dim FieldsCollection As eBOOK.BusinessLayer.CLS_Template_Field_Collection = eBOOK.BusinessLayer.CLS_Template_Field_Collection.SortFieldsByTabIndex(ParentTemplate.Fields)
            For Each field As CLS_Template_Fields In FieldsCollection
                With field
                    Select Case OperationType
                        Case 1
                            Select Case .FieldName
                                Case "EstadoPagado", "Observaciones"
                                    .Hide = True
                                    .isMandatory = False
                                Case Else
                                    'nothing
                            End Select
                        Case 5
                            Select Case .FieldName
                                Case "EstadoPagado", "Observaciones", "CondicionesPago", "MetodoDePago", "NoDeOrden", "FormaDePago"
                                    .Hide = True
                                    .isMandatory = False
                                Case "UsoCFDI"
                                    .DefaultValue = "P01"
                                    .Hide = True
                                    .isMandatory = False
                                Case "Moneda"
                                    .DefaultValue = "XXX"
                                    .Hide = True
                                    .isMandatory = False
                                Case Else
                                    'nothing
                            End Select

                    End Select
                End With
            Next
            Return FieldsCollection
        End Function

        ''' <summary>
        ''' Returns the subset configured under DefaultSubsetCode. When BookId &gt; 0, a new
        ''' configuration is created if none exists; then title, edit/new/delete permissions, the
        ''' hidden email, Excel and preview buttons, the book source and the filter are all
        ''' overwritten and saved on every call. With BookId &lt;= 0 nothing is saved, and the
        ''' loaded configuration, possibly Nothing, is returned as is.
        ''' </summary>
        Public Function GetOrCreateDefaultSubset(ByVal BookId As Integer, ByVal DefaultSubsetCode As String, ByVal Title As String, ByVal FilterId As Integer) As CLS_SubsetInfo
            Try
                Dim SubsetBAL As New eBook.BusinessLayer.InternalBooks.CLS_SubSet
                Dim DefaultSubset As CLS_SubsetInfo = SubsetBAL.GetSubSetConfiguration(DefaultSubsetCode)
                If BookId > 0 Then
                    If DefaultSubset Is Nothing Then DefaultSubset = New CLS_SubsetInfo
                    With DefaultSubset
                        .Code = DefaultSubsetCode
                        .Title = Title
                        .AllowEdit = True
                        .AllowNew = True
                        .AllowDelete = True
                        .DisplayEmailButton = False
                        .DisplayExcelButton = False
                        .DisplayPreviewButton = False
                        .SourceId = BookId
                        .FilterId = FilterId
                        .SourceType = CLS_SubsetInfo.eSubSetSourceType.BookSubset
                    End With
                    SubsetBAL.Save(DefaultSubset)
                End If
                Return DefaultSubset
            Catch ex As Exception
                Throw New Exception(String.Format("GetOrCreateDefaultSubset: {0}", ex.Message))
            End Try
        End Function
    End Class
End Namespace
