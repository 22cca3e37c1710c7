' Reads and writes payment-complement records that are spread over six linked books: a header, its
' payments, each payment's related documents and taxes, and each tax's Retencion and Traslado
' rows. Readers first turn a book name into a physical table through
' CLS_MAESTRA.GetHeaderTableName, and the single-book readers skip the query and return their
' default when that name comes back empty. Loading is recursive: a header loads its payments by
' its NUM_DOC, each payment loads its documents and taxes by its own NUM_DOC, and each tax loads
' its Retencion and Traslado rows, so every child row must hold its parent's NUM_DOC in
' OperacionId. Writes build CLS_FieldValues lists and pass them to Functions.InsertinBook or
' UpdateinBook, either on the inherited ConnectionString or on a connection string the caller
' supplies. The report methods at the end build multi-join SQL batches, and two of them depend on
' temporary tables that must already exist on the caller's connection.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common

Namespace Data
''' <summary>
''' Uses ConnectionString and ExecuteDatatable from CLS_BaseDataObject for its own queries and
''' creates separate CLS_MAESTRA and CLS_BaseDataObject instances when a query must run on a
''' different connection string. Each reader creates a fresh CLS_MAESTRA per call, so no table-name
''' lookup is cached between calls.
''' </summary>
Public Class CLS_ComplementosPagosDAL
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' These six constants name the books. The readers, Insert/Update methods and UpdatePagoGen use
    ''' the constants directly. Only the report methods GetPagosDtByUUIDs, GetPagosDtByUUIDs2 and
    ''' GetPagosDtByUUIDsCalculado read the overridable BookName2 and BookName3 properties, so
    ''' overriding those properties changes which tables the reports join and nothing else.
    ''' </summary>
    Public Const m_BookName As String = "ComplementosPagos"
    Public Const m_BookName2 As String = "ComplementosPagosPago"
    Public Const m_BookName3 As String = "ComplementosPagosDoctoRelacionado"
    Public Const m_BookName4 As String = "ComplementosPagosImpuestos"
    Public Const m_BookName5 As String = "ComplementosPagosRetencion"
    Public Const m_BookName6 As String = "ComplementosPagosTraslado"

    ''' <summary>
    ''' Each field holds one FieldNames instance, created when the DAL is constructed and typed as
    ''' Object. The FieldName properties below cast it back to its real type. No code in the class
    ''' reassigns these fields, so every read of a property returns the same instance.
    ''' </summary>
    Private m_FieldName As Object = New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_ComplementosPagosInfo.FieldNames
    Private m_FieldName2 As Object = New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Pago.FieldNames
    Private m_FieldName3 As Object = New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_DoctoRelacionado.FieldNames
    Private m_FieldName4 As Object = New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Impuestos.FieldNames
    Private m_FieldName5 As Object = New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Retencion.FieldNames
    Private m_FieldName6 As Object = New LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Traslado.FieldNames
    ''' <summary>
    ''' These RecepcionPagos book names are used only by the Is_eFact_ReceivedCFD branches of
    ''' Insert2 through Insert6. No reader, updater or report here queries them, so rows written to
    ''' them are not returned by any method of this class.
    ''' </summary>
    Private Const m_BookNameR2 As String = "RecepcionPagosPago"
    Private Const m_BookNameR3 As String = "RecepcionPagosDoctoRelacionado"
    Private Const m_BookNameR4 As String = "RecepcionPagosImpuestos"
    Private Const m_BookNameR5 As String = "RecepcionPagosRetencion"
    Private Const m_BookNameR6 As String = "RecepcionPagosTraslado"

