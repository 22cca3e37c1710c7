' Business layer for the gMaestra book. Most of its data methods forward to one CLS_gMaestraDAL
' instance and rewrap failures as a new System.Exception that carries only the message. It adds
' its own logic in a few places: building output file names from a record's columns, saving a
' record together with a matching PDF attachment, and recomputing the month and year from a chosen
' date. A large block of GetOrCreate methods registers reports, an OLAP cube and a dashboard in
' the report library, usually choosing a constant name from the Satellite number and writing only
' when the stored entry's update flag allows it. The remaining code runs a stored-procedure import
' that reports progress through callback events, makes sure two SQL helper functions exist, and
' describes the book's template fields and structure.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data

Namespace Business
''' <summary>
''' Holds one CLS_gMaestraDAL, created with each instance, and exposes it twice: as the private
''' m_gMaestraDAL and through the replaceable gMaestraDAL property. The constructor points both at
''' the same object. Methods written against m_gMaestraDAL, and the ConnectionString property, keep
''' using the original object even after gMaestraDAL is assigned another one. A swapped DAL
''' therefore affects only the methods that call through the property.
''' </summary>
Public Class CLS_gMaestraBAL
    Public Const m_BookDescription As String = ""
    ''' <summary>
    ''' GetBookStructure uses this as the template Version, so changing it changes the version
    ''' recorded for the book template.
    ''' </summary>
    Public Const m_Version As String = "4.4.6.4"
    ''' <summary>
    ''' Used as both the book Name and the template Description in GetBookStructure.
    ''' </summary>
    Public Const m_BookName As String = "gMaestra"
    ''' <summary>
    ''' Created once per instance, before the constructor body runs. The constructor then hands this
    ''' same object to the gMaestraDAL property.
    ''' </summary>
    Dim m_gMaestraDAL As New CLS_gMaestraDAL
    ''' <summary>
    ''' Report names come in pairs. The method that uses a pair takes the _GDT or _GDTA constant
    ''' when Satellite is 0 and the _AUD one otherwise, so both entries can exist side by side in
    ''' the report catalogue.
    ''' </summary>
    Public Const GetGenericPaymentsReportName_GDTA As String = "Zalrevik_GetGenericPayments"
    Public Const GetGenericPaymentsReportName_AUD As String = "AuditaNET_GetGenericPayments"
    ''' <summary>
    ''' Selected by GetOrCreateGetGenericRecibosDuplicados. The description there is built
    ''' separately from a satellite label and is not derived from this text.
    ''' </summary>
    Public Const GetGenericRecibosDuplicadosName_GDT As String = "Zalrevik_RecibosDuplicados"
    Public Const GetGenericRecibosDuplicadosName_AUD As String = "AuditaNET_RecibosDuplicados"
    ''' <summary>
    ''' Selected by GetOrCreateGetGenericGetNominaExcel, whose SQL comes from the DAL's
    ''' GetNominaExcel.
    ''' </summary>
    Public Const GetGenericNomiExcelName_GDT As String = "Zalrevik_NomiExcel"
    Public Const GetGenericNomiExcelName_AUD As String = "AuditaNET_NomiExcel"
    ''' <summary>
    ''' The payment-complement names are chosen from two inputs, Satellite and Origen. Proveedores
    ''' selects the received pair and any other Origen selects the issued pair.
    ''' </summary>
    Public Const GetGenericPagosProveedores_GDT As String = "Zalrevik_ComplementosPagosRecibidos"
    Public Const GetGenericPagosProveedores_AUD As String = "AuditaNET_ComplementosPagosRecibidos"
    Public Const GetGenericPagosClientes_GDT As String = "Zalrevik_ComplementosPagosEmitidos"
    Public Const GetGenericPagosClientes_AUD As String = "AuditaNET_ComplementosPagosEmitidos"
    ''' <summary>
    ''' Used only by GerCreateGenericComprobantes, which assigns a name just for Satellite 0 or 1.
    ''' </summary>
    Public Const GetGenericComprobantes_AUD As String = "AuditaNET_Comprobantes"
    Public Const GetGenericComprobantes_GDT As String = "Zalrevik_Comprobantes"
    ''' <summary>
    ''' GetOrCreateResumenMensualCancelados uses this as the catalogue name. Passed as NombreReporte
    ''' to GetResumenMensualCancelados, it also forms the stored procedure name USP_RPT_ followed by
    ''' this text.
    ''' </summary>
    Public Const ResumenMensualCanceladosReportName As String = "Zalrevik_ResumenMensualCancelados"
    ''' <summary>
    ''' GerCreateGenericReporteFacturasDetallado uses this pair. Its SQL is a literal EXEC rather
    ''' than a DAL-built script.
    ''' </summary>
    Public Const GetGenericReporteFacturasDetallado_AUD As String = "AuditaNET_ReporteFacturasDetallado"
    Public Const GetGenericReporteFacturasDetallado_GDT As String = "Zalrevik_ReporteFacturasDetallado"
    ''' <summary>
    ''' GetOrCreateGetReporteFacturasDetallado uses this pair, with a script built by the DAL from
    ''' maestra, comprobante and detail field mappings.
    ''' </summary>
    Public Const GetFacturasDetallado_GDT As String = "Zalrevik_FacturasDetallado"
    Public Const GetFacturasDetallado_AUD As String = "AuditaNET_FacturasDetallado"
    Public Const GetReporteFacturasResumen_GDT As String = "Zalrevik_FacturasResumen"
    Public Const GetReporteFacturasResumen_AUD As String = "AuditaNET_FacturasResumen"
    ''' <summary>
    ''' The _100 names feed four report builders (client sales, supplier purchases, product
    ''' purchases and product sales). Each asks only for two unrequired dates.
    ''' </summary>
    Public Const GetReporteGetVentasCliente_100_GDT As String = "Zalrevik_GetVentasCliente_100"
    Public Const GetReporteGetVentasCliente_100_AUD As String = "AuditaNET_GetVentasCliente_100"
    Public Const GetReporteGetComprasProveedor_100_GDT As String = "Zalrevik_GetComprasProveedor_100"
    Public Const GetReporteGetComprasProveedor_100_AUD As String = "AuditaNET_GetComprasProveedor_100"
    Public Const GetReporteGetComprasProducto_100_GDT As String = "Zalrevik_GetComprasProducto_100"
    Public Const GetReporteGetComprasProducto_100_AUD As String = "AuditaNET_GetComprasProducto_100"
    Public Const GetReporteGetVentasProducto_100_GDT As String = "Zalrevik_GetVentasProducto_100"
    Public Const GetReporteGetVentasProducto_100_AUD As String = "AuditaNET_GetVentasProducto_100"
    ''' <summary>
    ''' The duplicate-invoice report registered under these names has no questions at all.
    ''' </summary>
    Public Const GetReporteGetFacturasDuplicadas_GDT As String = "Zalrevik_GetFacturasDuplicadas"
    Public Const GetReporteGetFacturasDuplicadas_AUD As String = "AuditaNET_GetFacturasDuplicadas"
    ''' <summary>
    ''' From here on the pairs follow a different naming scheme. The constant whose text carries an
    ''' extra suffix is chosen when Satellite is 0, and the plain one for every other value.
    ''' </summary>
    Public Const GetVentasAnualAuditaNET As String = "GetVentasAnual"
    Public Const GetVentasAnualZalrevik As String = "GetVentasAnual_Zalrevik"
    Public Const GetComprasAnualAuditaNET As String = "GetComprasAnual"
    Public Const GetComprasAnualZalrevik As String = "GetComprasAnual_Zalrevik"
    ''' <summary>
    ''' The 80-20 names are used by report builders that ask for a required date range, with &gt;=
    ''' on the start and &lt;= on the end.
    ''' </summary>
    Public Const GetClientes8020Zalrevik As String = "GetVentasCliente80-20_Zalrevik"
    Public Const GetClientes8020AuditaNET As String = "GetVentasCliente80-20"
    Public Const GetProveedores8020Zalrevik As String = "GetComprasProveedor80-20_Zalrevik"
    Public Const GetProveedores8020AuditaNET As String = "GetComprasProveedor80-20"
    Public Const GetComprasProductos8020Zalrevik As String = "GetComprasProducto80-20_Zalrevik"
    Public Const GetComprasProductos8020AuditaNET As String = "GetComprasProducto80-20"
    ''' <summary>
    ''' Used by GetOrCreateReportIngresosVsEgresosGeneric, whose SQL is a literal EXEC of a
    ''' per-satellite procedure.
    ''' </summary>
    Public Const GetIngresoVsEgresoAnualZalrevik As String = "IngresoVsEgresoAnual_Zalrevik"
    Public Const GetIngresoVsEgresoAnualAuditaNET As String = "IngresoVsEgresoAnual"
    Public Const GetVentasProductos8020Zalrevik As String = "GetVentasProducto80-20_Zalrevik"
    Public Const GetVentasProductos8020AuditaNET As String = "GetVentasProducto80-20"
    Public Const GetProductosAnual2Zalrevik As String = "GetProductosAnual2_Zalrevik"
    Public Const GetProductosAnual2AuditaNET As String = "GetProductosAnual2"
    ''' <summary>
    ''' The RepCube pair names the report that feeds the cube named by the Cube pair below.
    ''' GetCreateClientSupplierCube links the two by storing the report ID as the cube's
    ''' ReportSourceId.
    ''' </summary>
    Public Const GetClientSupplierRepCubeZalrevik As String = "GetResumenClientSuplier_Zalrevik"
    Public Const GetClientSupplierRepCubeAuditaNET As String = "GetResumenClientSuplier"
    Public Const GetClientSupplierCubeZalrevik As String = "ResumenAnualClientSupplier_Zalrevik"
    Public Const GetClientSupplierCubeAuditaNET As String = "ResumenAnualClientSupplier"
    ''' <summary>
    ''' Dashboard name, looked up and saved by GetOrCreateReportDashBoardEmpresasVsSATAnual. It has
    ''' no per-satellite twin.
    ''' </summary>
    Public Const EmpresaVsSATAnual As String = "eDash_EmpresaVsSATAnual"
    ''' <summary>
    ''' Invoice-level variants of the payment-complement names, chosen by
    ''' GetOrCreateGenericFacturasPagosProveedoresClientes from both Satellite and Origen.
    ''' </summary>
    Public Const GetGenericFacturasPagosProveedores_GDT As String = "Zalrevik_Facturas_ComplementosPagosRecibidos"
    Public Const GetGenericFacturasPagosProveedores_AUD As String = "AuditaNET_Facturas_ComplementosPagosRecibidos"
    Public Const GetGenericFacturasPagosClientes_GDT As String = "Zalrevik_Facturas_ComplementosPagosEmitidos"
    Public Const GetGenericFacturasPagosClientes_AUD As String = "AuditaNET_Facturas_ComplementosPagosEmitidos"

    ''' <summary>
    ''' Reads and writes the connection string on m_gMaestraDAL, not on the gMaestraDAL property.
    ''' Once gMaestraDAL has been replaced, setting this no longer reaches the DAL used by the
    ''' property-based methods.
    ''' </summary>
    Public Property ConnectionString As String
        Get
            Return m_gMaestraDAL.ConnectionString
        End Get
        Set(ByVal Value As String)
            m_gMaestraDAL.ConnectionString = Value
        End Set
    End Property

    ''' <summary>
    ''' Backing field for gMaestraDAL. The constructor fills it with m_gMaestraDAL, so it stays
    ''' non-Nothing unless a caller assigns Nothing through the setter.
    ''' </summary>
    Private _gMaestraDAL As CLS_gMaestraDAL
    Public Property gMaestraDAL() As CLS_gMaestraDAL
        Get
            Return Me._gMaestraDAL
        End Get
        Set(ByVal Value As CLS_gMaestraDAL)
            Me._gMaestraDAL = Value
        End Set
    End Property

    ''' <summary>
    ''' Aliasing the two references here lets methods mix m_gMaestraDAL and gMaestraDAL and still
    ''' reach a single DAL, as long as nobody reassigns the property.
    ''' </summary>
    Public Sub New()
        gMaestraDAL = m_gMaestraDAL
    End Sub

    ''' <summary>
    ''' The GetXML overloads differ only in the key: a numeric record ID here, a UUID string in the
    ''' overload further down. Neither has a Try, so DAL exceptions reach the caller with their
    ''' original type.
    ''' </summary>
    Public Function GetXML(ByVal gMaestraID As Integer) As String
        Return gMaestraDAL.GetXML(gMaestraID)
    End Function

    ''' <summary>
    ''' Keyed by UUID like the String overload of GetXML, but routed to the DAL's separate
    ''' GetGenericXML method.
    ''' </summary>
    Public Function GetGenericXML(ByVal gMaestraUUID As String) As String
        Return gMaestraDAL.GetGenericXML(gMaestraUUID)
    End Function

    Public Function GetXML(ByVal UUID As String) As String
        Return gMaestraDAL.GetXML(UUID)
    End Function

    ''' <summary>
    ''' Returns the cancellation acknowledgement text exactly as the DAL provides it. The String
    ''' overload below keys by UUID instead of ID.
    ''' </summary>
    Public Function GetAcuseCancelado(ByVal gMaestraID As Integer) As String
        Return gMaestraDAL.GetAcuseCancelado(gMaestraID)
    End Function

    Public Function GetAcuseCancelado(ByVal UUID As String) As String
        Return gMaestraDAL.GetAcuseCancelado(UUID)
    End Function

    ''' <summary>
    ''' Builds an entity from an already-loaded DataRow. As with the other wrapped calls, a failure
    ''' surfaces as a new System.Exception carrying only the original message. The original
    ''' exception type, inner exception and stack trace are not kept.
    ''' </summary>
    Public Function GetEntityObjects(ByVal Row As DataRow) As CLS_gMaestraInfo
        Try
            Return m_gMaestraDAL.GetEntityObjects(Row)
        Catch ex As System.Exception
            Throw New System.Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same as the overload above, but it passes a CLS_gMaestraInfo.FieldNames value through to the
    ''' DAL and calls through the gMaestraDAL property instead of m_gMaestraDAL.
    ''' </summary>
    Public Function GetEntityObjects(ByVal Row As DataRow, ByVal FieldName As CLS_gMaestraInfo.FieldNames) As CLS_gMaestraInfo
        Try
            Return gMaestraDAL.GetEntityObjects(Row, FieldName)
        Catch ex As System.Exception
            Throw New System.Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Overridable, so a derived business class can change how a single record is loaded by its
    ''' numeric ID.
    ''' </summary>
    Public Overridable Function GetEntityObjects(ByVal Id As Integer) As CLS_gMaestraInfo
        Try
            Return m_gMaestraDAL.GetEntityObjects(Id)
        Catch ex As System.Exception
            Throw New System.Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The Origen string is handed to the DAL unchanged. No default is applied here, so Nothing or
    ''' an empty value reaches the DAL as is.
    ''' </summary>
    Public Function GetEntityObjects(ByVal Origen As String) As List(Of CLS_gMaestraInfo)
        Try
            Return m_gMaestraDAL.GetEntityObjects(Origen)
        Catch ex As System.Exception
            Throw New System.Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' FieldNames overload of the Origen query. It goes through gMaestraDAL, while the plain
    ''' overload above uses m_gMaestraDAL.
    ''' </summary>
    Public Function GetEntityObjects(ByVal Origen As String, ByVal FieldName As CLS_gMaestraInfo.FieldNames) As List(Of CLS_gMaestraInfo)
        Try
            Return gMaestraDAL.GetEntityObjects(Origen, FieldName)
        Catch ex As System.Exception
            Throw New System.Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Date-range query without a field mapping. The FieldNames overload further down uses the same
    ''' two dates but goes through gMaestraDAL.
    ''' </summary>
    Public Function GetEntityObjectsByFechas(ByVal FechaInicial As Date, ByVal FechaFinal As Date) As List(Of CLS_gMaestraInfo)
        Try
            Return m_gMaestraDAL.GetEntityObjectsByFechas(FechaInicial, FechaFinal)
        Catch ex As System.Exception
            Throw New System.Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The default Origen here is a comma list without quotes. The first GetEntityObjectsbyMesAño
    ''' overload and the FieldNames overload of GetDTbyMesAño default to a quoted list instead.
    ''' Callers passing their own Origen should follow the format of the overload they call.
    ''' </summary>
    Public Function GetEntityObjectsByFechas2(ByVal FechaInicial As Date, ByVal FechaFinal As Date, ByVal FieldName As CLS_gMaestraInfo.FieldNames, Optional ByVal Origen As String = "Clientes,Proveedores,Recibos de Nómina") As List(Of CLS_gMaestraInfo)
        Try
            Return m_gMaestraDAL.GetEntityObjectsbyFechas2(FechaInicial, FechaFinal, FieldName, Origen)
        Catch ex As System.Exception
            Throw New System.Exception(ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Takes the same dates as the two-argument overload plus a field mapping.
    ''' </summary>
    Public Function GetEntityObjectsByFechas(ByVal FechaInicial As Date, ByVal FechaFinal As Date, ByVal FieldName As CLS_gMaestraInfo.FieldNames) As List(Of CLS_gMaestraInfo)
        Try
            Return gMaestraDAL.GetEntityObjectsByFechas(FechaInicial, FechaFinal, FieldName)
        Catch ex As System.Exception
            Throw New System.Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Defaults Origen to a single-quoted, comma-separated list of the three origins. IncludeXML is
    ''' passed through for the DAL to decide whether XML content is loaded.
    ''' </summary>
    Public Function GetEntityObjectsbyMesAño(ByVal Mes As String, ByVal Anio As Integer, ByVal IncludeXML As Boolean, Optional ByVal Origen As String = "'Clientes','Proveedores','Recibos de Nómina'") As List(Of CLS_gMaestraInfo)
        Try
            Return m_gMaestraDAL.GetEntityObjectsbyMesAño(Mes, Anio, IncludeXML, Origen)
        Catch ex As System.Exception
            Throw New System.Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Unlike the overload above, this one defaults Origen to the unquoted list and calls through
    ''' gMaestraDAL.
    ''' </summary>
    Public Function GetEntityObjectsbyMesAño(ByVal Mes As String, ByVal Anio As Integer, ByVal IncludeXML As Boolean, ByVal FieldName As CLS_gMaestraInfo.FieldNames, Optional ByVal Origen As String = "Clientes,Proveedores,Recibos de Nómina") As List(Of CLS_gMaestraInfo)
        Try
            Return gMaestraDAL.GetEntityObjectsbyMesAño(Mes, Anio, IncludeXML, FieldName, Origen)
        Catch ex As System.Exception
            Throw New System.Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same arguments as the FieldNames overload of GetEntityObjectsbyMesAño, sent to the DAL's
    ''' query for cancelled records.
    ''' </summary>
    Public Function GetCancelledEntityObjectsbyMesAño(ByVal Mes As String, ByVal Anio As Integer, ByVal IncludeXML As Boolean, ByVal FieldName As CLS_gMaestraInfo.FieldNames, Optional ByVal Origen As String = "Clientes,Proveedores,Recibos de Nómina") As List(Of CLS_gMaestraInfo)
        Try
            Return gMaestraDAL.GetCancelledEntityObjectsbyMesAño(Mes, Anio, IncludeXML, FieldName, Origen)
        Catch ex As System.Exception
            Throw New System.Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The tax queries come in plain and 3_3 variants with identical signatures. The suffix only
    ''' selects a different DAL method, and every variant returns a DataTable rather than entities.
    ''' </summary>
    Public Function GetImpuestosbyMesAño(ByVal Mes As String, ByVal Anio As Integer, Optional ByVal Origen As String = "Clientes,Proveedores,Recibos de Nómina") As DataTable
        Try
            Return gMaestraDAL.GetImpuestosbyMesAño(Mes, Anio, Origen)
        Catch ex As System.Exception
            Throw New System.Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' 3_3 variant of the monthly tax query, with the same unquoted default Origen.
    ''' </summary>
    Public Function GetImpuestosbyMesAño3_3(ByVal Mes As String, ByVal Anio As Integer, Optional ByVal Origen As String = "Clientes,Proveedores,Recibos de Nómina") As DataTable
        Try
            Return gMaestraDAL.GetImpuestosbyMesAño3_3(Mes, Anio, Origen)
        Catch ex As System.Exception
            Throw New System.Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Combined invoice-and-tax table for one month. The column layout comes entirely from the DAL.
    ''' </summary>
    Public Function GetFacturasAndImpuestosbyMesAño(ByVal Mes As String, ByVal Anio As Integer, Optional ByVal Origen As String = "Clientes,Proveedores,Recibos de Nómina") As DataTable
        Try
            Return gMaestraDAL.GetFacturasAndImpuestosbyMesAño(Mes, Anio, Origen)
        Catch ex As System.Exception
            Throw New System.Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' 3_3 variant of the combined invoice-and-tax query.
    ''' </summary>
    Public Function GetFacturasAndImpuestosbyMesAño3_3(ByVal Mes As String, ByVal Anio As Integer, Optional ByVal Origen As String = "Clientes,Proveedores,Recibos de Nómina") As DataTable
        Try
            Return gMaestraDAL.GetFacturasAndImpuestosbyMesAño3_3(Mes, Anio, Origen)
        Catch ex As System.Exception
            Throw New System.Exception(ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' The Sum variants call their own DAL methods. Whatever aggregation they perform happens in
    ''' the DAL, not here.
    ''' </summary>
    Public Function GetImpuestosbyMesAñoSum(ByVal Mes As String, ByVal Anio As Integer, Optional ByVal Origen As String = "Clientes,Proveedores,Recibos de Nómina") As DataTable
        Try
            Return gMaestraDAL.GetImpuestosbyMesAñoSum(Mes, Anio, Origen)
        Catch ex As System.Exception
            Throw New System.Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' 3_3 variant of the summed tax query.
    ''' </summary>
    Public Function GetImpuestosbyMesAñoSum3_3(ByVal Mes As String, ByVal Anio As Integer, Optional ByVal Origen As String = "Clientes,Proveedores,Recibos de Nómina") As DataTable
        Try
            Return gMaestraDAL.GetImpuestosbyMesAñoSum3_3(Mes, Anio, Origen)
        Catch ex As System.Exception
            Throw New System.Exception(ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Summed combined table. It and its 3_3 twin below follow the same wrapping as the other
    ''' monthly queries.
    ''' </summary>
    Public Function GetFacturasAndImpuestosbyMesAñoSum(ByVal Mes As String, ByVal Anio As Integer, Optional ByVal Origen As String = "Clientes,Proveedores,Recibos de Nómina") As DataTable
        Try
            Return gMaestraDAL.GetFacturasAndImpuestosbyMesAñoSum(Mes, Anio, Origen)
        Catch ex As System.Exception
            Throw New System.Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' 3_3 variant of the summed combined table.
    ''' </summary>
    Public Function GetFacturasAndImpuestosbyMesAñoSum3_3(ByVal Mes As String, ByVal Anio As Integer, Optional ByVal Origen As String = "Clientes,Proveedores,Recibos de Nómina") As DataTable
        Try
            Return gMaestraDAL.GetFacturasAndImpuestosbyMesAñoSum3_3(Mes, Anio, Origen)
        Catch ex As System.Exception
            Throw New System.Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' No Try here, so DAL exceptions reach the caller with their original type.
    ''' </summary>
    Public Function GetDTbyMesAño(ByVal Mes As String, ByVal Anio As Integer, ByVal IncludeXML As Boolean) As DataTable
        Return gMaestraDAL.GetDTbyMesAño(Mes, Anio, IncludeXML)
    End Function

    ''' <summary>
    ''' Here the third parameter is IncludeCancelled, while in the first overload the third Boolean
    ''' is IncludeXML. A positional call with True therefore means different things in the two
    ''' overloads.
    ''' </summary>
    Public Function GetDTbyMesAño(ByVal Mes As String, ByVal Anio As Integer, ByVal IncludeCancelled As Boolean, ByVal FieldName As CLS_gMaestraInfo.FieldNames, Optional ByVal Origen As String = "'Clientes','Proveedores','Recibos de Nómina'") As DataTable
        Return gMaestraDAL.GetDTbyMesAño(Mes, Anio, IncludeCancelled, FieldName, Origen)
    End Function

    ''' <summary>
    ''' Connection is ByRef, so the DAL may assign a different SqlConnection back into the caller's
    ''' variable. The Boolean result is whatever the DAL reports.
    ''' </summary>
    Public Function GetDTbyMesAñoCalculado(ByVal Mes As String, ByVal Anio As Integer, ByVal IncludeCancelled As Boolean, ByVal Origen As String, ByVal FieldName As CLS_gMaestraInfo.FieldNames, ByRef Connection As SqlClient.SqlConnection) As Boolean
        Return gMaestraDAL.GetDTbyMesAñoCalculado(Mes, Anio, IncludeCancelled, Origen, FieldName, Connection)
    End Function


    ''' <summary>
    ''' UUIDs travels as one string in whatever separator format the DAL expects. GetNCDtByUUIDs2
    ''' takes a table name instead of the list.
    ''' </summary>
    Public Function GetNCDtByUUIDs(ByVal Anio As Integer, ByVal Mes As Integer, ByVal UUIDs As String, ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldsComprobante As CLS_gComprobanteInfo.FieldNames) As DataTable
        Return gMaestraDAL.GetNCDtByUUIDs(Anio, Mes, UUIDs, FieldsMaestra, FieldsComprobante)
    End Function

    ''' <summary>
    ''' Takes a table name in place of a UUID list and shares the caller's ByRef connection.
    ''' </summary>
    Public Function GetNCDtByUUIDs2(ByVal Anio As Integer, ByVal Mes As Integer, ByVal TableName As String, ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldsComprobante As CLS_gComprobanteInfo.FieldNames, ByRef Connection As SqlClient.SqlConnection) As DataTable
        Return gMaestraDAL.GetNCDtByUUIDs2(Anio, Mes, TableName, FieldsMaestra, FieldsComprobante, Connection)
    End Function

    ''' <summary>
    ''' Uses the same ByRef connection pattern as the other Calculado calls, with no UUID list or
    ''' table name.
    ''' </summary>
    Public Function GetNCDtByUUIDsCalculado(ByVal Anio As Integer, ByVal Mes As Integer, ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldsComprobante As CLS_gComprobanteInfo.FieldNames, ByRef Connection As SqlClient.SqlConnection) As DataTable
        Return gMaestraDAL.GetNCDtByUUIDsCalculado(Anio, Mes, FieldsMaestra, FieldsComprobante, Connection)
    End Function

    ''' <summary>
    ''' The DAL result is converted with CType, so a value that is not a DataTable raises
    ''' InvalidCastException here.
    ''' </summary>
    Public Function GetDtTotalesCalculado(ByRef Connection As SqlClient.SqlConnection) As DataTable
        Return CType(gMaestraDAL.GetDtTotalesCalculado(Connection), DataTable)
    End Function

    ''' <summary>
    ''' Builds an output file name by replacing [COLUMN] tokens in OutputFormat with values from the
    ''' record's row. Example: OutputFormat [SERIE]-[FOLIO] with columns Serie = A and Folio = 123
    ''' gives A-123. An empty format, or any failure while reading the row, returns
    ''' gMaestraInfo.uuid.
    ''' </summary>
    Public Function GetMaestraOutputFileName(ByVal gMaestraInfo As CLS_gMaestraInfo, ByVal OutputFormat As String) As String
        ' Checked before any database access, so a Nothing or empty format costs no query. A
        ' Nothing gMaestraInfo throws here or on the next line, outside the Try.
        If String.IsNullOrEmpty(OutputFormat) Then Return gMaestraInfo.uuid
        Dim m_UUID As String = gMaestraInfo.uuid
        Try
            ' The row is loaded again by ID, so the values come from the database rather than from
            ' the properties of gMaestraInfo.
            Dim gMaestraDT As DataTable = CType(gMaestraDAL.GetDtMaestraById(gMaestraInfo.ID), DataTable)
            Dim sNewValue As String = OutputFormat
            For Each ColumnToCheck As DataColumn In gMaestraDT.Columns
                ' Each token is the column name in brackets, upper-cased before matching.
                ' String.Replace is case-sensitive, so the format must spell tokens in capitals; a
                ' token written as [Folio] stays in the name untouched.
                Dim sLlave As String = String.Format("[{0}]", ColumnToCheck.ColumnName)
                ' Only the first row is read. An empty table throws at this index, and the Catch
                ' then returns the UUID.
                Dim sValue As String = gMaestraDT.Rows(0)(ColumnToCheck.ColumnName).ToString
                Dim dFecha As Date
                ' Any value that parses as a date, even text stored in a non-date column, is
                ' rewritten as year, month and day digits so the name contains no separators.
                If Date.TryParse(sValue, dFecha) Then
                    ' In this format the slash stands for the culture's date separator. Removing
                    ' literal slashes leaves eight digits only where that separator is a slash.
                    sValue = dFecha.ToString("yyyy/MM/dd")
                    sValue = sValue.Replace("/", "")
                End If
                ' A column replaces only its own token, and tokens that name no column stay in the
                ' result as literal text. Values are trimmed, but characters that are invalid in
                ' file names are left in.
                sNewValue = sNewValue.Replace(sLlave.ToString.Trim.ToUpper, sValue.ToString.Trim)
            Next
            m_UUID = sNewValue
        Catch ex As System.Exception
            ' Any failure inside the Try lands here, so a missing row or a DAL error still yields
            ' a usable name.
            m_UUID = gMaestraInfo.uuid
        End Try
        Return m_UUID
    End Function

    ''' <summary>
    ''' Year-only queries take no Origen argument; any origin filtering is left to the DAL.
    ''' </summary>
    Public Function GetEntityObjectsbyAño(ByVal Anio As Integer) As List(Of CLS_gMaestraInfo)
        Return gMaestraDAL.GetEntityObjectsbyAño(Anio)
    End Function

    ''' <summary>
    ''' Same year query with a field mapping, returning entities.
    ''' </summary>
    Public Function GetEntityObjectsbyAño(ByVal Anio As Integer, ByVal FieldName As CLS_gMaestraInfo.FieldNames) As List(Of CLS_gMaestraInfo)
        Return gMaestraDAL.GetEntityObjectsbyAño(Anio, FieldName)
    End Function
    ''' <summary>
    ''' Returns the year's rows as a DataTable instead of entities, with no Try wrapper.
    ''' </summary>
    Public Function GetDTbyAño(ByVal Anio As Integer) As DataTable
        Return gMaestraDAL.GetDTbyAño(Anio)
    End Function

    ''' <summary>
    ''' DataTable version of the year query with a field mapping.
    ''' </summary>
    Public Function GetDTbyAño(ByVal Anio As Integer, ByVal FieldName As CLS_gMaestraInfo.FieldNames) As DataTable
        Return gMaestraDAL.GetDTbyAño(Anio, FieldName)
    End Function

    ''' <summary>
    ''' Calls the DAL's parameterless load and rewraps any error with only its message.
    ''' </summary>
    Public Overridable Function GetEntityObjects() As List(Of CLS_gMaestraInfo)
        Try
            Return m_gMaestraDAL.GetEntityObjects()
        Catch ex As System.Exception
            Throw New System.Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Four GetEntityObjectsByUUID overloads follow, plus a satellite-aware one near the end of the
    ''' reports region. The conn-string and Transaction overloads let the lookup run against another
    ''' database or inside an open transaction.
    ''' </summary>
    Public Function GetEntityObjectsByUUID(ByVal UUID As String) As CLS_gMaestraInfo
        Try
            Return m_gMaestraDAL.GetEntityObjectsByUUID(UUID)
        Catch ex As System.Exception
            Throw New System.Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The conn argument is handed to the DAL as a connection string, letting one lookup target a
    ''' database other than the one in ConnectionString.
    ''' </summary>
    Public Function GetEntityObjectsByUUID(ByVal UUID As String, ByVal conn As String) As CLS_gMaestraInfo
        Try
            Return m_gMaestraDAL.GetEntityObjectsByUUID(UUID, conn)
        Catch ex As System.Exception
            Throw New System.Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' No Try here, so exceptions raised inside the transaction reach the caller unchanged, which
    ''' lets the caller decide whether to roll back.
    ''' </summary>
    Public Function GetEntityObjectsByUUID(ByVal UUID As String, ByVal Transaction As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction) As CLS_gMaestraInfo
        Return m_gMaestraDAL.GetEntityObjectsByUUID(UUID, Transaction)
    End Function

    ''' <summary>
    ''' Field-mapped UUID lookup, called through gMaestraDAL.
    ''' </summary>
    Public Function GetEntityObjectsByUUID(ByVal UUID As String, ByVal FieldName As CLS_gMaestraInfo.FieldNames) As CLS_gMaestraInfo
        Try
            Return gMaestraDAL.GetEntityObjectsByUUID(UUID, FieldName)
        Catch ex As System.Exception
            Throw New System.Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' ExistComprobante relies on this returning a positive ID for a known UUID.
    ''' </summary>
    Public Function GetComprobanteId(ByVal UUID As String) As Integer
        Try
            Return gMaestraDAL.GetComprobanteId(UUID)
        Catch ex As System.Exception
            Throw New System.Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Overridable pass-through for records not yet accounted for, as the DAL method name states.
    ''' It has no Try, so errors keep their type.
    ''' </summary>
    Public Overridable Function GetEntityObjectsNoContablilizadas() As List(Of CLS_gMaestraInfo)
        Return m_gMaestraDAL.GetEntityObjectsNoContablilizadas()
    End Function

    ''' <summary>
    ''' Monthly query returning a DataTable, without a field mapping.
    ''' </summary>
    Public Function GetEntityObjectsbyMesAñoDt(ByVal Mes As String, ByVal Anio As Integer) As DataTable
        Try
            Return m_gMaestraDAL.GetEntityObjectsbyMesAñoDt(Mes, Anio)
        Catch ex As System.Exception
            Throw New System.Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Field-mapped variant of the monthly DataTable query.
    ''' </summary>
    Public Function GetEntityObjectsbyMesAñoDt(ByVal Mes As String, ByVal Anio As Integer, ByVal FieldName As CLS_gMaestraInfo.FieldNames) As DataTable
        Try
            Return gMaestraDAL.GetEntityObjectsbyMesAñoDt(Mes, Anio, FieldName)
        Catch ex As System.Exception
            Throw New System.Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' True only for a positive ID; zero or a negative value from the DAL counts as absent.
    ''' GetComprobanteId has already rewrapped any error, so the message arrives here wrapped twice
    ''' but with the same text.
    ''' </summary>
    Public Overridable Function ExistComprobante(ByVal UUID As String) As Boolean
        Try
            Return (GetComprobanteId(UUID) > 0)
        Catch ex As System.Exception
            Throw New System.Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Updates when gMaestraInfo.ID is positive. Otherwise it inserts, stores the new ID on the
    ''' object, optionally attaches a PDF, and updates again. With a Transaction every DAL call goes
    ''' through it; without one the DAL receives the conn connection string. Returns the existing or
    ''' new ID, or 0 when gMaestraInfo is Nothing.
    ''' </summary>
    Public Overridable Function Save(ByVal gMaestraInfo As CLS_gMaestraInfo, ByVal FullFileNAme As String, ByVal Transaction As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction, ByVal conn As String) As Integer
        Dim m_gMaestraId As Integer
        ' A Nothing entity skips all work, and the method returns 0, the default of m_gMaestraId.
        If Not gMaestraInfo Is Nothing Then
            ' ID > 0 is the only test for an existing record, so a zero or negative ID always
            ' leads to Insert.
            If gMaestraInfo.ID > 0 Then
                If Transaction Is Nothing Then
                    m_gMaestraDAL.Update(gMaestraInfo, conn)
                Else
                    m_gMaestraDAL.Update(gMaestraInfo, Transaction)
                End If
                ' The update path never touches attachments, even when FullFileNAme is given.
                m_gMaestraId = gMaestraInfo.ID
            Else
                Dim NewId As Integer = 0
                If Transaction Is Nothing Then
                    NewId = m_gMaestraDAL.Insert(gMaestraInfo, conn)
                Else
                    NewId = m_gMaestraDAL.Insert(gMaestraInfo, Transaction)
                End If
                ' Written back before the attachment step, so the later Update targets the row
                ' just inserted and the attachment can use the same ID.
                gMaestraInfo.ID = NewId
                ' Inside a transaction the attachment is tried even when NewId is not positive.
                ' Without one, a non-positive NewId skips it. The PDF path is the XML path with
                ' its last "xml" replaced by "pdf", for example factura.xml becomes factura.pdf.
                ' The match is case-sensitive, so a name ending in ".XML" finds no PDF and
                ' nothing is attached.
                If Not String.IsNullOrEmpty(FullFileNAme) AndAlso (NewId > 0 Or Not Transaction Is Nothing) AndAlso IO.File.Exists(ReplaceLastXml(FullFileNAme)) Then
                    ' The attachment is saved through its own business object on the system
                    ' connection string, and the Transaction is not passed to it.
                    Dim PDFAttach As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach()
                    PDFAttach.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                    Dim NewPDFAttach As New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo()
                    NewPDFAttach.AttachDate = Now.Date
                    ' IdSec links the attachment to the new gMaestra ID, and ProgramSec names its
                    ' owner. Inside a transaction, NewId may be zero or negative here and is
                    ' stored as it is.
                    NewPDFAttach.IdSec = NewId
                    NewPDFAttach.ProgramSec = "ZalrevikPDF"
                    ' Only the part after the last backslash becomes the stored name, so a path
                    ' written with forward slashes keeps its folders in the name.
                    NewPDFAttach.FileName = ReplaceLastXml(FullFileNAme.Split("\"c).Last)
                    ' The whole PDF is read into memory. A file removed between the Exists check
                    ' and this read makes Save throw.
                    NewPDFAttach.FileData = IO.File.ReadAllBytes(ReplaceLastXml(FullFileNAme))
                    NewPDFAttach.ContentType = "PDF"
                    Dim NewIdPDF As Integer = PDFAttach.Save(NewPDFAttach)
                    ' IdPDF is set only for a positive attachment ID, so a failed attachment save
                    ' leaves the entity's IdPDF as it was.
                    If NewIdPDF > 0 Then
                        gMaestraInfo.IdPDF = NewIdPDF
                    End If
                End If
                ' This second Update runs after every insert, with or without a PDF, so the stored
                ' row picks up IdPDF and the new ID.
                If Transaction Is Nothing Then
                    m_gMaestraDAL.Update(gMaestraInfo, conn)
                Else
                    m_gMaestraDAL.Update(gMaestraInfo, Transaction)
                End If
                ' The insert path returns NewId even when it is not positive.
                m_gMaestraId = NewId
            End If
        End If
        Return m_gMaestraId
    End Function

    ''' <summary>
    ''' Swaps the last ordinal occurrence of xml for pdf, wherever it appears in the string.
    ''' Example: C:\xmlfiles\f.txt has no later xml, so it becomes C:\pdffiles\f.txt, and text
    ''' without xml comes back unchanged. Value must not be Nothing; both callers test or split it
    ''' first.
    ''' </summary>
    Private Function ReplaceLastXml(ByVal Value As String) As String
        Dim Pos As Integer = Value.LastIndexOf("xml", StringComparison.Ordinal)
        If Pos < 0 Then Return Value
        Return Value.Substring(0, Pos) & "pdf" & Value.Substring(Pos + 3)
    End Function

    ''' <summary>
    ''' Same flow as the overload above, with two differences. Without a Transaction the DAL uses
    ''' its own connection string. The PDF path is also built differently: every .xml becomes .pdf.
    ''' Example: C:\data.xml\f.xml becomes C:\data.pdf\f.pdf here, while the other overload gives
    ''' C:\data.xml\f.pdf.
    ''' </summary>
    Public Overridable Function Save(ByVal gMaestraInfo As CLS_gMaestraInfo, ByVal FullFileNAme As String, ByVal Transaction As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction) As Integer
        Dim m_gMaestraId As Integer
        If Not gMaestraInfo Is Nothing Then
            If gMaestraInfo.ID > 0 Then
                If Transaction Is Nothing Then
                    m_gMaestraDAL.Update(gMaestraInfo)
                Else
                    m_gMaestraDAL.Update(gMaestraInfo, Transaction)
                End If
                m_gMaestraId = gMaestraInfo.ID
            Else
                Dim NewId As Integer = 0
                If Transaction Is Nothing Then
                    NewId = m_gMaestraDAL.Insert(gMaestraInfo)
                Else
                    NewId = m_gMaestraDAL.Insert(gMaestraInfo, Transaction)
                End If
                gMaestraInfo.ID = NewId
                ' The test matches only the lowercase .xml with its dot; ordinal String.Replace
                ' changes every occurrence in the path.
                If Not String.IsNullOrEmpty(FullFileNAme) AndAlso (NewId > 0 Or Not Transaction Is Nothing) AndAlso IO.File.Exists(FullFileNAme.Replace(".xml", ".pdf")) Then
                    Dim PDFAttach As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach()
                    PDFAttach.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
                    Dim NewPDFAttach As New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo()
                    NewPDFAttach.AttachDate = Now.Date
                    NewPDFAttach.IdSec = NewId
                    NewPDFAttach.ProgramSec = "ZalrevikPDF"
                    ' The stored name is the last backslash segment with the same replacement
                    ' applied.
                    NewPDFAttach.FileName = FullFileNAme.Split("\"c).Last.Replace(".xml", ".pdf")
                    NewPDFAttach.FileData = IO.File.ReadAllBytes(FullFileNAme.Replace(".xml", ".pdf"))
                    NewPDFAttach.ContentType = "PDF"
                    Dim NewIdPDF As Integer = PDFAttach.Save(NewPDFAttach)
                    If NewIdPDF > 0 Then
                        gMaestraInfo.IdPDF = NewIdPDF
                    End If
                End If
                ' As in the other overload, the record is updated a second time so that the ID and
                ' IdPDF are stored.
                If Transaction Is Nothing Then
                    m_gMaestraDAL.Update(gMaestraInfo)
                Else
                    m_gMaestraDAL.Update(gMaestraInfo, Transaction)
                End If
                m_gMaestraId = NewId
            End If
        End If
        Return m_gMaestraId
    End Function

    ''' <summary>
    ''' Returns the DAL's Integer result. Errors are rewrapped with the message only.
    ''' </summary>
    Public Overridable Function Delete(ByVal Id As Integer) As Integer
        Try
            Return m_gMaestraDAL.Delete(Id)
        Catch ex As System.Exception
            Throw New System.Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Throw (ex) rethrows the caught object itself, so unlike the other wrappers the caller sees
    ''' the original exception type.
    ''' </summary>
    Public Overridable Sub AltergMaestra()
        Try
            m_gMaestraDAL.AltergMaestra()
        Catch ex As System.Exception
            Throw (ex)
        End Try
    End Sub

    Public Function DownloadXml(ByVal XML As String) As String
        Return m_gMaestraDAL.DownloadXml(XML)
    End Function

    ''' <summary>
    ''' Takes the IDs as strings. The Boolean result comes from the DAL.
    ''' </summary>
    Public Overridable Function DesmarcarPoliza(ByVal Ids As List(Of String)) As Boolean
        Return m_gMaestraDAL.DesmarcarPoliza(Ids)
    End Function

    ''' <summary>
    ''' Recomputes a record's period fields from one of its dates and saves them. TipoFecha equal to
    ''' Fecha de Timbrado (case-sensitive) uses FechaTimbrado and requires a positive ID; any other
    ''' non-empty value uses FechaFacturacion. Returns True after an update, or False for Nothing or
    ''' empty TipoFecha and for a stamped-date request on an unsaved record. Example: a
    ''' FechaTimbrado in month 3 sets Mes to Marzo and Año to that date's year.
    ''' </summary>
    Public Function CambiarTipoFecha(ByVal gMaestraInfo As CLS_gMaestraInfo, ByVal TipoFecha As String) As Boolean
        Try
            If String.Equals(TipoFecha, "Fecha de Timbrado") Then
                If gMaestraInfo.ID > 0 Then
                    ' Convert.ToDateTime turns FechaTimbrado into a Date. A value it cannot
                    ' convert throws, and the error is rewrapped below with the method name.
                    gMaestraInfo.Mes = GetNombreMes(Convert.ToDateTime(gMaestraInfo.FechaTimbrado))
                    gMaestraInfo.Año = Convert.ToDateTime(gMaestraInfo.FechaTimbrado).Year
                    gMaestraDAL.Update(gMaestraInfo)
                    Return True
                End If
            ElseIf Not String.IsNullOrEmpty(TipoFecha) Then
                ' FechaFacturacion is used directly as a Date, with no conversion.
                gMaestraInfo.Mes = GetNombreMes(gMaestraInfo.FechaFacturacion)
                gMaestraInfo.Año = gMaestraInfo.FechaFacturacion.Year
                ' This path has no ID check, so a record with ID 0 is still passed to Update.
                gMaestraDAL.Update(gMaestraInfo)
                Return True
            End If
        Catch ex As Exception
            ' The prefix names the method in the message. The original exception is not attached
            ' as InnerException.
            Throw New Exception(String.Format("gMaestraSAt_BAL.CambiarTipoFecha: {0}", ex.Message))
        End Try
        ' Reached when TipoFecha is Nothing or empty, or when the stamped date was chosen and ID
        ' is not positive. Nothing is saved in either case.
        Return False
    End Function

    ''' <summary>
    ''' Maps Date.Month to the Spanish month name stored in Mes. Month is always 1 to 12, so a case
    ''' always matches and the empty initial value is never returned. FN_GETMONTH_NUMNAME, created
    ''' further down, recognizes these same names after upper-casing them.
    ''' </summary>
    Private Function GetNombreMes(ByVal fecha As Date) As String
        Dim Mes As String = ""
        Select Case fecha.Month
            Case 1
                Mes = "Enero"
            Case 2
                Mes = "Febrero"
            Case 3
                Mes = "Marzo"
            Case 4
                Mes = "Abril"
            Case 5
                Mes = "Mayo"
            Case 6
                Mes = "Junio"
            Case 7
                Mes = "Julio"
            Case 8
                Mes = "Agosto"
            Case 9
                Mes = "Septiembre"
            Case 10
                Mes = "Octubre"
            Case 11
                Mes = "Noviembre"
            Case 12
                Mes = "Diciembre"
        End Select
        Return Mes
    End Function

#Region "Reportes"
    ''' <summary>
    ''' Registers or refreshes the monthly summary report in the report catalogue and returns its
    ''' ID. A stored entry is reused, so its ID and its ActualizarPorChk flag decide what happens. A
    ''' missing entry, or one with a non-positive ID, is replaced by a new CLS_ReportInfo. The five
    ''' questions carry the same parameter names GetResumenMensual sends to its stored procedure.
    ''' </summary>
    Public Overridable Function GetOrCreateResumenMensual() As Integer
        Dim ReportId As Integer = 0

        Dim BooksDAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Dim gGeneralConfigTableName As String = BooksDAL.GetHeaderTableName("gGeneralConfig")
        Dim SQLScript As String = ""
        Dim cRep As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        Dim Report As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        ' The lookup is by name. Changing this string would look up, and possibly save, a
        ' different catalogue entry instead of updating this one.
        Report = cRep.GetReport("Zalrevik_ResumenMensual")
        ' Covers both a failed lookup and a placeholder result with a non-positive Id.
        If Report Is Nothing OrElse Not Report.Id > 0 Then
            Report = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        End If
        ' Name, description, type and SQL are assigned on every call, but they reach the catalogue
        ' only if Save runs below.
        With Report
            .Name = "Zalrevik_ResumenMensual"
            .Description = "Reporte resumen mensual de los comprobantes de Zalrevik."
            .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Native
            .SQLStatement = SQLScript
            Dim Filter1 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            ' @ANIO and @MES are numeric questions compared with =, matching the Integer year and
            ' month GetResumenMensual passes.
            Filter1.FilterName = "@ANIO"
            Filter1.FilterPrompt = "Año"
            Filter1.FieldType = "NUMERO"
            Filter1.CompareOperator = "="
            Dim Filter2 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter2.FilterName = "@MES"
            Filter2.FilterPrompt = "Mes"
            Filter2.FieldType = "NUMERO"
            Filter2.CompareOperator = "="
            Dim Filter3 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            ' @CANCELADOS is numeric. GetResumenMensual sends 1 to show cancelled records and 0
            ' otherwise.
            Filter3.FilterName = "@CANCELADOS"
            Filter3.FilterPrompt = "Cancelados"
            Filter3.FieldType = "NUMERO"
            Filter3.CompareOperator = "="
            Dim Filter4 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            ' @ORIGEN is text. GetResumenMensual fills it with the quoted origin list when the
            ' caller gives none.
            Filter4.FilterName = "@ORIGEN"
            Filter4.FilterPrompt = "Origen"
            Filter4.FieldType = "TEXTO"
            Filter4.CompareOperator = "="
            ' @INICIALES is typed CLAVE here. The annual summary below spells the type Clave, and
            ' the payment summary does too.
            Dim Filter5 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter5.FilterName = "@INICIALES"
            Filter5.FilterPrompt = "Iniciales"
            Filter5.FieldType = "CLAVE"
            Filter5.CompareOperator = "="
            Dim FiltersCollection As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            FiltersCollection.Add(Filter1)
            FiltersCollection.Add(Filter2)
            FiltersCollection.Add(Filter3)
            FiltersCollection.Add(Filter4)
            FiltersCollection.Add(Filter5)
            ' Save runs only when the report's ActualizarPorChk flag is set. This method never
            ' sets the flag, so the stored or default value decides. When the flag is clear
            ' nothing is written, and a new report is not created.
            If .ActualizarPorChk Then
                ReportId = cRep.Save(Report, FiltersCollection)
            End If
            ' A positive Id on the report object takes precedence over Save's return value. Save's
            ' value is kept only when .Id is still not positive, and ReportId stays 0 if Save did
            ' not run.
            If .Id > 0 Then
                ReportId = .Id
            Else
                ReportId = ReportId
            End If
        End With
        Return ReportId
    End Function

    Public Overridable Function GetOrCreateResumenAnual() As Integer
        Dim ReportId As Integer = 0

        Dim BooksDAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Dim gGeneralConfigTableName As String = BooksDAL.GetHeaderTableName("gGeneralConfig")
        Dim SQLScript As String = ""
        Dim cRep As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        Dim Report As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        ' Looked up by its own fixed name, separate from the monthly entry.
        Report = cRep.GetReport("Zalrevik_ResumenAnual")
        If Report Is Nothing OrElse Not Report.Id > 0 Then
            Report = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        End If
        With Report
            .Name = "Zalrevik_ResumenAnual"
            .Description = "Reporte resumen anual de los comprobantes de Zalrevik."
            .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Native
            .SQLStatement = SQLScript
            Dim Filter1 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter1.FilterName = "@ANIO"
            Filter1.FilterPrompt = "Año"
            Filter1.FieldType = "NUMERO"
            Filter1.CompareOperator = "="
            Dim Filter2 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter2.FilterName = "@ORIGEN"
            Filter2.FilterPrompt = "Origen"
            Filter2.FieldType = "TEXTO"
            Filter2.CompareOperator = "="
            Dim Filter3 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter3.FilterName = "@INICIALES"
            Filter3.FilterPrompt = "Iniciales"
            Filter3.FieldType = "Clave"
            Filter3.CompareOperator = "="
            Dim FiltersCollection As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            FiltersCollection.Add(Filter1)
            FiltersCollection.Add(Filter2)
            FiltersCollection.Add(Filter3)
            If .ActualizarPorChk Then
                ReportId = cRep.Save(Report, FiltersCollection)
            End If
            If .Id > 0 Then
                ReportId = .Id
            Else
                ReportId = ReportId
            End If
        End With
        Return ReportId
    End Function

    Public Overridable Function GetOrCreateResumenMensualCancelados() As Integer
        Dim ReportId As Integer = 0

        Dim BooksDAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Dim gGeneralConfigTableName As String = BooksDAL.GetHeaderTableName("gGeneralConfig")
        Dim SQLScript As String = ""
        Dim cRep As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        Dim Report As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        ' Uses the shared constant, so this builder and any caller passing the same constant to
        ' GetResumenMensualCancelados agree on the name.
        Report = cRep.GetReport(ResumenMensualCanceladosReportName)
        If Report Is Nothing OrElse Not Report.Id > 0 Then
            Report = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        End If
        With Report
            .Name = ResumenMensualCanceladosReportName
            .Description = "Reporte resumen mensual de los comprobantes cancelados de Zalrevik."
            .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Native
            .SQLStatement = SQLScript
            Dim Filter1 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter1.FilterName = "@ANIO"
            Filter1.FilterPrompt = "Año"
            Filter1.FieldType = "NUMERO"
            Filter1.CompareOperator = "="
            Dim Filter2 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter2.FilterName = "@MES"
            Filter2.FilterPrompt = "Mes"
            Filter2.FieldType = "NUMERO"
            Filter2.CompareOperator = "="
            Dim Filter3 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter3.FilterName = "@ORIGEN"
            Filter3.FilterPrompt = "Origen"
            Filter3.FieldType = "TEXTO"
            Filter3.CompareOperator = "="
            Dim Filter4 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter4.FilterName = "@INICIALES"
            Filter4.FilterPrompt = "Iniciales"
            Filter4.FieldType = "CLAVE"
            Filter4.CompareOperator = "="
            Dim FiltersCollection As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            FiltersCollection.Add(Filter1)
            FiltersCollection.Add(Filter2)
            FiltersCollection.Add(Filter3)
            FiltersCollection.Add(Filter4)
            If .ActualizarPorChk Then
                ReportId = cRep.Save(Report, FiltersCollection)
            End If
            If .Id > 0 Then
                ReportId = .Id
            Else
                ReportId = ReportId
            End If
        End With
        Return ReportId
    End Function

    Public Function GetResumenAnual(ByVal Anio As Integer, ByVal Origen As String) As DataTable
        Dim Hash As New Hashtable
        Hash.Add("@ANIO", Anio)
        Hash.Add("@ORIGEN", Origen)
        ' The initials come from the global current user, so the same call returns different data
        ' for different users only if the procedure filters by them.
        Hash.Add("@INICIALES", PROCNASA.GLOBAL.gUsuario.Iniciales)
        Return PROCNASA.DataAccess.SqlHelper.GetTableFromStoredProcedure("USP_RPT_Zalrevik_ResumenAnual", Hash, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
    End Function

    ''' <summary>
    ''' Overridable. Nothing or empty Origen becomes the quoted three-origin list before the call,
    ''' so the procedure always receives a value.
    ''' </summary>
    Public Overridable Function GetResumenMensual(ByVal Anio As Integer, ByVal Mes As Integer, ByVal MostrarCancelados As Boolean, ByVal Origen As String) As DataTable
        If String.IsNullOrEmpty(Origen) Then Origen = "'Clientes','Proveedores','Recibos de Nómina'"
        Dim Hash As New Hashtable
        Hash.Add("@ANIO", Anio)
        Hash.Add("@MES", Mes)
        ' IIf evaluates both branches. The parameter receives 1 when cancelled records should be
        ' shown and 0 otherwise.
        Hash.Add("@CANCELADOS", IIf(MostrarCancelados, 1, 0))
        Hash.Add("@ORIGEN", Origen)
        Hash.Add("@INICIALES", PROCNASA.GLOBAL.gUsuario.Iniciales)
        ' The procedure name is fixed here. The catalogue entry from GetOrCreateResumenMensual is
        ' not consulted.
        Return PROCNASA.DataAccess.SqlHelper.GetTableFromStoredProcedure("USP_RPT_Zalrevik_ResumenMensual", Hash, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
    End Function

    ''' <summary>
    ''' NombreReporte completes the procedure name as USP_RPT_ followed by its text, so it must name
    ''' an existing procedure. Passing ResumenMensualCanceladosReportName targets the procedure that
    ''' matches that report's name.
    ''' </summary>
    Public Overridable Function GetResumenMensualCancelados(ByVal Anio As Integer, ByVal Mes As Integer, ByVal Origen As String, ByVal NombreReporte As String) As DataTable
        If String.IsNullOrEmpty(Origen) Then
            Origen = "'Clientes','Proveedores','Recibos de Nómina'"
        End If
        Dim Hash As New Hashtable
        Hash.Add("@ANIO", Anio)
        Hash.Add("@MES", Mes)
        Hash.Add("@ORIGEN", Origen)
        Hash.Add("@INICIALES", PROCNASA.GLOBAL.gUsuario.Iniciales)
        ' Like the other summaries, this runs on the system connection string with the current
        ' user's initials.
        Return PROCNASA.DataAccess.SqlHelper.GetTableFromStoredProcedure(String.Format("USP_RPT_{0}", NombreReporte), Hash, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
    End Function

    Public Function GetOrCreateGetGenericPayments(ByVal Satellite As Integer) As Integer
        Dim ReportId As Integer = 0
        Dim BSrv As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Dim ScrpBld As New System.Text.StringBuilder

        ScrpBld.AppendLine("--Tabla temporal de los pagos genérico, IMPORTANTE: NO CAMBIAR LOS NOMBRES NI LOS TIPOS DE DATOS")
        ' The names and types in CREATE TABLE define the result columns returned every time this
        ' report runs.
        ScrpBld.AppendLine("CREATE TABLE #PAGOS (FechaPagoGenerico DATETIME, UUIDGenerico NVARCHAR(50), SerieGenerico NVARCHAR(50), FolioGenerico NVARCHAR(50), MonedaGenerico NVARCHAR(50), ")
        ScrpBld.AppendLine("                     TipoCambioGenerico DECIMAL, ImporteGenerico DECIMAL, ImportePagadoGenerico DECIMAL, CanceladoGenerico INT, UUIDDoctoRelGenerico NVARCHAR(50),")
        ScrpBld.AppendLine("                     PolizaGenerico NVARCHAR(100), ReferenciaGenerico NVARCHAR(4000), InfoAdicionalGenerico NVARCHAR(MAX))")

        ' ISNULL(@UUIDs,'') = '' treats both NULL and empty as no filter and takes the first
        ' branch.
        ScrpBld.AppendLine("IF (ISNULL(@UUIDs,'')='') BEGIN")

        ScrpBld.AppendLine("     SELECT * FROM #PAGOS ORDER BY FechaPagoGenerico ")

        ScrpBld.AppendLine("END ELSE BEGIN")

        ScrpBld.AppendLine("     SELECT * FROM #PAGOS ORDER BY FechaPagoGenerico ")

        ScrpBld.AppendLine("END")
        ' Dropping the temp table at the end of the script keeps a second run in the same session
        ' from failing at CREATE TABLE #PAGOS.
        ScrpBld.AppendLine("DROP TABLE #PAGOS")
        Dim SqlScript As String = ScrpBld.ToString
        Dim cRep As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        ' Satellite 0 picks the _GDTA name. Every other value, not just 1, picks the _AUD name.
        Dim ReportName As String = If(Satellite = 0, GetGenericPaymentsReportName_GDTA, GetGenericPaymentsReportName_AUD)
        Dim Report As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        Report = cRep.GetReport(ReportName)
        If Report Is Nothing OrElse Not Report.Id > 0 Then
            Report = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        End If
        With Report
            .Name = ReportName
            ' The description names the satellite and ends with the ERP label.
            .Description = String.Format("Pagos Genéricos {0} (ERP)", If(Satellite = 0, "Zalrevik", "AuditaNET"))
            .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Native
            .SQLStatement = SqlScript
            Dim Filter1 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter1.FilterName = "@UUIDs"
            Filter1.FilterPrompt = "UUIDs"
            Filter1.FieldType = "TEXTO"
            Filter1.CompareOperator = "="
            ' Obligatorio is False, so the report can run without UUIDs.
            Filter1.Obligatorio = False

            Dim FiltersCollection As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            FiltersCollection.Add(Filter1)
            ' The flag is cleared before Save, so the object handed to Save has ActualizarPorChk
            ' off. Later calls find the entry and skip saving unless something sets the flag
            ' again.
            If .ActualizarPorChk Then
                .ActualizarPorChk = False
                ReportId = cRep.Save(Report, FiltersCollection)
            End If
            ' Without an If Else here, a new report that Save did not run for returns 0.
            If .Id > 0 Then
                ReportId = .Id
            End If
        End With
        Return ReportId
    End Function
    Public Function GetOrCreateGetGenericRecibosDuplicados(ByVal Satellite As Integer, ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldsComprobante As CLS_gComprobanteInfo.FieldNames, ByVal FieldsRecibo As CLS_ReciboInfo.FieldNames) As Integer
        Dim ReportId As Integer = 0
        Dim BSrv As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA

        ' The DAL builds the duplicate-receipt script from the maestra, comprobante and receipt
        ' field mappings before the catalogue is checked.
        Dim Sql As String = gMaestraDAL.GetRecibosDuplicados(Satellite, FieldsMaestra, FieldsComprobante, FieldsRecibo)


        Dim cRep As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        ' Satellite 0 takes the _GDT name and any other value the _AUD name.
        Dim ReportName As String = If(Satellite = 0, GetGenericRecibosDuplicadosName_GDT, GetGenericRecibosDuplicadosName_AUD)
        Dim Report As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        Report = cRep.GetReport(ReportName)
        If Report Is Nothing OrElse Not Report.Id > 0 Then
            Report = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        End If
        With Report
            .Name = ReportName
            .Description = String.Format("RecibosDuplicados {0}", If(Satellite = 0, "Zalrevik", "AuditaNET"))
            .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Native
            .SQLStatement = Sql
            Dim Filter1 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter1.FilterName = "@FHAINI"
            Filter1.FilterPrompt = "Fecha Inicial"
            Filter1.FieldType = "FECHA"
            Filter1.CompareOperator = ">="
            Filter1.Obligatorio = True

            Dim Filters As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            Dim Filter2 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter2.FilterName = "@FHAFIN"
            Filter2.FilterPrompt = "Fecha Final"
            Filter2.FieldType = "FECHA"
            Filter2.CompareOperator = "<="
            Filter2.Obligatorio = True

            Dim FiltersCollection As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            FiltersCollection.Add(Filter1)
            FiltersCollection.Add(Filter2)
            ' The flag is tested but not changed here, so the report object keeps whatever value
            ' it already had.
            If .ActualizarPorChk Then
                ReportId = cRep.Save(Report, FiltersCollection)
            End If
            If .Id > 0 Then
                ReportId = .Id
            End If
        End With
        Return ReportId
    End Function

    Public Function GetOrCreateGetGenericGetNominaExcel(ByVal Satellite As Integer, ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldsComprobante As CLS_gComprobanteInfo.FieldNames, ByVal FieldsRecibo As CLS_ReciboInfo.FieldNames) As Integer
        Dim ReportId As Integer = 0
        Dim BSrv As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA

        ' The payroll script comes from the DAL's GetNominaExcel with the same three field
        ' mappings as the duplicate-receipt report.
        Dim Sql As String = gMaestraDAL.GetNominaExcel(Satellite, FieldsMaestra, FieldsComprobante, FieldsRecibo)

        Dim cRep As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        Dim ReportName As String = If(Satellite = 0, GetGenericNomiExcelName_GDT, GetGenericNomiExcelName_AUD)
        Dim Report As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        Report = cRep.GetReport(ReportName)
        If Report Is Nothing OrElse Not Report.Id > 0 Then
            Report = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        End If
        With Report
            .Name = ReportName
            .Description = String.Format("Nomina Excel {0}", If(Satellite = 0, "Zalrevik", "AuditaNET"))
            .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Native
            .SQLStatement = Sql
            Dim Filter1 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter1.FilterName = "@FECHA_I"
            Filter1.FilterPrompt = "Fecha Inicial"
            Filter1.FieldType = "FECHA"
            Filter1.CompareOperator = "="
            Filter1.Obligatorio = True

            Dim Filters As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            Dim Filter2 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter2.FilterName = "@FECHA_F"
            Filter2.FilterPrompt = "Fecha Final"
            Filter2.FieldType = "FECHA"
            Filter2.CompareOperator = "="
            Filter2.Obligatorio = True

            Dim FiltersCollection As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            FiltersCollection.Add(Filter1)
            FiltersCollection.Add(Filter2)
            If .ActualizarPorChk Then
                ReportId = cRep.Save(Report, FiltersCollection)
            End If
            If .Id > 0 Then
                ReportId = .Id
            End If
        End With
        Return ReportId
    End Function

    ''' <summary>
    ''' Picks one of four report names from Satellite (0 or 1) and Origen (Proveedores or anything
    ''' else), then stores the DAL-built payment-complement SQL with four required questions.
    ''' ActualizarPorChk is forced on and then cleared before Save, so every call writes the report.
    ''' No return type is declared, so the Integer ID is returned as Object.
    ''' </summary>
    Public Function GetOrCreateGenericPagosProveedoresClientes(ByVal Satellite As Integer, ByVal Origen As String, ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldsPagosPago As CLS_Pago.FieldNames, ByVal FieldsDocumenRel As CLS_DoctoRelacionado.FieldNames)
        Dim ReportId As Integer = 0
        Dim BSrv As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA

        ' The DAL builds the script from Satellite, Origen and the maestra, payment and
        ' related-document mappings, so one builder serves both directions of payment.
        Dim Sql As String = gMaestraDAL.GetPagosProveedoresClientes(Satellite, Origen, FieldsMaestra, FieldsPagosPago, FieldsDocumenRel)

        Dim cRep As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        Dim ReportName As String = String.Empty
        ' Satellite values other than 0 and 1 leave ReportName as String.Empty, and the lookup and
        ' save then run with that empty name.
        If Satellite = 0 Then
            ' The comparison is exact and case-sensitive; proveedores in lower case selects the
            ' Clientes name.
            If Origen = "Proveedores" Then
                ReportName = GetGenericPagosProveedores_GDT
            Else
                ReportName = GetGenericPagosClientes_GDT
            End If
        End If
        If Satellite = 1 Then
            If Origen = "Proveedores" Then
                ReportName = GetGenericPagosProveedores_AUD
            Else
                ReportName = GetGenericPagosClientes_AUD
            End If
        End If

        Dim Report As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        Report = cRep.GetReport(ReportName)
        If Report Is Nothing OrElse Not Report.Id > 0 Then
            Report = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        End If
        With Report
            .Name = ReportName
            ' The description has three parts joined by spaces: the complement kind chosen by
            ' Origen, SAT only when Satellite is 1, and the satellite label. For Satellite 0 the
            ' empty middle part leaves two spaces together.
            .Description = String.Format("{0} {1} {2}", If(Origen = "Proveedores", "Complementos de Pagos Recibidos", "Complementos de Pagos Emitidos"), If(Satellite = 1, "SAT", ""), If(Satellite = 0, "Zalrevik", "AuditaNET"))
            .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Native
            .SQLStatement = Sql
            ' Setting the flag here is what makes the Save below run on every call, whatever the
            ' stored value was.
            .ActualizarPorChk = True

            Dim Filters As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            Dim Filter1 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter1.FilterName = "@AN_ACT"
            Filter1.FilterPrompt = "Año"
            Filter1.FieldType = "NUMERO"
            Filter1.CompareOperator = "="
            ' The year and month questions take HelpId values from the library's default Country
            ' and State GetOrCreateHelp calls, which run each time this method runs.
            Filter1.HelpId = CoreFoundation.eBook.BusinessLayer.DefaultBooks.Country.GetOrCreateHelp
            Filter1.Obligatorio = True
            Filters.Add(Filter1)

            Dim Filter2 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter2.FilterName = "@MES"
            Filter2.FilterPrompt = "Mes"
            Filter2.FieldType = "NUMERO"
            Filter2.CompareOperator = "="
            Filter2.HelpId = CoreFoundation.eBook.BusinessLayer.DefaultBooks.State.GetOrCreateHelp
            Filter2.Obligatorio = True
            Filters.Add(Filter2)

            Dim Filter3 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter3.FilterName = "@PORFECHAPAGO"
            Filter3.FilterPrompt = "Por fecha de pago (S,N)"
            Filter3.FieldType = "TEXTO"
            Filter3.CompareOperator = "="
            Filter3.Obligatorio = True
            ' @PORFECHAPAGO and @VERCANCELADOS take S or N as text, defaulting to N and S
            ' respectively.
            Filter3.DefaultValue = "N"
            Filters.Add(Filter3)

            Dim Filter4 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter4.FilterName = "@VERCANCELADOS"
            Filter4.FilterPrompt = "Incluir cancelados (S,N)"
            Filter4.FieldType = "TEXTO"
            Filter4.CompareOperator = "="
            Filter4.Obligatorio = True
            Filter4.DefaultValue = "S"
            Filters.Add(Filter4)
            If .ActualizarPorChk Then
                .ActualizarPorChk = False
                ' Save receives the list named Filters, which is the one the four questions were
                ' added to.
                ReportId = cRep.Save(Report, Filters)
            End If
            If .Id > 0 Then
                ReportId = .Id
            End If
        End With
        Return ReportId
    End Function

    ''' <summary>
    ''' Passes a book name and a type string straight to the DAL's schema query.
    ''' </summary>
    Public Function GetTableSchemaG(ByVal Book As String, ByVal tipo As String) As DataTable
        Return m_gMaestraDAL.GetTableSchemaG(Book, tipo)
    End Function

    '*************************************************REPORTES***********************************************************************

    Public Function GetOrCreateResumenAnualPagosG()
        ' Registers the annual payments summary report with four required questions, including
        ' @FECHAPAGO as text. The function has no declared return type, so ReportId is returned as
        ' Object. Saving depends on the stored ActualizarPorChk flag, as in the other summaries.
        Dim ReportId As Integer = 0
        Dim SQLScript As String = ""
        Dim cRep As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        Dim Report As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        ' Looked up by a fixed name that has no constant and no per-satellite twin.
        Report = cRep.GetReport("Zalrevik_ResumenAnualPagos")
        If Report Is Nothing OrElse Not Report.Id > 0 Then
            Report = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        End If
        With Report
            .Name = "Zalrevik_ResumenAnualPagos"
            .Description = "Reporte resumen anual de los comprobantes de Pago de Zalrevik."
            .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Native
            .SQLStatement = SQLScript
            Dim Filter1 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter1.FilterName = "@ANIO"
            Filter1.FilterPrompt = "Año"
            Filter1.FieldType = "NUMERO"
            Filter1.CompareOperator = "="
            Filter1.Obligatorio = True
            Dim Filter2 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter2.FilterName = "@ORIGEN"
            Filter2.FilterPrompt = "Origen"
            Filter2.FieldType = "TEXTO"
            Filter2.CompareOperator = "="
            Filter2.Obligatorio = True
            Dim Filter5 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter5.FilterName = "@INICIALES"
            Filter5.FilterPrompt = "Iniciales"
            Filter5.FieldType = "Clave"
            Filter5.CompareOperator = "="
            Filter5.Obligatorio = True

            Dim Filter6 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            ' @FECHAPAGO is typed TEXTO, so the payment-date choice reaches the report as text
            ' rather than as a date.
            Filter6.FilterName = "@FECHAPAGO"
            Filter6.FilterPrompt = "FechaPago"
            Filter6.FieldType = "TEXTO"
            Filter6.CompareOperator = "="
            Filter6.Obligatorio = True

            Dim FiltersCollection As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            FiltersCollection.Add(Filter1)
            FiltersCollection.Add(Filter2)
            FiltersCollection.Add(Filter5)
            FiltersCollection.Add(Filter6)
            ' The flag is neither set nor cleared here; a stored value of False means nothing is
            ' saved.
            If .ActualizarPorChk Then
                ReportId = cRep.Save(Report, FiltersCollection)
            End If
            If .Id > 0 Then
                ReportId = .Id
            Else
                ReportId = ReportId
            End If
        End With
        Return ReportId
    End Function
    ''' <summary>
    ''' Stores the DAL's comprobantes script under the satellite's name with four required
    ''' questions. ActualizarPorChk is set to True and left on, so every call saves and the object
    ''' passed to Save still has the flag set. No return type is declared, so the result is an
    ''' Object.
    ''' </summary>
    Public Function GerCreateGenericComprobantes(ByVal Satellite As Integer, ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldsComprobante As CLS_gComprobanteInfo.FieldNames)
        Dim ReportId As Integer = 0
        Dim BSrv As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        ' The script is built before the name is chosen, so the DAL call runs even for Satellite
        ' values that get no name.
        Dim Sql As String = gMaestraDAL.GetGenericScriptComprobantes(Satellite, FieldsMaestra, FieldsComprobante)
        Dim cRep As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        Dim ReportName As String = String.Empty
        ' Only 0 and 1 pick a name. Other values keep String.Empty, while the description below
        ' still shows the satellite-1 label.
        If Satellite = 0 Then
            ReportName = GetGenericComprobantes_GDT
        End If
        If Satellite = 1 Then
            ReportName = GetGenericComprobantes_AUD
        End If
        Dim Report As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        Report = cRep.GetReport(ReportName)
        If Report Is Nothing OrElse Not Report.Id > 0 Then
            Report = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        End If
        With Report
            .Name = ReportName
            .Description = String.Format("{0} {1}", "Reportes Comprobantes ", If(Satellite = 0, "Zalrevik", "AuditaNET"))
            .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Native
            .SQLStatement = Sql
            .ActualizarPorChk = True

            Dim ReportQuestion As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            Dim ReportQuestion1 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            ReportQuestion1.FilterName = "@FHAINI"
            ReportQuestion1.FilterPrompt = "Fecha Inicio"
            ReportQuestion1.FieldType = "FECHA"
            ReportQuestion1.CompareOperator = "="
            ReportQuestion1.Obligatorio = True
            ReportQuestion.Add(ReportQuestion1)

            Dim ReportQuestion2 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            ReportQuestion2.FilterName = "@FHAFIN"
            ReportQuestion2.FilterPrompt = "Fecha Fin"
            ReportQuestion2.FieldType = "FECHA"
            ReportQuestion2.CompareOperator = "="
            ReportQuestion2.Obligatorio = True
            ReportQuestion.Add(ReportQuestion2)

            Dim ReportQuestion3 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            ReportQuestion3.FilterName = "@ORIGEN"
            ReportQuestion3.FilterPrompt = "Tipos de Origen"
            ReportQuestion3.FieldType = "TEXTO"
            ReportQuestion3.CompareOperator = "="
            ReportQuestion3.Obligatorio = True
            ReportQuestion.Add(ReportQuestion3)

            Dim ReportQuestion4 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            ReportQuestion4.FilterName = "@SELLOS"
            ReportQuestion4.FilterPrompt = "Mostrar Sellos (S / N)"
            ReportQuestion4.FieldType = "TEXTO"
            ReportQuestion4.CompareOperator = "="
            ' @SELLOS is an S or N switch that defaults to N.
            ReportQuestion4.DefaultValue = "N"
            ReportQuestion4.Obligatorio = True
            ReportQuestion.Add(ReportQuestion4)


            If .ActualizarPorChk Then
                ' Saved with the list named ReportQuestion, which holds all four questions.
                ReportId = cRep.Save(Report, ReportQuestion)
            End If
            If .Id > 0 Then
                ReportId = .Id
            End If
        End With
        Return ReportId
    End Function

    ''' <summary>
    ''' Overridable pass-through; the Boolean result is the DAL's.
    ''' </summary>
    Public Overridable Function ActualizarFechaCambioEstatus(ByVal gMaestraInfo As CLS_gMaestraInfo) As Boolean
        Return gMaestraDAL.ActualizarFechaCambioEstatus(gMaestraInfo)
    End Function

    ''' <summary>
    ''' Passes the record and field mapping straight through, with no local check of the record's
    ''' state.
    ''' </summary>
    Public Overridable Function CancelOnSatellite(ByVal MaestraInfo As CLS_gMaestraInfo, ByVal FieldName As CLS_gMaestraInfo.FieldNames) As Boolean
        Return gMaestraDAL.CancelOnSatellite(MaestraInfo, FieldName)
    End Function

    ''' <summary>
    ''' Each Create call below has a Build companion that returns a query string from the DAL
    ''' instead of a Boolean. All of them use m_gMaestraDAL.
    ''' </summary>
    Public Overridable Function CreateAnioMesOrigenIndex() As Boolean
        Return m_gMaestraDAL.CreateAnioMesOrigenIndex()
    End Function
    Public Overridable Function BuidQueryAnioMesOrigenIndex() As String
        Return m_gMaestraDAL.BuidQueryAnioMesOrigenIndex()
    End Function
    ''' <summary>
    ''' Index helpers for the annual summary, following the same Create and Build pairing.
    ''' </summary>
    Public Overridable Function CreateResumenAnualIndex() As Boolean
        Return m_gMaestraDAL.CreateResumenAnualIndex()
    End Function
    Public Overridable Function BuildQueryResumenAnualIndex() As String
        Return m_gMaestraDAL.BuildQueryResumenAnualIndex()
    End Function
    ''' <summary>
    ''' Index helpers for imported records.
    ''' </summary>
    Public Overridable Function CreateComprobantesImportadosIndex() As Boolean
        Return m_gMaestraDAL.CreateComprobantesImportadosIndex()
    End Function
    Public Overridable Function BuildQueryComprobantesImportadosIndex() As String
        Return m_gMaestraDAL.BuildQueryComprobantesImportadosIndex()
    End Function
    ''' <summary>
    ''' Index helpers for records with payments.
    ''' </summary>
    Public Overridable Function CreateComprobantesConPagoIndex() As Boolean
        Return m_gMaestraDAL.CreateComprobantesConPagoIndex()
    End Function
    Public Overridable Function BuildQueryComprobantesConPagoIndex() As String
        Return m_gMaestraDAL.BuildQueryComprobantesConPagoIndex()
    End Function

    Public Function GerCreateGenericReporteFacturasDetallado(ByVal Satellite As Integer)
        Dim ReportId As Integer = 0
        Dim BSrv As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        ' Satellite 0 selects the first procedure and any other value the second, even though a
        ' report name is set only for 0 and 1.
        Dim Sql As String = If(Satellite = 0, "EXEC SP_RPT_Zalrevik_Comprobantes @FECHA_I,@FECHA_F ,@ORIGEN", "EXEC SP_RPT_AuditaNET_Comprobantes @FECHA_I,@FECHA_F ,@ORIGEN")
        Dim cRep As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        Dim ReportName As String = String.Empty
        If Satellite = 0 Then
            ReportName = GetGenericReporteFacturasDetallado_GDT
        End If
        If Satellite = 1 Then
            ReportName = GetGenericReporteFacturasDetallado_AUD
        End If
        Dim Report As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        Report = cRep.GetReport(ReportName)
        If Report Is Nothing OrElse Not Report.Id > 0 Then
            Report = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        End If
        With Report
            .Name = ReportName
            .Description = String.Format("{0} {1}", "Reportes Comprobantes ", If(Satellite = 0, "Zalrevik", "AuditaNET"))
            .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Native
            .SQLStatement = Sql
            ' Forced on and never cleared, so every call saves the report.
            .ActualizarPorChk = True

            Dim ReportQuestion As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            Dim ReportQuestion1 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            ReportQuestion1.FilterName = "@FECHA_I"
            ReportQuestion1.FilterPrompt = "Fecha Inicial"
            ReportQuestion1.FieldType = "FECHA"
            ' The two dates carry no Obligatorio setting, so whether they are required is left to
            ' the question's default.
            ReportQuestion1.CompareOperator = "Igual a"
            ReportQuestion.Add(ReportQuestion1)

            Dim ReportQuestion2 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            ReportQuestion2.FilterName = "@FECHA_F"
            ReportQuestion2.FilterPrompt = "Fecha Final"
            ReportQuestion2.FieldType = "FECHA"
            ReportQuestion2.CompareOperator = "Igual a"
            ReportQuestion.Add(ReportQuestion2)

            Dim ReportQuestion3 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            ReportQuestion3.FilterName = "@ORIGEN"
            ReportQuestion3.FilterPrompt = "Tipos de Origen"
            ReportQuestion3.FieldType = "TEXTO"
            ReportQuestion3.CompareOperator = "Igual a"
            ReportQuestion3.DefaultValue = "Proveedores"
            ReportQuestion3.Obligatorio = True
            ReportQuestion.Add(ReportQuestion3)


            If .ActualizarPorChk Then
                ReportId = cRep.Save(Report, ReportQuestion)
            End If
            If .Id > 0 Then
                ReportId = .Id
            End If
        End With
        Return ReportId
    End Function

    Public Function GetOrCreateGetReporteFacturasDetallado(ByVal Satellite As Integer, ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldsComprobante As CLS_gComprobanteInfo.FieldNames, ByVal FieldsComprobanteDet As CLS_gComprobanteDetalleInfo.FieldNames) As Integer
        Dim ReportId As Integer = 0
        Dim BooksDAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Dim oOrigen As New CLS_gOrigen
        ' GetOrCreateHelp is called on every run, whether or not the report is saved, so the help
        ' entry can be created as a side effect.
        Dim HelpIdOrigen As Integer = oOrigen.GetOrCreateHelp

        Dim SQLScript As String = gMaestraDAL.GetFacturasDetallado(Satellite, FieldsMaestra, FieldsComprobante, FieldsComprobanteDet)

        Dim cRep As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        ' Satellite 0 picks the _GDT name and any other value the _AUD name.
        Dim ReportName As String = If(Satellite = 0, GetFacturasDetallado_GDT, GetFacturasDetallado_AUD)
        Dim Report As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        Report = cRep.GetReport(ReportName)
        If Report Is Nothing OrElse Not Report.Id > 0 Then
            Report = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        End If
        With Report
            .Name = ReportName
            .Description = String.Format("Reporte FacturasDetallado {0}", If(Satellite = 0, "Zalrevik", "AuditaNET"))
            .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Native
            .SQLStatement = SQLScript
            Dim Filters As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            Dim Filter1 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter1.FilterName = "@FECHA_I"
            Filter1.FilterPrompt = "Fecha Inicial"
            Filter1.FieldType = "FECHA"
            Filter1.CompareOperator = "="
            Filters.Add(Filter1)

            Dim Filter2 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter2.FilterName = "@FECHA_F"
            Filter2.FilterPrompt = "Fecha Final"
            Filter2.FieldType = "FECHA"
            Filter2.CompareOperator = "="
            Filters.Add(Filter2)

            Dim Filter3 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter3.FilterName = "@ORIGEN"
            Filter3.FilterPrompt = "Origen"
            Filter3.FieldType = "TEXTO"
            Filter3.CompareOperator = "="
            Filter3.DefaultValue = "Proveedores"
            ' Links @ORIGEN to the origin help list, and Proveedores is its default value.
            Filter3.HelpId = HelpIdOrigen
            Filter3.Obligatorio = True

            Filters.Add(Filter3)

            If .ActualizarPorChk Then
                ReportId = cRep.Save(Report, Filters)
            End If
            If .Id > 0 Then
                ReportId = .Id
            End If
        End With
        Return ReportId
    End Function

    ''' <summary>
    ''' Summary counterpart of the detailed invoice report. It has the same three questions and help
    ''' list, and its script comes from GetReporteFacturasResumen without a detail mapping.
    ''' </summary>
    Public Function GetOrCreateGetReporteFacturasResumen(ByVal Satellite As Integer, ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldsComprobante As CLS_gComprobanteInfo.FieldNames) As Integer
        Dim ReportId As Integer = 0
        Dim BooksDAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Dim oOrigen As New CLS_gOrigen
        Dim HelpIdOrigen As Integer = oOrigen.GetOrCreateHelp

        ' Only the maestra and comprobante mappings reach the DAL here.
        Dim SQLScript As String = gMaestraDAL.GetReporteFacturasResumen(Satellite, FieldsMaestra, FieldsComprobante)

        Dim cRep As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        Dim ReportName As String = If(Satellite = 0, GetReporteFacturasResumen_GDT, GetReporteFacturasResumen_AUD)
        Dim Report As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        Report = cRep.GetReport(ReportName)
        If Report Is Nothing OrElse Not Report.Id > 0 Then
            Report = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        End If
        With Report
            .Name = ReportName
            .Description = String.Format("Reporte Resumen de Facturas {0}", If(Satellite = 0, "Zalrevik", "AuditaNET"))
            .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Native
            .SQLStatement = SQLScript
            Dim Filters As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            Dim Filter1 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter1.FilterName = "@FECHA_I"
            Filter1.FilterPrompt = "Fecha Inicial"
            Filter1.FieldType = "FECHA"
            Filter1.CompareOperator = "="
            Filters.Add(Filter1)

            Dim Filter2 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter2.FilterName = "@FECHA_F"
            Filter2.FilterPrompt = "Fecha Final"
            Filter2.FieldType = "FECHA"
            Filter2.CompareOperator = "="
            Filters.Add(Filter2)

            Dim Filter3 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter3.FilterName = "@ORIGEN"
            Filter3.FilterPrompt = "Origen"
            Filter3.FieldType = "TEXTO"
            Filter3.CompareOperator = "="
            Filter3.DefaultValue = "Proveedores"
            Filter3.HelpId = HelpIdOrigen
            Filter3.Obligatorio = True

            Filters.Add(Filter3)
            If .ActualizarPorChk Then
                ReportId = cRep.Save(Report, Filters)
            End If
            If .Id > 0 Then
                ReportId = .Id
            End If
        End With
        Return ReportId
    End Function
    Public Function GetOrCreateGetReporteGetVentasCliente_100(ByVal Satellite As Integer, ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldsComprobante As CLS_gComprobanteInfo.FieldNames) As Integer
        Dim ReportId As Integer = 0
        Dim BooksDAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Dim SQLScript As String = gMaestraDAL.GetReporteGetVentasCliente_100(Satellite, FieldsMaestra, FieldsComprobante)

        Dim cRep As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL

        Dim ReportName As String = If(Satellite = 0, GetReporteGetVentasCliente_100_GDT, GetReporteGetVentasCliente_100_AUD)
        Dim Report As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        Report = cRep.GetReport(ReportName)
        If Report Is Nothing OrElse Not Report.Id > 0 Then
            Report = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        End If
        With Report
            .Name = ReportName
            ' The description names the report and appends the satellite label.
            .Description = String.Format("Ventas x clientes totales - total de clientes {0}", If(Satellite = 0, "Zalrevik", "AuditaNET"))
            .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Native
            .SQLStatement = SQLScript

            Dim Filters As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            Dim Filter1 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter1.FilterName = "@FECHAINICIAL"
            Filter1.FilterPrompt = "Fecha Inicial"
            Filter1.FieldType = "FECHA"
            Filter1.CompareOperator = "="
            Filters.Add(Filter1)

            Dim Filter2 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter2.FilterName = "@FECHAFINAL"
            Filter2.FilterPrompt = "Fecha Final"
            Filter2.FieldType = "FECHA"
            Filter2.CompareOperator = "="
            Filters.Add(Filter2)

            If .ActualizarPorChk Then
                ReportId = cRep.Save(Report, Filters)
            End If
            If .Id > 0 Then
                ReportId = .Id
            End If
        End With
        Return ReportId
    End Function
    ''' <summary>
    ''' Same shape as the client sales report, but it never assigns Description. An existing report
    ''' keeps its stored description, and a new one gets whatever CLS_ReportInfo provides.
    ''' </summary>
    Public Function GetOrCreateGetReporteGetComprasProveedor_100(ByVal Satellite As Integer, ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldsComprobante As CLS_gComprobanteInfo.FieldNames) As Integer
        Dim ReportId As Integer = 0
        Dim BooksDAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Dim SQLScript As String = gMaestraDAL.GetReporteGetComprasProveedor_100(Satellite, FieldsMaestra, FieldsComprobante)

        Dim cRep As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        Dim ReportName As String = If(Satellite = 0, GetReporteGetComprasProveedor_100_GDT, GetReporteGetComprasProveedor_100_AUD)
        Dim Report As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        Report = cRep.GetReport(ReportName)
        If Report Is Nothing OrElse Not Report.Id > 0 Then
            Report = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        End If
        With Report
            .Name = ReportName
            .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Native
            .SQLStatement = SQLScript

            Dim Filters As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            Dim Filter1 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter1.FilterName = "@FECHAINICIAL"
            Filter1.FilterPrompt = "Fecha Inicial"
            Filter1.FieldType = "FECHA"
            Filter1.CompareOperator = "="
            Filters.Add(Filter1)

            Dim Filter2 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter2.FilterName = "@FECHAFINAL"
            Filter2.FilterPrompt = "Fecha Final"
            Filter2.FieldType = "FECHA"
            Filter2.CompareOperator = "="
            Filters.Add(Filter2)

            If .ActualizarPorChk Then
                ReportId = cRep.Save(Report, Filters)
            End If
            If .Id > 0 Then
                ReportId = .Id
            End If
        End With
        Return ReportId
    End Function

    ''' <summary>
    ''' Purchases by product. It adds the detail field mapping to the DAL call and, like the
    ''' supplier report, leaves Description untouched.
    ''' </summary>
    Public Function GetOrCreateGetReporteGetComprasProducto_100(ByVal Satellite As Integer, ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldsComprobante As CLS_gComprobanteInfo.FieldNames, ByVal FieldsComprobanteDet As CLS_gComprobanteDetalleInfo.FieldNames) As Integer
        Dim ReportId As Integer = 0
        Dim BooksDAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Dim SQLScript As String = gMaestraDAL.GetReporteGetComprasProducto_100(Satellite, FieldsMaestra, FieldsComprobante, FieldsComprobanteDet)

        Dim cRep As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        Dim ReportName As String = If(Satellite = 0, GetReporteGetComprasProducto_100_GDT, GetReporteGetComprasProducto_100_AUD)
        Dim Report As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        Report = cRep.GetReport(ReportName)
        If Report Is Nothing OrElse Not Report.Id > 0 Then
            Report = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        End If
        With Report
            .Name = ReportName
            .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Native
            .SQLStatement = SQLScript

            Dim Filters As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            Dim Filter1 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter1.FilterName = "@FECHAINICIAL"
            Filter1.FilterPrompt = "Fecha Inicial"
            Filter1.FieldType = "FECHA"
            Filter1.CompareOperator = "="
            Filters.Add(Filter1)

            Dim Filter2 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter2.FilterName = "@FECHAFINAL"
            Filter2.FilterPrompt = "Fecha Final"
            Filter2.FieldType = "FECHA"
            Filter2.CompareOperator = "="
            Filters.Add(Filter2)

            If .ActualizarPorChk Then
                ReportId = cRep.Save(Report, Filters)
            End If
            If .Id > 0 Then
                ReportId = .Id
            End If
        End With
        Return ReportId
    End Function

    ''' <summary>
    ''' Sales by product. The DAL script takes only the maestra mapping and Description is not
    ''' assigned.
    ''' </summary>
    Public Function GetOrCreateGetReporteGetVentasProducto_100(ByVal Satellite As Integer, ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames) As Integer
        Dim ReportId As Integer = 0
        Dim BooksDAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Dim SQLScript As String = gMaestraDAL.GetReporteGetVentasProducto_100(Satellite, FieldsMaestra)

        Dim cRep As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        Dim ReportName As String = If(Satellite = 0, GetReporteGetVentasProducto_100_GDT, GetReporteGetVentasProducto_100_AUD)
        Dim Report As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        Report = cRep.GetReport(ReportName)
        If Report Is Nothing OrElse Not Report.Id > 0 Then
            Report = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        End If
        With Report
            .Name = ReportName
            .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Native
            .SQLStatement = SQLScript

            Dim Filters As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            Dim Filter1 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter1.FilterName = "@FECHAINICIAL"
            Filter1.FilterPrompt = "Fecha Inicial"
            Filter1.FieldType = "FECHA"
            Filter1.CompareOperator = "="
            Filters.Add(Filter1)

            Dim Filter2 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter2.FilterName = "@FECHAFINAL"
            Filter2.FilterPrompt = "Fecha Final"
            Filter2.FieldType = "FECHA"
            Filter2.CompareOperator = "="
            Filters.Add(Filter2)

            If .ActualizarPorChk Then
                ReportId = cRep.Save(Report, Filters)
            End If
            If .Id > 0 Then
                ReportId = .Id
            End If
        End With
        Return ReportId
    End Function
    ''' <summary>
    ''' Duplicate-invoice report with no questions: Save receives an empty question list.
    ''' </summary>
    Public Function GetOrCreateGetReporteGetFacturasDuplicadas(ByVal Satellite As Integer, ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames) As Integer
        Dim ReportId As Integer = 0
        Dim BooksDAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Dim SQLScript As String = gMaestraDAL.GetReporteGetFacturasDuplicadas(Satellite, FieldsMaestra)

        Dim cRep As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        Dim ReportName As String = If(Satellite = 0, GetReporteGetFacturasDuplicadas_GDT, GetReporteGetFacturasDuplicadas_AUD)
        Dim Report As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        Report = cRep.GetReport(ReportName)
        If Report Is Nothing OrElse Not Report.Id > 0 Then
            Report = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        End If
        With Report
            .Name = ReportName
            ' The description is reassigned on every call, but it reaches the catalogue only when
            ' Save runs.
            .Description = String.Format("Facturas Duplicadas {0}", If(Satellite = 0, "Zalrevik", "AuditaNET"))
            .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Native
            .SQLStatement = SQLScript

            Dim Filters As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            If .ActualizarPorChk Then
                ReportId = cRep.Save(Report, Filters)
            End If
            If .Id > 0 Then
                ReportId = .Id
            End If
        End With
        Return ReportId
    End Function

    Public Function GetOrCreateGetReporteVentasAnualGeneric(ByVal Satellite As Integer,
                                                            ByVal FieldMaestra As CLS_gMaestraInfo.FieldNames,
                                                            ByVal FieldComprobante As CLS_gComprobanteInfo.FieldNames) As Integer
        Dim ReportId As Integer = 0
        Dim BooksDAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        ' The script comes from the DAL's annual sales builder using the maestra and comprobante
        ' mappings.
        Dim SQLScript As String = gMaestraDAL.GerReporteVentasAnualScript(Satellite, FieldMaestra, FieldComprobante)
        Dim ReportName As String = String.Empty
        If Satellite = 0 Then
            ReportName = GetVentasAnualZalrevik
        Else
            ReportName = GetVentasAnualAuditaNET
        End If
        Dim cRep As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        Dim Report As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        Report = cRep.GetReport(ReportName)
        If Report Is Nothing OrElse Not Report.Id > 0 Then
            Report = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        End If
        With Report
            .Name = ReportName
            ' The description is the generic print-format text plus the satellite label, shared
            ' with the other builders that attach a report file.
            .Description = String.Format("Formato de impresion {0}", If(Satellite = 0, "Zalrevik", "AuditaNET"))
            .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Native
            .SQLStatement = SQLScript
            Dim ReportQuestion As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            Dim ReportQuestion1 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            ReportQuestion1.FilterName = "@ANIO"
            ReportQuestion1.FilterPrompt = "Año a Consultar"
            ReportQuestion1.FieldType = "NUMERO"
            ReportQuestion1.CompareOperator = "="
            ' The year question's HelpId comes from the Country help list, the same source used
            ' for @AN_ACT in the payment reports.
            ReportQuestion1.HelpId = CoreFoundation.eBook.BusinessLayer.DefaultBooks.Country.GetOrCreateHelp
            ReportQuestion.Add(ReportQuestion1)
            If .ActualizarPorChk Then
                ReportId = cRep.Save(Report, ReportQuestion)
            End If
            If .Id > 0 Then
                ReportId = .Id
            Else
                ReportId = ReportId
            End If
        End With
        ' The flag is read again after the With block. Unless Save changes it, the attachment step
        ' runs exactly when Save ran above.
        If Report.ActualizarPorChk Then
            Dim RTP As Byte() = Nothing

            Dim NewFileAttach As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
            ' GetFileAttach looks up the attachment by program name and report ID. A missing or
            ' non-positive result is replaced by a new info keyed the same way, and repeated runs
            ' reuse the attachment that was found.
            Dim FileAttach As CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo = NewFileAttach.GetFileAttach("dbCONF_REPORTES", ReportId, False)
            If FileAttach Is Nothing OrElse Not FileAttach.Id > 0 Then
                FileAttach = New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo
                FileAttach.ProgramSec = "dbCONF_REPORTES"
                FileAttach.IdSec = ReportId
            End If
            ' AttachDate takes the full current time here, while the PDF attachment in Save stores
            ' only the date.
            FileAttach.AttachDate = Now
            FileAttach.FileName = If(Satellite = 0, "Ventas_Totales03_Zalrevik.rpt", "Ventas_Totales03.rpt")
            ' RTP is declared with no content, so the saved attachment carries the file name and
            ' date while FileData is Nothing.
            FileAttach.FileData = RTP
            NewFileAttach.Save(FileAttach)
        End If
        Return ReportId
    End Function

    ''' <summary>
    ''' Purchases counterpart of the annual sales report, with the same question, flag and
    ''' attachment steps and its own .rpt names.
    ''' </summary>
    Public Function GetOrCreateGetReporteComprasAnualGeneric(ByVal Satellite As Integer,
                                                            ByVal FieldMaestra As CLS_gMaestraInfo.FieldNames,
                                                            ByVal FieldComprobante As CLS_gComprobanteInfo.FieldNames) As Integer
        Dim ReportId As Integer = 0
        Dim BooksDAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        ' The DAL's annual purchases builder receives the same two mappings as the sales one.
        Dim SQLScript As String = gMaestraDAL.GerReporteComprasAnualScript(Satellite, FieldMaestra, FieldComprobante)
        Dim ReportName As String = String.Empty
        If Satellite = 0 Then
            ReportName = GetComprasAnualZalrevik
        Else
            ReportName = GetComprasAnualAuditaNET
        End If
        Dim cRep As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        Dim Report As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        Report = cRep.GetReport(ReportName)
        If Report Is Nothing OrElse Not Report.Id > 0 Then
            Report = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        End If
        With Report
            .Name = ReportName
            .Description = String.Format("Formato de impresion {0}", If(Satellite = 0, "Zalrevik", "AuditaNET"))
            .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Native
            .SQLStatement = SQLScript
            Dim ReportQuestion As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            Dim ReportQuestion1 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            ReportQuestion1.FilterName = "@ANIO"
            ReportQuestion1.FilterPrompt = "Año a Consultar"
            ReportQuestion1.FieldType = "NUMERO"
            ReportQuestion1.CompareOperator = "="
            ReportQuestion1.HelpId = CoreFoundation.eBook.BusinessLayer.DefaultBooks.Country.GetOrCreateHelp
            ReportQuestion.Add(ReportQuestion1)
            If .ActualizarPorChk Then
                ReportId = cRep.Save(Report, ReportQuestion)
            End If
            If .Id > 0 Then
                ReportId = .Id
            Else
                ReportId = ReportId
            End If
        End With
        If Report.ActualizarPorChk Then
            Dim RTP As Byte() = Nothing

            Dim NewFileAttach As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
            Dim FileAttach As CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo = NewFileAttach.GetFileAttach("dbCONF_REPORTES", ReportId, False)
            If FileAttach Is Nothing OrElse Not FileAttach.Id > 0 Then
                FileAttach = New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo
                FileAttach.ProgramSec = "dbCONF_REPORTES"
                FileAttach.IdSec = ReportId
            End If
            FileAttach.AttachDate = Now
            ' The file name depends on the satellite; only the name and date change on each run.
            FileAttach.FileName = If(Satellite = 0, "Compras_Totales02_Zalrevik.rpt", "Compras_Totales02.rpt")
            FileAttach.FileData = RTP
            NewFileAttach.Save(FileAttach)
        End If
        Return ReportId
    End Function

    Public Function GetOrCreateReportVentasCliente8020Generic(ByVal Satellite As Integer,
                                                            ByVal FieldMaestra As CLS_gMaestraInfo.FieldNames) As Integer
        Dim ReportId As Integer = 0
        Dim BooksDAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        ' Only the maestra mapping is passed for the client 80-20 script.
        Dim SQLScript As String = gMaestraDAL.GerReporteVentasClientes8020GenericScript(Satellite, FieldMaestra)
        Dim ReportName As String = If(Satellite = 0, GetClientes8020Zalrevik, GetClientes8020AuditaNET)
        Dim cRep As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        Dim Report As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        Report = cRep.GetReport(ReportName)
        If Report Is Nothing OrElse Not Report.Id > 0 Then
            Report = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        End If
        With Report
            .Name = ReportName
            .Description = String.Format("Formato de impresion {0}", If(Satellite = 0, "Zalrevik", "AuditaNET"))
            .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Native
            .SQLStatement = SQLScript
            Dim ReportQuestion As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            Dim ReportQuestion1 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            ReportQuestion1.FilterName = "@FechaInicial"
            ReportQuestion1.FilterPrompt = "Fecha de Inicio"
            ReportQuestion1.FieldType = "FECHA"
            ReportQuestion1.CompareOperator = ">="
            ReportQuestion1.Obligatorio = True
            ReportQuestion.Add(ReportQuestion1)
            Dim ReportQuestion2 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            ReportQuestion2.FilterName = "@FechaFinal"
            ReportQuestion2.FilterPrompt = "Fecha Final"
            ReportQuestion2.FieldType = "FECHA"
            ReportQuestion2.CompareOperator = "<="
            ReportQuestion2.Obligatorio = True
            ReportQuestion.Add(ReportQuestion2)
            If .ActualizarPorChk Then
                ReportId = cRep.Save(Report, ReportQuestion)
            End If
            If .Id > 0 Then
                ReportId = .Id
            Else
                ReportId = ReportId
            End If
        End With
        If Report.ActualizarPorChk Then
            Dim RTP As Byte() = Nothing

            Dim NewFileAttach As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
            Dim FileAttach As CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo = NewFileAttach.GetFileAttach("dbCONF_REPORTES", ReportId, False)
            If FileAttach Is Nothing OrElse Not FileAttach.Id > 0 Then
                FileAttach = New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo
                FileAttach.ProgramSec = "dbCONF_REPORTES"
                FileAttach.IdSec = ReportId
            End If
            FileAttach.AttachDate = Now
            ' The attachment is named by satellite and keyed by the report ID, as in the annual
            ' reports.
            FileAttach.FileName = If(Satellite = 0, "Ventas_Cliente_80_20_Zalrevik.rpt", "Ventas_Cliente_80_20.rpt")
            FileAttach.FileData = RTP
            NewFileAttach.Save(FileAttach)
        End If
        Return ReportId
    End Function

    ''' <summary>
    ''' Supplier version of the 80-20 report, built from the maestra and comprobante mappings.
    ''' </summary>
    Public Function GetOrCreateReportComprasProveedores8020Generic(ByVal Satellite As Integer,
                                                            ByVal FieldMaestra As CLS_gMaestraInfo.FieldNames,
                                                            ByVal FieldComprobante As CLS_gComprobanteInfo.FieldNames) As Integer
        Dim ReportId As Integer = 0
        Dim BooksDAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Dim SQLScript As String = gMaestraDAL.GerReporteComprasProveedores8020GenericScript(Satellite, FieldMaestra, FieldComprobante)
        Dim ReportName As String = If(Satellite = 0, GetProveedores8020Zalrevik, GetProveedores8020AuditaNET)
        Dim cRep As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        Dim Report As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        Report = cRep.GetReport(ReportName)
        If Report Is Nothing OrElse Not Report.Id > 0 Then
            Report = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        End If
        With Report
            .Name = ReportName
            .Description = String.Format("Formato de impresion {0}", If(Satellite = 0, "Zalrevik", "AuditaNET"))
            .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Native
            .SQLStatement = SQLScript
            Dim ReportQuestion As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            Dim ReportQuestion1 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            ReportQuestion1.FilterName = "@FechaInicial"
            ReportQuestion1.FilterPrompt = "Fecha de Inicio"
            ReportQuestion1.FieldType = "FECHA"
            ReportQuestion1.CompareOperator = ">="
            ReportQuestion1.Obligatorio = True
            ReportQuestion.Add(ReportQuestion1)
            Dim ReportQuestion2 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            ReportQuestion2.FilterName = "@FechaFinal"
            ReportQuestion2.FilterPrompt = "Fecha Final"
            ReportQuestion2.FieldType = "FECHA"
            ReportQuestion2.CompareOperator = "<="
            ReportQuestion2.Obligatorio = True
            ReportQuestion.Add(ReportQuestion2)
            If .ActualizarPorChk Then
                ReportId = cRep.Save(Report, ReportQuestion)
            End If
            If .Id > 0 Then
                ReportId = .Id
            Else
                ReportId = ReportId
            End If
        End With
        If Report.ActualizarPorChk Then
            Dim RTP As Byte() = Nothing

            Dim NewFileAttach As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
            Dim FileAttach As CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo = NewFileAttach.GetFileAttach("dbCONF_REPORTES", ReportId, False)
            If FileAttach Is Nothing OrElse Not FileAttach.Id > 0 Then
                FileAttach = New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo
                FileAttach.ProgramSec = "dbCONF_REPORTES"
                FileAttach.IdSec = ReportId
            End If
            FileAttach.AttachDate = Now
            FileAttach.FileName = If(Satellite = 0, "Compras_Proveedores_80_20_Zalrevik.rpt", "Compras_Proveedores_80_20.rpt")
            FileAttach.FileData = RTP
            NewFileAttach.Save(FileAttach)
        End If
        Return ReportId
    End Function

    ''' <summary>
    ''' Passes every connection part and import option straight to the DAL and returns its string
    ''' result. Nothing is checked or defaulted here.
    ''' </summary>
    Public Function ImportarFenreVikZalrevik(ByVal FHAINI As Integer, ByVal FHAFIN As Integer, ByVal m_Servidor As String, ByVal m_protocolo As String, ByVal m_puerto As String, ByVal m_Service_Name As String, ByVal m_database As String, ByVal m_usuario As String, ByVal m_password As String, ByVal Origen As String, ByVal PaqueteOracle As String, ByVal FuncionProveedores As String, ByVal Procedimiento As String, ByVal MultiEmpresa As Integer, ByVal LicenciaM As String, ByVal Id_proyecto As Integer, ByVal ConexionStringNuevo As String, ByVal TablaActiva As String, ByVal RFC_Empresa As String) As String
        Return m_gMaestraDAL.ImportarFenreVikZalrevik(FHAINI, FHAFIN, m_Servidor, m_protocolo, m_puerto, m_Service_Name, m_database, m_usuario, m_password, Origen, PaqueteOracle, FuncionProveedores, Procedimiento, MultiEmpresa, LicenciaM, Id_proyecto,
                                                ConexionStringNuevo, TablaActiva, RFC_Empresa)
    End Function

    ''' <summary>
    ''' 80-20 product purchases report; it also takes the detail mapping.
    ''' </summary>
    Public Function GetOrCreateReportComprasProductos8020Generic(ByVal Satellite As Integer,
                                                            ByVal FieldMaestra As CLS_gMaestraInfo.FieldNames,
                                                            ByVal FieldComprobante As CLS_gComprobanteInfo.FieldNames, ByVal FieldsComprobanteDet As CLS_gComprobanteDetalleInfo.FieldNames) As Integer
        Dim ReportId As Integer = 0
        Dim BooksDAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Dim SQLScript As String = gMaestraDAL.GerReporteComprasProductos8020GenericScript(Satellite, FieldMaestra, FieldComprobante, FieldsComprobanteDet)
        Dim ReportName As String = If(Satellite = 0, GetComprasProductos8020Zalrevik, GetComprasProductos8020AuditaNET)
        Dim cRep As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        Dim Report As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        Report = cRep.GetReport(ReportName)
        If Report Is Nothing OrElse Not Report.Id > 0 Then
            Report = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        End If
        With Report
            .Name = ReportName
            .Description = String.Format("Formato de impresion {0}", If(Satellite = 0, "Zalrevik", "AuditaNET"))
            .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Native
            .SQLStatement = SQLScript
            Dim ReportQuestion As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            Dim ReportQuestion1 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            ReportQuestion1.FilterName = "@FechaInicial"
            ReportQuestion1.FilterPrompt = "Fecha de Inicio"
            ReportQuestion1.FieldType = "FECHA"
            ReportQuestion1.CompareOperator = ">="
            ReportQuestion1.Obligatorio = True
            ReportQuestion.Add(ReportQuestion1)
            Dim ReportQuestion2 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            ReportQuestion2.FilterName = "@FechaFinal"
            ReportQuestion2.FilterPrompt = "Fecha Final"
            ReportQuestion2.FieldType = "FECHA"
            ReportQuestion2.CompareOperator = "<="
            ReportQuestion2.Obligatorio = True
            ReportQuestion.Add(ReportQuestion2)
            If .ActualizarPorChk Then
                ReportId = cRep.Save(Report, ReportQuestion)
            End If
            If .Id > 0 Then
                ReportId = .Id
            Else
                ReportId = ReportId
            End If
        End With
        If Report.ActualizarPorChk Then
            Dim RTP As Byte() = Nothing

            Dim NewFileAttach As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
            Dim FileAttach As CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo = NewFileAttach.GetFileAttach("dbCONF_REPORTES", ReportId, False)
            If FileAttach Is Nothing OrElse Not FileAttach.Id > 0 Then
                FileAttach = New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo
                FileAttach.ProgramSec = "dbCONF_REPORTES"
                FileAttach.IdSec = ReportId
            End If
            FileAttach.AttachDate = Now
            FileAttach.FileName = If(Satellite = 0, "Compras_Producto_80_20_05_Zalrevik.rpt", "Compras_Producto_80_20_05.rpt")
            FileAttach.FileData = RTP
            NewFileAttach.Save(FileAttach)
        End If
        Return ReportId
    End Function
    Public Function GetOrCreateReportIngresosVsEgresosGeneric(ByVal Satellite As Integer) As Integer
        Dim ReportId As Integer = 0
        Dim BooksDAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Dim SQLScript As String = If(Satellite = 0, "EXEC [DBO].[usp_ZALREVIK_GET_COMPRAS_TOTALES] @ANIO = @ANIO", "EXEC [DBO].[usp_AUDITANET_GET_COMPRAS_TOTALES] @ANIO = @ANIO")
        Dim ReportName As String = If(Satellite = 0, GetIngresoVsEgresoAnualZalrevik, GetIngresoVsEgresoAnualAuditaNET)
        Dim cRep As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        Dim Report As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        Report = cRep.GetReport(ReportName)
        If Report Is Nothing OrElse Not Report.Id > 0 Then
            Report = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        End If
        With Report
            .Name = ReportName
            .Description = String.Format("Formato de impresion {0}", If(Satellite = 0, "Zalrevik", "AuditaNET"))
            .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Native
            .SQLStatement = SQLScript
            Dim ReportQuestion As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            Dim ReportQuestion1 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            ReportQuestion1.FilterName = "@ANIO"
            ReportQuestion1.FilterPrompt = "Año"
            ReportQuestion1.FieldType = "NUMERO"
            ReportQuestion1.CompareOperator = "="
            ' The year is required here, unlike the year question in the annual sales and
            ' purchases reports.
            ReportQuestion1.Obligatorio = True
            ReportQuestion.Add(ReportQuestion1)
            If .ActualizarPorChk Then
                ReportId = cRep.Save(Report, ReportQuestion)
            End If
            If .Id > 0 Then
                ReportId = .Id
            Else
                ReportId = ReportId
            End If
        End With
        If Report.ActualizarPorChk Then
            Dim RTP As Byte() = Nothing

            Dim NewFileAttach As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
            Dim FileAttach As CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo = NewFileAttach.GetFileAttach("dbCONF_REPORTES", ReportId, False)
            If FileAttach Is Nothing OrElse Not FileAttach.Id > 0 Then
                FileAttach = New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo
                FileAttach.ProgramSec = "dbCONF_REPORTES"
                FileAttach.IdSec = ReportId
            End If
            FileAttach.AttachDate = Now
            FileAttach.FileName = If(Satellite = 0, "ResumenIngresoVsEgreso01_Zalrevik.rpt", "ResumenIngresoVsEgreso01.rpt")
            FileAttach.FileData = RTP
            NewFileAttach.Save(FileAttach)
        End If
        Return ReportId
    End Function
    ''' <summary>
    ''' 80-20 product sales report, built from the maestra and detail mappings.
    ''' </summary>
    Public Function GetOrCreateReportVentasProducto8020Generic(ByVal Satellite As Integer,
                                                            ByVal FieldMaestra As CLS_gMaestraInfo.FieldNames,
                                                                ByVal FieldsComprobanteDet As CLS_gComprobanteDetalleInfo.FieldNames) As Integer
        Dim ReportId As Integer = 0
        Dim BooksDAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Dim SQLScript As String = gMaestraDAL.GerReporteVentasProductos8020GenericScript(Satellite, FieldMaestra, FieldsComprobanteDet)
        Dim ReportName As String = If(Satellite = 0, GetVentasProductos8020Zalrevik, GetVentasProductos8020AuditaNET)
        Dim cRep As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        Dim Report As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        Report = cRep.GetReport(ReportName)
        If Report Is Nothing OrElse Not Report.Id > 0 Then
            Report = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        End If
        With Report
            .Name = ReportName
            .Description = String.Format("Formato de impresion {0}", If(Satellite = 0, "Zalrevik", "AuditaNET"))
            .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Native
            .SQLStatement = SQLScript
            Dim ReportQuestion As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            Dim ReportQuestion1 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            ReportQuestion1.FilterName = "@FechaInicial"
            ReportQuestion1.FilterPrompt = "Fecha de Inicio"
            ReportQuestion1.FieldType = "FECHA"
            ReportQuestion1.CompareOperator = ">="
            ReportQuestion1.Obligatorio = True
            ReportQuestion.Add(ReportQuestion1)
            Dim ReportQuestion2 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            ReportQuestion2.FilterName = "@FechaFinal"
            ReportQuestion2.FilterPrompt = "Fecha Final"
            ReportQuestion2.FieldType = "FECHA"
            ReportQuestion2.CompareOperator = "<="
            ReportQuestion2.Obligatorio = True
            ReportQuestion.Add(ReportQuestion2)
            If .ActualizarPorChk Then
                ReportId = cRep.Save(Report, ReportQuestion)
            End If
            If .Id > 0 Then
                ReportId = .Id
            Else
                ReportId = ReportId
            End If
        End With
        If Report.ActualizarPorChk Then
            Dim RTP As Byte() = Nothing

            Dim NewFileAttach As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
            Dim FileAttach As CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo = NewFileAttach.GetFileAttach("dbCONF_REPORTES", ReportId, False)
            If FileAttach Is Nothing OrElse Not FileAttach.Id > 0 Then
                FileAttach = New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo
                FileAttach.ProgramSec = "dbCONF_REPORTES"
                FileAttach.IdSec = ReportId
            End If
            FileAttach.AttachDate = Now
            FileAttach.FileName = If(Satellite = 0, "Ventas_Producto_80_20_Zalrevik.rpt", "Ventas_Producto_80_20.rpt")
            FileAttach.FileData = RTP
            NewFileAttach.Save(FileAttach)
        End If
        Return ReportId
    End Function
    Public Function GetOrCreateReportProductsAnual2Generic(ByVal Satellite As Integer,
                                                            ByVal FieldMaestra As CLS_gMaestraInfo.FieldNames,
                                                            ByVal FieldComprobante As CLS_gComprobanteInfo.FieldNames, ByVal FieldsComprobanteDet As CLS_gComprobanteDetalleInfo.FieldNames) As Integer
        Dim ReportId As Integer = 0
        Dim BooksDAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Dim SQLScript As String = gMaestraDAL.GerReporteProductsAnual2GenericScript(Satellite, FieldMaestra, FieldComprobante, FieldsComprobanteDet)
        Dim ReportName As String = If(Satellite = 0, GetProductosAnual2Zalrevik, GetProductosAnual2AuditaNET)
        Dim cRep As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        Dim Report As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        Report = cRep.GetReport(ReportName)
        If Report Is Nothing OrElse Not Report.Id > 0 Then
            Report = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        End If
        With Report
            .Name = ReportName
            .Description = String.Format("Formato de impresion {0}", If(Satellite = 0, "Zalrevik", "AuditaNET"))
            .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Native
            .SQLStatement = SQLScript
            Dim ReportQuestion As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            Dim ReportQuestion1 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            ReportQuestion1.FilterName = "@ORIGEN"
            ReportQuestion1.FilterPrompt = "ORIGEN"
            ReportQuestion1.FieldType = "TEXTO"
            ReportQuestion1.CompareOperator = "="
            ReportQuestion1.Obligatorio = True
            ' GetOrCreateReportHelp returns 0 when the gOrigen table name cannot be found, which
            ' leaves the question with HelpId 0.
            ReportQuestion1.HelpId = GetOrCreateReportHelp()
            ReportQuestion.Add(ReportQuestion1)

            Dim ReportQuestion2 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            ReportQuestion2.FilterName = "@ANIO"
            ReportQuestion2.FilterPrompt = "AÑO"
            ReportQuestion2.FieldType = "NUMERO"
            ReportQuestion2.CompareOperator = "="
            ReportQuestion2.Obligatorio = True
            ReportQuestion.Add(ReportQuestion2)

            If .ActualizarPorChk Then
                ReportId = cRep.Save(Report, ReportQuestion)
            End If
            If .Id > 0 Then
                ReportId = .Id
            Else
                ReportId = ReportId
            End If
        End With
        If Report.ActualizarPorChk Then
            Dim RTP As Byte() = Nothing

            Dim NewFileAttach As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
            Dim FileAttach As CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo = NewFileAttach.GetFileAttach("dbCONF_REPORTES", ReportId, False)
            If FileAttach Is Nothing OrElse Not FileAttach.Id > 0 Then
                FileAttach = New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo
                FileAttach.ProgramSec = "dbCONF_REPORTES"
                FileAttach.IdSec = ReportId
            End If
            FileAttach.AttachDate = Now
            ' The file names for this report do not follow the pattern of the other attachments,
            ' so they are listed here explicitly.
            FileAttach.FileName = If(Satellite = 0, "rpt_gdt_products01_0_2.rpt", "rpt_aud_products01_0_2.rpt")
            FileAttach.FileData = RTP
            NewFileAttach.Save(FileAttach)
        End If
        Return ReportId
    End Function
    ''' <summary>
    ''' Unlike the other builders, this one never checks ActualizarPorChk. An existing report is
    ''' returned by its ID untouched, and a new one always gets two questions and is saved.
    ''' GetCreateClientSupplierCube calls it to obtain the cube's ReportSourceId.
    ''' </summary>
    Public Function GetOrCreateReportClientSuplierGeneric(ByVal Satellite As Integer, ByVal FieldMaestra As CLS_gMaestraInfo.FieldNames) As Integer
        Dim ReportId As Integer = 0
        Dim BooksDAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Dim SQLScript As String = gMaestraDAL.GerReporteClientSuplierGenericScript(Satellite, FieldMaestra)
        Dim ReportName As String = If(Satellite = 0, GetClientSupplierRepCubeZalrevik, GetClientSupplierRepCubeAuditaNET)
        Dim cRep As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        Dim Report As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        Report = cRep.GetReport(ReportName)
        If Report Is Nothing OrElse Not Report.Id > 0 Then
            Report = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        End If

        With Report
            .Name = ReportName
            .Description = String.Format("Reporte resumen anual de clientes y proveedores {0}", If(Satellite = 0, "Zalrevik", "AuditaNET"))
            .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Native
            .SQLStatement = SQLScript
            Dim ReportQuestion As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            ' Report was already replaced by a new object when it was missing, so this test tells
            ' a new report from a stored one. The Description and SQL set above are saved only on
            ' the new path.
            If Report Is Nothing OrElse Not Report.Id > 0 Then
                Dim ReportQuestion3 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
                ReportQuestion3.FilterName = "@ANIO"
                ReportQuestion3.FilterPrompt = "Año"
                ReportQuestion3.FieldType = "NUMERO"
                ReportQuestion3.CompareOperator = "="
                ReportQuestion3.Obligatorio = True
                ReportQuestion.Add(ReportQuestion3)

                Dim ReportQuestion4 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
                ReportQuestion4.FilterName = "@ORIGEN"
                ReportQuestion4.FilterPrompt = "Origen"
                ReportQuestion4.FieldType = "TEXTO"
                ReportQuestion4.CompareOperator = "="
                ReportQuestion4.Obligatorio = True
                ' @ORIGEN gets the same gOrigen help list used by the annual products report.
                ReportQuestion4.HelpId = GetOrCreateReportHelp()
                ReportQuestion.Add(ReportQuestion4)
                ReportId = cRep.Save(Report, ReportQuestion)
            Else
                ' A stored report keeps its old SQL and questions even if the DAL script has
                ' changed since.
                ReportId = Report.Id
            End If
        End With
        Return ReportId
    End Function

    ''' <summary>
    ''' Creates the client/supplier OLAP cube once. A cube found by name is left as it is; otherwise
    ''' a new one is saved with the report from GetOrCreateReportClientSuplierGeneric as its source,
    ''' plus a layout attachment without data. Every exception is swallowed, and the function,
    ''' having no return statement, yields Nothing.
    ''' </summary>
    Public Function GetCreateClientSupplierCube(ByVal Satellite As Integer, ByVal FieldMaestra As CLS_gMaestraInfo.FieldNames)
        Try
            Dim CubeInfo As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_OLAPCubeInfo
            CubeInfo.Name = If(Satellite = 0, GetClientSupplierCubeZalrevik, GetClientSupplierCubeAuditaNET)
            Dim CubeBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_OLAPCube
            Dim Cubes As New List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_OLAPCubeInfo)
            ' FindBy receives an info that carries only the name. A non-empty result skips
            ' creation entirely.
            Cubes = CubeBAL.FindBy(CubeInfo)
            If Cubes Is Nothing OrElse Cubes.Count <= 0 Then
                Dim CubeId As Integer = 0
                CubeInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_OLAPCubeInfo
                CubeInfo.Name = If(Satellite = 0, GetClientSupplierCubeZalrevik, GetClientSupplierCubeAuditaNET)
                CubeInfo.Description = CubeInfo.Name
                ' The source report is created or fetched before the cube is saved, so the cube
                ' can refer to it by ID.
                CubeInfo.ReportSourceId = GetOrCreateReportClientSuplierGeneric(Satellite, FieldMaestra)
                CubeInfo.AllowExportExcel = True
                CubeInfo.AllowPrintPreview = True
                CubeId = CubeBAL.Save(CubeInfo)
                CubeInfo.Id = CubeId
                ' These flags are set again after Save. The saved cube already had them, and the
                ' object is not saved a second time.
                CubeInfo.AllowExportExcel = True
                CubeInfo.AllowPrintPreview = True

                Dim FAT As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach

                Dim FA As New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo
                ' The layout attachment is keyed by program OlapCubeLayout and the new cube ID.
                FA.ProgramSec = "OlapCubeLayout"
                FA.IdSec = CubeId
                FA.AttachDate = Date.Now
                FA.FileName = "layout"
                FA.FileData = CType(Nothing, Byte())
                ' Any failure here, including one after the cube row was saved, is swallowed by
                ' the empty Catch. A partly created cube is then found by name on the next call
                ' and left as it is.
                FAT.Save(FA)
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Creates or refreshes the annual company-versus-SAT dashboard. The stored dashboard is found
    ''' through GetId by name, its definition XML comes from the Dash_EmpresaVsSATAnual project
    ''' resource, and three required questions are attached. It saves only when the dashboard's
    ''' UpdateByChk flag is set, and returns the stored Id when that is positive.
    ''' </summary>
    Public Function GetOrCreateReportDashBoardEmpresasVsSATAnual() As Integer
        Dim DashboardId As Integer = 0
        Dim BooksDAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Dim SQLScript As String = gMaestraDAL.GetReporteEmpresaVsSATAnualGenericScript
        Dim m_DashboardBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DashboardBAL
        Dim m_Dashboard As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardInfo

        ' The following test covers both a Nothing result and a non-positive Id.
        m_Dashboard = m_DashboardBAL.GetEntityObject(m_DashboardBAL.GetId(EmpresaVsSATAnual))
        If m_Dashboard Is Nothing OrElse Not m_Dashboard.Id > 0 Then
            m_Dashboard = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardInfo
        End If
        m_Dashboard.Name = EmpresaVsSATAnual
        m_Dashboard.Description = "Dashboard Empresa vs SAT Anual"
        m_Dashboard.XMLName = "Dash_EmpresaVsSATAnual.xml"
        ' The XML is compiled into the assembly's resources, so changing the dashboard layout
        ' means rebuilding.
        m_Dashboard.XMLContent = My.Resources.Dash_EmpresaVsSATAnual
        m_Dashboard.DashboardType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardInfo.eDashboardType.Native
        Dim m_DashboardQuestions As New List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo)
        Dim Filter1 As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo
        Filter1.FilterName = "@ANIO"
        Filter1.FilterPrompt = "Año"
        Filter1.FieldType = "NUMERO"
        Filter1.CompareOperator = "="
        Filter1.Obligatorio = True
        m_DashboardQuestions.Add(Filter1)

        Dim Filter2 As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo
        Filter2.FilterName = "@ORIGEN"
        Filter2.FilterPrompt = "Origen"
        Filter2.FieldType = "TEXTO"
        Filter2.CompareOperator = "="
        Filter2.Obligatorio = True
        m_DashboardQuestions.Add(Filter2)
        Dim Filter3 As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo
        Filter3.FilterName = "@INICIALES"
        Filter3.FilterPrompt = "Iniciales"
        Filter3.FieldType = "CLAVE"
        Filter3.CompareOperator = "="
        Filter3.Obligatorio = True
        m_DashboardQuestions.Add(Filter3)
        ' UpdateByChk does for dashboards what ActualizarPorChk does for reports. Without it
        ' nothing is saved, and a new dashboard's ID is returned only if its Id is positive.
        If m_Dashboard.UpdateByChk Then
            DashboardId = m_DashboardBAL.Save(m_Dashboard, m_DashboardQuestions)
        End If
        If m_Dashboard.Id > 0 Then
            DashboardId = m_Dashboard.Id
        End If
        Return DashboardId
    End Function

    ''' <summary>
    ''' Finds or creates the help list over the gOrigen table, identified by the description
    ''' AYUDA-OrigenComprobante, and returns its ID. When several entries match, the first one from
    ''' FindBy is used. A new entry shows Nombre and Descripcion and gets the code AF4- followed by
    ''' the table's book ID. Returns 0 when the gOrigen header table name is Nothing or empty.
    ''' </summary>
    Private Function GetOrCreateReportHelp() As Integer
        Dim gOrigenTableId As Object = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBookId("gOrigen")
        Dim BooksDAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Dim HelpId As Integer = 0
        Dim gOrigenTableName As String = BooksDAL.GetHeaderTableName("gOrigen")
        If Not String.IsNullOrEmpty(gOrigenTableName) Then
            Dim Tables_AUX0 As New CoreFoundation.eBook.DataLayer.CLS_HELP
            Dim NewTab As New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo
            ' The description is the search key, so renaming it would create a new help entry
            ' instead of finding the old one.
            NewTab.Description = "AYUDA-OrigenComprobante"
            Dim Tables_Col As List(Of CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo)
            Tables_Col = Tables_AUX0.FindBy(NewTab)
            If Tables_Col IsNot Nothing AndAlso Tables_Col.Count > 0 Then
                HelpId = Tables_Col.Item(0).Id
            Else
                NewTab.Field1 = "Nombre"
                NewTab.Field2 = "Descripcion"
                ' The code embeds the book ID of the gOrigen table, so it changes if that book is
                ' recreated with a new ID.
                NewTab.Code = String.Format("AF4-{0}", BooksDAL.GetBookIdbyTableName(gOrigenTableName))
                NewTab.Header1 = "Nombre"
                NewTab.Header2 = "Descripcion"
                NewTab.TableName = gOrigenTableName
                ' Insert is reached through a CType to CLS_TAB_EST on the same CLS_HELP object.
                ' Its return becomes both the entry's Id and the result.
                NewTab.Id = CType(Tables_AUX0, CoreFoundation.eBook.DataLayer.CLS_TAB_EST).Insert(NewTab)
                HelpId = NewTab.Id
            End If
        End If
        Return HelpId
    End Function

    ''' <summary>
    ''' Invoice-level twin of GetOrCreateGenericPagosProveedoresClientes. It uses the same name
    ''' selection by Satellite and Origen, the same four questions and the same forced save, but
    ''' with the DAL's invoice script and the Facturas constants.
    ''' </summary>
    Public Function GetOrCreateGenericFacturasPagosProveedoresClientes(ByVal Satellite As Integer, ByVal Origen As String, ByVal FieldsMaestra As CLS_gMaestraInfo.FieldNames, ByVal FieldsPagosPago As CLS_Pago.FieldNames, ByVal FieldsDocumenRel As CLS_DoctoRelacionado.FieldNames)
        Dim ReportId As Integer = 0
        Dim BSrv As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA

        Dim Sql As String = gMaestraDAL.GetFacturasPagosProveedoresClientesScript(Satellite, Origen, FieldsMaestra, FieldsPagosPago, FieldsDocumenRel)

        Dim cRep As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        Dim ReportName As String = String.Empty
        If Satellite = 0 Then
            ' Exact, case-sensitive match on Proveedores; any other text selects the Clientes
            ' name.
            If Origen = "Proveedores" Then
                ReportName = GetGenericFacturasPagosProveedores_GDT
            Else
                ReportName = GetGenericFacturasPagosClientes_GDT
            End If
        End If
        If Satellite = 1 Then
            If Origen = "Proveedores" Then
                ReportName = GetGenericFacturasPagosProveedores_AUD
            Else
                ReportName = GetGenericFacturasPagosClientes_AUD
            End If
        End If

        Dim Report As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        Report = cRep.GetReport(ReportName)
        If Report Is Nothing OrElse Not Report.Id > 0 Then
            Report = New CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
        End If
        With Report
            .Name = ReportName
            ' The description follows the three-part pattern of the payment report, with the
            ' invoice wording.
            .Description = String.Format("{0} {1} {2}", If(Origen = "Proveedores", "Facturas de Complementos de Pagos Recibidos", "Facturas de Complementos de Pagos Emitidos"), If(Satellite = 1, "SAT", ""), If(Satellite = 0, "Zalrevik", "AuditaNET"))
            .ReportType = CoreFoundation.eBook.EntityObjects.CLS_ReportInfo.eReportType.Native
            .SQLStatement = Sql
            .ActualizarPorChk = True

            Dim Filters As New List(Of CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo)
            Dim Filter1 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter1.FilterName = "@AN_ACT"
            Filter1.FilterPrompt = "Año"
            Filter1.FieldType = "NUMERO"
            Filter1.CompareOperator = "="
            Filter1.HelpId = CoreFoundation.eBook.BusinessLayer.DefaultBooks.Country.GetOrCreateHelp
            Filter1.Obligatorio = True
            Filters.Add(Filter1)

            Dim Filter2 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter2.FilterName = "@MES"
            Filter2.FilterPrompt = "Mes"
            Filter2.FieldType = "NUMERO"
            Filter2.CompareOperator = "="
            Filter2.HelpId = CoreFoundation.eBook.BusinessLayer.DefaultBooks.State.GetOrCreateHelp
            Filter2.Obligatorio = True
            Filters.Add(Filter2)

            Dim Filter3 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter3.FilterName = "@PORFECHAPAGO"
            Filter3.FilterPrompt = "Por fecha de pago (S,N)"
            Filter3.FieldType = "TEXTO"
            Filter3.CompareOperator = "="
            Filter3.Obligatorio = True
            Filter3.DefaultValue = "N"
            Filters.Add(Filter3)

            Dim Filter4 As New CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
            Filter4.FilterName = "@VERCANCELADOS"
            Filter4.FilterPrompt = "Incluir cancelados (S,N)"
            Filter4.FieldType = "TEXTO"
            Filter4.CompareOperator = "="
            Filter4.Obligatorio = True
            Filter4.DefaultValue = "S"
            Filters.Add(Filter4)

            If .ActualizarPorChk Then
                ' Cleared before Save, so the object written has the flag off, as in the payment
                ' report.
                .ActualizarPorChk = False
                ReportId = cRep.Save(Report, Filters)
            End If
            If .Id > 0 Then
                ReportId = .Id
            End If
        End With
        Return ReportId
    End Function

    ''' <summary>
    ''' Passes a satellite number and a book name along with the UUID and field mapping, unlike the
    ''' other UUID lookups, which take neither.
    ''' </summary>
    Public Function GetEntityObjectsByUUID(ByVal Satellite As Integer, ByVal gBookName As String, ByVal UUID As String, ByVal FieldName As CLS_gMaestraInfo.FieldNames) As CLS_gMaestraInfo
        Return gMaestraDAL.GetEntityObjectsByUUID(Satellite, gBookName, UUID, FieldName)
    End Function

#End Region

    ''' <summary>
    ''' Hands the connection parts and date bounds straight to the DAL and returns its table. FHAINI
    ''' and FHAFIN are Integers, so the dates travel in whatever numeric form the caller and the DAL
    ''' agree on.
    ''' </summary>
    Public Function GetComprobantesOracle(ByVal FHAINI As Integer, ByVal FHAFIN As Integer, ByVal m_Servidor As String, ByVal m_protocolo As String, ByVal m_puerto As String, ByVal m_Service_Name As String, ByVal m_database As String, ByVal m_usuario As String, ByVal m_password As String, ByVal PaqueteOracle As String, ByVal FuncionProveedores As String, ByVal TipoComprobante As String) As DataTable
        Return m_gMaestraDAL.GetComprobantesOracle(FHAINI, FHAFIN, m_Servidor, m_protocolo, m_puerto, m_Service_Name, m_database, m_usuario, m_password, PaqueteOracle, FuncionProveedores, TipoComprobante)
    End Function

    ''' <summary>
    ''' Pass-through that takes a table name, origin, company tax ID, active table and a separate
    ''' connection string.
    ''' </summary>
    Public Function GetResultados(ByVal MaestraTable As String, ByVal Origen As String, ByVal RFC_Empresa As String, ByVal TablaActiva As String, ByVal ConexionNueva As String) As DataTable
        Return m_gMaestraDAL.GetResultados(MaestraTable, Origen, RFC_Empresa, TablaActiva, ConexionNueva)
    End Function

    ''' <summary>
    ''' Makes the same DAL call as LoadTableResult below, so the two names are interchangeable.
    ''' </summary>
    Public Function LoadTableConcentrado() As DataTable
        Return m_gMaestraDAL.LoadTableResult
    End Function

    Public Function LoadTableResult() As DataTable
        Return m_gMaestraDAL.LoadTableResult
    End Function

    ''' <summary>
    ''' Returns the DAL's Integer result for the same inputs GetResultados takes.
    ''' </summary>
    Public Function GetResultadosDuplicados(MaestraTable As String, Origen As String, RFC_Empresa As String, TablaActiva As String, ConexionNueva As String) As Integer
        Return m_gMaestraDAL.GetResultadosDuplicados(MaestraTable, Origen, RFC_Empresa, TablaActiva, ConexionNueva)
    End Function

    ''' <summary>
    ''' Imports one month through a stored procedure while reporting progress. It fires SHOWLOADING,
    ''' runs the custom procedure if it exists and otherwise the default one, and fires FINISHED
    ''' with the elapsed time. Every failure, including a missing procedure or an SP_ERROR row, is
    ''' reported as ERROR with its message rather than thrown, and HIDELOADING fires last in every
    ''' case.
    ''' </summary>
    Public Sub ImportFromDataBase(ByVal CallBack As PROCNASA.BackgroundTask.CLS_BackgroundCallBack, ByVal Anio As Integer, ByVal Mes As Integer, ByVal BorrarOrigen As Boolean, ByVal Sobrescribir As Boolean)
        Try
            ' The Stopwatch covers procedure lookup and execution. It is stopped only on success,
            ' so an elapsed time appears only with FINISHED.
            Dim cron As New Stopwatch()
            cron.Start()
            ' SHOWLOADING fires before any check, so even a missing procedure shows the indicator
            ' and then hides it.
            CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "SHOWLOADING"})
            Dim hshData As New Hashtable
            hshData.Add("@ANIO", Anio)
            hshData.Add("@MES", Mes)
            ' Both switches reach the procedure as 1 or 0.
            hshData.Add("@BORRARORIGEN", If(BorrarOrigen, 1, 0))
            hshData.Add("@SOBRESCRIBIR", If(Sobrescribir, 1, 0))

            Dim DefaultProcedureName As String = "Zalrevik_DefaultImportFromDataBase"
            Dim CustomProcedureName As String = "usp_Rpt_Zalrevik_CustomImportFromDataBase"
            Dim Result As DataTable = Nothing
            ' The custom procedure takes priority, so installing it changes the import without any
            ' change here. Both procedures get the same four parameters and run on
            ' ConnectionString, not the system connection string.
            If PROCNASA.DataAccess.SqlHelper.StoreProcedureExists(CustomProcedureName) Then
                Result = PROCNASA.DataAccess.SqlHelper.GetTableFromStoredProcedure(CustomProcedureName, hshData, Me.ConnectionString, 36000)
            ElseIf PROCNASA.DataAccess.SqlHelper.StoreProcedureExists(DefaultProcedureName) Then
                Result = PROCNASA.DataAccess.SqlHelper.GetTableFromStoredProcedure(DefaultProcedureName, hshData, Me.ConnectionString, 36000)
            Else
                ' The message names only the default procedure, even though the custom one was
                ' checked first.
                Throw New Exception(String.Format("No existe el procedimiento almacenado {0}", DefaultProcedureName))
            End If
            ' A procedure signals failure by returning a column named SP_ERROR. When there is at
            ' least one row, the first row's value becomes the error message.
            If (Result IsNot Nothing AndAlso Result.Columns.Contains("SP_ERROR")) And Result.Rows.Count > 0 Then
                ' Throwing here sends the procedure's own message to the ERROR event through the
                ' Catch below.
                Throw New Exception(Result.Rows(0)("SP_ERROR").ToString)
            End If
            cron.Stop()
            ' Duration makes the TimeSpan non-negative, and its ToString gives hours, minutes and
            ' seconds with a fraction.
            CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "FINISHED", .MssgGral = cron.Elapsed.Duration.ToString()})
        Catch ex As System.Exception
            ' The error text goes in StrValue with an ImportFromDataBase prefix, while FINISHED
            ' carries its text in MssgGral, so listeners read different properties for the two
            ' outcomes.
            CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "ERROR", .StrValue = String.Format("ImportFromDataBase: {0}", ex.Message)})
        Finally
            ' Placed in Finally so the indicator is hidden after both FINISHED and ERROR.
            CallBack.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo With {.StepCustom = "HIDELOADING"})
        End Try
    End Sub

    ''' <summary>
    ''' Test variant of the import pass-through that returns a DataTable instead of a string, with
    ''' the same nineteen arguments.
    ''' </summary>
    Public Function ImportarFenreVikZalrevikTest(ByVal FHAINI As Integer, ByVal FHAFIN As Integer, ByVal m_Servidor As String, ByVal m_protocolo As String, ByVal m_puerto As String, ByVal m_Service_Name As String, ByVal m_database As String, ByVal m_usuario As String, ByVal m_password As String, ByVal Origen As String, ByVal PaqueteOracle As String, ByVal FuncionProveedores As String, ByVal Procedimiento As String, ByVal MultiEmpresa As Integer, ByVal LicenciaM As String, ByVal Id_proyecto As Integer, ByVal ConexionStringNuevo As String, ByVal TablaActiva As String, ByVal RFC_Empresa As String) As DataTable
        Return m_gMaestraDAL.ImportarFenreVikZalrevikTest(FHAINI, FHAFIN, m_Servidor, m_protocolo, m_puerto, m_Service_Name, m_database, m_usuario, m_password, Origen, PaqueteOracle, FuncionProveedores, Procedimiento, MultiEmpresa, LicenciaM, Id_proyecto, ConexionStringNuevo,
                                                      TablaActiva, RFC_Empresa)
    End Function

    ''' <summary>
    ''' Looks a record up by UUID on the connection string passed in, and rewraps errors with the
    ''' message only.
    ''' </summary>
    Public Function GetEntityObjectsByUUIDFenreVik(ByVal UUID As String, ByVal COnexionFenreVik As String) As CLS_gMaestraInfo
        Try
            Return m_gMaestraDAL.GetEntityObjectsByUUIDFenreVik(UUID, COnexionFenreVik)
        Catch ex As System.Exception
            Throw New System.Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns the DAL's string result unchanged.
    ''' </summary>
    Public Function InsertarNominaWsFenreVik(ByVal gMaestra As CLS_gMaestraInfo, ByVal ConexionFenreVik As String) As String
        Dim table As String = m_gMaestraDAL.InsertarNominaWsFenreVik(gMaestra, ConexionFenreVik)
        Return table
    End Function

#Region "VerifyDefaultFunctions"

    ''' <summary>
    ''' Creates or updates two scalar SQL functions on ConnectionString. FN_GETMONTH_NUMNAME turns a
    ''' month name or number into a sortable label, and FN_GETVALUECONVERTED gives an amount its
    ''' sign and currency conversion. Each is written as ALTER when an object of that name exists
    ''' and as CREATE otherwise, so the method can run again. They go as two separate batches
    ''' because SQL Server requires CREATE or ALTER FUNCTION to be the only statement in its batch.
    ''' </summary>
    Public Overridable Sub VerifyDefaultFunctions()

        'FN_GETMONTH_NUMNAME
        Dim CreateFunction As New System.Text.StringBuilder
        Dim FunctionName As String = "FN_GETMONTH_NUMNAME"
        ' VerifyIfFuncionExist decides between ALTER and CREATE, because CREATE on an existing
        ' function would fail.
        Dim AvoidErrors As String = If(VerifyIfFuncionExist(FunctionName), "ALTER", "CREATE")

        ' The keyword slot takes ALTER or CREATE; the rest of the definition is identical either
        ' way.
        CreateFunction.AppendLine(String.Format("{0} FUNCTION {1}(@MM NVARCHAR(20))", AvoidErrors, FunctionName))
        CreateFunction.AppendLine("RETURNS NVARCHAR(20)")
        CreateFunction.AppendLine("AS")
        CreateFunction.AppendLine("BEGIN")
        ' UPPER makes the names case-insensitive, so marzo, Marzo and 3 all give 03-Marzo, while a
        ' padded 03 matches no case and gives 99-INDEFINIDO. The two-digit prefix makes the labels
        ' sort in calendar order as text.
        CreateFunction.AppendLine("RETURN CASE UPPER(@MM) WHEN 'ENERO' Then '01-Enero' WHEN 'FEBRERO' THEN '02-Febrero' WHEN 'MARZO' THEN '03-Marzo' WHEN 'ABRIL' THEN '04-Abril' 
						    WHEN 'MAYO' THEN '05-Mayo' WHEN 'JUNIO' THEN '06-Junio' WHEN 'JULIO' THEN '07-Julio' WHEN 'AGOSTO' THEN '08-Agosto' 
						    WHEN 'SEPTIEMBRE' THEN '09-Septiembre' WHEN 'OCTUBRE' THEN '10-Octubre' WHEN 'NOVIEMBRE' THEN '11-Noviembre' WHEN 'DICIEMBRE' THEN '12-Diciembre'
						    WHEN '1' Then '01-Enero' WHEN '2' THEN '02-Febrero' WHEN '3' THEN '03-Marzo' WHEN '4' THEN '04-Abril' 
						    WHEN '5' THEN '05-Mayo' WHEN '6' THEN '06-Junio' WHEN '7' THEN '07-Julio' WHEN '8' THEN '08-Agosto' 
						    WHEN '9' THEN '09-Septiembre' WHEN '10' THEN '10-Octubre' WHEN '11' THEN '11-Noviembre' WHEN '12' THEN '12-Diciembre' 
						    ELSE '99-INDEFINIDO' END")
        CreateFunction.AppendLine("END")
        ' Runs as its own batch. This method has no Try, so an SQL error here propagates to the
        ' caller and the second function is not attempted.
        PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(CreateFunction.ToString, Me.ConnectionString)

        'FN_GETVALUECONVERTED
        Dim CreateFunction2 As New System.Text.StringBuilder
        FunctionName = "FN_GETVALUECONVERTED"
        ' Checked again for the second function, independently of the first result.
        AvoidErrors = If(VerifyIfFuncionExist(FunctionName), "ALTER", "CREATE")

        ' @ORIGEN and @TIPO are NVARCHAR(20), so longer arguments are truncated; Recibos de
        ' Nómina, at 17 characters, fits.
        CreateFunction2.AppendLine(String.Format("{0} FUNCTION {1}(@ORIGEN NVARCHAR(20), @TIPO NVARCHAR(20), @MONEDA NVARCHAR(10), @TIPOCAMBIO FLOAT, @VALOR FLOAT )", AvoidErrors, FunctionName))
        CreateFunction2.AppendLine("RETURNS FLOAT")
        CreateFunction2.AppendLine("AS")
        CreateFunction2.AppendLine("BEGIN")
        ' The sign is negative for supplier income, client expense and payroll expense. The rate
        ' is applied only when it is positive and the currency is neither MXN nor PESOS. Example:
        ' Clientes, Ingreso, USD, rate 17, value 100 gives 1700; Proveedores, Ingreso with the
        ' same currency and rate gives -1700; a NULL value gives 0.
        CreateFunction2.AppendLine("    RETURN ISNULL(@VALOR, 0) * CASE WHEN (@ORIGEN = 'Proveedores' AND @TIPO = 'Ingreso') OR 
                                                                     (@ORIGEN = 'Clientes' AND @TIPO = 'Egreso') OR 
                                                                     (@ORIGEN = 'Recibos de Nómina' AND @TIPO = 'Egreso') 
                                                                     THEN (-1) ELSE 1 END
                                                         * CASE WHEN ISNULL(@TIPOCAMBIO, 0) > 0 AND @MONEDA NOT IN ('MXN', 'PESOS') 
                                                                     THEN @TIPOCAMBIO ELSE 1 END ")
        CreateFunction2.AppendLine("END")
        ' Sent separately after the first function, again with no Try around it.
        PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(CreateFunction2.ToString, Me.ConnectionString)

    End Sub

    ''' <summary>
    ''' Checks sysobjects by name only, so any object with that name, not just a function, returns
    ''' True. The scalar 1 or 0 is converted to Boolean with CType.
    ''' </summary>
    Private Function VerifyIfFuncionExist(ByVal FunctionName As String) As Boolean
        Try
            Dim QueryScript As New System.Text.StringBuilder
            ' Single quotes in the name are doubled so it can sit inside the string literal.
            QueryScript.AppendLine("IF EXISTS (SELECT * FROM sysobjects WHERE name='" & FunctionName.Replace("'", "''") & "') BEGIN")
            QueryScript.AppendLine("SELECT 1")
            QueryScript.AppendLine("END")
            QueryScript.AppendLine("ELSE BEGIN")
            QueryScript.AppendLine("SELECT 0")
            QueryScript.AppendLine("END")
            Return CType(PROCNASA.DataAccess.SqlHelper.ExecuteScalar(QueryScript.ToString(), Me.ConnectionString), Boolean)
        Catch ex As System.Exception
            ' Rewrapped with the message only, so a connection error reaches
            ' VerifyDefaultFunctions as a plain System.Exception.
            Throw New System.Exception(ex.Message)
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Describes the template's fields in the order they are added. Every field has SectionType E
    ''' and Read_Only False, and FieldType uses the library codes NUMERO, TEXTO, FECHA and SINO.
    ''' Several fields share coordinates and TabIndex values.
    ''' </summary>
    Public Overridable Function GetTemplateFieldCollection() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
        Try
            Dim NewCollection As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection

            'Campos ocultos
            Dim TemplateField As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            ' Each block below starts from a fresh CLS_Template_Fields, so no setting carries over
            ' from the previous field.
            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 5
            TemplateField.Coord_Y = 5
            TemplateField.Description = "AgrupacionId"
            TemplateField.FieldName = "AgrupacionId"
            TemplateField.FieldType = "NUMERO"
            TemplateField.Hide = True
            TemplateField.Length = 100
            ' Letters A to E go to AgrupacionId, IdPDF, Iva, Subtotal and Total in that order;
            ' every other field has an empty Letter.
            TemplateField.Letter = "A"
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 1
            TemplateField.Width = 112
            NewCollection.Add(TemplateField)

            ' TipoComprobante is hidden, with length 255 and the same position and tab index as
            ' AgrupacionId.
            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 5
            TemplateField.Coord_Y = 5
            TemplateField.Description = "TipoComprobante"
            TemplateField.FieldName = "TipoComprobante"
            TemplateField.FieldType = "TEXTO"
            TemplateField.Hide = True
            TemplateField.Length = 255
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 1
            TemplateField.Width = 112
            NewCollection.Add(TemplateField)

            ' FechaTimbrado is the date CambiarTipoFecha reads for Fecha de Timbrado. It is
            ' visible, with tab index 2.
            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 305
            TemplateField.Coord_Y = 23
            TemplateField.Description = "FechaTimbrado"
            TemplateField.FieldName = "FechaTimbrado"
            TemplateField.FieldType = "FECHA"
            TemplateField.Hide = False
            TemplateField.Length = 100
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 2
            TemplateField.Width = 112
            NewCollection.Add(TemplateField)

            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 95
            TemplateField.Description = "Folio"
            TemplateField.FieldName = "Folio"
            TemplateField.FieldType = "TEXTO"
            TemplateField.Hide = False
            TemplateField.Length = 100
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 3
            TemplateField.Width = 112
            NewCollection.Add(TemplateField)

            ' IdPDF holds the attachment ID that Save writes after storing the PDF. It is hidden.
            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 5
            TemplateField.Coord_Y = 65
            TemplateField.Description = "IdPDF"
            TemplateField.FieldName = "IdPDF"
            TemplateField.FieldType = "NUMERO"
            TemplateField.Hide = True
            TemplateField.Length = 100
            TemplateField.Letter = "B"
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 4
            TemplateField.Width = 112
            NewCollection.Add(TemplateField)

            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            ' Iva, Subtotal and Total are the visible numeric fields, with letters C, D and E.
            TemplateField.Coord_X = 306
            TemplateField.Coord_Y = 118
            TemplateField.Description = "Iva"
            TemplateField.FieldName = "Iva"
            TemplateField.FieldType = "NUMERO"
            TemplateField.Hide = False
            TemplateField.Length = 100
            TemplateField.Letter = "C"
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 5
            TemplateField.Width = 112
            NewCollection.Add(TemplateField)

            ' Origen is visible text. Its values are the ones the Origen defaults and the SQL
            ' functions above test against.
            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 25
            TemplateField.Description = "Origen"
            TemplateField.FieldName = "Origen"
            TemplateField.FieldType = "TEXTO"
            TemplateField.Hide = False
            TemplateField.Length = 100
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 6
            TemplateField.Width = 112
            NewCollection.Add(TemplateField)

            ' RazonSocialEmisor and RazonSocialReceptor share position 305, 300 and are wider, at
            ' 250, than the usual 112.
            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 305
            TemplateField.Coord_Y = 300
            TemplateField.Description = "RazonSocialEmisor"
            TemplateField.FieldName = "RazonSocialEmisor"
            TemplateField.FieldType = "TEXTO"
            TemplateField.Hide = False
            TemplateField.Length = 255
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 7
            TemplateField.Width = 250
            NewCollection.Add(TemplateField)

            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 305
            TemplateField.Coord_Y = 300
            TemplateField.Description = "RazonSocialReceptor"
            TemplateField.FieldName = "RazonSocialReceptor"
            TemplateField.FieldType = "TEXTO"
            TemplateField.Hide = False
            TemplateField.Length = 255
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 8
            TemplateField.Width = 250
            NewCollection.Add(TemplateField)

            ' The RFC fields allow 300 characters and use width 170.
            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 47
            TemplateField.Description = "RFCEmisor"
            TemplateField.FieldName = "RFCEmisor"
            TemplateField.FieldType = "TEXTO"
            TemplateField.Hide = False
            TemplateField.Length = 300
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 9
            TemplateField.Width = 170
            NewCollection.Add(TemplateField)

            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 71
            TemplateField.Description = "RFCReceptor"
            TemplateField.FieldName = "RFCReceptor"
            TemplateField.FieldType = "TEXTO"
            TemplateField.Hide = False
            TemplateField.Length = 300
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 10
            TemplateField.Width = 170
            NewCollection.Add(TemplateField)

            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 117
            TemplateField.Description = "Serie"
            TemplateField.FieldName = "Serie"
            TemplateField.FieldType = "TEXTO"
            TemplateField.Hide = False
            TemplateField.Length = 100
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            ' TabIndex jumps from 10 to 12 here; no field uses 11.
            TemplateField.TabIndex = 12
            TemplateField.Width = 112
            NewCollection.Add(TemplateField)

            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 306
            TemplateField.Coord_Y = 95
            TemplateField.Description = "Subtotal"
            TemplateField.FieldName = "Subtotal"
            TemplateField.FieldType = "NUMERO"
            TemplateField.Hide = False
            TemplateField.Length = 100
            TemplateField.Letter = "D"
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 13
            TemplateField.Width = 112
            NewCollection.Add(TemplateField)

            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 306
            TemplateField.Coord_Y = 141
            TemplateField.Description = "Total"
            TemplateField.FieldName = "Total"
            TemplateField.FieldType = "NUMERO"
            TemplateField.Hide = False
            TemplateField.Length = 100
            TemplateField.Letter = "E"
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 14
            TemplateField.Width = 112
            NewCollection.Add(TemplateField)

            ' UUID is the visible key that GetMaestraOutputFileName falls back to. The Xml field
            ' after it is hidden, 4000 long, and shares its position and tab index.
            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 180
            TemplateField.Description = "UUID"
            TemplateField.FieldName = "UUID"
            TemplateField.FieldType = "TEXTO"
            TemplateField.Hide = False
            TemplateField.Length = 300
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 15
            TemplateField.Width = 420
            NewCollection.Add(TemplateField)

            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 180
            TemplateField.Description = "Xml"
            TemplateField.FieldName = "Xml"
            TemplateField.FieldType = "TEXTO"
            TemplateField.Hide = True
            TemplateField.Length = 4000
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 15
            TemplateField.Width = 420
            NewCollection.Add(TemplateField)

            ' The Anio and Mes fields hold the period. CambiarTipoFecha sets the entity's Año and
            ' Mes, with Mes holding the Spanish month name from GetNombreMes.
            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 200
            TemplateField.Description = "Anio"
            TemplateField.FieldName = "Anio"
            TemplateField.FieldType = "NUMERO"
            TemplateField.Hide = True
            TemplateField.Length = 255
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 15
            TemplateField.Width = 150
            NewCollection.Add(TemplateField)

            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 200
            TemplateField.Description = "Mes"
            TemplateField.FieldName = "Mes"
            TemplateField.FieldType = "TEXTO"
            TemplateField.Hide = True
            TemplateField.Length = 255
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 15
            TemplateField.Width = 150
            NewCollection.Add(TemplateField)

            ' Cancelado is numeric and hidden.
            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 200
            TemplateField.Description = "Cancelado"
            TemplateField.FieldName = "Cancelado"
            TemplateField.FieldType = "NUMERO"
            TemplateField.Hide = True
            TemplateField.Length = 255
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 15
            TemplateField.Width = 150
            NewCollection.Add(TemplateField)

            ' Moneda is text and TipoCambio numeric, matching the argument types of @MONEDA and
            ' @TIPOCAMBIO in FN_GETVALUECONVERTED.
            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 200
            TemplateField.Description = "Moneda"
            TemplateField.FieldName = "Moneda"
            TemplateField.FieldType = "TEXTO"
            TemplateField.Hide = True
            TemplateField.Length = 255
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 15
            TemplateField.Width = 150
            NewCollection.Add(TemplateField)

            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 200
            TemplateField.Description = "TipoCambio"
            TemplateField.FieldName = "TipoCambio"
            TemplateField.FieldType = "NUMERO"
            TemplateField.Hide = True
            TemplateField.Length = 255
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 15
            TemplateField.Width = 150
            NewCollection.Add(TemplateField)

            ' Informacion is hidden text of up to 4000 characters.
            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 200
            TemplateField.Description = "Informacion"
            TemplateField.FieldName = "Informacion"
            TemplateField.FieldType = "TEXTO"
            TemplateField.Hide = True
            TemplateField.Length = 4000
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 15
            TemplateField.Width = 150
            NewCollection.Add(TemplateField)

            ' IsValid is stored as NUMERO, not SINO.
            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 200
            TemplateField.Description = "IsValid"
            TemplateField.FieldName = "IsValid"
            TemplateField.FieldType = "NUMERO"
            TemplateField.Hide = True
            TemplateField.Length = 255
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 15
            TemplateField.Width = 150
            NewCollection.Add(TemplateField)

            ' The payroll fields ClaveNomina, TipoNomina, PeriodicidadPago and FechaPago are
            ' hidden and share tab index 16.
            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 200
            TemplateField.Description = "ClaveNomina"
            TemplateField.FieldName = "ClaveNomina"
            TemplateField.FieldType = "TEXTO"
            TemplateField.Hide = True
            TemplateField.Length = 300
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 16
            TemplateField.Width = 150
            NewCollection.Add(TemplateField)

            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 200
            TemplateField.Description = "TipoNomina"
            TemplateField.FieldName = "TipoNomina"
            TemplateField.FieldType = "TEXTO"
            TemplateField.Hide = True
            TemplateField.Length = 300
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 16
            TemplateField.Width = 150
            NewCollection.Add(TemplateField)

            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 200
            TemplateField.Description = "PeriodicidadPago"
            TemplateField.FieldName = "PeriodicidadPago"
            TemplateField.FieldType = "TEXTO"
            TemplateField.Hide = True
            TemplateField.Length = 300
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 16
            TemplateField.Width = 150
            NewCollection.Add(TemplateField)

            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 200
            TemplateField.Description = "FechaPago"
            TemplateField.FieldName = "FechaPago"
            TemplateField.FieldType = "FECHA"
            TemplateField.Hide = True
            TemplateField.Length = 300
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 16
            TemplateField.Width = 150
            NewCollection.Add(TemplateField)

            ' PolizaGenerada is the only SINO field. FechaGeneracionPoliza follows it at tab index
            ' 25.
            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 220
            TemplateField.Description = "PolizaGenerada"
            TemplateField.FieldName = "PolizaGenerada"
            TemplateField.FieldType = "SINO"
            TemplateField.Hide = True
            TemplateField.Length = 50
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 20
            TemplateField.Width = 112
            NewCollection.Add(TemplateField)

            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 240
            TemplateField.Description = "FechaGeneracionPoliza"
            TemplateField.FieldName = "FechaGeneracionPoliza"
            TemplateField.FieldType = "FECHA"
            TemplateField.Hide = True
            TemplateField.Length = 50
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 25
            TemplateField.Width = 112
            NewCollection.Add(TemplateField)


            ' FechaFacturacion is the date CambiarTipoFecha uses for any type other than Fecha de
            ' Timbrado. It is hidden.
            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 200
            TemplateField.Description = "FechaFacturacion"
            TemplateField.FieldName = "FechaFacturacion"
            TemplateField.FieldType = "FECHA"
            TemplateField.Hide = True
            TemplateField.Length = 300
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 16
            TemplateField.Width = 150
            NewCollection.Add(TemplateField)

            ' CanceladoContabilizado is numeric and hidden, at tab index 16 like the payroll
            ' fields.
            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 200
            TemplateField.Description = "CanceladoContabilizado"
            TemplateField.FieldName = "CanceladoContabilizado"
            TemplateField.FieldType = "NUMERO"
            TemplateField.Hide = True
            TemplateField.Length = 300
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 16
            TemplateField.Width = 150
            NewCollection.Add(TemplateField)

            ' AcuseCancelado is hidden text of up to 4000 characters.
            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 220
            TemplateField.Description = "AcuseCancelado"
            TemplateField.FieldName = "AcuseCancelado"
            TemplateField.FieldType = "TEXTO"
            TemplateField.Hide = True
            TemplateField.Length = 4000
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 17
            TemplateField.Width = 420
            NewCollection.Add(TemplateField)

            ' Descuento, ISHPorcentaje and ISHImporte are visible numbers, each placed 20 lower in
            ' Coord_Y than the one before.
            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 240
            TemplateField.Description = "Descuento"
            TemplateField.FieldName = "Descuento"
            TemplateField.FieldType = "NUMERO"
            TemplateField.Hide = False
            TemplateField.Length = 100
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 18
            TemplateField.Width = 112
            NewCollection.Add(TemplateField)

            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 260
            TemplateField.Description = "ISHPorcentaje"
            TemplateField.FieldName = "ISHPorcentaje"
            TemplateField.FieldType = "NUMERO"
            TemplateField.Hide = False
            TemplateField.Length = 100
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 19
            TemplateField.Width = 112
            NewCollection.Add(TemplateField)

            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 280
            TemplateField.Description = "ISHImporte"
            TemplateField.FieldName = "ISHImporte"
            TemplateField.FieldType = "NUMERO"
            TemplateField.Hide = False
            TemplateField.Length = 100
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 20
            TemplateField.Width = 112
            NewCollection.Add(TemplateField)

            ' Sucursal is NUMERO with length 50 and shares tab index 25 with Version.
            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 300
            TemplateField.Description = "Sucursal"
            TemplateField.FieldName = "Sucursal"
            TemplateField.FieldType = "NUMERO"
            TemplateField.Hide = False
            TemplateField.Length = 50
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 25
            TemplateField.Width = 112
            NewCollection.Add(TemplateField)

            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 320
            TemplateField.Description = "Version"
            TemplateField.FieldName = "Version"
            TemplateField.FieldType = "TEXTO"
            TemplateField.Hide = False
            TemplateField.Length = 50
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 25
            TemplateField.Width = 112
            NewCollection.Add(TemplateField)

            ' FormaDePago and MetodoDePago are visible text of 50 characters.
            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 341
            TemplateField.Description = "FormaDePago"
            TemplateField.FieldName = "FormaDePago"
            TemplateField.FieldType = "TEXTO"
            TemplateField.Hide = False
            TemplateField.Length = 50
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 30
            TemplateField.Width = 112
            NewCollection.Add(TemplateField)

            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 362
            TemplateField.Description = "MetodoDePago"
            TemplateField.FieldName = "MetodoDePago"
            TemplateField.FieldType = "TEXTO"
            TemplateField.Hide = False
            TemplateField.Length = 50
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 35
            TemplateField.Width = 112
            NewCollection.Add(TemplateField)

            ' The SAT status fields are visible text, and FechaIniSAT and FechaActualizacionSAT
            ' are typed TEXTO rather than FECHA.
            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 380
            TemplateField.Description = "EstatusSAT"
            TemplateField.FieldName = "EstatusSAT"
            TemplateField.FieldType = "TEXTO"
            TemplateField.Hide = False
            TemplateField.Length = 50
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 36
            TemplateField.Width = 112
            NewCollection.Add(TemplateField)

            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 400
            TemplateField.Description = "FechaIniSAT"
            TemplateField.FieldName = "FechaIniSAT"
            TemplateField.FieldType = "TEXTO"
            TemplateField.Hide = False
            TemplateField.Length = 50
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 37
            TemplateField.Width = 112
            NewCollection.Add(TemplateField)

            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 420
            TemplateField.Description = "FechaActualizacionSAT"
            TemplateField.FieldName = "FechaActualizacionSAT"
            TemplateField.FieldType = "TEXTO"
            TemplateField.Hide = False
            TemplateField.Length = 50
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 38
            TemplateField.Width = 112
            NewCollection.Add(TemplateField)

            ' MontoPago is a visible number.
            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 440
            TemplateField.Description = "MontoPago"
            TemplateField.FieldName = "MontoPago"
            TemplateField.FieldType = "NUMERO"
            TemplateField.Hide = False
            TemplateField.Length = 50
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 39
            TemplateField.Width = 112
            NewCollection.Add(TemplateField)

            ' FechaCancelacion and FechaCambioEstatus are hidden dates at tab indexes 40 and 41.
            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 460
            TemplateField.Description = "FechaCancelacion"
            TemplateField.FieldName = "FechaCancelacion"
            TemplateField.FieldType = "FECHA"
            TemplateField.Hide = True
            TemplateField.Length = 300
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 40
            TemplateField.Width = 150
            NewCollection.Add(TemplateField)

            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 480
            TemplateField.Description = "FechaCambioEstatus"
            TemplateField.FieldName = "FechaCambioEstatus"
            TemplateField.FieldType = "FECHA"
            TemplateField.Hide = True
            TemplateField.Length = 300
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 41
            TemplateField.Width = 150
            NewCollection.Add(TemplateField)

            ' LugarExpedicion allows 500 characters.
            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 500
            TemplateField.Description = "LugarExpedicion"
            TemplateField.FieldName = "LugarExpedicion"
            TemplateField.FieldType = "TEXTO"
            TemplateField.Hide = False
            TemplateField.Length = 500
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 42
            TemplateField.Width = 112
            NewCollection.Add(TemplateField)

            ' Observaciones1 and Observaciones2 allow 5000 characters; the next three allow 500.
            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 520
            TemplateField.Description = "Observaciones1"
            TemplateField.FieldName = "Observaciones1"
            TemplateField.FieldType = "TEXTO"
            TemplateField.Hide = False
            TemplateField.Length = 5000
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 43
            TemplateField.Width = 112
            NewCollection.Add(TemplateField)

            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 540
            TemplateField.Description = "Observaciones2"
            TemplateField.FieldName = "Observaciones2"
            TemplateField.FieldType = "TEXTO"
            TemplateField.Hide = False
            TemplateField.Length = 5000
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 44
            TemplateField.Width = 112
            NewCollection.Add(TemplateField)

            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 560
            TemplateField.Description = "Observaciones3"
            TemplateField.FieldName = "Observaciones3"
            TemplateField.FieldType = "TEXTO"
            TemplateField.Hide = False
            TemplateField.Length = 500
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 45
            TemplateField.Width = 112
            NewCollection.Add(TemplateField)

            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 580
            TemplateField.Description = "Observaciones4"
            TemplateField.FieldName = "Observaciones4"
            TemplateField.FieldType = "TEXTO"
            TemplateField.Hide = False
            TemplateField.Length = 500
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 46
            TemplateField.Width = 112
            NewCollection.Add(TemplateField)

            TemplateField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            TemplateField.Coord_X = 0
            TemplateField.Coord_Y = 600
            TemplateField.Description = "Observaciones5"
            TemplateField.FieldName = "Observaciones5"
            TemplateField.FieldType = "TEXTO"
            TemplateField.Hide = False
            TemplateField.Length = 500
            TemplateField.Letter = ""
            TemplateField.Read_Only = False
            TemplateField.SectionType = "E"c
            TemplateField.TabIndex = 47
            TemplateField.Width = 112
            NewCollection.Add(TemplateField)

            ' The collection becomes the Fields of the template that GetBookStructure builds.
            Return NewCollection
        Catch ex As Exception
            ' Rewrapped with the message only, unlike GetBookStructure, which keeps the inner
            ' exception.
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Builds the book's structure from three parts: a book info named m_BookName and marked
    ''' IsForModule, a template described by m_BookName with the fields from
    ''' GetTemplateFieldCollection and version m_Version, and the given assembly name. Unlike most
    ''' wrappers here, a failure is rethrown with the original exception kept as InnerException.
    ''' </summary>
    Public Overridable Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBOOK.BusinessLayer.CLS_BookStructure
        Dim NewBookStructure As CoreFoundation.eBOOK.BusinessLayer.CLS_BookStructure = Nothing
        Try
            Dim NewBook As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            NewBook.Description = "Tabla maestra de zalrevik"
            NewBook.IsForModule = True
            NewBook.Name = Me.m_BookName

            Dim NewTemplate As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template
            NewTemplate.Description = Me.m_BookName
            ' Overridable, so a derived class that changes GetTemplateFieldCollection changes the
            ' template built here.
            NewTemplate.Fields = Me.GetTemplateFieldCollection
            NewTemplate.Version = Me.m_Version
            NewBookStructure = New CoreFoundation.eBOOK.BusinessLayer.CLS_BookStructure(AssemblyName, NewBook, "Tabla maestra de zalrevik", NewTemplate)
        Catch ex As Exception
            Throw New Exception(String.Format("GetBookStructure: {0}", ex.Message), ex)
        End Try
        ' Nothing would come back only if construction threw, and that path rethrows, so callers
        ' receive either a structure or an exception.
        Return NewBookStructure
    End Function

End Class
End Namespace
