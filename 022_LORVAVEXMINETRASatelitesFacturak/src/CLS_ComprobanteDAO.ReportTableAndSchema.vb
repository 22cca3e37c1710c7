' Combines rows from several per-book header tables into one result. Each listing method first
' finds block rows in dbCONF_BLOQ whose description is built from m_BookNamePrefix. It then
' resolves each block code to a header table through CLS_MAESTRA.GetHeaderTableName, joins one
' SELECT per table with UNION, and runs the combined text. ReplaceByDescripcion instead reads a
' single column value by key from one book's header table.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

#Region "Consts"
#End Region


#Region "Methods"
    Public Function GetComprobantesToReportTable(ByVal Anio As Integer, ByVal Mes As Integer) As DataTable

        Dim m_Yr As String
        Dim m_Mo As String
        Dim filter As String
        Dim BookName As String
        Dim _StringBuilder As String
        Dim _StringBuilderUnion As String

        Try

            ' The "0#" format only forces at least two digits, so year 2024 and month 5 give
            ' "2024" and "05", and the book description becomes the prefix followed by "202405".
            m_Yr = Format(Anio, "0#")
            m_Mo = Format(Mes, "0#")
            BookName = m_BookNamePrefix & m_Yr & m_Mo

            ' Only blocks whose description equals that period name exactly are selected, and each
            ' matching row contributes one SELECT.
            filter = String.Format("where (des_bloq='{0}')", BookName)

            _StringBuilder = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ {0}", filter)

            Dim _tableConfigs As DataTable = Me.ExecuteDatatable(_StringBuilder, Nothing, Nothing)

            _StringBuilder = ""
            _StringBuilderUnion = "UNION"

            ' cont and i place UNION only between SELECTs: with 3 rows, i runs 1, 2, 3 and UNION
            ' follows only the first two, so the text never ends in UNION.
            Dim cont As Integer = _tableConfigs.Rows.Count
            Dim i As Integer = 1

            Dim _daoMaestra As New CLS_MAESTRA With {
                    .ConnectionString = Me.ConnectionString
                    }

            Dim _bookCode As Integer
            Dim _table As String

            For Each _row As DataRow In _tableConfigs.Rows

                _bookCode = _row("cve_bloq")

                _table = _daoMaestra.GetHeaderTableName(_bookCode)

                ' The column list is fixed so every table yields the same shape for UNION, and
                ' CVE_BLOQ appears a second time under the alias BookId. Rows with num_doc of zero
                ' or less are left out, and the period filter uses the raw integers rather than
                ' the padded strings.
                _StringBuilder = _StringBuilder & String.Format("select CVE_BLOQ,NUM_DOC,FHA_ALTA,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, UUID, FechaTimbrado,FolioApprovalYear,FolioApprovalNumber,InvoiceDate,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,Total,isSent,isCancelled, CancelledOn, NoControl, OperationType,Pedimento,FhaPedimento,Aduana,CVE_BLOQ as BookId, Moneda, Paridad, Departamento from {0} where (num_doc>0)and(year(InvoiceDate)={1} and month(InvoiceDate)={2})", _table, Anio.ToString(), Mes.ToString())
                ' UNION, unlike UNION ALL, also drops identical rows that appear in more than one
                ' table.
                _StringBuilder = _StringBuilder & IIf(cont > i, String.Format("{0} {1} {0}", vbNewLine, _StringBuilderUnion), "")
                i = i + 1

            Next

            ' When no block row matched, the text executed here is empty.
            Return Me.ExecuteDatatable(_StringBuilder, Nothing, Nothing)

        Catch ex As Exception
            ' The error is written to the console and rethrown as a new Exception that carries
            ' only this method's name and the original message.
            Dim mess As String = String.Format("CLS_ComprobanteDAO.GetComprobantesToReportTable: {0}", ex.Message)
            Console.WriteLine(mess)
            Throw New Exception(mess)
        End Try

    End Function


    Public Function GetComprobanteTableSchema() As DataTable


        ' Passes the bare prefix, not a period-specific book name.
        Return GetHeaderTableSchema(m_BookNamePrefix)

    End Function


    Public Function GetComprobantesTables() As DataTable

        Dim sb As StringBuilder = New StringBuilder()

        Try

            ' The left join keeps blocks with no dbMaestra entry, which then show null tab_enc and
            ' tab_det.
            sb.AppendFormat("select maestra.tab_enc, maestra.tab_det,configuracion.cve_bloq,configuracion.des_bloq from dbCONF_BLOQ configuracion {0}", vbNewLine)
            sb.AppendFormat("left outer join dbMaestra maestra {0}", vbNewLine)
            sb.AppendFormat("on configuracion.cve_bloq = maestra.Cve_Bloq {0}", vbNewLine)
            ' Only active blocks (estatus 'A') whose description starts with the prefix are
            ' listed.
            sb.AppendFormat("where (des_bloq like '{0}%') and estatus = 'A';", m_BookNamePrefix)

            Dim dt As DataTable = Me.ExecuteDatatable(sb.ToString(), Nothing, Nothing)

            Return dt
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Recupera los comprobantes que no han sido enviados al Concentrador.
    ''' </summary>
    Public Function GetComprobantesNoEnviadosConcentradorTable(ByVal anio As Integer, ByVal mes As Integer) As DataTable

        Dim m_Yr As String
        Dim m_Mo As String
        Dim filter As String
        Dim BookName As String
        Dim _StringBuilder As String
        Dim _StringBuilderUnion As String
        Dim bll As CLS_ConcentradorBAL = New CLS_ConcentradorBAL()
        ' The configuration is loaded before the Try, so failures while loading it do not reach
        ' the handler below.
        Dim dto As CLS_ConcentradorInfo = bll.LoadGeneralConfiguracion

        Try

            m_Yr = Format(anio, "0#")
            m_Mo = Format(mes, "0#")

            BookName = m_BookNamePrefix & m_Yr & m_Mo

            ' Matches both the block named by the bare prefix and the period block, so pending
            ' rows from both are returned.
            filter = String.Format("where (des_bloq='{0}')or(des_bloq='{1}')", m_BookNamePrefix, BookName)

            _StringBuilder = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ {0}", filter)

            Dim _tableConfigs As DataTable = SqlHelper.ExecuteDatatable(_StringBuilder, Me.ConnectionString)

            _StringBuilder = ""
            _StringBuilderUnion = "UNION"

            Dim cont As Integer = _tableConfigs.Rows.Count
            Dim i As Integer = 1

            Dim _daoMaestra As New CLS_MAESTRA With {
                .ConnectionString = Me.ConnectionString
            }

            Dim _bookCode As Integer
            Dim _table As String

            For Each _row As DataRow In _tableConfigs.Rows

                _bookCode = _row("cve_bloq")

                _table = _daoMaestra.GetHeaderTableName(_bookCode)

                ' Each SELECT adds the branch key as a literal column named claveSucursal, with
                ' single quotes doubled. A row counts as pending when SendToHub is 0 or null.
                ' Because of *, every table must have columns compatible with UNION.
                _StringBuilder = _StringBuilder & String.Format("select '{0}' [{1}], * from {2} where (num_doc > 0) and (({3} = 0) or ({3} is null))", Replace(CStr(dto.claveSucursal), "'", "''"), "claveSucursal".ToString(), _table, "SendToHub".ToString())
                _StringBuilder = _StringBuilder & IIf(cont > i, String.Format("{0} {1} {0}", vbNewLine, _StringBuilderUnion), "")
                i = i + 1

            Next

            Return SqlHelper.ExecuteDatatable(_StringBuilder, Me.ConnectionString)

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Function ReplaceByDescripcion(BookName As String, Clave As String, Descripcion As String, FiltroValor As String) As String

        Dim dao As New CLS_MAESTRA With {
            .ConnectionString = Me.ConnectionString
        }

        Dim Table As String = dao.GetHeaderTableName(BookName)

        ' Column names go through QuoteColumnName and the filter value has its quotes doubled.
        ' Only rows with num_doc above zero are considered.
        Dim query As String = String.Format("select {2} from {0} where num_doc>0 and {1} = '{3}';", Table, QuoteColumnName(Clave), QuoteColumnName(Descripcion), Replace(FiltroValor, "'", "''"))

        Dim dt As DataTable = SqlHelper.ExecuteDatatable(query, Me.ConnectionString)

        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then

            ' Only the first matching row is used; the column is read back by its unquoted name.
            Return dt.Rows(0)(Descripcion).ToString()

        End If

        ' An empty string means that no row matched.
        Return ""

    End Function

    Private Shared Function QuoteColumnName(ByVal name As String) As String

        ' Brackets delimit the name and any "]" is doubled, so "a]b" becomes "[a]]b]" and Nothing
        ' becomes "[]".
        Return "[" & If(name, String.Empty).Replace("]", "]]") & "]"

    End Function

#End Region

End Class