#Region "Properties..."
    ''' <summary>
    ''' Because these properties are Overridable, a derived class can return a different book name.
    ''' Within this class, the value reaches the m_HeaderTableName properties and, for BookName2 and
    ''' BookName3, the report SQL and its SAT check.
    ''' </summary>
    Public Overridable ReadOnly Property BookName() As String
        Get
            Return m_BookName
        End Get
    End Property

    Public Overridable ReadOnly Property BookName2() As String
        Get
            Return m_BookName2
        End Get
    End Property

    Public Overridable ReadOnly Property BookName3() As String
        Get
            Return m_BookName3
        End Get
    End Property

    Public Overridable ReadOnly Property BookName4() As String
        Get
            Return m_BookName4
        End Get
    End Property

    Public Overridable ReadOnly Property BookName5() As String
        Get
            Return m_BookName5
        End Get
    End Property

    Public Overridable ReadOnly Property BookName6() As String
        Get
            Return m_BookName6
        End Get
    End Property

    ''' <summary>
    ''' The table name is resolved again through GetHeaderTableName on every access, with no
    ''' caching. It is empty whenever the global CONFIG is missing or ConnectionString is empty.
    ''' </summary>
    Private ReadOnly Property m_HeaderTableName() As String
        Get
            Return GetHeaderTableName(BookName)
        End Get
    End Property

    Private ReadOnly Property m_HeaderTableName2() As String
        Get
            Return GetHeaderTableName(BookName2)
        End Get
    End Property

    Private ReadOnly Property m_HeaderTableName3() As String
        Get
            Return GetHeaderTableName(BookName3)
        End Get
    End Property

    Private ReadOnly Property m_HeaderTableName4() As String
        Get
            Return GetHeaderTableName(BookName4)
        End Get
    End Property

    Private ReadOnly Property m_HeaderTableName5() As String
        Get
            Return GetHeaderTableName(BookName5)
        End Get
    End Property

    Private ReadOnly Property m_HeaderTableName6() As String
        Get
            Return GetHeaderTableName(BookName6)
        End Get
    End Property

    ''' <summary>
    ''' CType only changes the static type of the stored object, so the FieldNames instance returned
    ''' here is the same one created in the field initializer.
    ''' </summary>
    Public Overridable ReadOnly Property FieldName() As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_ComplementosPagosInfo.FieldNames
        Get
            Return CType(m_FieldName, LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_ComplementosPagosInfo.FieldNames)
        End Get
    End Property

    Public Overridable ReadOnly Property FieldName2() As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Pago.FieldNames
        Get
            Return CType(m_FieldName2, LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Pago.FieldNames)
        End Get
    End Property

    Public Overridable ReadOnly Property FieldName3() As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_DoctoRelacionado.FieldNames
        Get
            Return CType(m_FieldName3, LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_DoctoRelacionado.FieldNames)
        End Get
    End Property

    Public Overridable ReadOnly Property FieldName4() As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Impuestos.FieldNames
        Get
            Return CType(m_FieldName4, LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Impuestos.FieldNames)
        End Get
    End Property

    Public Overridable ReadOnly Property FieldName5() As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Retencion.FieldNames
        Get
            Return CType(m_FieldName5, LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Retencion.FieldNames)
        End Get
    End Property

    Public Overridable ReadOnly Property FieldName6() As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Traslado.FieldNames
        Get
            Return CType(m_FieldName6, LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Traslado.FieldNames)
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Returns an empty string unless both the global CONFIG object exists and this DAL's
    ''' ConnectionString is non-empty. Callers must therefore treat an empty result as "not
    ''' resolvable" and not as a valid table.
    ''' </summary>
    Private Function GetHeaderTableName(ByVal book As String) As String
        Dim strTableName As String = String.Empty
        ' The two checks are nested, so CLS_MAESTRA is never created when either one fails.
        If Not PROCNASA.GLOBAL.CONFIG Is Nothing Then
            If Not String.IsNullOrEmpty(ConnectionString) Then
                ' Here CLS_MAESTRA gets no ConnectionString of its own, whereas each reader below
                ' assigns libDal.ConnectionString before its lookup.
                Dim libDal As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                strTableName = libDal.GetHeaderTableName(book)
            End If
        End If
        Return strTableName
    End Function

    ''' <summary>
    ''' Despite its name, this checks whether any gMaestra row with num_doc &gt; 0 has the given
    ''' UUID. It runs entirely on the connection string passed in, not on this DAL's
    ''' ConnectionString. It returns False when the table name cannot be resolved or when no row
    ''' matches.
    ''' </summary>
    Public Function GetComplementoPagoByOperationID(ByVal UUID As String,
                                               ByVal GuadataConnectionString As String) As Boolean

        Dim strWhere As String
        Dim existe As Boolean = False

        ' Variables
        Dim DT As New DataTable

        Try
            ' Traer info
            Dim strTable As String

            Dim libDal As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            ' The gMaestra table name is resolved on the same connection string that runs the
            ' query, so the two always refer to the same database.
            libDal.ConnectionString = GuadataConnectionString

            strTable = libDal.GetHeaderTableName("gMaestra")

            If Not String.IsNullOrEmpty(strTable) Then
                ' Single quotes in the UUID are doubled before they go into the literal. For
                ' example, ab'c becomes 'ab''c' in the WHERE clause. Rows with num_doc of zero or
                ' less are never counted as existing.
                strWhere = String.Format("select * from {0} where (num_doc > 0) and (UUID='{1}');",
                                         strTable, Replace(UUID, "'", "''"))

                ' SqlHelper.ExecuteDatatable is called with GuadataConnectionString directly,
                ' bypassing the inherited ExecuteDatatable that would use ConnectionString.
                DT = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(strWhere, GuadataConnectionString)
                If Not DT Is Nothing Then
                    If DT.Rows.Count > 0 Then
                        existe = True
                    End If
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try

        Return existe
    End Function

    ''' <summary>
    ''' Returns all payments, from the payment book, whose RFC equals the argument. Each payment
    ''' comes back fully loaded with its documents, taxes, Retencion and Traslado rows. When the
    ''' table name cannot be resolved or nothing matches, the result is an empty list, never
    ''' Nothing.
    ''' </summary>
    Public Function GetComplementoByRFC(ByVal RFC As String, ByVal Generated As String) As List(Of Entity.CLS_Pago)
        Dim strWhere As String
        Dim DT As New DataTable
        Dim strTable As String
        Dim lista As New List(Of Entity.CLS_Pago)

        Try
            Dim libDal As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            libDal.ConnectionString = ConnectionString
            strTable = libDal.GetHeaderTableName(m_BookName2)

            If Not String.IsNullOrEmpty(strTable) Then
                ' The num_doc > 0 filter is shared by every single-book reader except
                ' GetComplementoByNumDoc.
                strWhere = String.Format("select * from {0} where num_doc > 0 and RFC='{1}'", strTable, Replace(RFC, "'", "''"))

                ' With Generated empty the IsGenerated filter is left out and all payments for the
                ' RFC are returned. Nothing behaves the same, because VB string comparison treats
                ' Nothing as equal to "". Passing "1" returns only payments that UpdatePagoGen has
                ' marked.
                If Generated <> "" Then
                    strWhere = strWhere & String.Format(" and IsGenerated = '{0}'", Replace(Generated, "'", "''"))
                End If

                ' The inherited ExecuteDatatable runs on this DAL's ConnectionString, the same one
                ' used for the table-name lookup above.
                DT = ExecuteDatatable(strWhere, Nothing, Nothing)
                If Not DT Is Nothing Then
                    If DT.Rows.Count > 0 Then
                        ' Each mapped payment triggers further queries inside GetEntityObject2:
                        ' one for documents, one for taxes, and two more per tax row. For example,
                        ' 3 payments with one tax each cost 1 + 3 × (1 + 1 + 2) = 13 data queries,
                        ' not counting table-name lookups.
                        For Each row As DataRow In DT.Rows
                            lista.Add(GetEntityObject2(row))
                        Next
                    End If
                End If
            End If

            Return lista
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Finds related-document rows by their IdDocumento, the UUID of the document being paid. These
    ''' are not found by the payment they belong to. Rows come back ordered by num_doc ascending,
    ''' and the list is empty when nothing matches or the table name is empty.
    ''' </summary>
    Public Function GetDocumentsByUUID(ByVal UUID As String) As List(Of Entity.CLS_DoctoRelacionado)
        Dim strWhere As String
        Dim DT As New DataTable
        Dim strTable As String
        Dim lista As New List(Of Entity.CLS_DoctoRelacionado)

        Try
            Dim libDal As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            libDal.ConnectionString = ConnectionString
            strTable = libDal.GetHeaderTableName(m_BookName3)

            If Not String.IsNullOrEmpty(strTable) Then
                strWhere = String.Format("select * from {0} where (num_doc > 0) and (IdDocumento='{1}') order by num_doc;",
                                         strTable, Replace(UUID, "'", "''"))

                DT = ExecuteDatatable(strWhere, Nothing, Nothing)
                If Not DT Is Nothing Then
                    If DT.Rows.Count > 0 Then
                        For Each row As DataRow In DT.Rows
                            ' GetEntityObject3 loads no child rows, so this method costs one data
                            ' query however many rows match.
                            lista.Add(GetEntityObject3(row))
                        Next
                    End If
                End If
            End If

            Return lista
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds a three-column table that pairs the given document UUID with the UUID of each receipt
    ''' linked to a payment of that document, and with the amount paid. The receipt UUID is read
    ''' from a dbENC table chosen per payment row. The connection handling is described at the
    ''' branch below.
    ''' </summary>
    Public Function GetComprobantesByUUID(ByVal UUID As String, Optional ByVal connectionStringZalrevik As String = "") As DataTable
        ' Variables
        Dim DT As New DataTable
        Dim DTResult As New DataTable

        Try
            ' Traer info
            Dim strTablePago, strTableDoc As String

            Dim libDal As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            libDal.ConnectionString = ConnectionString

            ' A separate CLS_BaseDataObject is used so the payment query and the receipt lookups
            ' can run on a connection other than this DAL's own. Without the alternate connection
            ' string, it simply copies ConnectionString.
            Dim baseDAL As New CLS_BaseDataObject()
            baseDAL.ConnectionString = ConnectionString

            ' A second connection string that is non-empty and different from ConnectionString
            ' replaces the table-name lookup, the payment query and the receipt lookup. When it is
            ' empty or equal to ConnectionString, everything runs on ConnectionString.
            If connectionStringZalrevik <> "" And ConnectionString <> connectionStringZalrevik Then
                libDal = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                libDal.ConnectionString = connectionStringZalrevik

                baseDAL = New CLS_BaseDataObject()
                baseDAL.ConnectionString = connectionStringZalrevik
            End If

            ' Both table names come from libDal, so they resolve on the alternate connection
            ' whenever one was chosen above.
            strTablePago = libDal.GetHeaderTableName(m_BookName2)
            strTableDoc = libDal.GetHeaderTableName(m_BookName3)

            ' Only the payment table name is checked before the join is built. When it is empty,
            ' the method returns DTResult with no columns.
            If Not String.IsNullOrEmpty(strTablePago) Then
                ' ISNULL turns a missing ComprobanteId or ComprobanteBookId into '' so the test in
                ' the loop sees an empty string instead of DBNull. The WHERE on B.IdDocumento
                ' keeps only payments that have a document row for this UUID.
                Dim strWhere As String = String.Format("select ISNULL(A.ComprobanteId, '') AS ComprobanteId, ISNULL(A.ComprobanteBookId, '') AS ComprobanteBookId, B.ImpPagado from {0} A LEFT JOIN {1} B ON A.NUM_DOC = B.OperacionId where B.IdDocumento='{2}'",
                                         strTablePago, strTableDoc, Replace(UUID, "'", "''"))

                DT = baseDAL.ExecuteDatatable(strWhere, Nothing, Nothing)
                If Not DT Is Nothing Then
                    If DT.Rows.Count > 0 Then
                        ' The columns are added only when the join returns rows. When nothing
                        ' matches, the caller gets a DataTable with neither columns nor rows and
                        ' must check Columns before reading "UUID".
                        DTResult.Columns.Add("UUID", Type.GetType("System.String"))
                        DTResult.Columns.Add("PUUID", Type.GetType("System.String"))
                        DTResult.Columns.Add("PImporte", Type.GetType("System.String"))

                        ' Each payment row produces at most one result row. A payment whose
                        ' receipt lookup returns no rows is dropped entirely, while a payment with
                        ' no ComprobanteBookId still appears with an empty PUUID.
                        For Each row As DataRow In DT.Rows
                            ' The test compares an Object cell with a String through late binding.
                            ' It works because the query already replaced NULL with ''.
                            If row("ComprobanteBookId") <> "" Then
                                Dim DT2 As New DataTable
                                ' Receipt tables are named dbENC followed by the book id. For
                                ' example, ComprobanteBookId 12 and ComprobanteId 345 query
                                ' dbENC12 for num_doc = 345. This call goes through baseDAL, so it
                                ' runs on connectionStringZalrevik when that was given.
                                strWhere = "select UUID from dbENC" + row("ComprobanteBookId") + " where num_doc =" + row("ComprobanteId")
                                DT2 = baseDAL.ExecuteDatatable(strWhere, Nothing, Nothing)
                                If Not DT2 Is Nothing Then
                                    If DT2.Rows.Count > 0 Then
                                        ' Only the first row of the receipt lookup is used. The
                                        ' UUID column always repeats the argument, so every result
                                        ' row carries the same document UUID.
                                        Dim rowNew As DataRow = DTResult.NewRow
                                        rowNew("UUID") = UUID
                                        rowNew("PUUID") = DT2.Rows(0)("UUID")
                                        ' PImporte is declared as a String column, so ImpPagado is
                                        ' stored as text whatever its database type. For example,
                                        ' a paid amount of 150.50 ends up as its string form.
                                        rowNew("PImporte") = row("ImpPagado")

                                        DTResult.Rows.Add(rowNew)
                                    End If
                                End If

                            Else
                                ' For example, two payments, one with ComprobanteBookId 12 and one
                                ' with '', yield two rows: one with the UUID read from dbENC12 and
                                ' one with an empty PUUID.
                                Dim rowNew2 As DataRow = DTResult.NewRow
                                rowNew2("UUID") = UUID
                                rowNew2("PUUID") = ""
                                rowNew2("PImporte") = row("ImpPagado")

                                DTResult.Rows.Add(rowNew2)
                            End If
                        Next
                    End If
                End If
            End If

            Return DTResult
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the header whose OperacionGenericId matches, fully loaded with its payments. If
    ''' several rows match, only the first one returned is used. When none matches, or the table
    ''' name is empty, the result is Nothing.
    ''' </summary>
    Public Function GetComplementoByGenericId(ByVal GenericOperationId As Integer) As Entity.CLS_ComplementosPagosInfo
        Dim strWhere As String
        Dim DT As New DataTable
        Dim strTable As String
        Dim item As Entity.CLS_ComplementosPagosInfo = Nothing

        Try
            Dim libDal As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            libDal.ConnectionString = ConnectionString

            strTable = libDal.GetHeaderTableName(m_BookName)
            If Not String.IsNullOrEmpty(strTable) Then
                ' The id is an Integer and goes into the SQL unquoted, so no escaping is involved.
                strWhere = String.Format("select * from {0} where (num_doc > 0) and (OperacionGenericId={1});",
                                         strTable, GenericOperationId)

                DT = ExecuteDatatable(strWhere, Nothing, Nothing)
                If Not DT Is Nothing Then
                    If DT.Rows.Count > 0 Then
                        item = GetEntityObject(DT.Rows(0))
                    End If
                End If
            End If

            Return item
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Unlike GetComplementoByGenericId, this returns a new, empty CLS_ComplementosPagosInfo
    ''' instead of Nothing when no header matches. Callers cannot tell "not found" apart by a null
    ''' check and must inspect the returned fields instead.
    ''' </summary>
    Public Function GetComplementoByOperationId(ByVal OperationBookId As Integer, ByVal OperationId As Integer) As Entity.CLS_ComplementosPagosInfo
        Dim strWhere As String
        Dim DT As New DataTable
        Dim strTable As String
        Dim item As New Entity.CLS_ComplementosPagosInfo

        Try
            Dim libDal As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            libDal.ConnectionString = ConnectionString

            strTable = libDal.GetHeaderTableName(m_BookName)
            If Not String.IsNullOrEmpty(strTable) Then
                ' Format slot {1} receives OperationId and slot {2} receives OperationBookId, the
                ' reverse of the parameter order. For example, (OperationBookId 4, OperationId 90)
                ' queries OperacionId=90 and OperacionBookId=4.
                strWhere = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1} and OperacionBookId={2});",
                                         strTable, OperationId, OperationBookId)

                DT = ExecuteDatatable(strWhere, Nothing, Nothing)
                If Not DT Is Nothing Then
                    If DT.Rows.Count > 0 Then
                        item = GetEntityObject(DT.Rows(0))
                    End If
                End If
            End If

            Return item
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Maps one header row and immediately loads its payments with a further query, so building a
    ''' header always costs at least one extra round trip. A Nothing row yields Nothing.
    ''' </summary>
    Private Function GetEntityObject(ByVal row As DataRow) As Entity.CLS_ComplementosPagosInfo
        Dim item As Entity.CLS_ComplementosPagosInfo = Nothing

        If Not row Is Nothing Then
            item = New Entity.CLS_ComplementosPagosInfo()
            item.Id = row("NUM_DOC")
            ' ToString turns a DBNull Version into an empty string, whereas OperacionId on a
            ' following line is assigned without a DBNull check and so needs a value.
            item.Version = row("Version").ToString()
            item.Pagos = New List(Of Entity.CLS_Pago)
            ' Payments are matched on the header's NUM_DOC, so each payment row's OperacionId must
            ' hold the header's NUM_DOC to be found here.
            item.Pagos = GetComplementoByOperationId2(item.Id)
            item.OperacionId = row("OperacionId")
            ' IIf evaluates both branches, which is harmless here because both only read the row.
            ' A DBNull OperacionBookId or OperacionGenericId becomes 0. For example, a NULL
            ' OperacionGenericId maps to 0, the same value as an explicit zero.
            item.OperacionBookId = IIf(Not IsDBNull(row("OperacionBookId")), row("OperacionBookId"), 0)
            item.OperacionGenericId = IIf(Not IsDBNull(row("OperacionGenericId")), row("OperacionGenericId"), 0)
        End If

        Return item
    End Function

#Region "Pago"
    ''' <summary>
    ''' Lists the payments whose OperacionId equals the given value, each one fully loaded through
    ''' GetEntityObject2. GetEntityObject passes a header NUM_DOC here, which ties the payment book
    ''' to the header book.
    ''' </summary>
    Public Function GetComplementoByOperationId2(ByVal OperationId As Integer) As List(Of Entity.CLS_Pago)
        Dim strWhere As String
        Dim DT As New DataTable
        Dim strTable As String
        Dim lista As New List(Of Entity.CLS_Pago)

        Try
            Dim libDal As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            libDal.ConnectionString = ConnectionString
            strTable = libDal.GetHeaderTableName(m_BookName2)

            If Not String.IsNullOrEmpty(strTable) Then
                ' The id is an Integer formatted straight into the SQL. Rows with num_doc of zero
                ' or less are excluded, as in the other readers.
                strWhere = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1});",
                                         strTable, OperationId)

                DT = ExecuteDatatable(strWhere, Nothing, Nothing)
                If Not DT Is Nothing Then
                    If DT.Rows.Count > 0 Then
                        For Each row As DataRow In DT.Rows
                            lista.Add(GetEntityObject2(row))
                        Next
                    End If
                End If
            End If

            Return lista
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Maps a payment row. None of these columns is checked for DBNull, so each must hold a value
    ''' that converts to the matching property type, or the assignment throws. After mapping,
    ''' documents and taxes are loaded by this payment's NUM_DOC.
    ''' </summary>
    Private Function GetEntityObject2(ByVal row As DataRow) As Entity.CLS_Pago
        Dim item As Entity.CLS_Pago = Nothing

        If Not row Is Nothing Then
            item = New Entity.CLS_Pago()
            item.Id = row("NUM_DOC")
            item.FechaPago = row("FechaPago")
            item.FormaDePagoP = row("FormaDePagoP")
            item.MonedaP = row("MonedaP")
            item.TipoCambioP = row("TipoCambioP")
            item.Monto = row("Monto")
            item.NumOperacion = row("NumOperacion")
            item.RfcEmisorCtaOrd = row("RfcEmisorCtaOrd")
            item.NomBancoOrdExt = row("NomBancoOrdExt")
            item.CtaOrdenante = row("CtaOrdenante")
            item.RfcEmisorCtaBen = row("RfcEmisorCtaBen")
            item.CtaBeneficiario = row("CtaBeneficiario")
            item.TipoCadPago = row("TipoCadPago")
            item.CertPago = row("CertPago")
            item.CadPago = row("CadPago")
            item.SelloPago = row("SelloPago")
            item.Documentos = New List(Of Entity.CLS_DoctoRelacionado)
            ' Documents are matched on this payment's NUM_DOC, so Insert3 callers must set
            ' OperacionId to the NUM_DOC of the payment they belong to.
            item.Documentos = GetComplementoByOperationId3(item.Id)
            item.Impuestos = New List(Of Entity.CLS_Impuestos)
            ' Taxes are matched the same way, and each tax then loads its Retencion and Traslado
            ' rows, so this line alone can fan out into several more queries.
            item.Impuestos = GetComplementoByOperationId4(item.Id)
            item.RFC = row("RFC")
            ' IsGenerated, ComprobanteId and ComprobanteBookId are written only by UpdatePagoGen,
            ' and the insert that does not use a connection string writes only the Comprobante
            ' pair. A payment read before UpdatePagoGen runs may hold no IsGenerated value, and
            ' its assignment here then depends on what the column holds.
            item.IsGenerated = row("IsGenerated")
            item.ComprobanteId = row("ComprobanteId")
            item.ComprobanteBookId = row("ComprobanteBookId")
        End If

        Return item
    End Function
#End Region

#Region "Documento Relacionado"
    ''' <summary>
    ''' Lists the related documents whose OperacionId equals the given payment NUM_DOC. Document
    ''' rows load no children, so the cost is one data query.
    ''' </summary>
    Public Function GetComplementoByOperationId3(ByVal OperationId As Integer) As List(Of Entity.CLS_DoctoRelacionado)
        Dim strWhere As String
        Dim DT As New DataTable
        Dim strTable As String
        Dim lista As New List(Of Entity.CLS_DoctoRelacionado)

        Try
            Dim libDal As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            libDal.ConnectionString = ConnectionString
            strTable = libDal.GetHeaderTableName(m_BookName3)

            If Not String.IsNullOrEmpty(strTable) Then
                strWhere = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1});",
                                         strTable, OperationId)

                DT = ExecuteDatatable(strWhere, Nothing, Nothing)
                If Not DT Is Nothing Then
                    If DT.Rows.Count > 0 Then
                        For Each row As DataRow In DT.Rows
                            lista.Add(GetEntityObject3(row))
                        Next
                    End If
                End If
            End If

            Return lista
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Only TipoCambioDR, NumParcialidad and ObjetoImpDR are null-tolerant and map DBNull to "".
    ''' Every other column must hold a value.
    ''' </summary>
    Private Function GetEntityObject3(ByVal row As DataRow) As Entity.CLS_DoctoRelacionado
        Dim item As Entity.CLS_DoctoRelacionado = Nothing

        If Not row Is Nothing Then
            item = New Entity.CLS_DoctoRelacionado()
            item.Id = row("NUM_DOC")
            item.IdDocumento = row("IdDocumento")
            item.Serie = row("Serie")
            item.Folio = row("Folio")
            item.MonedaDR = row("MonedaDR")
            ' Insert3 writes ObjetoImpDR only when it is non-empty, so NULL is expected for that
            ' column, and the "" default here makes such a row read back the same as it was
            ' written.
            item.TipoCambioDR = IIf(Not IsDBNull(row("TipoCambioDR")), row("TipoCambioDR"), "")
            item.MetodoDePagoDR = row("MetodoDePagoDR")
            item.NumParcialidad = IIf(Not IsDBNull(row("NumParcialidad")), row("NumParcialidad"), "")
            item.ImpSaldoAnt = row("ImpSaldoAnt")
            item.ImpPagado = row("ImpPagado")
            item.ImpSaldoInsoluto = row("ImpSaldoInsoluto")
            item.ObjetoImpDR = IIf(Not IsDBNull(row("ObjetoImpDR")), row("ObjetoImpDR"), "")
        End If

        Return item
    End Function
#End Region

#Region "Impuestos"
    ''' <summary>
    ''' Lists the tax rows whose OperacionId equals the given payment NUM_DOC. Each row then loads
    ''' its Retencion and Traslado lists, so n tax rows cost 1 + 2n data queries.
    ''' </summary>
    Public Function GetComplementoByOperationId4(ByVal OperationId As Integer) As List(Of Entity.CLS_Impuestos)
        Dim strWhere As String
        Dim DT As New DataTable
        Dim strTable As String
        Dim lista As New List(Of Entity.CLS_Impuestos)

        Try
            Dim libDal As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            libDal.ConnectionString = ConnectionString
            strTable = libDal.GetHeaderTableName(m_BookName4)

            If Not String.IsNullOrEmpty(strTable) Then
                strWhere = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1});",
                                         strTable, OperationId)

                DT = ExecuteDatatable(strWhere, Nothing, Nothing)
                If Not DT Is Nothing Then
                    If DT.Rows.Count > 0 Then
                        For Each row As DataRow In DT.Rows
                            lista.Add(GetEntityObject4(row))
                        Next
                    End If
                End If
            End If

            Return lista
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Maps a tax row and loads its children by the tax row's own NUM_DOC. The totals are assigned
    ''' without DBNull checks.
    ''' </summary>
    Private Function GetEntityObject4(ByVal row As DataRow) As Entity.CLS_Impuestos
        Dim item As Entity.CLS_Impuestos = Nothing

        If Not row Is Nothing Then
            item = New Entity.CLS_Impuestos()
            item.Id = row("NUM_DOC")
            item.TotalImpuestosRetenidos = row("TotalImpuestosRetenidos")
            item.TotalImpuestosTrasladados = row("TotalImpuestosTrasladados")
            item.Retenciones = New List(Of Entity.CLS_Retencion)
            ' Retencion and Traslado rows hang from the tax row's NUM_DOC, not from the payment's.
            ' Insert5 and Insert6 callers must therefore use the NUM_DOC of the tax row as
            ' OperacionId.
            item.Retenciones = GetComplementoByOperationId5(item.Id)
            item.Traslados = New List(Of Entity.CLS_Traslado)
            item.Traslados = GetComplementoByOperationId6(item.Id)
        End If

        Return item
    End Function
#End Region

#Region "Retencion"
    ''' <summary>
    ''' Lists the Retencion rows whose OperacionId equals the given tax-row NUM_DOC. It returns an
    ''' empty list when the table name is empty or nothing matches.
    ''' </summary>
    Public Function GetComplementoByOperationId5(ByVal OperationId As Integer) As List(Of Entity.CLS_Retencion)
        Dim strWhere As String
        Dim DT As New DataTable
        Dim strTable As String
        Dim lista As New List(Of Entity.CLS_Retencion)

        Try
            Dim libDal As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            libDal.ConnectionString = ConnectionString
            strTable = libDal.GetHeaderTableName(m_BookName5)

            If Not String.IsNullOrEmpty(strTable) Then
                strWhere = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1});",
                                         strTable, OperationId)

                DT = ExecuteDatatable(strWhere, Nothing, Nothing)
                If Not DT Is Nothing Then
                    If DT.Rows.Count > 0 Then
                        For Each row As DataRow In DT.Rows
                            lista.Add(GetEntityObject5(row))
                        Next
                    End If
                End If
            End If

            Return lista
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Leaf mapper: it copies three columns without DBNull checks and issues no further queries.
    ''' </summary>
    Private Function GetEntityObject5(ByVal row As DataRow) As Entity.CLS_Retencion
        Dim item As Entity.CLS_Retencion = Nothing

        If Not row Is Nothing Then
            item = New Entity.CLS_Retencion()
            item.Id = row("NUM_DOC")
            item.Impuesto = row("Impuesto")
            item.Importe = row("Importe")
        End If

        Return item
    End Function
