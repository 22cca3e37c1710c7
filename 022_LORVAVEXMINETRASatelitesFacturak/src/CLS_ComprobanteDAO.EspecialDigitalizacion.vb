' Collects SQL helpers of the comprobante data object: a query template for digitizing, a generic
' read of any book's header table, the month's emitted comprobantes for prefactura work, a
' unit-price update on a detail table, reads and a migration mark on eEmployee, and two single-row
' lookups. Where a book is involved, CLS_MAESTRA.GetHeaderTableName turns the book name or id into
' a physical table name before the SQL is built. Each method runs its statement through the base
' class ExecuteDatatable or SqlHelper with the instance connection string.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.Common
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.osFramework.Cryptografy
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.Common
Imports LORVAVEX.MINETRA.Satelites.Facturak.MasterObjects
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.Extensions
Imports LORVAVEX.MINETRA.CoreFoundation.BaseDataType
Imports DevExpress.XtraEditors
Imports DevExpress.XtraReports.UI
Imports LORVAVEX.MINETRA.CoreFoundation.eProcess
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.CFDLIB

Imports System.Text


Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

#Region "Especial para Digitalizacion"
    ''' <summary>
    ''' Returns SQL text, not data. params fills {0} with the comprobante table, {1} with the table
    ''' counted as ArchivosAdjuntos, {2} with the year and {3} with the month, so it needs at least
    ''' four elements or String.Format throws. The batch groups {1} by owner and numeric NoControl
    ''' into #con1, copies the period's comprobantes into #con2, then left joins the two.
    ''' </summary>
    Private Function GetSpecialQueryForDigitalizer(params() As String) As String
        Dim sb As New StringBuilder

        Try
            ' A null NoControl is read as '0'. The GROUP BY repeats the same expression so the
            ' grouping key matches the selected value.
            sb.AppendLine("select b.ClavePropietario, convert(numeric(18,0),dbo.fGetNumericValueString(IsNull(b.NoControl,'0'))) AS NoControl, count(*) as ArchivosAdjuntos")
            sb.AppendLine("into #con1")
            sb.AppendLine(vbTab & vbTab & "   " & vbTab & vbTab & vbTab & vbTab & "      from {1} b")
            sb.AppendLine(vbTab & vbTab & "   " & vbTab & vbTab & vbTab & vbTab & "      where(b.num_doc > 0)")
            sb.AppendLine(vbTab & vbTab & "   " & vbTab & vbTab & vbTab & vbTab & "      group by b.ClavePropietario, dbo.fGetNumericValueString(IsNull(b.NoControl,'0'))")

            sb.AppendLine("select a.CVE_BLOQ")
            sb.AppendLine(", a.NUM_DOC")
            sb.AppendLine(", a.FHA_ALTA")
            sb.AppendLine(", a.USUARIO")
            sb.AppendLine(", a.ULTIMOUSR")
            sb.AppendLine(", a.Email")
            sb.AppendLine(", a.FolioSeries")
            sb.AppendLine(", a.FolioNumber")
            ' When FolioNumber is null or '0', the value comes from UUID instead. This is the
            ' number the final join compares with #con1.NoControl after converting it to
            ' numeric(18,0).
            sb.AppendLine(", (case when isnull(a.FolioNumber,'0')<>'0' then dbo.fGetNumericValueString(a.FolioNumber) else dbo.fGetNumericValueString(a.UUID) end) as FolioNumberAux")
            sb.AppendLine(", a.UUID")
            sb.AppendLine(", a.InvoiceDate")
            sb.AppendLine(", a.FechaTimbrado")
            sb.AppendLine(", a.EmisorClave")
            sb.AppendLine(", a.EmisorRFC")
            sb.AppendLine(", a.EmisorName")
            sb.AppendLine(", a.ReceptorRFC")
            sb.AppendLine(", a.ReceptorName")
            sb.AppendLine(", a.SubTotal")
            sb.AppendLine(", a.Descuento")
            sb.AppendLine(", a.IVA")
            sb.AppendLine(", a.Total")
            sb.AppendLine(", a.isSent")
            sb.AppendLine(", a.isCancelled")
            sb.AppendLine(", a.NoControl")
            sb.AppendLine(", a.CVE_BLOQ as BookId")
            sb.AppendLine(", a.Moneda")
            sb.AppendLine(", a.Paridad ")
            sb.AppendLine(", a.Departamento ")
            sb.AppendLine(" into #con2")
            sb.AppendLine("from {0} a ")
            sb.AppendLine("where (a.num_doc>0)and(year(a.InvoiceDate)={2} and month(a.InvoiceDate)={3})")

            sb.AppendLine("select a.CVE_BLOQ")
            sb.AppendLine(", a.NUM_DOC")
            sb.AppendLine(", a.FHA_ALTA")
            sb.AppendLine(", a.USUARIO")
            sb.AppendLine(", a.ULTIMOUSR")
            sb.AppendLine(", a.Email")
            sb.AppendLine(", a.FolioSeries")
            sb.AppendLine(", a.FolioNumber")
            sb.AppendLine(", a.UUID")
            sb.AppendLine(", a.InvoiceDate")
            sb.AppendLine(", a.FechaTimbrado")
            sb.AppendLine(", a.EmisorClave")
            sb.AppendLine(", a.EmisorRFC")
            sb.AppendLine(", a.EmisorName")
            sb.AppendLine(", a.ReceptorRFC")
            sb.AppendLine(", a.ReceptorName")
            sb.AppendLine(", a.SubTotal")
            sb.AppendLine(", a.Descuento")
            sb.AppendLine(", a.IVA")
            sb.AppendLine(", a.Total")
            sb.AppendLine(", a.isSent")
            sb.AppendLine(", a.isCancelled")
            sb.AppendLine(", a.NoControl")
            sb.AppendLine(", a.CVE_BLOQ as BookId")
            sb.AppendLine(", a.Moneda")
            sb.AppendLine(", a.Paridad ")
            sb.AppendLine(", a.Departamento ")
            sb.AppendLine(", bb.NoControl")
            ' A comprobante with no matching #con1 row has a null count and so gets HasAttachment
            ' 0.
            sb.AppendLine(", (case when bb.ArchivosAdjuntos=0 or bb.ArchivosAdjuntos is null then CAST(0 AS BIT) else CAST(1 AS BIT) end) AS HasAttachment ")
            ' The join pairs EmisorRFC with ClavePropietario, so attachments are matched per
            ' issuer as well as per number.
            sb.AppendLine("from #con2 a left join #con1 bb on (a.EmisorRFC=bb.ClavePropietario and convert(numeric(18,0),a.FolioNumberAux)=bb.NoControl) ")
            ' Both temp tables are dropped at the end of the same text, so the whole string must
            ' be run as one command.
            sb.AppendLine("drop table #con1 ")
            sb.AppendLine("drop table #con2 ")

            Return String.Format(sb.ToString(), params)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Fields and Filters are pasted as given. A blank Filters adds nothing, while Filters
    ''' "Total&gt;0" yields select Fields from the header table where num_doc&gt;0 and Total&gt;0.
    ''' </summary>
    Public Function GetDBTable(ByVal BookName As String, ByVal Fields As String, Optional ByVal Filters As String = "") As DataTable
        Try
            Dim dao As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim tablename As String = dao.GetHeaderTableName(BookName.ToString.Trim)
            Dim additionalfilters As String = String.Empty
            If Not String.IsNullOrEmpty(Filters.ToString.Trim) Then
                additionalfilters = String.Format(" and {0}", Filters)
            End If
            Dim sqlstr As String = String.Format("select {0} from {1} where num_doc>0 {2} ", Fields.ToString.Trim, tablename.ToString.Trim, additionalfilters)
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(sqlstr, ConnectionString)

            Return dt
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Uses the same book discovery as the operation-table queries, but reads each book directly
    ''' with no operation join. It skips OperationType 6 and adds CFDXML. The series filter sits in
    ''' a plain literal, so the login's quotes are doubled only once.
    ''' </summary>
    Public Function GetComprobantesEmitidosRecPreFac(ByVal Anio As Integer, ByVal Mes As Integer) As DataTable
        Dim sqlstr As String
        Dim bookstr As String
        Dim CountDT As Integer
        Dim CountED As Integer
        Dim dt As DataTable

        Try
            Dim dao As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim strAcceso = String.Empty
            Dim tbAcceso As String = dao.GetHeaderTableName("eFact_UserSerie")
            If Not String.IsNullOrEmpty(tbAcceso) Then
                Dim daoBAL As New Facturak.BusinessLayer.CLS_UserSerieBAL
                Dim lstseries As List(Of Facturak.EntityObjects.CLS_UserSerieInfo) = daoBAL.GetUserSerie("0=0")
                If lstseries.Count > 0 Then
                    strAcceso = String.Format(" and FolioSeries in (select us.serie from {0} us where us.asignadoausuario='{1}') ", tbAcceso, Replace(LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Login, "'", "''"))
                End If
            End If

            bookstr = (m_BookNamePrefix + Format(Anio, "0#") + Format(Mes, "0#"))
            bookstr = String.Format("where (des_bloq='{0}')or(des_bloq='{1}')", m_BookNamePrefix, bookstr)
            sqlstr = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ {0}", bookstr)
            dt = ExecuteDatatable(sqlstr, Nothing, Nothing)
            sqlstr = ""
            CountDT = dt.Rows.Count
            CountED = 1
            Dim tablename = dao.GetHeaderTableName(m_BookNamePrefix)
            For Each Row As DataRow In dt.Rows
                bookstr = dao.GetHeaderTableName(CInt(Row.Item("cve_bloq")))
                sqlstr += String.Format("select CVE_BLOQ,NUM_DOC,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, isnull (UUID,'') as UUID,InvoiceDate, FechaTimbrado,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,Total,isSent, NoControl,NoDeOrden,NoRemision,isCancelled,CancelledOn,isCancelledSAT,CancelledOnSAT,IsProgramado,isPaid,PaidOn, CVE_BLOQ as BookId, OperationBookId, OperationId, Moneda, Paridad, Departamento,IsInZalrevik,IsCancelledInZalrevik,CFDXML from {0} where (num_doc>0)and(year(InvoiceDate)={1} and month(InvoiceDate)={2} and OperationType<>6) {3}", bookstr, Anio.ToString, Mes.ToString, strAcceso)
                ' UNION ALL is added after every book except the last, where CountED equals
                ' CountDT.
                sqlstr &= IIf(CountDT > CountED, String.Format("{0} UNION ALL {0}", vbNewLine), String.Empty)
                CountED += 1
            Next

            Return Me.ExecuteDatatable(sqlstr, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Sets ValorUnitario on the detail table dbDET followed by BookID, for document NUMDOC and
    ''' lines whose Codigo or ClaveProducto equals NoIdentificacion. Lines already at that price are
    ''' left untouched, and the value returned is whatever SqlHelper.ExecuteNonQuery reports.
    ''' </summary>
    Public Function ReconstruirPrefactura(ByVal BookID As Integer, ByVal ValorUnitario As Decimal, ByVal NoIdentificacion As String, ByVal NUMDOC As Integer) As Integer
        Dim Sql As New System.Text.StringBuilder

        Try
            Sql.AppendFormat("UPDATE dbDET{0} SET ValorUnitario= {1} where ValorUnitario<>{1}  and (Codigo='{2}' or ClaveProducto='{2}') and NUM_DOC='{3}'", BookID, ValorUnitario, Replace(NoIdentificacion, "'", "''"), NUMDOC)
            Return SqlHelper.ExecuteNonQuery(Sql.ToString, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Lists employees not yet marked as migrated, meaning EstatusMigracionEspirit is null or 0.
    ''' MarcaEmployeeEspirit sets it to 1, which removes the employee from this list, the count and
    ''' the top-N list.
    ''' </summary>
    Public Function GetEmployeedAll() As DataTable
        Dim sql As String

        Try
            sql = "select * from eEmployee where (num_doc > 0) and ((EstatusMigracionEspirit is null) or (EstatusMigracionEspirit = 0))"
            Return SqlHelper.ExecuteDatatable(sql, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Unlike the read above, a failure returns Nothing instead of raising, so callers must check
    ''' for it.
    ''' </summary>
    Public Function GetCountEmployees() As DataTable
        Dim sql As String

        Try
            sql = "select COUNT(NumEmpleado) as NumEmpleado from eEmployee where (num_doc > 0) and ((EstatusMigracionEspirit is null) or (EstatusMigracionEspirit = 0))"
            Return SqlHelper.ExecuteDatatable(sql, ConnectionString)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns each distinct combination of company, employer registration, department, position
    ''' and union flag among unmigrated employees, in uppercase. A failure returns Nothing.
    ''' </summary>
    Public Function GetCatalogos() As DataTable
        Dim sql As String

        Try
            sql = "select UPPER(RazonSocial) as RazonSocial, UPPER(RFCEmpresa) as RFCEmpresa, UPPER(RegistroPatronal) as RegistroPatronal, UPPER(Departamento) as Departamento, UPPER(Puesto) as Puesto, UPPER(Sindicalizado) as Sindicalizado from eEmployee where ((EstatusMigracionEspirit = 0) or (EstatusMigracionEspirit is null)) group by RazonSocial, RFCEmpresa, RegistroPatronal, Departamento, Puesto, Sindicalizado ;"
            Return SqlHelper.ExecuteDatatable(sql, ConnectionString)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Registros is formatted into TOP. With no ORDER BY, the server decides which rows are
    ''' returned.
    ''' </summary>
    Public Function GetTopEmployeesAll(ByVal Registros As Integer) As DataTable
        Dim sql As String

        Try
            sql = String.Format("select Top {0} RazonSocial, RFCEmpresa, NumEmpleado, RegistroPatronal, Departamento, Puesto, Sindicalizado, TipoContrato, FechaInicioRelLaboral, PeriodicidadPago, Nombre, SalarioBaseCotApor, SalarioDiarioIntegrado, CuentaBancaria, NumSeguridadSocial, Rfc, Curp, CLAVE_EMPRESA, CLAVE_SUCURSAL, CLAVE_DEPARTAMENTO, CLAVE_PUESTO, CLAVE_CENTROC from eEmployee where (num_doc > 0) and ((EstatusMigracionEspirit is null) or (EstatusMigracionEspirit = 0)) ;", Registros)
            Return SqlHelper.ExecuteDatatable(sql, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Matches NumEmpleado after trimming it and doubling its quotes. It returns 0 whether or not a
    ''' row changed, and errors propagate.
    ''' </summary>
    Public Function MarcaEmployeeEspirit(ByVal CveTrabajador As String) As Integer
        Dim sqlString As Object

        Try
            sqlString = String.Format("update eEmployee set EstatusMigracionEspirit = 1 where (num_doc > 0) and (NumEmpleado = '{0}') ;", Replace(CveTrabajador.Trim, "'", "''"))
            SqlHelper.ExecuteNonQuery(sqlString, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Returns 0 when the eFact_OperType book has no header table or no row has num_doc equal to
    ''' OperType. Otherwise the first row's CFDType text is trimmed and converted to an integer.
    ''' </summary>
    Public Function GetCFDTypeByOperType(ByVal OperType As Integer) As Integer
        Dim cfdtype As Integer = 0
        Dim sqlstr As String
        Try
            Dim dao As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim tbName = dao.GetHeaderTableName("eFact_OperType")
            If Not String.IsNullOrEmpty(tbName) Then
                sqlstr = String.Format("select CFDType from {0} where num_doc = {1}", tbName, OperType)
                Dim dt As DataTable = ExecuteDatatable(sqlstr, Nothing, Nothing)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    cfdtype = Convert.ToInt32(dt.Rows.Item(0).Item("CFDType").ToString.Trim)
                End If
            End If
            Return cfdtype
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Finds the generated row of book BookId with the given NoControl and FolioSerie. It returns
    ''' ComprobanteId|ComprobanteBookId|FolioSerie joined to FolioNumber|IsCancelled, or an empty
    ''' string when no row matches; for example 15, 3, A, 120 and False give 15|3|A120|False.
    ''' </summary>
    Public Function GetCresfact06(ByVal NumControl As String, ByVal BookId As Integer, ByVal SeriesFolios As String) As String
        Dim CresFact06 As String = ""
        Dim sqlstr As String
        Dim BookName As String
        Dim dt As DataTable
        Try
            Dim dao As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            BookName = dao.GetHeaderTableName(BookId)
            sqlstr = String.Format("select * from {0} where (num_doc>0) and (IsGenerated = 1) and (NoControl ='{1}') and (FolioSerie='{2}')", BookName, Replace(NumControl.Trim, "'", "''"), Replace(SeriesFolios, "'", "''"))
            dt = ExecuteDatatable(sqlstr, Nothing, Nothing)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                CresFact06 = Convert.ToString(dt.Rows(0).Item("ComprobanteId")) + "|" + Convert.ToString(dt.Rows(0).Item("ComprobanteBookId")) + "|" + dt.Rows(0).Item("FolioSerie") + dt.Rows(0).Item("FolioNumber") + "|" + Convert.ToString(dt.Rows(0).Item("IsCancelled"))
            End If
            Return CresFact06
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
