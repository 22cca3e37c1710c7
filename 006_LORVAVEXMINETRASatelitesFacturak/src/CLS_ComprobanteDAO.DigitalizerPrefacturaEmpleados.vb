' Builds and runs SQL over book tables whose physical names come from
' CLS_MAESTRA.GetHeaderTableName, covering invoice listings, a unit-price rewrite on detail rows,
' an employee catalog with a migration flag, and two single-value lookups. String values supplied
' by callers are embedded with apostrophes doubled, while integers, decimals and the Fields and
' Filters arguments of GetDBTable go in unquoted. Each public method builds its text and runs it
' in one call against the inherited ConnectionString, so no method depends on another having run
' first. GetSpecialQueryForDigitalizer only returns text and executes nothing.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.BaseClass
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.Security

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

#Region "Query Methods"



    ''' <summary>
    ''' params needs at least four items, because String.Format throws FormatException otherwise:
    ''' {0} the invoice header table, {1} the attachment table, {2} the year and {3} the month.
    ''' #con1 counts attachments per owner key and control number, #con2 holds the month's invoices,
    ''' and the last select left joins them.
    ''' </summary>
    Private Function GetSpecialQueryForDigitalizer(params() As String) As String
        Dim q01 As String = String.Empty
        Dim strSeqQuery As New StringBuilder
        Try
            strSeqQuery.AppendLine("select b.ClavePropietario, convert(numeric(18,0),dbo.fGetNumericValueString(IsNull(b.NoControl,'0'))) AS NoControl, count(*) as ArchivosAdjuntos")
            strSeqQuery.AppendLine("into #con1")
            strSeqQuery.AppendLine(vbTab & vbTab & "   " & vbTab & vbTab & vbTab & vbTab & "      from {1} b")
            strSeqQuery.AppendLine(vbTab & vbTab & "   " & vbTab & vbTab & vbTab & vbTab & "      where(b.num_doc > 0)")
            strSeqQuery.AppendLine(vbTab & vbTab & "   " & vbTab & vbTab & vbTab & vbTab & "      group by b.ClavePropietario, dbo.fGetNumericValueString(IsNull(b.NoControl,'0'))")
            strSeqQuery.AppendLine("select a.CVE_BLOQ")
            strSeqQuery.AppendLine(", a.NUM_DOC")
            strSeqQuery.AppendLine(", a.FHA_ALTA")
            strSeqQuery.AppendLine(", a.USUARIO")
            strSeqQuery.AppendLine(", a.ULTIMOUSR")
            strSeqQuery.AppendLine(", a.Email")
            strSeqQuery.AppendLine(", a.FolioSeries")
            strSeqQuery.AppendLine(", a.FolioNumber")
            ' When FolioNumber is null or '0', the join key comes from the UUID instead. This lets
            ' invoices without a folio number still match attachment rows.
            strSeqQuery.AppendLine(", (case when isnull(a.FolioNumber,'0')<>'0' then dbo.fGetNumericValueString(a.FolioNumber) else dbo.fGetNumericValueString(a.UUID) end) as FolioNumberAux")
            strSeqQuery.AppendLine(", a.UUID")
            strSeqQuery.AppendLine(", a.InvoiceDate")
            strSeqQuery.AppendLine(", a.FechaTimbrado")
            strSeqQuery.AppendLine(", a.EmisorClave")
            strSeqQuery.AppendLine(", a.EmisorRFC")
            strSeqQuery.AppendLine(", a.EmisorName")
            strSeqQuery.AppendLine(", a.ReceptorRFC")
            strSeqQuery.AppendLine(", a.ReceptorName")
            strSeqQuery.AppendLine(", a.SubTotal")
            strSeqQuery.AppendLine(", a.Descuento")
            strSeqQuery.AppendLine(", a.IVA")
            strSeqQuery.AppendLine(", a.Total")
            strSeqQuery.AppendLine(", a.isSent")
            strSeqQuery.AppendLine(", a.isCancelled")
            strSeqQuery.AppendLine(", a.NoControl")
            strSeqQuery.AppendLine(", a.CVE_BLOQ as BookId")
            strSeqQuery.AppendLine(", a.Moneda")
            strSeqQuery.AppendLine(", a.Paridad ")
            strSeqQuery.AppendLine(", a.Departamento ")
            strSeqQuery.AppendLine(" into #con2")
            strSeqQuery.AppendLine("from {0} a ")
            strSeqQuery.AppendLine("where (a.num_doc>0)and(year(a.InvoiceDate)={2} and month(a.InvoiceDate)={3})")
            strSeqQuery.AppendLine("select a.CVE_BLOQ")
            strSeqQuery.AppendLine(", a.NUM_DOC")
            strSeqQuery.AppendLine(", a.FHA_ALTA")
            strSeqQuery.AppendLine(", a.USUARIO")
            strSeqQuery.AppendLine(", a.ULTIMOUSR")
            strSeqQuery.AppendLine(", a.Email")
            strSeqQuery.AppendLine(", a.FolioSeries")
            strSeqQuery.AppendLine(", a.FolioNumber")
            strSeqQuery.AppendLine(", a.UUID")
            strSeqQuery.AppendLine(", a.InvoiceDate")
            strSeqQuery.AppendLine(", a.FechaTimbrado")
            strSeqQuery.AppendLine(", a.EmisorClave")
            strSeqQuery.AppendLine(", a.EmisorRFC")
            strSeqQuery.AppendLine(", a.EmisorName")
            strSeqQuery.AppendLine(", a.ReceptorRFC")
            strSeqQuery.AppendLine(", a.ReceptorName")
            strSeqQuery.AppendLine(", a.SubTotal")
            strSeqQuery.AppendLine(", a.Descuento")
            strSeqQuery.AppendLine(", a.IVA")
            strSeqQuery.AppendLine(", a.Total")
            strSeqQuery.AppendLine(", a.isSent")
            strSeqQuery.AppendLine(", a.isCancelled")
            strSeqQuery.AppendLine(", a.NoControl")
            strSeqQuery.AppendLine(", a.CVE_BLOQ as BookId")
            strSeqQuery.AppendLine(", a.Moneda")
            strSeqQuery.AppendLine(", a.Paridad ")
            strSeqQuery.AppendLine(", a.Departamento ")
            strSeqQuery.AppendLine(", bb.NoControl")
            ' A matched #con1 row always has a count of at least 1, because it comes from
            ' count(*). A zero here therefore means the left join found no row. For example, an
            ' invoice with two attachment rows gets 1, and one with none gets 0.
            strSeqQuery.AppendLine(", (case when bb.ArchivosAdjuntos=0 or bb.ArchivosAdjuntos is null then CAST(0 AS BIT) else CAST(1 AS BIT) end) AS HasAttachment ")
            strSeqQuery.AppendLine("from #con2 a left join #con1 bb on (a.EmisorRFC=bb.ClavePropietario and convert(numeric(18,0),a.FolioNumberAux)=bb.NoControl) ")
            ' Both temp tables are dropped at the end of the batch. Otherwise a second run on the
            ' same session would fail in SELECT INTO, because #con1 would already exist.
            strSeqQuery.AppendLine("drop table #con1 ")
            strSeqQuery.AppendLine("drop table #con2 ")
            q01 = String.Format(strSeqQuery.ToString, params)
        Catch ex As Exception
            Throw ex
        End Try
        Return q01
    End Function


    ''' <summary>
    ''' Fields and Filters are spliced in as raw SQL. Filters is ANDed after num_doc&gt;0, so
    ''' "isSent=1" produces "where num_doc&gt;0  and isSent=1". An empty Filters returns every row
    ''' with num_doc&gt;0.
    ''' </summary>
    Public Function GetDBTable(BookName As String, Fields As String, Optional Filters As String = "") As DataTable
        Dim tblResultado As DataTable
        Dim strSqlCommand As String
        Dim tableName As String
        Dim addFilter As String
        Try
            With New CLS_MAESTRA
                .ConnectionString = Me.ConnectionString
                tableName = .GetHeaderTableName(BookName.ToString.Trim)
                addFilter = String.Empty
                If Not String.IsNullOrEmpty(Filters.ToString.Trim) Then
                    addFilter = String.Format(" and {0}", Filters)
                End If
                strSqlCommand = String.Format("select {0} from {1} where num_doc>0 {2} ", Fields.ToString.Trim, tableName.ToString.Trim, addFilter)
                tblResultado = SqlHelper.ExecuteDatatable(strSqlCommand, Me.ConnectionString)
            End With
        Catch ex As Exception
            Throw ex
        End Try
        Return tblResultado
    End Function
#End Region

#Region "METODOS ESPECIFICOS"

    ''' <summary>
    ''' Unions the month's invoices from the book named exactly m_BookNamePrefix and from the period
    ''' book, whose name is the prefix followed by the year and the two-digit month. OperationType 6
    ''' is excluded.
    ''' </summary>
    Public Function GetComprobantesEmitidosRecPreFac(Anio As Integer, Mes As Integer) As DataTable

        Dim strSqlCommand As String
        Dim bookName As String
        Dim intTotal, intTemp As Integer
        Dim tblOperations, tblData As DataTable
        Dim objBOOK As CLS_MAESTRA

        Dim TableNameForUserSerieFolio As String
        Dim AddWhereForUserSerieFolio As String

        Try

            objBOOK = New CLS_MAESTRA
            objBOOK.ConnectionString = Me.ConnectionString
            AddWhereForUserSerieFolio = String.Empty
            TableNameForUserSerieFolio = objBOOK.GetHeaderTableName("eFact_UserSerie")
            If Not String.IsNullOrEmpty(TableNameForUserSerieFolio) Then
                ' The series filter applies only when the eFact_UserSerie table exists and holds
                ' at least one row. In that case only series assigned to the current login are
                ' returned. The login has its apostrophes doubled.
                If New CLS_UserSerieBAL().GetUserSerie("0=0").Count > 0 Then
                    AddWhereForUserSerieFolio = String.Format(" and FolioSeries in (select us.serie from {0} us where us.asignadoausuario='{1}') ", TableNameForUserSerieFolio, Replace(gUsuario.Login, "'", "''"))
                End If
            End If

            'validar que el libro exista 
            bookName = String.Concat(m_BookNamePrefix, Format(Anio, "0#"), Format(Mes, "0#"))
            ' Format with "0#" pads the month to two digits and leaves the year as is. Anio 2024
            ' with Mes 5 looks for prefix & "202405".
            bookName = String.Format("where (des_bloq='{0}')or(des_bloq='{1}')", m_BookNamePrefix, bookName)
            strSqlCommand = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ {0}", bookName)
            tblOperations = ExecuteDatatable(strSqlCommand, Nothing, Nothing)
            strSqlCommand = ""
            intTotal = tblOperations.Rows.Count
            intTemp = 1
            objBOOK.GetHeaderTableName(m_BookNamePrefix)
            For Each Bloq As DataRow In tblOperations.Rows
                bookName = objBOOK.GetHeaderTableName(CInt(Bloq("cve_bloq")))
                strSqlCommand = strSqlCommand & String.Format( _
                                "select CVE_BLOQ,NUM_DOC,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, " & _
                                "isnull (UUID,'') as UUID,InvoiceDate, FechaTimbrado,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,Total,isSent, " & _
                                "NoControl,NoDeOrden,NoRemision,isCancelled,CancelledOn,isCancelledSAT,CancelledOnSAT,IsProgramado,isPaid,PaidOn, " & _
                                "CVE_BLOQ as BookId, OperationBookId, OperationId, Moneda, Paridad, Departamento," & _
                                "IsInZalrevik,IsCancelledInZalrevik,CFDXML from {0} where (num_doc>0)and(year(InvoiceDate)={1} and month(InvoiceDate)={2} and OperationType<>6) {3}", _
                                bookName, Anio.ToString, Mes.ToString, AddWhereForUserSerieFolio)

                ' UNION ALL goes between branches only. With two matching books, intTotal is 2:
                ' the first branch gets UNION ALL after it and the second does not. UNION ALL
                ' keeps duplicate rows.
                strSqlCommand = strSqlCommand & IIf(intTotal > intTemp, String.Format("{0} UNION ALL {0}", vbNewLine), String.Empty)
                intTemp += 1
            Next

            tblData = ExecuteDatatable(strSqlCommand, Nothing, Nothing)
            Return tblData
        Catch ex As Exception
            Throw ex
        End Try

    End Function