#End Region

#Region "Traslado"
    ''' <summary>
    ''' Lists the Traslado rows whose OperacionId equals the given tax-row NUM_DOC, following the
    ''' same pattern as GetComplementoByOperationId5.
    ''' </summary>
    Public Function GetComplementoByOperationId6(ByVal OperationId As Integer) As List(Of Entity.CLS_Traslado)
        Dim strWhere As String
        Dim DT As New DataTable
        Dim strTable As String
        Dim lista As New List(Of Entity.CLS_Traslado)

        Try
            Dim libDal As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            libDal.ConnectionString = ConnectionString
            strTable = libDal.GetHeaderTableName(m_BookName6)

            If Not String.IsNullOrEmpty(strTable) Then
                strWhere = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1});",
                                         strTable, OperationId)

                DT = ExecuteDatatable(strWhere, Nothing, Nothing)
                If Not DT Is Nothing Then
                    If DT.Rows.Count > 0 Then
                        For Each row As DataRow In DT.Rows
                            lista.Add(GetEntityObject6(row))
                        Next
                    End If
                End If
            End If

            Return lista
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Leaf mapper for Traslado rows. TipoFactor and TasaOCuota are copied as they are, with no
    ''' DBNull check.
    ''' </summary>
    Private Function GetEntityObject6(ByVal row As DataRow) As Entity.CLS_Traslado
        Dim item As Entity.CLS_Traslado = Nothing

        If Not row Is Nothing Then
            item = New Entity.CLS_Traslado()
            item.Id = row("NUM_DOC")
            item.Impuesto = row("Impuesto")
            item.TipoFactor = row("TipoFactor")
            item.TasaOCuota = row("TasaOCuota")
            item.Importe = row("Importe")
        End If

        Return item
    End Function
