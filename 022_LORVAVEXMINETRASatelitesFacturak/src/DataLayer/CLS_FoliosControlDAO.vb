' Keeps a folio-control record holding purchased and consumed folio counts, stored as a
' header/detail book whose physical table names are resolved at run time from the connection.
' GetEntityObject loads one header row and its detail rows, taking both counts from the decoded
' serial key rather than from the plain columns. Insert and Update rebuild that key from the
' counts before writing, so the key and the columns stay in step. SetFoliosControl computes
' starting counts from the series tables, or from the license web service when no control row
' exists yet. The GetFoliosControl overloads add one consumed folio and rewrite the header row.
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace DataLayer
    ''' <summary>
    ''' Data-access object for the folio-control book; each query first resolves the book's header
    ''' or detail table name and then runs against ConnectionString from the base class.
    ''' </summary>
    Public Class CLS_FoliosControlDAO
        Inherits CLS_BaseDataObject

        ''' <summary>
        ''' Book identifier passed to the table-name lookups and to InsertinBook/UpdateinBook.
        ''' </summary>
        Public Const BookName As String = "eFact_FoliosControl"
        Public Const SubSetName As String = "SubSet-eFact_FoliosControl"
        ''' <summary>
        ''' Computed once per instance: the embedded value is decrypted with AES256_Decrypt and then
        ''' re-encrypted with Encrypt, and the result is sent as the SOAP header user name in
        ''' SetFoliosControl.
        ''' </summary>
        Private EncryptUser As String = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Encrypt(LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.AES256_Decrypt("ENCRYPTED_SERVICE_USER_PLACEHOLDER"))
        ''' <summary>
        ''' Same two-step transformation as EncryptUser, used as the SOAP header password.
        ''' </summary>
        Private EncryptPass As String = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Encrypt(LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.AES256_Decrypt("ENCRYPTED_SERVICE_PASSWORD_PLACEHOLDER"))

        ''' <summary>
        ''' Builds the in-memory record: one header row with NUM_DOC &gt; 0 supplies Id and the
        ''' serial key, and every detail row carrying that NUM_DOC becomes one entry in Folios.
        ''' </summary>
        Public Function GetEntityObject() As CLS_FoliosControlInfo

            Try

                Dim HeaderTable As String = Functions.GetHeaderTableName(BookName, ConnectionString)
                Dim DetailTable As String = Functions.GetDetailTableName(BookName, ConnectionString)
                ' Document numbers that are zero or negative are excluded, so only a stored
                ' document can be picked.
                Dim SQL As String = String.Format("Select top(1)  * from {0} where NUM_DOC > 0", HeaderTable)
                Dim dt_Header As DataTable = SqlHelper.ExecuteDatatable(SQL, ConnectionString, 999)
                Dim FCO As New CLS_FoliosControlInfo

                If dt_Header IsNot Nothing AndAlso dt_Header.Rows.Count > 0 Then
                    ' IIf evaluates both branches, so the column is read even when it is null;
                    ' only the chosen value is assigned.
                    FCO.Id = IIf(IsDBNull(dt_Header.Rows(0)("num_doc")), 0, dt_Header.Rows(0)("num_doc"))
                    FCO.SerialKeyENC = IIf(IsDBNull(dt_Header.Rows(0)("SerialKeyENC")), "", dt_Header.Rows(0)("SerialKeyENC"))
                    ' The key is decoded and split on '-', following the
                    ' "{ProjectCode}-0-{purchased}-{consumed}" layout written by Insert and
                    ' Update; for example "P1-0-500-20" gives parts(2)=500 and parts(3)=20. This
                    ' relies on the project code containing no '-' and on the decoded key having
                    ' at least four parts.
                    Dim parts() As String = LORVAVEX.EVRERA.Funciones.Decodifica_(FCO.SerialKeyENC).Split("-"c)
                    FCO.FoliosComprados = parts(2)
                    FCO.FolioConsumidos = parts(3)

                End If
                ' Runs whether or not a header row was found, using whatever Id the object holds
                ' at this point.
                SQL = String.Format("Select * from {0} where NUM_DOC = {1}", DetailTable, FCO.Id)
                Dim dt_Detail As DataTable = SqlHelper.ExecuteDatatable(SQL, ConnectionString, 999)
                If dt_Detail IsNot Nothing AndAlso dt_Detail.Rows.Count > 0 Then

                    For Each dr As DataRow In dt_Detail.Rows
                        Dim detl As New CLS_FoliosControlDetalleInfo
                        ' A null purchase date is replaced by the current time, so every detail
                        ' entry has a date.
                        detl.FechaCompra = IIf(IsDBNull(dr("FechaCompra")), Now, dr("FechaCompra"))
                        detl.Cantidad = IIf(IsDBNull(dr("Cantidad")), 0, dr("Cantidad"))
                        detl.SerialKeyDET = IIf(IsDBNull(dr("SerialKeyDET")), Now, dr("SerialKeyDET"))
                        FCO.Folios.Add(detl)
                    Next
                End If
                Return FCO

            Catch ex As Exception
                ' The error is printed to the console and rethrown as a new exception carrying
                ' only the message text.
                Dim MsgError As String = String.Format("GetEntityObject.GetEntityObject: {0}", ex.Message)
                Console.WriteLine(MsgError)
                Throw New Exception(MsgError)

            End Try

        End Function
        ''' <summary>
        ''' Persists a new record: header fields go in cfv, each detail entry becomes its own field
        ''' list in t, and InsertinBook writes both and returns the new document number.
        ''' </summary>
        Public Function Insert(ByVal EntityObject As CLS_FoliosControlInfo) As Integer

            Try

                Dim cfv As List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues) = New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                With EntityObject
                    ' The key must be rebuilt before the field list is filled, because
                    ' GetEntityObject later reads the counts back from this key; e.g. 500
                    ' purchased and 20 consumed encode "{ProjectCode}-0-500-20".
                    .SerialKeyENC = LORVAVEX.EVRERA.Funciones.Codifica_(String.Format("{0}-0-{1}-{2}", [GLOBAL].CONFIG.ProjectCode, .FoliosComprados.ToString, .FolioConsumidos.ToString))
                    cfv.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FoliosConsumidos", .FolioConsumidos, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eType_Integer))
                    cfv.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FoliosComprados", .FoliosComprados, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eType_Integer))
                    cfv.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SerialKeyENC", .SerialKeyENC, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eType_String))
                End With
                Dim t As List(Of List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)) = New List(Of List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues))
                For Each piDet As CLS_FoliosControlDetalleInfo In EntityObject.Folios
                    Dim tpagos2 As List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues) = New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                    With piDet
                        ' Each detail entry gets its own key from the purchase date formatted as
                        ' yyyyMMdd and the quantity; the entry object itself is modified.
                        .SerialKeyDET = LORVAVEX.EVRERA.Funciones.Codifica_(String.Format("{0}-0-{1}-{2}", [GLOBAL].CONFIG.ProjectCode, .FechaCompra.ToString("yyyyMMdd"), .Cantidad.ToString))


                        tpagos2.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaCompra", .FechaCompra, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eType_Date))
                        tpagos2.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Cantidad", .Cantidad, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eType_Integer))
                        tpagos2.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SerialKeyDET", .SerialKeyDET, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eType_String))
                    End With
                    t.Add(tpagos2)
                Next
                ' The returned document number is written back to the entity, so later calls such
                ' as Update target the same row.
                Dim NumDoc As Integer = CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, cfv, t, ConnectionString)
                EntityObject.Id = NumDoc
                Return NumDoc

            Catch ex As Exception
                Throw ex
            End Try

        End Function
        ''' <summary>
        ''' Same field building as Insert, but UpdateinBook rewrites the document identified by
        ''' EntityObject.Id; Id is then replaced by the number it returns.
        ''' </summary>
        Public Function Update(ByVal EntityObject As CLS_FoliosControlInfo) As Integer

            Try

                Dim cfv As List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues) = New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                With EntityObject
                    ' Regenerated so edited counts and the stored key agree; otherwise
                    ' GetEntityObject would keep returning the old counts.
                    .SerialKeyENC = LORVAVEX.EVRERA.Funciones.Codifica_(String.Format("{0}-0-{1}-{2}", [GLOBAL].CONFIG.ProjectCode, .FoliosComprados.ToString, .FolioConsumidos.ToString))
                    cfv.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FoliosConsumidos", .FolioConsumidos, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eType_Integer))
                    cfv.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FoliosComprados", .FoliosComprados, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eType_Integer))
                    cfv.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SerialKeyENC", .SerialKeyENC, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eType_String))
                End With
                Dim t As List(Of List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)) = New List(Of List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues))
                For Each piDet As CLS_FoliosControlDetalleInfo In EntityObject.Folios
                    Dim tpagos2 As List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues) = New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)
                    With piDet
                        .SerialKeyDET = LORVAVEX.EVRERA.Funciones.Codifica_(String.Format("{0}-0-{1}-{2}", [GLOBAL].CONFIG.ProjectCode, .FechaCompra.ToString("yyyyMMdd"), .Cantidad.ToString))
                        tpagos2.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaCompra", .FechaCompra, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eType_Date))
                        tpagos2.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("Cantidad", .Cantidad, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eType_Integer))
                        tpagos2.Add(New CoreFoundation.Common.DataLayer.CLS_FieldValues("SerialKeyDET", .SerialKeyDET, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.eType_String))
                    End With
                    t.Add(tpagos2)
                Next
                Dim NumDoc As Integer = CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, cfv, t, EntityObject.Id, ConnectionString)
                EntityObject.Id = NumDoc
                Return NumDoc

            Catch ex As Exception
                Throw ex
            End Try

        End Function
        ''' <summary>
        ''' Derives purchased and consumed counts: from the existing control record plus the current
        ''' series ranges, or, when no record exists, from the series ranges plus the downloads
        ''' reported by the license service. The counts are returned without being saved to the
        ''' control book here.
        ''' </summary>
        Public Function SetFoliosControl() As CLS_FoliosControlInfo
            Dim FCO As CLS_FoliosControlInfo = Nothing
            Try
                FCO = New CLS_FoliosControlInfo()
                Dim fDet As New CLS_FoliosControlDetalleInfo

                ' ControlTable belongs to this book, while the header and detail tables come from
                ' the series book and TipComp from the voucher-type book.
                Dim ControlTable As String = Functions.GetHeaderTableName(BookName, ConnectionString)
                Dim HeaderTable As String = Functions.GetHeaderTableName(CLS_SerieDAO.BookName, ConnectionString)
                Dim DetailTable As String = Functions.GetDetailTableName(CLS_SerieDAO.BookName, ConnectionString)
                Dim TipComp As String = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(CLS_TipoComprobanteDAO.BookName, ConnectionString)


                'Recuperamos los folios si es existe la tabla de control de folios
                Dim sSQL As String = String.Format("Select count(*) from {0} where NUM_DOC > 0 ", ControlTable)
                ' Counts control headers with a positive NUM_DOC; zero means no control record has
                ' been created yet.
                Dim usuarioConFolios As Integer = CInt(SqlHelper.ExecuteScalar(sSQL, ConnectionString))
                If Not IsDBNull(usuarioConFolios) AndAlso usuarioConFolios > 0 Then

                    ' Before reloading, the first and last folio of positive detail ranges are
                    ' negated for active series whose operation type has cfdtype 1 or 2 and
                    ' cfddirection 0. The summary query below only takes positive values, so those
                    ' ranges drop out of the new totals.
                    sSQL = String.Format("update {1} set FirstFolio = FirstFolio * -1, LastFolio =  LastFolio * -1 where (FirstFolio > 0 and LastFolio > 0) and num_doc IN (select num_doc from {0} as E WHERE (E.OperationType IN (select num_doc from {2} where num_doc > 0 and cfdtype in (1,2) and cfddirection = 0)) AND (E.Active = 1) AND E.NUM_DOC > 0)", HeaderTable, DetailTable, TipComp)
                    SqlHelper.ExecuteNonQuery(sSQL, ConnectionString)

                    ' Replaces the empty object with the stored record, so the sums below are
                    ' added to the recorded counts.
                    FCO = GetEntityObject()

                End If

                'Si existe la tabla de control de folios, vamos a recuperar los folios consumidos

                Dim sb As New StringBuilder

                ' The batch builds a temporary table with one row per matching active series,
                ' holding its smallest positive FirstFolio and largest positive LastFolio.
                sb.AppendFormat("SELECT E.Series, E.NextFolio, {0}", vbNewLine)
                sb.AppendFormat("(SELECT MIN(D.FirstFolio) FROM {0} D WHERE D.NUM_DOC = E.NUM_DOC AND D.FirstFolio>0) AS FirstFolio, {1}", DetailTable, vbNewLine)
                sb.AppendFormat("(SELECT MAX(D.LastFolio) FROM {0} D WHERE D.NUM_DOC = E.NUM_DOC AND D.LastFolio>0) AS LastFolio, {1}", DetailTable, vbNewLine)
                sb.AppendFormat("CAST(0.0 AS FLOAT) AS TOTAL, CAST(0.0 AS FLOAT) AS RESTAN {0}", vbNewLine)
                sb.AppendFormat("INTO #FOLIOS_TMP {0}", vbNewLine)
                sb.AppendFormat("FROM {0} E {1}", HeaderTable, vbNewLine)
                sb.AppendFormat("WHERE (E.OperationType IN (select num_doc from {0} where num_doc > 0 and cfdtype in (1,2) and cfddirection in (0,2))) AND (E.Active = 1) AND E.NUM_DOC > 0 {1}", TipComp, vbNewLine)
                sb.AppendFormat("ORDER BY SERIES {0}", vbNewLine)
                ' Per series, TOTAL = LastFolio - FirstFolio + 1 and RESTAN = LastFolio -
                ' NextFolio + 1; with First 1, Last 100 and Next 41 this gives TOTAL 100 and
                ' RESTAN 60, i.e. 40 consumed. A series with no positive range keeps null values,
                ' which SUM ignores.
                sb.AppendFormat("UPDATE #FOLIOS_TMP SET TOTAL = LastFolio - FirstFolio + 1, RESTAN = LastFolio - NextFolio + 1 {0}", vbNewLine)
                ' Returns a single summary row; isnull turns an empty set into zeros, so
                ' FOLIOSCOMPRADOS = 0 means nothing to add.
                sb.AppendFormat("SELECT  isnull(SUM(TOTAL),0) AS FOLIOSCOMPRADOS,isnull(SUM(TOTAL),0)- isnull(SUM(RESTAN),0) AS FOLIOSCONSUMIDOS, isnull(SUM(RESTAN),0) AS RESTAN FROM  #FOLIOS_TMP {0}", vbNewLine)
                sb.AppendFormat("DROP TABLE #FOLIOS_TMP {0}", vbNewLine)
                Dim Tabla_D As DataTable = SqlHelper.ExecuteDatatable(sb.ToString, ConnectionString)

                ' Only positive purchased totals are merged into the record.
                If Tabla_D IsNot Nothing AndAlso (Tabla_D.Rows.Count > 0 And Tabla_D.Rows(0)("FOLIOSCOMPRADOS") > 0) Then
                    If IsDBNull(FCO.FolioConsumidos) Then FCO.FolioConsumidos = 0
                    If IsDBNull(FCO.FoliosComprados) Then FCO.FoliosComprados = 0

                    ' Adds to the loaded counts when a control record existed, or to the new
                    ' object's values otherwise.
                    FCO.FolioConsumidos += Tabla_D.Rows(0)("FOLIOSCONSUMIDOS")
                    FCO.FoliosComprados += Tabla_D.Rows(0)("FOLIOSCOMPRADOS")

                    ' One detail entry dated now records the whole purchased total from the series
                    ' tables.
                    fDet.FechaCompra = Now
                    fDet.Cantidad = Tabla_D.Rows(0)("FOLIOSCOMPRADOS")
                    FCO.Folios.Add(fDet)


                End If


                ' Only when no control record exists are the purchased folios also taken from the
                ' license web service.
                If Not IsDBNull(usuarioConFolios) AndAlso usuarioConFolios = 0 Then

                    Dim ws As New CoreFoundation.MinetraLicenseService.Service
                    ws.UserAgent = "Apache-HttpClient/4.1.1 (java 1.5)"
                    ' The SOAP authentication header carries the two values computed in the field
                    ' initializers.
                    ws.AuthSoapHdValue = New CoreFoundation.MinetraLicenseService.AuthSoapHd With {.UserName = EncryptUser, .Password = EncryptPass}

                    Dim dt_Foliosweb As New DataTable
                    ' The query is keyed by the configured license code and project code.
                    dt_Foliosweb = ws.GetFoliosDescargados([GLOBAL].CONFIG.LicenseCode, [GLOBAL].CONFIG.ProjectCode)
                    If Not IsNothing(dt_Foliosweb) Then
                        For Each dr As DataRow In dt_Foliosweb.Rows
                            Dim detl As New CLS_FoliosControlDetalleInfo
                            detl.FechaCompra = dr("Fha_Alta")
                            ' Net quantity per row is credito minus cargo, e.g. 100 and 20 give
                            ' 80. It is added to the purchased count only; the consumed count is
                            ' unchanged.
                            detl.Cantidad = dr("credito") - dr("cargo")
                            FCO.Folios.Add(detl)
                            FCO.FoliosComprados = FCO.FoliosComprados + detl.Cantidad
                        Next
                    End If

                End If

                Return FCO
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Negates the first and last folio of every positive detail range for active series whose
        ''' operation type has cfdtype 1 or 2 and cfddirection 0 or 2, and returns the number of
        ''' affected rows.
        ''' </summary>
        Public Function DeactivateOldFolios() As Integer
            Try
                Dim HeaderTable As String = Functions.GetHeaderTableName(CLS_SerieDAO.BookName, ConnectionString)
                Dim DetailTable As String = Functions.GetDetailTableName(CLS_SerieDAO.BookName, ConnectionString)
                Dim TipComp As String = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(CLS_TipoComprobanteDAO.BookName, ConnectionString)


                ' Negating both bounds keeps the values in place while the "> 0" filters in
                ' SetFoliosControl skip them.
                Dim sSQL As String = String.Format("update {1} set FirstFolio = FirstFolio * -1, LastFolio =  LastFolio * -1 where (FirstFolio > 0 and LastFolio > 0) and num_doc IN (select num_doc from {0} as E WHERE (E.OperationType IN (select num_doc from {2} where num_doc > 0 and cfdtype in (1,2) and cfddirection in (0,2))) AND (E.Active = 1) AND E.NUM_DOC > 0)", HeaderTable, DetailTable, TipComp)
                Return SqlHelper.ExecuteNonQuery(sSQL, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Records one consumed folio: loads the record, adds one to the consumed count, rebuilds
        ''' the key, and updates the header row with that Id through the caller's transaction.
        ''' </summary>
        Public Function GetFoliosControl(ByVal Transaction As CLS_SqlCommandWithTransaction) As CLS_FoliosControlInfo
            Try

                Dim HeaderTable As String = Functions.GetHeaderTableName(BookName, ConnectionString)


                Dim Serie As New CLS_FoliosControlInfo()

                'Recuperamos los folios si es existe la tabla de control de folios
                Serie = GetEntityObject()

                If Not IsNothing(Serie) Then

                    Dim sb As New StringBuilder
                    ' With 500 purchased and 20 consumed this becomes 21, and the key below
                    ' encodes "{ProjectCode}-0-500-21".
                    Serie.FolioConsumidos += 1

                    Dim sKey As String = LORVAVEX.EVRERA.Funciones.Codifica_(String.Format("{0}-0-{1}-{2}", [GLOBAL].CONFIG.ProjectCode, Serie.FoliosComprados.ToString, Serie.FolioConsumidos.ToString))

                    sb.AppendFormat("declare @FoliosConsumidos bigint {0}", vbNewLine)
                    sb.AppendFormat("set @FoliosConsumidos = {0}{1}", Serie.FolioConsumidos.ToString, vbNewLine)


                    ' Counts and key are written together so GetEntityObject reads back the
                    ' incremented value; single quotes in the key are doubled because it sits
                    ' inside a SQL string literal.
                    sb.AppendFormat("update {0} set FoliosConsumidos = {1}, FoliosComprados = {2}, SerialKeyENC = '{3}'  where num_doc = {4}", HeaderTable, Serie.FolioConsumidos.ToString, Serie.FoliosComprados.ToString, If(sKey, "").Replace("'", "''"), Serie.Id)

                    ' Running on the caller's transaction lets the increment be rolled back
                    ' together with the caller's other work; the scalar result is not used
                    ' afterwards.
                    Dim numdoc As Long = CLng(Transaction.ExecuteScalar(sb.ToString))

                End If

                Return Serie

            Catch ex As Exception
                Throw New Exception(String.Format("CLS_SerieDAO.GetSerieBySerie: {0}", ex.Message))
            End Try

        End Function


        ''' <summary>
        ''' Same increment as the transactional overload, run as its own command.
        ''' </summary>
        Public Function GetFoliosControl() As CLS_FoliosControlInfo
            Try

                Dim HeaderTable As String = Functions.GetHeaderTableName(BookName, ConnectionString)


                Dim Serie As New CLS_FoliosControlInfo()

                'Recuperamos los folios si es existe la tabla de control de folios
                Serie = GetEntityObject()

                If Not IsNothing(Serie) Then

                    Dim sb As New StringBuilder
                    Serie.FolioConsumidos += 1

                    Dim sKey As String = LORVAVEX.EVRERA.Funciones.Codifica_(String.Format("{0}-0-{1}-{2}", [GLOBAL].CONFIG.ProjectCode, Serie.FoliosComprados.ToString, Serie.FolioConsumidos.ToString))

                    sb.AppendFormat("declare @FoliosConsumidos bigint {0}", vbNewLine)
                    sb.AppendFormat("set @FoliosConsumidos = {0}{1}", Serie.FolioConsumidos.ToString, vbNewLine)


                    sb.AppendFormat("update {0} set FoliosConsumidos = {1}, FoliosComprados = {2}, SerialKeyENC = '{3}'  where num_doc = {4}", HeaderTable, Serie.FolioConsumidos.ToString, Serie.FoliosComprados.ToString, If(sKey, "").Replace("'", "''"), Serie.Id)

                    ' The read went through ConnectionString, while this update is sent to the
                    ' system connection string from the global configuration.
                    Dim numdoc As Long = CLng(SqlHelper.ExecuteScalar(sb.ToString, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString))

                End If

                Return Serie

            Catch ex As Exception
                Throw New Exception(String.Format("CLS_SerieDAO.GetSerieBySerie: {0}", ex.Message))
            End Try

        End Function


    End Class
End Namespace