#End Region

#Region "Modulo Reconstruir PreFacturas"

    ''' <summary>
    ''' Rewrites ValorUnitario on the detail table dbDET plus the book id. It touches only rows of
    ''' document NUMDOC whose Codigo or ClaveProducto equals NoIdentificacion and whose price
    ''' differs. Because of the price check, the returned affected-row count excludes rows already
    ''' at that price.
    ''' </summary>
    Public Function ReconstruirPrefactura(BookID As Integer, ValorUnitario As Decimal, NoIdentificacion As String, NUMDOC As Integer) As Integer
        Dim sqlcomand As New StringBuilder
        Try
            sqlcomand.AppendFormat("UPDATE dbDET{0} " & _
                                   "SET ValorUnitario= {1} " & _
                                   "where ValorUnitario<>{1}  and (Codigo='{2}' or ClaveProducto='{2}') and NUM_DOC='{3}'", _
                                    BookID, ValorUnitario, Replace(NoIdentificacion, "'", "''"), NUMDOC)
            Return SqlHelper.ExecuteNonQuery(sqlcomand.ToString, ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try

    End Function
#End Region

#Region "Catalogo de Empleados"

    ''' <summary>
    ''' The list holds live rows (num_doc &gt; 0) whose migration flag is null or 0.
    ''' MarcaEmployeeEspirit sets that flag to 1, which removes the employee from this list and from
    ''' the count.
    ''' </summary>
    Public Function GetEmployeedAll() As DataTable
        Try
            Return SqlHelper.ExecuteDatatable("select * from eEmployee where (num_doc > 0) and ((EstatusMigracionEspirit is null) or (EstatusMigracionEspirit = 0))", Me.ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns a one-row table with the count in a column named NumEmpleado. COUNT skips null
    ''' NumEmpleado values. On any error it returns Nothing instead of throwing, so callers must
    ''' test for Nothing.
    ''' </summary>
    Public Function GetCountEmployees() As DataTable
        Try
            Return SqlHelper.ExecuteDatatable("select COUNT(NumEmpleado) as NumEmpleado from eEmployee where (num_doc > 0) and ((EstatusMigracionEspirit is null) or (EstatusMigracionEspirit = 0))", Me.ConnectionString)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the distinct combinations of company, department, post and union status among
    ''' unmigrated employees, in upper case. Unlike its neighbours, it does not filter on num_doc.
    ''' It returns Nothing on error.
    ''' </summary>
    Public Function GetCatalogos() As DataTable
        Try
            Return SqlHelper.ExecuteDatatable("select UPPER(RazonSocial) as RazonSocial, UPPER(RFCEmpresa) as RFCEmpresa, UPPER(RegistroPatronal) as RegistroPatronal, UPPER(Departamento) as Departamento, UPPER(Puesto) as Puesto, UPPER(Sindicalizado) as Sindicalizado from eEmployee where ((EstatusMigracionEspirit = 0) or (EstatusMigracionEspirit is null)) group by RazonSocial, RFCEmpresa, RegistroPatronal, Departamento, Puesto, Sindicalizado ;", Me.ConnectionString)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Registros becomes the TOP count and uses the same filter as GetEmployeedAll. There is no
    ''' ORDER BY, so which rows come back is up to the server.
    ''' </summary>
    Public Function GetTopEmployeesAll(ByVal Registros As Integer) As DataTable
        Try
            Return SqlHelper.ExecuteDatatable(String.Format("select Top {0} RazonSocial, RFCEmpresa, NumEmpleado, RegistroPatronal, Departamento, Puesto, Sindicalizado, TipoContrato, FechaInicioRelLaboral, PeriodicidadPago, Nombre, SalarioBaseCotApor, SalarioDiarioIntegrado, CuentaBancaria, NumSeguridadSocial, Rfc, Curp, CLAVE_EMPRESA, CLAVE_SUCURSAL, CLAVE_DEPARTAMENTO, CLAVE_PUESTO, CLAVE_CENTROC from eEmployee where (num_doc > 0) and ((EstatusMigracionEspirit is null) or (EstatusMigracionEspirit = 0)) ;", Registros), Me.ConnectionString)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Marks the employee whose NumEmpleado matches the trimmed key as migrated. It returns 0 on
    ''' success whether or not any row matched.
    ''' </summary>
    Public Function MarcaEmployeeEspirit(ByVal CveTrabajador As String) As Integer
        Try
            Dim strQuery As Object = String.Format("update eEmployee set EstatusMigracionEspirit = 1 where (num_doc > 0) and (NumEmpleado = '{0}') ;", Replace(CveTrabajador.Trim, "'", "''"))
            SqlHelper.ExecuteNonQuery(strQuery, Me.ConnectionString)
            Return 0
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Looks up CFDType in the eFact_OperType book row whose num_doc equals OperType. It yields 0
    ''' when that book has no table or no row matches. A null CFDType becomes an empty string, which
    ''' Convert.ToInt32 rejects with an exception.
    ''' </summary>
    Public Function GetCFDTypeByOperType(OperType As Integer) As Integer
        Dim CFDType As Integer = 0
        Dim TableName As String
        Dim Query As String
        Try
            TableName = (New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}).GetHeaderTableName("eFact_OperType")

            If Not String.IsNullOrEmpty(TableName) Then
                Query = String.Format("select CFDType from {0} where num_doc = {1}", TableName, OperType)
                Dim tbl As DataTable = ExecuteDatatable(Query, Nothing, Nothing)
                If tbl IsNot Nothing AndAlso tbl.Rows.Count > 0 Then
                    CFDType = Convert.ToInt32(tbl.Rows(0)("CFDType").ToString.Trim())
                End If
            End If

            Return CFDType
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns "ComprobanteId|ComprobanteBookId|SeriesNumber|IsCancelled" from the first generated
    ''' row with that control number and series, or "" when none matches. Series and number are
    ''' joined without a separator, so id 15, book 42, series "A", number "100" and not cancelled
    ''' gives "15|42|A100|False".
    ''' </summary>
    Public Function GetCresfact06(NumControl As String, BookId As Integer, SeriesFolios As String) As String
        Dim result As String = ""
        Dim TableName, strQuery As String
        Dim tblBOOK As DataTable
        Try
            TableName = (New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}).GetHeaderTableName(BookId)

            strQuery = String.Format("select * from {0} where (num_doc>0) and (IsGenerated = 1) and (NoControl ='{1}') and (FolioSerie='{2}')", TableName, Replace(NumControl.Trim, "'", "''"), Replace(SeriesFolios, "'", "''"))
            tblBOOK = ExecuteDatatable(strQuery, Nothing, Nothing)
            If tblBOOK IsNot Nothing AndAlso tblBOOK.Rows.Count > 0 Then
                result = Convert.ToString(tblBOOK.Rows(0)("ComprobanteId")) + "|" + Convert.ToString(tblBOOK.Rows(0)("ComprobanteBookId")) + "|" + tblBOOK.Rows(0)("FolioSerie") + tblBOOK.Rows(0)("FolioNumber") + "|" + Convert.ToString(tblBOOK.Rows(0)("IsCancelled"))
            End If
            Return result
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
