' Keeps a running count of purchased and consumed folios as one header record with purchase detail
' rows in the eFact_FoliosControl book. GetEntityObject reads that record and takes the counts
' from the decoded SerialKeyENC rather than from the count columns. Insert, Update and
' GetFoliosControl re-encode the counts into that key before writing, so the key and the columns
' are saved together. SetFoliosControl rebuilds the counts from the series folio ranges, or from
' the license service when no header record exists yet. DeactivateOldFolios marks series ranges as
' already counted by making them negative, which the range totals then skip.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports System.Data.SqlClient
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports System.Text

Namespace DataLayer

Public Class CLS_FoliosControlDAO
    Inherits CLS_BaseDataObject


#Region "Members"
    ''' <summary>
    ''' Logical book name; the physical header and detail table names are resolved at runtime
    ''' through Functions.GetHeaderTableName and GetDetailTableName.
    ''' </summary>
    Public Const BookName As String = "eFact_FoliosControl"
    Public Const SubSetName As String = "SubSet-eFact_FoliosControl"

    ''' <summary>
    ''' Credentials for the license service SOAP header in SetFoliosControl. Each is built by
    ''' passing a literal through AES256_Decrypt and then through Encrypt, once per instance.
    ''' </summary>
    Private EncryptUser As String = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("1gDNeexae/cAKiKakE3Oig=="))
    Private EncryptPass As String = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("gU9A+teqrlsawkYqHSRP7Q=="))

#End Region