#End Region

    ''' <summary>
    ''' Fetches one payment by its NUM_DOC. Unlike the other readers it has no num_doc &gt; 0
    ''' filter, so asking for 0 or a negative id still queries. When nothing matches, the result is
    ''' a new empty CLS_Pago, not Nothing, and a found payment is fully loaded with its children.
    ''' </summary>
    Public Function GetComplementoByNumDoc(ByVal NumDoc As Integer) As Entity.CLS_Pago
        Dim strWhere As String
        Dim DT As New DataTable
        Dim strTable As String
        Dim item As New Entity.CLS_Pago

        Try
            Dim libDal As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            libDal.ConnectionString = ConnectionString
            strTable = libDal.GetHeaderTableName(m_BookName2)

            If Not String.IsNullOrEmpty(strTable) Then
                strWhere = String.Format("select * from {0} where (NUM_DOC={1});",
                                         strTable, NumDoc)

                DT = ExecuteDatatable(strWhere, Nothing, Nothing)
                If Not DT Is Nothing Then
                    If DT.Rows.Count > 0 Then
                        item = GetEntityObject2(DT.Rows(0))
                    End If
                End If
            End If

            Return item
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#Region "Complemento"
    ''' <summary>
    ''' Writes a new header with Version, OperacionId and OperacionBookId on this DAL's
    ''' ConnectionString and returns whatever InsertinBook returns.
    ''' </summary>
    Public Function Insert(ByVal RecepcionPagos As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_ComplementosPagosInfo) As Integer
        Dim RecepcionPagosDataFields As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)

        Try
            'Estructura del libro
            With RecepcionPagos
                ' OperacionGenericId is not among the fields written here, although
                ' GetComplementoByGenericId filters on it and GetEntityObject reads it, defaulting
                ' NULL to 0.
                RecepcionPagosDataFields.Add(New DataLayer.CLS_FieldValues("Version", .Version, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                RecepcionPagosDataFields.Add(New DataLayer.CLS_FieldValues("OperacionId", .OperacionId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldNumeric))
                RecepcionPagosDataFields.Add(New DataLayer.CLS_FieldValues("OperacionBookId", .OperacionBookId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldNumeric))

            End With

            'Insertar informacion
            Return Functions.InsertinBook(m_BookName, RecepcionPagosDataFields, Nothing, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same fields as the other Insert overload, but written through the connection string supplied
    ''' by the caller. CLS_ComplementosPagosInfo is reached here through the imported namespace
    ''' rather than the full name.
    ''' </summary>
    Public Function Insert(ByVal RecepcionPagos As CLS_ComplementosPagosInfo, ByVal ConexionDataBase As String) As Integer
        Dim RecepcionPagosDataFields As New List(Of CoreFoundation.Common.DataLayer.CLS_FieldValues)

        Try
            'Estructura del libro
            With RecepcionPagos
                RecepcionPagosDataFields.Add(New DataLayer.CLS_FieldValues("Version", .Version, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                RecepcionPagosDataFields.Add(New DataLayer.CLS_FieldValues("OperacionId", .OperacionId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldNumeric))
                RecepcionPagosDataFields.Add(New DataLayer.CLS_FieldValues("OperacionBookId", .OperacionBookId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldNumeric))

            End With

            'Insertar informacion
            Return Functions.InsertinBook(m_BookName, RecepcionPagosDataFields, Nothing, ConexionDataBase)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Rewrites only Version for the header identified by Id. It returns that Id when UpdateinBook
    ''' reports a result greater than zero, and 0 otherwise.
    ''' </summary>
    Public Function Update(ByVal RecepcionPagos As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_ComplementosPagosInfo) As Integer
        Dim RecepcionPagosDataFields As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)
        Dim Resultado As Integer

        Try
            'Estructura del libro
            With RecepcionPagos
                ' NUM_DOC goes both into the field list and, as RecepcionPagos.Id, into the id
                ' argument of UpdateinBook. The two must agree, since both come from the same
                ' property.
                RecepcionPagosDataFields.Add(New DataLayer.CLS_FieldValues("NUM_DOC", .Id, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldNumeric))
                RecepcionPagosDataFields.Add(New DataLayer.CLS_FieldValues("Version", .Version, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))

            End With

            'Actualizar informacion
            Resultado = Functions.UpdateinBook(
                                               m_BookName,
                                               RecepcionPagosDataFields,
                                               Nothing,
                                               RecepcionPagos.Id,
                                               ConnectionString
                                              )

            ' For example, with Id 57 a Resultado of 1 returns 57, while a Resultado of 0 or -1
            ' returns 0. The caller sees the entity id and not the affected count.
            Return IIf(Resultado > 0, RecepcionPagos.Id, 0)
        Catch ex As Exception
            Throw (ex)
        End Try
    End Function

    ''' <summary>
    ''' Identical to the other Update, except that the update runs on the connection string supplied
    ''' by the caller.
    ''' </summary>
    Public Function Update(ByVal RecepcionPagos As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_ComplementosPagosInfo, ByVal ConexionDataBase As String) As Integer
        Dim RecepcionPagosDataFields As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)
        Dim Resultado As Integer

        Try
            'Estructura del libro
            With RecepcionPagos
                RecepcionPagosDataFields.Add(New DataLayer.CLS_FieldValues("NUM_DOC", .Id, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldNumeric))
                RecepcionPagosDataFields.Add(New DataLayer.CLS_FieldValues("Version", .Version, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))

            End With

            'Actualizar informacion
            Resultado = Functions.UpdateinBook(
                                               m_BookName,
                                               RecepcionPagosDataFields,
                                               Nothing,
                                               RecepcionPagos.Id,
                                               ConexionDataBase
                                              )

            Return IIf(Resultado > 0, RecepcionPagos.Id, 0)
        Catch ex As Exception
            Throw (ex)
        End Try
    End Function
#End Region

