' Copies the AdminPaq DBF tables into a working directory and turns selected movement records into
' generic SQL interface operations. A configuration row from the header table of the
' "AdminPaqDBFCfg" book supplies the source directory plus the payment and branch defaults.
' ImportDocuments copies the DBF and memo files into gSystemConfig.InputDirectory, loads each
' table whole into a DataTable, and joins movements to customers, ship-to addresses, lines,
' products and units in memory. GetDocumentId reads num_doc from the same configuration table.
' Both methods wrap any error with their own name, write it to the console and rethrow it.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess
Namespace DataLayer.Interfaces
    ''' <summary>
    ''' Me.ConnectionString, used to resolve the book's header table, comes from CLS_BaseDataObject;
    ''' SQLConnectionString is a separate value used only for the operation DAO.
    ''' </summary>
    Public Class CLS_DBFContpaqAdminPaq
        Inherits CLS_BaseDataObject
        Public Property SQLConnectionString As String
            Get
                Return m_SQLConnectionString
            End Get
            Set(value As String)
                m_SQLConnectionString = value
            End Set
        End Property
        ''' <summary>
        ''' With this constructor SQLConnectionString stays Nothing until the property is set, and
        ''' ImportDocuments passes it straight to CLS_GenericSQLInterfaseDAO.
        ''' </summary>
        Sub New()

        End Sub
        Sub New(ByVal SQLConnString As String)
            m_SQLConnectionString = SQLConnString
        End Sub
        ''' <summary>
        ''' Key passed to CLS_MAESTRA.GetHeaderTableName by both methods to find the configuration
        ''' table.
        ''' </summary>
        Public Const BookName As String = "AdminPaqDBFCfg"
        Private m_SQLConnectionString As String
        ''' <summary>
        ''' Fails with a wrapped exception if gSystemConfig is Nothing, if InputDirectory is empty,
        ''' or if the book has no header table. If the configuration query returns no row, it
        ''' returns quietly without importing.
        ''' </summary>
        Public Sub ImportDocuments()
            Try
                If gSystemConfig IsNot Nothing Then
                    If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                        Dim CPTable As String = (New MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}).GetHeaderTableName(BookName)
                        If Not String.IsNullOrEmpty(CPTable) Then
                            Dim dt As DataTable
                            ' Only the first configuration row with num_doc > 0 is used. Its
                            ' dirAdminPaq, CondicPago, FormaPago, MetodoPago and idSucursal
                            ' columns are read further down. The table name is formatted into the
                            ' SQL text.
                            dt = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("select top 1 * from {0} where num_doc > 0;", CPTable), PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                                ' Paths are built by plain concatenation, so dirAp and
                                ' InputDirectory must end with a separator. For example, "C:\AP\"
                                ' plus "mgw10008.DBF" gives "C:\AP\mgw10008.DBF", but "C:\AP"
                                ' would give "C:\APmgw10008.DBF".
                                Dim dirAp As String = dt.Rows(0)("dirAdminPaq").ToString.Trim()
                                Dim mgw10008 As String = "mgw10008.DBF"
                                Dim mgw10010 As String = "mgw10010.DBF"
                                Dim mgw10002 As String = "mgw10002.DBF"
                                Dim mgw10011 As String = "mgw10011.DBF"
                                Dim mgw10005 As String = "mgw10005.DBF"
                                Dim mgw10026 As String = "mgw10026.DBF"
                                If Not System.IO.Directory.Exists(dirAp) Then
                                    Throw New Exception(String.Concat("Directorio de Admin Paq no existe.: ", dirAp))
                                End If
                                ' Only the working directory is created on demand. A missing
                                ' source directory is an error.
                                If Not System.IO.Directory.Exists(gSystemConfig.InputDirectory) Then
                                    System.IO.Directory.CreateDirectory(gSystemConfig.InputDirectory)
                                End If
                                ' All later reads go against these copies in InputDirectory, not
                                ' against the files in the AdminPaq directory.
                                FileCopy(String.Concat(dirAp, mgw10008), String.Concat(gSystemConfig.InputDirectory, mgw10008))
                                FileCopy(String.Concat(dirAp, mgw10010), String.Concat(gSystemConfig.InputDirectory, mgw10010))
                                FileCopy(String.Concat(dirAp, mgw10002), String.Concat(gSystemConfig.InputDirectory, mgw10002))
                                FileCopy(String.Concat(dirAp, mgw10011), String.Concat(gSystemConfig.InputDirectory, mgw10011))
                                FileCopy(String.Concat(dirAp, mgw10005), String.Concat(gSystemConfig.InputDirectory, mgw10005))
                                FileCopy(String.Concat(dirAp, mgw10026), String.Concat(gSystemConfig.InputDirectory, mgw10026))

                                ' Memo (.fpt) files are copied only for mgw10008, mgw10010 and
                                ' mgw10005, the tables whose memo data travels with them.
                                FileCopy(String.Concat(dirAp, "mgw10008.fpt"), String.Concat(gSystemConfig.InputDirectory, "mgw10008.fpt"))
                                FileCopy(String.Concat(dirAp, "mgw10010.fpt"), String.Concat(gSystemConfig.InputDirectory, "mgw10010.fpt"))
                                FileCopy(String.Concat(dirAp, "mgw10005.fpt"), String.Concat(gSystemConfig.InputDirectory, "mgw10005.fpt"))

                                ' Each table is loaded in full, with every column and row. All
                                ' filtering and joining afterwards happens in memory.
                                Dim CPMovimientos As DataTable = LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.DBF.ExecuteDataTable(DBF.DBFConnectionString(String.Concat(gSystemConfig.InputDirectory, mgw10008)), String.Concat("select * from ", mgw10008), 0, 0)
                                Dim CPRenglones As DataTable = LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.DBF.ExecuteDataTable(DBF.DBFConnectionString(String.Concat(gSystemConfig.InputDirectory, mgw10010)), String.Concat("select * from ", mgw10010), 0, 0)
                                Dim CPClientes As DataTable = LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.DBF.ExecuteDataTable(DBF.DBFConnectionString(String.Concat(gSystemConfig.InputDirectory, mgw10002)), String.Concat("select * from ", mgw10002), 0, 0)
                                Dim CPCliEnvio As DataTable = LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.DBF.ExecuteDataTable(DBF.DBFConnectionString(String.Concat(gSystemConfig.InputDirectory, mgw10011)), String.Concat("select * from ", mgw10011), 0, 0)
                                Dim CPProductos As DataTable = LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.DBF.ExecuteDataTable(DBF.DBFConnectionString(String.Concat(gSystemConfig.InputDirectory, mgw10005)), String.Concat("select * from ", mgw10005), 0, 0)
                                Dim CPUnidades As DataTable = LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.DBF.ExecuteDataTable(DBF.DBFConnectionString(String.Concat(gSystemConfig.InputDirectory, mgw10026)), String.Concat("select * from ", mgw10026), 0, 0)

                                For Each cpRow As DataRow In CPMovimientos.Rows
                                    ' Only movements whose trimmed ciddocum02 equals "4" are
                                    ' imported. Every other row is skipped.
                                    If cpRow("ciddocum02").ToString().Trim = "4" Then
                                        ' A new DAO is created for each matching movement, using
                                        ' SQLConnectionString.
                                        Dim gSQLDAO As New CLS_GenericSQLInterfaseDAO(Me.SQLConnectionString)
                                        Dim sNumeroControl As String = cpRow("cIdDocum01").ToString.Trim
                                        Dim sSerieFolio As String = cpRow("cSerieDo01").ToString.Trim
                                        ' Looks up an existing operation by control number and
                                        ' serie/folio. When none is found, a fresh object is
                                        ' filled in, and only that case is inserted at the end.
                                        Dim gOperationInfo As CLS_InterfaseGenericOperationInfo = gSQLDAO.GetGenericSQLOperation(sNumeroControl, sSerieFolio)
                                        If gOperationInfo Is Nothing Then gOperationInfo = New CLS_InterfaseGenericOperationInfo
                                        With gOperationInfo
                                            ' Both dates take the current time at import, not a
                                            ' date read from the DBF row.
                                            .FechaFactura = Now
                                            .InvoiceDate = Now
                                            .FolioSerie = sSerieFolio
                                            .NumeroControl = sNumeroControl
                                            ' Payment terms, form and method come from the
                                            ' configuration row, so every imported document gets
                                            ' the same values.
                                            .CondicionesPago = dt.Rows(0)("CondicPago").ToString.Trim
                                            .FormaPago = dt.Rows(0)("FormaPago").ToString.Trim
                                            .MetodoPago = dt.Rows(0)("MetodoPago").ToString.Trim
                                            ' Paridad defaults to 1 and is replaced by cTipoCam01
                                            ' only when that field is not DBNull.
                                            .Paridad = 1
                                            ' Only a currency id of "1" maps to MXN. Any other
                                            ' value, such as "2" or an empty string, becomes USD.
                                            .Moneda = IIf(cpRow("cIdMoneda").ToString.Trim.ToUpper = "1", "MXN", "USD")
                                            If Not IsDBNull(cpRow("cTipoCam01")) Then
                                                .Paridad = CDec(cpRow("cTipoCam01"))
                                            End If
                                            .Observaciones1 = cpRow("cTextoEx01").ToString.Trim
                                            .Observaciones2 = cpRow("cTextoEx02").ToString.Trim
                                            .Observaciones3 = cpRow("cTextoEx03").ToString.Trim

                                            ' CDec on a DBNull field throws InvalidCastException.
                                            ' The outer Catch handles it and stops the whole
                                            ' import, but operations already inserted for earlier
                                            ' rows stay in place.
                                            .Subtotal = CDec(cpRow("cNeto"))
                                            .TasaIva = CDec(cpRow("cPorcent01"))
                                            .TotalIva = CDec(cpRow("cImpuesto1"))
                                            .TotalImporte = CDec(cpRow("cTotal"))

                                            .ExtraNumerico1 = CDec(cpRow("Cimporte01"))
                                            ' DataRow column lookup ignores case here, so this
                                            ' reads the same field as Observaciones2 but keeps it
                                            ' untrimmed.
                                            .Observaciones4 = CStr(cpRow("Ctextoex02"))
                                            .Observaciones5 = CStr(cpRow("Ctextoex03"))
                                            .ExtraNumerico2 = CDec(cpRow("Cimporte02"))
                                            .ExtraNumerico3 = CDec(cpRow("Cimporte03"))
                                            .ExtraNumerico4 = CDec(cpRow("Cimporte04"))
                                            .MotivoDescuento = CStr(cpRow("Cfechaex01"))
                                            ' The raw field object is assigned without conversion
                                            ' or trimming.
                                            .NumeroRemision = cpRow("Ctextoex01")
                                            ' The tipo comprobante is looked up by clave "F", and
                                            ' its Descripcion is then overwritten with "F". The
                                            ' next line throws if the lookup returns Nothing.
                                            .TipoComprobante = New CLS_TipoComprobanteBAL().GetTipoComprobanteByClave("F")
                                            .TipoComprobante.Descripcion = "F"
                                            ' idSucursal from the configuration row is parsed with
                                            ' CInt, so a non-numeric value raises an error.
                                            .Sucursal = New CLS_SucursalBAL().GetSucursal(CInt(dt.Rows(0)("idSucursal").ToString.Trim))
                                            ' The serie is looked up by the whole cSerieDo01 value
                                            ' stored in FolioSerie.
                                            .Serie = New CLS_SerieBAL().GetSeriesBySerie(.FolioSerie)

                                            Dim cliente As String = cpRow("cIdClien01")

                                            ' CDbl filters out customer id 0. It also throws for a
                                            ' non-numeric id, which aborts the import.
                                            If cliente IsNot Nothing AndAlso CDbl(cliente) > 0 Then
                                                ' Linear scan over the customer table. The first row
                                                ' whose trimmed id matches supplies the RFC and
                                                ' business name.
                                                For Each clienteRow As DataRow In CPClientes.Rows
                                                    If clienteRow("cIdClien01").ToString.Trim = cliente.ToString.Trim Then
                                                        .Receptor.Rfc = clienteRow("cRFC").ToString.Trim
                                                        .Receptor.RazonSocial = clienteRow("cRazonSo01").ToString.Trim
                                                        Exit For
                                                    End If
                                                Next
                                                ' A DataTable.Select filter is built by
                                                ' concatenation, for example "cIdCatal01=25". Only
                                                ' the first matching ship-to row fills the fiscal
                                                ' address. With no match, the address is left as it
                                                ' was.
                                                Dim drsClientes As DataRow() = CPCliEnvio.Select(String.Concat("cIdCatal01=", cliente))
                                                If drsClientes IsNot Nothing AndAlso drsClientes.Length >= 1 Then
                                                    .Receptor.DomicilioFical.Calle = drsClientes(0)("cNombrec01").ToString.Trim
                                                    .Receptor.DomicilioFical.noExterior = drsClientes(0)("cNumeroE01").ToString.Trim
                                                    .Receptor.DomicilioFical.noInterior = drsClientes(0)("cNumeroI01").ToString.Trim
                                                    .Receptor.DomicilioFical.Colonia = drsClientes(0)("cColonia").ToString.Trim
                                                    .Receptor.DomicilioFical.CodigoPostal = drsClientes(0)("cCodigoP01").ToString.Trim
                                                    .Receptor.DomicilioFical.Municipio = drsClientes(0)("cMunicipio").ToString.Trim
                                                    .Receptor.DomicilioFical.Estado = drsClientes(0)("cEstado").ToString.Trim
                                                    .Receptor.DomicilioFical.Pais = drsClientes(0)("cPais").ToString.Trim
                                                    .Receptor.DomicilioFical.Localidad = drsClientes(0)("cCiudad").ToString.Trim
                                                End If
                                            End If

                                            ' A single tax entry carries the document-level IVA
                                            ' totals. Unlike Detalle, Impuestos is not cleared
                                            ' first, so an operation returned by
                                            ' GetGenericSQLOperation keeps its earlier entries and
                                            ' gains this one.
                                            Dim gimpuesto As New CLS_ImpuestoInfo
                                            gimpuesto.Importe = .TotalIva
                                            gimpuesto.Tasa = .TasaIva
                                            .Impuestos.Add(gimpuesto)
                                            ' ExpedidoEn receives the same branch object as
                                            ' Sucursal.
                                            .ExpedidoEn = .Sucursal
                                            ' Clearing Detalle first makes the line list a fresh
                                            ' rebuild from the DBF lines, not an append to stored
                                            ' ones.
                                            .Detalle.Clear()
                                            ' Lines are matched to the movement by document id.
                                            ' For example, a movement with cIdDocum01 123 selects
                                            ' lines with the filter "cIdDocum01=123".
                                            For Each drow As DataRow In CPRenglones.Select(String.Concat("cIdDocum01=", cpRow("cIdDocum01").ToString.Trim))
                                                Dim unidad As String = ""
                                                ' A line with no matching unit keeps an empty unit
                                                ' abbreviation instead of failing.
                                                Dim drs As DataRow() = CPUnidades.Select("cIdUnidad=" & drow("cIdUnidad"))
                                                If drs IsNot Nothing AndAlso drs.Length >= 1 Then
                                                    unidad = drs(0)("cAbrevia01").ToString.Trim
                                                End If
                                                Dim descripcion As String = ""
                                                ' A line with no matching product keeps an empty
                                                ' description. Identificacion still carries the raw
                                                ' product id.
                                                Dim drp As DataRow() = CPProductos.Select("cIdProdu01=" & drow("cIdProdu01"))
                                                If drp IsNot Nothing AndAlso drp.Length >= 1 Then
                                                    descripcion = drp(0)("cNombrep01").ToString.Trim
                                                End If
                                                Dim dtl As New CLS_OperacionDetalleInfo
                                                dtl.Cantidad = CDec(drow("cUnidades"))
                                                dtl.Unidades = unidad
                                                dtl.Identificacion = CStr(drow("cIdProdu01"))
                                                dtl.Descripcion = descripcion
                                                dtl.ValorUnitario = CDec(drow("cPrecio"))
                                                dtl.Importe = CDec(drow("cTotal"))
                                                ' The line's first amount field is stored as text in
                                                ' Observaciones.
                                                dtl.Observaciones = CStr(drow("cimporte01"))
                                                .Detalle.Add(dtl)
                                            Next
                                            ' Only operations without an Id are saved. Values set
                                            ' on an operation that was found by the earlier lookup
                                            ' are not written by this method.
                                            If .Id = 0 Then
                                                gSQLDAO.Insert(gOperationInfo)
                                            End If
                                        End With
                                    End If
                                Next
                            End If
                        Else
                            Throw New Exception(String.Format("No fue posible encontrar la tabla de encabezado del book {0}", BookName))
                        End If
                    Else
                        Throw New Exception("Falta configurar directorio de entrada.")
                    End If
                Else
                    Throw New Exception("Debe completar la configuración de la interface.")
                End If
            Catch ex As Exception
                ' Only the message text is carried forward, prefixed with the class and method
                ' name. The original exception is not attached as an inner exception.
                Dim msg As String = String.Format("CLS_DBFContpaqAdminPaq.ImportDocuments: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub
        ''' <summary>
        ''' Returns num_doc from the first configuration row with num_doc &gt; 0, or 0 when no such
        ''' row exists. It throws when the book has no header table.
        ''' </summary>
        Public Function GetDocumentId() As Integer
            Try
                Dim CPTable As String = (New MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}).GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(CPTable) Then
                    Dim query As New Text.StringBuilder
                    ' The T-SQL IF EXISTS / ELSE batch makes the scalar 0 instead of no result
                    ' when no row qualifies, so CInt always receives a value.
                    query.AppendLine(String.Format("if exists(select top 1 num_doc from {0} where num_Doc > 0)", CPTable))
                    query.AppendLine(String.Format("select top 1 num_doc from {0} where num_Doc > 0;", CPTable))
                    query.AppendLine("else")
                    query.AppendLine("select 0;")
                    ' The batch runs against PROCNASA's system connection string, not against this
                    ' object's ConnectionString or SQLConnectionString.
                    Return CInt(PROCNASA.DataAccess.SqlHelper.ExecuteScalar(query.ToString(), PROCNASA.GLOBAL.CONFIG.SystemConnectionString))
                Else
                    Throw New Exception(String.Format("No pude encontrar la tabla de encabezado del book {0}", BookName))
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_DBFContpaqAdminPaq.GetDocumentId: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function
    End Class
End Namespace