#Region "Methods"

    ''' <summary>
    ''' Loads the control record and its detail rows into a new CLS_FoliosControlInfo.
    ''' </summary>
    Public Function GetEntityObject() As CLS_FoliosControlInfo

        Try
            Dim strBookNameH As String = Functions.GetHeaderTableName(BookName, ConnectionString)
            Dim strBookNameD As String = Functions.GetDetailTableName(BookName, ConnectionString)

            ' TOP(1) has no ORDER BY, so if several header rows exist, the query does not fix
            ' which one is read. NUM_DOC > 0 skips non-positive document numbers.
            Dim dtFoliosControl As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select top(1)  * from {0} where NUM_DOC > 0", strBookNameH), ConnectionString, 999)
            Dim EntityObject As New CLS_FoliosControlInfo

            If Not dtFoliosControl Is Nothing AndAlso dtFoliosControl.Rows.Count > 0 Then
                EntityObject.Id = IIf(IsDBNull(dtFoliosControl.Rows(0)("num_doc")), 0, dtFoliosControl.Rows(0)("num_doc"))
                EntityObject.SerialKeyENC = IIf(IsDBNull(dtFoliosControl.Rows(0)("SerialKeyENC")), String.Empty, dtFoliosControl.Rows(0)("SerialKeyENC"))

                'Desencriptamos los valores
                Dim arr = Funciones.Decodifica_(EntityObject.SerialKeyENC).Split("-")
                ' Expects the decoded key to be dash-separated in the layout Insert and Update
                ' encode, ProjectCode-0-FoliosComprados-FolioConsumidos. For example,
                ' "7-0-500-120" gives index 2 = 500 and index 3 = 120.
                EntityObject.FoliosComprados = arr(2)
                EntityObject.FolioConsumidos = arr(3)

            End If

            ' Runs even when no header row was found, in which case it filters on the Id a new
            ' CLS_FoliosControlInfo starts with.
            Dim dtFoliosControlDetalle As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select * from {0} where NUM_DOC = {1}", strBookNameD, EntityObject.Id), ConnectionString, 999)
            If Not dtFoliosControlDetalle Is Nothing AndAlso dtFoliosControlDetalle.Rows.Count > 0 Then
                For Each row As DataRow In dtFoliosControlDetalle.Rows
                    Dim foliosactividad As New CLS_FoliosControlDetalleInfo
                    foliosactividad.FechaCompra = IIf(IsDBNull(row("FechaCompra")), Now, row("FechaCompra"))
                    foliosactividad.Cantidad = IIf(IsDBNull(row("Cantidad")), 0, row("Cantidad"))
                    foliosactividad.SerialKeyDET = IIf(IsDBNull(row("SerialKeyDET")), Now, row("SerialKeyDET"))
                    EntityObject.Folios.Add(foliosactividad)
                Next
            End If

            Return EntityObject
        Catch ex As Exception
            ' Only the message is carried into the new exception, so the inner stack trace is not
            ' kept.
            Dim strMessage As String = String.Format("GetEntityObject.GetEntityObject: {0}", ex.Message)
            Console.WriteLine(strMessage)
            Throw New Exception(strMessage)
        End Try

    End Function


    Public Function Insert(ByVal EntityObject As CLS_FoliosControlInfo) As Integer

        Try
            Dim lstFields As New List(Of CLS_FieldValues)
            With EntityObject
                ' Overwrites the caller's SerialKeyENC from the current counts, so the stored key
                ' matches the stored columns. GetEntityObject later reads the counts back from
                ' this key.
                .SerialKeyENC = Funciones.Codifica_(String.Format("{0}-0-{1}-{2}", [GLOBAL].CONFIG.ProjectCode, .FoliosComprados.ToString(), .FolioConsumidos.ToString()))

                lstFields.Add(New CLS_FieldValues("FoliosConsumidos", .FolioConsumidos, ModEnums.FieldType.DetailAmount))
                lstFields.Add(New CLS_FieldValues("FoliosComprados", .FoliosComprados, ModEnums.FieldType.DetailAmount))
                lstFields.Add(New CLS_FieldValues("SerialKeyENC", .SerialKeyENC, ModEnums.FieldType.alfanumerico))
            End With
            Dim lstGridFieldValues As New List(Of List(Of CLS_FieldValues))
            For Each row In EntityObject.Folios
                Dim lstGridFields As New List(Of CLS_FieldValues)
                With row
                    ' Each detail row's key encodes the purchase date as yyyyMMdd plus the
                    ' quantity, and it is written back onto the caller's detail object.
                    .SerialKeyDET = Funciones.Codifica_(String.Format("{0}-0-{1}-{2}", [GLOBAL].CONFIG.ProjectCode, .FechaCompra.ToString("yyyyMMdd"), .Cantidad.ToString()))

                    lstGridFields.Add(New CLS_FieldValues("FechaCompra", .FechaCompra, ModEnums.FieldType.Fecha))
                    lstGridFields.Add(New CLS_FieldValues("Cantidad", .Cantidad, ModEnums.FieldType.DetailAmount))
                    lstGridFields.Add(New CLS_FieldValues("SerialKeyDET", .SerialKeyDET, ModEnums.FieldType.alfanumerico))
                End With
                lstGridFieldValues.Add(lstGridFields)
            Next
            ' Each inner list becomes one detail row, in Folios order. The new document number is
            ' copied onto the entity as well as returned.
            Dim ID As Integer = Functions.InsertinBook(BookName, lstFields, lstGridFieldValues, ConnectionString)
            EntityObject.Id = ID
            Return ID
        Catch ex As Exception
            Throw ex
        End Try


    End Function


    ''' <summary>
    ''' Builds the same header and detail field lists as Insert, but rewrites the existing document
    ''' identified by EntityObject.Id.
    ''' </summary>
    Public Function Update(ByVal EntityObject As CLS_FoliosControlInfo) As Integer

        Try
            Dim lstFields As New List(Of CLS_FieldValues)
            With EntityObject
                .SerialKeyENC = Funciones.Codifica_(String.Format("{0}-0-{1}-{2}", [GLOBAL].CONFIG.ProjectCode, .FoliosComprados.ToString(), .FolioConsumidos.ToString()))

                lstFields.Add(New CLS_FieldValues("FoliosConsumidos", .FolioConsumidos, ModEnums.FieldType.DetailAmount))
                lstFields.Add(New CLS_FieldValues("FoliosComprados", .FoliosComprados, ModEnums.FieldType.DetailAmount))
                lstFields.Add(New CLS_FieldValues("SerialKeyENC", .SerialKeyENC, ModEnums.FieldType.alfanumerico))
            End With
            Dim lstGridFieldValues As New List(Of List(Of CLS_FieldValues))
            For Each row In EntityObject.Folios
                Dim lstGridFields As New List(Of CLS_FieldValues)
                With row
                    .SerialKeyDET = Funciones.Codifica_(String.Format("{0}-0-{1}-{2}", [GLOBAL].CONFIG.ProjectCode, .FechaCompra.ToString("yyyyMMdd"), .Cantidad.ToString()))

                    lstGridFields.Add(New CLS_FieldValues("FechaCompra", .FechaCompra, ModEnums.FieldType.Fecha))
                    lstGridFields.Add(New CLS_FieldValues("Cantidad", .Cantidad, ModEnums.FieldType.DetailAmount))
                    lstGridFields.Add(New CLS_FieldValues("SerialKeyDET", .SerialKeyDET, ModEnums.FieldType.alfanumerico))
                End With
                lstGridFieldValues.Add(lstGridFields)
            Next
            Dim num_doc As Integer = Functions.UpdateinBook(BookName, lstFields, lstGridFieldValues, EntityObject.Id, ConnectionString)
            EntityObject.Id = num_doc
            Return num_doc
        Catch ex As Exception
            Throw ex
        End Try


    End Function

    ''' <summary>
    ''' Builds an unsaved control entity with recalculated counts. The caller must pass the result
    ''' to Insert or Update to persist it.
    ''' </summary>
    Public Function SetFoliosControl() As CLS_FoliosControlInfo

        Dim EntityObject As CLS_FoliosControlInfo = Nothing

        Try
            EntityObject = New CLS_FoliosControlInfo()
            Dim EntityObjectDetail As New CLS_FoliosControlDetalleInfo()
            Dim FoliosTable As String
            Dim strHeaderTable As String = Functions.GetHeaderTableName(BookName, ConnectionString)
            Dim strSerieTable As String = Functions.GetHeaderTableName(CLS_SerieDAO.BookName, ConnectionString)
            FoliosTable = Functions.GetDetailTableName(CLS_SerieDAO.BookName, ConnectionString)

            Dim strTipoComprobanteTable As String = Functions.GetHeaderTableName(CLS_TipoComprobanteDAO.BookName, ConnectionString)

            ' Number of existing control headers. Zero selects the license-service path below, and
            ' a positive count selects the refresh path.
            Dim TotalCaducados As Integer = SqlHelper.ExecuteScalar(String.Format("Select count(*) from {0} where NUM_DOC > 0 ", strHeaderTable), ConnectionString)

            If Not IsDBNull(TotalCaducados) AndAlso TotalCaducados > 0 Then
                ' Negates the positive ranges of active series whose operation type has cfdtype 1
                ' or 2 and cfddirection 0. The query below keeps only positive bounds, so these
                ' ranges drop out of the totals that are added to the stored counts.
                SqlHelper.ExecuteNonQuery(String.Format("update {1} set FirstFolio = FirstFolio * -1, LastFolio =  LastFolio * -1 where (FirstFolio > 0 and LastFolio > 0) and num_doc IN " +
                                                             "(select num_doc from {0} as E " +
                                                             "WHERE (E.OperationType IN (select num_doc from {2} where num_doc > 0 and cfdtype in (1,2) and cfddirection = 0)) AND " +
                                                             "(E.Active = 1) AND E.NUM_DOC > 0)",
                                                             strSerieTable, FoliosTable, strTipoComprobanteTable), ConnectionString)

                EntityObject = GetEntityObject()
            End If

            Dim sbQry As New StringBuilder()
            ' One batch builds a per-series temp table, fills TOTAL and RESTAN, returns the summed
            ' row and drops the table. This filter accepts cfddirection 0 and 2.
            sbQry.AppendFormat("SELECT E.Series, E.NextFolio, {0}", vbCrLf)
            sbQry.AppendFormat("(SELECT MIN(D.FirstFolio) FROM {0} D WHERE D.NUM_DOC = E.NUM_DOC AND D.FirstFolio>0) AS FirstFolio, {1}", FoliosTable, vbCrLf)
            sbQry.AppendFormat("(SELECT MAX(D.LastFolio) FROM {0} D WHERE D.NUM_DOC = E.NUM_DOC AND D.LastFolio>0) AS LastFolio, {1}", FoliosTable, vbCrLf)
            sbQry.AppendFormat("CAST(0.0 AS FLOAT) AS TOTAL, CAST(0.0 AS FLOAT) AS RESTAN {0}", vbCrLf)
            sbQry.AppendFormat("INTO #FOLIOS_TMP {0}", vbCrLf)
            sbQry.AppendFormat("FROM {0} E {1}", strSerieTable, vbCrLf)
            sbQry.AppendFormat("WHERE (E.OperationType IN (select num_doc from {0} where num_doc > 0 and cfdtype in (1,2) and cfddirection in (0,2))) AND (E.Active = 1) AND E.NUM_DOC > 0 {1}", strTipoComprobanteTable, vbCrLf)
            sbQry.AppendFormat("ORDER BY SERIES {0}", vbCrLf)
            ' Example: FirstFolio 1, LastFolio 100, NextFolio 41 gives TOTAL 100 and RESTAN 60, so
            ' that series contributes 40 consumed. A series with no positive range gets NULL,
            ' which SUM ignores, and ISNULL turns an empty result into 0.
            sbQry.AppendFormat("UPDATE #FOLIOS_TMP SET TOTAL = LastFolio - FirstFolio + 1, RESTAN = LastFolio - NextFolio + 1 {0}", vbCrLf)
            sbQry.AppendFormat("SELECT  isnull(SUM(TOTAL),0) AS FOLIOSCOMPRADOS,isnull(SUM(TOTAL),0)- isnull(SUM(RESTAN),0) AS FOLIOSCONSUMIDOS, isnull(SUM(RESTAN),0) AS RESTAN FROM  #FOLIOS_TMP {0}", vbCrLf)
            sbQry.AppendFormat("DROP TABLE #FOLIOS_TMP {0}", vbCrLf)

            Dim dtFoliosControl As DataTable = SqlHelper.ExecuteDatatable(sbQry.ToString, ConnectionString)
            ' Only a positive purchased total changes the entity. The sums are added on top of the
            ' loaded counts, and one new detail row records the purchased total with the current
            ' time.
            If Not dtFoliosControl Is Nothing AndAlso (dtFoliosControl.Rows.Count > 0 And dtFoliosControl.Rows(0)("FOLIOSCOMPRADOS") > 0) Then
                If IsDBNull(EntityObject.FolioConsumidos) Then EntityObject.FolioConsumidos = 0
                If IsDBNull(EntityObject.FoliosComprados) Then EntityObject.FoliosComprados = 0

                EntityObject.FolioConsumidos += dtFoliosControl.Rows(0)("FOLIOSCONSUMIDOS")
                EntityObject.FoliosComprados += dtFoliosControl.Rows(0)("FOLIOSCOMPRADOS")
                EntityObjectDetail.FechaCompra = Now
                EntityObjectDetail.Cantidad = dtFoliosControl.Rows(0)("FOLIOSCOMPRADOS")
                EntityObject.Folios.Add(EntityObjectDetail)
            End If

            ' Runs only when no control header existed. It seeds the purchase history from the
            ' license service.
            If Not IsDBNull(TotalCaducados) AndAlso TotalCaducados = 0 Then
                'Utilizamos el Servicio.
                Dim servicio As New MinetraLicenseService.Service() With {
                    .UserAgent = "Apache-HttpClient/4.1.1 (java 1.5)"
                }
                servicio.AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd() With {
                    .UserName = EncryptUser,
                    .Password = EncryptPass
                }

                Dim dtFoliosDescargados As New DataTable

                ' LicenseCode and ProjectCode are converted to Integer, so a non-numeric
                ' configuration value throws here.
                dtFoliosDescargados = servicio.GetFoliosDescargados(CType(([GLOBAL].CONFIG.LicenseCode), Integer), CInt([GLOBAL].CONFIG.ProjectCode))

                If Not IsNothing(dtFoliosDescargados) Then
                    For Each fila As DataRow In dtFoliosDescargados.Rows
                        Dim Foliosdescargados As New CLS_FoliosControlDetalleInfo
                        Foliosdescargados.FechaCompra = CDate(fila("Fha_Alta"))
                        ' Net quantity is credito minus cargo. For example, 1000 credited and 200
                        ' charged adds 800 to FoliosComprados, and FolioConsumidos is left
                        ' unchanged.
                        Foliosdescargados.Cantidad = CDbl(fila("credito") - fila("cargo"))
                        EntityObject.Folios.Add(Foliosdescargados)
                        EntityObject.FoliosComprados += Foliosdescargados.Cantidad

                    Next
                End If
            End If

            Return EntityObject
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Function DeactivateOldFolios() As Integer
        Try

            Dim strHeaderTable As String = Functions.GetHeaderTableName(CLS_SerieDAO.BookName, ConnectionString)
            Dim FoliosTable As String = Functions.GetDetailTableName(CLS_SerieDAO.BookName, ConnectionString)
            Dim strTipoComprobanteTable As String = Functions.GetHeaderTableName(CLS_TipoComprobanteDAO.BookName, ConnectionString)

            Return SqlHelper.ExecuteNonQuery(String.Format("update {1} set FirstFolio = FirstFolio * -1, LastFolio =  LastFolio * -1 where (FirstFolio > 0 and LastFolio > 0) and num_doc IN " +
                                                             "(select num_doc from {0} as E " +
                                                             "WHERE (E.OperationType IN (select num_doc from {2} where num_doc > 0 and cfdtype in (1,2) and cfddirection in (0,2))) AND " +
                                                             "(E.Active = 1) AND E.NUM_DOC > 0)",
                                                             strHeaderTable, FoliosTable, strTipoComprobanteTable), ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Consumes one folio inside the caller's transaction and returns the updated counts.
    ''' </summary>
    Public Function GetFoliosControl(Transaction As CLS_SqlCommandWithTransaction) As CLS_FoliosControlInfo
        Try
            Dim strHeaderTable As String = Functions.GetHeaderTableName(BookName, ConnectionString)
            Dim FolioActual As New CLS_FoliosControlInfo
            ' This read goes through ConnectionString, not through the Transaction.
            FolioActual = GetEntityObject()


            'No se va utilizar dataset para obtener el Folio
            If Not IsNothing(FolioActual) Then
                Dim sbQry As New StringBuilder()
                ' Each call consumes exactly one folio. For example, 120 becomes 121, and the
                ' token is re-encoded with the new count.
                FolioActual.FolioConsumidos += 1
                Dim token = LORVAVEX.PROCNASA.Funciones.Codifica_(String.Format("{0}-0-{1}-{2}", LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode, FolioActual.FoliosComprados.ToString, FolioActual.FolioConsumidos.ToString))

                sbQry.AppendFormat("declare @FoliosConsumidos bigint {0}", vbCrLf)
                sbQry.AppendFormat("set @FoliosConsumidos = {0}{1}", FolioActual.FolioConsumidos.ToString, vbCrLf)
                ' Finds the header row by the Id from GetEntityObject and updates both count
                ' columns and SerialKeyENC in one statement.
                sbQry.AppendFormat("update {0} set FoliosConsumidos = {1}, FoliosComprados = {2}, SerialKeyENC = '{3}' " +
                                   " where num_doc = {4}", strHeaderTable, FolioActual.FolioConsumidos.ToString, FolioActual.FoliosComprados.ToString, token, FolioActual.Id)
                ' Runs on the caller's transaction, so rolling it back also undoes the increment.
                Transaction.ExecuteScalar(sbQry.ToString)
            End If
            Return FolioActual
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_SerieDAO.GetSerieBySerie: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Same one-folio step without a transaction, so the update takes effect as soon as it runs.
    ''' </summary>
    Public Function GetFoliosControl() As CLS_FoliosControlInfo
        Try
            Dim strHeaderTable As String = Functions.GetHeaderTableName(BookName, ConnectionString)
            Dim FolioActual As New CLS_FoliosControlInfo
            FolioActual = GetEntityObject()


            'No se va utilizar dataset para obtener el Folio
            If Not IsNothing(FolioActual) Then
                Dim sbQry As New StringBuilder()
                FolioActual.FolioConsumidos += 1
                Dim token = LORVAVEX.PROCNASA.Funciones.Codifica_(String.Format("{0}-0-{1}-{2}", LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode, FolioActual.FoliosComprados.ToString, FolioActual.FolioConsumidos.ToString))

                sbQry.AppendFormat("declare @FoliosConsumidos bigint {0}", vbCrLf)
                sbQry.AppendFormat("set @FoliosConsumidos = {0}{1}", FolioActual.FolioConsumidos.ToString, vbCrLf)
                sbQry.AppendFormat("update {0} set FoliosConsumidos = {1}, FoliosComprados = {2}, SerialKeyENC = '{3}' " +
                                   " where num_doc = {4}", strHeaderTable, FolioActual.FolioConsumidos.ToString, FolioActual.FoliosComprados.ToString, token, FolioActual.Id)

                ' The write uses SystemConnectionString, while the read in GetEntityObject used
                ' ConnectionString.
                SqlHelper.ExecuteScalar(sbQry.ToString, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            End If

            Return FolioActual
        Catch ex As Exception
            Throw New Exception(String.Format("CLS_SerieDAO.GetSerieBySerie: {0}", ex.Message))
        End Try
    End Function


#End Region

End Class

End Namespace
