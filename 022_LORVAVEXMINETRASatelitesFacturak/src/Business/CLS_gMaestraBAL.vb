' Business-layer facade over CLS_gMaestraDAL for the gMaestra book. It forwards record reads,
' saves, deletes and imports to the DAL, and when a new record is inserted it also attaches the
' PDF that sits beside the source XML file. It also registers stored reports, their filter
' questions, layout attachments, a dashboard and an OLAP cube over those records. Every
' registration follows one order: look the report up by name, reuse or replace the record, rewrite
' its SQL and filters, save when the update flag allows, and return the Id. Separately, it
' installs two SQL scalar functions, runs a background import that reports through a callback, and
' describes the book's template fields for GetBookStructure.
Imports LORVAVEX.PROCNASA.DataAccess
Imports System.Text
Imports LORVAVEX.PROCNASA.BackgroundTask
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity


Namespace Business
    ''' <summary>
    ''' One CLS_gMaestraDAL is created in the constructor and exposed both through the private field
    ''' and the public gMaestraDAL property. Methods reach it sometimes by the field and sometimes
    ''' by the property. If a caller assigns another object to gMaestraDAL after construction, calls
    ''' are split between two DAL instances, and ConnectionString still reads and writes only the
    ''' field's instance. Overridable members mark the points a subclass may replace.
    ''' </summary>
    Public Class CLS_gMaestraBAL
        Public Const m_BookDescription As String = ""
        ''' <summary>
        ''' Copied into CLS_Template.Version by GetBookStructure. Changing it changes the version
        ''' text carried by the template that is built for this book.
        ''' </summary>
        Public Const m_Version As String = "4.4.6.4"
        ''' <summary>
        ''' Used as both the book's Name and the template's Description in GetBookStructure, so the
        ''' two always carry the same text.
        ''' </summary>
        Public Const m_BookName As String = "gMaestra"

        ''' <summary>
        ''' Each pair names one stored report in two variants. Most builders below pass Satellite 0
        ''' to get the _GDT or _GDTA name and use the _AUD name for any other value. The Pagos,
        ''' Facturas_Pagos, Comprobantes and ReporteFacturasDetallado builders map only 0 and 1 and
        ''' leave the name empty otherwise. The name is the key given to CLS_ReportBAL.GetReport, so
        ''' renaming a constant makes the next call start a fresh record instead of reusing the
        ''' stored one.
        ''' </summary>
        Public Const GetGenericPaymentsReportName_GDTA As String = "Zalrevik_GetGenericPayments"
        Public Const GetGenericPaymentsReportName_AUD As String = "AuditaNET_GetGenericPayments"
        Public Const GetGenericRecibosDuplicadosName_GDT As String = "Zalrevik_RecibosDuplicados"
        Public Const GetGenericRecibosDuplicadosName_AUD As String = "AuditaNET_RecibosDuplicados"
        Public Const GetGenericNomiExcelName_GDT As String = "Zalrevik_NomiExcel"
        Public Const GetGenericNomiExcelName_AUD As String = "AuditaNET_NomiExcel"
        Public Const GetGenericPagosProveedores_GDT As String = "Zalrevik_ComplementosPagosRecibidos"
        Public Const GetGenericPagosProveedores_AUD As String = "AuditaNET_ComplementosPagosRecibidos"
        Public Const GetGenericPagosClientes_GDT As String = "Zalrevik_ComplementosPagosEmitidos"
        Public Const GetGenericPagosClientes_AUD As String = "AuditaNET_ComplementosPagosEmitidos"
        Public Const GetGenericComprobantes_AUD As String = "AuditaNET_Comprobantes"
        Public Const GetGenericComprobantes_GDT As String = "Zalrevik_Comprobantes"
        ''' <summary>
        ''' This name has no satellite variant. GetOrCreateResumenMensualCancelados registers the
        ''' report under it. GetResumenMensualCancelados builds its procedure name from whatever
        ''' NombreReporte it receives, so passing this constant keeps the report and the procedure
        ''' in step.
        ''' </summary>
        Public Const ResumenMensualCanceladosReportName As String = "Zalrevik_ResumenMensualCancelados"
        Public Const GetGenericReporteFacturasDetallado_AUD As String = "AuditaNET_ReporteFacturasDetallado"
        Public Const GetGenericReporteFacturasDetallado_GDT As String = "Zalrevik_ReporteFacturasDetallado"
        ''' <summary>
        ''' These constants omit As String. The type is taken from the string literal, so they are
        ''' used interchangeably with the typed constants above.
        ''' </summary>
        Public Const GetFacturasDetallado_GDT = "Zalrevik_FacturasDetallado"
        Public Const GetFacturasDetallado_AUD = "AuditaNET_FacturasDetallado"
        Public Const GetReporteFacturasResumen_GDT = "Zalrevik_FacturasResumen"
        Public Const GetReporteFacturasResumen_AUD = "AuditaNET_FacturasResumen"
        Public Const GetReporteGetVentasCliente_100_GDT = "Zalrevik_GetVentasCliente_100"
        Public Const GetReporteGetVentasCliente_100_AUD = "AuditaNET_GetVentasCliente_100"
        Public Const GetReporteGetComprasProveedor_100_GDT = "Zalrevik_GetComprasProveedor_100"
        Public Const GetReporteGetComprasProveedor_100_AUD = "AuditaNET_GetComprasProveedor_100"
        Public Const GetReporteGetComprasProducto_100_GDT = "Zalrevik_GetComprasProducto_100"
        Public Const GetReporteGetComprasProducto_100_AUD = "AuditaNET_GetComprasProducto_100"
        Public Const GetReporteGetVentasProducto_100_GDT = "Zalrevik_GetVentasProducto_100"
        Public Const GetReporteGetVentasProducto_100_AUD = "AuditaNET_GetVentasProducto_100"
        Public Const GetReporteGetFacturasDuplicadas_GDT = "Zalrevik_GetFacturasDuplicadas"
        Public Const GetReporteGetFacturasDuplicadas_AUD = "AuditaNET_GetFacturasDuplicadas"


        ''' <summary>
        ''' The same lookup rule applies here. The AuditaNET variant has no suffix and the Zalrevik
        ''' variant ends in "_Zalrevik".
        ''' </summary>
        Public Const GetVentasAnualAuditaNET As String = "GetVentasAnual"
        Public Const GetVentasAnualZalrevik As String = "GetVentasAnual_Zalrevik"
        Public Const GetComprasAnualAuditaNET As String = "GetComprasAnual"
        Public Const GetComprasAnualZalrevik As String = "GetComprasAnual_Zalrevik"
        ''' <summary>
        ''' The 80-20 names keep their hyphen, and each is passed to GetReport exactly as written.
        ''' </summary>
        Public Const GetClientes8020Zalrevik = "GetVentasCliente80-20_Zalrevik"
        Public Const GetClientes8020AuditaNET = "GetVentasCliente80-20"
        Public Const GetProveedores8020Zalrevik = "GetComprasProveedor80-20_Zalrevik"
        Public Const GetProveedores8020AuditaNET = "GetComprasProveedor80-20"
        Public Const GetComprasProductos8020Zalrevik = "GetComprasProducto80-20_Zalrevik"
        Public Const GetComprasProductos8020AuditaNET = "GetComprasProducto80-20"
        Public Const GetIngresoVsEgresoAnualZalrevik = "IngresoVsEgresoAnual_Zalrevik"
        Public Const GetIngresoVsEgresoAnualAuditaNET = "IngresoVsEgresoAnual"
        Public Const GetVentasProductos8020Zalrevik = "GetVentasProducto80-20_Zalrevik"
        Public Const GetVentasProductos8020AuditaNET = "GetVentasProducto80-20"
        Public Const GetProductosAnual2Zalrevik = "GetProductosAnual2_Zalrevik"
        Public Const GetProductosAnual2AuditaNET = "GetProductosAnual2"
        ''' <summary>
        ''' The Rep pair names the report that GetOrCreateReportClientSuplierGeneric registers. The
        ''' Cube pair names the OLAP cube that GetCreateClientSupplierCube creates with that report
        ''' as its source.
        ''' </summary>
        Public Const GetClientSupplierRepCubeZalrevik As String = "GetResumenClientSuplier_Zalrevik"
        Public Const GetClientSupplierRepCubeAuditaNET As String = "GetResumenClientSuplier"
        Public Const GetClientSupplierCubeZalrevik As String = "ResumenAnualClientSupplier_Zalrevik"
        Public Const GetClientSupplierCubeAuditaNET As String = "ResumenAnualClientSupplier"
        ''' <summary>
        ''' A dashboard name, not a report name. GetOrCreateReportDashBoardEmpresasVsSATAnual
        ''' resolves it through CLS_DashboardBAL.GetId, and there is no satellite variant.
        ''' </summary>
        Public Const EmpresaVsSATAnual As String = "eDash_EmpresaVsSATAnual"

        ''' <summary>
        ''' Invoice-level counterparts of the Pagos names.
        ''' GetOrCreateGenericFacturasPagosProveedoresClientes chooses among them with the same
        ''' rule: an Origen equal to "Proveedores" picks the Proveedores name, and any other Origen
        ''' picks the Clientes name.
        ''' </summary>
        Public Const GetGenericFacturasPagosProveedores_GDT As String = "Zalrevik_Facturas_ComplementosPagosRecibidos"
        Public Const GetGenericFacturasPagosProveedores_AUD As String = "AuditaNET_Facturas_ComplementosPagosRecibidos"
        Public Const GetGenericFacturasPagosClientes_GDT As String = "Zalrevik_Facturas_ComplementosPagosEmitidos"
        Public Const GetGenericFacturasPagosClientes_AUD As String = "AuditaNET_Facturas_ComplementosPagosEmitidos"

        ''' <summary>
        ''' The private handle to the DAL. ConnectionString and most wrapped entity reads go through
        ''' this field rather than the property.
        ''' </summary>
        Private m_gMaestraDAL As CLS_gMaestraDAL
        ''' <summary>
        ''' Pass-through to the field's DAL connection string. ImportFromDataBase,
        ''' VerifyDefaultFunctions and VerifyIfFuncionExist use this value, so set it before calling
        ''' them. The report methods use PROCNASA.GLOBAL.CONFIG.SystemConnectionString instead.
        ''' </summary>
        Public Property ConnectionString As String
            Set(value As String)
                m_gMaestraDAL.ConnectionString = value
            End Set
            Get
                Return m_gMaestraDAL.ConnectionString
            End Get
        End Property
        ''' <summary>
        ''' The public handle. It starts as the same object as m_gMaestraDAL, and callers may
        ''' replace it.
        ''' </summary>
        Public Property gMaestraDAL As CLS_gMaestraDAL
        ''' <summary>
        ''' Creates the DAL once and points both the field and the property at it. Until a caller
        ''' replaces gMaestraDAL, every method reaches the same instance.
        ''' </summary>
        Public Sub New()
            m_gMaestraDAL = New CLS_gMaestraDAL
            Me.gMaestraDAL = m_gMaestraDAL
        End Sub

        ''' <summary>
        ''' The XML lookup has an Integer-ID overload and a UUID-string overload, and overload
        ''' resolution picks one by argument type. Both forward straight to the DAL with no Try
        ''' block, so DAL exceptions reach the caller unchanged.
        ''' </summary>
        Public Function GetXML(gMaestraID As Integer) As String
            Return gMaestraDAL.GetXML(gMaestraID)
        End Function
        ''' <summary>
        ''' Takes the UUID as text, like the UUID overload of GetXML, but calls the DAL's
        ''' GetGenericXML.
        ''' </summary>
        Public Function GetGenericXML(gMaestraUUID As String) As String
            Return gMaestraDAL.GetGenericXML(gMaestraUUID)
        End Function
        Public Function GetXML(UUID As String) As String
            Return gMaestraDAL.GetXML(UUID)
        End Function
        ''' <summary>
        ''' The cancellation acknowledgement is also looked up by numeric Id or by UUID string.
        ''' These lookups are unwrapped, like the XML lookups.
        ''' </summary>
        Public Function GetAcuseCancelado(gMaestraID As Integer) As String
            Return gMaestraDAL.GetAcuseCancelado(gMaestraID)
        End Function
        Public Function GetAcuseCancelado(UUID As String) As String
            Return gMaestraDAL.GetAcuseCancelado(UUID)
        End Function
        ''' <summary>
        ''' The GetEntityObjects wrappers catch any DAL exception and throw a new Exception that
        ''' carries only the message. Callers lose the original exception type, its stack trace and
        ''' any inner exception, so catch Exception rather than a specific type around these calls.
        ''' </summary>
        Public Function GetEntityObjects(Row As DataRow) As CLS_gMaestraInfo
            Try
                Return m_gMaestraDAL.GetEntityObjects(Row)
            Catch Ex As Exception
                Throw New Exception(Ex.Message())
            End Try
        End Function
        ''' <summary>
        ''' The FieldName overloads pass the caller's CLS_gMaestraInfo.FieldNames to the DAL
        ''' unchanged. They call through the gMaestraDAL property, not the field.
        ''' </summary>
        Public Function GetEntityObjects(Row As DataRow, FieldName As CLS_gMaestraInfo.FieldNames) As CLS_gMaestraInfo
            Try
                Return Me.gMaestraDAL.GetEntityObjects(Row, FieldName)
            Catch Ex As Exception
                Throw New Exception(Ex.Message())
            End Try
        End Function
        ''' <summary>
        ''' Overridable single-record lookup by numeric Id. ExistComprobante does not call it;
        ''' ExistComprobante goes through GetComprobanteId.
        ''' </summary>
        Public Overridable Function GetEntityObjects(Id As Integer) As CLS_gMaestraInfo
            Try
                Return m_gMaestraDAL.GetEntityObjects(Id)
            Catch Ex As Exception
                Throw New Exception(Ex.Message())
            End Try
        End Function

        ''' <summary>
        ''' Origen is passed as text. The DAL decides how the value is split or quoted.
        ''' </summary>
        Public Function GetEntityObjects(Origen As String) As List(Of CLS_gMaestraInfo)
            Try
                Return m_gMaestraDAL.GetEntityObjects(Origen)
            Catch Ex As Exception
                Throw New Exception(Ex.Message())
            End Try
        End Function
        ''' <summary>
        ''' The FieldName variant of the Origen list query, going through the property.
        ''' </summary>
        Public Function GetEntityObjects(Origen As String, FieldName As CLS_gMaestraInfo.FieldNames) As List(Of CLS_gMaestraInfo)
            Try
                Return Me.gMaestraDAL.GetEntityObjects(Origen, FieldName)
            Catch Ex As Exception
                Throw New Exception(Ex.Message())
            End Try
        End Function
        ''' <summary>
        ''' Date-range query. FechaInicial and FechaFinal are forwarded unchanged, so whether the
        ''' bounds are inclusive is decided by the DAL.
        ''' </summary>
        Public Function GetEntityObjectsByFechas(FechaInicial As Date, FechaFinal As Date) As List(Of CLS_gMaestraInfo)
            Try
                Return m_gMaestraDAL.GetEntityObjectsByFechas(FechaInicial, FechaFinal)
            Catch Ex As Exception
                Throw New Exception(Ex.Message())
            End Try
        End Function

        ''' <summary>
        ''' The default Origen lists the three origins comma-separated and without quotes. This
        ''' method forwards to the DAL method spelled GetEntityObjectsbyFechas2.
        ''' </summary>
        Public Function GetEntityObjectsByFechas2(FechaInicial As Date, FechaFinal As Date, FieldName As CLS_gMaestraInfo.FieldNames, Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As List(Of CLS_gMaestraInfo)
            Try
                Return m_gMaestraDAL.GetEntityObjectsbyFechas2(FechaInicial, FechaFinal, FieldName, Origen)
            Catch Ex As Exception
                Throw New Exception(Ex.Message())
            End Try
        End Function
        ''' <summary>
        ''' The FieldName date-range overload, reached through the property.
        ''' </summary>
        Public Function GetEntityObjectsByFechas(FechaInicial As Date, FechaFinal As Date, FieldName As CLS_gMaestraInfo.FieldNames) As List(Of CLS_gMaestraInfo)
            Try
                Return gMaestraDAL.GetEntityObjectsByFechas(FechaInicial, FechaFinal, FieldName)
            Catch Ex As Exception
                Throw New Exception(Ex.Message())
            End Try
        End Function
        ''' <summary>
        ''' This default Origen wraps each origin in single quotes, unlike the unquoted default of
        ''' the FieldName overload that follows. A caller supplying its own Origen should use the
        ''' form of the overload it calls. Mes is text, and IncludeXML is forwarded unchanged.
        ''' </summary>
        Public Function GetEntityObjectsbyMesAño(Mes As String, Anio As Integer, IncludeXML As Boolean, Optional Origen As String = "'Clientes','Proveedores','Recibos de Nómina'") As List(Of CLS_gMaestraInfo)
            Try
                Return m_gMaestraDAL.GetEntityObjectsbyMesAño(Mes, Anio, IncludeXML, Origen)
            Catch Ex As Exception
                Throw New Exception(Ex.Message())
            End Try
        End Function

        ''' <summary>
        ''' The FieldName month query. Its default Origen is unquoted and comma-separated.
        ''' </summary>
        Public Function GetEntityObjectsbyMesAño(Mes As String, Anio As Integer, IncludeXML As Boolean, FieldName As CLS_gMaestraInfo.FieldNames, Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As List(Of CLS_gMaestraInfo)
            Try
                Return Me.gMaestraDAL.GetEntityObjectsbyMesAño(Mes, Anio, IncludeXML, FieldName, Origen)
            Catch Ex As Exception
                Throw New Exception(Ex.Message())
            End Try
        End Function

        ''' <summary>
        ''' Cancelled-only counterpart of the FieldName month query, with the same argument order
        ''' and the same unquoted default.
        ''' </summary>
        Public Function GetCancelledEntityObjectsbyMesAño(Mes As String, Anio As Integer, IncludeXML As Boolean, FieldName As CLS_gMaestraInfo.FieldNames, Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As List(Of CLS_gMaestraInfo)
            Try
                Return Me.gMaestraDAL.GetCancelledEntityObjectsbyMesAño(Mes, Anio, IncludeXML, FieldName, Origen)
            Catch Ex As Exception
                Throw New Exception(Ex.Message())
            End Try
        End Function

        ''' <summary>
        ''' The tax and invoice-and-tax queries come in plain and 3_3 variants with identical
        ''' signatures. Each returns the DAL's DataTable and rethrows failures as a plain Exception
        ''' carrying the message only.
        ''' </summary>
        Public Function GetImpuestosbyMesAño(Mes As String, Anio As Integer, Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As DataTable
            Try
                Return Me.gMaestraDAL.GetImpuestosbyMesAño(Mes, Anio, Origen)
            Catch Ex As Exception
                Throw New Exception(Ex.Message())
            End Try
        End Function

        ''' <summary>
        ''' The 3_3 variant of the tax query. Arguments and error handling match the plain one.
        ''' </summary>
        Public Function GetImpuestosbyMesAño3_3(Mes As String, Anio As Integer, Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As DataTable
            Try
                Return Me.gMaestraDAL.GetImpuestosbyMesAño3_3(Mes, Anio, Origen)
            Catch Ex As Exception
                Throw New Exception(Ex.Message())
            End Try
        End Function

        ''' <summary>
        ''' Invoice rows together with their taxes for one month, using the same default origin list
        ''' as the tax query.
        ''' </summary>
        Public Function GetFacturasAndImpuestosbyMesAño(Mes As String, Anio As Integer, Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As DataTable
            Try
                Return Me.gMaestraDAL.GetFacturasAndImpuestosbyMesAño(Mes, Anio, Origen)
            Catch Ex As Exception
                Throw New Exception(Ex.Message())
            End Try
        End Function

        ''' <summary>
        ''' The 3_3 variant of the invoice-and-tax query.
        ''' </summary>
        Public Function GetFacturasAndImpuestosbyMesAño3_3(Mes As String, Anio As Integer, Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As DataTable
            Try
                Return Me.gMaestraDAL.GetFacturasAndImpuestosbyMesAño3_3(Mes, Anio, Origen)
            Catch Ex As Exception
                Throw New Exception(Ex.Message())
            End Try
        End Function

        ''' <summary>
        ''' The Sum variants mirror the four queries above, with the same arguments and the same
        ''' unquoted default Origen.
        ''' </summary>
        Public Function GetImpuestosbyMesAñoSum(Mes As String, Anio As Integer, Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As DataTable
            Try
                Return Me.gMaestraDAL.GetImpuestosbyMesAñoSum(Mes, Anio, Origen)
            Catch Ex As Exception
                Throw New Exception(Ex.Message())
            End Try
        End Function

        ''' <summary>
        ''' The 3_3 variant of the summed tax query.
        ''' </summary>
        Public Function GetImpuestosbyMesAñoSum3_3(Mes As String, Anio As Integer, Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As DataTable
            Try
                Return Me.gMaestraDAL.GetImpuestosbyMesAñoSum3_3(Mes, Anio, Origen)
            Catch Ex As Exception
                Throw New Exception(Ex.Message())
            End Try
        End Function

        ''' <summary>
        ''' Summed invoice-and-tax query for one month.
        ''' </summary>
        Public Function GetFacturasAndImpuestosbyMesAñoSum(Mes As String, Anio As Integer, Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As DataTable
            Try
                Return Me.gMaestraDAL.GetFacturasAndImpuestosbyMesAñoSum(Mes, Anio, Origen)
            Catch Ex As Exception
                Throw New Exception(Ex.Message())
            End Try
        End Function

        ''' <summary>
        ''' The 3_3 variant of the summed invoice-and-tax query.
        ''' </summary>
        Public Function GetFacturasAndImpuestosbyMesAñoSum3_3(Mes As String, Anio As Integer, Optional Origen As String = "Clientes,Proveedores,Recibos de Nómina") As DataTable
            Try
                Return Me.gMaestraDAL.GetFacturasAndImpuestosbyMesAñoSum3_3(Mes, Anio, Origen)
            Catch Ex As Exception
                Throw New Exception(Ex.Message())
            End Try
        End Function

        ''' <summary>
        ''' Unlike the list versions, the DataTable month queries have no Try block, so DAL
        ''' exceptions reach the caller with their original type.
        ''' </summary>
        Public Function GetDTbyMesAño(Mes As String, Anio As Integer, IncludeXML As Boolean) As DataTable
            Return Me.gMaestraDAL.GetDTbyMesAño(Mes, Anio, IncludeXML)
        End Function
        ''' <summary>
        ''' The third argument here is IncludeCancelled, although it sits where the first overload
        ''' has IncludeXML. Its default Origen is quoted, like the list overload without FieldName.
        ''' </summary>
        Public Function GetDTbyMesAño(Mes As String, Anio As Integer, IncludeCancelled As Boolean, FieldName As CLS_gMaestraInfo.FieldNames, Optional Origen As String = "'Clientes','Proveedores','Recibos de Nómina'") As DataTable
            Return Me.gMaestraDAL.GetDTbyMesAño(Mes, Anio, IncludeCancelled, FieldName, Origen)
        End Function
        ''' <summary>
        ''' Connection is taken ByRef and passed straight to the DAL. The method returns the DAL's
        ''' Boolean result, and the caller keeps owning the connection.
        ''' </summary>
        Public Function GetDTbyMesAñoCalculado(Mes As String, Anio As Integer, IncludeCancelled As Boolean, Origen As String, FieldName As CLS_gMaestraInfo.FieldNames, ByRef Connection As SqlClient.SqlConnection) As Boolean
            Return Me.gMaestraDAL.GetDTbyMesAñoCalculado(Mes, Anio, IncludeCancelled, Origen, FieldName, Connection)
        End Function

        ''' <summary>
        ''' UUIDs is one string handed to the DAL as is. GetNCDtByUUIDs2 takes a TableName instead,
        ''' and the Calculado variant takes neither.
        ''' </summary>
        Public Function GetNCDtByUUIDs(Anio As Integer, Mes As Integer, UUIDs As String, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames) As DataTable
            Return Me.gMaestraDAL.GetNCDtByUUIDs(Anio, Mes, UUIDs, FieldsMaestra, FieldsComprobante)
        End Function
        ''' <summary>
        ''' The caller's SqlConnection is forwarded ByRef together with the table name and both
        ''' FieldNames maps.
        ''' </summary>
        Public Function GetNCDtByUUIDs2(Anio As Integer, Mes As Integer, TableName As String, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames, ByRef Connection As SqlClient.SqlConnection) As DataTable
            Return Me.gMaestraDAL.GetNCDtByUUIDs2(Anio, Mes, TableName, FieldsMaestra, FieldsComprobante, Connection)
        End Function
        ''' <summary>
        ''' The Calculado variant has no UUID list or table argument; only year, month, field maps
        ''' and the connection are passed.
        ''' </summary>
        Public Function GetNCDtByUUIDsCalculado(Anio As Integer, Mes As Integer, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames, ByRef Connection As SqlClient.SqlConnection) As DataTable
            Return Me.gMaestraDAL.GetNCDtByUUIDsCalculado(Anio, Mes, FieldsMaestra, FieldsComprobante, Connection)
        End Function
        ''' <summary>
        ''' Returns the DAL's totals table built on the caller's connection.
        ''' </summary>
        Public Function GetDtTotalesCalculado(ByRef Connection As SqlClient.SqlConnection) As DataTable
            Return Me.gMaestraDAL.GetDtTotalesCalculado(Connection)
        End Function
        ''' <summary>
        ''' Builds a file name from a template such as "[SERIE]_[FOLIO]" by replacing each bracketed
        ''' column token with that column's value from the record row loaded by ID. With no template
        ''' it returns the UUID, and any failure during the lookup or replacement also falls back to
        ''' the UUID.
        ''' </summary>
        Public Function GetMaestraOutputFileName(gMaestraInfo As CLS_gMaestraInfo, OutputFormat As String) As String
            ' A Nothing or empty OutputFormat skips the database read entirely.
            If String.IsNullOrEmpty(OutputFormat) Then
                Return gMaestraInfo.uuid
            Else
                Try
                    Dim OutPutFileName As String = gMaestraInfo.uuid
                    ' GetDtMaestraById loads the record by ID. If it returns no rows, Rows(0)
                    ' throws and the Catch returns the UUID.
                    Dim Dt As DataTable = Me.gMaestraDAL.GetDtMaestraById(gMaestraInfo.ID)
                    ' The UUID assigned above is overwritten here, so a template with no tokens
                    ' comes back exactly as written.
                    OutPutFileName = OutputFormat
                    For Each C As DataColumn In Dt.Columns
                        ' The token is the column name in brackets, upper-cased before
                        ' replacement. String.Replace is case-sensitive, so tokens in OutputFormat
                        ' must be written in upper case: "[SERIE]" matches column Serie, but
                        ' "[Serie]" stays in the name untouched.
                        Dim Formula As String = String.Format("[{0}]", C.ColumnName)
                        Dim Fecha As Date
                        ' Every column of the row is tried, including ones whose token is absent
                        ' from the template. Those leave the name unchanged.
                        Dim ValorFormula As String = Dt.Rows(0).Item(C.ColumnName).ToString()
                        ' Any value Date.TryParse accepts is formatted as yyyy/MM/dd and then
                        ' stripped of slashes, so a date column contributes eight digits in year,
                        ' month, day order. Values that do not parse are used as their trimmed
                        ' text.
                        If Date.TryParse(ValorFormula, Fecha) Then
                            ValorFormula = Fecha.ToString("yyyy/MM/dd")
                            ValorFormula = ValorFormula.Replace("/", "")
                        End If
                        ' Worked example: with OutputFormat "[SERIE]_[FOLIO]", Serie "A" and Folio
                        ' "102", the Serie pass gives "A_[FOLIO]" and the Folio pass gives
                        ' "A_102".
                        OutPutFileName = OutPutFileName.Replace(Formula.ToString().Trim().ToUpper(), ValorFormula.ToString().Trim)
                    Next
                    Return OutPutFileName
                Catch Ex As Exception
                    ' Any exception, including a missing row or a failing DAL call, yields the
                    ' UUID as the name.
                    Return gMaestraInfo.uuid
                End Try

            End If
        End Function
        ''' <summary>
        ''' The year queries forward without a Try block, so exceptions propagate unchanged.
        ''' </summary>
        Public Function GetEntityObjectsbyAño(Anio As Integer) As List(Of CLS_gMaestraInfo)
            Return gMaestraDAL.GetEntityObjectsbyAño(Anio)
        End Function
        Public Function GetEntityObjectsbyAño(Anio As Integer, FieldName As CLS_gMaestraInfo.FieldNames) As List(Of CLS_gMaestraInfo)
            Return gMaestraDAL.GetEntityObjectsbyAño(Anio, FieldName)
        End Function
        ''' <summary>
        ''' DataTable forms of the year query, with and without a FieldNames map.
        ''' </summary>
        Public Function GetDTbyAño(Anio As Integer) As DataTable
            Return gMaestraDAL.GetDTbyAño(Anio)
        End Function
        Public Function GetDTbyAño(Anio As Integer, FieldName As CLS_gMaestraInfo.FieldNames) As DataTable
            Return gMaestraDAL.GetDTbyAño(Anio, FieldName)
        End Function
        ''' <summary>
        ''' Overridable full list of records, wrapped like the other entity reads.
        ''' </summary>
        Public Overridable Function GetEntityObjects() As List(Of CLS_gMaestraInfo)
            Try
                Return m_gMaestraDAL.GetEntityObjects()
            Catch Ex As Exception
                Throw New Exception(Ex.Message())
            End Try
        End Function
        ''' <summary>
        ''' UUID lookup on the DAL's own connection. Errors are rethrown as a plain Exception
        ''' carrying the message only.
        ''' </summary>
        Public Function GetEntityObjectsByUUID(UUID As String) As CLS_gMaestraInfo
            Try
                Return m_gMaestraDAL.GetEntityObjectsByUUID(UUID)
            Catch Ex As Exception
                Throw New Exception(Ex.Message())
            End Try
        End Function
        ''' <summary>
        ''' conn is a connection string handed to the DAL for this lookup. The BAL does not change
        ''' its own ConnectionString here.
        ''' </summary>
        Public Function GetEntityObjectsByUUID(UUID As String, conn As String) As CLS_gMaestraInfo
            Try
                Return m_gMaestraDAL.GetEntityObjectsByUUID(UUID, conn)
            Catch Ex As Exception
                Throw New Exception(Ex.Message())
            End Try
        End Function
        ''' <summary>
        ''' The transaction overload has no Try block, so a failure inside the caller's transaction
        ''' reaches the caller as the original exception.
        ''' </summary>
        Public Function GetEntityObjectsByUUID(UUID As String, Transaction As CLS_SqlCommandWithTransaction) As CLS_gMaestraInfo
            Return Me.m_gMaestraDAL.GetEntityObjectsByUUID(UUID, Transaction)
        End Function
        ''' <summary>
        ''' FieldNames variant of the UUID lookup, through the property.
        ''' </summary>
        Public Function GetEntityObjectsByUUID(UUID As String, FieldName As CLS_gMaestraInfo.FieldNames) As CLS_gMaestraInfo
            Try
                Return Me.gMaestraDAL.GetEntityObjectsByUUID(UUID, FieldName)
            Catch Ex As Exception
                Throw New Exception(Ex.Message())
            End Try
        End Function
        ''' <summary>
        ''' Returns the DAL's Id for the UUID. ExistComprobante treats any value above zero as
        ''' found.
        ''' </summary>
        Public Function GetComprobanteId(UUID As String) As Integer
            Try
                Return Me.gMaestraDAL.GetComprobanteId(UUID)
            Catch Ex As Exception
                Throw New Exception(Ex.Message())
            End Try
        End Function
        ''' <summary>
        ''' Overridable pass-through with no error wrapping.
        ''' </summary>
        Public Overridable Function GetEntityObjectsNoContablilizadas() As List(Of CLS_gMaestraInfo)
            Return m_gMaestraDAL.GetEntityObjectsNoContablilizadas()
        End Function
        ''' <summary>
        ''' DataTable form of the month query. Mes is text here too.
        ''' </summary>
        Public Function GetEntityObjectsbyMesAñoDt(Mes As String, Anio As Integer) As DataTable
            Try
                Return Me.m_gMaestraDAL.GetEntityObjectsbyMesAñoDt(Mes, Anio)
            Catch Ex As Exception
                Throw New Exception(Ex.Message())
            End Try
        End Function
        ''' <summary>
        ''' FieldNames variant of the month DataTable, reached through the property.
        ''' </summary>
        Public Function GetEntityObjectsbyMesAñoDt(Mes As String, Anio As Integer, FieldName As CLS_gMaestraInfo.FieldNames) As DataTable
            Try
                Return Me.gMaestraDAL.GetEntityObjectsbyMesAñoDt(Mes, Anio, FieldName)
            Catch Ex As Exception
                Throw New Exception(Ex.Message())
            End Try
        End Function
        ''' <summary>
        ''' True only when GetComprobanteId returns a positive Id, so a zero or negative result
        ''' means not found.
        ''' </summary>
        Public Overridable Function ExistComprobante(UUID As String) As Boolean
            Try
                ' GetComprobanteId has already rethrown a plain Exception. It is wrapped once more
                ' here and still carries only the message.
                Return GetComprobanteId(UUID) > 0
            Catch Ex As Exception
                Throw New Exception(Ex.Message())
            End Try
        End Function
        ''' <summary>
        ''' Inserts or updates one record, using the transaction when one is given and the
        ''' connection string otherwise. A positive ID means update, and that ID is returned.
        ''' Otherwise the record is inserted, the new ID is stored on gMaestraInfo, a PDF found
        ''' beside the XML is attached, and the record is updated a second time so the IdPDF set
        ''' during attachment reaches the DAL.
        ''' </summary>
        Public Overridable Function Save(gMaestraInfo As CLS_gMaestraInfo, FullFileNAme As String, Transaction As CLS_SqlCommandWithTransaction, conn As String) As Integer
            ' A Nothing record returns 0 without touching the database.
            If gMaestraInfo IsNot Nothing Then
                If gMaestraInfo.ID > 0 Then
                    ' With Transaction Nothing, the update uses conn; with a transaction, conn is
                    ' ignored.
                    If Transaction Is Nothing Then m_gMaestraDAL.Update(gMaestraInfo, conn) Else m_gMaestraDAL.Update(gMaestraInfo, Transaction)
                    Return gMaestraInfo.ID
                Else
                    'INSERT
                    Dim gMaestraID As Integer = 0
                    ' The insert follows the same rule as the update. The returned ID is written
                    ' back before the attachment step, which uses it as IdSec.
                    If Transaction Is Nothing Then gMaestraID = m_gMaestraDAL.Insert(gMaestraInfo, conn) Else gMaestraID = m_gMaestraDAL.Insert(gMaestraInfo, Transaction)
                    ' From here on the object carries the DAL's ID, even if that ID is 0.
                    gMaestraInfo.ID = gMaestraID
                    ' An empty or Nothing FullFileNAme skips the PDF lookup, but the second Update
                    ' below still runs.
                    If Not String.IsNullOrEmpty(FullFileNAme) Then
                        ' The attachment is tried when the insert gave a positive ID, or whenever
                        ' a transaction is supplied, whatever ID was returned.
                        If gMaestraID > 0 Or Transaction IsNot Nothing Then
                            ' Only the last lowercase "xml" in the path is replaced, so
                            ' "xml\a.xml" is looked up as "xml\a.pdf".
                            If System.IO.File.Exists(ReplaceLastXml(FullFileNAme)) Then
                                ' The attachment is saved through its own CLS_FileAttach on the
                                ' system connection string, not through conn or Transaction. It is
                                ' therefore a separate database write from the record insert.
                                Dim FileAtachBal As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach() With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}
                                Dim FileAtachInfo As New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo
                                With FileAtachInfo
                                    .AttachDate = Now.Date
                                    ' IdSec carries the new record's ID, which is the link between
                                    ' the attachment and the record, under a fixed ProgramSec.
                                    .IdSec = gMaestraID
                                    .ProgramSec = "ZalrevikPDF"
                                    ' The stored name is the last backslash-separated segment with
                                    ' its last "xml" replaced, so a path ending "\F1.xml" stores
                                    ' "F1.pdf".
                                    .FileName = ReplaceLastXml(FullFileNAme.Split("\"c).Last())
                                    ' The bytes are read from the full replaced path, the same
                                    ' path the File.Exists test just checked.
                                    .FileData = IO.File.ReadAllBytes(ReplaceLastXml(FullFileNAme))
                                    .ContentType = "PDF"
                                End With
                                Dim IdPDFAtach As Integer = FileAtachBal.Save(FileAtachInfo)
                                ' Only a positive attachment Id is copied to IdPDF. Otherwise
                                ' IdPDF keeps the value the caller set.
                                If IdPDFAtach > 0 Then gMaestraInfo.IdPDF = IdPDFAtach

                            End If
                        End If
                    End If
                    ' Without a Transaction this Update runs on the conn used for the insert.
                    If Transaction Is Nothing Then m_gMaestraDAL.Update(gMaestraInfo, conn) Else m_gMaestraDAL.Update(gMaestraInfo, Transaction)
                    ' Returns the ID from the insert, even when it is not positive.
                    Return gMaestraID
                End If
            Else
                ' The Nothing case, matching the guard at the top.
                Return 0
            End If
        End Function
        ''' <summary>
        ''' Ordinal, case-sensitive search for the last "xml". A name without it comes back
        ''' unchanged, so "A.XML" is not converted, and the existence test then runs on the original
        ''' name.
        ''' </summary>
        Private Function ReplaceLastXml(FileName As String) As String
            ' StringComparison.Ordinal keeps the match exact and independent of culture.
            Dim Pos As Integer = FileName.LastIndexOf("xml", StringComparison.Ordinal)
            ' A negative position means no "xml" was found.
            If Pos < 0 Then Return FileName
            ' The three letters are replaced wherever they are, with no check for a preceding dot.
            ' Example: "C:\in\F1.xml" becomes "C:\in\F1.pdf", and a name like "notaxml" becomes
            ' "notapdf".
            Return FileName.Substring(0, Pos) & "pdf" & FileName.Substring(Pos + 3)
        End Function
        ''' <summary>
        ''' Same flow as the overload above, but without a transaction the insert and updates use
        ''' the DAL's own connection instead of a given string.
        ''' </summary>
        Public Overridable Function Save(gMaestraInfo As CLS_gMaestraInfo, FullFileNAme As String, Transaction As CLS_SqlCommandWithTransaction) As Integer
            If gMaestraInfo IsNot Nothing Then
                If gMaestraInfo.ID > 0 Then
                    ' Update path: the ID is returned as is, and the file argument is ignored.
                    If Transaction Is Nothing Then m_gMaestraDAL.Update(gMaestraInfo) Else m_gMaestraDAL.Update(gMaestraInfo, Transaction)
                    Return gMaestraInfo.ID
                Else
                    'INSERT
                    Dim gMaestraID As Integer = 0
                    ' Without a transaction the DAL's default connection is used. Insert's result
                    ' becomes the record ID.
                    If Transaction Is Nothing Then gMaestraID = m_gMaestraDAL.Insert(gMaestraInfo) Else gMaestraID = m_gMaestraDAL.Insert(gMaestraInfo, Transaction)
                    gMaestraInfo.ID = gMaestraID
                    If Not String.IsNullOrEmpty(FullFileNAme) Then
                        If gMaestraID > 0 Or Transaction IsNot Nothing Then
                            ' This overload replaces every ".xml" occurrence with String.Replace,
                            ' not just the last "xml". For example, "C:\a.xml\F1.xml" is checked
                            ' as "C:\a.pdf\F1.pdf". Upper-case ".XML" is left as it is.
                            If System.IO.File.Exists(FullFileNAme.Replace(".xml", ".pdf")) Then
                                Dim FileAtachBal As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach() With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}
                                Dim FileAtachInfo As New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo
                                With FileAtachInfo
                                    .AttachDate = Now.Date
                                    .IdSec = gMaestraID
                                    .ProgramSec = "ZalrevikPDF"
                                    ' The stored name applies the same ".xml" to ".pdf"
                                    ' replacement to the last path segment only.
                                    .FileName = FullFileNAme.Split("\"c).Last().Replace(".xml", ".pdf")
                                    .FileData = IO.File.ReadAllBytes(FullFileNAme.Replace(".xml", ".pdf"))
                                    .ContentType = "PDF"
                                End With
                                Dim IdPDFAtach As Integer = FileAtachBal.Save(FileAtachInfo)
                                If IdPDFAtach > 0 Then gMaestraInfo.IdPDF = IdPDFAtach
                            End If
                        End If
                    End If
                    ' The second update sends IdPDF to the database. It runs even when no PDF was
                    ' found, rewriting the record just inserted.
                    If Transaction Is Nothing Then m_gMaestraDAL.Update(gMaestraInfo) Else m_gMaestraDAL.Update(gMaestraInfo, Transaction)
                    Return gMaestraID
                End If
            Else
                ' A Nothing record returns 0, as in the other overload.
                Return 0
            End If
        End Function
        ''' <summary>
        ''' Returns the DAL's Integer result unchanged. Failures are rethrown with the message only.
        ''' </summary>
        Public Overridable Function Delete(Id As Integer) As Integer
            Try
                Return m_gMaestraDAL.Delete(Id)
            Catch Ex As Exception
                Throw New Exception(Ex.Message())
            End Try
        End Function
        ''' <summary>
        ''' Overridable hook that forwards to the DAL's AltergMaestra.
        ''' </summary>
        Public Overridable Sub AltergMaestra()
            Try
                Me.m_gMaestraDAL.AltergMaestra()
            Catch Ex As Exception
                ' Throw Ex rethrows the DAL's exception object itself, unlike the wrappers above
                ' that build a new Exception.
                Throw Ex

            End Try
        End Sub
        ''' <summary>
        ''' Forwards the XML text to the DAL and returns its string.
        ''' </summary>
        Public Function DownloadXml(XML As String) As String
            Return m_gMaestraDAL.DownloadXml(XML)
        End Function
        ''' <summary>
        ''' The Ids are strings. Returns the DAL's Boolean.
        ''' </summary>
        Public Overridable Function DesmarcarPoliza(Ids As List(Of String)) As Boolean
            Return m_gMaestraDAL.DesmarcarPoliza(Ids)
        End Function

        ''' <summary>
        ''' Recomputes the record's Mes and Año from one of two dates and saves it through the DAL.
        ''' Only the exact, case-sensitive text "Fecha de Timbrado" selects FechaTimbrado. Any other
        ''' non-empty TipoFecha selects FechaFacturacion, and an empty or Nothing TipoFecha returns
        ''' False without changes.
        ''' </summary>
        Public Function CambiarTipoFecha(gMaestraInfo As CLS_gMaestraInfo, TipoFecha As String) As Boolean
            Try
                ' String.Equals with two strings is ordinal, so "fecha de timbrado" falls into the
                ' FechaFacturacion branch.
                If String.Equals(TipoFecha, "Fecha de Timbrado") Then
                    ' Parsed as (ID > 0) = True. A record without a positive ID skips the update
                    ' and reaches the final Return False.
                    If gMaestraInfo.ID > 0 = True Then
                        ' FechaTimbrado goes through Convert.ToDateTime, so a value that cannot be
                        ' converted throws and is reported with the prefixed message. A stamp in
                        ' July gives Mes "Julio", and Año is the stamp's year.
                        gMaestraInfo.Mes = GetNombreMes(Convert.ToDateTime(gMaestraInfo.FechaTimbrado))
                        gMaestraInfo.Año = Convert.ToDateTime(gMaestraInfo.FechaTimbrado).Year
                        gMaestraDAL.Update(gMaestraInfo)
                        Return True
                    End If
                Else
                    ' This branch does not check the ID before calling Update.
                    If Not String.IsNullOrEmpty(TipoFecha) Then
                        ' FechaFacturacion is used directly as a Date, so no conversion step can
                        ' fail here.
                        gMaestraInfo.Mes = GetNombreMes(gMaestraInfo.FechaFacturacion)
                        gMaestraInfo.Año = gMaestraInfo.FechaFacturacion.Year
                        gMaestraDAL.Update(gMaestraInfo)
                        Return True
                    Else
                        Return False
                    End If
                End If
            Catch Ex As Exception
                ' Errors are rethrown with a fixed method-name prefix and the message only.
                Throw New Exception(String.Format("gMaestraSAt_BAL.CambiarTipoFecha: {0}", Ex.Message))
            End Try
            ' Reached only when the timbrado branch finds no positive ID.
            Return False
        End Function
        ''' <summary>
        ''' Returns the Spanish month name for Date.Month. FN_GETMONTH_NUMNAME accepts these same
        ''' names, because it upper-cases its input before matching.
        ''' </summary>
        Private Function GetNombreMes(fecha As Date) As String
            Dim mes As String = ""
            ' Month is always 1 through 12, so every date lands in one Case, and the empty initial
            ' value is never returned.
            Select Case fecha.Month
                Case 1
                    mes = "Enero"
                Case 2
                    mes = "Febrero"
                Case 3
                    mes = "Marzo"
                Case 4
                    mes = "Abril"
                Case 5
                    mes = "Mayo"
                Case 6
                    mes = "Junio"
                Case 7
                    mes = "Julio"
                Case 8
                    mes = "Agosto"
                Case 9
                    mes = "Septiembre"
                Case 10
                    mes = "Octubre"
                Case 11
                    mes = "Noviembre"
                Case 12
                    mes = "Diciembre"
            End Select

            Return mes
        End Function
        ''' <summary>
        ''' Finds the report by name and reuses its record, or starts a new one. SQLStatement is
        ''' left empty for this SqlStored report. The filter names mirror the parameters
        ''' GetResumenMensual sends to USP_RPT_Zalrevik_ResumenMensual, so change both together.
        ''' </summary>
        Public Overridable Function GetOrCreateResumenMensual() As Integer
            Dim ReportId As Integer = 0
            Dim Maestra As New CLS_MAESTRA
            Dim GeneralConfig As String = Maestra.GetHeaderTableName("gGeneralConfig")
            Dim SqlStatement As String = ""
            Dim ReportBal As New CLS_ReportBAL
            Dim ReportInfo As CLS_ReportInfo = ReportBal.GetReport("Zalrevik_ResumenMensual")
            ' A report found by name but with an Id of 0 or less is treated as missing and
            ' replaced by an empty CLS_ReportInfo. Only a stored record keeps its Id and its
            ' ActualizarPorChk value.
            If ReportInfo Is Nothing OrElse Not ReportInfo.Id > 0 Then ReportInfo = New CLS_ReportInfo
            With ReportInfo
                .Name = "Zalrevik_ResumenMensual"
                .Description = "Reporte resumen mensual de los comprobantes de Zalrevik."
                ' SqlStored is set even though the statement is empty. The data comes from
                ' GetResumenMensual calling the procedure itself.
                .ReportType = CLS_ReportInfo.eReportType.SqlStored
                .SQLStatement = SqlStatement
                Dim Questions As New List(Of CLS_ReportQuestionInfo)
                Dim QuestionRep As CLS_ReportQuestionInfo

                QuestionRep = New CLS_ReportQuestionInfo()
                With QuestionRep
                    .FilterName = "@ANIO"
                    .FilterPrompt = "Año"
                    .FieldType = "NUMERO"
                    .CompareOperator = "="
                End With
                Questions.Add(QuestionRep)

                QuestionRep = New CLS_ReportQuestionInfo()
                With QuestionRep
                    .FilterName = "@MES"
                    .FilterPrompt = "Mes"
                    .FieldType = "NUMERO"
                    .CompareOperator = "="
                End With
                Questions.Add(QuestionRep)

                QuestionRep = New CLS_ReportQuestionInfo()
                With QuestionRep
                    ' @CANCELADOS is numeric here, which matches GetResumenMensual sending 1 for
                    ' MostrarCancelados True and 0 otherwise.
                    .FilterName = "@CANCELADOS"
                    .FilterPrompt = "Cancelados"
                    .FieldType = "NUMERO"
                    .CompareOperator = "="
                End With
                Questions.Add(QuestionRep)

                QuestionRep = New CLS_ReportQuestionInfo()
                With QuestionRep
                    ' @ORIGEN is free text. GetResumenMensual replaces an empty value with the
                    ' quoted list of the three origins.
                    .FilterName = "@ORIGEN"
                    .FilterPrompt = "Origen"
                    .FieldType = "TEXTO"
                    .CompareOperator = "="
                End With
                Questions.Add(QuestionRep)

                QuestionRep = New CLS_ReportQuestionInfo()
                With QuestionRep
                    ' @INICIALES is a CLAVE field. GetResumenMensual fills the same parameter from
                    ' PROCNASA.GLOBAL.gUsuario.Iniciales instead of asking for it.
                    .FilterName = "@INICIALES"
                    .FilterPrompt = "Iniciales"
                    .FieldType = "CLAVE"
                    .CompareOperator = "="
                End With
                Questions.Add(QuestionRep)

                ' Saving happens only when the record has ActualizarPorChk set. Otherwise the
                ' questions built above are discarded and whatever is stored stays.
                If .ActualizarPorChk Then ReportId = ReportBal.Save(ReportInfo, Questions)
                ' A positive Id on the record wins over Save's result. For a new record whose Id
                ' stays 0, Save's result is returned, or 0 when the save was skipped.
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
            Dim Maestra As New CLS_MAESTRA
            Dim GeneralConfig As String = Maestra.GetHeaderTableName("gGeneralConfig")
            Dim SqlStatement As String = ""
            Dim ReportBal As New CLS_ReportBAL
            Dim ReportInfo As CLS_ReportInfo = ReportBal.GetReport("Zalrevik_ResumenAnual")
            ' A missing or non-positive Id starts a fresh record, as in the monthly method.
            If ReportInfo Is Nothing OrElse Not ReportInfo.Id > 0 Then ReportInfo = New CLS_ReportInfo
            With ReportInfo
                .Name = "Zalrevik_ResumenAnual"
                .Description = "Reporte resumen anual de los comprobantes de Zalrevik."
                .ReportType = CLS_ReportInfo.eReportType.SqlStored
                .SQLStatement = SqlStatement
                Dim Questions As New List(Of CLS_ReportQuestionInfo)
                Dim QuestionRep As CLS_ReportQuestionInfo

                QuestionRep = New CLS_ReportQuestionInfo()
                With QuestionRep
                    .FilterName = "@ANIO"
                    .FilterPrompt = "Año"
                    .FieldType = "NUMERO"
                    .CompareOperator = "="
                End With
                Questions.Add(QuestionRep)

                QuestionRep = New CLS_ReportQuestionInfo()
                With QuestionRep
                    .FilterName = "@ORIGEN"
                    .FilterPrompt = "Origen"
                    .FieldType = "TEXTO"
                    .CompareOperator = "="
                End With
                Questions.Add(QuestionRep)

                QuestionRep = New CLS_ReportQuestionInfo()
                With QuestionRep
                    .FilterName = "@INICIALES"
                    .FilterPrompt = "Iniciales"
                    .FieldType = "Clave"
                    .CompareOperator = "="
                End With
                Questions.Add(QuestionRep)

                ' Same save gate and Id rule as the monthly report. A new record that is not saved
                ' returns 0.
                If .ActualizarPorChk Then ReportId = ReportBal.Save(ReportInfo, Questions)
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
            Dim Maestra As New CLS_MAESTRA
            Dim GeneralConfig As String = Maestra.GetHeaderTableName("gGeneralConfig")
            Dim SqlStatement As String = ""
            Dim ReportBal As New CLS_ReportBAL
            ' The constant is used for both the lookup and the Name below, so the two cannot drift
            ' apart.
            Dim ReportInfo As CLS_ReportInfo = ReportBal.GetReport(ResumenMensualCanceladosReportName)
            If ReportInfo Is Nothing OrElse Not ReportInfo.Id > 0 Then ReportInfo = New CLS_ReportInfo
            With ReportInfo
                .Name = ResumenMensualCanceladosReportName
                .Description = "Reporte resumen mensual de los comprobantes cancelados de Zalrevik."
                .ReportType = CLS_ReportInfo.eReportType.SqlStored
                .SQLStatement = SqlStatement
                Dim Questions As New List(Of CLS_ReportQuestionInfo)
                Dim QuestionRep As CLS_ReportQuestionInfo

                QuestionRep = New CLS_ReportQuestionInfo()
                With QuestionRep
                    .FilterName = "@ANIO"
                    .FilterPrompt = "Año"
                    .FieldType = "NUMERO"
                    .CompareOperator = "="
                End With
                Questions.Add(QuestionRep)

                QuestionRep = New CLS_ReportQuestionInfo()
                With QuestionRep
                    .FilterName = "@MES"
                    .FilterPrompt = "Mes"
                    .FieldType = "NUMERO"
                    .CompareOperator = "="
                End With
                Questions.Add(QuestionRep)

                QuestionRep = New CLS_ReportQuestionInfo()
                With QuestionRep
                    .FilterName = "@ORIGEN"
                    .FilterPrompt = "Origen"
                    .FieldType = "TEXTO"
                    .CompareOperator = "="
                End With
                Questions.Add(QuestionRep)

                QuestionRep = New CLS_ReportQuestionInfo()
                With QuestionRep
                    .FilterName = "@INICIALES"
                    .FilterPrompt = "Iniciales"
                    .FieldType = "CLAVE"
                    .CompareOperator = "="
                End With
                Questions.Add(QuestionRep)

                If .ActualizarPorChk Then ReportId = ReportBal.Save(ReportInfo, Questions)
                If .Id > 0 Then
                    ReportId = .Id
                Else
                    ReportId = ReportId
                End If
            End With

            Return ReportId
        End Function
        ''' <summary>
        ''' Runs the annual summary procedure and returns its table. Unlike the monthly method, an
        ''' empty Origen is passed through as is, without the default origin list.
        ''' </summary>
        Public Function GetResumenAnual(Anio As Integer, Origen As String) As DataTable
            Dim TranCol As New Hashtable
            TranCol.Add("@ANIO", Anio)
            TranCol.Add("@ORIGEN", Origen)
            ' The initials come from the global user object, so the result depends on who is
            ' logged in, not on any argument.
            TranCol.Add("@INICIALES", PROCNASA.GLOBAL.gUsuario.Iniciales)
            ' Uses the system connection string, not this object's ConnectionString.
            Return PROCNASA.DataAccess.SqlHelper.GetTableFromStoredProcedure("USP_RPT_Zalrevik_ResumenAnual", TranCol, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
        End Function
        Public Overridable Function GetResumenMensual(Anio As Integer, Mes As Integer, MostrarCancelados As Boolean, Origen As String) As DataTable
            ' An empty or Nothing Origen becomes the three origins, each in single quotes and
            ' separated by commas.
            If String.IsNullOrEmpty(Origen) Then Origen = "'Clientes','Proveedores','Recibos de Nómina'"
            Dim TranCol As New Hashtable
            TranCol.Add("@ANIO", Anio)
            TranCol.Add("@MES", Mes)
            ' IIf returns Object, so the Hashtable holds a boxed 1 or 0 for @CANCELADOS.
            TranCol.Add("@CANCELADOS", IIf(MostrarCancelados, 1, 0))
            TranCol.Add("@ORIGEN", Origen)
            TranCol.Add("@INICIALES", PROCNASA.GLOBAL.gUsuario.Iniciales)
            ' Runs on the system connection string, so it queries that database even when
            ' ConnectionString points elsewhere.
            Return PROCNASA.DataAccess.SqlHelper.GetTableFromStoredProcedure("USP_RPT_Zalrevik_ResumenMensual", TranCol, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
        End Function
        ''' <summary>
        ''' The procedure name is "USP_RPT_" plus NombreReporte, so with
        ''' ResumenMensualCanceladosReportName it is "USP_RPT_Zalrevik_ResumenMensualCancelados".
        ''' </summary>
        Public Overridable Function GetResumenMensualCancelados(Anio As Integer, Mes As Integer, Origen As String, NombreReporte As String) As DataTable
            ' Same default origin list as GetResumenMensual. There is no cancelled flag, because
            ' the procedure chosen by NombreReporte already reports cancellations.
            If String.IsNullOrEmpty(Origen) Then Origen = "'Clientes','Proveedores','Recibos de Nómina'"
            Dim TranCol As New Hashtable
            TranCol.Add("@ANIO", Anio)
            TranCol.Add("@MES", Mes)
            TranCol.Add("@ORIGEN", Origen)
            TranCol.Add("@INICIALES", PROCNASA.GLOBAL.gUsuario.Iniciales)

            ' The procedure name is formatted from NombreReporte, so an unknown name fails only
            ' when the procedure call runs.
            Return PROCNASA.DataAccess.SqlHelper.GetTableFromStoredProcedure(String.Format("USP_RPT_{0}", NombreReporte), TranCol, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
        End Function
        Public Function GetOrCreateGetGenericPayments(Satellite As Integer) As Integer
            Dim ReportId As Integer = 0
            Dim Maestra As New CLS_MAESTRA
            Dim Sql As New StringBuilder
            ' The statement creates #PAGOS with fixed column names and types, selects from it and
            ' drops it. Nothing is inserted, so both branches of the @UUIDs test return the same
            ' ordered, empty result with this column layout.
            Sql.AppendLine("--Tabla temporal de los pagos genérico, IMPORTANTE: NO CAMBIAR LOS NOMBRES NI LOS TIPOS DE DATOS")
            ' The column names and types define the result shape that consumers of this report
            ' read, as the leading SQL comment insists.
            Sql.AppendLine("CREATE TABLE #PAGOS (FechaPagoGenerico DATETIME, UUIDGenerico NVARCHAR(50), SerieGenerico NVARCHAR(50), FolioGenerico NVARCHAR(50), MonedaGenerico NVARCHAR(50), ")
            Sql.AppendLine("                     TipoCambioGenerico DECIMAL, ImporteGenerico DECIMAL, ImportePagadoGenerico DECIMAL, CanceladoGenerico INT, UUIDDoctoRelGenerico NVARCHAR(50),")
            Sql.AppendLine("                     PolizaGenerico NVARCHAR(100), ReferenciaGenerico NVARCHAR(4000), InfoAdicionalGenerico NVARCHAR(MAX))")
            ' ISNULL(@UUIDs,'') treats NULL and an empty string alike, so an omitted optional
            ' filter takes the first branch.
            Sql.AppendLine("IF (ISNULL(@UUIDs,'')='') BEGIN")
            Sql.AppendLine("     SELECT * FROM #PAGOS ORDER BY FechaPagoGenerico ")
            Sql.AppendLine("END ELSE BEGIN")
            Sql.AppendLine("     SELECT * FROM #PAGOS ORDER BY FechaPagoGenerico ")
            Sql.AppendLine("END")
            Sql.AppendLine("DROP TABLE #PAGOS")
            Dim SqlStatement As String = Sql.ToString()
            Dim ReportBal As New CLS_ReportBAL
            ' Satellite 0 selects the _GDTA name; every other value selects the _AUD name.
            Dim ReportName As String = If(Satellite = 0, GetGenericPaymentsReportName_GDTA, GetGenericPaymentsReportName_AUD)
            Dim ReportInfo As CLS_ReportInfo = ReportBal.GetReport(ReportName)
            If ReportInfo Is Nothing OrElse Not ReportInfo.Id > 0 Then ReportInfo = New CLS_ReportInfo
            With ReportInfo
                .Name = ReportName
                ' The description shows the satellite side chosen by the same Satellite test as
                ' the name.
                .Description = String.Format("Pagos Genéricos {0} (ERP)", If(Satellite = 0, "Zalrevik", "AuditaNET"))
                .ReportType = CLS_ReportInfo.eReportType.SqlStored
                .SQLStatement = SqlStatement
                Dim Questions As New List(Of CLS_ReportQuestionInfo)
                Dim QuestionRep As CLS_ReportQuestionInfo
                QuestionRep = New CLS_ReportQuestionInfo()
                With QuestionRep
                    .FilterName = "@UUIDs"
                    .FilterPrompt = "UUIDs"
                    .FieldType = "TEXTO"
                    .CompareOperator = "="
                    ' Obligatorio False lets the report run with @UUIDs left empty.
                    .Obligatorio = False
                End With
                Questions.Add(QuestionRep)
                ' The flag is cleared on the object before Save, so the record is written with
                ' ActualizarPorChk off. When GetReport later returns that stored value, later
                ' calls skip the rewrite.
                If .ActualizarPorChk Then
                    .ActualizarPorChk = False
                    ReportId = ReportBal.Save(ReportInfo, Questions)
                End If
                ' The stored Id, when positive, takes precedence over Save's result.
                If .Id > 0 Then
                    ReportId = .Id
                End If
            End With
            Return ReportId
        End Function
        ''' <summary>
        ''' Registers the duplicate-receipts report. Its SQL comes from the DAL, built from the
        ''' three FieldNames maps for the chosen satellite, so the stored statement reflects the
        ''' column names passed on this call.
        ''' </summary>
        Public Function GetOrCreateGetGenericRecibosDuplicados(Satellite As Integer, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames, FieldsRecibo As CLS_ReciboInfo.FieldNames) As Integer
            Dim ReportId As Integer = 0
            Dim Maestra As New CLS_MAESTRA
            ' The script is built before the lookup, so it is generated even when the record will
            ' not be saved.
            Dim StrSql As String = gMaestraDAL.GetRecibosDuplicados(Satellite, FieldsMaestra, FieldsComprobante, FieldsRecibo)
            Dim ReportBal As New CLS_ReportBAL
            ' Satellite 0 selects the _GDT name, and any other value selects the _AUD name.
            Dim ReportName As String = If(Satellite = 0, GetGenericRecibosDuplicadosName_GDT, GetGenericRecibosDuplicadosName_AUD)
            Dim ReportInfo As CLS_ReportInfo = ReportBal.GetReport(ReportName)
            If ReportInfo Is Nothing OrElse Not ReportInfo.Id > 0 Then ReportInfo = New CLS_ReportInfo
            ReportInfo.Name = ReportName
            ReportInfo.Description = String.Format("RecibosDuplicados {0}", If(Satellite = 0, "Zalrevik", "AuditaNET"))
            ReportInfo.ReportType = CLS_ReportInfo.eReportType.SqlStored
            ReportInfo.SQLStatement = StrSql
            Dim Questions As New List(Of CLS_ReportQuestionInfo)
            Dim QuestionRep As CLS_ReportQuestionInfo
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                ' Two required date filters: @FHAINI compares with >= and @FHAFIN with <=, so the
                ' prompt marks them as a range.
                .FilterName = "@FHAINI"
                .FilterPrompt = "Fecha Inicial"
                .FieldType = "FECHA"
                .CompareOperator = ">="
                .Obligatorio = True
            End With
            Questions.Add(QuestionRep)
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@FHAFIN"
                .FilterPrompt = "Fecha Final"
                .FieldType = "FECHA"
                .CompareOperator = "<="
                .Obligatorio = True
            End With
            Questions.Add(QuestionRep)
            ' Unlike the payments report, the flag is not cleared before saving, so it is stored
            ' as it stands.
            If ReportInfo.ActualizarPorChk Then ReportId = ReportBal.Save(ReportInfo, Questions)
            ' The stored Id wins; otherwise Save's result or 0 is returned.
            If ReportInfo.Id > 0 Then ReportId = ReportInfo.Id
            Return ReportId
        End Function

        Public Function GetOrCreateGetGenericGetNominaExcel(Satellite As Integer, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames, FieldsRecibo As CLS_ReciboInfo.FieldNames) As Integer
            Dim ReportId As Integer = 0
            Dim Maestra As New CLS_MAESTRA
            ' The DAL builds the payroll script from the same three FieldNames maps.
            Dim StrSql As String = gMaestraDAL.GetNominaExcel(Satellite, FieldsMaestra, FieldsComprobante, FieldsRecibo)
            Dim ReportBal As New CLS_ReportBAL
            Dim ReportName As String = If(Satellite = 0, GetGenericNomiExcelName_GDT, GetGenericNomiExcelName_AUD)
            Dim ReportInfo As CLS_ReportInfo = ReportBal.GetReport(ReportName)
            If ReportInfo Is Nothing OrElse Not ReportInfo.Id > 0 Then ReportInfo = New CLS_ReportInfo
            ReportInfo.Name = ReportName
            ReportInfo.Description = String.Format("Nomina Excel {0}", If(Satellite = 0, "Zalrevik", "AuditaNET"))
            ReportInfo.ReportType = CLS_ReportInfo.eReportType.SqlStored
            ReportInfo.SQLStatement = StrSql
            Dim Questions As New List(Of CLS_ReportQuestionInfo)
            Dim QuestionRep As CLS_ReportQuestionInfo
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                ' These filter names must match the parameters in the script returned by
                ' GetNominaExcel.
                .FilterName = "@FECHA_I"
                .FilterPrompt = "Fecha Inicial"
                .FieldType = "FECHA"
                .CompareOperator = "="
                .Obligatorio = True
            End With
            Questions.Add(QuestionRep)
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@FECHA_F"
                .FilterPrompt = "Fecha Final"
                .FieldType = "FECHA"
                .CompareOperator = "="
                .Obligatorio = True
            End With
            Questions.Add(QuestionRep)
            If ReportInfo.ActualizarPorChk Then ReportId = ReportBal.Save(ReportInfo, Questions)
            If ReportInfo.Id > 0 Then ReportId = ReportInfo.Id
            Return ReportId
        End Function

        ''' <summary>
        ''' Registers the received or issued payment-complement report for one satellite and origin.
        ''' ActualizarPorChk is forced on so every call saves the current SQL and four required
        ''' filters. Declared without a return type, so the Integer Id comes back as Object.
        ''' </summary>
        Public Function GetOrCreateGenericPagosProveedoresClientes(Satellite As Integer, Origen As String, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsPagosPago As CLS_Pago.FieldNames, FieldsDocumenRel As CLS_DoctoRelacionado.FieldNames)
            Dim ReportId As Integer = 0
            Dim Maestra As New CLS_MAESTRA
            ' The DAL script depends on Origen as well as on Satellite and the three FieldNames
            ' maps.
            Dim StrSql As String = gMaestraDAL.GetPagosProveedoresClientes(Satellite, Origen, FieldsMaestra, FieldsPagosPago, FieldsDocumenRel)
            Dim ReportBal As New CLS_ReportBAL
            Dim ReportName As String = String.Empty
            ' Only Satellite 0 and 1 choose a name. Any other value leaves ReportName empty, and
            ' GetReport is then called with an empty name.
            If Satellite = 0 Then
                If Origen = "Proveedores" Then ReportName = GetGenericPagosProveedores_GDT Else ReportName = GetGenericPagosClientes_GDT
            End If
            ' For Satellite 1, an Origen of exactly "Proveedores" picks the received-payments
            ' name, and anything else picks the issued-payments name.
            If Satellite = 1 Then
                If Origen = "Proveedores" Then ReportName = GetGenericPagosProveedores_AUD Else ReportName = GetGenericPagosClientes_AUD
            End If
            Dim ReportInfo As CLS_ReportInfo = ReportBal.GetReport(ReportName)
            If ReportInfo Is Nothing OrElse Not ReportInfo.Id > 0 Then ReportInfo = New CLS_ReportInfo
            ReportInfo.Name = ReportName
            ' Example: Satellite 1 with Origen "Clientes" gives the issued-payments text, then
            ' "SAT", then the _AUD side label. Satellite 0 puts an empty middle part in, leaving
            ' two spaces.
            ReportInfo.Description = String.Format("{0} {1} {2}", If(Origen = "Proveedores", "Complementos de Pagos Recibidos", "Complementos de Pagos Emitidos"), If(Satellite = 1, "SAT", ""), If(Satellite = 0, "Zalrevik", "AuditaNET"))
            ReportInfo.ReportType = CLS_ReportInfo.eReportType.SqlStored
            ReportInfo.SQLStatement = StrSql
            ' Setting the flag here makes the save below unconditional.
            ReportInfo.ActualizarPorChk = True
            Dim Questions As New List(Of CLS_ReportQuestionInfo)
            Dim QuestionRep As CLS_ReportQuestionInfo
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@AN_ACT"
                .FilterPrompt = "Año"
                .FieldType = "NUMERO"
                .CompareOperator = "="
                ' The year and month filters take their help lists from DefaultBooks.Country and
                ' DefaultBooks.State. Each GetOrCreateHelp call runs on every invocation, whether
                ' or not anything else changes.
                .HelpId = DefaultBooks.Country.GetOrCreateHelp()
                .Obligatorio = True
            End With
            Questions.Add(QuestionRep)
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@MES"
                .FilterPrompt = "Mes"
                .FieldType = "NUMERO"
                .CompareOperator = "="
                .HelpId = DefaultBooks.State.GetOrCreateHelp()
                .Obligatorio = True
            End With
            Questions.Add(QuestionRep)
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                ' @PORFECHAPAGO and @VERCANCELADOS are S/N text flags that default to N and S
                ' respectively.
                .FilterName = "@PORFECHAPAGO"
                .FilterPrompt = "Por fecha de pago (S,N)"
                .FieldType = "TEXTO"
                .CompareOperator = "="
                .Obligatorio = True
                .DefaultValue = "N"
            End With
            Questions.Add(QuestionRep)
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                ' With the S default, cancelled items are included unless the user answers N.
                .FilterName = "@VERCANCELADOS"
                .FilterPrompt = "Incluir cancelados (S,N)"
                .FieldType = "TEXTO"
                .CompareOperator = "="
                .Obligatorio = True
                .DefaultValue = "S"
            End With
            Questions.Add(QuestionRep)
            ' The flag is cleared just before Save, so the stored record carries it off, but the
            ' next call forces it on again.
            If ReportInfo.ActualizarPorChk Then
                ReportInfo.ActualizarPorChk = False
                ReportId = ReportBal.Save(ReportInfo, Questions)
            End If
            If ReportInfo.Id > 0 Then ReportId = ReportInfo.Id
            Return ReportId
        End Function


        ''' <summary>
        ''' Forwards the book name and type text to the DAL and returns its schema table.
        ''' </summary>
        Public Function GetTableSchemaG(ByVal Book As String, tipo As String) As DataTable
            Return m_gMaestraDAL.GetTableSchemaG(Book, tipo)
        End Function

        ''' <summary>
        ''' Same pattern for "Zalrevik_ResumenAnualPagos", with all four filters required.
        ''' </summary>
        Public Function GetOrCreateResumenAnualPagosG()
            ' Declared without As, so callers receive the Integer Id boxed as Object.
            Dim Id As Integer = 0
            Dim SqlStatement As String = ""
            Dim ReportBal As New CLS_ReportBAL
            ' A missing or non-positive Id starts a fresh CLS_ReportInfo, as in the other summary
            ' registrations.
            Dim ReportInfo As CLS_ReportInfo = ReportBal.GetReport("Zalrevik_ResumenAnualPagos")
            If ReportInfo Is Nothing OrElse Not ReportInfo.Id > 0 Then ReportInfo = New CLS_ReportInfo
            With ReportInfo
                .Name = "Zalrevik_ResumenAnualPagos"
                .Description = "Reporte resumen anual de los comprobantes de Pago de Zalrevik."
                .ReportType = CLS_ReportInfo.eReportType.SqlStored
                .SQLStatement = SqlStatement
                Dim Questions As New List(Of CLS_ReportQuestionInfo)
                Dim QuestionRep As CLS_ReportQuestionInfo

                QuestionRep = New CLS_ReportQuestionInfo()
                With QuestionRep
                    .FilterName = "@ANIO"
                    .FilterPrompt = "Año"
                    .FieldType = "NUMERO"
                    .CompareOperator = "="
                    .Obligatorio = True
                End With
                Questions.Add(QuestionRep)

                QuestionRep = New CLS_ReportQuestionInfo()
                With QuestionRep
                    .FilterName = "@ORIGEN"
                    .FilterPrompt = "Origen"
                    .FieldType = "TEXTO"
                    .CompareOperator = "="
                    .Obligatorio = True
                End With
                Questions.Add(QuestionRep)

                QuestionRep = New CLS_ReportQuestionInfo()
                With QuestionRep
                    .FilterName = "@INICIALES"
                    .FilterPrompt = "Iniciales"
                    .FieldType = "Clave"
                    .CompareOperator = "="
                    .Obligatorio = True
                End With
                Questions.Add(QuestionRep)

                QuestionRep = New CLS_ReportQuestionInfo()
                With QuestionRep
                    ' @FECHAPAGO is a TEXTO filter, not a FECHA one, so its value reaches the
                    ' procedure as text.
                    .FilterName = "@FECHAPAGO"
                    .FilterPrompt = "FechaPago"
                    .FieldType = "TEXTO"
                    .CompareOperator = "="
                    .Obligatorio = True
                End With
                Questions.Add(QuestionRep)

                ' Same save gate and Id rule as GetOrCreateResumenMensual.
                If .ActualizarPorChk Then Id = ReportBal.Save(ReportInfo, Questions)
                If .Id > 0 Then
                    Id = .Id
                Else
                    Id = Id
                End If
            End With

            Return Id
        End Function

        ''' <summary>
        ''' Registers the comprobantes report with SQL from GetGenericScriptComprobantes.
        ''' ActualizarPorChk is forced on, so every call saves the current SQL and four required
        ''' filters. Declared without a return type, so the Id comes back as Object.
        ''' </summary>
        Public Function GerCreateGenericComprobantes(Satellite As Integer, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames)
            Dim ReportId As Integer = 0
            Dim Maestra As New CLS_MAESTRA
            ' The script is regenerated from the two FieldNames maps on each call.
            Dim StrSql As String = gMaestraDAL.GetGenericScriptComprobantes(Satellite, FieldsMaestra, FieldsComprobante)
            Dim ReportBal As New CLS_ReportBAL
            Dim ReportName As String = String.Empty
            ' Only 0 and 1 map to a name; other values leave it empty.
            If Satellite = 0 Then ReportName = GetGenericComprobantes_GDT
            If Satellite = 1 Then ReportName = GetGenericComprobantes_AUD
            Dim ReportInfo As CLS_ReportInfo = ReportBal.GetReport(ReportName)
            If ReportInfo Is Nothing OrElse Not ReportInfo.Id > 0 Then ReportInfo = New CLS_ReportInfo
            ReportInfo.Name = ReportName
            ReportInfo.Description = String.Format("{0} {1}", "Reportes Comprobantes ", If(Satellite = 0, "Zalrevik", "AuditaNET"))
            ReportInfo.ReportType = CLS_ReportInfo.eReportType.SqlStored
            ReportInfo.SQLStatement = StrSql
            ' Forcing the flag makes the later save unconditional. It is not cleared before Save
            ' here.
            ReportInfo.ActualizarPorChk = True
            Dim Questions As New List(Of CLS_ReportQuestionInfo)
            Dim QuestionRep As CLS_ReportQuestionInfo
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@FHAINI"
                .FilterPrompt = "Fecha Inicio"
                .FieldType = "FECHA"
                .CompareOperator = "="
                .Obligatorio = True
            End With
            Questions.Add(QuestionRep)
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@FHAFIN"
                .FilterPrompt = "Fecha Fin"
                .FieldType = "FECHA"
                .CompareOperator = "="
                .Obligatorio = True
            End With
            Questions.Add(QuestionRep)
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@ORIGEN"
                .FilterPrompt = "Tipos de Origen"
                .FieldType = "TEXTO"
                .CompareOperator = "="
                .Obligatorio = True
            End With
            Questions.Add(QuestionRep)
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                ' @SELLOS is an S/N text flag defaulting to N.
                .FilterName = "@SELLOS"
                .FilterPrompt = "Mostrar Sellos (S / N)"
                .FieldType = "TEXTO"
                .CompareOperator = "="
                .DefaultValue = "N"
                .Obligatorio = True
            End With
            Questions.Add(QuestionRep)
            ' Because the flag was forced on, this always saves, and the stored record keeps the
            ' flag on.
            If ReportInfo.ActualizarPorChk Then ReportId = ReportBal.Save(ReportInfo, Questions)
            If ReportInfo.Id > 0 Then ReportId = ReportInfo.Id
            Return ReportId
        End Function

        ''' <summary>
        ''' Overridable pass-through returning the DAL's Boolean for the status-change date update.
        ''' </summary>
        Public Overridable Function ActualizarFechaCambioEstatus(gMaestraInfo As CLS_gMaestraInfo) As Boolean
            Return gMaestraDAL.ActualizarFechaCambioEstatus(gMaestraInfo)
        End Function
        ''' <summary>
        ''' Overridable pass-through. The DAL receives the record and the FieldNames map.
        ''' </summary>
        Public Overridable Function CancelOnSatellite(MaestraInfo As CLS_gMaestraInfo, FieldName As CLS_gMaestraInfo.FieldNames) As Boolean
            Return gMaestraDAL.CancelOnSatellite(MaestraInfo, FieldName)
        End Function

#Region "Indices"
        ''' <summary>
        ''' Each index has a Create method that returns the DAL's Boolean and a companion method
        ''' that returns the DAL's query text, all overridable.
        ''' </summary>
        Public Overridable Function CreateAnioMesOrigenIndex() As Boolean
            Return m_gMaestraDAL.CreateAnioMesOrigenIndex()

        End Function
        ''' <summary>
        ''' The companion returns the DAL's String for the year, month and origin index.
        ''' </summary>
        Public Overridable Function BuidQueryAnioMesOrigenIndex() As String
            Return m_gMaestraDAL.BuidQueryAnioMesOrigenIndex()
        End Function

        ''' <summary>
        ''' Create and query-text pair for the annual-summary index.
        ''' </summary>
        Public Overridable Function CreateResumenAnualIndex() As Boolean
            Return m_gMaestraDAL.CreateResumenAnualIndex()

        End Function
        Public Overridable Function BuildQueryResumenAnualIndex() As String
            Return m_gMaestraDAL.BuildQueryResumenAnualIndex()
        End Function

        ''' <summary>
        ''' Create and query-text pair for the imported-comprobantes index.
        ''' </summary>
        Public Overridable Function CreateComprobantesImportadosIndex() As Boolean
            Return m_gMaestraDAL.CreateComprobantesImportadosIndex()

        End Function
        Public Overridable Function BuildQueryComprobantesImportadosIndex() As String
            Return m_gMaestraDAL.BuildQueryComprobantesImportadosIndex()
        End Function
        ''' <summary>
        ''' Create and query-text pair for the index on comprobantes with payments.
        ''' </summary>
        Public Overridable Function CreateComprobantesConPagoIndex() As Boolean
            Return m_gMaestraDAL.CreateComprobantesConPagoIndex()

        End Function
        Public Overridable Function BuildQueryComprobantesConPagoIndex() As String
            Return m_gMaestraDAL.BuildQueryComprobantesConPagoIndex()
        End Function
#End Region

        ''' <summary>
        ''' This registers under GetGenericReporteFacturasDetallado_GDT or _AUD and forces
        ''' ActualizarPorChk to True, so each call stores its SQL and filters again.
        ''' </summary>
        Public Function GerCreateGenericReporteFacturasDetallado(Satellite As Integer)
            Dim ReportId As Integer = 0
            Dim Maestra As New CLS_MAESTRA
            ' The statement calls a fixed procedure with @FECHA_I, @FECHA_F and @ORIGEN by
            ' position, in the same order as the three filters added below. Renaming a filter
            ' means editing this string as well.
            Dim StrSql As String = If(Satellite = 0, "EXEC SP_RPT_Zalrevik_Comprobantes @FECHA_I,@FECHA_F ,@ORIGEN", "EXEC SP_RPT_AuditaNET_Comprobantes @FECHA_I,@FECHA_F ,@ORIGEN")
            Dim ReportBal As New CLS_ReportBAL
            Dim ReportName As String = String.Empty
            If Satellite = 0 Then ReportName = GetGenericReporteFacturasDetallado_GDT
            If Satellite = 1 Then ReportName = GetGenericReporteFacturasDetallado_AUD
            Dim ReportInfo As CLS_ReportInfo = ReportBal.GetReport(ReportName)
            If ReportInfo Is Nothing OrElse Not ReportInfo.Id > 0 Then ReportInfo = New CLS_ReportInfo
            ReportInfo.Name = ReportName
            ReportInfo.Description = String.Format("{0} {1}", "Reportes Comprobantes ", If(Satellite = 0, "Zalrevik", "AuditaNET"))
            ReportInfo.ReportType = CLS_ReportInfo.eReportType.SqlStored
            ReportInfo.SQLStatement = StrSql
            ReportInfo.ActualizarPorChk = True
            Dim Questions As New List(Of CLS_ReportQuestionInfo)
            Dim QuestionRep As CLS_ReportQuestionInfo

            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@FECHA_I"
                .FilterPrompt = "Fecha Inicial"
                .FieldType = "FECHA"
                ' This report uses the operator text "Igual a" where the others use "=". Neither
                ' date filter is marked required.
                .CompareOperator = "Igual a"
            End With
            Questions.Add(QuestionRep)

            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@FECHA_F"
                .FilterPrompt = "Fecha Final"
                .FieldType = "FECHA"
                .CompareOperator = "Igual a"
            End With
            Questions.Add(QuestionRep)

            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@ORIGEN"
                .FilterPrompt = "Tipos de Origen"
                .FieldType = "TEXTO"
                .CompareOperator = "Igual a"
                ' @ORIGEN is required and defaults to "Proveedores".
                .DefaultValue = "Proveedores"
                .Obligatorio = True
            End With
            Questions.Add(QuestionRep)

            If ReportInfo.ActualizarPorChk Then ReportId = ReportBal.Save(ReportInfo, Questions)
            If ReportInfo.Id > 0 Then ReportId = ReportInfo.Id
            Return ReportId
        End Function

        Public Function GetOrCreateGetReporteFacturasDetallado(Satellite As Integer, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames, FieldsComprobanteDet As CLS_gComprobanteDetalleInfo.FieldNames) As Integer
            Dim ReportId As Integer = 0
            Dim Maestra As New CLS_MAESTRA
            Dim origenBal As New CLS_gOrigen
            ' The origin help is found or created through CLS_gOrigen before anything else, so
            ' this happens on every call even when the report is not saved.
            Dim IdOrigen As Integer = origenBal.GetOrCreateHelp

            ' The script uses the three FieldNames maps, including the detail-line map.
            Dim StrSql As String = gMaestraDAL.GetFacturasDetallado(Satellite, FieldsMaestra, FieldsComprobante, FieldsComprobanteDet)
            Dim ReportBal As New CLS_ReportBAL
            Dim ReportName As String = If(Satellite = 0, GetFacturasDetallado_GDT, GetFacturasDetallado_AUD)
            Dim ReportInfo As CLS_ReportInfo = ReportBal.GetReport(ReportName)
            If ReportInfo Is Nothing OrElse Not ReportInfo.Id > 0 Then ReportInfo = New CLS_ReportInfo
            ReportInfo.Name = ReportName
            ReportInfo.Description = String.Format("Reporte FacturasDetallado {0}", If(Satellite = 0, "Zalrevik", "AuditaNET"))
            ReportInfo.ReportType = CLS_ReportInfo.eReportType.SqlStored
            ReportInfo.SQLStatement = StrSql
            Dim Questions As New List(Of CLS_ReportQuestionInfo)
            Dim QuestionRep As CLS_ReportQuestionInfo
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@FECHA_I"
                .FilterPrompt = "Fecha Inicial"
                .FieldType = "FECHA"
                .CompareOperator = "="
            End With
            Questions.Add(QuestionRep)
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@FECHA_F"
                .FilterPrompt = "Fecha Final"
                .FieldType = "FECHA"
                .CompareOperator = "="
            End With
            Questions.Add(QuestionRep)
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@ORIGEN"
                .FilterPrompt = "Origen"
                .FieldType = "TEXTO"
                .CompareOperator = "="
                .DefaultValue = "Proveedores"
                ' HelpId links the @ORIGEN prompt to the help found or created above.
                .HelpId = IdOrigen
                .Obligatorio = True
            End With
            Questions.Add(QuestionRep)
            If ReportInfo.ActualizarPorChk Then ReportId = ReportBal.Save(ReportInfo, Questions)
            If ReportInfo.Id > 0 Then ReportId = ReportInfo.Id
            Return ReportId
        End Function

        ''' <summary>
        ''' Summary-invoice report with the same three filters and origin help as the detailed one.
        ''' Its SQL comes from GetReporteFacturasResumen with the maestra and comprobante maps.
        ''' </summary>
        Public Function GetOrCreateGetReporteFacturasResumen(Satellite As Integer, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames) As Integer
            Dim ReportId As Integer = 0
            Dim Maestra As New CLS_MAESTRA
            Dim origenBal As New CLS_gOrigen
            Dim IdOrigen As Integer = origenBal.GetOrCreateHelp

            ' Only two FieldNames maps are needed for the summary script.
            Dim StrSql As String = gMaestraDAL.GetReporteFacturasResumen(Satellite, FieldsMaestra, FieldsComprobante)
            Dim ReportBal As New CLS_ReportBAL
            Dim ReportName As String = If(Satellite = 0, GetReporteFacturasResumen_GDT, GetReporteFacturasResumen_AUD)
            Dim ReportInfo As CLS_ReportInfo = ReportBal.GetReport(ReportName)
            If ReportInfo Is Nothing OrElse Not ReportInfo.Id > 0 Then ReportInfo = New CLS_ReportInfo
            ReportInfo.Name = ReportName
            ReportInfo.Description = String.Format("Reporte Resumen de Facturas {0}", If(Satellite = 0, "Zalrevik", "AuditaNET"))
            ReportInfo.ReportType = CLS_ReportInfo.eReportType.SqlStored
            ReportInfo.SQLStatement = StrSql
            Dim Questions As New List(Of CLS_ReportQuestionInfo)
            Dim QuestionRep As CLS_ReportQuestionInfo
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@FECHA_I"
                .FilterPrompt = "Fecha Inicial"
                .FieldType = "FECHA"
                .CompareOperator = "="
            End With
            Questions.Add(QuestionRep)
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@FECHA_F"
                .FilterPrompt = "Fecha Final"
                .FieldType = "FECHA"
                .CompareOperator = "="
            End With
            Questions.Add(QuestionRep)
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@ORIGEN"
                .FilterPrompt = "Origen"
                .FieldType = "TEXTO"
                .CompareOperator = "="
                .DefaultValue = "Proveedores"
                .HelpId = IdOrigen
                .Obligatorio = True
            End With
            Questions.Add(QuestionRep)
            If ReportInfo.ActualizarPorChk Then ReportId = ReportBal.Save(ReportInfo, Questions)
            If ReportInfo.Id > 0 Then ReportId = ReportInfo.Id
            Return ReportId
        End Function

        ''' <summary>
        ''' Registers the sales-by-client report with DAL-built SQL and two optional date filters.
        ''' The save follows the stored or default ActualizarPorChk.
        ''' </summary>
        Public Function GetOrCreateGetReporteGetVentasCliente_100(Satellite As Integer, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames) As Integer
            Dim ReportId As Integer = 0
            Dim Maestra As New CLS_MAESTRA
            ' The script is built from the maestra and comprobante maps for the chosen satellite.
            Dim StrSql As String = gMaestraDAL.GetReporteGetVentasCliente_100(Satellite, FieldsMaestra, FieldsComprobante)
            Dim ReportBal As New CLS_ReportBAL
            Dim ReportName As String = If(Satellite = 0, GetReporteGetVentasCliente_100_GDT, GetReporteGetVentasCliente_100_AUD)
            Dim ReportInfo As CLS_ReportInfo = ReportBal.GetReport(ReportName)
            If ReportInfo Is Nothing OrElse Not ReportInfo.Id > 0 Then ReportInfo = New CLS_ReportInfo
            ReportInfo.Name = ReportName
            ReportInfo.Description = String.Format("Ventas x clientes totales - total de clientes {0}", If(Satellite = 0, "Zalrevik", "AuditaNET"))
            ReportInfo.ReportType = CLS_ReportInfo.eReportType.SqlStored
            ReportInfo.SQLStatement = StrSql
            Dim Questions As New List(Of CLS_ReportQuestionInfo)
            Dim QuestionRep As CLS_ReportQuestionInfo
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                ' @FECHAINICIAL and @FECHAFINAL are not marked required and both use "=".
                .FilterName = "@FECHAINICIAL"
                .FilterPrompt = "Fecha Inicial"
                .FieldType = "FECHA"
                .CompareOperator = "="
            End With
            Questions.Add(QuestionRep)
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@FECHAFINAL"
                .FilterPrompt = "Fecha Final"
                .FieldType = "FECHA"
                .CompareOperator = "="
            End With
            Questions.Add(QuestionRep)
            ' Same save gate and Id rule as the other registrations.
            If ReportInfo.ActualizarPorChk Then ReportId = ReportBal.Save(ReportInfo, Questions)
            If ReportInfo.Id > 0 Then ReportId = ReportInfo.Id
            Return ReportId
        End Function

        ''' <summary>
        ''' Same as the sales-by-client registration, except that no Description is assigned. A
        ''' stored record keeps its text, and a new one keeps CLS_ReportInfo's default.
        ''' </summary>
        Public Function GetOrCreateGetReporteGetComprasProveedor_100(Satellite As Integer, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames) As Integer
            Dim ReportId As Integer = 0
            Dim Maestra As New CLS_MAESTRA
            Dim StrSql As String = gMaestraDAL.GetReporteGetComprasProveedor_100(Satellite, FieldsMaestra, FieldsComprobante)
            Dim ReportBal As New CLS_ReportBAL
            Dim ReportName As String = If(Satellite = 0, GetReporteGetComprasProveedor_100_GDT, GetReporteGetComprasProveedor_100_AUD)
            Dim ReportInfo As CLS_ReportInfo = ReportBal.GetReport(ReportName)
            If ReportInfo Is Nothing OrElse Not ReportInfo.Id > 0 Then ReportInfo = New CLS_ReportInfo
            ' Only Name, type and SQL are refreshed on the record.
            ReportInfo.Name = ReportName
            ReportInfo.ReportType = CLS_ReportInfo.eReportType.SqlStored
            ReportInfo.SQLStatement = StrSql
            Dim Questions As New List(Of CLS_ReportQuestionInfo)
            Dim QuestionRep As CLS_ReportQuestionInfo
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@FECHAINICIAL"
                .FilterPrompt = "Fecha Inicial"
                .FieldType = "FECHA"
                .CompareOperator = "="
            End With
            Questions.Add(QuestionRep)
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@FECHAFINAL"
                .FilterPrompt = "Fecha Final"
                .FieldType = "FECHA"
                .CompareOperator = "="
            End With
            Questions.Add(QuestionRep)
            If ReportInfo.ActualizarPorChk Then ReportId = ReportBal.Save(ReportInfo, Questions)
            If ReportInfo.Id > 0 Then ReportId = ReportInfo.Id
            Return ReportId
        End Function

        ''' <summary>
        ''' Purchases-by-product report. The script also uses the detail-line map, and, as with
        ''' purchases by supplier, no Description is set.
        ''' </summary>
        Public Function GetOrCreateGetReporteGetComprasProducto_100(Satellite As Integer, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobante As CLS_gComprobanteInfo.FieldNames, FieldsComprobanteDet As CLS_gComprobanteDetalleInfo.FieldNames) As Integer
            Dim ReportId As Integer = 0
            Dim Maestra As New CLS_MAESTRA
            Dim StrSql As String = gMaestraDAL.GetReporteGetComprasProducto_100(Satellite, FieldsMaestra, FieldsComprobante, FieldsComprobanteDet)
            Dim ReportBal As New CLS_ReportBAL
            Dim ReportName As String = If(Satellite = 0, GetReporteGetComprasProducto_100_GDT, GetReporteGetComprasProducto_100_AUD)
            Dim ReportInfo As CLS_ReportInfo = ReportBal.GetReport(ReportName)
            If ReportInfo Is Nothing OrElse Not ReportInfo.Id > 0 Then ReportInfo = New CLS_ReportInfo
            ReportInfo.Name = ReportName
            ReportInfo.ReportType = CLS_ReportInfo.eReportType.SqlStored
            ReportInfo.SQLStatement = StrSql
            Dim Questions As New List(Of CLS_ReportQuestionInfo)
            Dim QuestionRep As CLS_ReportQuestionInfo
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@FECHAINICIAL"
                .FilterPrompt = "Fecha Inicial"
                .FieldType = "FECHA"
                .CompareOperator = "="
            End With
            Questions.Add(QuestionRep)
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@FECHAFINAL"
                .FilterPrompt = "Fecha Final"
                .FieldType = "FECHA"
                .CompareOperator = "="
            End With
            Questions.Add(QuestionRep)
            If ReportInfo.ActualizarPorChk Then ReportId = ReportBal.Save(ReportInfo, Questions)
            If ReportInfo.Id > 0 Then ReportId = ReportInfo.Id
            Return ReportId
        End Function

        ''' <summary>
        ''' Sales-by-product report. Its script takes only the maestra map, and no Description is
        ''' set.
        ''' </summary>
        Public Function GetOrCreateGetReporteGetVentasProducto_100(Satellite As Integer, FieldsMaestra As CLS_gMaestraInfo.FieldNames) As Integer
            Dim ReportId As Integer = 0
            Dim Maestra As New CLS_MAESTRA
            Dim StrSql As String = gMaestraDAL.GetReporteGetVentasProducto_100(Satellite, FieldsMaestra)
            Dim ReportBal As New CLS_ReportBAL
            Dim ReportName As String = If(Satellite = 0, GetReporteGetVentasProducto_100_GDT, GetReporteGetVentasProducto_100_AUD)
            Dim ReportInfo As CLS_ReportInfo = ReportBal.GetReport(ReportName)
            If ReportInfo Is Nothing OrElse Not ReportInfo.Id > 0 Then ReportInfo = New CLS_ReportInfo
            ReportInfo.Name = ReportName
            ReportInfo.ReportType = CLS_ReportInfo.eReportType.SqlStored
            ReportInfo.SQLStatement = StrSql
            Dim Questions As New List(Of CLS_ReportQuestionInfo)
            Dim QuestionRep As CLS_ReportQuestionInfo
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@FECHAINICIAL"
                .FilterPrompt = "Fecha Inicial"
                .FieldType = "FECHA"
                .CompareOperator = "="
            End With
            Questions.Add(QuestionRep)
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@FECHAFINAL"
                .FilterPrompt = "Fecha Final"
                .FieldType = "FECHA"
                .CompareOperator = "="
            End With
            Questions.Add(QuestionRep)
            If ReportInfo.ActualizarPorChk Then ReportId = ReportBal.Save(ReportInfo, Questions)
            If ReportInfo.Id > 0 Then ReportId = ReportInfo.Id
            Return ReportId
        End Function

        ''' <summary>
        ''' Registers the duplicate-invoice report with SQL from the DAL and no filter questions.
        ''' </summary>
        Public Function GetOrCreateGetReporteGetFacturasDuplicadas(Satellite As Integer, FieldsMaestra As CLS_gMaestraInfo.FieldNames) As Integer
            Dim ReportId As Integer = 0
            Dim Maestra As New CLS_MAESTRA
            Dim StrSql As String = gMaestraDAL.GetReporteGetFacturasDuplicadas(Satellite, FieldsMaestra)
            Dim ReportBal As New CLS_ReportBAL
            Dim ReportName As String = If(Satellite = 0, GetReporteGetFacturasDuplicadas_GDT, GetReporteGetFacturasDuplicadas_AUD)
            Dim ReportInfo As CLS_ReportInfo = ReportBal.GetReport(ReportName)
            If ReportInfo Is Nothing OrElse Not ReportInfo.Id > 0 Then ReportInfo = New CLS_ReportInfo
            ReportInfo.Name = ReportName
            ReportInfo.Description = String.Format("Facturas Duplicadas {0}", If(Satellite = 0, "Zalrevik", "AuditaNET"))
            ReportInfo.ReportType = CLS_ReportInfo.eReportType.SqlStored
            ReportInfo.SQLStatement = StrSql
            ' The empty list means the report is saved with no filters.
            Dim Questions As New List(Of CLS_ReportQuestionInfo)
            ' With an empty question list the save still runs when the flag allows.
            If ReportInfo.ActualizarPorChk Then ReportId = ReportBal.Save(ReportInfo, Questions)
            If ReportInfo.Id > 0 Then ReportId = ReportInfo.Id
            Return ReportId
        End Function

        ''' <summary>
        ''' Registers the annual sales report. When the update flag is on, it then creates or
        ''' refreshes a layout attachment keyed by ProgramSec "dbCONF_REPORTES" and the report Id.
        ''' Satellite 0 picks GetVentasAnualZalrevik, and other values pick GetVentasAnualAuditaNET.
        ''' </summary>
        Public Function GetOrCreateGetReporteVentasAnualGeneric(Satellite As Integer, FieldMaestra As CLS_gMaestraInfo.FieldNames, FieldComprobante As CLS_gComprobanteInfo.FieldNames) As Integer
            Dim ReportId As Integer = 0
            Dim Maestra As New CLS_MAESTRA
            ' The DAL method spelled GerReporteVentasAnualScript builds the SQL from the two maps.
            Dim StrSql As String = gMaestraDAL.GerReporteVentasAnualScript(Satellite, FieldMaestra, FieldComprobante)
            Dim ReportBal As New CLS_ReportBAL
            Dim ReportName As String = If(Satellite = 0, GetVentasAnualZalrevik, GetVentasAnualAuditaNET)
            Dim ReportInfo As CLS_ReportInfo = ReportBal.GetReport(ReportName)
            If ReportInfo Is Nothing OrElse Not ReportInfo.Id > 0 Then ReportInfo = New CLS_ReportInfo
            ReportInfo.Name = ReportName
            ReportInfo.Description = String.Format("Formato de impresion {0}", If(Satellite = 0, "Zalrevik", "AuditaNET"))
            ReportInfo.ReportType = CLS_ReportInfo.eReportType.SqlStored
            ReportInfo.SQLStatement = StrSql
            Dim Questions As New List(Of CLS_ReportQuestionInfo)
            Dim QuestionRep As CLS_ReportQuestionInfo
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@ANIO"
                .FilterPrompt = "Año a Consultar"
                .FieldType = "NUMERO"
                .CompareOperator = "="
                ' The year filter takes the DefaultBooks.Country help and is not marked required.
                .HelpId = DefaultBooks.Country.GetOrCreateHelp()
            End With
            Questions.Add(QuestionRep)

            ' Save runs only when the flag is set. Its result is kept when the record has no
            ' positive Id.
            If ReportInfo.ActualizarPorChk Then ReportId = ReportBal.Save(ReportInfo, Questions)
            ' A stored positive Id overrides Save's result.
            If ReportInfo.Id > 0 Then
                ReportId = ReportInfo.Id
            Else
                ReportId = ReportId
            End If


            'Creando el Attach
            If ReportInfo.ActualizarPorChk Then
                Dim RepLayOut As Byte() = Nothing
                Dim FileAtBal As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach()
                ' An existing attachment for this report Id is looked up first. When none with a
                ' positive Id is found, a new info object with ProgramSec and IdSec is made, so a
                ' stored attachment is reused.
                Dim ReportAttachInfo As CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo = FileAtBal.GetFileAttach("dbCONF_REPORTES", ReportId, False)
                ' A result of Nothing or an Id of 0 or less both count as no attachment.
                If ReportAttachInfo Is Nothing OrElse Not ReportAttachInfo.Id > 0 Then
                    ReportAttachInfo = New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo() With {.ProgramSec = "dbCONF_REPORTES", .IdSec = ReportId}
                End If
                ReportAttachInfo.AttachDate = Now
                ' The .rpt file name is chosen by satellite, and AttachDate is stamped with the
                ' current time on each save.
                ReportAttachInfo.FileName = If(Satellite = 0, "Ventas_Totales03_Zalrevik.rpt", "Ventas_Totales03.rpt")
                ReportAttachInfo.FileData = RepLayOut
                FileAtBal.Save(ReportAttachInfo)

            End If
            Return ReportId
        End Function
        ''' <summary>
        ''' Same two-step registration as the annual sales report, with the DAL's purchases script
        ''' and its own .rpt name.
        ''' </summary>
        Public Function GetOrCreateGetReporteComprasAnualGeneric(Satellite As Integer, FieldMaestra As CLS_gMaestraInfo.FieldNames, FieldComprobante As CLS_gComprobanteInfo.FieldNames) As Integer
            Dim ReportId As Integer = 0
            Dim Maestra As New CLS_MAESTRA
            ' The DAL method spelled GerReporteComprasAnualScript supplies the SQL.
            Dim StrSql As String = gMaestraDAL.GerReporteComprasAnualScript(Satellite, FieldMaestra, FieldComprobante)
            Dim ReportBal As New CLS_ReportBAL
            Dim ReportName As String = If(Satellite = 0, GetComprasAnualZalrevik, GetComprasAnualAuditaNET)
            Dim ReportInfo As CLS_ReportInfo = ReportBal.GetReport(ReportName)
            If ReportInfo Is Nothing OrElse Not ReportInfo.Id > 0 Then ReportInfo = New CLS_ReportInfo
            ReportInfo.Name = ReportName
            ReportInfo.Description = String.Format("Formato de impresion {0}", If(Satellite = 0, "Zalrevik", "AuditaNET"))
            ReportInfo.ReportType = CLS_ReportInfo.eReportType.SqlStored
            ReportInfo.SQLStatement = StrSql
            Dim Questions As New List(Of CLS_ReportQuestionInfo)
            Dim QuestionRep As CLS_ReportQuestionInfo
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@ANIO"
                .FilterPrompt = "Año a Consultar"
                .FieldType = "NUMERO"
                .CompareOperator = "="
                ' The year filter uses the same Country help as in the sales report.
                .HelpId = DefaultBooks.Country.GetOrCreateHelp()
            End With
            Questions.Add(QuestionRep)

            If ReportInfo.ActualizarPorChk Then ReportId = ReportBal.Save(ReportInfo, Questions)
            If ReportInfo.Id > 0 Then
                ReportId = ReportInfo.Id
            Else
                ReportId = ReportId
            End If


            'Creando el Attach
            If ReportInfo.ActualizarPorChk Then
                Dim RepLayOut As Byte() = Nothing
                Dim FileAtBal As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach()
                Dim ReportAttachInfo As CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo = FileAtBal.GetFileAttach("dbCONF_REPORTES", ReportId, False)
                If ReportAttachInfo Is Nothing OrElse Not ReportAttachInfo.Id > 0 Then
                    ReportAttachInfo = New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo() With {.ProgramSec = "dbCONF_REPORTES", .IdSec = ReportId}
                End If
                ReportAttachInfo.AttachDate = Now
                ReportAttachInfo.FileName = If(Satellite = 0, "Compras_Totales02_Zalrevik.rpt", "Compras_Totales02.rpt")
                ReportAttachInfo.FileData = RepLayOut
                FileAtBal.Save(ReportAttachInfo)

            End If
            Return ReportId
        End Function
        Public Function GetOrCreateReportVentasCliente8020Generic(Satellite As Integer, FieldMaestra As CLS_gMaestraInfo.FieldNames) As Integer
            Dim ReportId As Integer = 0
            Dim Maestra As New CLS_MAESTRA
            ' Only the maestra map is passed to the script builder.
            Dim StrSql As String = gMaestraDAL.GerReporteVentasClientes8020GenericScript(Satellite, FieldMaestra)
            Dim ReportBal As New CLS_ReportBAL
            Dim ReportName As String = If(Satellite = 0, GetClientes8020Zalrevik, GetClientes8020AuditaNET)
            Dim ReportInfo As CLS_ReportInfo = ReportBal.GetReport(ReportName)
            If ReportInfo Is Nothing OrElse Not ReportInfo.Id > 0 Then ReportInfo = New CLS_ReportInfo
            ReportInfo.Name = ReportName
            ReportInfo.Description = String.Format("Formato de impresion {0}", If(Satellite = 0, "Zalrevik", "AuditaNET"))
            ReportInfo.ReportType = CLS_ReportInfo.eReportType.SqlStored
            ReportInfo.SQLStatement = StrSql
            Dim Questions As New List(Of CLS_ReportQuestionInfo)
            Dim QuestionRep As CLS_ReportQuestionInfo
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@FechaInicial"
                .FilterPrompt = "Fecha de Inicio"
                .FieldType = "FECHA"
                ' The range operators mark these two filters as the start and end of the period.
                .CompareOperator = ">="
                .Obligatorio = True
            End With
            Questions.Add(QuestionRep)

            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@FechaFinal"
                .FilterPrompt = "Fecha Final"
                .FieldType = "FECHA"
                .CompareOperator = "<="
                .Obligatorio = True
            End With
            Questions.Add(QuestionRep)

            If ReportInfo.ActualizarPorChk Then ReportId = ReportBal.Save(ReportInfo, Questions)
            If ReportInfo.Id > 0 Then
                ReportId = ReportInfo.Id
            Else
                ReportId = ReportId
            End If
            ' The layout attachment is refreshed only when the report itself was saved.
            If ReportInfo.ActualizarPorChk Then
                Dim RepLayOut As Byte() = Nothing
                Dim FileAtBal As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach()
                Dim ReportAttachInfo As CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo = FileAtBal.GetFileAttach("dbCONF_REPORTES", ReportId, False)
                If ReportAttachInfo Is Nothing OrElse Not ReportAttachInfo.Id > 0 Then
                    ReportAttachInfo = New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo() With {.ProgramSec = "dbCONF_REPORTES", .IdSec = ReportId}
                End If
                ReportAttachInfo.AttachDate = Now
                ReportAttachInfo.FileName = If(Satellite = 0, "Ventas_Cliente_80_20_Zalrevik.rpt", "Ventas_Cliente_80_20.rpt")
                ReportAttachInfo.FileData = RepLayOut
                FileAtBal.Save(ReportAttachInfo)

            End If
            Return ReportId
        End Function
        ''' <summary>
        ''' Registers the 80-20 supplier-purchases report, with the same filters and attachment step
        ''' as the client report.
        ''' </summary>
        Public Function GetOrCreateReportComprasProveedores8020Generic(Satellite As Integer, FieldMaestra As CLS_gMaestraInfo.FieldNames, FieldComprobante As CLS_gComprobanteInfo.FieldNames) As Integer
            Dim ReportId As Integer = 0
            Dim Maestra As New CLS_MAESTRA
            ' The supplier script uses the maestra and comprobante maps.
            Dim StrSql As String = gMaestraDAL.GerReporteComprasProveedores8020GenericScript(Satellite, FieldMaestra, FieldComprobante)
            Dim ReportBal As New CLS_ReportBAL
            Dim ReportName As String = If(Satellite = 0, GetProveedores8020Zalrevik, GetProveedores8020AuditaNET)
            Dim ReportInfo As CLS_ReportInfo = ReportBal.GetReport(ReportName)
            If ReportInfo Is Nothing OrElse Not ReportInfo.Id > 0 Then ReportInfo = New CLS_ReportInfo
            ReportInfo.Name = ReportName
            ReportInfo.Description = String.Format("Formato de impresion {0}", If(Satellite = 0, "Zalrevik", "AuditaNET"))
            ReportInfo.ReportType = CLS_ReportInfo.eReportType.SqlStored
            ReportInfo.SQLStatement = StrSql
            Dim Questions As New List(Of CLS_ReportQuestionInfo)
            Dim QuestionRep As CLS_ReportQuestionInfo
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@FechaInicial"
                .FilterPrompt = "Fecha de Inicio"
                .FieldType = "FECHA"
                .CompareOperator = ">="
                .Obligatorio = True
            End With
            Questions.Add(QuestionRep)

            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@FechaFinal"
                .FilterPrompt = "Fecha Final"
                .FieldType = "FECHA"
                .CompareOperator = "<="
                .Obligatorio = True
            End With
            Questions.Add(QuestionRep)

            If ReportInfo.ActualizarPorChk Then ReportId = ReportBal.Save(ReportInfo, Questions)
            If ReportInfo.Id > 0 Then
                ReportId = ReportInfo.Id
            Else
                ReportId = ReportId
            End If

            ' Same gated layout attachment, with the supplier .rpt name.
            If ReportInfo.ActualizarPorChk Then
                Dim RepLayOut As Byte() = Nothing
                Dim FileAtBal As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach()
                Dim ReportAttachInfo As CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo = FileAtBal.GetFileAttach("dbCONF_REPORTES", ReportId, False)
                If ReportAttachInfo Is Nothing OrElse Not ReportAttachInfo.Id > 0 Then
                    ReportAttachInfo = New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo() With {.ProgramSec = "dbCONF_REPORTES", .IdSec = ReportId}
                End If
                ReportAttachInfo.AttachDate = Now
                ReportAttachInfo.FileName = If(Satellite = 0, "Compras_Proveedores_80_20_Zalrevik.rpt", "Compras_Proveedores_80_20.rpt")
                ReportAttachInfo.FileData = RepLayOut
                FileAtBal.Save(ReportAttachInfo)

            End If

            Return ReportId
        End Function

        ''' <summary>
        ''' Forwards every argument unchanged to the DAL's import and returns its string. No Try
        ''' block wraps it.
        ''' </summary>
        Public Function ImportarFenreVikZalrevik(FHAINI As Integer, FHAFIN As Integer, m_Servidor As String, m_protocolo As String, m_puerto As String, m_Service_Name As String, m_database As String, m_usuario As String, m_password As String, Origen As String, PaqueteOracle As String, FuncionProveedores As String, Procedimiento As String, MultiEmpresa As Integer, LicenciaM As String, Id_proyecto As Integer, ConexionStringNuevo As String, TablaActiva As String, RFC_Empresa As String) As String
            Return m_gMaestraDAL.ImportarFenreVikZalrevik(FHAINI, FHAFIN, m_Servidor, m_protocolo, m_puerto, m_Service_Name, m_database, m_usuario, m_password, Origen, PaqueteOracle, FuncionProveedores, Procedimiento, MultiEmpresa, LicenciaM, Id_proyecto, ConexionStringNuevo, TablaActiva, RFC_Empresa)
        End Function

        ''' <summary>
        ''' Registers the 80-20 product-purchases report, with the same two required date filters
        ''' and attachment step.
        ''' </summary>
        Public Function GetOrCreateReportComprasProductos8020Generic(Satellite As Integer, FieldMaestra As CLS_gMaestraInfo.FieldNames, FieldComprobante As CLS_gComprobanteInfo.FieldNames, FieldsComprobanteDet As CLS_gComprobanteDetalleInfo.FieldNames) As Integer
            Dim ReportId As Integer = 0
            Dim Maestra As New CLS_MAESTRA
            ' The script uses three maps, including the detail-line map.
            Dim StrSql As String = gMaestraDAL.GerReporteComprasProductos8020GenericScript(Satellite, FieldMaestra, FieldComprobante, FieldsComprobanteDet)
            Dim ReportBal As New CLS_ReportBAL
            Dim ReportName As String = If(Satellite = 0, GetComprasProductos8020Zalrevik, GetComprasProductos8020AuditaNET)
            Dim ReportInfo As CLS_ReportInfo = ReportBal.GetReport(ReportName)
            If ReportInfo Is Nothing OrElse Not ReportInfo.Id > 0 Then ReportInfo = New CLS_ReportInfo
            ReportInfo.Name = ReportName
            ReportInfo.Description = String.Format("Formato de impresion {0}", If(Satellite = 0, "Zalrevik", "AuditaNET"))
            ReportInfo.ReportType = CLS_ReportInfo.eReportType.SqlStored
            ReportInfo.SQLStatement = StrSql
            Dim Questions As New List(Of CLS_ReportQuestionInfo)
            Dim QuestionRep As CLS_ReportQuestionInfo
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@FechaInicial"
                .FilterPrompt = "Fecha de Inicio"
                .FieldType = "FECHA"
                .CompareOperator = ">="
                .Obligatorio = True
            End With
            Questions.Add(QuestionRep)

            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@FechaFinal"
                .FilterPrompt = "Fecha Final"
                .FieldType = "FECHA"
                .CompareOperator = "<="
                .Obligatorio = True
            End With
            Questions.Add(QuestionRep)

            If ReportInfo.ActualizarPorChk Then ReportId = ReportBal.Save(ReportInfo, Questions)
            If ReportInfo.Id > 0 Then
                ReportId = ReportInfo.Id
            Else
                ReportId = ReportId
            End If

            If ReportInfo.ActualizarPorChk Then
                Dim RepLayOut As Byte() = Nothing
                Dim FileAtBal As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach()
                Dim ReportAttachInfo As CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo = FileAtBal.GetFileAttach("dbCONF_REPORTES", ReportId, False)
                If ReportAttachInfo Is Nothing OrElse Not ReportAttachInfo.Id > 0 Then
                    ReportAttachInfo = New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo() With {.ProgramSec = "dbCONF_REPORTES", .IdSec = ReportId}
                End If
                ReportAttachInfo.AttachDate = Now
                ' The .rpt name for this report is chosen by satellite, like the others.
                ReportAttachInfo.FileName = If(Satellite = 0, "Compras_Producto_80_20_05_Zalrevik.rpt", "Compras_Producto_80_20_05.rpt")
                ReportAttachInfo.FileData = RepLayOut
                FileAtBal.Save(ReportAttachInfo)

            End If
            Return ReportId
        End Function

        Public Function GetOrCreateReportIngresosVsEgresosGeneric(Satellite As Integer) As Integer
            Dim ReportId As Integer = 0
            Dim Maestra As New CLS_MAESTRA
            ' The named argument @ANIO = @ANIO passes the report's @ANIO filter value by name to
            ' the satellite's totals procedure.
            Dim StrSql As String = If(Satellite = 0, "EXEC [DBO].[usp_ZALREVIK_GET_COMPRAS_TOTALES] @ANIO = @ANIO", "EXEC [DBO].[usp_AUDITANET_GET_COMPRAS_TOTALES] @ANIO = @ANIO")
            Dim ReportBal As New CLS_ReportBAL
            Dim ReportName As String = If(Satellite = 0, GetIngresoVsEgresoAnualZalrevik, GetIngresoVsEgresoAnualAuditaNET)
            Dim ReportInfo As CLS_ReportInfo = ReportBal.GetReport(ReportName)
            If ReportInfo Is Nothing OrElse Not ReportInfo.Id > 0 Then ReportInfo = New CLS_ReportInfo
            ReportInfo.Name = ReportName
            ReportInfo.Description = String.Format("Formato de impresion {0}", If(Satellite = 0, "Zalrevik", "AuditaNET"))
            ReportInfo.ReportType = CLS_ReportInfo.eReportType.SqlStored
            ReportInfo.SQLStatement = StrSql
            Dim Questions As New List(Of CLS_ReportQuestionInfo)
            Dim QuestionRep As CLS_ReportQuestionInfo
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@ANIO"
                .FilterPrompt = "Año"
                .FieldType = "NUMERO"
                .CompareOperator = "="
                .Obligatorio = True
            End With
            Questions.Add(QuestionRep)

            If ReportInfo.ActualizarPorChk Then ReportId = ReportBal.Save(ReportInfo, Questions)
            If ReportInfo.Id > 0 Then
                ReportId = ReportInfo.Id
            Else
                ReportId = ReportId
            End If


            'Creando el Attach
            If ReportInfo.ActualizarPorChk Then
                Dim RepLayOut As Byte() = Nothing
                Dim FileAtBal As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach()
                Dim ReportAttachInfo As CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo = FileAtBal.GetFileAttach("dbCONF_REPORTES", ReportId, False)
                If ReportAttachInfo Is Nothing OrElse Not ReportAttachInfo.Id > 0 Then
                    ReportAttachInfo = New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo() With {.ProgramSec = "dbCONF_REPORTES", .IdSec = ReportId}
                End If
                ReportAttachInfo.AttachDate = Now
                ReportAttachInfo.FileName = If(Satellite = 0, "ResumenIngresoVsEgreso01_Zalrevik.rpt", "ResumenIngresoVsEgreso01.rpt")
                ReportAttachInfo.FileData = RepLayOut
                FileAtBal.Save(ReportAttachInfo)

            End If
            Return ReportId
        End Function
        ''' <summary>
        ''' Registers the 80-20 product-sales report, with the required date range and the
        ''' attachment step.
        ''' </summary>
        Public Function GetOrCreateReportVentasProducto8020Generic(Satellite As Integer, FieldMaestra As CLS_gMaestraInfo.FieldNames, FieldsComprobanteDet As CLS_gComprobanteDetalleInfo.FieldNames) As Integer
            Dim ReportId As Integer = 0
            Dim Maestra As New CLS_MAESTRA
            ' The script takes the maestra and detail-line maps only.
            Dim StrSql As String = gMaestraDAL.GerReporteVentasProductos8020GenericScript(Satellite, FieldMaestra, FieldsComprobanteDet)
            Dim ReportBal As New CLS_ReportBAL
            Dim ReportName As String = If(Satellite = 0, GetVentasProductos8020Zalrevik, GetVentasProductos8020AuditaNET)
            Dim ReportInfo As CLS_ReportInfo = ReportBal.GetReport(ReportName)
            If ReportInfo Is Nothing OrElse Not ReportInfo.Id > 0 Then ReportInfo = New CLS_ReportInfo
            ReportInfo.Name = ReportName
            ReportInfo.Description = String.Format("Formato de impresion {0}", If(Satellite = 0, "Zalrevik", "AuditaNET"))
            ReportInfo.ReportType = CLS_ReportInfo.eReportType.SqlStored
            ReportInfo.SQLStatement = StrSql
            Dim Questions As New List(Of CLS_ReportQuestionInfo)
            Dim QuestionRep As CLS_ReportQuestionInfo
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@FechaInicial"
                .FilterPrompt = "Fecha de Inicio"
                .FieldType = "FECHA"
                .CompareOperator = ">="
                .Obligatorio = True
            End With
            Questions.Add(QuestionRep)

            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@FechaFinal"
                .FilterPrompt = "Fecha Final"
                .FieldType = "FECHA"
                .CompareOperator = "<="
                .Obligatorio = True
            End With
            Questions.Add(QuestionRep)

            If ReportInfo.ActualizarPorChk Then ReportId = ReportBal.Save(ReportInfo, Questions)
            If ReportInfo.Id > 0 Then
                ReportId = ReportInfo.Id
            Else
                ReportId = ReportId
            End If
            ' Layout attachment, gated by the same flag as the save.
            If ReportInfo.ActualizarPorChk Then
                Dim RepLayOut As Byte() = Nothing
                Dim FileAtBal As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach()
                Dim ReportAttachInfo As CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo = FileAtBal.GetFileAttach("dbCONF_REPORTES", ReportId, False)
                If ReportAttachInfo Is Nothing OrElse Not ReportAttachInfo.Id > 0 Then
                    ReportAttachInfo = New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo() With {.ProgramSec = "dbCONF_REPORTES", .IdSec = ReportId}
                End If
                ReportAttachInfo.AttachDate = Now
                ReportAttachInfo.FileName = If(Satellite = 0, "Ventas_Producto_80_20_Zalrevik.rpt", "Ventas_Producto_80_20.rpt")
                ReportAttachInfo.FileData = RepLayOut
                FileAtBal.Save(ReportAttachInfo)

            End If
            Return ReportId
        End Function

        Public Function GetOrCreateReportProductsAnual2Generic(Satellite As Integer, FieldMaestra As CLS_gMaestraInfo.FieldNames, FieldComprobante As CLS_gComprobanteInfo.FieldNames, FieldsComprobanteDet As CLS_gComprobanteDetalleInfo.FieldNames) As Integer
            Dim ReportId As Integer = 0
            Dim Maestra As New CLS_MAESTRA
            ' Three maps feed the DAL script for this report.
            Dim StrSql As String = gMaestraDAL.GerReporteProductsAnual2GenericScript(Satellite, FieldMaestra, FieldComprobante, FieldsComprobanteDet)
            Dim ReportBal As New CLS_ReportBAL
            Dim ReportName As String = If(Satellite = 0, GetProductosAnual2Zalrevik, GetProductosAnual2AuditaNET)
            Dim ReportInfo As CLS_ReportInfo = ReportBal.GetReport(ReportName)
            If ReportInfo Is Nothing OrElse Not ReportInfo.Id > 0 Then ReportInfo = New CLS_ReportInfo
            ReportInfo.Name = ReportName
            ReportInfo.Description = String.Format("Formato de impresion {0}", If(Satellite = 0, "Zalrevik", "AuditaNET"))
            ReportInfo.ReportType = CLS_ReportInfo.eReportType.SqlStored
            ReportInfo.SQLStatement = StrSql
            Dim Questions As New List(Of CLS_ReportQuestionInfo)
            Dim QuestionRep As CLS_ReportQuestionInfo
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                ' @ORIGEN is added before @ANIO here, the reverse of the other annual reports.
                .FilterName = "@ORIGEN"
                .FilterPrompt = "ORIGEN"
                .FieldType = "TEXTO"
                .CompareOperator = "="
                .Obligatorio = True
                ' GetOrCreateReportHelp may insert the origin help record the first time it runs.
                .HelpId = GetOrCreateReportHelp()
            End With
            Questions.Add(QuestionRep)

            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@ANIO"
                .FilterPrompt = "AÑO"
                .FieldType = "NUMERO"
                .CompareOperator = "="
                .Obligatorio = True
            End With
            Questions.Add(QuestionRep)

            If ReportInfo.ActualizarPorChk Then ReportId = ReportBal.Save(ReportInfo, Questions)
            If ReportInfo.Id > 0 Then
                ReportId = ReportInfo.Id
            Else
                ReportId = ReportId
            End If

            ' Layout attachment with the products .rpt name for each satellite.
            If ReportInfo.ActualizarPorChk Then
                Dim RepLayOut As Byte() = Nothing
                Dim FileAtBal As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach()
                Dim ReportAttachInfo As CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo = FileAtBal.GetFileAttach("dbCONF_REPORTES", ReportId, False)
                If ReportAttachInfo Is Nothing OrElse Not ReportAttachInfo.Id > 0 Then
                    ReportAttachInfo = New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo() With {.ProgramSec = "dbCONF_REPORTES", .IdSec = ReportId}
                End If
                ReportAttachInfo.AttachDate = Now
                ' The .rpt file name is chosen by satellite.
                ReportAttachInfo.FileName = If(Satellite = 0, "rpt_gdt_products01_0_2.rpt", "rpt_aud_products01_0_2.rpt")
                ReportAttachInfo.FileData = RepLayOut
                FileAtBal.Save(ReportAttachInfo)

            End If
            Return ReportId
        End Function

        ''' <summary>
        ''' Registers the annual client and supplier summary report that GetCreateClientSupplierCube
        ''' uses as its source. Unlike the other registrations, this one ignores ActualizarPorChk.
        ''' </summary>
        Public Function GetOrCreateReportClientSuplierGeneric(Satellite As Integer, FieldMaestra As CLS_gMaestraInfo.FieldNames) As Integer
            Dim ReportId As Integer = 0
            Dim Maestra As New CLS_MAESTRA
            ' The script is built from the maestra map only.
            Dim StrSql As String = gMaestraDAL.GerReporteClientSuplierGenericScript(Satellite, FieldMaestra)
            Dim ReportBal As New CLS_ReportBAL
            Dim ReportName As String = If(Satellite = 0, GetClientSupplierRepCubeZalrevik, GetClientSupplierRepCubeAuditaNET)
            Dim ReportInfo As CLS_ReportInfo = ReportBal.GetReport(ReportName)
            If ReportInfo Is Nothing OrElse Not ReportInfo.Id > 0 Then ReportInfo = New CLS_ReportInfo
            ReportInfo.Name = ReportName
            ReportInfo.Description = String.Format("Reporte resumen anual de clientes y proveedores {0}", If(Satellite = 0, "Zalrevik", "AuditaNET"))
            ReportInfo.ReportType = CLS_ReportInfo.eReportType.SqlStored
            ReportInfo.SQLStatement = StrSql
            Dim Questions As New List(Of CLS_ReportQuestionInfo)
            Dim QuestionRep As CLS_ReportQuestionInfo
            ' Saving happens only when no stored record with a positive Id exists. An existing
            ' report is returned by Id, and its stored SQL and filters are not rewritten, even
            ' though the in-memory object was refreshed above.
            If Not ReportInfo.Id > 0 Then
                QuestionRep = New CLS_ReportQuestionInfo()
                With QuestionRep
                    .FilterName = "@ANIO"
                    .FilterPrompt = "Año"
                    .FieldType = "NUMERO"
                    .CompareOperator = "="
                    .Obligatorio = True
                End With
                Questions.Add(QuestionRep)

                QuestionRep = New CLS_ReportQuestionInfo()
                With QuestionRep
                    .FilterName = "@ORIGEN"
                    .FilterPrompt = "Origen"
                    .FieldType = "TEXTO"
                    .CompareOperator = "="
                    .Obligatorio = True
                    .HelpId = GetOrCreateReportHelp()
                End With
                Questions.Add(QuestionRep)

                ' For a new record the returned Id is Save's result.
                ReportId = ReportBal.Save(ReportInfo, Questions)
            Else
                ' The stored Id is returned without any save.
                ReportId = ReportInfo.Id
            End If
            Return ReportId
        End Function

        ''' <summary>
        ''' Creates the client and supplier OLAP cube when none with that name exists. The cube
        ''' points at the summary report, and a layout attachment is added. Declared without a
        ''' return type and without a Return, so it yields Nothing in every case.
        ''' </summary>
        Public Function GetCreateClientSupplierCube(Satellite As Integer, FieldMaestra As CLS_gMaestraInfo.FieldNames)

            ' All exceptions, including failures to save the cube or its layout, are caught and
            ' dropped. Callers get no signal that anything failed.
            Try
                ' The name is chosen by Satellite: 0 picks the _Zalrevik cube name, and other
                ' values pick the plain one.
                Dim CreateCube As New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_OLAPCubeInfo With {.Name = If(Satellite = 0, GetClientSupplierCubeZalrevik, GetClientSupplierCubeAuditaNET)}
                Dim LoadCubeBal As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_OLAPCube
                Dim CubeList As List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_OLAPCubeInfo) = New List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_OLAPCubeInfo)
                ' FindBy with an info object that carries only the name is the existence test.
                CubeList = LoadCubeBal.FindBy(CreateCube)
                ' An existing cube is left as it is. Nothing here updates its source report or
                ' flags.
                If CubeList Is Nothing OrElse CubeList.Count <= 0 Then
                    Dim cubeId As Integer = 0
                    CreateCube = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_OLAPCubeInfo With {.Name = If(Satellite = 0, GetClientSupplierCubeZalrevik, GetClientSupplierCubeAuditaNET)}
                    CreateCube.Description = CreateCube.Name
                    ' ReportSourceId registers the summary report first when it is missing, then
                    ' links the cube to it.
                    CreateCube.ReportSourceId = GetOrCreateReportClientSuplierGeneric(Satellite, FieldMaestra)
                    CreateCube.AllowExportExcel = True
                    CreateCube.AllowPrintPreview = True
                    ' Save returns the new cube Id. The Allow flags set again afterwards change
                    ' only the in-memory object.
                    cubeId = LoadCubeBal.Save(CreateCube)
                    CreateCube.Id = cubeId
                    CreateCube.AllowExportExcel = True
                    CreateCube.AllowPrintPreview = True
                    Dim flbal As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach
                    ' The layout attachment is keyed by ProgramSec "OlapCubeLayout" and the new
                    ' cube Id, with the file name "layout".
                    Dim flInf As New CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo With {.ProgramSec = "OlapCubeLayout", .IdSec = cubeId, .AttachDate = DateTime.Now, .FileName = "layout", .FileData = Nothing}
                    flbal.Save(flInf)
                End If
            Catch ex As Exception
            End Try
        End Function
        ''' <summary>
        ''' Registers the company-versus-SAT annual dashboard through CLS_DashboardBAL. Its XML
        ''' layout comes from the embedded resource Dash_EmpresaVsSATAnual, and saving is gated by
        ''' UpdateByChk instead of ActualizarPorChk.
        ''' </summary>
        Public Function GetOrCreateReportDashBoardEmpresasVsSATAnual() As Integer
            Dim ReportId As Integer = 0
            Dim Maestra As New CLS_MAESTRA
            Dim StrSql As String = gMaestraDAL.GetReporteEmpresaVsSATAnualGenericScript()
            Dim ReportBal As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DashboardBAL
            Dim ReportName As String = EmpresaVsSATAnual
            ' The name is resolved to an Id with GetId, and the entity is then loaded by that Id.
            Dim ReportInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardInfo = ReportBal.GetEntityObject(ReportBal.GetId(ReportName))
            ' A missing entity, or one whose Id is not positive, starts a new CLS_DashboardInfo.
            If ReportInfo Is Nothing OrElse Not ReportInfo.Id > 0 Then ReportInfo = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardInfo
            ReportInfo.Name = ReportName
            ReportInfo.Description = "Dashboard Empresa vs SAT Anual"
            ReportInfo.XMLName = "Dash_EmpresaVsSATAnual.xml"
            ' XMLContent is reloaded from the assembly resource on each call, so a save picks up
            ' the resource text embedded in the running build.
            ReportInfo.XMLContent = My.Resources.Dash_EmpresaVsSATAnual
            ' The dashboard type is set on every call, whether or not the save runs.
            ReportInfo.DashboardType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardInfo.eDashboardType.SqlStore_ConnBD
            Dim Questions As New List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo)
            Dim QuestionRep As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo
            QuestionRep = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo()
            With QuestionRep
                .FilterName = "@ANIO"
                .FilterPrompt = "Año"
                .FieldType = "NUMERO"
                .CompareOperator = "="
                .Obligatorio = True
            End With
            Questions.Add(QuestionRep)

            QuestionRep = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo()
            With QuestionRep
                .FilterName = "@ORIGEN"
                .FilterPrompt = "Origen"
                .FieldType = "TEXTO"
                .CompareOperator = "="
                .Obligatorio = True
            End With
            Questions.Add(QuestionRep)
            QuestionRep = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DashboardQuestionInfo()
            With QuestionRep
                .FilterName = "@INICIALES"
                .FilterPrompt = "Iniciales"
                .FieldType = "CLAVE"
                .CompareOperator = "="
                .Obligatorio = True
            End With
            Questions.Add(QuestionRep)
            ' UpdateByChk gates the save. The three required filters are @ANIO, @ORIGEN and
            ' @INICIALES.
            If ReportInfo.UpdateByChk Then ReportId = ReportBal.Save(ReportInfo, Questions)
            ' A stored positive Id wins over Save's result.
            If ReportInfo.Id > 0 Then ReportId = ReportInfo.Id
            Return ReportId
        End Function
        ''' <summary>
        ''' Finds or creates the help list over the gOrigen table and returns its Id. Callers store
        ''' the result as a filter's HelpId, and 0 means no help.
        ''' </summary>
        Private Function GetOrCreateReportHelp() As Integer
            Dim bookbal As New CLS_Book
            Dim IdOrigen = bookbal.GetBookId("gOrigen")
            Dim Maestra As New CLS_MAESTRA
            Dim HelpId As Integer = 0
            ' The header table name for gOrigen comes from CLS_MAESTRA.
            Dim TableNameOrigen As String = Maestra.GetHeaderTableName("gOrigen")
            ' Without that table name, no help is created and 0 is returned.
            If Not String.IsNullOrEmpty(TableNameOrigen) Then
                Dim HelpBal As New CoreFoundation.eBook.DataLayer.CLS_HELP
                Dim TabEstInfo As New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo With {.Description = "AYUDA-OrigenComprobante"}
                Dim TabEstList As New List(Of CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo)
                ' The help is found by its Description text, and the first match is used when
                ' several exist.
                TabEstList = HelpBal.FindBy(TabEstInfo)
                If TabEstList IsNot Nothing AndAlso TabEstList.Count > 0 Then
                    ' The first match's Id is returned as is.
                    HelpId = TabEstList(0).Id
                Else
                    TabEstInfo.Field1 = "Nombre"
                    TabEstInfo.Field2 = "Descripcion"
                    ' The Code joins a fixed prefix with the book Id resolved from the origin
                    ' table name. Field1 with Header1 and Field2 with Header2 pair Nombre and
                    ' Descripcion.
                    TabEstInfo.Code = String.Format("AF4-{0}", Maestra.GetBookIdbyTableName(TableNameOrigen))
                    TabEstInfo.Header1 = "Nombre"
                    TabEstInfo.Header2 = "Descripcion"
                    TabEstInfo.TableName = TableNameOrigen
                    ' Insert's return value becomes both the info's Id and the HelpId returned.
                    TabEstInfo.Id = HelpBal.Insert(TabEstInfo)
                    HelpId = TabEstInfo.Id
                End If
            End If
            Return HelpId
        End Function
        ''' <summary>
        ''' Invoice-level twin of GetOrCreateGenericPagosProveedoresClientes. It uses the same
        ''' Satellite and Origen name mapping, the same four filters and defaults, and the same
        ''' forced save with the flag cleared before Save. The SQL comes from
        ''' GetFacturasPagosProveedoresClientesScript, and the Facturas_ report names are used.
        ''' Declared without a return type.
        ''' </summary>
        Public Function GetOrCreateGenericFacturasPagosProveedoresClientes(Satellite As Integer, Origen As String, FieldsMaestra As CLS_gMaestraInfo.FieldNames, FieldsPagosPago As CLS_Pago.FieldNames, FieldsDocumenRel As CLS_DoctoRelacionado.FieldNames)
            Dim ReportId As Integer = 0
            Dim Maestra As New CLS_MAESTRA
            ' The script depends on Origen, Satellite and the three maps.
            Dim StrSql As String = gMaestraDAL.GetFacturasPagosProveedoresClientesScript(Satellite, Origen, FieldsMaestra, FieldsPagosPago, FieldsDocumenRel)
            Dim ReportBal As New CLS_ReportBAL
            Dim ReportName As String = String.Empty
            ' Satellite values other than 0 and 1 leave the name empty.
            If Satellite = 0 Then
                If Origen = "Proveedores" Then ReportName = GetGenericFacturasPagosProveedores_GDT Else ReportName = GetGenericFacturasPagosClientes_GDT
            End If
            If Satellite = 1 Then
                If Origen = "Proveedores" Then ReportName = GetGenericFacturasPagosProveedores_AUD Else ReportName = GetGenericFacturasPagosClientes_AUD
            End If
            Dim ReportInfo As CLS_ReportInfo = ReportBal.GetReport(ReportName)
            If ReportInfo Is Nothing OrElse Not ReportInfo.Id > 0 Then ReportInfo = New CLS_ReportInfo
            ReportInfo.Name = ReportName
            ReportInfo.Description = String.Format("{0} {1} {2}", If(Origen = "Proveedores", "Facturas de Complementos de Pagos Recibidos", "Facturas de Complementos de Pagos Emitidos"), If(Satellite = 1, "SAT", ""), If(Satellite = 0, "Zalrevik", "AuditaNET"))
            ReportInfo.ReportType = CLS_ReportInfo.eReportType.SqlStored
            ReportInfo.SQLStatement = StrSql
            ' Forced on so the save below always runs.
            ReportInfo.ActualizarPorChk = True
            Dim Questions As New List(Of CLS_ReportQuestionInfo)
            Dim QuestionRep As CLS_ReportQuestionInfo
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@AN_ACT"
                .FilterPrompt = "Año"
                .FieldType = "NUMERO"
                .CompareOperator = "="
                .HelpId = DefaultBooks.Country.GetOrCreateHelp()
                .Obligatorio = True
            End With
            Questions.Add(QuestionRep)
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@MES"
                .FilterPrompt = "Mes"
                .FieldType = "NUMERO"
                .CompareOperator = "="
                .HelpId = DefaultBooks.State.GetOrCreateHelp()
                .Obligatorio = True
            End With
            Questions.Add(QuestionRep)
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@PORFECHAPAGO"
                .FilterPrompt = "Por fecha de pago (S,N)"
                .FieldType = "TEXTO"
                .CompareOperator = "="
                .Obligatorio = True
                .DefaultValue = "N"
            End With
            Questions.Add(QuestionRep)
            QuestionRep = New CLS_ReportQuestionInfo()
            With QuestionRep
                .FilterName = "@VERCANCELADOS"
                .FilterPrompt = "Incluir cancelados (S,N)"
                .FieldType = "TEXTO"
                .CompareOperator = "="
                .Obligatorio = True
                .DefaultValue = "S"
            End With
            Questions.Add(QuestionRep)
            ' Cleared before Save, so the stored copy has the flag off.
            If ReportInfo.ActualizarPorChk Then
                ReportInfo.ActualizarPorChk = False
                ReportId = ReportBal.Save(ReportInfo, Questions)
            End If
            If ReportInfo.Id > 0 Then ReportId = ReportInfo.Id
            Return ReportId
        End Function
        ''' <summary>
        ''' The Satellite and gBookName overload forwards both, together with the UUID and map, with
        ''' no Try block.
        ''' </summary>
        Public Function GetEntityObjectsByUUID(Satellite As Integer, gBookName As String, UUID As String, FieldName As CLS_gMaestraInfo.FieldNames) As CLS_gMaestraInfo
            Return gMaestraDAL.GetEntityObjectsByUUID(Satellite, gBookName, UUID, FieldName)
        End Function

        ''' <summary>
        ''' Passes the connection details and bounds straight to the DAL and returns its table.
        ''' FHAINI and FHAFIN are Integers, not dates.
        ''' </summary>
        Public Function GetComprobantesOracle(FHAINI As Integer, FHAFIN As Integer, m_Servidor As String, m_protocolo As String, m_puerto As String, m_Service_Name As String, m_database As String, m_usuario As String, m_password As String, PaqueteOracle As String, FuncionProveedores As String, TipoComprobante As String) As DataTable

            Return m_gMaestraDAL.GetComprobantesOracle(FHAINI, FHAFIN, m_Servidor, m_protocolo, m_puerto, m_Service_Name, m_database, m_usuario, m_password, PaqueteOracle, FuncionProveedores, TipoComprobante)
        End Function
        ''' <summary>
        ''' Forwards the table names, origin, company RFC and connection string, and returns the
        ''' DAL's table.
        ''' </summary>
        Public Function GetResultados(MaestraTable As String, Origen As String, RFC_Empresa As String, TablaActiva As String, ConexionNueva As String) As DataTable

            Return m_gMaestraDAL.GetResultados(MaestraTable, Origen, RFC_Empresa, TablaActiva, ConexionNueva)
        End Function
        ''' <summary>
        ''' Calls the same DAL method as LoadTableResult below, so both return the same table.
        ''' </summary>
        Public Function LoadTableConcentrado() As DataTable

            Return m_gMaestraDAL.LoadTableResult()
        End Function
        ''' <summary>
        ''' Pass-through to the DAL's LoadTableResult.
        ''' </summary>
        Public Function LoadTableResult() As DataTable

            Return m_gMaestraDAL.LoadTableResult()
        End Function
        ''' <summary>
        ''' Takes the same arguments as GetResultados but returns the DAL's Integer.
        ''' </summary>
        Public Function GetResultadosDuplicados(MaestraTable As String, Origen As String, RFC_Empresa As String, TablaActiva As String, ConexionNueva As String) As Integer
            Return m_gMaestraDAL.GetResultadosDuplicados(MaestraTable, Origen, RFC_Empresa, TablaActiva, ConexionNueva)
        End Function
        ''' <summary>
        ''' Runs a database import for one year and month through a stored procedure and reports the
        ''' outcome to a background callback instead of throwing. A custom procedure takes
        ''' precedence over the default one. A result with an SP_ERROR column and at least one row
        ''' counts as failure. The callback gets SHOWLOADING first and HIDELOADING last, with
        ''' FINISHED or ERROR in between.
        ''' </summary>
        Public Sub ImportFromDataBase(CallBack As CLS_BackgroundCallBack, Anio As Integer, Mes As Integer, BorrarOrigen As Boolean, Sobrescribir As Boolean)
            Try
                Dim Sw As Stopwatch = New Stopwatch
                Sw.Start()
                ' The loading indicator is announced before the stopwatch-timed work begins.
                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "SHOWLOADING"})
                Dim Columnas As New Hashtable
                Columnas.Add("@ANIO", Anio)
                Columnas.Add("@MES", Mes)
                ' Booleans are sent as 1 or 0.
                Columnas.Add("@BORRARORIGEN", If(BorrarOrigen = True, 1, 0))
                Columnas.Add("@SOBRESCRIBIR", If(Sobrescribir = True, 1, 0))
                Dim DefaultFunction As String = "Zalrevik_DefaultImportFromDataBase"
                Dim CustomFunction As String = "usp_Rpt_Zalrevik_CustomImportFromDataBase"
                Dim Dt As DataTable = Nothing
                ' When both procedures exist, the custom one runs and the default is ignored.
                If SqlHelper.StoreProcedureExists(CustomFunction) Then
                    ' Uses this object's ConnectionString, not the system connection string used
                    ' by the report methods, and passes 36000 as SqlHelper's extra argument.
                    Dt = SqlHelper.GetTableFromStoredProcedure(CustomFunction, Columnas, ConnectionString, 36000)
                ElseIf SqlHelper.StoreProcedureExists(DefaultFunction) Then
                    Dt = SqlHelper.GetTableFromStoredProcedure(DefaultFunction, Columnas, ConnectionString, 36000)
                Else
                    ' When neither procedure exists, the error names only the default procedure.
                    Throw New Exception(String.Format("No existe el procedimiento almacenado {0}", DefaultFunction))
                End If
                ' And binds tighter than AndAlso, so this reads as Dt IsNot Nothing AndAlso (has
                ' column And has rows), and the Nothing check still guards both tests. Example: a
                ' one-row table whose SP_ERROR holds text throws that text, which the Catch turns
                ' into an ERROR event.
                If Dt IsNot Nothing AndAlso Dt.Columns.Contains("SP_ERROR") And Dt.Rows.Count > 0 Then
                    Throw New Exception(Dt.Rows(0).Item("SP_ERROR").ToString())
                End If
                Sw.Stop()
                ' Elapsed.Duration gives a non-negative TimeSpan. Its ToString, such as
                ' "00:01:05.1234567", is sent as MssgGral.
                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "FINISHED", .MssgGral = Sw.Elapsed.Duration.ToString})
            Catch Ex As Exception
                ' Errors are not rethrown. Callers learn of them only through this ERROR event and
                ' its prefixed message.
                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "ERROR", .StrValue = String.Format("ImportFromDataBase: {0}", Ex.Message)})
            Finally
                ' HIDELOADING fires on both the success and the error path, after FINISHED or
                ' ERROR.
                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "HIDELOADING"})
            End Try
        End Sub
        ''' <summary>
        ''' Same arguments as the import above, but the DAL's test variant returns a DataTable
        ''' instead of a string.
        ''' </summary>
        Public Function ImportarFenreVikZalrevikTest(FHAINI As Integer, FHAFIN As Integer, m_Servidor As String, m_protocolo As String, m_puerto As String, m_Service_Name As String, m_database As String, m_usuario As String, m_password As String, Origen As String, PaqueteOracle As String, FuncionProveedores As String, Procedimiento As String, MultiEmpresa As Integer, LicenciaM As String, Id_proyecto As Integer, ConexionStringNuevo As String, TablaActiva As String, RFC_Empresa As String) As DataTable
            Return m_gMaestraDAL.ImportarFenreVikZalrevikTest(FHAINI, FHAFIN, m_Servidor, m_protocolo, m_puerto, m_Service_Name, m_database, m_usuario, m_password, Origen, PaqueteOracle, FuncionProveedores, Procedimiento, MultiEmpresa, LicenciaM, Id_proyecto, ConexionStringNuevo, TablaActiva, RFC_Empresa)
        End Function
        ''' <summary>
        ''' Looks up a record by UUID on the given connection string. Failures are rethrown with the
        ''' message only.
        ''' </summary>
        Public Function GetEntityObjectsByUUIDFenreVik(UUID As String, COnexionFenreVik As String) As CLS_gMaestraInfo
            Try
                Return m_gMaestraDAL.GetEntityObjectsByUUIDFenreVik(UUID, COnexionFenreVik)
            Catch Ex As Exception
                Throw New Exception(Ex.Message())
            End Try
        End Function
        ''' <summary>
        ''' Forwards the record and connection string, and returns the DAL's string result.
        ''' </summary>
        Public Function InsertarNominaWsFenreVik(gMaestra As CLS_gMaestraInfo, ConexionFenreVik As String) As String
            Return m_gMaestraDAL.InsertarNominaWsFenreVik(gMaestra, ConexionFenreVik)
        End Function

        ''' <summary>
        ''' Installs or replaces two scalar SQL functions on ConnectionString. Each is emitted as
        ''' CREATE when VerifyIfFuncionExist finds no object of that name and as ALTER otherwise,
        ''' then executed at once. The first turns a month name or number into a zero-padded
        ''' "NN-Name" label. The second signs and converts an amount by origin, voucher type and
        ''' currency.
        ''' </summary>
        Public Overridable Sub VerifyDefaultFunctions()
            Dim sql As New StringBuilder
            ' Declared As Object but passed where a String is expected. It holds the function name
            ' for both the existence test and the DDL.
            Dim FunctionName As Object = "FN_GETMONTH_NUMNAME"
            ' The choice between CREATE and ALTER is made just before each statement, so calling
            ' this again re-applies the current definitions.
            Dim createFunc As String = If(VerifyIfFuncionExist(FunctionName), "ALTER", "CREATE")
            sql.AppendLine(String.Format("{0} FUNCTION {1}(@MM NVARCHAR(20))", createFunc, FunctionName))
            sql.AppendLine("RETURNS NVARCHAR(20)")
            sql.AppendLine("AS")
            sql.AppendLine("BEGIN")
            ' UPPER(@MM) is matched against the month names and against the texts '1' through
            ' '12'. Examples: 'julio' gives '07-Julio' and '7' gives '07-Julio', but '07' matches
            ' no WHEN and gives '99-INDEFINIDO', as NULL does.
            sql.AppendLine("RETURN CASE UPPER(@MM) WHEN 'ENERO' Then '01-Enero' WHEN 'FEBRERO' THEN '02-Febrero' WHEN 'MARZO' THEN '03-Marzo' WHEN 'ABRIL' THEN '04-Abril' 
						    WHEN 'MAYO' THEN '05-Mayo' WHEN 'JUNIO' THEN '06-Junio' WHEN 'JULIO' THEN '07-Julio' WHEN 'AGOSTO' THEN '08-Agosto' 
						    WHEN 'SEPTIEMBRE' THEN '09-Septiembre' WHEN 'OCTUBRE' THEN '10-Octubre' WHEN 'NOVIEMBRE' THEN '11-Noviembre' WHEN 'DICIEMBRE' THEN '12-Diciembre'
						    WHEN '1' Then '01-Enero' WHEN '2' THEN '02-Febrero' WHEN '3' THEN '03-Marzo' WHEN '4' THEN '04-Abril' 
						    WHEN '5' THEN '05-Mayo' WHEN '6' THEN '06-Junio' WHEN '7' THEN '07-Julio' WHEN '8' THEN '08-Agosto' 
						    WHEN '9' THEN '09-Septiembre' WHEN '10' THEN '10-Octubre' WHEN '11' THEN '11-Noviembre' WHEN '12' THEN '12-Diciembre' 
						    ELSE '99-INDEFINIDO' END")
            sql.AppendLine("END")
            ' The month function is executed on its own before the second function is built.
            SqlHelper.ExecuteNonQuery(sql.ToString, ConnectionString)
            sql = New StringBuilder
            FunctionName = "FN_GETVALUECONVERTED"
            createFunc = If(VerifyIfFuncionExist(FunctionName), "ALTER", "CREATE")
            ' The three origin names compared below fit within @ORIGEN's 20 characters.
            sql.AppendLine(String.Format("{0} FUNCTION {1}(@ORIGEN NVARCHAR(20), @TIPO NVARCHAR(20), @MONEDA NVARCHAR(10), @TIPOCAMBIO FLOAT, @VALOR FLOAT )", createFunc, FunctionName))
            sql.AppendLine("RETURNS FLOAT")
            sql.AppendLine("AS")
            sql.AppendLine("BEGIN")
            ' Sign is -1 for Proveedores with Ingreso, Clientes with Egreso, and Recibos de Nómina
            ' with Egreso, and 1 otherwise. The factor is @TIPOCAMBIO when it is above zero and
            ' @MONEDA is neither MXN nor PESOS, and 1 otherwise. Example: Proveedores, Ingreso,
            ' USD, 20, 100 gives 100 * -1 * 20 = -2000. A NULL @VALOR gives 0, and a NULL @MONEDA
            ' fails NOT IN, so the factor is 1.
            sql.AppendLine("    RETURN ISNULL(@VALOR, 0) * CASE WHEN (@ORIGEN = 'Proveedores' AND @TIPO = 'Ingreso') OR 
                                                                     (@ORIGEN = 'Clientes' AND @TIPO = 'Egreso') OR 
                                                                     (@ORIGEN = 'Recibos de Nómina' AND @TIPO = 'Egreso') 
                                                                     THEN (-1) ELSE 1 END
                                                         * CASE WHEN ISNULL(@TIPOCAMBIO, 0) > 0 AND @MONEDA NOT IN ('MXN', 'PESOS') 
                                                                     THEN @TIPOCAMBIO ELSE 1 END ")
            sql.AppendLine("END")
            ' Executed separately, so if it fails, the month function has already been created or
            ' altered.
            SqlHelper.ExecuteNonQuery(sql.ToString, ConnectionString)
        End Sub

        ''' <summary>
        ''' Checks sysobjects for any object with that exact name, not only functions. A table or
        ''' procedure with the same name also yields True and leads to an ALTER FUNCTION.
        ''' </summary>
        Private Function VerifyIfFuncionExist(FunctionName As String) As Boolean
            Try
                Dim sql As New StringBuilder
                ' The name is concatenated into the query text.
                sql.AppendLine("IF EXISTS (SELECT * FROM sysobjects WHERE name='" & FunctionName & "') BEGIN")
                sql.AppendLine("SELECT 1")
                sql.AppendLine("END")
                sql.AppendLine("ELSE BEGIN")
                sql.AppendLine("SELECT 0")
                sql.AppendLine("END")
                ' The scalar 1 or 0 converts implicitly to True or False.
                Dim Result As Boolean = SqlHelper.ExecuteScalar(sql.ToString, ConnectionString)
                Return Result
            Catch Ex As Exception
                Throw New Exception(Ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Builds the ordered field list of the gMaestra template used by GetBookStructure. Every
        ''' field is editable and in section "E", and Hide marks those kept out of view. FieldType
        ''' uses NUMERO, TEXTO, FECHA and SINO, Length sets the text capacity, and Coord_X, Coord_Y
        ''' and Width place each field. Letter is A through E on five fields and empty elsewhere.
        ''' Several hidden fields share coordinates and TabIndex, so only their order in the
        ''' collection tells them apart.
        ''' </summary>
        Public Overridable Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
            Try
                Dim TemplateFieldCollection As New CLS_Template_Field_Collection
                Dim TemplateField As New CLS_Template_Fields
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 5
                    .Coord_Y = 5
                    ' AgrupacionId is hidden, numeric and carries Letter A.
                    .Description = "AgrupacionId"
                    .FieldName = "AgrupacionId"
                    .FieldType = "NUMERO"
                    .Hide = True
                    .Length = 100
                    .Letter = "A"
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 1
                    .Width = 112
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 5
                    .Coord_Y = 5
                    ' TipoComprobante is hidden text with room for 255 characters.
                    .Description = "TipoComprobante"
                    .FieldName = "TipoComprobante"
                    .FieldType = "TEXTO"
                    .Hide = True
                    .Length = 255
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 1
                    .Width = 112
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 305
                    .Coord_Y = 23
                    .Description = "FechaTimbrado"
                    .FieldName = "FechaTimbrado"
                    ' FechaTimbrado is a visible date field. CambiarTipoFecha reads it when asked
                    ' for "Fecha de Timbrado".
                    .FieldType = "FECHA"
                    .Hide = False
                    .Length = 100
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 2
                    .Width = 112
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 95
                    .Description = "Folio"
                    .FieldName = "Folio"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 100
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 3
                    .Width = 112
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 5
                    .Coord_Y = 65
                    ' IdPDF is hidden and carries Letter B. Save puts the Id of the PDF attachment
                    ' it creates here.
                    .Description = "IdPDF"
                    .FieldName = "IdPDF"
                    .FieldType = "NUMERO"
                    .Hide = True
                    .Length = 100
                    .Letter = "B"
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 4
                    .Width = 112
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 306
                    .Coord_Y = 118
                    ' Iva is visible, numeric and carries Letter C.
                    .Description = "Iva"
                    .FieldName = "Iva"
                    .FieldType = "NUMERO"
                    .Hide = False
                    .Length = 100
                    .Letter = "C"
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 5
                    .Width = 112
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 25
                    ' Origen is visible text. The default origin lists elsewhere in this class
                    ' name Clientes, Proveedores and Recibos de Nómina.
                    .Description = "Origen"
                    .FieldName = "Origen"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 100
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 6
                    .Width = 112
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 305
                    .Coord_Y = 300
                    ' The issuer and receiver names share one position and a width of 250, and are
                    ' told apart by TabIndex 7 and 8.
                    .Description = "RazonSocialEmisor"
                    .FieldName = "RazonSocialEmisor"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 255
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 7
                    .Width = 250
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 305
                    .Coord_Y = 300
                    ' Receiver name, the second of the two fields that share a position.
                    .Description = "RazonSocialReceptor"
                    .FieldName = "RazonSocialReceptor"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 255
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 8
                    .Width = 250
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 47
                    ' The RFC fields are visible, 300 characters long and 170 wide.
                    .Description = "RFCEmisor"
                    .FieldName = "RFCEmisor"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 300
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 9
                    .Width = 170
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 71
                    .Description = "RFCReceptor"
                    .FieldName = "RFCReceptor"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 300
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 10
                    .Width = 170
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 117
                    .Description = "Serie"
                    .FieldName = "Serie"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 100
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 12
                    .Width = 112
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 306
                    .Coord_Y = 95
                    .Description = "Subtotal"
                    .FieldName = "Subtotal"
                    .FieldType = "NUMERO"
                    .Hide = False
                    .Length = 100
                    .Letter = "D"
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 13
                    .Width = 112
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 306
                    .Coord_Y = 141
                    .Description = "Total"
                    .FieldName = "Total"
                    .FieldType = "NUMERO"
                    .Hide = False
                    .Length = 100
                    .Letter = "E"
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 14
                    .Width = 112
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 180
                    ' UUID is visible text of 300 characters. The UUID lookups and the file-name
                    ' fallback in this class rely on it.
                    .Description = "UUID"
                    .FieldName = "UUID"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 300
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 15
                    .Width = 420
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 180
                    ' Xml is hidden, has Length 4000, and shares position and TabIndex 15 with
                    ' UUID.
                    .Description = "Xml"
                    .FieldName = "Xml"
                    .FieldType = "TEXTO"
                    .Hide = True
                    .Length = 4000
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 15
                    .Width = 420
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 200
                    ' Anio and Mes are hidden. Mes is TEXTO, matching the month-name strings
                    ' GetNombreMes produces.
                    .Description = "Anio"
                    .FieldName = "Anio"
                    .FieldType = "NUMERO"
                    .Hide = True
                    .Length = 255
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 15
                    .Width = 150
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 200
                    ' Mes shares coordinates and TabIndex with the other hidden fields in this
                    ' group.
                    .Description = "Mes"
                    .FieldName = "Mes"
                    .FieldType = "TEXTO"
                    .Hide = True
                    .Length = 255
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 15
                    .Width = 150
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 200
                    ' Cancelado is a hidden numeric flag field.
                    .Description = "Cancelado"
                    .FieldName = "Cancelado"
                    .FieldType = "NUMERO"
                    .Hide = True
                    .Length = 255
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 15
                    .Width = 150
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 200
                    ' Moneda and TipoCambio are hidden. They are text and number respectively.
                    .Description = "Moneda"
                    .FieldName = "Moneda"
                    .FieldType = "TEXTO"
                    .Hide = True
                    .Length = 255
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 15
                    .Width = 150
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 200
                    .Description = "TipoCambio"
                    .FieldName = "TipoCambio"
                    .FieldType = "NUMERO"
                    .Hide = True
                    .Length = 255
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 15
                    .Width = 150
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 200
                    ' Informacion is hidden text with Length 4000.
                    .Description = "Informacion"
                    .FieldName = "Informacion"
                    .FieldType = "TEXTO"
                    .Hide = True
                    .Length = 4000
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 15
                    .Width = 150
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 200
                    ' IsValid is hidden and numeric.
                    .Description = "IsValid"
                    .FieldName = "IsValid"
                    .FieldType = "NUMERO"
                    .Hide = True
                    .Length = 255
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 15
                    .Width = 150
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 200
                    ' The payroll fields ClaveNomina, TipoNomina, PeriodicidadPago and FechaPago
                    ' are hidden and share TabIndex 16.
                    .Description = "ClaveNomina"
                    .FieldName = "ClaveNomina"
                    .FieldType = "TEXTO"
                    .Hide = True
                    .Length = 300
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 16
                    .Width = 150
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 200
                    .Description = "TipoNomina"
                    .FieldName = "TipoNomina"
                    .FieldType = "TEXTO"
                    .Hide = True
                    .Length = 300
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 16
                    .Width = 150
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 200
                    .Description = "PeriodicidadPago"
                    .FieldName = "PeriodicidadPago"
                    .FieldType = "TEXTO"
                    .Hide = True
                    .Length = 300
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 16
                    .Width = 150
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 200
                    .Description = "FechaPago"
                    .FieldName = "FechaPago"
                    .FieldType = "FECHA"
                    .Hide = True
                    .Length = 300
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 16
                    .Width = 150
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 220
                    ' PolizaGenerada uses SINO, the only yes/no type in the list.
                    .Description = "PolizaGenerada"
                    .FieldName = "PolizaGenerada"
                    .FieldType = "SINO"
                    .Hide = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 20
                    .Width = 112
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 240
                    ' FechaGeneracionPoliza is a hidden date that shares TabIndex 25 with Sucursal
                    ' and Version.
                    .Description = "FechaGeneracionPoliza"
                    .FieldName = "FechaGeneracionPoliza"
                    .FieldType = "FECHA"
                    .Hide = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 25
                    .Width = 112
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 200
                    ' FechaFacturacion is the hidden date that CambiarTipoFecha uses for any
                    ' TipoFecha other than "Fecha de Timbrado".
                    .Description = "FechaFacturacion"
                    .FieldName = "FechaFacturacion"
                    .FieldType = "FECHA"
                    .Hide = True
                    .Length = 300
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 16
                    .Width = 150
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 200
                    ' CanceladoContabilizado is hidden and numeric.
                    .Description = "CanceladoContabilizado"
                    .FieldName = "CanceladoContabilizado"
                    .FieldType = "NUMERO"
                    .Hide = True
                    .Length = 300
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 16
                    .Width = 150
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 220
                    ' AcuseCancelado is hidden text with Length 4000, the value GetAcuseCancelado
                    ' returns through the DAL.
                    .Description = "AcuseCancelado"
                    .FieldName = "AcuseCancelado"
                    .FieldType = "TEXTO"
                    .Hide = True
                    .Length = 4000
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 17
                    .Width = 420
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 240
                    ' Descuento is visible and numeric.
                    .Description = "Descuento"
                    .FieldName = "Descuento"
                    .FieldType = "NUMERO"
                    .Hide = False
                    .Length = 100
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 18
                    .Width = 112
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 260
                    ' ISHPorcentaje and ISHImporte are visible numeric fields.
                    .Description = "ISHPorcentaje"
                    .FieldName = "ISHPorcentaje"
                    .FieldType = "NUMERO"
                    .Hide = False
                    .Length = 100
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 19
                    .Width = 112
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 280
                    .Description = "ISHImporte"
                    .FieldName = "ISHImporte"
                    .FieldType = "NUMERO"
                    .Hide = False
                    .Length = 100
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 20
                    .Width = 112
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 300
                    ' Sucursal is numeric with Length 50.
                    .Description = "Sucursal"
                    .FieldName = "Sucursal"
                    .FieldType = "NUMERO"
                    .Hide = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 25
                    .Width = 112
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 320
                    ' Version is visible text.
                    .Description = "Version"
                    .FieldName = "Version"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 25
                    .Width = 112
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 341
                    .Description = "FormaDePago"
                    .FieldName = "FormaDePago"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 30
                    .Width = 112
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 362
                    .Description = "MetodoDePago"
                    .FieldName = "MetodoDePago"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 35
                    .Width = 112
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 380
                    ' EstatusSAT, FechaIniSAT and FechaActualizacionSAT are TEXTO, so any dates in
                    ' them are kept as text.
                    .Description = "EstatusSAT"
                    .FieldName = "EstatusSAT"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 36
                    .Width = 112
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 400
                    .Description = "FechaIniSAT"
                    .FieldName = "FechaIniSAT"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 37
                    .Width = 112
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 420
                    .Description = "FechaActualizacionSAT"
                    .FieldName = "FechaActualizacionSAT"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 38
                    .Width = 112
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 440
                    ' MontoPago is visible and numeric.
                    .Description = "MontoPago"
                    .FieldName = "MontoPago"
                    .FieldType = "NUMERO"
                    .Hide = False
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 39
                    .Width = 112
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 460
                    ' FechaCancelacion and FechaCambioEstatus are hidden dates.
                    ' ActualizarFechaCambioEstatus updates through the DAL the record that carries
                    ' the latter.
                    .Description = "FechaCancelacion"
                    .FieldName = "FechaCancelacion"
                    .FieldType = "FECHA"
                    .Hide = True
                    .Length = 300
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 40
                    .Width = 150
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 480
                    ' FechaCambioEstatus, at TabIndex 41.
                    .Description = "FechaCambioEstatus"
                    .FieldName = "FechaCambioEstatus"
                    .FieldType = "FECHA"
                    .Hide = True
                    .Length = 300
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 41
                    .Width = 150
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 500
                    ' LugarExpedicion is visible text with Length 500.
                    .Description = "LugarExpedicion"
                    .FieldName = "LugarExpedicion"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 500
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 42
                    .Width = 112
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 520
                    ' Observaciones1 and Observaciones2 allow 5000 characters, while
                    ' Observaciones3 through 5 allow 500.
                    .Description = "Observaciones1"
                    .FieldName = "Observaciones1"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 5000
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 43
                    .Width = 112
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 540
                    .Description = "Observaciones2"
                    .FieldName = "Observaciones2"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 5000
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 44
                    .Width = 112
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 560
                    ' Observaciones3 at the shorter length.
                    .Description = "Observaciones3"
                    .FieldName = "Observaciones3"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 500
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 45
                    .Width = 112
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 580
                    .Description = "Observaciones4"
                    .FieldName = "Observaciones4"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 500
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 46
                    .Width = 112
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 600
                    .Description = "Observaciones5"
                    .FieldName = "Observaciones5"
                    .FieldType = "TEXTO"
                    .Hide = False
                    .Length = 500
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 47
                    .Width = 112
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 620
                    ' Addenda and DeduccionImporteSAT are hidden numeric fields and the last two
                    ' in the order.
                    .Description = "Addenda"
                    .FieldName = "Addenda"
                    .FieldType = "NUMERO"
                    .Hide = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 48
                    .Width = 112
                End With
                TemplateFieldCollection.Add(TemplateField)
                TemplateField = New CLS_Template_Fields
                With TemplateField
                    .Coord_X = 0
                    .Coord_Y = 640
                    ' DeduccionImporteSAT closes the list at TabIndex 49.
                    .Description = "DeduccionImporteSAT"
                    .FieldName = "DeduccionImporteSAT"
                    .FieldType = "NUMERO"
                    .Hide = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 49
                    .Width = 112
                End With
                TemplateFieldCollection.Add(TemplateField)
                ' Returns the filled collection. The Catch only rethrows a construction error with
                ' its message.
                Return TemplateFieldCollection
            Catch Ex As Exception
                Throw New Exception(Ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Assembles the book definition: a module book named m_BookName, and a template with the
        ''' same description, the fields from GetTemplateFieldCollection and m_Version. Both are
        ''' wrapped in CLS_BookStructure for the given assembly name.
        ''' </summary>
        Public Overridable Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            Dim BookStruct As CLS_BookStructure = Nothing
            Try
                Dim book As New CLS_BookInfo
                With book
                    .Description = "Tabla maestra de zalrevik"
                    ' IsForModule is set True on the book info.
                    .IsForModule = True
                    .Name = m_BookName
                End With
                Dim TemplateInfo As New CLS_Template
                With TemplateInfo
                    .Description = m_BookName
                    ' GetTemplateFieldCollection is Overridable, so a subclass that changes the
                    ' field list changes the structure built here.
                    .Fields = Me.GetTemplateFieldCollection
                    .Version = m_Version
                End With
                ' The constructor receives the assembly name, the book, a fixed description and
                ' the template, in that order.
                BookStruct = New CLS_BookStructure(AssemblyName, book, "Tabla maestra de zalrevik", TemplateInfo)
            Catch Ex As Exception
                ' Unlike most wrappers in this class, the rethrow keeps the original exception as
                ' InnerException.
                Throw New Exception(String.Format("GetBookStructure: {0}", Ex.Message), Ex)
            End Try
            ' Reached only when construction succeeded, since any failure above rethrows.
            Return BookStruct
        End Function

    End Class
End Namespace
