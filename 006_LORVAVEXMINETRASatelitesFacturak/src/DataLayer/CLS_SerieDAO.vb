' Stores and reads invoice series: each series is a header row in the book named by
' m_BookNamePrefix, with one detail row per approved folio range, and the header carries the
' NextFolio counter. A lookup builds a CLS_SerieInfo in a fixed order: GetSerieHeader maps the
' header row, GetSerieFolios or GetSerieFoliosWithTransact appends the range rows to its Folios
' list, and GetSerieRange copies the range that covers a chosen folio onto the series itself.
' GetFolioNumber hands out folios by reading and advancing NextFolio in one SQL batch, while
' SetNextFolio and SetNextFolioTo change the counter directly. Overloads that take a
' CLS_SqlCommandWithTransaction send their statements through that object; the others use
' SqlHelper with ConnectionString, and most table names are resolved on each call through
' CLS_MAESTRA. The remaining methods list series for other callers and run maintenance such as
' schema changes, template setup and a full data reset.
Imports System.Text

Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer

Namespace DataLayer


    ''' <summary>
    ''' Declares no fields, only two constants, so calls on one instance depend on each other only
    ''' through the database and the connection string they use.
    ''' </summary>
    Public Class CLS_SerieDAO
        Inherits CLS_BaseDataObject

#Region "Constants"

        ''' <summary>
        ''' Book name handed to CLS_MAESTRA to find the series header and detail tables; BookName
        ''' exposes the same text, and GetSeriesPAG uses that property instead of the constant.
        ''' </summary>
        Private Const m_BookNamePrefix As String = "eFact_Folios"
        ''' <summary>
        ''' Literal table name used as is, not resolved through CLS_MAESTRA; GetFoliosSATbyRFC,
        ''' GetFoliosListadoSAT and SatFoliosTableExists read it.
        ''' </summary>
        Private Const SatFoliosTableName As String = "SATfolios"

#End Region

#Region "Properties"

        ''' <summary>
        ''' Typed Object although it returns the String constant, so callers get a value that is
        ''' converted wherever a String is expected.
        ''' </summary>
        Public Shared ReadOnly Property BookName() As Object
            Get
                Return m_BookNamePrefix
            End Get
        End Property

#End Region

