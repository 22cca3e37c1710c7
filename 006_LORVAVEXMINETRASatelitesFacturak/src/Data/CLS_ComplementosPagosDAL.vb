' Reads and writes a payment-complement record tree kept across six books: a header, its payments,
' each payment's related documents and tax groups, and each tax group's withholdings and
' transfers. Every read resolves a book name to a physical table through
' CLS_MAESTRA.GetHeaderTableName, builds SQL text and maps the rows onto entities. The
' GetEntityObject helpers call the next level's query with the parent's NUM_DOC, so loading one
' header pulls in the whole tree below it. Children point to their parent through an OperacionId
' column holding the parent's NUM_DOC, so a parent must be inserted, and have its NUM_DOC, before
' its children are written. The Insert and Update families send field lists to eBOOK.DataLayer,
' and the report queries at the end join related documents, payments and the gMaestra table into
' flat DataTables.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports ClosedXML.Excel

Namespace Data
''' <summary>
''' Methods without a connection argument run on the inherited ConnectionString. The overloads
''' taking ConexionDataBase do the same work on that connection instead. The report queries use a
''' global or caller-supplied connection.
''' </summary>
Public Class CLS_ComplementosPagosDAL
    Inherits CLS_BaseDataObject

    ''' <summary>
    ''' Book names for the six levels of the tree, from parent to child: header, payment, related
    ''' document, tax group, withholding, transfer. Reads, updates and the default inserts use these
    ''' constants directly, not the overridable BookName properties.
    ''' </summary>
    Public Const m_BookName As String = "ComplementosPagos"
    Public Const m_BookName2 As String = "ComplementosPagosPago"
    Public Const m_BookName3 As String = "ComplementosPagosDoctoRelacionado"
    Public Const m_BookName4 As String = "ComplementosPagosImpuestos"
    Public Const m_BookName5 As String = "ComplementosPagosRetencion"
    Public Const m_BookName6 As String = "ComplementosPagosTraslado"

    ''' <summary>
    ''' These fields are declared without As, so they are typed Object. The FieldName properties
    ''' below convert them back to each entity's FieldNames type on return. Each DAL instance builds
    ''' its own set when it is constructed.
    ''' </summary>
    Dim m_FieldName = New CLS_ComplementosPagosInfo.FieldNames
    Dim m_FieldName2 = New CLS_Pago.FieldNames
    Dim m_FieldName3 = New CLS_DoctoRelacionado.FieldNames
    Dim m_FieldName4 = New CLS_Impuestos.FieldNames
    Dim m_FieldName5 = New CLS_Retencion.FieldNames
    Dim m_FieldName6 = New CLS_Traslado.FieldNames

    ''' <summary>
    ''' Parallel book names for received documents. Only the Insert2 to Insert6 overloads write to
    ''' them, and only when Is_eFact_ReceivedCFD is True. Every read and update in this class
    ''' targets the m_BookName books instead.
    ''' </summary>
    Private Const m_BookNameR2 As String = "RecepcionPagosPago"
    Private Const m_BookNameR3 As String = "RecepcionPagosDoctoRelacionado"
    Private Const m_BookNameR4 As String = "RecepcionPagosImpuestos"
    Private Const m_BookNameR5 As String = "RecepcionPagosRetencion"
    Private Const m_BookNameR6 As String = "RecepcionPagosTraslado"

    ''' <summary>
    ''' These are Overridable so a derived class can rename the books. Only GetPagosDtByUUIDs,
    ''' GetPagosDtByUUIDs2, GetPagosDtByUUIDsCalculado and the m_HeaderTableName properties read
    ''' books through these properties, so an override does not change any other query here.
    ''' </summary>
    Public Overridable ReadOnly Property BookName As String
        Get
            Return m_BookName
        End Get
    End Property
    Public Overridable ReadOnly Property BookName2 As String
        Get
            Return m_BookName2
        End Get
    End Property
    Public Overridable ReadOnly Property BookName3 As String
        Get
            Return m_BookName3
        End Get
    End Property
    Public Overridable ReadOnly Property BookName4 As String
        Get
            Return m_BookName4
        End Get
    End Property
    Public Overridable ReadOnly Property BookName5 As String
        Get
            Return m_BookName5
        End Get
    End Property
    Public Overridable ReadOnly Property BookName6 As String
        Get
            Return m_BookName6
        End Get
    End Property

    ''' <summary>
    ''' The table name is resolved again on every access rather than cached. It comes back empty
    ''' whenever the configuration check in GetHeaderTableName fails.
    ''' </summary>
    Private ReadOnly Property m_HeaderTableName As String
        Get
            Return GetHeaderTableName(BookName)
        End Get
    End Property
    Private ReadOnly Property m_HeaderTableName2 As String
        Get
            Return GetHeaderTableName(BookName2)
        End Get
    End Property
    Private ReadOnly Property m_HeaderTableName3 As String
        Get
            Return GetHeaderTableName(BookName3)
        End Get
    End Property
    Private ReadOnly Property m_HeaderTableName4 As String
        Get
            Return GetHeaderTableName(BookName4)
        End Get
    End Property
    Private ReadOnly Property m_HeaderTableName5 As String
        Get
            Return GetHeaderTableName(BookName5)
        End Get
    End Property
    Private ReadOnly Property m_HeaderTableName6 As String
        Get
            Return GetHeaderTableName(BookName6)
        End Get
    End Property
    ''' <summary>
    ''' Each property returns the per-instance FieldNames object created at construction. These
    ''' objects have the same shape as the column-name parameters taken by the report queries.
    ''' </summary>
    Public Overridable ReadOnly Property FieldName As CLS_ComplementosPagosInfo.FieldNames
        Get
            Return m_FieldName
        End Get
    End Property
    Public Overridable ReadOnly Property FieldName2 As CLS_Pago.FieldNames
        Get
            Return m_FieldName2
        End Get
    End Property
    Public Overridable ReadOnly Property FieldName3 As CLS_DoctoRelacionado.FieldNames
        Get
            Return m_FieldName3
        End Get
    End Property
    Public Overridable ReadOnly Property FieldName4 As CLS_Impuestos.FieldNames
        Get
            Return m_FieldName4
        End Get
    End Property
    Public Overridable ReadOnly Property FieldName5 As CLS_Retencion.FieldNames
        Get
            Return m_FieldName5
        End Get
    End Property
    Public Overridable ReadOnly Property FieldName6 As CLS_Traslado.FieldNames
        Get
            Return m_FieldName6
        End Get
    End Property

    ''' <summary>
    ''' Returns String.Empty unless [GLOBAL].CONFIG is set and this object has a ConnectionString,
    ''' so an empty result means no table could be resolved. The CLS_MAESTRA here is created without
    ''' a ConnectionString, unlike the lookups in the query methods, which set one explicitly.
    ''' </summary>
    Private Function GetHeaderTableName(ByVal book As String) As String
        Dim tablename As String = String.Empty
        If ([GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(ConnectionString)) Then
            Dim _maestra As New eBOOK.DataLayer.CLS_MAESTRA()
            tablename = _maestra.GetHeaderTableName(book)
        End If
        Return tablename
    End Function

    ''' <summary>
    ''' The match is on UUID, not on an operation id. Returns True when the gMaestra table reached
    ''' through GuadataConnectionString holds at least one row with that UUID and num_doc above
    ''' zero. The table lookup and the query both use the passed connection, not this object's
    ''' ConnectionString. An empty table name leaves the result False.
    ''' </summary>
    Public Function GetComplementoPagoByOperationID(UUID As String, GuadataConnectionString As String) As Boolean
        Dim regenerado As Boolean = False
        Dim dtDatos As New DataTable
        Try
            Dim _maestraSAT As New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = GuadataConnectionString}
            Dim tableNameMaestraCalculados As String = _maestraSAT.GetHeaderTableName("gMaestra")
            If Not String.IsNullOrEmpty(tableNameMaestraCalculados) Then
                ' Single quotes in UUID are doubled so the value stays inside the literal, for
                ' example O'X is written as 'O''X'.
                dtDatos = SqlHelper.ExecuteDatatable(String.Format("select Num_doc from {0} where (num_doc > 0) and (UUID='{1}');", tableNameMaestraCalculados, Replace(UUID, "'", "''")), GuadataConnectionString)
                If Not dtDatos Is Nothing AndAlso dtDatos.Rows.Count > 0 Then
                    regenerado = True
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return regenerado
    End Function

    ''' <summary>
    ''' Returns the payments of one RFC as fully loaded CLS_Pago objects, each with its documents
    ''' and taxes. The list is empty, never Nothing, when the table name is empty or nothing
    ''' matches.
    ''' </summary>
    Public Function GetComplementoByRFC(ByVal RFC As String, ByVal Generated As String) As List(Of CLS_Pago)
        Dim strsql As String
        Dim dt As New DataTable
        Dim tableName As String
        Dim list As New List(Of CLS_Pago)
        Try
            Dim _maestra As New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            tableName = _maestra.GetHeaderTableName(m_BookName2)
            If Not String.IsNullOrEmpty(tableName) Then
                strsql = String.Format("select * from {0} where num_doc > 0 and RFC='{1}'", tableName, Replace(RFC, "'", "''"))
                ' An empty Generated skips this filter. Otherwise IsGenerated is compared as text,
                ' so passing 1 selects the payments marked by UpdatePagoGen, which writes 1 into a
                ' varchar field.
                If Generated <> "" Then
                    strsql += String.Format(" and IsGenerated = '{0}'", Replace(Generated, "'", "''"))
                End If
                ' ExecuteDatatable comes from CLS_BaseDataObject, so this query runs on this
                ' object's ConnectionString.
                dt = ExecuteDatatable(strsql, Nothing, Nothing)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    For Each row As DataRow In dt.Rows
                        list.Add(GetEntityObject2(row))
                    Next
                End If
            End If
            Return list
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Lists the related-document rows whose IdDocumento equals the given UUID, lowest NUM_DOC
    ''' first. GetEntityObject3 loads no children, so the entries come back flat.
    ''' </summary>
    Public Function GetDocumentsByUUID(ByVal UUID As String) As List(Of CLS_DoctoRelacionado)
        Dim strsql As String
        Dim dt As New DataTable
        Dim tableName As String
        Dim list As New List(Of CLS_DoctoRelacionado)
        Try
            Dim _maestra As New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            tableName = _maestra.GetHeaderTableName(m_BookName3)
            If Not String.IsNullOrEmpty(tableName) Then
                strsql = String.Format("select * from {0} where (num_doc > 0) and (IdDocumento='{1}') order by num_doc;", tableName, Replace(UUID, "'", "''"))
                dt = ExecuteDatatable(strsql, Nothing, Nothing)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    For Each row As DataRow In dt.Rows
                        list.Add(GetEntityObject3(row))
                    Next
                End If
            End If
            Return list
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Builds a three-column table (UUID, PUUID, PImporte) with one row per payment that references
    ''' the given document UUID. PImporte is the amount that payment put toward the document, and
    ''' PUUID is the UUID of the voucher recorded for the payment, or empty when none is linked.
    ''' </summary>
    Public Function GetComprobantesByUUID(UUID As String, Optional connectionStringZalrevik As String = "") As DataTable
        Dim _sql As String
        Dim _dt As New DataTable
        Dim _dt2 As New DataTable
        Dim _tableNamePago, _tableNamePagoDocs As String
        Try
            Dim _maestra As New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim base As New CLS_BaseDataObject With {.ConnectionString = ConnectionString}
            'HACEMOS ESTO EN CASO DE QUE LA FUNCION SE USE EN ZALREVIK
            'DE NO ENVIAR ESTE PARAMETRO SE USA EL CONNECTIONSTRING DE LA EMPRESA DE CFDI
            If connectionStringZalrevik <> "" And ConnectionString <> connectionStringZalrevik Then
                _maestra = New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = connectionStringZalrevik}
                'CREAMOS UN BASE TEMPORAL PARA ZALREVIK
                base = New CLS_BaseDataObject With {.ConnectionString = connectionStringZalrevik}
            End If
            'BUSCAMOS LOS COMPROBANTES EL UUID
            _tableNamePago = _maestra.GetHeaderTableName(m_BookName2)
            ' Only the payment table name is checked for emptiness. The document table name goes
            ' into the join as returned.
            _tableNamePagoDocs = _maestra.GetHeaderTableName(m_BookName3)
            If Not String.IsNullOrEmpty(_tableNamePago) Then
                ' Payments join their related documents on B.OperacionId = A.NUM_DOC. The WHERE on
                ' B.IdDocumento drops payments with no matching document, so only matched pairs
                ' come back. ISNULL turns missing voucher links into '' so the comparison with
                ' empty text below needs no DBNull check.
                _sql = String.Format("select ISNULL(A.ComprobanteId, '') AS ComprobanteId, ISNULL(A.ComprobanteBookId, '') AS ComprobanteBookId, B.ImpPagado from {0} A LEFT JOIN {1} B ON A.NUM_DOC = B.OperacionId where B.IdDocumento='{2}'", _tableNamePago, _tableNamePagoDocs, Replace(UUID, "'", "''"))
                _dt = base.ExecuteDatatable(_sql, Nothing, Nothing)
                If Not _dt Is Nothing AndAlso _dt.Rows.Count > 0 Then
                    ' Columns are added only after at least one payment row is found. A UUID with
                    ' no payments therefore returns a table with no columns and no rows.
                    _dt2.Columns.Add("UUID", Type.GetType("System.String"))
                    _dt2.Columns.Add("PUUID", Type.GetType("System.String"))
                    _dt2.Columns.Add("PImporte", Type.GetType("System.String"))
                    For Each row As DataRow In _dt.Rows
                        ' A payment linked to a voucher needs that voucher's UUID from a per-book
                        ' table whose name is dbENC followed by the book id. For ComprobanteBookId
                        ' 12 and ComprobanteId 345, the text becomes: select UUID from dbENC12
                        ' where num_doc =345.
                        If row("ComprobanteBookId") <> "" Then
                            Dim _dtUUIDPago As New DataTable
                            _sql = "select UUID from dbENC" + row("ComprobanteBookId") + " where num_doc =" + row("ComprobanteId")
                            ' This lookup runs on base, so on connectionStringZalrevik when
                            ' it was given, like the payment query above.
                            _dtUUIDPago = base.ExecuteDatatable(_sql, Nothing, Nothing)
                            ' If the voucher row is not found, the payment is skipped and no
                            ' output row is added for it.
                            If Not _dtUUIDPago Is Nothing AndAlso _dtUUIDPago.Rows.Count > 0 Then
                                Dim _rowNew As DataRow = _dt2.NewRow
                                _rowNew("UUID") = UUID
                                _rowNew("PUUID") = _dtUUIDPago.Rows(0).Item("UUID")
                                _rowNew("PImporte") = row("ImpPagado")
                                _dt2.Rows.Add(_rowNew)
                            End If
                        Else
                            ' Payments without a voucher link still appear in the output, with
                            ' PUUID left empty.
                            Dim _rowNew As DataRow = _dt2.NewRow
                            _rowNew("UUID") = UUID
                            _rowNew("PUUID") = ""
                            _rowNew("PImporte") = row("ImpPagado")
                            _dt2.Rows.Add(_rowNew)
                        End If


                    Next
                End If
            End If
            Return _dt2
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the first header whose OperacionGenericId matches, fully loaded through
    ''' GetEntityObject. Returns Nothing when there is no match or the table name is empty.
    ''' </summary>
    Public Function GetComplementoByGenericId(ByVal GenericOperationId As Integer) As CLS_ComplementosPagosInfo
        Dim strsql As String
        Dim dt As New DataTable
        Dim tableName As String
        Dim li As CLS_ComplementosPagosInfo = Nothing
        Try
            Dim _maestra As New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            tableName = _maestra.GetHeaderTableName(m_BookName)
            If Not String.IsNullOrEmpty(tableName) Then
                strsql = String.Format("select * from {0} where (num_doc > 0) and (OperacionGenericId={1});", tableName, GenericOperationId)
                dt = ExecuteDatatable(strsql, Nothing, Nothing)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    li = GetEntityObject(dt.Rows(0))
                End If
            End If
            Return li
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Unlike GetComplementoByGenericId, this starts from a new empty CLS_ComplementosPagosInfo.
    ''' When no row matches, the caller gets that default object instead of Nothing, and must
    ''' inspect its fields to tell a miss from a hit.
    ''' </summary>
    Public Function GetComplementoByOperationId(ByVal OperationBookId As Integer, ByVal OperationId As Integer) As CLS_ComplementosPagosInfo
        Dim strsql As String
        Dim dt As New DataTable
        Dim tableName As String
        Dim li As New CLS_ComplementosPagosInfo
        Try
            Dim _maestra As New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            tableName = _maestra.GetHeaderTableName(m_BookName)
            If Not String.IsNullOrEmpty(tableName) Then
                ' OperacionId and OperacionBookId must both match. If several rows match, only the
                ' first is mapped.
                strsql = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1} and OperacionBookId={2});", tableName, OperationId, OperationBookId)
                dt = ExecuteDatatable(strsql, Nothing, Nothing)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    li = GetEntityObject(dt.Rows(0))
                End If
            End If
            Return li
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Maps a header row and loads its payments by passing NUM_DOC as the OperacionId of the
    ''' payment table; those payments then load documents, taxes, withholdings and transfers. Take a
    ''' header with two payments, each with one tax group: with the caller's header query included,
    ''' this costs 10 queries. That is 1 for the header, 1 for the payments, 2 x 2 for documents and
    ''' taxes, and 2 x 2 for withholdings and transfers.
    ''' </summary>
    Private Function GetEntityObject(ByVal row As DataRow) As CLS_ComplementosPagosInfo
        Dim li As CLS_ComplementosPagosInfo = Nothing
        If Not row Is Nothing Then
            li = New CLS_ComplementosPagosInfo
            With li
                .Id = row("NUM_DOC")
                .Version = row("Version").ToString
                .Pagos = New List(Of CLS_Pago)
                .Pagos = GetComplementoByOperationId2(.Id)
                .OperacionId = row("OperacionId")
                ' OperacionBookId and OperacionGenericId may be NULL in the table, and IIf maps
                ' DBNull to 0. OperacionId has no such check and is expected to hold a value.
                .OperacionBookId = IIf(Not IsDBNull(row("OperacionBookId")), row("OperacionBookId"), 0)
                .OperacionGenericId = IIf(Not IsDBNull(row("OperacionGenericId")), row("OperacionGenericId"), 0)
            End With
        End If
        Return li
    End Function

    ''' <summary>
    ''' Lists every payment whose OperacionId equals the given header NUM_DOC, each fully loaded by
    ''' GetEntityObject2. An empty table name or no match gives an empty list, never Nothing.
    ''' </summary>
    Public Function GetComplementoByOperationId2(ByVal OperationId As Integer) As List(Of CLS_Pago)
        Dim strsql As String
        Dim dt As New DataTable
        Dim tableName As String
        Dim list As New List(Of CLS_Pago)
        Try
            Dim _maestra As New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            tableName = _maestra.GetHeaderTableName(m_BookName2)
            If Not String.IsNullOrEmpty(tableName) Then
                strsql = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1});", tableName, OperationId)
                dt = ExecuteDatatable(strsql, Nothing, Nothing)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    For Each row As DataRow In dt.Rows
                        list.Add(GetEntityObject2(row))
                    Next
                End If
            End If
            Return list
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Maps a payment row and loads its related documents and tax groups. Both are found by this
    ''' payment's NUM_DOC in their OperacionId column. RFC, IsGenerated, ComprobanteId and
    ''' ComprobanteBookId go through CStr, which throws on DBNull, so those columns must hold values
    ''' for the mapping to succeed.
    ''' </summary>
    Private Function GetEntityObject2(ByVal row As DataRow) As CLS_Pago
        Dim li As CLS_Pago = Nothing
        If Not row Is Nothing Then
            li = New CLS_Pago
            With li
                .Id = row("NUM_DOC")
                .FechaPago = row("FechaPago")
                .FormaDePagoP = row("FormaDePagoP")
                .MonedaP = row("MonedaP")
                .TipoCambioP = row("TipoCambioP")
                .Monto = row("Monto")
                .NumOperacion = row("NumOperacion")
                .RfcEmisorCtaOrd = row("RfcEmisorCtaOrd")
                .NomBancoOrdExt = row("NomBancoOrdExt")
                .CtaOrdenante = row("CtaOrdenante")
                .RfcEmisorCtaBen = row("RfcEmisorCtaBen")
                .CtaBeneficiario = row("CtaBeneficiario")
                .TipoCadPago = row("TipoCadPago")
                .CertPago = row("CertPago")
                .CadPago = row("CadPago")
                .SelloPago = row("SelloPago")
                .Documentos = New List(Of CLS_DoctoRelacionado)
                .Documentos = GetComplementoByOperationId3(.Id)
                .Impuestos = New List(Of CLS_Impuestos)
                .Impuestos = GetComplementoByOperationId4(.Id)
                .RFC = CStr(row("RFC"))
                .IsGenerated = CStr(row("IsGenerated"))
                .ComprobanteId = CStr(row("ComprobanteId"))
                .ComprobanteBookId = CStr(row("ComprobanteBookId"))
            End With
        End If
        Return li
    End Function

    ''' <summary>
    ''' Lists the related documents of one payment, matching OperacionId against the payment's
    ''' NUM_DOC, and loads no further levels.
    ''' </summary>
    Public Function GetComplementoByOperationId3(ByVal OperationId As Integer) As List(Of CLS_DoctoRelacionado)
        Dim strsql As String
        Dim dt As New DataTable
        Dim tableName As String
        Dim list As New List(Of CLS_DoctoRelacionado)
        Try
            Dim _maestra As New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            tableName = _maestra.GetHeaderTableName(m_BookName3)
            If Not String.IsNullOrEmpty(tableName) Then
                strsql = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1});", tableName, OperationId)
                dt = ExecuteDatatable(strsql, Nothing, Nothing)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    For Each row As DataRow In dt.Rows
                        list.Add(GetEntityObject3(row))
                    Next
                End If
            End If
            Return list
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Maps a related-document row without loading children. TipoCambioDR, NumParcialidad and
    ''' ObjetoImpDR fall back to an empty string when NULL. The other columns are assigned as read.
    ''' </summary>
    Private Function GetEntityObject3(ByVal row As DataRow) As CLS_DoctoRelacionado
        Dim li As CLS_DoctoRelacionado = Nothing
        If Not row Is Nothing Then
            li = New CLS_DoctoRelacionado
            With li
                .Id = row("NUM_DOC")
                .IdDocumento = row("IdDocumento")
                .Serie = row("Serie")
                .Folio = row("Folio")
                .MonedaDR = row("MonedaDR")
                .TipoCambioDR = IIf(Not IsDBNull(row("TipoCambioDR")), row("TipoCambioDR"), "")
                .MetodoDePagoDR = row("MetodoDePagoDR")
                .NumParcialidad = IIf(Not IsDBNull(row("NumParcialidad")), row("NumParcialidad"), "")
                .ImpSaldoAnt = row("ImpSaldoAnt")
                .ImpPagado = row("ImpPagado")
                .ImpSaldoInsoluto = row("ImpSaldoInsoluto")
                .ObjetoImpDR = IIf(Not IsDBNull(row("ObjetoImpDR")), row("ObjetoImpDR"), "")
            End With
        End If
        Return li
    End Function

    ''' <summary>
    ''' Lists the tax groups of one payment, found by the payment's NUM_DOC in OperacionId. Each
    ''' group then loads its own withholdings and transfers.
    ''' </summary>
    Public Function GetComplementoByOperationId4(ByVal OperationId As Integer) As List(Of CLS_Impuestos)
        Dim strsql As String
        Dim dt As New DataTable
        Dim tableName As String
        Dim list As New List(Of CLS_Impuestos)
        Try
            Dim _maestra As New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            tableName = _maestra.GetHeaderTableName(m_BookName4)
            If Not String.IsNullOrEmpty(tableName) Then
                strsql = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1});", tableName, OperationId)
                dt = ExecuteDatatable(strsql, Nothing, Nothing)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    For Each row As DataRow In dt.Rows
                        list.Add(GetEntityObject4(row))
                    Next
                End If
            End If
            Return list
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Maps a tax-group row. Its own NUM_DOC is the OperacionId under which its withholdings and
    ''' transfers are stored, which is why both child queries take .Id.
    ''' </summary>
    Private Function GetEntityObject4(ByVal row As DataRow) As CLS_Impuestos
        Dim li As CLS_Impuestos = Nothing
        If Not row Is Nothing Then
            li = New CLS_Impuestos
            With li
                .Id = row("NUM_DOC")
                .TotalImpuestosRetenidos = row("TotalImpuestosRetenidos")
                .TotalImpuestosTrasladados = row("TotalImpuestosTrasladados")
                .Retenciones = New List(Of CLS_Retencion)
                .Retenciones = GetComplementoByOperationId5(.Id)
                .Traslados = New List(Of CLS_Traslado)
                .Traslados = GetComplementoByOperationId6(.Id)
            End With
        End If
        Return li
    End Function

    ''' <summary>
    ''' Lists the withholdings of one tax group. OperacionId here holds the tax group's NUM_DOC, not
    ''' a payment's.
    ''' </summary>
    Public Function GetComplementoByOperationId5(ByVal OperationId As Integer) As List(Of CLS_Retencion)
        Dim strsql As String
        Dim dt As New DataTable
        Dim tableName As String
        Dim list As New List(Of CLS_Retencion)
        Try
            Dim _maestra As New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            tableName = _maestra.GetHeaderTableName(m_BookName5)
            If Not String.IsNullOrEmpty(tableName) Then
                strsql = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1});", tableName, OperationId)
                dt = ExecuteDatatable(strsql, Nothing, Nothing)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    For Each row As DataRow In dt.Rows
                        list.Add(GetEntityObject5(row))
                    Next
                End If
            End If
            Return list
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Maps a withholding row to its tax and amount. This is a leaf of the tree, so nothing further
    ''' is queried.
    ''' </summary>
    Private Function GetEntityObject5(ByVal row As DataRow) As CLS_Retencion
        Dim li As CLS_Retencion = Nothing
        If Not row Is Nothing Then
            li = New CLS_Retencion
            With li
                .Id = row("NUM_DOC")
                .Impuesto = row("Impuesto")
                .Importe = row("Importe")
            End With
        End If
        Return li
    End Function

    ''' <summary>
    ''' Lists the transfers of one tax group, keyed the same way as the withholdings, by the tax
    ''' group's NUM_DOC.
    ''' </summary>
    Public Function GetComplementoByOperationId6(ByVal OperationId As Integer) As List(Of CLS_Traslado)
        Dim strsql As String
        Dim dt As New DataTable
        Dim tableName As String
        Dim list As New List(Of CLS_Traslado)
        Try
            Dim _maestra As New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            tableName = _maestra.GetHeaderTableName(m_BookName6)
            If Not String.IsNullOrEmpty(tableName) Then
                strsql = String.Format("select * from {0} where (num_doc > 0) and (OperacionId={1});", tableName, OperationId)
                dt = ExecuteDatatable(strsql, Nothing, Nothing)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    For Each row As DataRow In dt.Rows
                        list.Add(GetEntityObject6(row))
                    Next
                End If
            End If
            Return list
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Maps a transfer row with its tax, factor type, rate and amount. This is a leaf, so no
    ''' further queries run.
    ''' </summary>
    Private Function GetEntityObject6(ByVal row As DataRow) As CLS_Traslado
        Dim li As CLS_Traslado = Nothing
        If Not row Is Nothing Then
            li = New CLS_Traslado
            With li
                .Id = row("NUM_DOC")
                .Impuesto = row("Impuesto")
                .TipoFactor = row("TipoFactor")
                .TasaOCuota = row("TasaOCuota")
                .Importe = row("Importe")
            End With
        End If
        Return li
    End Function

    ''' <summary>
    ''' Fetches one payment by its own NUM_DOC and loads its documents and taxes. It does not apply
    ''' the num_doc &gt; 0 filter that the list queries use. A missing row returns a new empty
    ''' CLS_Pago rather than Nothing.
    ''' </summary>
    Public Function GetComplementoByNumDoc(ByVal NumDoc As Integer) As CLS_Pago
        Dim strsql As String
        Dim dt As New DataTable
        Dim tableName As String
        Dim li As New CLS_Pago
        Try
            Dim _maestra As New eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            tableName = _maestra.GetHeaderTableName(m_BookName2)
            If Not String.IsNullOrEmpty(tableName) Then
                strsql = String.Format("select * from {0} where (NUM_DOC={1});", tableName, NumDoc)
                dt = ExecuteDatatable(strsql, Nothing, Nothing)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    li = GetEntityObject2(dt.Rows(0))
                End If
            End If
            Return li
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#Region " CRUD "
    ''' <summary>
    ''' Writes a header with Version, OperacionId and OperacionBookId on ConnectionString and
    ''' returns the result of InsertinBook unchanged. OperacionGenericId is not in the field list.
    ''' Payments are read back by the header's NUM_DOC, so the header must exist before its payments
    ''' are inserted with that value as their OperacionId.
    ''' </summary>
    Public Overloads Function Insert(RecepcionPagos As CLS_ComplementosPagosInfo) As Integer
        Dim result As Integer
        Try
            Dim list = New List(Of CLS_FieldValues)()
            With RecepcionPagos
                list.Add(New CLS_FieldValues("Version", .Version, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("OperacionId", .OperacionId, eBOOK.DataLayer.ModEnums.FieldType.NumberType))
                list.Add(New CLS_FieldValues("OperacionBookId", .OperacionBookId, eBOOK.DataLayer.ModEnums.FieldType.NumberType))
            End With
            result = eBOOK.DataLayer.InsertinBook(m_BookName, list, Nothing, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Builds the same field list as the overload above, but sends it to ConexionDataBase instead
    ''' of ConnectionString.
    ''' </summary>
    Public Overloads Function Insert(RecepcionPagos As CLS_ComplementosPagosInfo, ConexionDataBase As String) As Integer
        Dim result As Integer
        Try
            Dim list = New List(Of CLS_FieldValues)()
            With RecepcionPagos
                list.Add(New CLS_FieldValues("Version", .Version, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("OperacionId", .OperacionId, eBOOK.DataLayer.ModEnums.FieldType.NumberType))
                list.Add(New CLS_FieldValues("OperacionBookId", .OperacionBookId, eBOOK.DataLayer.ModEnums.FieldType.NumberType))
            End With
            result = eBOOK.DataLayer.InsertinBook(m_BookName, list, Nothing, ConexionDataBase)
        Catch ex As Exception
            Throw ex
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Writes only Version. NUM_DOC appears both in the list and as the row key. Returns the
    ''' header's Id when UpdateinBook reports a value above zero, otherwise 0; for example, Id 57
    ''' and a result of 1 return 57.
    ''' </summary>
    Public Overloads Function Update(RecepcionPagos As CLS_ComplementosPagosInfo) As Integer
        Dim result As Integer
        Try
            Dim list = New List(Of CLS_FieldValues)()
            With RecepcionPagos
                list.Add(New CLS_FieldValues("NUM_DOC", .Id, eBOOK.DataLayer.ModEnums.FieldType.NumberType))
                list.Add(New CLS_FieldValues("Version", .Version, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
            End With
            result = IIf(eBOOK.DataLayer.UpdateinBook(m_BookName, list, Nothing, CLng(RecepcionPagos.Id), ConnectionString) > 0, RecepcionPagos.Id, 0)
        Catch ex As Exception
            Throw ex
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Follows the same field list and return rule as the overload above, but runs on
    ''' ConexionDataBase.
    ''' </summary>
    Public Overloads Function Update(RecepcionPagos As CLS_ComplementosPagosInfo, ConexionDataBase As String) As Integer
        Dim result As Integer
        Try
            Dim list = New List(Of CLS_FieldValues)()
            With RecepcionPagos
                list.Add(New CLS_FieldValues("NUM_DOC", .Id, eBOOK.DataLayer.ModEnums.FieldType.NumberType))
                list.Add(New CLS_FieldValues("Version", .Version, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
            End With
            result = IIf(eBOOK.DataLayer.UpdateinBook(m_BookName, list, Nothing, CLng(RecepcionPagos.Id), ConexionDataBase) > 0, RecepcionPagos.Id, 0)
        Catch ex As Exception
            Throw ex
        End Try
        Return result
    End Function
#End Region

#Region " CRUD 2"
    ''' <summary>
    ''' Writes a payment row whose OperacionId is its header's NUM_DOC, together with its voucher
    ''' link fields. Amounts and exchange rates are stored as varchar, which is why the report
    ''' queries below cast them and treat '' as 0. IsGenerated is not written here; UpdatePagoGen
    ''' sets it.
    ''' </summary>
    Public Overloads Function Insert2(Pago As CLS_Pago, Optional ByVal Is_eFact_ReceivedCFD As Boolean = False) As Integer
        Dim result As Integer
        Try
            Dim list = New List(Of CLS_FieldValues)()
            With Pago
                list.Add(New CLS_FieldValues("FechaPago", .FechaPago, eBOOK.DataLayer.ModEnums.FieldType.DateType))
                list.Add(New CLS_FieldValues("FormaDePagoP", .FormaDePagoP, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("MonedaP", .MonedaP, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("TipoCambioP", .TipoCambioP, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("Monto", .Monto, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("NumOperacion", .NumOperacion, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("RfcEmisorCtaOrd", .RfcEmisorCtaOrd, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("NomBancoOrdExt", .NomBancoOrdExt, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("CtaOrdenante", .CtaOrdenante, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("RfcEmisorCtaBen", .RfcEmisorCtaBen, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("CtaBeneficiario", .CtaBeneficiario, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("TipoCadPago", .TipoCadPago, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("CertPago", .CertPago, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("CadPago", .CadPago, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("SelloPago", .SelloPago, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("OperacionId", .OperacionId, eBOOK.DataLayer.ModEnums.FieldType.NumberType))
                list.Add(New CLS_FieldValues("RFC", .RFC, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("ComprobanteBookId", .ComprobanteBookId, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("ComprobanteId", .ComprobanteId, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
            End With
            ' True sends the row to the received-payments book. Rows written there are not reached
            ' by the reads and updates in this class, which all use m_BookName2.
            If Is_eFact_ReceivedCFD Then
                result = eBOOK.DataLayer.InsertinBook(m_BookNameR2, list, Nothing, ConnectionString)
            Else
                result = eBOOK.DataLayer.InsertinBook(m_BookName2, list, Nothing, ConnectionString)
            End If

        Catch ex As Exception
            Throw ex
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Unlike the overload above, this one leaves out ComprobanteBookId and ComprobanteId and has
    ''' no received-book option. It always writes to m_BookName2 on ConexionDataBase.
    ''' </summary>
    Public Overloads Function Insert2(Pago As CLS_Pago, ConexionDataBse As String) As Integer
        Dim result As Integer
        Try
            Dim list = New List(Of CLS_FieldValues)()
            With Pago
                list.Add(New CLS_FieldValues("FechaPago", .FechaPago, eBOOK.DataLayer.ModEnums.FieldType.DateType))
                list.Add(New CLS_FieldValues("FormaDePagoP", .FormaDePagoP, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("MonedaP", .MonedaP, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("TipoCambioP", .TipoCambioP, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("Monto", .Monto, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("NumOperacion", .NumOperacion, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("RfcEmisorCtaOrd", .RfcEmisorCtaOrd, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("NomBancoOrdExt", .NomBancoOrdExt, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("CtaOrdenante", .CtaOrdenante, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("RfcEmisorCtaBen", .RfcEmisorCtaBen, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("CtaBeneficiario", .CtaBeneficiario, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("TipoCadPago", .TipoCadPago, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("CertPago", .CertPago, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("CadPago", .CadPago, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("SelloPago", .SelloPago, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("OperacionId", .OperacionId, eBOOK.DataLayer.ModEnums.FieldType.NumberType))
                list.Add(New CLS_FieldValues("RFC", .RFC, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
            End With
            result = eBOOK.DataLayer.InsertinBook(m_BookName2, list, Nothing, ConexionDataBse)
        Catch ex As Exception
            Throw ex
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Rewrites the payment's own data, keyed by Id. OperacionId, RFC, IsGenerated and the voucher
    ''' link are not in the list, so their stored values are not written. Returns Id when
    ''' UpdateinBook reports a value above zero, else 0.
    ''' </summary>
    Public Overloads Function Update2(Pago As CLS_Pago) As Integer
        Dim result As Integer
        Try
            Dim list = New List(Of CLS_FieldValues)()
            With Pago
                list.Add(New CLS_FieldValues("NUM_DOC", .Id, eBOOK.DataLayer.ModEnums.FieldType.NumberType))
                list.Add(New CLS_FieldValues("FechaPago", .FechaPago, eBOOK.DataLayer.ModEnums.FieldType.DateType))
                list.Add(New CLS_FieldValues("FormaDePagoP", .FormaDePagoP, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("MonedaP", .MonedaP, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("TipoCambioP", .TipoCambioP, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("Monto", .Monto, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("NumOperacion", .NumOperacion, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("RfcEmisorCtaOrd", .RfcEmisorCtaOrd, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("NomBancoOrdExt", .NomBancoOrdExt, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("CtaOrdenante", .CtaOrdenante, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("RfcEmisorCtaBen", .RfcEmisorCtaBen, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("CtaBeneficiario", .CtaBeneficiario, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("TipoCadPago", .TipoCadPago, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("CertPago", .CertPago, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("CadPago", .CadPago, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("SelloPago", .SelloPago, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
            End With
            result = IIf(eBOOK.DataLayer.UpdateinBook(m_BookName2, list, Nothing, CLng(Pago.Id), ConnectionString) > 0, Pago.Id, 0)
        Catch ex As Exception
            Throw ex
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Uses the same field list and return rule as the overload above, but runs on
    ''' ConexionDataBase.
    ''' </summary>
    Public Overloads Function Update2(Pago As CLS_Pago, ConexionDataBase As String) As Integer
        Dim result As Integer
        Try
            Dim list = New List(Of CLS_FieldValues)()
            With Pago
                list.Add(New CLS_FieldValues("NUM_DOC", .Id, eBOOK.DataLayer.ModEnums.FieldType.NumberType))
                list.Add(New CLS_FieldValues("FechaPago", .FechaPago, eBOOK.DataLayer.ModEnums.FieldType.DateType))
                list.Add(New CLS_FieldValues("FormaDePagoP", .FormaDePagoP, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("MonedaP", .MonedaP, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("TipoCambioP", .TipoCambioP, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("Monto", .Monto, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("NumOperacion", .NumOperacion, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("RfcEmisorCtaOrd", .RfcEmisorCtaOrd, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("NomBancoOrdExt", .NomBancoOrdExt, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("CtaOrdenante", .CtaOrdenante, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("RfcEmisorCtaBen", .RfcEmisorCtaBen, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("CtaBeneficiario", .CtaBeneficiario, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("TipoCadPago", .TipoCadPago, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("CertPago", .CertPago, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("CadPago", .CadPago, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("SelloPago", .SelloPago, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
            End With
            result = IIf(eBOOK.DataLayer.UpdateinBook(m_BookName2, list, Nothing, CLng(Pago.Id), ConexionDataBase) > 0, Pago.Id, 0)
        Catch ex As Exception
            Throw ex
        End Try
        Return result
    End Function
#End Region

#Region " CRUD 3"
    ''' <summary>
    ''' Writes a related document under a payment, with OperacionId set to the payment's NUM_DOC.
    ''' The received flag chooses m_BookNameR3 over m_BookName3.
    ''' </summary>
    Public Overloads Function Insert3(Doc As CLS_DoctoRelacionado, Optional ByVal Is_eFact_ReceivedCFD As Boolean = False) As Integer
        Dim result As Integer
        Try
            Dim list = New List(Of CLS_FieldValues)()
            With Doc
                list.Add(New CLS_FieldValues("IdDocumento", .IdDocumento, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("Serie", .Serie, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("Folio", .Folio, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("MonedaDR", .MonedaDR, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("MetodoDePagoDR", .MetodoDePagoDR, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("NumParcialidad", .NumParcialidad, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("ImpSaldoAnt", .ImpSaldoAnt, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("ImpPagado", .ImpPagado, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("ImpSaldoInsoluto", .ImpSaldoInsoluto, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("OperacionId", .OperacionId, eBOOK.DataLayer.ModEnums.FieldType.NumberType))
                list.Add(New CLS_FieldValues("TipoCambioDR", .TipoCambioDR, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                ' ObjetoImpDR goes into the list only when it has text. Nothing or an empty string
                ' leaves the column out of the insert.
                If Not String.IsNullOrEmpty(.ObjetoImpDR) Then
                    list.Add(New CLS_FieldValues("ObjetoImpDR", .ObjetoImpDR, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                End If
            End With
            If Is_eFact_ReceivedCFD Then
                result = eBOOK.DataLayer.InsertinBook(m_BookNameR3, list, Nothing, ConnectionString)
            Else
                result = eBOOK.DataLayer.InsertinBook(m_BookName3, list, Nothing, ConnectionString)
            End If

        Catch ex As Exception
            Throw ex
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Uses the same list as above, always into m_BookName3, on ConexionDataBase.
    ''' </summary>
    Public Overloads Function Insert3(Doc As CLS_DoctoRelacionado, ConexionDataBase As String) As Integer
        Dim result As Integer
        Try
            Dim list = New List(Of CLS_FieldValues)()
            With Doc
                list.Add(New CLS_FieldValues("IdDocumento", .IdDocumento, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("Serie", .Serie, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("Folio", .Folio, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("MonedaDR", .MonedaDR, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("MetodoDePagoDR", .MetodoDePagoDR, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("NumParcialidad", .NumParcialidad, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("ImpSaldoAnt", .ImpSaldoAnt, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("ImpPagado", .ImpPagado, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("ImpSaldoInsoluto", .ImpSaldoInsoluto, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("OperacionId", .OperacionId, eBOOK.DataLayer.ModEnums.FieldType.NumberType))
                list.Add(New CLS_FieldValues("TipoCambioDR", .TipoCambioDR, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                If Not String.IsNullOrEmpty(.ObjetoImpDR) Then
                    list.Add(New CLS_FieldValues("ObjetoImpDR", .ObjetoImpDR, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                End If
            End With
            result = eBOOK.DataLayer.InsertinBook(m_BookName3, list, Nothing, ConexionDataBase)
        Catch ex As Exception
            Throw ex
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Returns the result of UpdateinBook as is, unlike Update and Update2, which return the Id.
    ''' OperacionId is not rewritten, so the document stays under its payment.
    ''' </summary>
    Public Overloads Function Update3(Doc As CLS_DoctoRelacionado) As Integer
        Dim result As Integer
        Try
            Dim list = New List(Of CLS_FieldValues)()
            With Doc
                list.Add(New CLS_FieldValues("NUM_DOC", .Id, eBOOK.DataLayer.ModEnums.FieldType.NumberType))
                list.Add(New CLS_FieldValues("IdDocumento", .IdDocumento, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("Serie", .Serie, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("Folio", .Folio, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("MonedaDR", .MonedaDR, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("MetodoDePagoDR", .MetodoDePagoDR, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("NumParcialidad", .NumParcialidad, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("ImpSaldoAnt", .ImpSaldoAnt, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("ImpPagado", .ImpPagado, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("ImpSaldoInsoluto", .ImpSaldoInsoluto, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("TipoCambioDR", .TipoCambioDR, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                ' An empty ObjetoImpDR leaves the column out of the update. Clearing the value on
                ' the entity therefore does not write an empty value to the table.
                If Not String.IsNullOrEmpty(.ObjetoImpDR) Then
                    list.Add(New CLS_FieldValues("ObjetoImpDR", .ObjetoImpDR, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                End If
            End With
            result = eBOOK.DataLayer.UpdateinBook(m_BookName3, list, Nothing, CLng(Doc.Id), ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Follows the same rules as the overload above, including the ObjetoImpDR check, but runs on
    ''' ConexionDataBase.
    ''' </summary>
    Public Overloads Function Update3(Doc As CLS_DoctoRelacionado, ConexionDataBase As String) As Integer
        Dim result As Integer
        Try
            Dim list = New List(Of CLS_FieldValues)()
            With Doc
                list.Add(New CLS_FieldValues("NUM_DOC", .Id, eBOOK.DataLayer.ModEnums.FieldType.NumberType))
                list.Add(New CLS_FieldValues("IdDocumento", .IdDocumento, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("Serie", .Serie, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("Folio", .Folio, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("MonedaDR", .MonedaDR, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("MetodoDePagoDR", .MetodoDePagoDR, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("NumParcialidad", .NumParcialidad, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("ImpSaldoAnt", .ImpSaldoAnt, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("ImpPagado", .ImpPagado, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("ImpSaldoInsoluto", .ImpSaldoInsoluto, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("TipoCambioDR", .TipoCambioDR, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                If Not String.IsNullOrEmpty(.ObjetoImpDR) Then
                    list.Add(New CLS_FieldValues("ObjetoImpDR", .ObjetoImpDR, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                End If
            End With
            result = eBOOK.DataLayer.UpdateinBook(m_BookName3, list, Nothing, CLng(Doc.Id), ConexionDataBase)
        Catch ex As Exception
            Throw ex
        End Try
        Return result
    End Function
#End Region

#Region " CRUD 4"
    ''' <summary>
    ''' Writes a tax group under a payment. Its NUM_DOC then becomes the OperacionId for the rows
    ''' written by Insert5 and Insert6. The received flag chooses m_BookNameR4.
    ''' </summary>
    Public Overloads Function Insert4(Impuestos As CLS_Impuestos, Optional ByVal Is_eFact_ReceivedCFD As Boolean = False) As Integer
        Dim result As Integer
        Try
            Dim list = New List(Of CLS_FieldValues)()
            With Impuestos
                list.Add(New CLS_FieldValues("TotalImpuestosRetenidos", .TotalImpuestosRetenidos, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("TotalImpuestosTrasladados", .TotalImpuestosTrasladados, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("OperacionId", .OperacionId, eBOOK.DataLayer.ModEnums.FieldType.NumberType))
            End With
            If Is_eFact_ReceivedCFD Then
                result = eBOOK.DataLayer.InsertinBook(m_BookNameR4, list, Nothing, ConnectionString)
            Else
                result = eBOOK.DataLayer.InsertinBook(m_BookName4, list, Nothing, ConnectionString)
            End If

        Catch ex As Exception
            Throw ex
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Uses the same three fields as above, always into m_BookName4, on ConexionDataBase.
    ''' </summary>
    Public Overloads Function Insert4(Impuestos As CLS_Impuestos, ConexionDataBase As String) As Integer
        Dim result As Integer
        Try
            Dim list = New List(Of CLS_FieldValues)()
            With Impuestos
                list.Add(New CLS_FieldValues("TotalImpuestosRetenidos", .TotalImpuestosRetenidos, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("TotalImpuestosTrasladados", .TotalImpuestosTrasladados, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("OperacionId", .OperacionId, eBOOK.DataLayer.ModEnums.FieldType.NumberType))
            End With
            result = eBOOK.DataLayer.InsertinBook(m_BookName4, list, Nothing, ConexionDataBase)
        Catch ex As Exception
            Throw ex
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Rewrites only the two totals, keyed by Id, and returns the result of UpdateinBook as is. The
    ''' link to the payment is not touched.
    ''' </summary>
    Public Overloads Function Update4(Impuestos As CLS_Impuestos) As Integer
        Dim result As Integer
        Try
            Dim list = New List(Of CLS_FieldValues)()
            With Impuestos
                list.Add(New CLS_FieldValues("NUM_DOC", .Id, eBOOK.DataLayer.ModEnums.FieldType.NumberType))
                list.Add(New CLS_FieldValues("TotalImpuestosRetenidos", .TotalImpuestosRetenidos, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("TotalImpuestosTrasladados", .TotalImpuestosTrasladados, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
            End With
            result = eBOOK.DataLayer.UpdateinBook(m_BookName4, list, Nothing, CLng(Impuestos.Id), ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Follows the same rule as the overload above, but runs on ConexionDataBase.
    ''' </summary>
    Public Overloads Function Update4(Impuestos As CLS_Impuestos, ConexionDataBase As String) As Integer
        Dim result As Integer
        Try
            Dim list = New List(Of CLS_FieldValues)()
            With Impuestos
                list.Add(New CLS_FieldValues("NUM_DOC", .Id, eBOOK.DataLayer.ModEnums.FieldType.NumberType))
                list.Add(New CLS_FieldValues("TotalImpuestosRetenidos", .TotalImpuestosRetenidos, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("TotalImpuestosTrasladados", .TotalImpuestosTrasladados, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
            End With
            result = eBOOK.DataLayer.UpdateinBook(m_BookName4, list, Nothing, CLng(Impuestos.Id), ConexionDataBase)
        Catch ex As Exception
            Throw ex
        End Try
        Return result
    End Function
#End Region

#Region " CRUD 5"
    ''' <summary>
    ''' Writes a withholding whose OperacionId is the tax group's NUM_DOC, not the payment's. The
    ''' received flag chooses m_BookNameR5.
    ''' </summary>
    Public Overloads Function Insert5(Retencion As CLS_Retencion, Optional ByVal Is_eFact_ReceivedCFD As Boolean = False) As Integer
        Dim result As Integer
        Try
            Dim list = New List(Of CLS_FieldValues)()
            With Retencion
                list.Add(New CLS_FieldValues("Impuesto", .Impuesto, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("Importe", .Importe, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("OperacionId", .OperacionId, eBOOK.DataLayer.ModEnums.FieldType.NumberType))
            End With
            If Is_eFact_ReceivedCFD Then
                result = eBOOK.DataLayer.InsertinBook(m_BookNameR5, list, Nothing, ConnectionString)
            Else
                result = eBOOK.DataLayer.InsertinBook(m_BookName5, list, Nothing, ConnectionString)
            End If

        Catch ex As Exception
            Throw ex
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Uses the same fields as above, always into m_BookName5, on ConexionDataBase.
    ''' </summary>
    Public Overloads Function Insert5(Retencion As CLS_Retencion, ConexionDataBase As String) As Integer
        Dim result As Integer
        Try
            Dim list = New List(Of CLS_FieldValues)()
            With Retencion
                list.Add(New CLS_FieldValues("Impuesto", .Impuesto, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("Importe", .Importe, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("OperacionId", .OperacionId, eBOOK.DataLayer.ModEnums.FieldType.NumberType))
            End With
            result = eBOOK.DataLayer.InsertinBook(m_BookName5, list, Nothing, ConexionDataBase)
        Catch ex As Exception
            Throw ex
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Rewrites the tax and amount, keyed by Id. OperacionId is not in the list, so the link to the
    ''' tax group stays.
    ''' </summary>
    Public Overloads Function Update5(Retencion As CLS_Retencion) As Integer
        Dim result As Integer
        Try
            Dim list = New List(Of CLS_FieldValues)()
            With Retencion
                list.Add(New CLS_FieldValues("NUM_DOC", .Id, eBOOK.DataLayer.ModEnums.FieldType.NumberType))
                list.Add(New CLS_FieldValues("Impuesto", .Impuesto, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("Importe", .Importe, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
            End With
            result = eBOOK.DataLayer.UpdateinBook(m_BookName5, list, Nothing, CLng(Retencion.Id), ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Follows the same rule as the overload above, but runs on ConexionDataBase.
    ''' </summary>
    Public Overloads Function Update5(Retencion As CLS_Retencion, ConexionDataBase As String) As Integer
        Dim result As Integer
        Try
            Dim list = New List(Of CLS_FieldValues)()
            With Retencion
                list.Add(New CLS_FieldValues("NUM_DOC", .Id, eBOOK.DataLayer.ModEnums.FieldType.NumberType))
                list.Add(New CLS_FieldValues("Impuesto", .Impuesto, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("Importe", .Importe, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
            End With
            result = eBOOK.DataLayer.UpdateinBook(m_BookName5, list, Nothing, CLng(Retencion.Id), ConexionDataBase)
        Catch ex As Exception
            Throw ex
        End Try
        Return result
    End Function
#End Region

#Region "CRUD 6"
    ''' <summary>
    ''' Writes a transfer under a tax group, with OperacionId set to that group's NUM_DOC.
    ''' TasaOCuota and Importe are stored as varchar, like the other amounts. The received flag
    ''' chooses m_BookNameR6.
    ''' </summary>
    Public Overloads Function Insert6(Traslado As CLS_Traslado, Optional ByVal Is_eFact_ReceivedCFD As Boolean = False) As Integer
        Dim result As Integer
        Try
            Dim list = New List(Of CLS_FieldValues)()
            With Traslado
                list.Add(New CLS_FieldValues("Impuesto", .Impuesto, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("TipoFactor", .TipoFactor, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("TasaOCuota", .TasaOCuota, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("Importe", .Importe, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("OperacionId", .OperacionId, eBOOK.DataLayer.ModEnums.FieldType.NumberType))
            End With
            If Is_eFact_ReceivedCFD Then
                result = eBOOK.DataLayer.InsertinBook(m_BookNameR6, list, Nothing, ConnectionString)
            Else
                result = eBOOK.DataLayer.InsertinBook(m_BookName6, list, Nothing, ConnectionString)
            End If

        Catch ex As Exception
            Throw ex
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Uses the same five fields as above, always into m_BookName6, on ConexionDataBase.
    ''' </summary>
    Public Overloads Function Insert6(Traslado As CLS_Traslado, ConexionDataBase As String) As Integer
        Dim result As Integer
        Try
            Dim list = New List(Of CLS_FieldValues)()
            With Traslado
                list.Add(New CLS_FieldValues("Impuesto", .Impuesto, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("TipoFactor", .TipoFactor, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("TasaOCuota", .TasaOCuota, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("Importe", .Importe, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("OperacionId", .OperacionId, eBOOK.DataLayer.ModEnums.FieldType.NumberType))
            End With
            result = eBOOK.DataLayer.InsertinBook(m_BookName6, list, Nothing, ConexionDataBase)
        Catch ex As Exception
            Throw ex
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Rewrites the tax, factor type, rate and amount, keyed by Id, and returns the result of
    ''' UpdateinBook as is.
    ''' </summary>
    Public Overloads Function Update6(Traslado As CLS_Traslado) As Integer
        Dim result As Integer
        Try
            Dim list = New List(Of CLS_FieldValues)()
            With Traslado
                list.Add(New CLS_FieldValues("NUM_DOC", .Id, eBOOK.DataLayer.ModEnums.FieldType.NumberType))
                list.Add(New CLS_FieldValues("Impuesto", .Impuesto, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("TipoFactor", .TipoFactor, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("TasaOCuota", .TasaOCuota, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("Importe", .Importe, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
            End With
            result = eBOOK.DataLayer.UpdateinBook(m_BookName6, list, Nothing, CLng(Traslado.Id), ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Follows the same rule as the overload above, but runs on ConexionDataBase.
    ''' </summary>
    Public Overloads Function Update6(Traslado As CLS_Traslado, ConexionDataBase As String) As Integer
        Dim result As Integer
        Try
            Dim list = New List(Of CLS_FieldValues)()
            With Traslado
                list.Add(New CLS_FieldValues("NUM_DOC", .Id, eBOOK.DataLayer.ModEnums.FieldType.NumberType))
                list.Add(New CLS_FieldValues("Impuesto", .Impuesto, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("TipoFactor", .TipoFactor, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("TasaOCuota", .TasaOCuota, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
                list.Add(New CLS_FieldValues("Importe", .Importe, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
            End With
            result = eBOOK.DataLayer.UpdateinBook(m_BookName6, list, Nothing, CLng(Traslado.Id), ConexionDataBase)
        Catch ex As Exception
            Throw ex
        End Try
        Return result
    End Function
#End Region

    ''' <summary>
    ''' Marks a payment as generated and records the voucher it produced: IsGenerated becomes 1, and
    ''' ComprobanteId and ComprobanteBookId are stored as text. GetComprobantesByUUID later joins
    ''' these two values into the dbENC lookup, and GetComplementoByRFC can filter on IsGenerated.
    ''' Any result of zero or below is returned as 0.
    ''' </summary>
    Public Function UpdatePagoGen(ByVal PagoId As Integer, ByVal ComprobanteId As Integer, ComprobanteBookId As Integer) As Integer
        Dim result As Integer
        Try
            Dim list = New List(Of CLS_FieldValues)()
            list.Add(New CLS_FieldValues("IsGenerated", 1, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
            list.Add(New CLS_FieldValues("ComprobanteId", ComprobanteId, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
            list.Add(New CLS_FieldValues("ComprobanteBookId", ComprobanteBookId, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
            Dim resp As Integer = eBOOK.DataLayer.UpdateinBook(m_BookName2, list, Nothing, CLng(PagoId), ConnectionString)
            result = IIf(resp > 0, resp, 0)
        Catch ex As Exception
            Throw ex
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Writes the same three fields as the overload above, but on ConexionDataBase.
    ''' </summary>
    Public Function UpdatePagoGen(ByVal PagoId As Integer, ByVal ComprobanteId As Integer, ComprobanteBookId As Integer, ConexionDataBase As String) As Integer
        Dim result As Integer
        Try
            Dim list = New List(Of CLS_FieldValues)()
            list.Add(New CLS_FieldValues("IsGenerated", 1, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
            list.Add(New CLS_FieldValues("ComprobanteId", ComprobanteId, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
            list.Add(New CLS_FieldValues("ComprobanteBookId", ComprobanteBookId, eBOOK.DataLayer.ModEnums.FieldType.VarcharType))
            Dim resp As Integer = eBOOK.DataLayer.UpdateinBook(m_BookName2, list, Nothing, CLng(PagoId), ConexionDataBase)
            result = IIf(resp > 0, resp, 0)
        Catch ex As Exception
            Throw ex
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns one flat row per related document of the comma-separated UUIDs, joined to its
    ''' payment and to the gMaestra row of that payment's header. Source column names come from the
    ''' FieldNames objects passed in, and output columns get fixed aliases such as UUIDPago and
    ''' SaldoActual. The query runs on [GLOBAL].CONFIG.CONN_STRING_BOOK, not on ConnectionString.
    ''' </summary>
    Public Function GetPagosDtByUUIDs(ByVal UUIDs As String, ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldsPago As CLS_Pago.FieldNames, ByVal FieldsDocto As CLS_DoctoRelacionado.FieldNames) As DataTable
        Try
            Dim _maestra As New eBOOK.DataLayer.CLS_MAESTRA
            Dim _tableNameMaestra As Object = String.Empty
            ' The base BookName2 returns ComplementosPagosPago, so the SAT master table is chosen
            ' only when a derived class overrides BookName2 with this exact text.
            If BookName2 = "ComplementosPagosPagoSAT" Then
                _tableNameMaestra = _maestra.GetHeaderTableName(String.Format("{0}SAT", "gMaestra"))
            Else
                _tableNameMaestra = _maestra.GetHeaderTableName("gMaestra")
            End If
            ' These lookups go through the overridable properties, so a derived class's book names
            ' change which tables are joined here.
            Dim _tableNamePago = _maestra.GetHeaderTableName(BookName2)
            Dim _tableNamePagoDoc = _maestra.GetHeaderTableName(BookName3)

            Dim _sql As New StringBuilder
            _sql.AppendLine(String.Format("SELECT PAG.{0} AS [FechaPagoPago], MAESTRA.{1} AS [UUIDPago], ISNULL(MAESTRA.{2},'') AS [SeriePago], MAESTRA.{3} AS [FolioPago], CAST( ISNULL(PAG.{4},0) AS DECIMAL(19,2)) AS [ImportePago],", FieldsPago.FechaPago, FieldsMaestra.uuid, FieldsMaestra.Serie, FieldsMaestra.Folio, FieldsPago.Monto))
            ' Amounts are stored as text, so each one goes through two guards: an empty string
            ' yields 0, NULL yields 0 through ISNULL, and any other value is cast to
            ' DECIMAL(19,2). A missing NumParcialidad is reported as 1, and a missing exchange
            ' rate below is also reported as 1.
            _sql.AppendLine(String.Format("ISNULL(DOCREL.{0},1) AS [ParcialidadPago], CASE WHEN DOCREL.{1} = '' THEN 0 ELSE CAST(ISNULL(DOCREL.{1},0) AS DECIMAL(19,2)) END AS [ImportePagado], CASE WHEN DOCREL.{2} = '' THEN 0 ELSE CAST( ISNULL(DOCREL.{2},0) AS DECIMAL(19,2)) END AS [SaldoAnterior], CASE WHEN DOCREL.{3} = '' THEN 0 ELSE CAST( ISNULL(DOCREL.{3},0) AS DECIMAL(19,2)) END AS [SaldoActual], DOCREL.{4} as [UUIDDoctoRel],", FieldsDocto.NumParcialidad, FieldsDocto.ImpPagado, FieldsDocto.ImpSaldoAnt, FieldsDocto.ImpSaldoInsoluto, FieldsDocto.IdDocumento))
            _sql.AppendLine(String.Format("CAST(ISNULL(MAESTRA.{0},0) AS INT) AS [CanceladoPago],", FieldsMaestra.Cancelado))
            _sql.AppendLine(String.Format("ISNULL(PAG.{0},'') AS [MonedaPago],", FieldsPago.MonedaP))
            _sql.AppendLine(String.Format("ISNULL(PAG.{0},1) AS [TipoCambioPago]", FieldsPago.TipoCambioP))
            _sql.AppendLine(String.Format("FROM {0} DOCREL ", _tableNamePagoDoc))
            ' Related documents link to payments through DOCREL.OperacionId = PAG.ID, and payments
            ' link to the master row through PAG.OperacionId = NUM_DOC. Because these are inner
            ' joins, documents whose payment or master row is missing drop out.
            _sql.AppendLine(String.Format("INNER JOIN {0} PAG ON DOCREL.{1} = PAG.{2} ", _tableNamePago, FieldsDocto.OperacionId, FieldsPago.ID))
            _sql.AppendLine(String.Format("INNER JOIN {0} MAESTRA ON PAG.{1} = MAESTRA.{2} ", _tableNameMaestra, FieldsPago.OperacionId, "NUM_DOC"))
            Dim _uuidList As String = String.Empty
            ' GetUUIDListLiteral quotes each entry itself, so callers may pass the UUIDs bare or
            ' already wrapped in single quotes.
            If Not String.IsNullOrEmpty(UUIDs) Then
                _uuidList = GetUUIDListLiteral(UUIDs)
            End If
            If Not String.IsNullOrEmpty(_uuidList) Then
                _sql.AppendLine(String.Format("WHERE DOCREL.{0} IN ({1}) ;", FieldsDocto.IdDocumento, _uuidList))
            Else
                ' With no usable UUID, the always-false condition still returns the full column
                ' set with zero rows, so callers can bind to the result without a special case.
                _sql.AppendLine(String.Format("WHERE 1=2 ;"))
            End If

            Return SqlHelper.ExecuteDatatable(_sql.ToString(), [GLOBAL].CONFIG.CONN_STRING_BOOK, 900)

        Catch ex As Exception
            ' The rethrow carries only the message, so callers see a plain Exception without the
            ' original exception type or stack trace.
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Turns a comma-separated string into a SQL IN list. Each part is trimmed of spaces and then
    ''' of surrounding single quotes; empty parts are dropped; inner quotes are doubled; and the
    ''' value is wrapped in quotes. Input 'a1', b2 ,, O'X gives 'a1','b2','O''X'. Input made only of
    ''' commas gives an empty string.
    ''' </summary>
    Private Shared Function GetUUIDListLiteral(ByVal UUIDs As String) As String
        Dim items As New List(Of String)
        For Each part As String In UUIDs.Split(","c)
            Dim value As String = part.Trim().Trim("'"c)
            If value <> "" Then
                items.Add("'" & value.Replace("'", "''") & "'")
            End If
        Next
        Return String.Join(",", items)
    End Function

    ''' <summary>
    ''' Produces the same report as GetPagosDtByUUIDs, but takes the UUIDs from the table named
    ''' TableNameUUID, matched through a column named by FieldsMaestra.uuid. The batch drops that
    ''' table after the select, so it must already exist on Connection and cannot be used again
    ''' after this call.
    ''' </summary>
    Public Function GetPagosDtByUUIDs2(ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldsPago As CLS_Pago.FieldNames, ByVal FieldsDocto As CLS_DoctoRelacionado.FieldNames, TableNameUUID As String, ByRef Connection As SqlClient.SqlConnection) As DataTable
        Try
            Dim _maestra As New eBOOK.DataLayer.CLS_MAESTRA
            Dim _tableNameMaestra As Object = String.Empty
            If BookName2 = "ComplementosPagosPagoSAT" Then
                _tableNameMaestra = _maestra.GetHeaderTableName(String.Format("{0}SAT", "gMaestra"))
            Else
                _tableNameMaestra = _maestra.GetHeaderTableName("gMaestra")
            End If
            Dim _tableNamePago = _maestra.GetHeaderTableName(BookName2)
            Dim _tableNamePagoDoc = _maestra.GetHeaderTableName(BookName3)

            Dim _sql As New StringBuilder
            _sql.AppendLine(String.Format("SELECT PAG.{0} AS [FechaPagoPago], MAESTRA.{1} AS [UUIDPago], ISNULL(MAESTRA.{2},'') AS [SeriePago], MAESTRA.{3} AS [FolioPago], CAST( ISNULL(PAG.{4},0) AS DECIMAL(19,2)) AS [ImportePago],", FieldsPago.FechaPago, FieldsMaestra.uuid, FieldsMaestra.Serie, FieldsMaestra.Folio, FieldsPago.Monto))
            _sql.AppendLine(String.Format("ISNULL(DOCREL.{0},1) AS [ParcialidadPago], CASE WHEN DOCREL.{1} = '' THEN 0 ELSE CAST(ISNULL(DOCREL.{1},0) AS DECIMAL(19,2)) END AS [ImportePagado], CASE WHEN DOCREL.{2} = '' THEN 0 ELSE CAST( ISNULL(DOCREL.{2},0) AS DECIMAL(19,2)) END AS [SaldoAnterior], CASE WHEN DOCREL.{3} = '' THEN 0 ELSE CAST( ISNULL(DOCREL.{3},0) AS DECIMAL(19,2)) END AS [SaldoActual], DOCREL.{4} as [UUIDDoctoRel],", FieldsDocto.NumParcialidad, FieldsDocto.ImpPagado, FieldsDocto.ImpSaldoAnt, FieldsDocto.ImpSaldoInsoluto, FieldsDocto.IdDocumento))
            _sql.AppendLine(String.Format("CAST(ISNULL(MAESTRA.{0},0) AS INT) AS [CanceladoPago],", FieldsMaestra.Cancelado))
            _sql.AppendLine(String.Format("ISNULL(PAG.{0},'') AS [MonedaPago],", FieldsPago.MonedaP))
            _sql.AppendLine(String.Format("ISNULL(PAG.{0},1) AS [TipoCambioPago]", FieldsPago.TipoCambioP))
            ' TableNameUUID is inserted into the text as is, so it must be a table name visible on
            ' Connection, such as a temporary table created earlier on that same connection.
            _sql.AppendLine(String.Format("FROM {0} TMP ", TableNameUUID))
            _sql.AppendLine(String.Format("INNER JOIN {0} DOCREL ON TMP.{1} = DOCREL.{2}", _tableNamePagoDoc, FieldsMaestra.uuid, FieldsDocto.IdDocumento))
            _sql.AppendLine(String.Format("INNER JOIN {0} PAG ON DOCREL.{1} = PAG.{2} ", _tableNamePago, FieldsDocto.OperacionId, FieldsPago.ID))
            _sql.AppendLine(String.Format("INNER JOIN {0} MAESTRA ON PAG.{1} = MAESTRA.{2} ;", _tableNameMaestra, FieldsPago.OperacionId, "NUM_DOC"))
            ' The DROP runs in the same batch after the SELECT. The rows handed back are those of
            ' the SELECT.
            _sql.AppendLine(String.Format("DROP TABLE {0};", TableNameUUID))

            Return SqlHelper.ExecuteDatatable(_sql.ToString(), Connection, 900)

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Produces the same report columns, taking the UUIDs from #TEMP_MAESTRA, which must already
    ''' exist on Connection with UUID and VERSION columns. The result is also kept in
    ''' #TEMP_PAGOSTODOS for later statements on the same connection.
    ''' </summary>
    Public Function GetPagosDtByUUIDsCalculado(ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldsPago As CLS_Pago.FieldNames, ByVal FieldsDocto As CLS_DoctoRelacionado.FieldNames, ByRef Connection As SqlClient.SqlConnection) As DataTable
        Try
            Dim _maestra As New eBOOK.DataLayer.CLS_MAESTRA
            Dim _tableNameMaestra As Object = String.Empty
            If BookName2 = "ComplementosPagosPagoSAT" Then
                _tableNameMaestra = _maestra.GetHeaderTableName(String.Format("{0}SAT", "gMaestra"))
            Else
                _tableNameMaestra = _maestra.GetHeaderTableName("gMaestra")
            End If
            Dim _tableNamePago = _maestra.GetHeaderTableName(BookName2)
            Dim _tableNamePagoDoc = _maestra.GetHeaderTableName(BookName3)

            Dim _sql As New StringBuilder
            ' SELECT INTO creates #TEMPUUIDSPAGOS here and #TEMP_PAGOSTODOS below, so
            ' #TEMPUUIDSPAGOS may not already exist on this connection. Only #TEMPUUIDSPAGOS is
            ' dropped at the end.
            ' #TEMP_PAGOSTODOS stays until the caller drops it or the session ends, so a remaining
            ' one is dropped first, before a second call on the same connection creates it again.
            _sql.AppendLine("IF OBJECT_ID('tempdb..#TEMP_PAGOSTODOS') IS NOT NULL DROP TABLE #TEMP_PAGOSTODOS;")
            ' Only #TEMP_MAESTRA rows whose VERSION equals '3.3' are used. Their UUID column is
            ' renamed to FieldsMaestra.uuid so the join below can use the same column name as
            ' GetPagosDtByUUIDs2.
            _sql.AppendLine(String.Format("SELECT UUID AS {0} INTO #TEMPUUIDSPAGOS FROM #TEMP_MAESTRA WHERE VERSION='3.3'", FieldsMaestra.uuid))
            _sql.AppendLine(String.Format("SELECT PAG.{0} AS [FechaPagoPago], MAESTRA.{1} AS [UUIDPago], ISNULL(MAESTRA.{2},'') AS [SeriePago], MAESTRA.{3} AS [FolioPago], CAST( ISNULL(PAG.{4},0) AS DECIMAL(19,2)) AS [ImportePago],", FieldsPago.FechaPago, FieldsMaestra.uuid, FieldsMaestra.Serie, FieldsMaestra.Folio, FieldsPago.Monto))
            _sql.AppendLine(String.Format("ISNULL(DOCREL.{0},1) AS [ParcialidadPago], CASE WHEN DOCREL.{1} = '' THEN 0 ELSE CAST(ISNULL(DOCREL.{1},0) AS DECIMAL(19,2)) END AS [ImportePagado], CASE WHEN DOCREL.{2} = '' THEN 0 ELSE CAST( ISNULL(DOCREL.{2},0) AS DECIMAL(19,2)) END AS [SaldoAnterior], CASE WHEN DOCREL.{3} = '' THEN 0 ELSE CAST( ISNULL(DOCREL.{3},0) AS DECIMAL(19,2)) END AS [SaldoActual], DOCREL.{4} as [UUIDDoctoRel],", FieldsDocto.NumParcialidad, FieldsDocto.ImpPagado, FieldsDocto.ImpSaldoAnt, FieldsDocto.ImpSaldoInsoluto, FieldsDocto.IdDocumento))
            _sql.AppendLine(String.Format("CAST(ISNULL(MAESTRA.{0},0) AS INT) AS [CanceladoPago],", FieldsMaestra.Cancelado))
            _sql.AppendLine(String.Format("ISNULL(PAG.{0},'') AS [MonedaPago],", FieldsPago.MonedaP))
            _sql.AppendLine(String.Format("ISNULL(PAG.{0},1) AS [TipoCambioPago]", FieldsPago.TipoCambioP))
            _sql.AppendLine(String.Format("INTO #TEMP_PAGOSTODOS", FieldsPago.TipoCambioP))
            _sql.AppendLine(String.Format("FROM #TEMPUUIDSPAGOS TMP "))
            _sql.AppendLine(String.Format("INNER JOIN {0} DOCREL ON TMP.{1} = DOCREL.{2}", _tableNamePagoDoc, FieldsMaestra.uuid, FieldsDocto.IdDocumento))
            _sql.AppendLine(String.Format("INNER JOIN {0} PAG ON DOCREL.{1} = PAG.{2} ", _tableNamePago, FieldsDocto.OperacionId, FieldsPago.ID))
            _sql.AppendLine(String.Format("INNER JOIN {0} MAESTRA ON PAG.{1} = MAESTRA.{2} ;", _tableNameMaestra, FieldsPago.OperacionId, "NUM_DOC"))
            ' This is the only statement in the batch that returns rows, so it is the result
            ' ExecuteDatatable gives back.
            _sql.AppendLine(String.Format("SELECT * FROM #TEMP_PAGOSTODOS;"))
            _sql.AppendLine(String.Format("DROP TABLE #TEMPUUIDSPAGOS;"))

            Return SqlHelper.ExecuteDatatable(_sql.ToString(), Connection, 900)

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function


End Class
End Namespace
