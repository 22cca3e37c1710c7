' Reads invoice header records ("comprobantes") from per-book header tables, resolving each table
' name through CLS_MAESTRA or dbmaestra from book entries in dbCONF_BLOQ. FindBy turns the fields
' of a probe object into a filter and queries a single monthly book chosen from its invoice date.
' The GetComprobanteRecibido overloads search every active "eFact_Received" book with one UNION
' ALL query and keep the first row. The pending-send methods union the not-yet-sent rows of every
' active book whose name starts with m_BookNamePrefix, and narrow them by the series and branch
' assignments of the login in [GLOBAL].gUsuario when those assignment tables are in use. Most
' methods catch failures and rethrow them with the method name in the message.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

#Region "Methods"

    ''' <summary>
    ''' Returns Nothing when the argument is Nothing, and an empty list when the book table has no
    ''' matching rows. A property is used as a filter only when it differs from the same property on
    ''' a freshly constructed CLS_ComprobanteInfo. String properties are compared
    ''' case-insensitively, so a value that differs from the default only in letter case adds no
    ''' condition.
    ''' </summary>
    Public Function FindBy(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As List(Of CLS_ComprobanteInfo)
        Dim result As List(Of CLS_ComprobanteInfo) = Nothing
        Try
            If ComprobanteInfo Is Nothing = False Then

                ' k is the default baseline. A property left at its default adds nothing to the
                ' filter, so the default value itself can never be searched for.
                Dim k As New CLS_ComprobanteInfo
                Dim condition As New Text.StringBuilder
                ' The query always starts with this clause, so each later condition can simply
                ' begin with " and ".
                condition.Append("(num_doc > 0)")

                With ComprobanteInfo
                    ' For example, Email "x@y" appends " and Email = 'x@y'" after
                    ' FUNCIONES.sqlEscape. Numeric properties such as FolioNumber are inserted
                    ' without quotes.
                    If String.Compare(ComprobanteInfo.Email, k.Email, True) <> 0 Then condition.Append(String.Format(" and {0} = '{1}'", "Email", FUNCIONES.sqlEscape(.Email)))
                    If ComprobanteInfo.FolioNumber <> k.FolioNumber Then condition.Append(String.Format(" and {0} = {1}", "FolioNumber", .FolioNumber))
                    If String.Compare(ComprobanteInfo.FolioSeries, k.FolioSeries, True) <> 0 Then condition.Append(String.Format(" and {0} = '{1}'", "FolioSeries", FUNCIONES.sqlEscape(.FolioSeries)))
                    If ComprobanteInfo.OperationBookId <> k.OperationBookId Then condition.Append(String.Format(" and {0} = {1}", "OperationBookId", .OperationBookId))
                    If ComprobanteInfo.OperationId <> k.OperationId Then condition.Append(String.Format(" and {0} = {1}", "OperationId", .OperationId))
                    If ComprobanteInfo.OperationType <> k.OperationType Then condition.Append(String.Format(" and {0} = {1}", "OperationType", .OperationType))
                    If String.Compare(ComprobanteInfo.ReceptorName, k.ReceptorName, True) <> 0 Then condition.Append(String.Format(" and {0} = '{1}'", "ReceptorName", FUNCIONES.sqlEscape(.ReceptorName)))
                    If String.Compare(ComprobanteInfo.ReceptorRfc, k.ReceptorRfc, True) <> 0 Then condition.Append(String.Format(" and {0} = '{1}'", "ReceptorRFC", FUNCIONES.sqlEscape(.ReceptorRfc)))
                    If ComprobanteInfo.SerieId <> k.SerieId Then condition.Append(String.Format(" and {0} = {1}", "SerieId", .SerieId))
                    If String.Compare(ComprobanteInfo.UUID, k.UUID, True) <> 0 Then condition.Append(String.Format(" and {0} = '{1}'", "UUID", FUNCIONES.sqlEscape(.UUID)))
                    If String.Compare(ComprobanteInfo.EmisorClave, k.EmisorClave, True) <> 0 Then condition.Append(String.Format(" and {0} = '{1}'", "EmisorClave", FUNCIONES.sqlEscape(.EmisorClave)))
                    If String.Compare(ComprobanteInfo.EmisorRFC, k.EmisorRFC, True) <> 0 Then condition.Append(String.Format(" and {0} = '{1}'", "EmisorRFC", FUNCIONES.sqlEscape(.EmisorRFC))) 'obsoleta
                    If String.Compare(ComprobanteInfo.EmisorName, k.EmisorName, True) <> 0 Then condition.Append(String.Format(" and {0} = '{1}'", "EmisorName", FUNCIONES.sqlEscape(.EmisorName))) 'obsoleta
                    If String.Compare(ComprobanteInfo.Moneda, k.Moneda, True) <> 0 Then condition.Append(String.Format(" and {0} = '{1}'", "Moneda", FUNCIONES.sqlEscape(.Moneda)))
                    If String.Compare(ComprobanteInfo.Departamento, k.Departamento, True) <> 0 Then condition.Append(String.Format(" and {0} = '{1}'", "Departamento", FUNCIONES.sqlEscape(.Departamento)))

                    If String.Compare(ComprobanteInfo.PeriodicidadSAT, k.PeriodicidadSAT, True) <> 0 Then condition.Append(String.Format(" and {0} = '{1}'", "PeriodicidadSAT", FUNCIONES.sqlEscape(.PeriodicidadSAT)))
                    If String.Compare(ComprobanteInfo.Meses, k.Meses, True) <> 0 Then condition.Append(String.Format(" and {0} = '{1}'", "Meses", FUNCIONES.sqlEscape(.Meses)))
                    If ComprobanteInfo.Anio <> k.Anio Then condition.Append(String.Format(" and {0} = {1}", "Anio", .Anio))
                    If String.Compare(ComprobanteInfo.Exportacion, k.Exportacion, True) <> 0 Then condition.Append(String.Format(" and {0} = '{1}'", "Exportacion", FUNCIONES.sqlEscape(.Exportacion)))
                    If String.Compare(ComprobanteInfo.FacAtrAdquirente, k.FacAtrAdquirente, True) <> 0 Then condition.Append(String.Format(" and {0} = '{1}'", "FacAtrAdquirente", FUNCIONES.sqlEscape(.FacAtrAdquirente)))
                    If String.Compare(ComprobanteInfo.MotivoSAT, k.MotivoSAT, True) <> 0 Then condition.Append(String.Format(" and {0} = '{1}'", "MotivoSAT", FUNCIONES.sqlEscape(.MotivoSAT)))
                    If String.Compare(ComprobanteInfo.FolioSustitucion, k.FolioSustitucion, True) <> 0 Then condition.Append(String.Format(" and {0} = '{1}'", "FolioSustitucion", FUNCIONES.sqlEscape(.FolioSustitucion)))

                End With

                ' The book is picked by invoice month. A four-digit year passes through "0#"
                ' unchanged, and month 3 becomes "03", so the name is m_BookNamePrefix followed by
                ' the year and "03".
                Dim Year = Format(ComprobanteInfo.InvoiceDate.Year, "0#")
                Dim Month As String = IIf(ComprobanteInfo.InvoiceDate.Month < 10, String.Format("0{0}", ComprobanteInfo.InvoiceDate.Month), ComprobanteInfo.InvoiceDate.Month.ToString)
                Dim BookName = String.Format("{0}{1}{2}", m_BookNamePrefix, Year, Month)
                ' A book name that has no header table gives an empty result here, which leads to
                ' the exception below.
                Dim TableName = (New CLS_MAESTRA With {
                    .ConnectionString = Me.ConnectionString
                }).GetHeaderTableName(BookName)

                If String.IsNullOrEmpty(TableName) = False Then
                    Dim sql = String.Format("select * from {0} where {1}", TableName, condition.ToString)
                    ' The header table is queried once, and each row is mapped by GetComprobante.
                    Dim dt As DataTable = Me.ExecuteDatatable(sql, Nothing, Nothing)
                    Dim CfdRows As New List(Of CLS_ComprobanteInfo)
                    If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each Row As DataRow In dt.Rows
                            CfdRows.Add(GetComprobante(Row))
                        Next
                    End If
                    result = CfdRows

                Else
                    ' The catch block below wraps this message, so callers see
                    ' "CLS_ComprobanteDAO.FindBy: " followed by this text.
                    Throw New Exception(String.Format("No pude encontrar la tabla de encabezado del book {0}", BookName))

                End If

            End If

        Catch ex As Exception
            ' The console gets the message, and the caller gets a new plain Exception that carries
            ' only the message text, not the original exception object.
            Dim errex As String = String.Format("CLS_ComprobanteDAO.FindBy: {0}", ex.Message)
            Console.WriteLine(errex)
            Throw New Exception(errex)

        End Try
        Return result

    End Function

    ''' <summary>
    ''' Resolves the header table from ComprobanteBookId. It then looks up by UUID when one is set,
    ''' and otherwise by Id matched against num_doc. Both branches also require SerieID to be
    ''' non-null and non-zero, and the raw DataTable is returned unmapped.
    ''' </summary>
    Public Function GetComprobanteAsTable(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As DataTable
        Try
            Dim factory As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim sql As String
            Dim TablaBook As String = factory.GetHeaderTableName(ComprobanteInfo.ComprobanteBookId)
            Dim resultado As DataTable
            ' In VB a Nothing string equals "", so a UUID of Nothing also falls through to the Id
            ' lookup.
            If ComprobanteInfo.UUID <> "" Then
                ' Single quotes in the UUID are doubled so the value stays inside the SQL string
                ' literal.
                sql = String.Format("select * from {0} where (num_doc>0)and(uuid='{1}') and isnull(SerieID,0)<>0;", TablaBook, Replace(ComprobanteInfo.UUID, "'", "''"))
                resultado = Me.ExecuteDatatable(sql, Nothing, Nothing)
            Else
                sql = String.Format("select * from {0} where (num_doc>0)and(num_doc={1}) and isnull(SerieID,0)<>0;", TablaBook, ComprobanteInfo.Id)
                resultado = Me.ExecuteDatatable(sql, Nothing, Nothing)
            End If
            Return resultado
        Catch ex As Exception
            Throw ex
        End Try
    End Function


#End Region

#Region "Recibido"

    ''' <summary>
    ''' Finds the first record whose FolioNumber, compared as text, matches the argument across all
    ''' active received books, scanned from highest cve_bloq down. Returns Nothing when there are no
    ''' such books or no match.
    ''' </summary>
    Public Function GetComprobanteRecibido(ByVal FolioNumber As String) As CLS_ComprobanteInfo
        Dim result As CLS_ComprobanteInfo = Nothing
        Try
            ' Only Nothing is rejected. An empty string passes this check and is searched for like
            ' any other value.
            If FolioNumber Is Nothing Then Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")

            'buscamos los libros que tiene asignado
            Dim libros As DataTable
            ' Because of the left outer join, a book with no dbmaestra entry comes back with a
            ' null tab_enc, which the check below skips.
            libros = SqlHelper.ExecuteDatatable("select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq like 'eFact_Received%' and b.estatus = 'A' order by b.cve_bloq desc", Me.ConnectionString)
            'buscamos el comprobante segun el id y recorremos los libros para buscarlo
            Dim sql As New System.Text.StringBuilder
            If Not libros Is Nothing Then
                If libros.Rows.Count > 0 Then
                    For Each libro As DataRow In libros.Rows
                        If Not String.IsNullOrEmpty(libro("tab_enc").ToString) Then
                            ' "union all " goes before every branch except the first, and the
                            ' builder already having text marks that a branch came earlier.
                            If Not String.IsNullOrEmpty(sql.ToString.Trim) Then
                                sql.AppendLine("union all ")
                            End If
                            ' Every branch uses the same field list, so the union's columns line
                            ' up. isnull(FolioNumber,0) means a null folio matches the text '0',
                            ' and the nvarchar conversion lets a numeric 123 match "123".
                            sql.AppendLine(String.Format("select {0} from {1} where convert(nvarchar(50),isnull({2},0)) = '{3}' and num_doc > 0", Me.GetComprobanteFieldList(False), libro("tab_enc").ToString.Trim, "FolioNumber", Replace(FolioNumber, "'", "''")))
                        End If
                    Next
                End If
            End If

            If Not String.IsNullOrEmpty(sql.ToString.Trim) Then
                Dim fila As DataTable
                ' All books are searched in a single round trip.
                fila = SqlHelper.ExecuteDatatable(sql.ToString, Me.ConnectionString, 600)
                If Not fila Is Nothing Then
                    If fila.Rows.Count > 0 Then
                        ' Only the first returned row is mapped, and any further matches are
                        ' ignored.
                        result = Me.GetComprobante(fila.Rows(0))
                    End If
                End If
            End If

        Catch ex As Exception
            ' Both overloads use this same message prefix.
            Dim errex As String = String.Format("CLS_ComprobanteDAO.GetComprobante: {0}", ex.Message)
            Console.WriteLine(errex)
            Throw New Exception(errex)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Same search as the folio overload, but by num_doc, and a non-positive id is rejected up
    ''' front.
    ''' </summary>
    Public Function GetComprobanteRecibido(ByVal ComprobanteId As Integer) As CLS_ComprobanteInfo
        Dim result As CLS_ComprobanteInfo = Nothing
        Try
            If ComprobanteId <= 0 Then Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función")

            'buscamos los libros que tiene asignado
            Dim libros As DataTable
            libros = SqlHelper.ExecuteDatatable("select b.des_bloq, m.tab_enc from dbconf_bloq b left outer join dbmaestra m on (b.cve_bloq = m.cve_bloq) where b.des_bloq like 'eFact_Received%' and b.estatus = 'A' order by b.cve_bloq desc", Me.ConnectionString)
            'buscamos el comprobante segun el id y recorremos los libros para buscarlo
            Dim sql As New System.Text.StringBuilder
            If Not libros Is Nothing Then
                If libros.Rows.Count > 0 Then
                    For Each libro As DataRow In libros.Rows
                        If Not String.IsNullOrEmpty(libro("tab_enc").ToString) Then
                            If Not String.IsNullOrEmpty(sql.ToString.Trim) Then
                                sql.AppendLine("union all ")
                            End If
                            ' For example, id 42 produces "convert(nvarchar(50),isnull(num_doc,0))
                            ' = '42'". This overload passes True to GetComprobanteFieldList.
                            sql.AppendLine(String.Format("select {0} from {1} where convert(nvarchar(50),isnull({2},0)) = '{3}' and num_doc > 0", Me.GetComprobanteFieldList(True), libro("tab_enc").ToString.Trim, "num_doc", ComprobanteId))
                        End If
                    Next
                End If
            End If

            If Not String.IsNullOrEmpty(sql.ToString.Trim) Then
                Dim fila As DataTable
                fila = SqlHelper.ExecuteDatatable(sql.ToString, Me.ConnectionString, 600)
                If Not fila Is Nothing Then
                    If fila.Rows.Count > 0 Then
                        result = Me.GetComprobante(fila.Rows(0))
                    End If
                End If
            End If

        Catch ex As Exception
            Dim errex As String = String.Format("CLS_ComprobanteDAO.GetComprobante: {0}", ex.Message)
            Console.WriteLine(errex)
            Throw New Exception(errex)
        End Try
        Return result
    End Function

#End Region

#Region "Envio MasivoF"

    ''' <summary>
    ''' Returns the rows not yet sent (isSent null or not 1) from every active book with the
    ''' configured prefix. Each book contributes one SELECT joined by UNION, and the whole text runs
    ''' as one query.
    ''' </summary>
    Public Function GetComprobantesPendientesEnvioTable() As DataTable
        Try
            Dim sql As String
            Dim factory As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim DepartamentoUsr As Boolean = False
            Dim UserDepartamentoTbl As String = factory.GetHeaderTableName("eFact_UserSucursal")
            ' The branch filter is switched on only when the eFact_UserSucursal table exists and
            ' holds at least one assignment for anyone ("0=0" fetches all). From then on, a login
            ' with no branch of its own gets no rows.
            If Not String.IsNullOrEmpty(UserDepartamentoTbl) AndAlso (New CLS_UserSucursalBAL).GetUserSucursal("0=0").Count > 0 Then DepartamentoUsr = True

            Dim SerieUsr As Boolean = False
            Dim UserSerieTbl As String = factory.GetHeaderTableName("eFact_UserSerie")
            ' Same rule for series: any assignment row at all switches the series filter on for
            ' every user.
            If Not String.IsNullOrEmpty(UserSerieTbl) AndAlso (New CLS_UserSerieBAL).GetUserSerie("0=0").Count > 0 Then SerieUsr = True

            sql = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ where (des_bloq like '{0}%') and estatus = 'A'", m_BookNamePrefix)

            Dim dts = Me.ExecuteDatatable(sql, Nothing, Nothing)

            sql = ""
            Dim Union As String = "UNION"
            ' maxRows and index let UNION go between branches but not after the last one; with
            ' three books, it follows the first and second only. UNION also removes duplicate
            ' rows.
            Dim maxRows As Integer = dts.Rows.Count
            Dim index As Integer = 1
            Dim BookCveBloq As Integer
            Dim TablaBook As String
            For Each Row As DataRow In dts.Rows
                BookCveBloq = Row("cve_bloq")
                ' Each book key is resolved to its own header table for this branch.
                TablaBook = factory.GetHeaderTableName(BookCveBloq)

                If SerieUsr = True Then
                    If DepartamentoUsr = True Then
                        ' Both filters apply: the series must be assigned to the login, and
                        ' EmisorName must be one of the login's assigned branches.
                        sql &= String.Format("select CVE_BLOQ,NUM_DOC,FHA_ALTA,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, UUID,InvoiceDate, FechaTimbrado,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,Total,isSent, NoControl,CVE_BLOQ as BookId,Moneda,Paridad from {0} where (num_doc>0)and(isSent<>1 or isSent is null) and FolioSeries in (select us.serie from {1} us where us.asignadoausuario='{2}') and EmisorName in (select Sucursal from {3} where AsignadoAUsuario='{2}')", TablaBook, UserSerieTbl, Replace([GLOBAL].gUsuario.Login, "'", "''"), UserDepartamentoTbl)
                    Else
                        sql &= String.Format("select CVE_BLOQ,NUM_DOC,FHA_ALTA,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, UUID,InvoiceDate, FechaTimbrado,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,Total,isSent, NoControl,CVE_BLOQ as BookId,Moneda,Paridad from {0} where (num_doc>0)and(isSent<>1 or isSent is null) and FolioSeries in (select us.serie from {1} us where us.asignadoausuario='{2}')", TablaBook, UserSerieTbl, Replace([GLOBAL].gUsuario.Login, "'", "''"))
                    End If
                Else
                    If DepartamentoUsr = True Then
                        sql &= String.Format("select CVE_BLOQ,NUM_DOC,FHA_ALTA,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, UUID,InvoiceDate, FechaTimbrado,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,Total,isSent, NoControl,CVE_BLOQ as BookId,Moneda,Paridad from {0} where (num_doc>0)and(isSent<>1 or isSent is null) and EmisorName in (select Sucursal from {1} where AsignadoAUsuario='{2}')", TablaBook, UserDepartamentoTbl, Replace([GLOBAL].gUsuario.Login, "'", "''"))
                    Else
                        sql &= String.Format("select CVE_BLOQ,NUM_DOC,FHA_ALTA,USUARIO,ULTIMOUSR,Email,FolioSeries,FolioNumber, UUID,InvoiceDate, FechaTimbrado,ReceptorRFC,ReceptorName,SubTotal,Descuento,IVA,Total,isSent, NoControl,CVE_BLOQ as BookId,Moneda,Paridad from {0} where (num_doc>0)and(isSent<>1 or isSent is null)", TablaBook)
                    End If
                End If

                sql &= IIf(maxRows > index, vbCrLf & " " & Union & " " & vbCrLf, "")

                index += 1
            Next

            ' The pending rows of all books are read in one call.
            Return Me.ExecuteDatatable(sql, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Function GetComprobantesPendientesEnvioTableSS() As DataTable
        Dim result As DataTable = Nothing
        Try
            Dim sql As String
            Dim factory As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim DepartamentoUsr As Boolean = False
            Dim UserDepartamentoTbl As String = factory.GetHeaderTableName("eFact_UserSucursal")
            If Not String.IsNullOrEmpty(UserDepartamentoTbl) AndAlso (New CLS_UserSucursalBAL).GetUserSucursal("0=0").Count > 0 Then DepartamentoUsr = True

            Dim SerieUsr As Boolean = False
            Dim UserSerieTbl As String = factory.GetHeaderTableName("eFact_UserSerie")
            If Not String.IsNullOrEmpty(UserSerieTbl) AndAlso (New CLS_UserSerieBAL).GetUserSerie("0=0").Count > 0 Then SerieUsr = True

            sql = String.Format("select cve_bloq,des_bloq from dbCONF_BLOQ where (des_bloq like '{0}%') and estatus = 'A'", m_BookNamePrefix)

            Dim dts = Me.ExecuteDatatable(sql, Nothing, Nothing)

            sql = ""
            Dim Union As String = "UNION"
            Dim maxRows As Integer = dts.Rows.Count
            Dim index As Integer = 1
            Dim BookCveBloq As Integer
            Dim TablaBook As String

            'NOMINAS
            Dim BookNominas = (New CoreFoundation.eBook.BusinessLayer.CLS_Book).GetBook("eFact_SPAG09")
            Dim sqlOperationTypeNominas As String = String.Empty
            Dim cTipoComprobante As New CLS_TipoComprobanteInfo With {.Descripcion = "RECIBOS DE NOMINA"}
            Dim cTipoComprobanteCol = (New DataLayer.CLS_TipoComprobanteDAO).FindBy(cTipoComprobante)
            If Not cTipoComprobanteCol Is Nothing AndAlso cTipoComprobanteCol.Count > 0 Then
                Dim strComprobantes = String.Empty
                For Each Item In cTipoComprobanteCol
                    If String.IsNullOrEmpty(strComprobantes) Then
                        strComprobantes = Item.Id.ToString
                    Else
                        strComprobantes &= "," & Item.Id.ToString
                    End If
                Next
                ' For example, type ids 4 and 7 give " AND tbl.OperationType not in ( 4,7 )".
                sqlOperationTypeNominas = String.Format(" AND tbl.OperationType not in ( {0} )", strComprobantes)
            End If
            Dim sqlExclusionBookId As String = String.Empty
            If Not BookNominas Is Nothing Then
                ' The type exclusion is embedded in this string, so when the payroll book is not
                ' found, neither exclusion is applied.
                sqlExclusionBookId = String.Format(" AND tbl.OperationBookId <> {0} {1}", BookNominas.Id, sqlOperationTypeNominas)
            End If

            '--operations By BookId
            Dim key As String = ""
            For Each Row As DataRow In dts.Rows
                BookCveBloq = Row("cve_bloq")
                TablaBook = factory.GetHeaderTableName(BookCveBloq)
                If key = "" Then
                    ' key becomes a union of the distinct positive OperationBookId values from
                    ' every book. The cursor below iterates it, and UNION keeps a book id that
                    ' appears in several tables from being visited twice.
                    key = String.Format(" select OperationBookId from {0} where operationbookid is not null AND operationbookid > 0 group by OperationBookId ", TablaBook)
                Else
                    key = String.Format(" {0} union select OperationBookId from {1} where operationbookid is not null AND operationbookid > 0 group by OperationBookId ", key, TablaBook)
                End If
            Next

            ' The temp table is created in the outer batch because a table created there stays
            ' visible inside the later exec(@sql), which runs in the same session.
            sql = "CREATE TABLE #FE_Operation(
                    OperationBookId numeric null,
                    OperationId numeric null,
                    ExpedidoEn varchar(2000) null
                    )"

            sql &= "declare @OperationBookId int " 'variable a utilizar
            sql &= " declare @sql as nvarchar(max) " 'Script a ejecutar
            sql &= " Set @sql = '' "
            sql &= " declare @campos as varchar(max) " ' campos extras a obtener
            sql &= " declare @tabla as nvarchar(50) " ' variable que contiene el nombre de las tablas que se consultaran
            sql &= " set @campos = ' ExpedidoEn ' " ' campos extras a necesitar
            sql &= " declare #Cursor cursor local "
            sql &= " for "
            sql &= key
            sql &= " open #Cursor "
            sql &= " fetch #Cursor "
            sql &= " into @OperationBookId "
            sql &= " while @@fetch_status=0 "
            sql &= " begin "
            ' Each referenced operation book is turned into its header table name through
            ' dbMAESTRA.
            sql &= " " & vbTab & "select @tabla = tab_enc from  dbMAESTRA where cve_bloq = @OperationBookId "
            ' The first operation book starts @sql, and each later one appends its INSERT.
            sql &= " " & vbTab & "if @sql = '' "
            sql &= "     begin "
            If DepartamentoUsr = True Then
                ' The login's quotes are replaced by four quotes because the value sits in a
                ' literal nested inside another literal. One quote in the login becomes four in
                ' the batch, two inside @sql, and one in the value finally compared.
                sql &= " " & vbTab & vbTab & "set @sql = ' insert into #FE_Operation SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + '  from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) " & String.Format(" and ExpedidoEn in (select sucursal from {0} where AsignadoAUsuario=''{1}'') ", UserDepartamentoTbl, Replace([GLOBAL].gUsuario.Login, "'", "''''")) & "'"
            Else
                sql &= " " & vbTab & vbTab & "set @sql = ' insert into #FE_Operation  SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + '  from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) '"
            End If
            sql &= "     End"
            sql &= "   Else begin "
            If DepartamentoUsr = True Then
                sql &= "     set @sql =  @sql + ' insert into #FE_Operation SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ' from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) " & String.Format(" and ExpedidoEn in (select sucursal from {0} where AsignadoAUsuario=''{1}'') ", UserDepartamentoTbl, Replace([GLOBAL].gUsuario.Login, "'", "''''")) & "'"
            Else
                sql &= "     set @sql =  @sql + ' insert into #FE_Operation SELECT CVE_BLOQ AS OperationBookId, NUM_DOC AS OperationId, ' + @campos + ' from ' + @tabla  + ' WHERE (NUM_DOC > 0) AND (IsGenerated = 1) '"
            End If
            sql &= " End"
            sql &= " fetch #Cursor "
            sql &= " into @OperationBookId "
            sql &= " End"
            sql &= " close #Cursor "
            sql &= " deallocate #Cursor "

            ' The per-book SELECTs are appended to @sql after the INSERTs, so exec fills
            ' #FE_Operation before the union reads it.
            For Each Row As DataRow In dts.Rows
                BookCveBloq = Row("cve_bloq")
                TablaBook = factory.GetHeaderTableName(BookCveBloq)


                ' The left join keeps pending rows that have no generated operation, and their
                ' FE_Operation columns come back null.
                Dim join As String = " LEFT OUTER JOIN #FE_Operation FE_Operation ON tbl.OperationBookId = FE_Operation.OperationBookId AND tbl.OperationId = FE_Operation.OperationId "

                If SerieUsr = True Then
                    ' With series filtering only IsSent null or 0 passes, while the other branch
                    ' also admits any IsSent other than 1. The branch filter is not applied to
                    ' these rows; it restricts only which operations enter #FE_Operation through
                    ' ExpedidoEn.
                    sql &= String.Format("set @sql = @sql + ' select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,CONVERT(nvarchar(50),tbl.FolioNumber) AS FolioNumber, tbl.UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad, tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.* from {0} tbl {1} where (tbl.num_doc>0) and isnull(tbl.IsSent,0)=0 and tbl.FolioSeries in (select us.serie from {2} us where us.asignadoausuario=''{3}'') {4} ' ", TablaBook, join, UserSerieTbl, Replace([GLOBAL].gUsuario.Login, "'", "''''"), sqlExclusionBookId)
                Else
                    sql &= String.Format("set @sql = @sql + ' select tbl.CVE_BLOQ,tbl.NUM_DOC,tbl.USUARIO,tbl.ULTIMOUSR,tbl.Email,tbl.FolioSeries,CONVERT(nvarchar(50),tbl.FolioNumber) AS FolioNumber, tbl.UUID,tbl.InvoiceDate, tbl.FechaTimbrado,tbl.ReceptorRFC,tbl.ReceptorName,tbl.SubTotal,tbl.Descuento,tbl.IVA,tbl.Total,tbl.isSent, tbl.NoControl,tbl.NoDeOrden,tbl.NoRemision,tbl.isCancelled,tbl.CancelledOn,tbl.isCancelledSAT,tbl.CancelledOnSAT,tbl.IsProgramado,tbl.isPaid,tbl.PaidOn, tbl.CVE_BLOQ as BookId, tbl.OperationBookId, tbl.OperationId, tbl.Moneda, tbl.Paridad, tbl.Departamento,tbl.IsInZalrevik,tbl.IsCancelledInZalrevik,FE_Operation.* from {0} tbl {1} where (tbl.num_doc>0) and (isnull(tbl.IsSent,0)=0 or tbl.IsSent<>1) {2} ' ", TablaBook, join, sqlExclusionBookId)
                End If

                ' index was not advanced by the cursor loop, so it still starts at 1 here, and
                ' UNION is placed between branches only.
                sql &= IIf(maxRows > index, String.Format("set @sql = @sql + '{0} {1} {0}' ", vbCrLf, Union), "")

                index += 1
            Next

            ' The drop is part of @sql, so it runs inside exec after the union's result set is
            ' produced.
            sql &= " set @sql = @sql + ' Drop Table #FE_Operation' "
            sql &= " exec(@sql)"

            Try
                ' The result set of the union SELECT inside exec(@sql) is the table returned here.
                ' The inner catch rethrows with Throw, which keeps the stack trace.
                result = Me.ExecuteDatatable(sql, Nothing, Nothing)
                Return result

            Catch ex As Exception
                Throw
            End Try

            Return result
        Catch ex As Exception
            Throw ex
        End Try

    End Function

#End Region

End Class