#Region "Public Functions"

        ''' <summary>
        ''' Writes a new series: the header fields and one detail row per entry in SerieInfo.Folios
        ''' go to InsertinBook in a single call, and the new header id is stored into SerieInfo.Id
        ''' and returned. Exceptions from any step reach the caller.
        ''' </summary>
        Public Function Insert(ByVal SerieInfo As CLS_SerieInfo) As Integer
            Try

                Dim fields As New List(Of CLS_FieldValues)
                With SerieInfo
                    ' Series is saved trimmed, matching the ltrim/rtrim comparison that the name
                    ' lookups in this class apply.
                    fields.Add(New CLS_FieldValues("Series", IIf(IsDBNull(.Serie.Trim), String.Empty, .Serie.Trim), eBOOK.DataLayer.ModEnums.FieldType.Text))
                    ' The counter starts at the first folio of the series: with FirstFolio 501,
                    ' the first GetFolioNumber call with folio 0 hands out 501 and leaves
                    ' NextFolio at 502.
                    fields.Add(New CLS_FieldValues("NextFolio", .FirstFolio, eBOOK.DataLayer.ModEnums.FieldType.NumberT))
                    fields.Add(New CLS_FieldValues("Rfc", .Rfc, eBOOK.DataLayer.ModEnums.FieldType.Text))
                    fields.Add(New CLS_FieldValues("OperationType", .OperationType, eBOOK.DataLayer.ModEnums.FieldType.NumberT))
                    fields.Add(New CLS_FieldValues("BookId", .BookId, eBOOK.DataLayer.ModEnums.FieldType.NumberT))
                    ' Booleans are stored as 1 or 0; GetSeriesTable keeps only Active=1 rows and
                    ' the comprobante lists drop rows whose IsRetencion is 1.
                    fields.Add(New CLS_FieldValues("Active", IIf(.Active, 1, 0), eBOOK.DataLayer.ModEnums.FieldType.NumberT))
                    fields.Add(New CLS_FieldValues("IsRetencion", IIf(.IsRetencion, 1, 0), eBOOK.DataLayer.ModEnums.FieldType.NumberT))
                    fields.Add(New CLS_FieldValues("TimbraFactura", .TimbraFactura, eBOOK.DataLayer.ModEnums.FieldType.Text))
                    fields.Add(New CLS_FieldValues("OmitirFactura", .OmitirFactura, eBOOK.DataLayer.ModEnums.FieldType.Text))
                End With

                Dim fieldsDetail As List(Of List(Of CLS_FieldValues))
                fieldsDetail = New List(Of List(Of CLS_FieldValues))
                ' Folios must not be Nothing, since For Each over Nothing throws; an empty list
                ' inserts the header with no range rows.
                Dim Folios As List(Of CLS_FoliosInfo) = SerieInfo.Folios
                For Each folio As CLS_FoliosInfo In Folios
                    Dim file As New List(Of CLS_FieldValues)
                    With folio
                        ' Each range becomes one detail row in list order; unlike Update,
                        ' XmlFolios is written here.
                        file.Add(New CLS_FieldValues("ApprovalNumber", .ApprovalNumber, eBOOK.DataLayer.ModEnums.FieldType.NumberT))
                        file.Add(New CLS_FieldValues("ApprovalYear", .ApprovalYear, eBOOK.DataLayer.ModEnums.FieldType.NumberT))
                        file.Add(New CLS_FieldValues("FirstFolio", .FirstFolio, eBOOK.DataLayer.ModEnums.FieldType.NumberT))
                        file.Add(New CLS_FieldValues("LastFolio", .LastFolio, eBOOK.DataLayer.ModEnums.FieldType.NumberT))
                        file.Add(New CLS_FieldValues("SerialKey", .SerialKey, eBOOK.DataLayer.ModEnums.FieldType.Text))
                        file.Add(New CLS_FieldValues("XmlFolios", .XmlFolios, eBOOK.DataLayer.ModEnums.FieldType.Text))
                    End With
                    fieldsDetail.Add(file)
                Next

                'Inserta el renglón
                Dim id As Integer = eBOOK.DataLayer.Functions.InsertinBook(m_BookNamePrefix, fields, fieldsDetail, ConnectionString)
                ' This id is the header key that later calls match as num_doc, such as Update,
                ' GetSerie and SetNextFolio.
                With SerieInfo
                    .Id = id
                End With

                ' When Serie is empty, a second call updates the Series field of the row just
                ' inserted, addressed by the new id, with SerieInfo.Serie.
                If SerieInfo.Serie = String.Empty Then
                    'Actualiza el renglón generado
                    Dim fieldsUpdate As New List(Of CLS_FieldValues)
                    fieldsUpdate.Add(New CLS_FieldValues("Series", SerieInfo.Serie, eBOOK.DataLayer.ModEnums.FieldType.Text))
                    eBOOK.DataLayer.Functions.UpdateinBook(m_BookNamePrefix, fieldsUpdate, Nothing, id, ConnectionString)
                End If
                Return id

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Rewrites an existing series addressed by SerieInfo.Id and returns the value UpdateinBook
        ''' gives back. Unlike Insert, it writes the current NextFolio rather than FirstFolio,
        ''' leaves Active and IsRetencion out of the field list, and omits XmlFolios from the range
        ''' rows.
        ''' </summary>
        Public Function Update(ByVal SerieInfo As CLS_SerieInfo) As Integer
            Dim returned As Integer
            Try
                Dim fields As New List(Of CLS_FieldValues)
                With SerieInfo
                    fields.Add(New CLS_FieldValues("Series", IIf(IsDBNull(.Serie.Trim), "", .Serie.Trim), eBOOK.DataLayer.ModEnums.FieldType.Text))
                    ' NextFolio is written from the object, so the object must carry the current
                    ' counter; a value read before later reservations sets the stored counter back
                    ' to that older number.
                    fields.Add(New CLS_FieldValues("NextFolio", .NextFolio, eBOOK.DataLayer.ModEnums.FieldType.NumberT))
                    fields.Add(New CLS_FieldValues("Rfc", .Rfc, eBOOK.DataLayer.ModEnums.FieldType.Text))
                    fields.Add(New CLS_FieldValues("OperationType", .OperationType, eBOOK.DataLayer.ModEnums.FieldType.NumberT))
                    fields.Add(New CLS_FieldValues("BookId", .BookId, eBOOK.DataLayer.ModEnums.FieldType.NumberT))
                    fields.Add(New CLS_FieldValues("TimbraFactura", .TimbraFactura, eBOOK.DataLayer.ModEnums.FieldType.Text))
                    fields.Add(New CLS_FieldValues("OmitirFactura", .OmitirFactura, eBOOK.DataLayer.ModEnums.FieldType.Text))
                End With
                ' Every range in Folios is sent each time, in list order, together with the header
                ' fields in one UpdateinBook call.
                Dim fieldsDetail As New List(Of List(Of CLS_FieldValues))
                Dim Folios As List(Of CLS_FoliosInfo) = SerieInfo.Folios
                For Each Folio As CLS_FoliosInfo In Folios
                    Dim fileDetail As New List(Of CLS_FieldValues)
                    With Folio
                        fileDetail.Add(New CLS_FieldValues("ApprovalNumber", .ApprovalNumber, eBOOK.DataLayer.ModEnums.FieldType.NumberT))
                        fileDetail.Add(New CLS_FieldValues("ApprovalYear", .ApprovalYear, eBOOK.DataLayer.ModEnums.FieldType.NumberT))
                        fileDetail.Add(New CLS_FieldValues("FirstFolio", .FirstFolio, eBOOK.DataLayer.ModEnums.FieldType.NumberT))
                        fileDetail.Add(New CLS_FieldValues("LastFolio", .LastFolio, eBOOK.DataLayer.ModEnums.FieldType.NumberT))
                        fileDetail.Add(New CLS_FieldValues("SerialKey", .SerialKey, eBOOK.DataLayer.ModEnums.FieldType.Text))
                    End With
                    fieldsDetail.Add(fileDetail)
                Next
                returned = eBOOK.DataLayer.Functions.UpdateinBook(m_BookNamePrefix, fields, fieldsDetail, SerieInfo.Id, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
            Return returned
        End Function

        ''' <summary>
        ''' Finds one series by name and fills it completely: header, all ranges, and the range
        ''' covering NextFolio. Returns Nothing when no header row matches; when several match, only
        ''' the first row returned is used.
        ''' </summary>
        Public Function GetSerieBySerie(ByVal SerieName As String) As CLS_SerieInfo
            Dim SerieInfo As CLS_SerieInfo
            Try
                Dim eBook_Maestra As New eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim Strsql As String
                Dim LocalTableName As String = eBook_Maestra.GetHeaderTableName(m_BookNamePrefix)

                ' num_doc>0 skips rows with a non-positive key, and isnull plus ltrim/rtrim make a
                ' NULL or blank Series equal to an empty name. Doubling quotes keeps the name a
                ' single literal, e.g. O'Brien becomes 'O''Brien'.
                Strsql = String.Format("select * from {0} where num_doc>0 and (ltrim(rtrim(isnull(series,'')))='{1}');", LocalTableName.Trim(), SerieName.Trim().Replace("'", "''"))

                Dim SerieDataTable As DataTable = SqlHelper.ExecuteDatatable(Strsql, ConnectionString)

                SerieInfo = Nothing
                If SerieDataTable IsNot Nothing Then
                    If SerieDataTable.Rows.Count > 0 Then
                        Dim row As DataRow = SerieDataTable.Rows(0)
                        ' SerieInfo is Nothing at this point, so GetSerieHeader creates the
                        ' instance it returns.
                        SerieInfo = GetSerieHeader(SerieInfo, row)
                        GetSerieFolios(SerieInfo)
                        ' Picks the range for the current counter: with ranges 1-100 and 101-200
                        ' and NextFolio 150, the second range's approval data, SerialKey and
                        ' bounds are copied onto the series.
                        GetSerieRange(SerieInfo, SerieInfo.NextFolio)
                    End If
                End If

                Return SerieInfo
            Catch ex As Exception
                ' Only the message text is carried into the new exception; the original type and
                ' stack are not attached.
                Throw New System.Exception(String.Format("CLS_SerieDAO.GetSerieBySerie: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Same lookup as the one-argument overload, but the header query and its table-name
        ''' resolution use connectionString_. The ranges are still read by GetSerieFolios, which
        ''' uses ConnectionString.
        ''' </summary>
        Public Function GetSerieBySerie(ByVal SerieName As String, ByVal connectionString_ As String) As CLS_SerieInfo
            Dim SerieInfo As CLS_SerieInfo
            Dim _ConnectionStr = connectionString_
            Try

                Dim eBook_Maestra As New eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = _ConnectionStr
                }

                Dim LocalTableName As String
                LocalTableName = eBook_Maestra.GetHeaderTableName(m_BookNamePrefix)


                Dim SerieDataTable As DataTable = _
                    SqlHelper.ExecuteDatatable(String.Format _
                                               ("select * from {0} where (num_doc>0)and(ltrim(rtrim(isnull(series,'')))='{1}');",
                                                LocalTableName, SerieName.Trim().Replace("'", "''")), _ConnectionStr)

                SerieInfo = Nothing
                If SerieDataTable IsNot Nothing Then
                    If SerieDataTable.Rows.Count > 0 Then
                        Dim row As DataRow = SerieDataTable.Rows(0)
                        SerieInfo = GetSerieHeader(SerieInfo, row)
                        GetSerieFolios(SerieInfo)
                        GetSerieRange(SerieInfo, SerieInfo.NextFolio)
                    End If
                End If


                Return SerieInfo
            Catch ex As Exception
                Throw New System.Exception(String.Format("CLS_SerieDAO.GetSerieBySerie: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Copies header columns into SerieInfo, creating it when Nothing, and returns it. A DBNull
        ''' column takes a fixed default: Id 0, Rfc empty, OperationType 1, Active 0, NextFolio 1,
        ''' BookId 0, IsRetencion 0, TimbraFactura empty, OmitirFactura True. All ten columns must
        ''' be present in the row, or Row(name) throws.
        ''' </summary>
        Private Function GetSerieHeader(ByVal SerieInfo As CLS_SerieInfo, ByVal Row As DataRow) As CLS_SerieInfo
            If SerieInfo Is Nothing Then
                SerieInfo = New CLS_SerieInfo
            End If
            With SerieInfo
                .Id = IIf(Not IsDBNull(Row("num_doc")), Row("num_doc"), 0)
                .Rfc = IIf(Not IsDBNull(Row("rfc")), Row("rfc"), "")
                .OperationType = IIf(Not IsDBNull(Row("operationtype")), Row("operationtype"), 1)
                ' Series is trimmed on read as well, so a value stored with padding still compares
                ' equal to the trimmed names used elsewhere.
                .Serie = IIf(Not IsDBNull(Row("series")), Row("series").ToString().Trim(), "")
                .Active = IIf(Not IsDBNull(Row("active")), Row("active"), 0)
                .NextFolio = IIf(Not IsDBNull(Row("nextFolio")), Row("nextFolio"), 1)
                .BookId = IIf(Not IsDBNull(Row("BookId")), Row("BookId"), 0)
                .IsRetencion = IIf(Not IsDBNull(Row("IsRetencion")), Row("IsRetencion"), 0)
                .TimbraFactura = IIf(Not IsDBNull(Row("TimbraFactura")), Row("TimbraFactura"), "")
                .OmitirFactura = IIf(Not IsDBNull(Row("OmitirFactura")), Row("OmitirFactura"), True)
            End With
            Return SerieInfo
        End Function

        ''' <summary>
        ''' Sets the series' active range from its Folios list for FolioNumber; a FolioNumber of 0
        ''' is replaced by SerieInfo.NextFolio. Throws when SerieInfo or its Folios is Nothing; an
        ''' empty list changes nothing.
        ''' </summary>
        Private Sub GetSerieRange(ByVal SerieInfo As CLS_SerieInfo, ByVal FolioNumber As Long)
            If SerieInfo IsNot Nothing Then
                If SerieInfo.Folios IsNot Nothing Then
                    For Each FolioInfo As CLS_FoliosInfo In SerieInfo.Folios
                        ' The substitution sits inside the loop, so after the first pass it has no
                        ' further effect unless NextFolio is itself 0.
                        If FolioNumber = 0 Then
                            FolioNumber = SerieInfo.NextFolio
                        End If
                        ' The upper test is LastFolio >= FolioNumber - 1, so a range also matches
                        ' the folio just past its end: range 1-100 matches folio 101. When several
                        ' ranges match, the last one in list order wins.
                        If FolioInfo IsNot Nothing And FolioInfo.FirstFolio <= FolioNumber And FolioInfo.LastFolio >= (FolioNumber - 1) Then
                            SerieInfo.ApprovalNumber = FolioInfo.ApprovalNumber
                            SerieInfo.ApprovalYear = FolioInfo.ApprovalYear
                            SerieInfo.FirstFolio = FolioInfo.FirstFolio
                            SerieInfo.LastFolio = FolioInfo.LastFolio
                            SerieInfo.SerialKey = FolioInfo.SerialKey
                            SerieInfo.XmlFolios = FolioInfo.XmlFolios
                        End If
                        ' Independently of the match, LastFolio ends as the largest LastFolio
                        ' seen. Trace with ranges 1-100 then 101-200, folio 150, starting
                        ' LastFolio 0: the first range does not match but raises LastFolio to 100
                        ' and sets FirstFolio to 150; the second matches and copies 101-200. For
                        ' folio 300 nothing matches, so approval fields stay unset, LastFolio
                        ' becomes 200 and FirstFolio 300.
                        If SerieInfo.LastFolio < FolioInfo.LastFolio Then
                            SerieInfo.LastFolio = FolioInfo.LastFolio
                            SerieInfo.FirstFolio = FolioNumber
                        End If
                    Next
                Else
                    Throw New System.Exception("La serie especificada no tiene rangos activos. Favor de revisar con su administrador del sistema.")
                End If
            Else
                Throw New System.Exception("No recibí los datos de la serie a cargar.")
            End If
        End Sub

        ''' <summary>
        ''' Loads a series inside the caller's transaction and reserves a folio for it: unless
        ''' Re_Timbrar is True, GetFolioNumber advances the counter and its result replaces
        ''' SerieInfo.NextFolio; with Re_Timbrar the counter is left alone and NextFolio becomes 0.
        ''' The range is then chosen for FolioNumber, which is converted to Long and must be
        ''' numeric.
        ''' </summary>
        Public Function GetSerieFolio(ByVal SerieName As String, ByVal FolioNumber As String, ByVal Transaction As CLS_SqlCommandWithTransaction, Optional ByVal Re_Timbrar As Boolean = False) As CLS_SerieInfo
            Dim SerieInfo As CLS_SerieInfo
            Try
                Dim eBook_Maestra As New eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim LocalTableName As String = eBook_Maestra.GetHeaderTableName(m_BookNamePrefix)
                Dim sql As String = String.Format("select * from {0} where (num_doc>0)and(ltrim(rtrim(isnull(series,'')))='{1}');", LocalTableName, SerieName.Trim().Replace("'", "''"))

                ' Runs through the caller's CLS_SqlCommandWithTransaction instead of SqlHelper, as
                ' do the reservation and the range read below.
                Dim SerieDataTable As DataTable = Transaction.ExecuteDatable(sql)
                SerieInfo = Nothing
                If SerieDataTable IsNot Nothing Then
                    If SerieDataTable.Rows.Count > 0 Then
                        Dim row As DataRow = SerieDataTable.Rows(0)
                        SerieInfo = GetSerieHeader(SerieInfo, row)
                        Dim Actfolio As Long = 0
                        If Not Re_Timbrar Then
                            ' The Serie read from the row is passed, not SerieName. With NextFolio
                            ' 10, FolioNumber "0" returns 10 and leaves the counter at 11, while
                            ' "15" returns 15 and sets it to 16.
                            Actfolio = GetFolioNumber(SerieInfo.Serie, FolioNumber, Transaction)
                        End If
                        SerieInfo.NextFolio = Actfolio
                        GetSerieFoliosWithTransact(SerieInfo, Transaction)
                        ' When FolioNumber is "0", GetSerieRange falls back to the NextFolio set
                        ' just above, so the range chosen is the one covering the reserved folio;
                        ' under Re_Timbrar that fallback is 0.
                        GetSerieRange(SerieInfo, FolioNumber)
                    End If
                End If
                Return SerieInfo
            Catch ex As Exception
                Throw New System.Exception(String.Format("CLS_SerieDAO.GetSerieBySerie: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Same flow without a caller transaction. The GetFolioNumber overload used here commits
        ''' its own transaction, so the reserved folio stays consumed even if reading the ranges
        ''' later fails.
        ''' </summary>
        Public Function GetSerieFolio(ByVal SerieName As String, ByVal FolioNumber As String, Optional ByVal Re_Timbrar As Boolean = False) As CLS_SerieInfo
            Dim SerieInfo As CLS_SerieInfo
            Try
                Dim eBook_Maestra As New eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim LocalTableName As String = eBook_Maestra.GetHeaderTableName(m_BookNamePrefix)


                Dim SerieDatatable As DataTable = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (num_doc>0)and(ltrim(rtrim(isnull(series,'')))='{1}');", LocalTableName, SerieName.Trim().Replace("'", "''")), ConnectionString)
                SerieInfo = Nothing
                If SerieDatatable IsNot Nothing Then
                    If SerieDatatable.Rows.Count > 0 Then
                        Dim row As DataRow = SerieDatatable.Rows(0)
                        SerieInfo = GetSerieHeader(SerieInfo, row)
                        Dim Actfolio As Long = 0
                        If Not Re_Timbrar Then
                            Actfolio = GetFolioNumber(SerieInfo.Serie, FolioNumber)
                        End If
                        SerieInfo.NextFolio = Actfolio
                        GetSerieFolios(SerieInfo)
                        GetSerieRange(SerieInfo, FolioNumber)
                    End If
                End If
                Return SerieInfo
            Catch ex As Exception
                Throw New System.Exception(String.Format("CLS_SerieDAO.GetSerieBySerie: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Reserves or records a folio inside the caller's transaction and returns it as a Long in
        ''' an Object, since no return type is declared. For a positive FolioNumber the batch
        ''' returns that number and raises NextFolio to FolioNumber + 1 only when FolioNumber &gt;=
        ''' NextFolio; for 0 or less it returns the current NextFolio and adds 1. When no header row
        ''' with NUM_DOC &gt; 0 has this Series, nothing inside the IF runs and no value is
        ''' selected.
        ''' </summary>
        Public Function GetFolioNumber(ByVal Serie As String, ByVal FolioNumber As String, ByVal Transact As CLS_SqlCommandWithTransaction)
            Dim eBook_Maestra As New eBOOK.DataLayer.CLS_MAESTRA With {
                .ConnectionString = ConnectionString
            }
            Dim LocalTableName As String = eBook_Maestra.GetHeaderTableName(m_BookNamePrefix)
            Dim SafeSerie As String = Replace(Serie, "'", "''")
            Dim query As New StringBuilder
            query.AppendFormat("declare @FolioNumber bigint {0}", vbCrLf)
            query.AppendFormat("declare @FolioActual bigint {0}", vbCrLf)
            ' CLng runs before any SQL is sent, so a non-numeric FolioNumber throws
            ' InvalidCastException here, and a valid one enters the batch as a numeric literal.
            query.AppendFormat("set @FolioNumber = {1} {0}", vbCrLf, CLng(FolioNumber))
            ' Series is matched exactly here, without the trimming the header lookups apply.
            query.AppendFormat("set @FolioActual = (Select NextFolio from {1} where IsNull(Series,'') = '{2}' AND NUM_DOC > 0) {0}", vbCrLf, LocalTableName, SafeSerie)
            ' This IF has no BEGIN, so it governs only the following IF...ELSE statement, which
            ' holds the whole rest of the logic; the ELSE pairs with the inner IF @FolioNumber >
            ' 0.
            query.AppendFormat("If exists (select num_doc from {1} where IsNull(Series,'') = '{2}' AND NUM_DOC > 0) {0}", vbCrLf, LocalTableName, SafeSerie)
            query.AppendFormat("If @FolioNumber > 0 {0}", vbCrLf)
            query.AppendFormat("Begin {0}", vbCrLf)
            ' Requests below the counter, e.g. 5 with NextFolio 10, are returned unchanged and
            ' leave NextFolio at 10.
            query.AppendFormat("If @FolioNumber >= @FolioActual {0}", vbCrLf)
            query.AppendFormat("Begin {0}", vbCrLf)
            query.AppendFormat("Update {1} set NextFolio = @FolioNumber + 1 where IsNull(Series,'') = '{2}' {0}", vbCrLf, LocalTableName, SafeSerie)
            query.AppendFormat("End {0}", vbCrLf)
            ' No line break follows this SELECT because the format string has no {0}; the closing
            ' bracket of [Folio] still separates it from the End appended next.
            query.AppendFormat("Select @FolioNumber As [Folio]", vbCrLf)

            query.AppendFormat("End {0}", vbCrLf)
            query.AppendFormat("Else {0}", vbCrLf)
            query.AppendFormat("Begin {0}", vbCrLf)
            ' With NextFolio 10 the SELECT returns @FolioActual, the 10 read before this update,
            ' and the stored value becomes 11.
            query.AppendFormat("Update {1} set NextFolio = NextFolio + 1 where IsNull(Series,'') = '{2}' {0}", vbCrLf, LocalTableName, SafeSerie)
            query.AppendFormat("Select @FolioActual As [Folio] {0}", vbCrLf)
            query.AppendFormat("End {0}", vbCrLf)

            ' The batch contains no BEGIN TRAN or COMMIT, so the counter change stays under
            ' whatever transaction the caller's object controls.
            Return CLng(Transact.ExecuteScalar(query.ToString()))
        End Function

        ''' <summary>
        ''' Standalone version of the reservation; the IF logic matches the transactional overload,
        ''' but the batch wraps it in its own transaction and locks the counter row while reading
        ''' it.
        ''' </summary>
        Public Function GetFolioNumber(ByVal Serie As String, ByVal FolioNumber As String)
            Dim eBook_Maestra As New eBOOK.DataLayer.CLS_MAESTRA With {
                .ConnectionString = ConnectionString
            }
            Dim LocalTableName As String = eBook_Maestra.GetHeaderTableName(m_BookNamePrefix)
            Dim SafeSerie As String = Replace(Serie, "'", "''")
            Dim query As New StringBuilder
            query.AppendFormat("declare @FolioNumber bigint {0}", vbCrLf)
            query.AppendFormat("declare @FolioActual bigint {0}", vbCrLf)
            ' With XACT_ABORT ON, a runtime error aborts the batch and rolls back the open
            ' transaction, so the counter is not left changed by a failed batch.
            query.AppendFormat("set xact_abort on {0}", vbCrLf)
            query.AppendFormat("begin tran {0}", vbCrLf)
            query.AppendFormat("set @FolioNumber = {1} {0}", vbCrLf, CLng(FolioNumber))
            ' UPDLOCK with HOLDLOCK keeps the counter row locked from this read until the commit,
            ' so two concurrent calls cannot both read the same NextFolio and hand out the same
            ' folio.
            query.AppendFormat("set @FolioActual = (Select NextFolio from {1} with (updlock, holdlock) where IsNull(Series,'') = '{2}' AND NUM_DOC > 0) {0}", vbCrLf, LocalTableName, SafeSerie)
            query.AppendFormat("If exists (select num_doc from {1} where IsNull(Series,'') = '{2}' AND NUM_DOC > 0) {0}", vbCrLf, LocalTableName, SafeSerie)
            query.AppendFormat("If @FolioNumber > 0 {0}", vbCrLf)
            query.AppendFormat("Begin {0}", vbCrLf)
            query.AppendFormat("If @FolioNumber >= @FolioActual {0}", vbCrLf)
            query.AppendFormat("Begin {0}", vbCrLf)
            query.AppendFormat("Update {1} set NextFolio = @FolioNumber + 1 where IsNull(Series,'') = '{2}' {0}", vbCrLf, LocalTableName, SafeSerie)
            query.AppendFormat("End {0}", vbCrLf)
            query.AppendFormat("Select @FolioNumber As [Folio]", vbCrLf)

            query.AppendFormat("End {0}", vbCrLf)
            query.AppendFormat("Else {0}", vbCrLf)
            query.AppendFormat("Begin {0}", vbCrLf)
            query.AppendFormat("Update {1} set NextFolio = NextFolio + 1 where IsNull(Series,'') = '{2}' {0}", vbCrLf, LocalTableName, SafeSerie)
            query.AppendFormat("Select @FolioActual As [Folio] {0}", vbCrLf)
            query.AppendFormat("End {0}", vbCrLf)

            ' The commit ends the transaction and releases the lock taken on the counter read.
            query.AppendFormat("commit tran {0}", vbCrLf)

            Return CLng(SqlHelper.ExecuteScalar(query.ToString(), ConnectionString))
        End Function

        ''' <summary>
        ''' Returns active series whose operation type description is exactly "RECIBOS DE NOMINA",
        ''' making one GetTipoComprobante call per series. Gives Nothing when there are no active
        ''' series at all, and an empty list when some exist but none match.
        ''' </summary>
        Public Function GetSeriesReciboNET() As List(Of CLS_SerieInfo)
            Dim ListaDeSeries As List(Of CLS_SerieInfo)
            Try
                Dim Series As New List(Of CLS_SerieInfo)
                Dim SeriesFilteredForNet As New List(Of CLS_SerieInfo)
                Series = GetSeries()
                Dim TypeOper As CLS_TipoComprobanteInfo
                If Series IsNot Nothing Then
                    If Series.Count > 0 Then
                        Dim operationLogic = New CLS_TipoComprobanteDAO
                        For Each ser In Series
                            TypeOper = New CLS_TipoComprobanteInfo
                            TypeOper = operationLogic.GetTipoComprobante(ser.OperationType)
                            ' The match is an exact string comparison on Descripcion, and
                            ' GetTipoComprobante must return an object here, since a Nothing
                            ' result throws on this line.
                            If TypeOper.Descripcion = "RECIBOS DE NOMINA" Then
                                SeriesFilteredForNet.Add(ser)
                            End If
                        Next
                        ListaDeSeries = SeriesFilteredForNet
                    Else
                        ListaDeSeries = Nothing
                    End If
                Else
                    ListaDeSeries = Nothing
                End If
            Catch ex As Exception
                ' Only the message is kept when rethrowing.
                Throw New Exception(ex.Message)
            End Try
            Return ListaDeSeries
        End Function

        ''' <summary>
        ''' Transactional lookup by name: header and ranges are both read through the caller's
        ''' transaction object, and the range is chosen for the stored NextFolio. Table names are
        ''' still resolved with ConnectionString.
        ''' </summary>
        Public Function GetSerieBySerie(ByVal SerieName As String, ByVal CLS_SqlCommandWithTransaction As CLS_SqlCommandWithTransaction) As CLS_SerieInfo
            Dim SerieInfo As CLS_SerieInfo
            Try
                Dim eBook_Maestra As New eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim LocalTableName As String = eBook_Maestra.GetHeaderTableName(m_BookNamePrefix)

                Dim sql As String = String.Format("select * from {0} where (num_doc>0)and(ltrim(rtrim(isnull(series,'')))='{1}');", LocalTableName, SerieName.Trim().Replace("'", "''"))
                Dim SerieDataTable As DataTable = CLS_SqlCommandWithTransaction.ExecuteDatable(sql)
                SerieInfo = Nothing
                If SerieDataTable IsNot Nothing Then
                    If SerieDataTable.Rows.Count > 0 Then
                        Dim row As DataRow = SerieDataTable.Rows(0)
                        SerieInfo = GetSerieHeader(SerieInfo, row)
                        GetSerieFoliosWithTransact(SerieInfo, CLS_SqlCommandWithTransaction)
                        GetSerieRange(SerieInfo, SerieInfo.NextFolio)
                    End If
                End If
            Catch ex As Exception
                Throw New System.Exception(String.Format("CLS_SerieDAO.GetSerieBySerie: {0}", ex.Message))
            End Try
            Return SerieInfo
        End Function

        ''' <summary>
        ''' Like GetSerieBySerie, but the range is chosen for FolioNumber instead of NextFolio; a
        ''' FolioNumber of 0 falls back to NextFolio inside GetSerieRange.
        ''' </summary>
        Public Function GetSerieBySerieFolio(ByVal SerieName As String, ByVal FolioNumber As Long) As CLS_SerieInfo
            Dim SerieInfo As CLS_SerieInfo
            Try
                Dim eBook_Maestra As New eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim LocalTableName As String = eBook_Maestra.GetHeaderTableName(m_BookNamePrefix)

                Dim SerieDataTable As DataTable =
                    SqlHelper.ExecuteDatatable(
                    String.Format("select * from {0} where (num_doc>0)and(ltrim(rtrim(isnull(series,'')))='{1}');", LocalTableName, SerieName.Trim().Replace("'", "''")), ConnectionString)
                SerieInfo = Nothing
                If SerieDataTable IsNot Nothing Then
                    If SerieDataTable.Rows.Count > 0 Then
                        Dim row As DataRow = SerieDataTable.Rows(0)
                        SerieInfo = GetSerieHeader(SerieInfo, row)
                        GetSerieFolios(SerieInfo)
                        GetSerieRange(SerieInfo, FolioNumber)
                    End If
                End If
            Catch ex As Exception
                Throw New System.Exception(String.Format("CLS_SerieDAO.GetSerieBySerieFolio: {0}", ex.Message))
            End Try
            Return SerieInfo
        End Function

        ''' <summary>
        ''' Appends one CLS_FoliosInfo per detail row linked by num_doc to SerieInfo.Id onto
        ''' SerieInfo.Folios; the list is not cleared, so calling it twice on one object duplicates
        ''' the ranges. The result is delivered through SerieInfo; the return value is always
        ''' Nothing.
        ''' </summary>
        Private Function GetSerieFolios(ByVal SerieInfo As CLS_SerieInfo)
            Dim Returned As Object = Nothing
            Try
                Dim eBook_Maestra As New eBOOK.DataLayer.CLS_MAESTRA With {
                        .ConnectionString = ConnectionString
                    }
                Dim LocalTableName As String = eBook_Maestra.GetDetailTableName(m_BookNamePrefix)

                Dim SerieDataTable As DataTable = _
                    SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (num_doc>0)and(num_doc={1});", LocalTableName, SerieInfo.Id), ConnectionString)
                If SerieDataTable IsNot Nothing Then
                    If SerieDataTable.Rows.Count > 0 Then
                        For Each Row As DataRow In SerieDataTable.Rows
                            Dim Folio As New CLS_FoliosInfo

                            ' approvalNumber through lastFolio are assigned without DBNull checks,
                            ' so a NULL in any of them throws; only serialKey and XmlFolios fall
                            ' back to an empty string.
                            Folio.Id = Row("idDet")
                            Folio.ApprovalNumber = Row("approvalNumber")
                            Folio.ApprovalYear = Row("approvalYear")
                            Folio.FirstFolio = Row("firstFolio")
                            Folio.LastFolio = Row("lastFolio")
                            Folio.SerialKey = IIf(IsDBNull(Row("serialKey")), "", Row("serialKey"))
                            Folio.XmlFolios = IIf(IsDBNull(Row("XmlFolios")), "", Row("XmlFolios"))
                            ' Folios must already be a list on SerieInfo, since Add is called on
                            ' it directly.
                            SerieInfo.Folios.Add(Folio)
                        Next
                    End If
                End If
            Catch ex As Exception
                Throw ex
            End Try
            Return Returned
        End Function

        ''' <summary>
        ''' Same mapping as GetSerieFolios, but the query runs through the caller's transaction
        ''' object; the table name still comes from ConnectionString.
        ''' </summary>
        Private Function GetSerieFoliosWithTransact(ByVal SerieInfo As CLS_SerieInfo, ByVal Transaction As CLS_SqlCommandWithTransaction)
            Dim Returned As Object = Nothing
            Try
                Dim eBook_Maestra As New eBOOK.DataLayer.CLS_MAESTRA With {
                        .ConnectionString = ConnectionString
                    }
                Dim LocalTableName As String = eBook_Maestra.GetDetailTableName(m_BookNamePrefix)
                Dim sql As String = String.Format("select * from {0} where (num_doc>0)and(num_doc={1});", LocalTableName, SerieInfo.Id)

                Dim SerieDataTable As DataTable = Transaction.ExecuteDatable(sql)
                If SerieDataTable IsNot Nothing Then
                    If SerieDataTable.Rows.Count > 0 Then
                        For Each Row As DataRow In SerieDataTable.Rows
                            Dim Folio As New CLS_FoliosInfo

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
                End If
            Catch ex As Exception
                Throw ex
            End Try
            Return Returned
        End Function


        ''' <summary>
        ''' Raw header rows of active series with num_doc &gt; 0; no ranges are read.
        ''' </summary>
        Public Function GetSeriesTable() As DataTable
            Try
                Dim eBook_Maestra As New eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim LocalTableName As String = eBook_Maestra.GetHeaderTableName(m_BookNamePrefix)
                Return SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (num_doc>0) and (Active=1)", LocalTableName), ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' As GetSeriesTable, but excludes retention series; a NULL IsRetencion counts as not
        ''' retention.
        ''' </summary>
        Public Function GetSeriesComprobantesTables() As DataTable
            Try
                Dim eBook_Maestra As New eBOOK.DataLayer.CLS_MAESTRA With {
                        .ConnectionString = ConnectionString
                }
                Dim LocalTableName As String = eBook_Maestra.GetHeaderTableName(m_BookNamePrefix)
                Return SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (num_doc>0) and (Active=1) and (ISNULL(IsRetencion,0)<>1)", LocalTableName), ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Same rows joined to the eFact_UserSerie header table on series = serie. Filtro is
        ''' inserted verbatim as a SQL condition and may refer to the aliases s and us; a series
        ''' linked by several rows of the joined table comes back once per row.
        ''' </summary>
        Public Function GetSeriesComprobantesTables(ByVal Filtro As String) As DataTable
            Try
                Dim bookMap As New eBOOK.DataLayer.CLS_MAESTRA With {
                        .ConnectionString = ConnectionString
                }
                Dim SeriesTable As String = bookMap.GetHeaderTableName(m_BookNamePrefix)
                Dim UserSerieHeader As String = bookMap.GetHeaderTableName("eFact_UserSerie")

                Dim query As String = String.Format("select s.* from {0} s inner join {1} us on s.series=us.serie where {2} and (s.num_doc>0) and (s.Active=1) and (ISNULL(s.IsRetencion,0)<>1)", SeriesTable, UserSerieHeader, Filtro)
                Return SqlHelper.ExecuteDatatable(query, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Every range row of every series with num_doc &gt; 0, active or not.
        ''' </summary>
        Public Function GetSeriesDetailsTable() As DataTable
            Try
                Dim eBook_Maestra As New eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim LocalTableName As String = eBook_Maestra.GetDetailTableName(m_BookNamePrefix)
                Return SqlHelper.ExecuteDatatable(String.Format("select * from {0} where (num_doc>0)", LocalTableName), ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Builds header-only CLS_SerieInfo objects for active series; ranges and range fields are
        ''' not loaded. Returns an empty list, not Nothing, when there are none.
        ''' </summary>
        Public Function GetSeries() As List(Of CLS_SerieInfo)
            Dim SerieInfo As CLS_SerieInfo = Nothing
            Try
                Dim foliosList As New List(Of CLS_SerieInfo)
                Dim SerieDataTable As DataTable = GetSeriesTable()
                If SerieDataTable IsNot Nothing Then
                    If SerieDataTable.Rows.Count > 0 Then
                        For Each Row As DataRow In SerieDataTable.Rows
                            SerieInfo = New CLS_SerieInfo
                            SerieInfo = GetSerieHeader(SerieInfo, Row)
                            foliosList.Add(SerieInfo)
                        Next
                    End If
                End If
                Return foliosList
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' For the detail table of each active non-retention series' book, drops any default
        ''' constraint on GeneraISH and then changes the column to FLOAT if it exists. Returns
        ''' whether the last batch reported a nonzero result, and False when there are no series.
        ''' </summary>
        Public Function UpdateGeneraISHFieldFromTable() As Boolean
            Dim eBook_Maestra As New eBOOK.DataLayer.CLS_MAESTRA With {
                .ConnectionString = ConnectionString
            }
            Dim Series As List(Of CLS_SerieInfo) = GetSeriesComprobantes()
            Dim TableName As String = String.Empty
            Dim FilterTables() As String
            Dim rowsAffected As Boolean
            Try
                For Each Serie In Series
                    ' The table name is resolved from the series' BookId, not from
                    ' m_BookNamePrefix, so each series targets its own document book.
                    TableName = eBook_Maestra.GetDetailTableName(Serie.BookId)
                    ' A String() passed to String.Format becomes its argument array, so {0} in the
                    ' formats below receives TableName.
                    FilterTables = New String() {TableName}
                    Dim sql As New StringBuilder
                    sql.AppendLine(String.Format("DECLARE @Val VARCHAR(50); "))
                    sql.AppendLine(String.Format("SET @Val='' ", FilterTables))
                    ' The name is read from sys.default_constraints because it is not written in
                    ' the code; when none exists @Val stays empty, OBJECT_ID returns NULL and the
                    ' drop is skipped.
                    sql.AppendLine(String.Format("SELECT @Val = name FROM sys.default_constraints WHERE parent_object_id = object_id(N'{0}') AND col_name(parent_object_id, parent_column_id) = 'GeneraISH';", FilterTables))
                    sql.AppendLine(String.Format("IF OBJECT_ID(@Val) IS NOT NULL "))
                    sql.AppendLine(String.Format("BEGIN "))
                    ' Dynamic EXECUTE is needed because ALTER TABLE cannot take the constraint
                    ' name from a variable; the drop must come first because ALTER COLUMN fails
                    ' while a default constraint depends on the column.
                    sql.AppendLine(String.Format("EXECUTE ('ALTER TABLE {0} DROP CONSTRAINT ' + @Val) ", FilterTables))
                    sql.AppendLine(String.Format("END; "))


                    sql.AppendLine(String.Format("IF EXISTS ("))
                    sql.AppendLine(String.Format("SELECT * "))
                    sql.AppendLine(String.Format("FROM INFORMATION_SCHEMA.COLUMNS "))
                    ' TABLE_NAME is compared without a schema, so a same-named table in another
                    ' schema also satisfies the check.
                    sql.AppendLine(String.Format("WHERE COLUMN_NAME = 'GeneraISH' and TABLE_NAME='{0}'", FilterTables))
                    sql.AppendLine(String.Format(") "))
                    sql.AppendLine(String.Format("BEGIN"))
                    sql.AppendLine(String.Format("ALTER TABLE {0} ALTER COLUMN GeneraISH FLOAT ", FilterTables))
                    sql.AppendLine(String.Format("END;"))

                    ' Each iteration overwrites rowsAffected, so only the last series decides the
                    ' result.
                    rowsAffected = SqlHelper.ExecuteNonQuery(sql.ToString, ConnectionString) <> 0
                Next
                Return rowsAffected
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' For each active non-retention series, finds the template id of its block in dbCONF_BLOQ
        ''' and deletes that template's GeneraISH field rows from dbDOC_CVE02. Returns whether the
        ''' last batch reported a nonzero count, and False when there are no series.
        ''' </summary>
        Public Function DeleteUnnecessaryFieldsFromTemplate() As Boolean
            Dim Series As List(Of CLS_SerieInfo) = GetSeriesComprobantes()
            Dim rowsAffected As Boolean
            Try
                For Each Serie In Series
                    Dim sql As New StringBuilder
                    'Este fragmento de codigo tiene el objetivo de eliminar la columa GeneraISH (que fue creada en cada plantilla de comprobante por la el row 238 de AddShipmentFields) de la tabla de templates, esto sucede debido a q los templates son creados en base a lo guardado en el servidor y continen la columna eliminada.
                    sql.AppendLine(String.Format("DECLARE @IdPlantilla INT; "))
                    ' When no dbCONF_BLOQ row has this BookId, @IdPlantilla stays NULL and the
                    ' DELETE matches nothing; ISNULL only maps a NULL CVE_DOC on an existing row
                    ' to 0.
                    sql.AppendLine(String.Format("SELECT @IdPlantilla = ISNULL(CVE_DOC, 0) FROM dbCONF_BLOQ WHERE CVE_BLOQ = {0}; ", Serie.BookId))
                    sql.AppendLine(String.Format("DELETE FROM dbDOC_CVE02 WHERE NOMBRE='GeneraISH' and cve_doc=@IdPlantilla;"))

                    rowsAffected = SqlHelper.ExecuteNonQuery(sql.ToString, ConnectionString) <> 0
                Next
                Return rowsAffected
            Catch ex As Exception
                Throw ex
            End Try

        End Function

        ''' <summary>
        ''' Header-only objects for the rows of GetSeriesComprobantesTables; an empty list when
        ''' there are none.
        ''' </summary>
        Public Function GetSeriesComprobantes() As List(Of CLS_SerieInfo)
            Dim SerieInfo As CLS_SerieInfo = Nothing
            Try
                Dim foliosList As New List(Of CLS_SerieInfo)
                Dim SerieDataTable As DataTable = GetSeriesComprobantesTables()
                If SerieDataTable IsNot Nothing Then
                    If SerieDataTable.Rows.Count > 0 Then
                        For Each Row As DataRow In SerieDataTable.Rows
                            SerieInfo = New CLS_SerieInfo
                            SerieInfo = GetSerieHeader(SerieInfo, Row)
                            foliosList.Add(SerieInfo)
                        Next
                    End If
                End If
                Return foliosList
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Same as the parameterless overload, with Filtro passed unchanged into the joined query.
        ''' </summary>
        Public Function GetSeriesComprobantes(ByVal Filtro As String) As List(Of CLS_SerieInfo)
            Dim SerieInfo As CLS_SerieInfo = Nothing
            Try
                Dim foliosList As New List(Of CLS_SerieInfo)
                Dim SerieDataTable As DataTable = GetSeriesComprobantesTables(Filtro)
                If SerieDataTable IsNot Nothing Then
                    If SerieDataTable.Rows.Count > 0 Then
                        For Each Row As DataRow In SerieDataTable.Rows
                            SerieInfo = New CLS_SerieInfo
                            SerieInfo = GetSerieHeader(SerieInfo, Row)
                            foliosList.Add(SerieInfo)
                        Next
                    End If
                End If
                Return foliosList
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Fully loads one series by header key, like GetSerieBySerie, but without the num_doc &gt;
        ''' 0 filter, so any key that exists is found. Returns Nothing when the key is absent.
        ''' </summary>
        Public Function GetSerie(ByVal ID As Integer) As CLS_SerieInfo
            Try
                Dim eBook_Maestra As New eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim LocalTableName As String = eBook_Maestra.GetHeaderTableName(m_BookNamePrefix)
                Dim SerieDatatable As DataTable = SqlHelper.ExecuteDatatable(String.Format("select * from {0} where num_doc={1}", LocalTableName, ID), ConnectionString)
                Dim SerieInfo As CLS_SerieInfo = Nothing
                If SerieDatatable IsNot Nothing Then
                    If SerieDatatable.Rows.Count > 0 Then
                        Dim row As DataRow = SerieDatatable.Rows(0)
                        SerieInfo = GetSerieHeader(SerieInfo, row)
                        GetSerieFolios(SerieInfo)
                        GetSerieRange(SerieInfo, SerieInfo.NextFolio)
                    End If
                End If
                Return SerieInfo
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Adds 1 to NextFolio of the row with num_doc = SerieInfo.Id in one UPDATE and returns the
        ''' affected row count, 0 when the id does not exist. SerieInfo.NextFolio in memory is not
        ''' changed.
        ''' </summary>
        Public Function SetNextFolio(ByVal SerieInfo As CLS_SerieInfo) As Integer
            Dim affectedRows As Integer
            Try
                Dim eBook_Maestra As New eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim LocalTableName As String = eBook_Maestra.GetHeaderTableName(m_BookNamePrefix)

                Dim Query As String = String.Format("update {0} set NextFolio=NextFolio+1 where(num_doc={1});", LocalTableName, SerieInfo.Id.ToString)
                affectedRows = SqlHelper.ExecuteNonQuery(Query, ConnectionString)
            Catch ex As Exception
                Throw New System.Exception(String.Format("CLS_SerieDAO.SetNextFolio: {0}", ex.Message))
            End Try
            Return affectedRows
        End Function

        ''' <summary>
        ''' Same increment, run through the caller's transaction object.
        ''' </summary>
        Public Function SetNextFolio(ByVal SerieInfo As CLS_SerieInfo, ByVal CLS_SqlCommandWithTransaction As CLS_SqlCommandWithTransaction) As Integer
            Dim affectedRows As Integer
            Try
                Dim eBook_Maestra As New eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim LocalTableName As String = eBook_Maestra.GetHeaderTableName(m_BookNamePrefix)
                Dim Query As String = String.Format("update {0} set NextFolio=NextFolio+1 where(num_doc={1});", LocalTableName, SerieInfo.Id.ToString)
                affectedRows = CLS_SqlCommandWithTransaction.ExecuteNonQuery(Query)
            Catch ex As Exception
                Throw New System.Exception(String.Format("CLS_SerieDAO.SetNextFolio: {0}", ex.Message))
            End Try
            Return affectedRows
        End Function

        ''' <summary>
        ''' Sets NextFolio to an exact value: after setting 500, the next GetFolioNumber call with
        ''' folio 0 returns 500. The in-memory object is not updated.
        ''' </summary>
        Public Function SetNextFolioTo(ByVal SerieInfo As CLS_SerieInfo, ByVal NextFolio As Long) As Integer
            Dim affectedRows As Integer
            Try
                Dim eBook_Maestra As New eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim LocalTableName As String = eBook_Maestra.GetHeaderTableName(m_BookNamePrefix)
                Dim Query As String = String.Format("update {0} set NextFolio={2} where(num_doc={1});", LocalTableName, SerieInfo.Id.ToString, NextFolio)
                affectedRows = SqlHelper.ExecuteNonQuery(Query, ConnectionString)
            Catch ex As Exception
                Throw New System.Exception(String.Format("CLS_SerieDAO.SetNextFolio: {0}", ex.Message))
            End Try
            Return affectedRows
        End Function

        ''' <summary>
        ''' Same assignment, run through the caller's transaction object.
        ''' </summary>
        Public Function SetNextFolioTo(ByVal SerieInfo As CLS_SerieInfo, ByVal NextFolio As Long, ByVal CLS_SQLComandWithTransact As CLS_SqlCommandWithTransaction) As Integer
            Dim affectedRows As Integer
            Try
                Dim eBook_Maestra As New eBOOK.DataLayer.CLS_MAESTRA With {
                                               .ConnectionString = ConnectionString
                                           }
                Dim LocalTableName As String = eBook_Maestra.GetHeaderTableName(m_BookNamePrefix)
                Dim Query As String = String.Format("update {0} set NextFolio={2} where(num_doc={1});", LocalTableName, SerieInfo.Id.ToString, NextFolio)
                affectedRows = CLS_SQLComandWithTransact.ExecuteNonQuery(Query)
            Catch ex As Exception
                Throw New System.Exception(String.Format("CLS_SerieDAO.SetNextFolio: {0}", ex.Message))
            End Try
            Return affectedRows
        End Function


        Public Shared Function CreateFolioSATDatabaseTables(ByVal completeLocalPath As String) As Boolean
            Try
                Dim query = My.Resources.FoliosSATBulkInsert
                query = Replace(query, "@@FilePath", completeLocalPath)
                If Not String.IsNullOrEmpty(query) Then
                    SqlHelper.ExecuteNonQuery(query, EVRERA.GLOBAL.CONFIG.SystemConnectionString, 999)
                    Return True
                End If
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_CertificadoDAO.CreateFolioSATDatabaseTables: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function

        ''' <summary>
        ''' Rows of SATfolios for one RFC, with quotes doubled in the literal, read through the
        ''' unqualified ExecuteDatatable helper.
        ''' </summary>
        Public Function GetFoliosSATbyRFC(ByVal emisorRFC As String) As DataTable
            Dim TableName = SatFoliosTableName
            Dim Query As String
            Try
                Query = "SELECT * FROM " & TableName & " WHERE rfc='" & Replace(emisorRFC, "'", "''") & "'"
                Return ExecuteDatatable(Query, Nothing, Nothing)
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_SerieDAO.GetFoliosSATbyRFC: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Every row of SATfolios, with no filter.
        ''' </summary>
        Public Function GetFoliosListadoSAT() As DataTable
            Dim TableName = SatFoliosTableName
            Dim Query As String
            Try
                Query = "SELECT * FROM " & TableName
                Return ExecuteDatatable(Query, Nothing, Nothing)
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_SerieDAO.GetFoliosListadoSAT: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Resets data: series counters go back to 1, the tables of each series' book, of each
        ''' comprobante book, of eFact_QRCode and dbInvoiceControl are emptied with TRUNCATE, and
        ''' the matching dbConf_Bloq counters Fol_Act are set to 1. The return value is the count
        ''' from the last statement run; a failure stops the sequence with earlier steps already
        ''' applied.
        ''' </summary>
        Public Function RestartProject() As Integer
            Dim affectedRows As Integer
            Try
                Dim eBook_Maestra As New eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }

                Dim LocalTableName As String = eBook_Maestra.GetHeaderTableName(m_BookNamePrefix)
                ' Only the series counters are touched in this step; the series rows are not
                ' removed by it.
                Dim Query As String = String.Format("Update {0} set NextFolio = 1 where(num_doc > 0);", LocalTableName)

                affectedRows = ExecuteNonQuery(Query.ToString, Nothing, Nothing)

                Dim SerieBAL As New CLS_SerieBAL
                Dim SeriesList = SerieBAL.GetSeries()

                Dim DetailTableName As String
                Dim ComprobantesTableName As String

                For Each serie In SeriesList
                    LocalTableName = eBook_Maestra.GetHeaderTableName(serie.BookId).ToString.Trim
                    DetailTableName = eBook_Maestra.GetDetailTableName(serie.BookId).ToString.Trim
                    ' This text is a subquery embedded in the UPDATE below; it must yield at most
                    ' one CVE_BLOQ, or SQL Server raises an error and the reset stops.
                    ComprobantesTableName = String.Format("Select CVE_BLOQ From dbMaestra where TAB_ENC = '{0}' and TAB_DET = '{1}'", LocalTableName, DetailTableName)

                    Dim QueryBuilder As New StringBuilder
                    ' TRUNCATE removes every row, and both tables go in the same batch as the
                    ' counter reset.
                    QueryBuilder.AppendFormat("Truncate Table {0}; Truncate Table {1} {2};", LocalTableName, DetailTableName, vbCrLf)
                    QueryBuilder.AppendFormat("Update dbConf_Bloq set Fol_Act = 1 where cve_Bloq = ({0})", ComprobantesTableName)

                    affectedRows = ExecuteNonQuery(QueryBuilder.ToString, Nothing, Nothing)
                Next

                Dim TablesTable As DataTable
                Dim ComprobanteBAL = New CLS_ComprobanteBAL
                TablesTable = ComprobanteBAL.GetComprobantesTables

                ' Each row supplies the table names and block key directly, so no dbMaestra lookup
                ' is needed here.
                For Each RowTable As DataRow In TablesTable.Rows
                    LocalTableName = RowTable("tab_enc").ToString.Trim()
                    DetailTableName = RowTable("tab_det").ToString.Trim()
                    ComprobantesTableName = RowTable("cve_bloq").ToString.Trim()

                    Dim QueryBuilder As New StringBuilder
                    QueryBuilder.AppendFormat("Truncate Table {0}; Truncate Table {1} {2};", LocalTableName, DetailTableName, vbCrLf)
                    ' cve_bloq is compared as a quoted string literal.
                    QueryBuilder.AppendFormat("Update dbConf_Bloq set Fol_Act = 1 where cve_Bloq = '{0}';", ComprobantesTableName)

                    affectedRows = ExecuteNonQuery(QueryBuilder.ToString, Nothing, Nothing)
                Next

                LocalTableName = eBook_Maestra.GetHeaderTableName("eFact_QRCode".ToString())
                TablesTable = ComprobanteBAL.GetComprobantesTables
                Dim QueryBuilder2 As New StringBuilder
                QueryBuilder2.AppendFormat("Truncate Table {0} {1};", LocalTableName, vbCrLf)
                ' The eFact_QRCode block is found by its Des_Bloq name rather than by key.
                QueryBuilder2.AppendFormat("Update dbConf_Bloq set Fol_Act = 1 where Des_Bloq = '{0}';", "eFact_QRCode".ToString())

                affectedRows = ExecuteNonQuery(QueryBuilder2.ToString, Nothing, Nothing)

                Dim QueryBuilder3 As New StringBuilder
                ' The existence check uses the system connection string.
                If EVRERA.DataAccess.SqlHelper.TableExists("dbInvoiceControl", EVRERA.GLOBAL.CONFIG.SystemConnectionString) Then
                    QueryBuilder3.AppendFormat("Truncate Table {0} {1};", "dbInvoiceControl", vbCrLf)
                    affectedRows = ExecuteNonQuery(QueryBuilder3.ToString, Nothing, Nothing)
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_SerieDAO.RestartProject: {0}", ex.Message))
            End Try
            Return affectedRows
        End Function

        ''' <summary>
        ''' Checks for SATfolios via SqlHelper.TableExists on the system connection; failures are
        ''' logged to the console and rethrown with only the message.
        ''' </summary>
        Public Function SatFoliosTableExists() As Boolean
            Dim SeriesTable As String = SatFoliosTableName
            Try
                Dim exists As Boolean = SqlHelper.TableExists(SeriesTable, EVRERA.GLOBAL.CONFIG.SystemConnectionString)
                Return exists
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_SerieDAO.SatFoliosTableExists: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function

        ''' <summary>
        ''' Returns the SERIALKEY column of every range row with num_doc &gt; 0, across all series,
        ''' as a DataTable.
        ''' </summary>
        Public Function VerifyIfExistSerialKey(ByVal SerialKey As String) As DataTable
            Try
                Dim bookMap As New eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim SeriesTable As String = bookMap.GetDetailTableName(m_BookNamePrefix)
                Return SqlHelper.ExecuteDatatable(String.Format("SELECT SERIALKEY FROM {0} where num_doc > 0", SeriesTable), ConnectionString)
            Catch ex As Exception
                Throw New System.Exception(String.Format("CLS_SerieDAO.SetNextFolio: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Lists dbconf_doc entries as Id and BookName whose desc_doc contains eFact_S, minus three
        ''' named exclusions. In LIKE the underscore matches any single character, so a desc_doc
        ''' such as eFactXS also passes.
        ''' </summary>
        Public Function GetSimpleSeriesTemplateTable() As DataTable
            Try
                Dim Query As New StringBuilder
                Query.AppendLine("select cve_doc as Id, desc_doc as BookName")
                Query.AppendLine("from dbconf_doc where desc_doc like '%eFact_S%' and desc_doc <> 'eFact_Sucursales' and desc_doc <> 'eFact_SRecibidas09' and desc_doc <> 'efact_Supplier'")
                Return SqlHelper.ExecuteDatatable(Query.ToString, ConnectionString)
            Catch ex As Exception
                Throw New System.Exception(String.Format("CLS_SerieDAO.SetNextFolio: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Builds a SQL fragment naming every series whose operation type has TipoOperacion = 2:
        ''' series A and B give " or (ep.SerieReferencia in (''A'',''B''))". The quotes are doubled,
        ''' so the fragment fits inside another SQL string literal where each pair reads as one
        ''' quote. An error in the query returns an empty string instead of throwing; table-name
        ''' resolution above the Try still throws.
        ''' </summary>
        Public Function GetSeriesNotasCreditoQueryPart() As String
            Dim bookOperations As New eBOOK.DataLayer.CLS_MAESTRA With {
                .ConnectionString = ConnectionString
            }
            Dim SeriesTable As String = bookOperations.GetHeaderTableName(m_BookNamePrefix)
            Dim operationsType As String = bookOperations.GetHeaderTableName("eFact_OperType")
            Dim querypart As String = String.Empty

            Try
                ' The left join starts from operation types, so a type with no series yields a row
                ' with NULL Series, which becomes the empty entry ''''.
                Dim SerieDataTable As DataTable = SqlHelper.ExecuteDatatable(String.Format("select F.Series,F.OperationType from {0} OT left outer join {1} F on F.OperationType= OT.num_doc where OT.TipoOperacion={2} and OT.num_doc>0", operationsType, SeriesTable, 2), ConnectionString)

                If SerieDataTable Is Nothing Then
                    Return String.Empty
                End If

                For Each Row As DataRow In SerieDataTable.Rows
                    If String.IsNullOrEmpty(querypart) Then
                        querypart = String.Format("''{0}''", Row("Series").ToString())
                    Else
                        querypart = querypart & String.Format(",''{0}''", Row("Series").ToString())
                    End If
                Next

                ' With no rows the fragment stays empty, so callers get String.Empty and no OR
                ' clause.
                If Not String.IsNullOrEmpty(querypart) Then
                    querypart = String.Format(" or (ep.SerieReferencia in ({0}))", querypart)
                End If

                Return querypart

            Catch ex As Exception
                Return String.Empty
            End Try
        End Function

        ''' <summary>
        ''' Active series whose OperationType is the key of the operation type described as PAGOS,
        ''' returning Series and BookId. The subquery must find at most one PAGOS row or the query
        ''' errors, and no Try wraps the call.
        ''' </summary>
        Public Function GetSeriesPAG() As DataTable
            Dim bookMap As New eBOOK.DataLayer.CLS_MAESTRA With {
                .ConnectionString = ConnectionString
            }
            Dim SeriesTable As String = bookMap.GetHeaderTableName(BookName)
            Dim operationsType As String = bookMap.GetHeaderTableName("eFact_OperType")

            Dim queryTable As String = String.Format("SELECT Series,BookId FROM {0} WHERE Active=1 AND num_doc > 0 AND OperationType=(select NUM_DOC from {1} where TypeDescription = 'PAGOS')", SeriesTable, operationsType)
            Return SqlHelper.ExecuteDatatable(queryTable, ConnectionString)

        End Function

        ''' <summary>
        ''' Sums TotalAPagar of non-cancelled documents in the series' book whose
        ''' UUIDCFDIRelacionado equals the given UUID, rounded to two decimals. The header table
        ''' name is resolved from SerieInfo.BookId with ConnectionString, while the sum runs on the
        ''' system connection string.
        ''' </summary>
        Public Function GetMontosNotasByUUIDCFDIRelacional(ByVal SerieInfo As CLS_SerieInfo, ByVal UUIDCFDIRelacional As String) As Decimal
            Try

                Dim eBook_Maestra As New eBOOK.DataLayer.CLS_MAESTRA With {
                    .ConnectionString = ConnectionString
                }
                Dim TableName = eBook_Maestra.GetHeaderTableName(SerieInfo.BookId)

                Dim total As Double = 0.0

                ' An empty table name skips the query because AndAlso short-circuits. When no rows
                ' match, SUM yields NULL, which does not parse as a number, so total is 0 and 0 is
                ' returned; a sum of 1234.567 returns 1234.57.
                If Not String.IsNullOrEmpty(TableName) AndAlso Double.TryParse(SqlHelper.ExecuteScalar(String.Format("SELECT SUM(TotalAPagar) FROM {0} WHERE UUIDCFDIRelacionado = '{1}' AND NUM_DOC > 0 AND IsCancelled = 0;", TableName, Replace(UUIDCFDIRelacional, "'", "''")), EVRERA.GLOBAL.CONFIG.SystemConnectionString).ToString, total) Then
                    Return Math.Round(total, 2)
                Else
                    Return total
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("GetMontosNotasByUUIDCFDIRelacional: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Creates or refreshes the template named DefaultView for a book: the loaded one is kept
        ''' only when its ParentTemplate is positive, otherwise a new template is started. It is
        ''' tied to the book, parented to the book's own template, given the fields from
        ''' GetTemplateFields and saved, and the value returned by Save is returned as the template
        ''' id.
        ''' </summary>
        Public Function CreateViewSerie(ByVal DefaultView As String, ByVal BookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo, ByVal OperationType As Integer) As Integer
            Dim templateId As Integer
            Try
                Dim currentTemplate As New eBook.BusinessLayer.CLS_Template(DefaultView)

                If currentTemplate.ParentTemplate <= 0 Then
                    currentTemplate = New eBook.BusinessLayer.CLS_Template
                End If

                currentTemplate.BookId = BookInfo.Id
                currentTemplate.ParentTemplate = BookInfo.TemplateId
                currentTemplate.Version = String.Empty
                currentTemplate.Description = DefaultView
                currentTemplate.Fields = GetTemplateFields(BookInfo, OperationType)
                templateId = currentTemplate.Save()
            Catch ex As Exception
                Throw New Exception(String.Format("CreateViewSerie: {0}", ex.Message))
            End Try
            Return templateId
        End Function

        ''' <summary>
        ''' Takes the fields of the book's base template sorted by tab index and adjusts them by
        ''' OperationType; operation types other than Factura and PagoRecibido get the sorted fields
        ''' unchanged. Field names are matched exactly, and names not listed keep their settings.
        ''' </summary>
        Private Function GetTemplateFields(ByVal BookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo, ByVal OperationType As Integer) As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Dim currentTemplate As New eBook.BusinessLayer.CLS_Template(BookInfo.TemplateId)

            Dim fieldsInSequence As eBOOK.BusinessLayer.CLS_Template_Field_Collection = eBOOK.BusinessLayer.CLS_Template_Field_Collection.SortFieldsByTabIndex(currentTemplate.Fields)

            For Each field As eBook.BusinessLayer.CLS_Template_Fields In fieldsInSequence

                Select Case OperationType

                    ' For Factura, EstadoPagado and Observaciones become hidden and optional,
                    ' while ExportacionSAT and ObjetoImpuesto are shown and required.
                    Case TypeCFD.Factura
                        Select Case field.FieldName
                            Case "EstadoPagado", "Observaciones"
                                field.Hide = True
                                field.isMandatory = False
                            Case "ExportacionSAT", "ObjetoImpuesto"
                                field.Hide = False
                                field.isMandatory = True
                        End Select

                    ' For PagoRecibido, payment-condition and order fields are hidden and
                    ' optional, UsoCFDI and Moneda get fixed defaults and are hidden, and
                    ' ExportacionSAT and ObjetoImpuesto stay visible and required.
                    Case TypeCFD.PagoRecibido

                        Select Case field.FieldName
                            Case "EstadoPagado", "Observaciones", "CondicionesPago", "MetodoDePago", "NoDeOrden", "FormaDePago"
                                field.Hide = True
                                field.isMandatory = False

                            Case "UsoCFDI"
                                field.DefaultValue = "S01"
                                field.Hide = True
                                field.isMandatory = False

                            Case "Moneda"
                                field.DefaultValue = "XXX"
                                field.Hide = True
                                field.isMandatory = False

                            Case "ExportacionSAT", "ObjetoImpuesto"
                                'Mantener visible
                                field.Hide = False
                                field.isMandatory = True
                        End Select

                End Select

            Next

            Return fieldsInSequence

        End Function

        ''' <summary>
        ''' Looks up a subset configuration by code; when BookId is positive it creates one if
        ''' missing, overwrites its title, source book, filter and permissions with edit, new and
        ''' delete allowed and the email, Excel and preview buttons off, and saves it. With BookId 0
        ''' or less it returns the lookup result untouched, possibly Nothing, and saves nothing.
        ''' </summary>
        Public Function GetOrCreateDefaultSubset(ByVal BookId As Integer, ByVal DefaultSubsetCode As String, ByVal Title As String, ByVal FilterId As Integer) As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
            Try

                Dim subSetBussinessLayer As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
                Dim subsetInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = subSetBussinessLayer.GetSubSetConfiguration(DefaultSubsetCode)
                If BookId > 0 Then
                    If subsetInfo Is Nothing Then
                        subsetInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
                    End If
                    subsetInfo.Code = DefaultSubsetCode
                    subsetInfo.Title = Title
                    subsetInfo.AllowEdit = True
                    subsetInfo.AllowNew = True
                    subsetInfo.AllowDelete = True
                    subsetInfo.DisplayEmailButton = False
                    subsetInfo.DisplayExcelButton = False
                    subsetInfo.DisplayPreviewButton = False
                    subsetInfo.SourceId = BookId
                    subsetInfo.FilterId = FilterId
                    subsetInfo.SourceType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Books

                    subSetBussinessLayer.Save(subsetInfo)
                End If

                Return subsetInfo

            Catch ex As Exception
                Throw New Exception(String.Format("GetOrCreateDefaultSubset: {0}", ex.Message))
            End Try
        End Function

#End Region

    End Class

End Namespace
