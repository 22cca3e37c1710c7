' Builds and runs text SQL against invoice header tables: a search by example, single-invoice
' lookups in issued or received books, and listings of invoices not yet sent. Each query first
' resolves a book, by name, id or name prefix, to its header table through CLS_MAESTRA or the
' dbconf_bloq and dbmaestra tables. It then composes SQL with values passed through sqlEscape and
' runs it. Single rows are mapped by GetComprobante, while the listings return the raw DataTable.
' m_BookNamePrefix selects which books FindBy and the pending-send listings read.
Option Strict Off

Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

#Region "Propiedades"
#End Region

#Region "Metodos Generador"
    ''' <summary>
    ''' Searches by example: each property that differs from its value in a freshly constructed
    ''' CLS_ComprobanteInfo adds an equality condition. A property left at its default is therefore
    ''' not filtered on, and searching for the default value itself is not possible. Returns Nothing
    ''' when the argument is Nothing; otherwise it returns a list, which is empty when no row
    ''' matches.
    ''' </summary>
    Public Function FindBy(ComprobanteInfo As CLS_ComprobanteInfo) As List(Of CLS_ComprobanteInfo)
        Try
            If ComprobanteInfo IsNot Nothing Then
                Dim Defaults As New CLS_ComprobanteInfo
                Dim Comparer As String
                ' Starting with num_doc > 0 keeps the WHERE clause valid when no property is set
                ' and excludes rows with a non-positive document number; every later condition is
                ' appended with AND.
                Dim Filter As New StringBuilder("(num_doc > 0)")

                ' Text properties are compared with their default ignoring case, so a value that
                ' differs from the default only in case counts as unset. Set text values go in
                ' quoted and through sqlEscape, while numeric ones such as FolioNumber are written
                ' unquoted.
                If String.Compare(ComprobanteInfo.Email, Defaults.Email, True) <> 0 Then
                    Comparer = "Email"
                    Filter.Append(String.Format(" AND {0} = '{1}'", Comparer, LORVAVEX.PROCNASA.Funciones.sqlEscape(ComprobanteInfo.Email)))
                End If

                If ComprobanteInfo.FolioNumber <> Defaults.FolioNumber Then
                    Comparer = "FolioNumber"
                    Filter.Append(String.Format(" AND {0} = {1}", Comparer, ComprobanteInfo.FolioNumber))
                End If

                If String.Compare(ComprobanteInfo.FolioSeries, Defaults.FolioSeries, True) <> 0 Then
                    Comparer = "FolioSeries"
                    Filter.Append(String.Format(" AND {0} = '{1}'", Comparer, LORVAVEX.PROCNASA.Funciones.sqlEscape(ComprobanteInfo.FolioSeries)))
                End If

                If ComprobanteInfo.OperationBookId <> Defaults.OperationBookId Then
                    Comparer = "OperationBookId"
                    Filter.Append(String.Format(" AND {0} = {1}", Comparer, ComprobanteInfo.OperationBookId))
                End If

                If ComprobanteInfo.OperationId <> Defaults.OperationId Then
                    Comparer = "OperationId"
                    Filter.Append(String.Format(" AND {0} = {1}", Comparer, ComprobanteInfo.OperationId))
                End If

                If ComprobanteInfo.OperationType <> Defaults.OperationType Then
                    Comparer = "OperationType"
                    Filter.Append(String.Format(" AND {0} = {1}", Comparer, ComprobanteInfo.OperationType))
                End If

                If String.Compare(ComprobanteInfo.ReceptorName, Defaults.ReceptorName, True) <> 0 Then
                    Comparer = "ReceptorName"
                    Filter.Append(String.Format(" AND {0} = '{1}'", Comparer, LORVAVEX.PROCNASA.Funciones.sqlEscape(ComprobanteInfo.ReceptorName)))
                End If

                If String.Compare(ComprobanteInfo.ReceptorRfc, Defaults.ReceptorRfc, True) <> 0 Then
                    Comparer = "ReceptorRFC"
                    Filter.Append(String.Format(" AND {0} = '{1}'", Comparer, LORVAVEX.PROCNASA.Funciones.sqlEscape(ComprobanteInfo.ReceptorRfc)))
                End If

                If ComprobanteInfo.SerieId <> Defaults.SerieId Then
                    Comparer = "SerieId"
                    Filter.Append(String.Format(" AND {0} = {1}", Comparer, ComprobanteInfo.SerieId))
                End If

                If String.Compare(ComprobanteInfo.UUID, Defaults.UUID, True) <> 0 Then
                    Comparer = "UUID"
                    Filter.Append(String.Format(" AND {0} = '{1}'", Comparer, LORVAVEX.PROCNASA.Funciones.sqlEscape(ComprobanteInfo.UUID)))
                End If
                If String.Compare(ComprobanteInfo.EmisorClave, Defaults.EmisorClave, True) <> 0 Then
                    Comparer = "EmisorClave"
                    Filter.Append(String.Format(" AND {0} = '{1}'", Comparer, LORVAVEX.PROCNASA.Funciones.sqlEscape(ComprobanteInfo.EmisorClave)))
                End If

                If String.Compare(ComprobanteInfo.EmisorRFC, Defaults.EmisorRFC, True) <> 0 Then
                    Comparer = "EmisorRFC"
                    Filter.Append(String.Format(" AND {0} = '{1}'", Comparer, LORVAVEX.PROCNASA.Funciones.sqlEscape(ComprobanteInfo.EmisorRFC)))
                End If

                If String.Compare(ComprobanteInfo.EmisorName, Defaults.EmisorName, True) <> 0 Then
                    Comparer = "EmisorName"
                    Filter.Append(String.Format(" AND {0} = '{1}'", Comparer, LORVAVEX.PROCNASA.Funciones.sqlEscape(ComprobanteInfo.EmisorName)))
                End If

                If String.Compare(ComprobanteInfo.Moneda, Defaults.Moneda, True) <> 0 Then
                    Comparer = "Moneda"
                    Filter.Append(String.Format(" AND {0} = '{1}'", Comparer, LORVAVEX.PROCNASA.Funciones.sqlEscape(ComprobanteInfo.Moneda)))
                End If

                If String.Compare(ComprobanteInfo.Departamento, Defaults.Departamento, True) <> 0 Then
                    Comparer = "Departamento"
                    Filter.Append(String.Format(" AND {0} = '{1}'", Comparer, LORVAVEX.PROCNASA.Funciones.sqlEscape(ComprobanteInfo.Departamento)))
                End If

                If String.Compare(ComprobanteInfo.PeriodicidadSAT, Defaults.PeriodicidadSAT, True) <> 0 Then
                    Comparer = "PeriodicidadSAT"
                    Filter.Append(String.Format(" AND {0} = '{1}'", Comparer, LORVAVEX.PROCNASA.Funciones.sqlEscape(ComprobanteInfo.PeriodicidadSAT)))
                End If

                If String.Compare(ComprobanteInfo.Meses, Defaults.Meses, True) <> 0 Then
                    Comparer = "Meses"
                    Filter.Append(String.Format(" AND {0} = '{1}'", Comparer, LORVAVEX.PROCNASA.Funciones.sqlEscape(ComprobanteInfo.Meses)))
                End If

                If ComprobanteInfo.Anio <> Defaults.Anio Then
                    Comparer = "Anio"
                    Filter.Append(String.Format(" AND {0} = {1}", Comparer, ComprobanteInfo.Anio))
                End If

                If String.Compare(ComprobanteInfo.Exportacion, Defaults.Exportacion, True) <> 0 Then
                    Comparer = "Exportacion"
                    Filter.Append(String.Format(" AND {0} = '{1}'", Comparer, LORVAVEX.PROCNASA.Funciones.sqlEscape(ComprobanteInfo.Exportacion)))
                End If

                If String.Compare(ComprobanteInfo.FacAtrAdquirente, Defaults.FacAtrAdquirente, True) <> 0 Then
                    Comparer = "FacAtrAdquirente"
                    Filter.Append(String.Format(" AND {0} = '{1}'", Comparer, LORVAVEX.PROCNASA.Funciones.sqlEscape(ComprobanteInfo.FacAtrAdquirente)))
                End If

                If String.Compare(ComprobanteInfo.MotivoSAT, Defaults.MotivoSAT, True) <> 0 Then
                    Comparer = "MotivoSAT"
                    Filter.Append(String.Format(" AND {0} = '{1}'", Comparer, LORVAVEX.PROCNASA.Funciones.sqlEscape(ComprobanteInfo.MotivoSAT)))
                End If
                If String.Compare(ComprobanteInfo.FolioSustitucion, Defaults.FolioSustitucion, True) <> 0 Then
                    Comparer = "FolioSustitucion"
                    Filter.Append(String.Format(" AND {0} = '{1}'", Comparer, LORVAVEX.PROCNASA.Funciones.sqlEscape(ComprobanteInfo.FolioSustitucion)))
                End If
                ' The book is always chosen from InvoiceDate, whether or not the caller set it, so
                ' only one monthly book is searched. The four-digit year is kept as is and the
                ' month is padded to two digits: month 3 gives "03" and month 11 gives "11", so
                ' the name is the prefix, the year and then "03".
                Dim Year As String = Format(ComprobanteInfo.InvoiceDate.Year, "0#")
                Dim Month As String = IIf(ComprobanteInfo.InvoiceDate.Month < 10, String.Format("0{0}", ComprobanteInfo.InvoiceDate.Month), ComprobanteInfo.InvoiceDate.Month.ToString())
                Dim BookName As String = String.Format("{0}{1}{2}", m_BookNamePrefix, Year, Month)
                Dim Maestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
                Dim HeaderTable = Maestra.GetHeaderTableName(BookName)
                ' An empty header table name means no book of that name is registered. The
                ' exception thrown below is caught by the handler of this same method and
                ' rewrapped like any other failure.
                If Not String.IsNullOrEmpty(HeaderTable) Then
                    Dim Sql As String = String.Format("select * from {0} where {1}", HeaderTable, Filter.ToString())
                    Dim Table = Me.ExecuteDatatable(Sql, Nothing, Nothing)
                    Dim Lista As New List(Of CLS_ComprobanteInfo)
                    If Table IsNot Nothing AndAlso Table.Rows.Count > 0 Then
                        For Each Row As DataRow In Table.Rows
                            Lista.Add(GetComprobante(Row))
                        Next
                    End If
                    Return Lista
                Else
                    Throw New Exception(String.Format("No pude encontrar la tabla de encabezado del book {0}", BookName))
                End If
            End If
        Catch ex As Exception
            ' Every failure is written to the console and rethrown as a plain Exception whose
            ' message carries the method prefix. The original exception type and inner exception
            ' are not kept.
            Dim Message As String = String.Format("CLS_ComprobanteDAO.FindBy: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
        ' Reached only when the argument is Nothing.
        Return Nothing
    End Function

    ''' <summary>
    ''' Looks up one invoice in the header table of its ComprobanteBookId. It matches by UUID when
    ''' one is given and otherwise by Id against num_doc. Both queries also require a non-zero
    ''' SerieID, with null counted as zero. Returns the DataTable, possibly empty, instead of a
    ''' mapped object.
    ''' </summary>
    Public Function GetComprobanteAsTable(ComprobanteInfo As CLS_ComprobanteInfo) As DataTable
        Try
            Dim Maestra As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
            Dim Sql As String
            Dim HeaderTable = Maestra.GetHeaderTableName(ComprobanteInfo.ComprobanteBookId)
            ' VB string comparison treats Nothing as equal to "", so a Nothing UUID also falls
            ' through to the Id lookup.
            If ComprobanteInfo.UUID <> "" Then
                Sql = String.Format("select * from {0} where (num_doc>0)and(uuid='{1}') and isnull(SerieID,0)<>0;", HeaderTable, LORVAVEX.PROCNASA.Funciones.sqlEscape(ComprobanteInfo.UUID))
                Return Me.ExecuteDatatable(Sql, Nothing, Nothing)
            Else
                Sql = String.Format("select * from {0} where (num_doc>0)and(num_doc={1}) and isnull(SerieID,0)<>0;", HeaderTable, ComprobanteInfo.Id)
                Return Me.ExecuteDatatable(Sql, Nothing, Nothing)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Searches every active received-invoice book, meaning any book whose description starts with
    ''' eFact_Received, for a folio number. It returns the first row of the combined result mapped
    ''' by GetComprobante. It returns Nothing when no book has a header table or no row matches. A
    ''' Nothing folio number raises an exception, which the handler below rewraps.
    ''' </summary>
    Public Function GetComprobanteRecibido(FolioNumber As String) As CLS_ComprobanteInfo
        Try
            If FolioNumber IsNot Nothing Then
                ' The left outer join keeps books that have no dbmaestra entry. Their tab_enc is
                ' DBNull, whose ToString is empty, so the loop below skips them.
                Dim sqlBCFDs As String = "select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq like 'eFact_Received%' and b.estatus = 'A' order by b.cve_bloq desc"
                Dim table = SqlHelper.ExecuteDatatable(sqlBCFDs, Me.ConnectionString)
                Dim ssql As New System.Text.StringBuilder
                If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                    For Each row As DataRow In table.Rows
                        If (Not String.IsNullOrEmpty(row("tab_enc").ToString())) Then
                            ' union all is inserted only once the builder already holds a query,
                            ' so it always sits between two SELECTs. With three usable books the
                            ' text reads SELECT, union all, SELECT, union all, SELECT.
                            If (Not String.IsNullOrEmpty(ssql.ToString().Trim())) Then
                                ssql.AppendLine("union all ")
                            End If
                            ' FolioNumber is converted to nvarchar(50), with null replaced by 0,
                            ' and compared as text, so a row with a null folio matches the string
                            ' "0".
                            ssql.AppendLine(String.Format("select {0} from {1} where convert(nvarchar(50),isnull({2},0)) = '{3}' and num_doc > 0", GetComprobanteFieldList(False), row("tab_enc").ToString().Trim(), "FolioNumber", LORVAVEX.PROCNASA.Funciones.sqlEscape(FolioNumber)))
                        End If
                    Next
                End If
                ' When no book supplied a header table the builder stays empty, no query runs and
                ' the method falls through to return Nothing.
                If (Not String.IsNullOrEmpty(ssql.ToString().Trim())) Then
                    Dim DOCS = SqlHelper.ExecuteDatatable(ssql.ToString(), Me.ConnectionString, 600)
                    If DOCS IsNot Nothing AndAlso DOCS.Rows.Count > 0 Then
                        Return GetComprobante(DOCS.Rows(0))
                    End If
                End If
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
            End If
        Catch ex As Exception
            ' Errors, including the missing-argument one, are logged and rethrown as a plain
            ' Exception with a prefixed message.
            Dim message As String = String.Format("CLS_ComprobanteDAO.GetComprobante: {0}", ex.Message)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same search as the folio overload but keyed by num_doc, with GetComprobanteFieldList
    ''' receiving True instead of False. An id of zero or less is rejected with an exception.
    ''' </summary>
    Public Function GetComprobanteRecibido(ComprobanteId As Integer) As CLS_ComprobanteInfo
        Try
            If ComprobanteId > 0 Then
                Dim sqlBCFDs As String = "select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq like 'eFact_Received%' and b.estatus = 'A' order by b.cve_bloq desc"
                Dim table = SqlHelper.ExecuteDatatable(sqlBCFDs, Me.ConnectionString)
                Dim ssql As New System.Text.StringBuilder
                If table IsNot Nothing AndAlso table.Rows.Count > 0 Then
                    For Each row As DataRow In table.Rows
                        If (Not String.IsNullOrEmpty(row("tab_enc").ToString())) Then
                            If (Not String.IsNullOrEmpty(ssql.ToString().Trim())) Then
                                ssql.AppendLine("union all ")
                            End If
                            ' The integer id is compared with num_doc converted to text, so this
                            ' comparison is textual, as in the folio overload.
                            ssql.AppendLine(String.Format("select {0} from {1} where convert(nvarchar(50),isnull({2},0)) = '{3}' and num_doc > 0", GetComprobanteFieldList(True), row("tab_enc").ToString().Trim(), "num_doc", ComprobanteId))
                        End If
                    Next
                End If
                If (Not String.IsNullOrEmpty(ssql.ToString().Trim())) Then
                    Dim DOCS = SqlHelper.ExecuteDatatable(ssql.ToString(), Me.ConnectionString, 600)
                    If DOCS IsNot Nothing AndAlso DOCS.Rows.Count > 0 Then
                        Return GetComprobante(DOCS.Rows(0))
                    End If
                End If
            Else
                Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")
            End If
        Catch ex As Exception
            Dim message As String = String.Format("CLS_ComprobanteDAO.GetComprobante: {0}", ex.Message)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Lists, as one DataTable, the invoices whose isSent is not 1, with null counted as unsent,
    ''' across every active book whose description starts with m_BookNamePrefix. Restriction by the
    ''' current login's series assignments and by its branch assignments is switched on separately
    ''' for each kind.
    ''' </summary>
    Public Function GetComprobantesPendientesEnvioTable() As DataTable
        Try
            Dim Sql As String
            Dim Result As DataTable
            Dim bookid As Integer
            Dim tabla As String
            Dim i As Integer
            Dim T As Integer

            Dim MaestraDAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}

            Dim UserSurcursal As Boolean = False
            Dim TablaSurcursal = MaestraDAL.GetHeaderTableName("eFact_UserSucursal")
            ' The branch restriction applies only when the eFact_UserSucursal book has a header
            ' table and at least one assignment row for any user. Once a single assignment exists,
            ' a login with no assignments of its own sees no invoices.
            If Not String.IsNullOrEmpty(TablaSurcursal) Then

                Dim UserSucursalBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_UserSucursalBAL()
                ' "0=0" is passed as an always-true filter, so any assignment row at all turns the
                ' restriction on.
                Dim UsuariosSucursales = UserSucursalBAL.GetUserSucursal("0=0")
                If UsuariosSucursales.Count > 0 Then
                    UserSurcursal = True
                End If
            End If

            Dim UserSerie As Boolean = False
            Dim TablaSerie = MaestraDAL.GetHeaderTableName("eFact_UserSerie")
            ' Same test as above, applied to series assignments in eFact_UserSerie.
            If Not String.IsNullOrEmpty(TablaSerie) Then

                Dim UsurioSerieDAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_UserSerieBAL()
                Dim UsuariosSeries = UsurioSerieDAL.GetUserSerie("0=0")
                If UsuariosSeries.Count > 0 Then
                    UserSerie = True
                End If
            End If

            ' Only active books (estatus 'A') whose description starts with the prefix are
            ' scanned, and each one contributes one SELECT.
            Dim books_tbl = ExecuteDatatable(String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ where (des_bloq like '{0}%') and estatus = 'A'", m_BookNamePrefix), Nothing, Nothing)

            Sql = ""
            Dim uni As String = "UNION"
            i = 1
            T = books_tbl.Rows.Count
            For Each Row As DataRow In books_tbl.Rows
                bookid = Row("cve_bloq")
                tabla = MaestraDAL.GetHeaderTableName(bookid)
                ' The four branches differ only in their extra IN subqueries. The series
                ' restriction limits FolioSeries to the login's assigned series, and the branch
                ' restriction limits EmisorName to the login's assigned Sucursal values. When both
                ' are on, the two conditions are joined with AND.
                If UserSerie = True Then
                    If UserSurcursal = True Then
                        Sql += String.Format("select CVE_BLOQ,NUM_DOC,FHA_ALTA,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, " +
                                             "UUID,InvoiceDate, FechaTimbrado,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,Total,isSent, " +
                                             "NoControl,CVE_BLOQ as BookId,Moneda,Paridad from {0} where (num_doc>0)and(isSent<>1 or isSent is null) " +
                                             "and FolioSeries in (select us.serie from {1} us where us.asignadoausuario='{2}') and EmisorName in " +
                                             "(select Sucursal from {3} where AsignadoAUsuario='{2}')", tabla, TablaSerie, LORVAVEX.PROCNASA.Funciones.sqlEscape(PROCNASA.[GLOBAL].gUsuario.Login), TablaSurcursal)
                    Else
                        Sql += String.Format("select CVE_BLOQ,NUM_DOC,FHA_ALTA,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, " +
                                             "UUID,InvoiceDate, FechaTimbrado,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,Total,isSent, " +
                                             "NoControl,CVE_BLOQ as BookId,Moneda,Paridad from {0} where (num_doc>0)and(isSent<>1 or isSent is null) " +
                                             "and FolioSeries in (select us.serie from {1} us where us.asignadoausuario='{2}')", tabla, TablaSerie, LORVAVEX.PROCNASA.Funciones.sqlEscape(PROCNASA.[GLOBAL].gUsuario.Login))
                    End If
                Else
                    If UserSurcursal = True Then
                        Sql += String.Format("select CVE_BLOQ,NUM_DOC,FHA_ALTA,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, " +
                                             "UUID,InvoiceDate, FechaTimbrado,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,Total,isSent, " +
                                             "NoControl,CVE_BLOQ as BookId,Moneda,Paridad from {0} where (num_doc>0)and(isSent<>1 or isSent is null) " +
                                             "and EmisorName in (select Sucursal from {1} where AsignadoAUsuario='{2}')", tabla, TablaSurcursal, LORVAVEX.PROCNASA.Funciones.sqlEscape(PROCNASA.[GLOBAL].gUsuario.Login))
                    Else
                        Sql += String.Format("select CVE_BLOQ,NUM_DOC,FHA_ALTA,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, " +
                                             "UUID,InvoiceDate, FechaTimbrado,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,Total,isSent, " +
                                             "NoControl,CVE_BLOQ as BookId,Moneda,Paridad from {0} where (num_doc>0)and(isSent<>1 or isSent is null)", tabla)
                    End If
                End If
                ' i counts books from 1 and T holds their total, so UNION follows every SELECT
                ' except the last; with T = 3 it is appended after the first and second. UNION
                ' rather than UNION ALL also drops duplicate rows.
                Sql += IIf(T > i, vbCrLf + " " + uni + " " + vbCrLf, "")
                i += 1
            Next

            Result = Me.ExecuteDatatable(Sql, Nothing, Nothing)

            Return Result
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Variant of the pending-send listing that runs as one dynamic T-SQL batch. This lets it join
    ''' each unsent invoice to the ExpedidoEn value of its generated operation. It also excludes
    ''' operations from the eFact_SPAG09 book and from payroll receipt types. The branch restriction
    ''' here applies to ExpedidoEn rather than EmisorName.
    ''' </summary>
    Public Function GetComprobantesPendientesEnvioTableSS() As DataTable
        Try
            Dim Sql As String
            Dim Result As DataTable = Nothing
            Dim bookid As Integer
            Dim tabla As String
            Dim i As Integer
            Dim T As Integer

            Dim MaestraDAL As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}
            Dim UserSurcursal As Boolean = False
            Dim TablaSurcursal = MaestraDAL.GetHeaderTableName("eFact_UserSucursal")
            If Not String.IsNullOrEmpty(TablaSurcursal) Then
                Dim UserSucursalBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_UserSucursalBAL()
                Dim UsuariosSucursales = UserSucursalBAL.GetUserSucursal("0=0")
                If UsuariosSucursales.Count > 0 Then
                    UserSurcursal = True
                End If
            End If

            Dim UserSerie As Boolean = False
            Dim TablaSerie = MaestraDAL.GetHeaderTableName("eFact_UserSerie")
            If Not String.IsNullOrEmpty(TablaSerie) Then
                Dim UsurioSerieDAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_UserSerieBAL()
                Dim UsuariosSeries = UsurioSerieDAL.GetUserSerie("0=0")
                If UsuariosSeries.Count > 0 Then
                    UserSerie = True
                End If
            End If

            Dim books_tbl = ExecuteDatatable(String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ where (des_bloq like '{0}%') and estatus = 'A'", m_BookNamePrefix), Nothing, Nothing)

            Sql = ""
            Dim uni As String = "UNION"
            i = 1
            T = books_tbl.Rows.Count
            Dim Book_operacion As CoreFoundation.eBOOK.EntityObjects.CLS_BookInfo = (New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()).GetBook("eFact_SPAG09")
            Dim FacturasNomina As String = String.Empty
            ' Comprobante types described as RECIBOS DE NOMINA are collected so their ids can be
            ' excluded by OperationType; for example, ids 4 and 7 produce " AND tbl.OperationType
            ' not in ( 4,7 )".
            Dim TipoComprobante As New CLS_TipoComprobanteInfo() With {.Descripcion = "RECIBOS DE NOMINA"}
            Dim TipoDAL As New DataLayer.CLS_TipoComprobanteDAO()

            Dim Lista = TipoDAL.FindBy(TipoComprobante)
            If Lista IsNot Nothing AndAlso Lista.Count > 0 Then
                Dim TemList As String = String.Empty
                For Each ct As CLS_TipoComprobanteInfo In Lista
                    If String.IsNullOrEmpty(TemList) Then
                        TemList = ct.Id.ToString()
                    Else
                        TemList = String.Concat(TemList, ",", ct.Id.ToString())
                    End If
                Next
                FacturasNomina = String.Format(" AND tbl.OperationType not in ( {0} )", TemList)
            End If

            Dim Subfiltro As String = String.Empty
            If Book_operacion IsNot Nothing Then
                ' The payroll exclusion travels inside Subfiltro. When the eFact_SPAG09 book is
                ' not found, neither the book exclusion nor the payroll exclusion is applied.
                Subfiltro = String.Format(" AND tbl.OperationBookId <> {0} {1}", Book_operacion.Id, FacturasNomina)
            End If

            Dim TablasEnc As String = ""
            ' Builds a UNION of the distinct positive OperationBookId values found in all scanned
            ' header tables. This becomes the cursor's source, so only operation books that some
            ' invoice actually references are visited.
            For Each Row As DataRow In books_tbl.Rows
                bookid = Row("cve_bloq")
                tabla = MaestraDAL.GetHeaderTableName(bookid)
                If TablasEnc = "" Then
                    TablasEnc = String.Format(" select OperationBookId from {0} where operationbookid is not null AND operationbookid > 0 group by OperationBookId ", tabla)
                Else
                    TablasEnc = String.Format(" {0} union select OperationBookId from {1} where operationbookid is not null AND operationbookid > 0 group by OperationBookId ", TablasEnc, tabla)
                End If
            Next

            ' From here on everything forms one T-SQL text: the cursor loop builds @sql, and the
            ' per-book SELECTs and the DROP are appended to @sql as literals. A temporary table
            ' created by SELECT INTO inside exec exists only within that exec. That is why
            ' #FE_Operation is created, read and dropped in the same dynamic string.
            Sql = "declare @OperationBookId int "
            Sql += " declare @sql as nvarchar(max) "
            Sql += " Set @sql = '' "
            Sql += " declare @campos as varchar(max) "
            Sql += " declare @tabla as nvarchar(50) "
            ' @campos names the only column copied from each operation table besides the book and
            ' document ids.
            Sql += " set @campos = ' ExpedidoEn ' "
            Sql += " declare #Cursor cursor local "
            Sql += " for "
            Sql += TablasEnc
            Sql += " open #Cursor "
            Sql += " fetch #Cursor "
            Sql += " into @OperationBookId "
            Sql += " while @@fetch_status=0 "
            Sql += " begin "
            ' For each referenced operation book, its header table name is read from dbMAESTRA
            ' into @tabla.
            Sql += " " + vbTab + "select @tabla = tab_enc from  dbMAESTRA where cve_bloq = @OperationBookId "
            ' The first fetched book creates #FE_Operation with SELECT INTO, and every later book
            ' appends with INSERT INTO, so the first table fixes the temp table's column types.
            ' Only generated operations (IsGenerated = 1) with a positive NUM_DOC are copied.
            Sql += " " + vbTab + "if @sql = '' "
            Sql += "     begin "
            If UserSurcursal = True Then
                ' The login sits inside a string literal that is itself inside the @sql literal.
                ' That is why the quotes around it are doubled and sqlEscape is applied to it
                ' twice.
                Sql += " " + vbTab + vbTab + "set @sql = ' SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ' into #FE_Operation  from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) " + String.Format(" and ExpedidoEn in (select sucursal from {0} where AsignadoAUsuario=''{1}'') ", TablaSurcursal, LORVAVEX.PROCNASA.Funciones.sqlEscape(LORVAVEX.PROCNASA.Funciones.sqlEscape(PROCNASA.[GLOBAL].gUsuario.Login))) + "'"
            Else
                Sql += " " + vbTab + vbTab + "set @sql = ' SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ' into #FE_Operation  from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) '"
            End If
            Sql += "     End"
            Sql += "   Else begin "
            If UserSurcursal = True Then
                Sql += "     set @sql =  @sql + ' insert into #FE_Operation SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ' from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) " + String.Format(" and ExpedidoEn in (select sucursal from {0} where AsignadoAUsuario=''{1}'') ", TablaSurcursal, LORVAVEX.PROCNASA.Funciones.sqlEscape(LORVAVEX.PROCNASA.Funciones.sqlEscape(PROCNASA.[GLOBAL].gUsuario.Login))) + "'"
            Else
                Sql += "     set @sql =  @sql + ' insert into #FE_Operation SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ' from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) '"
            End If
            Sql += " End"
            Sql += " fetch #Cursor "
            Sql += " into @OperationBookId "
            Sql += " End"
            Sql += " close #Cursor "
            Sql += " deallocate #Cursor "

            For Each Row As DataRow In books_tbl.Rows
                bookid = Row("cve_bloq")
                tabla = MaestraDAL.GetHeaderTableName(bookid)

                ' The left join keeps invoices whose operation is absent from #FE_Operation,
                ' leaving their FE_Operation columns null. The branch filter on ExpedidoEn
                ' therefore narrows which operations supply data but does not by itself remove
                ' invoices.
                Dim str_cf As String = " LEFT OUTER JOIN #FE_Operation FE_Operation ON tbl.OperationBookId = FE_Operation.OperationBookId " +
                        "AND tbl.OperationId = FE_Operation.OperationId "

                If UserSerie = True Then

                    ' With the series restriction on, only isnull(IsSent,0)=0 counts as unsent;
                    ' without it, the condition also accepts any IsSent value other than 1.
                    Sql += String.Format("set @sql = @sql + ' select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, " +
                                    "tbl.UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, " +
                                    "tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, " +
                                    "tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad, tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.* from {0} tbl {1} where (tbl.num_doc>0) and " +
                                    "isnull(tbl.IsSent,0)=0 and tbl.FolioSeries in (select us.serie from {2} us where us.asignadoausuario=''{3}'') {4} ' ", tabla, str_cf, TablaSerie, LORVAVEX.PROCNASA.Funciones.sqlEscape(LORVAVEX.PROCNASA.Funciones.sqlEscape(PROCNASA.[GLOBAL].gUsuario.Login)), Subfiltro)
                Else
                    Sql += String.Format("set @sql = @sql + ' select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,tbl.FolioNumber, " +
                                    "tbl.UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, " +
                                    "tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, " +
                                    "tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad, tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.* from {0} tbl {1} where (tbl.num_doc>0) and " +
                                    "(isnull(tbl.IsSent,0)=0 or tbl.IsSent<>1) {2} ' ", tabla, str_cf, Subfiltro)
                End If
                ' The separator is appended inside @sql as a quoted literal. i still starts at 1
                ' here because the TablasEnc loop does not advance it, so UNION falls between the
                ' per-book SELECTs but not after the last.
                Sql += IIf(T > i, String.Format("set @sql = @sql + '{0} {1} {0}' ", vbCrLf, uni), "")
                i += 1
            Next

            ' The temp table is dropped as the last statement of the same dynamic batch that
            ' created it.
            Sql += " set @sql = @sql + ' Drop Table #FE_Operation' "
            Sql += " exec(@sql)"

            Try
                ' The SELECT INTO and INSERT statements return no rows, so the result read here is
                ' the union of the per-book SELECTs.
                Result = Me.ExecuteDatatable(Sql, Nothing, Nothing)
            Catch ex As Exception
                Throw
            End Try

            Return Result
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

End Class