#Region "PAGO"
    ''' <summary>
    ''' Inserts a payment on ConnectionString. The flag picks the RecepcionPagos payment book
    ''' instead of the ComplementosPagos one, and the field list is the same either way.
    ''' </summary>
    Public Function Insert2(ByVal Pago As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Pago, Optional Is_eFact_ReceivedCFD As Boolean = False) As Integer
        Dim PagosDataFields As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)

        Try
            'Estructura del libro
            With Pago
                ' FechaPago is the only field sent as a date. Amounts such as Monto and
                ' TipoCambioP are sent as strings, which is why the report SQL treats '' as 0 when
                ' casting.
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("FechaPago", .FechaPago, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldDate))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("FormaDePagoP", .FormaDePagoP, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("MonedaP", .MonedaP, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("TipoCambioP", .TipoCambioP, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("Monto", .Monto, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("NumOperacion", .NumOperacion, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("RfcEmisorCtaOrd", .RfcEmisorCtaOrd, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("NomBancoOrdExt", .NomBancoOrdExt, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("CtaOrdenante", .CtaOrdenante, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("RfcEmisorCtaBen", .RfcEmisorCtaBen, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("CtaBeneficiario", .CtaBeneficiario, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("TipoCadPago", .TipoCadPago, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("CertPago", .CertPago, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("CadPago", .CadPago, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("SelloPago", .SelloPago, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("OperacionId", .OperacionId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldNumeric))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("RFC", .RFC, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                ' ComprobanteBookId and ComprobanteId are stored as strings. GetComprobantesByUUID
                ' later concatenates them into a dbENC table name and a num_doc filter, so they
                ' must hold plain numbers for that lookup.
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("ComprobanteBookId", .ComprobanteBookId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("ComprobanteId", .ComprobanteId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
            End With

            ' With the flag set, the row lands in RecepcionPagosPago, which none of the readers
            ' here query.
            If Is_eFact_ReceivedCFD Then
                'Insertar informacion
                Return Functions.InsertinBook(m_BookNameR2, PagosDataFields, Nothing, ConnectionString)
            Else
                'Insertar informacion
                Return Functions.InsertinBook(m_BookName2, PagosDataFields, Nothing, ConnectionString)
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Unlike the other Insert2 overload, this one writes neither ComprobanteBookId nor
    ''' ComprobanteId and has no RecepcionPagos option. Those columns stay unset until UpdatePagoGen
    ''' runs. The parameter name is spelled ConexionDataBse here.
    ''' </summary>
    Public Function Insert2(ByVal Pago As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Pago, ByVal ConexionDataBse As String) As Integer
        Dim PagosDataFields As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)

        Try
            'Estructura del libro
            With Pago
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("FechaPago", .FechaPago, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldDate))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("FormaDePagoP", .FormaDePagoP, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("MonedaP", .MonedaP, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("TipoCambioP", .TipoCambioP, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("Monto", .Monto, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("NumOperacion", .NumOperacion, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("RfcEmisorCtaOrd", .RfcEmisorCtaOrd, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("NomBancoOrdExt", .NomBancoOrdExt, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("CtaOrdenante", .CtaOrdenante, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("RfcEmisorCtaBen", .RfcEmisorCtaBen, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("CtaBeneficiario", .CtaBeneficiario, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("TipoCadPago", .TipoCadPago, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("CertPago", .CertPago, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("CadPago", .CadPago, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("SelloPago", .SelloPago, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("OperacionId", .OperacionId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldNumeric))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("RFC", .RFC, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
            End With

            'Insertar informacion
            Return Functions.InsertinBook(m_BookName2, PagosDataFields, Nothing, ConexionDataBse)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Rewrites the payment's own fields, identified by Id, on ConnectionString. OperacionId, RFC,
    ''' IsGenerated and the Comprobante fields are not in the list passed to UpdateinBook.
    ''' </summary>
    Public Function Update2(ByVal Pago As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Pago) As Integer
        Dim PagosDataFields As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)
        Dim Resultado As Integer

        Try
            'Estructura del libro
            With Pago
                ' NUM_DOC is sent as a field and also as the id argument. Both take their value
                ' from Pago.Id.
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("NUM_DOC", .Id, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldNumeric))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("FechaPago", .FechaPago, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldDate))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("FormaDePagoP", .FormaDePagoP, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("MonedaP", .MonedaP, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("TipoCambioP", .TipoCambioP, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("Monto", .Monto, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("NumOperacion", .NumOperacion, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("RfcEmisorCtaOrd", .RfcEmisorCtaOrd, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("NomBancoOrdExt", .NomBancoOrdExt, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("CtaOrdenante", .CtaOrdenante, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("RfcEmisorCtaBen", .RfcEmisorCtaBen, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("CtaBeneficiario", .CtaBeneficiario, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("TipoCadPago", .TipoCadPago, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("CertPago", .CertPago, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("CadPago", .CadPago, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("SelloPago", .SelloPago, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
            End With

            'Actualizar informacion
            Resultado = Functions.UpdateinBook(
                                               m_BookName2,
                                               PagosDataFields,
                                               Nothing,
                                               Pago.Id,
                                               ConnectionString
                                              )

            ' Returns the payment Id on success and 0 when UpdateinBook reports nothing greater
            ' than zero, the same mapping as Update.
            Return IIf(Resultado > 0, Pago.Id, 0)
        Catch ex As Exception
            Throw (ex)
        End Try
    End Function

    ''' <summary>
    ''' Same field list and return mapping as the other Update2, run on the connection string
    ''' supplied by the caller.
    ''' </summary>
    Public Function Update2(ByVal Pago As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Pago, ByVal ConexionDataBase As String) As Integer
        Dim PagosDataFields As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)
        Dim Resultado As Integer

        Try
            'Estructura del libro
            With Pago
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("NUM_DOC", .Id, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldNumeric))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("FechaPago", .FechaPago, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldDate))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("FormaDePagoP", .FormaDePagoP, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("MonedaP", .MonedaP, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("TipoCambioP", .TipoCambioP, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("Monto", .Monto, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("NumOperacion", .NumOperacion, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("RfcEmisorCtaOrd", .RfcEmisorCtaOrd, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("NomBancoOrdExt", .NomBancoOrdExt, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("CtaOrdenante", .CtaOrdenante, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("RfcEmisorCtaBen", .RfcEmisorCtaBen, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("CtaBeneficiario", .CtaBeneficiario, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("TipoCadPago", .TipoCadPago, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("CertPago", .CertPago, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("CadPago", .CadPago, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                PagosDataFields.Add(New DataLayer.CLS_FieldValues("SelloPago", .SelloPago, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
            End With

            'Actualizar informacion
            Resultado = Functions.UpdateinBook(
                                               m_BookName2,
                                               PagosDataFields,
                                               Nothing,
                                               Pago.Id,
                                               ConexionDataBase
                                              )

            Return IIf(Resultado > 0, Pago.Id, 0)
        Catch ex As Exception
            Throw (ex)
        End Try
    End Function
#End Region

#Region "Documentos"
    ''' <summary>
    ''' Inserts a related-document row on ConnectionString, into RecepcionPagosDoctoRelacionado when
    ''' the flag is set and into ComplementosPagosDoctoRelacionado otherwise.
    ''' </summary>
    Public Function Insert3(ByVal Doc As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_DoctoRelacionado, Optional Is_eFact_ReceivedCFD As Boolean = False) As Integer
        Dim DocumentosDataFields As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)

        Try
            'Estructura del libro
            With Doc
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("IdDocumento", .IdDocumento, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("Serie", .Serie, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("Folio", .Folio, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("MonedaDR", .MonedaDR, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("MetodoDePagoDR", .MetodoDePagoDR, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("NumParcialidad", .NumParcialidad, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("ImpSaldoAnt", .ImpSaldoAnt, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("ImpPagado", .ImpPagado, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("ImpSaldoInsoluto", .ImpSaldoInsoluto, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                ' OperacionId must be the NUM_DOC of the owning payment. Otherwise
                ' GetComplementoByOperationId3 will not find this document when the payment is
                ' loaded.
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("OperacionId", .OperacionId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldNumeric))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("TipoCambioDR", .TipoCambioDR, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                ' An empty or Nothing ObjetoImpDR is left out of the field list, and
                ' GetEntityObject3 reads a NULL column back as "".
                If Not String.IsNullOrEmpty(.ObjetoImpDR) Then
                    DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("ObjetoImpDR", .ObjetoImpDR, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                End If
            End With

            ' The RecepcionPagos branch returns directly, with no separate variable, the same as
            ' the default branch.
            If Is_eFact_ReceivedCFD Then
                Return Functions.InsertinBook(m_BookNameR3, DocumentosDataFields, Nothing, ConnectionString)
            Else
                'Insertar informacion
                Return Functions.InsertinBook(m_BookName3, DocumentosDataFields, Nothing, ConnectionString)
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same fields as the other Insert3, including the conditional ObjetoImpDR, but with no
    ''' RecepcionPagos option and with the connection string supplied by the caller.
    ''' </summary>
    Public Function Insert3(ByVal Doc As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_DoctoRelacionado, ByVal ConexionDataBase As String) As Integer
        Dim DocumentosDataFields As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)

        Try
            'Estructura del libro
            With Doc
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("IdDocumento", .IdDocumento, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("Serie", .Serie, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("Folio", .Folio, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("MonedaDR", .MonedaDR, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("MetodoDePagoDR", .MetodoDePagoDR, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("NumParcialidad", .NumParcialidad, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("ImpSaldoAnt", .ImpSaldoAnt, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("ImpPagado", .ImpPagado, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("ImpSaldoInsoluto", .ImpSaldoInsoluto, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("OperacionId", .OperacionId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldNumeric))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("TipoCambioDR", .TipoCambioDR, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                If Not String.IsNullOrEmpty(.ObjetoImpDR) Then
                    DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("ObjetoImpDR", .ObjetoImpDR, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                End If
            End With

            'Insertar informacion
            Return Functions.InsertinBook(m_BookName3, DocumentosDataFields, Nothing, ConexionDataBase)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Unlike Update and Update2, this returns UpdateinBook's result directly, not the document Id.
    ''' Callers must not treat the return value as a NUM_DOC.
    ''' </summary>
    Public Function Update3(ByVal Doc As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_DoctoRelacionado) As Integer
        Dim DocumentosDataFields As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)

        Try
            'Estructura del libro
            With Doc
                ' OperacionId is not in the update list, so this update never moves the document
                ' to another payment. A non-empty ObjetoImpDR is added below, while an empty one
                ' is left out of the list.
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("NUM_DOC", .Id, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldNumeric))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("IdDocumento", .IdDocumento, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("Serie", .Serie, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("Folio", .Folio, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("MonedaDR", .MonedaDR, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("MetodoDePagoDR", .MetodoDePagoDR, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("NumParcialidad", .NumParcialidad, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("ImpSaldoAnt", .ImpSaldoAnt, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("ImpPagado", .ImpPagado, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("ImpSaldoInsoluto", .ImpSaldoInsoluto, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("TipoCambioDR", .TipoCambioDR, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                If Not String.IsNullOrEmpty(.ObjetoImpDR) Then
                    DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("ObjetoImpDR", .ObjetoImpDR, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                End If
            End With

            'Actualizar informacion
            Return Functions.UpdateinBook(
                                          m_BookName3,
                                          DocumentosDataFields,
                                          Nothing,
                                          Doc.Id,
                                          ConnectionString
                                         )

        Catch ex As Exception
            Throw (ex)
        End Try
    End Function

    ''' <summary>
    ''' Mirrors the other Update3, run on the connection string supplied by the caller and returning
    ''' UpdateinBook's raw result.
    ''' </summary>
    Public Function Update3(ByVal Doc As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_DoctoRelacionado, ByVal ConexionDataBase As String) As Integer
        Dim DocumentosDataFields As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)

        Try
            'Estructura del libro
            With Doc
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("NUM_DOC", .Id, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldNumeric))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("IdDocumento", .IdDocumento, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("Serie", .Serie, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("Folio", .Folio, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("MonedaDR", .MonedaDR, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("MetodoDePagoDR", .MetodoDePagoDR, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("NumParcialidad", .NumParcialidad, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("ImpSaldoAnt", .ImpSaldoAnt, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("ImpPagado", .ImpPagado, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("ImpSaldoInsoluto", .ImpSaldoInsoluto, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("TipoCambioDR", .TipoCambioDR, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                If Not String.IsNullOrEmpty(.ObjetoImpDR) Then
                    DocumentosDataFields.Add(New DataLayer.CLS_FieldValues("ObjetoImpDR", .ObjetoImpDR, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                End If
            End With

            'Actualizar informacion
            Return Functions.UpdateinBook(
                                          m_BookName3,
                                          DocumentosDataFields,
                                          Nothing,
                                          Doc.Id,
                                          ConexionDataBase
                                         )

        Catch ex As Exception
            Throw (ex)
        End Try
    End Function
#End Region

#Region "Impuestos"
    ''' <summary>
    ''' Inserts a tax row. Its result is returned by assigning to the function name Insert4 instead
    ''' of using Return, which has the same effect when the Try block exits normally.
    ''' </summary>
    Public Function Insert4(ByVal Impuestos As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Impuestos, Optional Is_eFact_ReceivedCFD As Boolean = False) As Integer
        Dim ImpuestosDataFields As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)

        Try
            'Estructura del libro
            With Impuestos
                ImpuestosDataFields.Add(New DataLayer.CLS_FieldValues("TotalImpuestosRetenidos", .TotalImpuestosRetenidos, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                ImpuestosDataFields.Add(New DataLayer.CLS_FieldValues("TotalImpuestosTrasladados", .TotalImpuestosTrasladados, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                ' OperacionId must be the owning payment's NUM_DOC for
                ' GetComplementoByOperationId4 to find this tax row.
                ImpuestosDataFields.Add(New DataLayer.CLS_FieldValues("OperacionId", .OperacionId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldNumeric))
            End With

            ' With the flag set, the row goes to RecepcionPagosImpuestos. Otherwise it goes to
            ' ComplementosPagosImpuestos.
            If Is_eFact_ReceivedCFD Then
                'Insertar informacion
                Insert4 = Functions.InsertinBook(m_BookNameR4, ImpuestosDataFields, Nothing, ConnectionString)
            Else
                'Insertar informacion
                Insert4 = Functions.InsertinBook(m_BookName4, ImpuestosDataFields, Nothing, ConnectionString)
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same three fields as the other Insert4, written through the connection string supplied by
    ''' the caller with no RecepcionPagos option.
    ''' </summary>
    Public Function Insert4(ByVal Impuestos As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Impuestos, ByVal ConexionDataBase As String) As Integer
        Dim ImpuestosDataFields As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)

        Try
            'Estructura del libro
            With Impuestos
                ImpuestosDataFields.Add(New DataLayer.CLS_FieldValues("TotalImpuestosRetenidos", .TotalImpuestosRetenidos, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                ImpuestosDataFields.Add(New DataLayer.CLS_FieldValues("TotalImpuestosTrasladados", .TotalImpuestosTrasladados, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                ImpuestosDataFields.Add(New DataLayer.CLS_FieldValues("OperacionId", .OperacionId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldNumeric))
            End With

            'Insertar informacion
            Return Functions.InsertinBook(m_BookName4, ImpuestosDataFields, Nothing, ConexionDataBase)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Rewrites the two totals of the tax row identified by Id and returns UpdateinBook's result
    ''' unchanged. OperacionId is not part of the update.
    ''' </summary>
    Public Function Update4(ByVal Impuestos As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Impuestos) As Integer
        Dim ImpuestosDataFields As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)

        Try
            'Estructura del libro
            With Impuestos
                ImpuestosDataFields.Add(New DataLayer.CLS_FieldValues("NUM_DOC", .Id, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldNumeric))
                ImpuestosDataFields.Add(New DataLayer.CLS_FieldValues("TotalImpuestosRetenidos", .TotalImpuestosRetenidos, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                ImpuestosDataFields.Add(New DataLayer.CLS_FieldValues("TotalImpuestosTrasladados", .TotalImpuestosTrasladados, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
            End With

            'Actualizar informacion
            Return Functions.UpdateinBook(
                                          m_BookName4,
                                          ImpuestosDataFields,
                                          Nothing,
                                          Impuestos.Id,
                                          ConnectionString
                                         )

        Catch ex As Exception
            Throw (ex)
        End Try
    End Function

    ''' <summary>
    ''' Same as the other Update4, run on the connection string supplied by the caller.
    ''' </summary>
    Public Function Update4(ByVal Impuestos As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Impuestos, ByVal ConexionDataBase As String) As Integer
        Dim ImpuestosDataFields As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)

        Try
            'Estructura del libro
            With Impuestos
                ImpuestosDataFields.Add(New DataLayer.CLS_FieldValues("NUM_DOC", .Id, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldNumeric))
                ImpuestosDataFields.Add(New DataLayer.CLS_FieldValues("TotalImpuestosRetenidos", .TotalImpuestosRetenidos, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                ImpuestosDataFields.Add(New DataLayer.CLS_FieldValues("TotalImpuestosTrasladados", .TotalImpuestosTrasladados, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
            End With

            'Actualizar informacion
            Return Functions.UpdateinBook(
                                          m_BookName4,
                                          ImpuestosDataFields,
                                          Nothing,
                                          Impuestos.Id,
                                          ConexionDataBase
                                         )

        Catch ex As Exception
            Throw (ex)
        End Try
    End Function
#End Region

#Region "Retencion"
    ''' <summary>
    ''' Inserts a Retencion row. Its OperacionId must be the NUM_DOC of the tax row it belongs to,
    ''' not the payment's, because GetEntityObject4 loads Retencion rows by the tax row's NUM_DOC.
    ''' </summary>
    Public Function Insert5(ByVal Retencion As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Retencion, Optional Is_eFact_ReceivedCFD As Boolean = False) As Integer
        Dim RetencionDataFields As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)

        Try
            'Estructura del libro
            With Retencion
                RetencionDataFields.Add(New DataLayer.CLS_FieldValues("Impuesto", .Impuesto, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                RetencionDataFields.Add(New DataLayer.CLS_FieldValues("Importe", .Importe, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                RetencionDataFields.Add(New DataLayer.CLS_FieldValues("OperacionId", .OperacionId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldNumeric))
            End With

            If Is_eFact_ReceivedCFD Then
                'Insertar informacion
                Insert5 = Functions.InsertinBook(m_BookNameR5, RetencionDataFields, Nothing, ConnectionString)
            Else
                'Insertar informacion
                Insert5 = Functions.InsertinBook(m_BookName5, RetencionDataFields, Nothing, ConnectionString)
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same fields as the other Insert5, written through the connection string supplied by the
    ''' caller, always into ComplementosPagosRetencion.
    ''' </summary>
    Public Function Insert5(ByVal Retencion As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Retencion, ByVal ConexionDataBase As String) As Integer
        Dim RetencionDataFields As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)

        Try
            'Estructura del libro
            With Retencion
                RetencionDataFields.Add(New DataLayer.CLS_FieldValues("Impuesto", .Impuesto, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                RetencionDataFields.Add(New DataLayer.CLS_FieldValues("Importe", .Importe, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                RetencionDataFields.Add(New DataLayer.CLS_FieldValues("OperacionId", .OperacionId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldNumeric))
            End With

            'Insertar informacion
            Return Functions.InsertinBook(m_BookName5, RetencionDataFields, Nothing, ConexionDataBase)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Rewrites Impuesto and Importe of the Retencion row identified by Id and returns
    ''' UpdateinBook's raw result.
    ''' </summary>
    Public Function Update5(ByVal Retencion As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Retencion) As Integer
        Dim RetencionDataFields As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)

        Try
            'Estructura del libro
            With Retencion
                RetencionDataFields.Add(New DataLayer.CLS_FieldValues("NUM_DOC", .Id, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldNumeric))
                RetencionDataFields.Add(New DataLayer.CLS_FieldValues("Impuesto", .Impuesto, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                RetencionDataFields.Add(New DataLayer.CLS_FieldValues("Importe", .Importe, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
            End With

            'Actualizar informacion
            Return Functions.UpdateinBook(
                                          m_BookName5,
                                          RetencionDataFields,
                                          Nothing,
                                          Retencion.Id,
                                          ConnectionString
                                         )

        Catch ex As Exception
            Throw (ex)
        End Try
    End Function

    ''' <summary>
    ''' Same as the other Update5, run on the connection string supplied by the caller.
    ''' </summary>
    Public Function Update5(ByVal Retencion As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Retencion, ByVal ConexionDataBase As String) As Integer
        Dim RetencionDataFields As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)

        Try
            'Estructura del libro
            With Retencion
                RetencionDataFields.Add(New DataLayer.CLS_FieldValues("NUM_DOC", .Id, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldNumeric))
                RetencionDataFields.Add(New DataLayer.CLS_FieldValues("Impuesto", .Impuesto, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                RetencionDataFields.Add(New DataLayer.CLS_FieldValues("Importe", .Importe, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
            End With

            'Actualizar informacion
            Return Functions.UpdateinBook(
                                          m_BookName5,
                                          RetencionDataFields,
                                          Nothing,
                                          Retencion.Id,
                                          ConexionDataBase
                                         )

        Catch ex As Exception
            Throw (ex)
        End Try
    End Function
#End Region

#Region "Traslado"
    ''' <summary>
    ''' Inserts a Traslado row. Its OperacionId must be the owning tax row's NUM_DOC for
    ''' GetComplementoByOperationId6 to find it, and the flag redirects it to
    ''' RecepcionPagosTraslado.
    ''' </summary>
    Public Function Insert6(ByVal Traslado As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Traslado, Optional Is_eFact_ReceivedCFD As Boolean = False) As Integer
        Dim TrasladoDataFields As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)

        Try
            'Estructura del libro
            With Traslado
                TrasladoDataFields.Add(New DataLayer.CLS_FieldValues("Impuesto", .Impuesto, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                TrasladoDataFields.Add(New DataLayer.CLS_FieldValues("TipoFactor", .TipoFactor, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                TrasladoDataFields.Add(New DataLayer.CLS_FieldValues("TasaOCuota", .TasaOCuota, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                TrasladoDataFields.Add(New DataLayer.CLS_FieldValues("Importe", .Importe, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                TrasladoDataFields.Add(New DataLayer.CLS_FieldValues("OperacionId", .OperacionId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldNumeric))
            End With

            If Is_eFact_ReceivedCFD Then
                'Insertar informacion
                Insert6 = Functions.InsertinBook(m_BookNameR6, TrasladoDataFields, Nothing, ConnectionString)
            Else
                'Insertar informacion
                Insert6 = Functions.InsertinBook(m_BookName6, TrasladoDataFields, Nothing, ConnectionString)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same five fields as the other Insert6, written through the connection string supplied by the
    ''' caller, always into ComplementosPagosTraslado.
    ''' </summary>
    Public Function Insert6(ByVal Traslado As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Traslado, ByVal ConexionDataBase As String) As Integer
        Dim TrasladoDataFields As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)

        Try
            'Estructura del libro
            With Traslado
                TrasladoDataFields.Add(New DataLayer.CLS_FieldValues("Impuesto", .Impuesto, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                TrasladoDataFields.Add(New DataLayer.CLS_FieldValues("TipoFactor", .TipoFactor, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                TrasladoDataFields.Add(New DataLayer.CLS_FieldValues("TasaOCuota", .TasaOCuota, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                TrasladoDataFields.Add(New DataLayer.CLS_FieldValues("Importe", .Importe, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                TrasladoDataFields.Add(New DataLayer.CLS_FieldValues("OperacionId", .OperacionId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldNumeric))
            End With

            'Insertar informacion
            Return Functions.InsertinBook(m_BookName6, TrasladoDataFields, Nothing, ConexionDataBase)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Rewrites the four value fields of the Traslado row identified by Id and returns
    ''' UpdateinBook's raw result. OperacionId is not sent.
    ''' </summary>
    Public Function Update6(ByVal Traslado As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Traslado) As Integer
        Dim TrasladoDataFields As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)

        Try
            'Estructura del libro
            With Traslado
                TrasladoDataFields.Add(New DataLayer.CLS_FieldValues("NUM_DOC", .Id, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldNumeric))
                TrasladoDataFields.Add(New DataLayer.CLS_FieldValues("Impuesto", .Impuesto, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                TrasladoDataFields.Add(New DataLayer.CLS_FieldValues("TipoFactor", .TipoFactor, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                TrasladoDataFields.Add(New DataLayer.CLS_FieldValues("TasaOCuota", .TasaOCuota, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                TrasladoDataFields.Add(New DataLayer.CLS_FieldValues("Importe", .Importe, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
            End With

            'Actualizar informacion
            Return Functions.UpdateinBook(m_BookName6,
                                          TrasladoDataFields,
                                          Nothing,
                                          Traslado.Id,
                                          ConnectionString
                                         )
        Catch ex As Exception
            Throw (ex)
        End Try
    End Function

    ''' <summary>
    ''' Same as the other Update6, run on the connection string supplied by the caller.
    ''' </summary>
    Public Function Update6(ByVal Traslado As LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Traslado, ByVal ConexionDataBase As String) As Integer
        Dim TrasladoDataFields As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)

        Try
            'Estructura del libro
            With Traslado
                TrasladoDataFields.Add(New DataLayer.CLS_FieldValues("NUM_DOC", .Id, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldNumeric))
                TrasladoDataFields.Add(New DataLayer.CLS_FieldValues("Impuesto", .Impuesto, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                TrasladoDataFields.Add(New DataLayer.CLS_FieldValues("TipoFactor", .TipoFactor, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                TrasladoDataFields.Add(New DataLayer.CLS_FieldValues("TasaOCuota", .TasaOCuota, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
                TrasladoDataFields.Add(New DataLayer.CLS_FieldValues("Importe", .Importe, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
            End With

            'Actualizar informacion
            Return Functions.UpdateinBook(m_BookName6,
                                          TrasladoDataFields,
                                          Nothing,
                                          Traslado.Id,
                                          ConexionDataBase
                                         )

        Catch ex As Exception
            Throw (ex)
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Marks the payment PagoId as generated by setting IsGenerated to 1, and records the receipt
    ''' it produced through ComprobanteId and ComprobanteBookId. GetComprobantesByUUID later follows
    ''' that pair to a dbENC table, and GetComplementoByRFC can filter on IsGenerated.
    ''' </summary>
    Public Function UpdatePagoGen(ByVal PagoId As Integer, ByVal ComprobanteId As Integer, ByVal ComprobanteBookId As Integer) As Integer
        Dim DataFields As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)

        Try
            ' Estructura del libro
            DataFields.Add(New DataLayer.CLS_FieldValues("IsGenerated", 1, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
            ' Both ids are Integers but are sent as string fields, the same type Insert2 uses, so
            ' reads compare them as text. For example, ComprobanteBookId 12 is stored as "12".
            DataFields.Add(New DataLayer.CLS_FieldValues("ComprobanteId", ComprobanteId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
            DataFields.Add(New DataLayer.CLS_FieldValues("ComprobanteBookId", ComprobanteBookId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))

            ' Actualizar informacion
            Dim Resultado As Integer
            Resultado = Functions.UpdateinBook(
                                               m_BookName2,
                                               DataFields,
                                               Nothing,
                                               PagoId,
                                               ConnectionString
                                              )

            ' Positive results pass through unchanged and anything else becomes 0. For example, a
            ' Resultado of 1 returns 1, and -1 returns 0. Unlike Update2, the return value is the
            ' update result, not PagoId.
            Return IIf(Resultado > 0, Resultado, 0)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same three fields and return rule as the other UpdatePagoGen, run on the connection string
    ''' supplied by the caller.
    ''' </summary>
    Public Function UpdatePagoGen(ByVal PagoId As Integer, ByVal ComprobanteId As Integer, ByVal ComprobanteBookId As Integer, ByVal ConexionDataBase As String) As Integer
        Dim DataFields As New List(Of LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues)

        Try
            ' Estructura del libro
            DataFields.Add(New DataLayer.CLS_FieldValues("IsGenerated", 1, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
            DataFields.Add(New DataLayer.CLS_FieldValues("ComprobanteId", ComprobanteId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))
            DataFields.Add(New DataLayer.CLS_FieldValues("ComprobanteBookId", ComprobanteBookId, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.adFieldString))

            ' Actualizar informacion
            Dim Resultado As Integer
            Resultado = Functions.UpdateinBook(
                                               m_BookName2,
                                               DataFields,
                                               Nothing,
                                               PagoId,
                                               ConexionDataBase
                                              )

            Return IIf(Resultado > 0, Resultado, 0)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns one row per related-document row whose IdDocumento is in the comma-separated UUIDs
    ''' list, joined to its payment and to that payment's gMaestra row. The query runs on
    ''' CONFIG.CONN_STRING_BOOK and not on this DAL's ConnectionString, and it returns a DataTable
    ''' built by SqlHelper.
    ''' </summary>
    Public Function GetPagosDtByUUIDs(ByVal UUIDs As String,
                                      ByVal FieldsMaestra As Entity.CLS_gMaestraInfo.FieldNames,
                                      ByVal FieldsPago As Entity.CLS_Pago.FieldNames,
                                      ByVal FieldsDocto As Entity.CLS_DoctoRelacionado.FieldNames) As DataTable
        Try
            Dim libDal As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            Dim strTableMaestra As Object = String.Empty
            ' The base BookName2 returns ComplementosPagosPago, so the gMaestraSAT book is used
            ' only when BookName2 is overridden to return ComplementosPagosPagoSAT.
            If BookName2 = "ComplementosPagosPagoSAT" Then
                strTableMaestra = libDal.GetHeaderTableName(String.Format("{0}SAT", "gMaestra"))
            Else
                strTableMaestra = libDal.GetHeaderTableName("gMaestra")
            End If
            ' Here libDal has no ConnectionString assigned before these lookups, unlike in the
            ' single-book readers.
            Dim strTablePago As String = libDal.GetHeaderTableName(BookName2)
            Dim strTableDoc As String = libDal.GetHeaderTableName(BookName3)

            Dim strSQL As New System.Text.StringBuilder
            ' Column names come from the FieldNames objects passed in, so the SQL follows whatever
            ' names those objects hold. Monto is cast to DECIMAL(19,2) after NULL becomes 0.
            strSQL.AppendLine(String.Format("SELECT PAG.{0} AS [FechaPagoPago], MAESTRA.{1} AS [UUIDPago], ISNULL(MAESTRA.{2},'') AS [SeriePago], MAESTRA.{3} AS [FolioPago], CAST( ISNULL(PAG.{4},0) AS DECIMAL(19,2)) AS [ImportePago],",
                                            FieldsPago.FechaPago, FieldsMaestra.uuid, FieldsMaestra.Serie, FieldsMaestra.Folio, FieldsPago.Monto))
            ' The amounts are stored as strings, so '' must be caught before the CAST. For
            ' example, ImpPagado '' gives 0, NULL gives 0, and '150.5' gives 150.50. A missing
            ' NumParcialidad reports 1.
            strSQL.AppendLine(String.Format("ISNULL(DOCREL.{0},1) AS [ParcialidadPago], CASE WHEN DOCREL.{1} = '' THEN 0 ELSE CAST(ISNULL(DOCREL.{1},0) AS DECIMAL(19,2)) END AS [ImportePagado], CASE WHEN DOCREL.{2} = '' THEN 0 ELSE CAST( ISNULL(DOCREL.{2},0) AS DECIMAL(19,2)) END AS [SaldoAnterior], CASE WHEN DOCREL.{3} = '' THEN 0 ELSE CAST( ISNULL(DOCREL.{3},0) AS DECIMAL(19,2)) END AS [SaldoActual], DOCREL.{4} as [UUIDDoctoRel],",
                                            FieldsDocto.NumParcialidad, FieldsDocto.ImpPagado, FieldsDocto.ImpSaldoAnt, FieldsDocto.ImpSaldoInsoluto, FieldsDocto.IdDocumento))
            strSQL.AppendLine(String.Format("CAST(ISNULL(MAESTRA.{0},0) AS INT) AS [CanceladoPago],", FieldsMaestra.Cancelado))
            strSQL.AppendLine(String.Format("ISNULL(PAG.{0},'') AS [MonedaPago],", FieldsPago.MonedaP))
            ' A NULL exchange rate reports 1, and a NULL currency reports ''. CanceladoPago on the
            ' line above reports 0 when Cancelado is NULL.
            strSQL.AppendLine(String.Format("ISNULL(PAG.{0},1) AS [TipoCambioPago]", FieldsPago.TipoCambioP))
            strSQL.AppendLine(String.Format("FROM {0} DOCREL ", strTableDoc))
            ' Documents join to payments through the document's OperacionId and the payment column
            ' named by FieldsPago.ID. Payments then join to gMaestra through the payment's
            ' OperacionId and NUM_DOC, and the INNER JOINs drop documents with no payment or
            ' master row.
            strSQL.AppendLine(String.Format("INNER JOIN {0} PAG ON DOCREL.{1} = PAG.{2} ", strTablePago, FieldsDocto.OperacionId, FieldsPago.ID))
            strSQL.AppendLine(String.Format("INNER JOIN {0} MAESTRA ON PAG.{1} = MAESTRA.{2} ", strTableMaestra, FieldsPago.OperacionId, "NUM_DOC"))
            ' An empty or Nothing list emits WHERE 1=2, which returns the full column set with no
            ' rows. A whitespace-only list is not empty here and becomes IN ('').
            If Not String.IsNullOrEmpty(UUIDs) Then
                strSQL.AppendLine(String.Format("WHERE DOCREL.{0} IN ({1}) ;", FieldsDocto.IdDocumento, BuildSqlStringList(UUIDs)))
            Else
                strSQL.AppendLine(String.Format("WHERE 1=2 ;"))
            End If

            ' The third argument, 900, is passed to SqlHelper as its timeout value for this
            ' potentially large join.
            Return PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(strSQL.ToString(), PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK, 900)
        Catch ex As Exception
            ' Callers receive a plain Exception that carries only the original message, not the
            ' original exception type or stack.
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Turns a comma-separated list into quoted SQL literals. Each part is trimmed, one pair of
    ''' surrounding quotes is unwrapped with its doubled quotes undone, and the result is re-escaped
    ''' and re-quoted. For example, abc, 'd''e' becomes 'abc','d''e', so quoted and unquoted input
    ''' give the same literals.
    ''' </summary>
    Private Shared Function BuildSqlStringList(ByVal values As String) As String
        Dim items As New List(Of String)
        For Each part As String In values.Split(","c)
            Dim value As String = part.Trim()
            ' The length check keeps a lone ' from being treated as a quoted value. It is escaped
            ' instead, becoming '''' (a literal holding one quote). Empty parts from input such as
            ' a,,b become ''.
            If value.Length >= 2 AndAlso value.StartsWith("'") AndAlso value.EndsWith("'") Then
                value = value.Substring(1, value.Length - 2).Replace("''", "'")
            End If
            ' Every value is re-escaped here, so a stray quote inside an unquoted part, such as
            ' ab'c, becomes 'ab''c'.
            items.Add("'" & value.Replace("'", "''") & "'")
        Next
        Return String.Join(",", items)
    End Function

    ''' <summary>
    ''' Returns the same columns as GetPagosDtByUUIDs, but takes its UUIDs from the table named by
    ''' TableNameUUID and not from a list. That table must already exist on Connection and have a
    ''' column named by FieldsMaestra.uuid. The batch drops the table, so each table can be used for
    ''' only one call.
    ''' </summary>
    Public Function GetPagosDtByUUIDs2(ByVal FieldsMaestra As Entity.CLS_gMaestraInfo.FieldNames,
                                       ByVal FieldsPago As Entity.CLS_Pago.FieldNames,
                                       ByVal FieldsDocto As Entity.CLS_DoctoRelacionado.FieldNames,
                                       ByVal TableNameUUID As String,
                                       ByRef Connection As System.Data.SqlClient.SqlConnection) As DataTable
        Try
            Dim libDal As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            Dim strTableMaestra As Object = String.Empty
            If BookName2 = "ComplementosPagosPagoSAT" Then
                strTableMaestra = libDal.GetHeaderTableName(String.Format("{0}SAT", "gMaestra"))
            Else
                strTableMaestra = libDal.GetHeaderTableName("gMaestra")
            End If
            Dim strTablePago As String = libDal.GetHeaderTableName(BookName2)
            Dim strTableDoc As String = libDal.GetHeaderTableName(BookName3)

            Dim strSQL As New System.Text.StringBuilder
            strSQL.AppendLine(String.Format("SELECT PAG.{0} AS [FechaPagoPago], MAESTRA.{1} AS [UUIDPago], ISNULL(MAESTRA.{2},'') AS [SeriePago], MAESTRA.{3} AS [FolioPago], CAST( ISNULL(PAG.{4},0) AS DECIMAL(19,2)) AS [ImportePago],",
                                            FieldsPago.FechaPago, FieldsMaestra.uuid, FieldsMaestra.Serie, FieldsMaestra.Folio, FieldsPago.Monto))
            strSQL.AppendLine(String.Format("ISNULL(DOCREL.{0},1) AS [ParcialidadPago], CASE WHEN DOCREL.{1} = '' THEN 0 ELSE CAST(ISNULL(DOCREL.{1},0) AS DECIMAL(19,2)) END AS [ImportePagado], CASE WHEN DOCREL.{2} = '' THEN 0 ELSE CAST( ISNULL(DOCREL.{2},0) AS DECIMAL(19,2)) END AS [SaldoAnterior], CASE WHEN DOCREL.{3} = '' THEN 0 ELSE CAST( ISNULL(DOCREL.{3},0) AS DECIMAL(19,2)) END AS [SaldoActual], DOCREL.{4} as [UUIDDoctoRel],",
                                            FieldsDocto.NumParcialidad, FieldsDocto.ImpPagado, FieldsDocto.ImpSaldoAnt, FieldsDocto.ImpSaldoInsoluto, FieldsDocto.IdDocumento))
            strSQL.AppendLine(String.Format("CAST(ISNULL(MAESTRA.{0},0) AS INT) AS [CanceladoPago],", FieldsMaestra.Cancelado))
            strSQL.AppendLine(String.Format("ISNULL(PAG.{0},'') AS [MonedaPago],", FieldsPago.MonedaP))
            strSQL.AppendLine(String.Format("ISNULL(PAG.{0},1) AS [TipoCambioPago]", FieldsPago.TipoCambioP))
            ' TableNameUUID is placed into the SQL as written. The inner joins keep only UUIDs
            ' that have a matching document, payment and master row.
            strSQL.AppendLine(String.Format("FROM {0} TMP ", TableNameUUID))
            strSQL.AppendLine(String.Format("INNER JOIN {0} DOCREL ON TMP.{1} = DOCREL.{2}", strTableDoc, FieldsMaestra.uuid, FieldsDocto.IdDocumento))
            strSQL.AppendLine(String.Format("INNER JOIN {0} PAG ON DOCREL.{1} = PAG.{2} ", strTablePago, FieldsDocto.OperacionId, FieldsPago.ID))
            strSQL.AppendLine(String.Format("INNER JOIN {0} MAESTRA ON PAG.{1} = MAESTRA.{2} ;", strTableMaestra, FieldsPago.OperacionId, "NUM_DOC"))
            ' The DROP runs in the same batch after the SELECT, so the caller must not use the
            ' table afterwards or drop it again.
            strSQL.AppendLine(String.Format("DROP TABLE {0};", TableNameUUID))

            ' The open connection passed by the caller is used so that a session-scoped temporary
            ' table created on it is visible to this batch.
            Return PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(strSQL.ToString(), Connection, 900)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Computes the payment report for every master UUID in the session temporary table
    ''' #TEMP_MAESTRA whose VERSION is '3.3'. It leaves the full result in #TEMP_PAGOSTODOS for
    ''' later statements on the same Connection, and also returns it.
    ''' </summary>
    Public Function GetPagosDtByUUIDsCalculado(ByVal FieldsMaestra As Entity.CLS_gMaestraInfo.FieldNames,
                                               ByVal FieldsPago As Entity.CLS_Pago.FieldNames,
                                               ByVal FieldsDocto As Entity.CLS_DoctoRelacionado.FieldNames,
                                               ByRef Connection As System.Data.SqlClient.SqlConnection) As DataTable
        Try
            Dim libDal As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            Dim strTableMaestra As Object = String.Empty
            If BookName2 = "ComplementosPagosPagoSAT" Then
                strTableMaestra = libDal.GetHeaderTableName(String.Format("{0}SAT", "gMaestra"))
            Else
                strTableMaestra = libDal.GetHeaderTableName("gMaestra")
            End If
            Dim strTablePago As String = libDal.GetHeaderTableName(BookName2)
            Dim strTableDoc As String = libDal.GetHeaderTableName(BookName3)

            Dim strSQL As New System.Text.StringBuilder
            strSQL.AppendLine("IF OBJECT_ID('tempdb..#TEMP_PAGOSTODOS') IS NOT NULL DROP TABLE #TEMP_PAGOSTODOS;")
            ' #TEMP_MAESTRA must already exist on Connection with UUID and VERSION columns. The
            ' UUIDs are copied into #TEMPUUIDSPAGOS under the column name held by
            ' FieldsMaestra.uuid so the join below can match on it.
            strSQL.AppendLine(String.Format("SELECT UUID AS {0} INTO #TEMPUUIDSPAGOS FROM #TEMP_MAESTRA WHERE VERSION='3.3'", FieldsMaestra.uuid))
            strSQL.AppendLine(String.Format("SELECT PAG.{0} AS [FechaPagoPago], MAESTRA.{1} AS [UUIDPago], ISNULL(MAESTRA.{2},'') AS [SeriePago], MAESTRA.{3} AS [FolioPago], CAST( ISNULL(PAG.{4},0) AS DECIMAL(19,2)) AS [ImportePago],",
                                            FieldsPago.FechaPago, FieldsMaestra.uuid, FieldsMaestra.Serie, FieldsMaestra.Folio, FieldsPago.Monto))
            strSQL.AppendLine(String.Format("ISNULL(DOCREL.{0},1) AS [ParcialidadPago], CASE WHEN DOCREL.{1} = '' THEN 0 ELSE CAST(ISNULL(DOCREL.{1},0) AS DECIMAL(19,2)) END AS [ImportePagado], CASE WHEN DOCREL.{2} = '' THEN 0 ELSE CAST( ISNULL(DOCREL.{2},0) AS DECIMAL(19,2)) END AS [SaldoAnterior], CASE WHEN DOCREL.{3} = '' THEN 0 ELSE CAST( ISNULL(DOCREL.{3},0) AS DECIMAL(19,2)) END AS [SaldoActual], DOCREL.{4} as [UUIDDoctoRel],",
                                            FieldsDocto.NumParcialidad, FieldsDocto.ImpPagado, FieldsDocto.ImpSaldoAnt, FieldsDocto.ImpSaldoInsoluto, FieldsDocto.IdDocumento))
            strSQL.AppendLine(String.Format("CAST(ISNULL(MAESTRA.{0},0) AS INT) AS [CanceladoPago],", FieldsMaestra.Cancelado))
            strSQL.AppendLine(String.Format("ISNULL(PAG.{0},'') AS [MonedaPago],", FieldsPago.MonedaP))
            strSQL.AppendLine(String.Format("ISNULL(PAG.{0},1) AS [TipoCambioPago]", FieldsPago.TipoCambioP))
            ' Results are first stored in #TEMP_PAGOSTODOS. Only #TEMPUUIDSPAGOS is dropped at the
            ' end, so #TEMP_PAGOSTODOS stays in the session. A remaining #TEMP_PAGOSTODOS is
            ' dropped at the start of the batch, because SELECT INTO fails when the target table
            ' exists.
            strSQL.AppendLine(String.Format("INTO #TEMP_PAGOSTODOS", FieldsPago.TipoCambioP))
            ' The UUIDs then drive the same document, payment and gMaestra joins as
            ' GetPagosDtByUUIDs2.
            strSQL.AppendLine(String.Format("FROM #TEMPUUIDSPAGOS TMP "))
            strSQL.AppendLine(String.Format("INNER JOIN {0} DOCREL ON TMP.{1} = DOCREL.{2}", strTableDoc, FieldsMaestra.uuid, FieldsDocto.IdDocumento))
            strSQL.AppendLine(String.Format("INNER JOIN {0} PAG ON DOCREL.{1} = PAG.{2} ", strTablePago, FieldsDocto.OperacionId, FieldsPago.ID))
            strSQL.AppendLine(String.Format("INNER JOIN {0} MAESTRA ON PAG.{1} = MAESTRA.{2} ;", strTableMaestra, FieldsPago.OperacionId, "NUM_DOC"))
            ' SELECT INTO returns no result set, so this SELECT supplies the rows of the DataTable
            ' the method returns.
            strSQL.AppendLine(String.Format("SELECT * FROM #TEMP_PAGOSTODOS;"))
            ' #TEMPUUIDSPAGOS is dropped at the end of the batch, so the next call on the same
            ' connection can create it again with SELECT INTO.
            strSQL.AppendLine(String.Format("DROP TABLE #TEMPUUIDSPAGOS;"))

            ' Uses the caller's connection and the same 900 timeout value as the other reports.
            ' Any failure is rethrown as a plain Exception that keeps only the message.
            Return PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(strSQL.ToString(), Connection, 900)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

End Class
End Namespace
