' Handles data access for two partial classes. The first class resets a flagged record in
' FacturaEncabezado with new payment values and loads complement objects onto a generic operation.
' The second class reads, lists, links and deletes Carta Porte data for an operation identified by
' a book id and an operation id. Most SQL is built as text, with single quotes doubled before
' values are embedded, and run through SqlHelper or CLS_BaseDataObject; the Carta Porte data set
' and the id update go through stored procedures instead. The Carta Porte class takes its
' ConnectionString from the global configuration at construction, and most helper objects it
' creates are handed that same string. Most methods wrap failures in a new Exception whose message
' starts with the method name.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK

Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace DataLayer

    Partial Public Class CLS_GenericSQLInterfaseDAO

        ''' <summary>
        ''' Switches one record from FacturakProcesado=1 and esEditable=1 to 0 and 0, and overwrites
        ''' its payment form, conditions, method, account number and receiver email from
        ''' SQLOperation. The row is chosen by NoDeControl and Serie. The affected row count from
        ''' SqlHelper is returned, so 0 means no row matched with both flags at 1, for example a
        ''' record already reset by an earlier call.
        ''' </summary>
        Public Function UpdateEditableInvoiceToProcess(ByVal SQLOperation As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_InterfaseGenericOperationInfo) As Integer
            Try
                Dim result As Integer
                Dim sql As New Text.StringBuilder
                sql.AppendLine("UPDATE FacturaEncabezado") '[FacturaEncabezado]
                sql.AppendLine("SET FacturakProcesado = 0")
                sql.AppendLine("    ,EsEditable = 0")
                ' Each value sits between single quotes, so Replace doubles any quote inside it; a
                ' value such as O'Neil becomes O''Neil and the statement still parses.
                sql.AppendLine(String.Format("    ,{0}='{1}'", "FormaDePago", Replace(SQLOperation.FormaPago, "'", "''")))
                sql.AppendLine(String.Format("    ,{0}='{1}'", "CondicionesDePago", Replace(SQLOperation.CondicionesPago, "'", "''")))
                sql.AppendLine(String.Format("    ,{0}='{1}'", "MetodoDePago", Replace(SQLOperation.MetodoPago, "'", "''")))
                sql.AppendLine(String.Format("    ,{0}='{1}'", "NumCtaPago", Replace(SQLOperation.NumCtaPago.ToString, "'", "''")))
                sql.AppendLine(String.Format("    ,{0}='{1}'", "ReceptorEmail", Replace(SQLOperation.Receptor.Email, "'", "''")))
                ' Append is used here rather than AppendLine, so the trailing space after the
                ' Serie value is what separates it from the AND clause appended next on the same
                ' line.
                sql.Append(String.Format("WHERE NoDeControl = '{0}' AND Serie = '{1}' ", Replace(SQLOperation.NumeroControl, "'", "''"), Replace(SQLOperation.FolioSerie, "'", "''")))
                ' The format string has no placeholder, so the empty argument is ignored and the
                ' text is appended unchanged.
                sql.Append(String.Format("AND FacturakProcesado = 1 AND esEditable = 1", ""))

                Dim Command As String = sql.ToString
                result = SqlHelper.ExecuteNonQuery(sql.ToString, Me.ConnectionString)
                Return result

            Catch ex As Exception
                ' Logs to the console, then rethrows a new Exception that carries only the
                ' prefixed message, so callers see the method name but not the original exception
                ' type.
                Dim msg As String = String.Format("UpdateEditableInvoiceToProcess: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Attaches the VehiculoUsado and CCE complements found for SQLOperation.Id to
        ''' SQLOperation.Complemento, creating that container first when it is Nothing, so the
        ''' caller's object is changed in place. Any exception is rethrown, so a normal return is
        ''' always 1, whether SQLOperation was Nothing and nothing was loaded or both lookups ran.
        ''' </summary>
        Private Function GetGenericSQLOperationComplementos(ByVal SQLOperation As LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_InterfaseGenericOperationInfo) As Integer
            Try
                GetGenericSQLOperationComplementos = 0

                If (SQLOperation IsNot Nothing) Then
                    ' Both complement DAOs receive this class's ConnectionString, so the lookups
                    ' read the same database as the header update above.
                    Dim VehiculosUsadosDAO As New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos.CLS_VehiculosUsadosDAO With {.ConnectionString = Me.ConnectionString}
                    Dim CCEDAO As New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos.CLS_ComercioExteriorDAO With {.ConnectionString = Me.ConnectionString}

                    'Complemento Vehicula Usado
                    If (SQLOperation.Complemento Is Nothing) Then SQLOperation.Complemento = New LORVAVEX.MINETRA.Satelites.Facturak.CLS_ComplementoInfo
                    ' Each assignment overwrites any complement already attached to the object
                    ' with whatever the DAO returns for this Id.
                    SQLOperation.Complemento.VehiculoUsado = VehiculosUsadosDAO.GetComplementoByGenericId(SQLOperation.Id)

                    'Complemento de Comercio Exterior (CCE)
                    SQLOperation.Complemento.CCE = CCEDAO.GetComplementoByGenericId(SQLOperation.Id)

                End If

                GetGenericSQLOperationComplementos = 1

            Catch ex As Exception
                Throw ex
            End Try
        End Function

    End Class


    ''' <summary>Data Access Layer para Operacion Carta Porte.</summary>
    Partial Public Class CLS_OperacionCartaPorte_DAL

        ''' <summary>
        ''' The constructor fills this from the global configuration when one is available;
        ''' otherwise it stays Nothing until a caller assigns it. Every method below relies on it,
        ''' except CartaPorteMercanciasAConceptos, which works through the command object passed in.
        ''' </summary>
        Public Property ConnectionString As String

        ''' <summary>Constructor por Default.</summary>
        Sub New()
            ' CONFIG is checked for Nothing before its string is read. An empty
            ' SystemConnectionString is skipped, which leaves the property at Nothing rather than
            ' an empty string.
            If (LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing) AndAlso (Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)) Then Me.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
        End Sub

        ''' <summary>Obtine el DataSet de Carta Porte de una Operacion dada o especificada.</summary>
        ''' <param name="operacion_book_id">Entero que especifica el Id del Libro de la factura.</param>
        ''' <param name="operacion_id">Entero que especifica el Id de la factura.</param>
        Public Function GetOperacionCartaPorteDataSet(ByVal operacion_book_id As Integer, ByVal operacion_id As Integer) As DataSet
            Try

                ' The stored procedure must return at least 21 result sets in a fixed order,
                ' because they are renamed by position below. An index past the last table throws,
                ' and the catch turns that into a prefixed exception.
                Dim Result As New DataSet("ComprobanteCartaPorte")
                Dim SQLConnection As SqlClient.SqlConnection
                Dim SQLCommand As SqlClient.SqlCommand

                SQLConnection = New SqlClient.SqlConnection(Me.ConnectionString)

                Using SQLConnection
                    SQLCommand = New SqlClient.SqlCommand("usp_GetOperacionCartaPorte", SQLConnection)

                    Using SQLCommand

                        SQLCommand.CommandType = CommandType.StoredProcedure
                        SQLCommand.Parameters.AddWithValue("@OperacionBookId", operacion_book_id)
                        SQLCommand.Parameters.AddWithValue("@OperacionId", operacion_id)

                        Using SQLDA As New SqlClient.SqlDataAdapter(SQLCommand)
                            ' Fill opens and closes the connection itself and adds one DataTable
                            ' per result set, named Table, Table1 and so on. That naming is why
                            ' the tables are renamed by index afterwards.
                            SQLDA.Fill(Result)
                        End Using

                    End Using
                End Using

                ' Maps result-set positions to section names. The relations below look tables up
                ' by these names, so a change in the procedure's output order breaks both the
                ' names and the relations.
                Result.Tables(0).TableName = "CartaPorte"
                Result.Tables(1).TableName = "Ubicaciones"
                Result.Tables(2).TableName = "Mercancias"
                Result.Tables(3).TableName = "CantidadesTransportadas"
                Result.Tables(4).TableName = "Pedimentos"
                Result.Tables(5).TableName = "GuiasIdentificacion"
                Result.Tables(6).TableName = "AutoTransporteFederal"
                Result.Tables(7).TableName = "AutoTransporteFederalRemolques"
                Result.Tables(8).TableName = "TransporteMaritimo"
                Result.Tables(9).TableName = "TransporteMaritimoContenedores"
                Result.Tables(10).TableName = "TransporteAereo"
                Result.Tables(11).TableName = "TransporteFerroviario"
                Result.Tables(12).TableName = "TransporteFerroviarioDerechosDePaso"
                Result.Tables(13).TableName = "TransporteFerroviarioCarros"
                Result.Tables(14).TableName = "TransporteFerroviarioCarrosContenedores"
                Result.Tables(15).TableName = "Operadores"
                Result.Tables(16).TableName = "Propietarios"
                Result.Tables(17).TableName = "PropietariosParteTransporte"
                Result.Tables(18).TableName = "Arrendatarios"
                Result.Tables(19).TableName = "ArrendatariosParteTransporte"
                Result.Tables(20).TableName = "Notificados"

                ' These id columns are rebuilt as Decimal. A DataRelation requires parent and
                ' child columns of the same type, so the relations below that pair these ids with
                ' NUM_DOC only succeed when NUM_DOC is Decimal as well. OperacionId is converted
                ' too, although no relation uses it.
                Dim _Tables_Conversiones As String() = New String() {"CartaPorteId", "OperacionId", "TransporteFerroviarioId", "PedimentosId", "GuiasIdentificacionId"}

                ' A column's type cannot be changed once the table holds data. Each listed column
                ' is therefore copied into a new Decimal column with a _TMP suffix, the original
                ' is removed and the copy is renamed back, and the converted column ends up last
                ' in the table.
                For Each DTable As DataTable In Result.Tables
                    Dim lstColums As New List(Of String)
                    For Each ColumnName As String In _Tables_Conversiones
                        If (DTable.Columns.Contains(ColumnName)) Then
                            DTable.Columns.Add(String.Format("{0}_TMP", ColumnName), GetType(Decimal))
                            lstColums.Add(ColumnName)
                        End If
                    Next

                    If (lstColums.Count > 0) Then
                        For Each DRow As DataRow In DTable.Rows
                            For Each TCName As String In lstColums
                                Dim TMPColumn As String = String.Format("{0}_TMP", TCName)
                                If (DTable.Columns.Contains(TMPColumn)) Then
                                    ' DBNull cells are skipped and keep the new column's DBNull
                                    ' default. Any other value is converted on assignment, so an
                                    ' Int32 value of 12 becomes 12D, and a value that cannot
                                    ' convert to Decimal makes the whole call fail.
                                    If (Not IsDBNull(DRow.Item(TCName))) Then
                                        DRow.Item(TMPColumn) = DRow.Item(TCName)
                                    End If
                                End If
                            Next
                        Next
                        For Each TCName As String In lstColums
                            Dim TMPColumn As String = String.Format("{0}_TMP", TCName)
                            ' The original column is removed before the rename so that the copy
                            ' can take its name without a duplicate-name error.
                            If (DTable.Columns.Contains(TCName)) Then DTable.Columns.Remove(TCName)
                            If (DTable.Columns.Contains(TMPColumn)) Then DTable.Columns(TMPColumn).ColumnName = TCName
                        Next
                    End If
                Next

                ' Every relation is added with createConstraints False, so no unique or
                ' foreign-key constraints are created and child rows without a parent are allowed.
                ' The relations only let callers navigate from parent to child, for example from a
                ' CartaPorte row to its Ubicaciones rows.
                Result.Relations.Add("Ubicaciones", Result.Tables("CartaPorte").Columns("NUM_DOC"), Result.Tables("Ubicaciones").Columns("CartaPorteId"), False)
                Result.Relations.Add("Mercancias", Result.Tables("CartaPorte").Columns("NUM_DOC"), Result.Tables("Mercancias").Columns("CartaPorteId"), False)
                ' Detail tables such as CantidadesTransportadas are linked NUM_DOC to NUM_DOC, so
                ' each child row carries the same NUM_DOC as its parent instead of a separate key
                ' column.
                Result.Relations.Add("CantidadesTransportadas", Result.Tables("Mercancias").Columns("NUM_DOC"), Result.Tables("CantidadesTransportadas").Columns("NUM_DOC"), False)
                ' The direction flips here: the Mercancias row holds PedimentosId and the
                ' Pedimentos row is matched on its own NUM_DOC, so a Pedimentos row becomes the
                ' child of the Mercancias row that points at it. GuiasIdentificacion follows the
                ' same pattern.
                Result.Relations.Add("Pedimentos", Result.Tables("Mercancias").Columns("PedimentosId"), Result.Tables("Pedimentos").Columns("NUM_DOC"), False)
                Result.Relations.Add("GuiasIdentificacion", Result.Tables("Mercancias").Columns("GuiasIdentificacionId"), Result.Tables("GuiasIdentificacion").Columns("NUM_DOC"), False)
                Result.Relations.Add("AutoTransporteFederal", Result.Tables("CartaPorte").Columns("NUM_DOC"), Result.Tables("AutoTransporteFederal").Columns("CartaPorteId"), False)
                Result.Relations.Add("Remolques", Result.Tables("AutoTransporteFederal").Columns("NUM_DOC"), Result.Tables("AutoTransporteFederalRemolques").Columns("NUM_DOC"), False)
                Result.Relations.Add("TransporteMaritimo", Result.Tables("CartaPorte").Columns("NUM_DOC"), Result.Tables("TransporteMaritimo").Columns("CartaPorteId"), False)
                Result.Relations.Add("ConetedoresMaritimos", Result.Tables("TransporteMaritimo").Columns("NUM_DOC"), Result.Tables("TransporteMaritimoContenedores").Columns("NUM_DOC"), False)
                Result.Relations.Add("TransporteAereo", Result.Tables("CartaPorte").Columns("NUM_DOC"), Result.Tables("TransporteAereo").Columns("CartaPorteId"), False)
                Result.Relations.Add("TransporteFerroviario", Result.Tables("CartaPorte").Columns("NUM_DOC"), Result.Tables("TransporteFerroviario").Columns("CartaPorteId"), False)
                Result.Relations.Add("DerechosDePaso", Result.Tables("TransporteFerroviario").Columns("NUM_DOC"), Result.Tables("TransporteFerroviarioDerechosDePaso").Columns("NUM_DOC"), False)
                ' Unlike DerechosDePaso, Carros links through its TransporteFerroviarioId column
                ' rather than through NUM_DOC.
                Result.Relations.Add("Carros", Result.Tables("TransporteFerroviario").Columns("NUM_DOC"), Result.Tables("TransporteFerroviarioCarros").Columns("TransporteFerroviarioId"), False)
                Result.Relations.Add("ContenedoresCarro", Result.Tables("TransporteFerroviarioCarros").Columns("NUM_DOC"), Result.Tables("TransporteFerroviarioCarrosContenedores").Columns("NUM_DOC"), False)
                Result.Relations.Add("Operadores", Result.Tables("CartaPorte").Columns("NUM_DOC"), Result.Tables("Operadores").Columns("CartaPorteId"), False)
                Result.Relations.Add("Propietarios", Result.Tables("CartaPorte").Columns("NUM_DOC"), Result.Tables("Propietarios").Columns("CartaPorteId"), False)
                Result.Relations.Add("PropietariosPartesTransporte", Result.Tables("Propietarios").Columns("NUM_DOC"), Result.Tables("PropietariosParteTransporte").Columns("NUM_DOC"), False)
                Result.Relations.Add("Arrendatarios", Result.Tables("CartaPorte").Columns("NUM_DOC"), Result.Tables("Arrendatarios").Columns("CartaPorteId"), False)
                Result.Relations.Add("ArrendatariosPartesTransporte", Result.Tables("Arrendatarios").Columns("NUM_DOC"), Result.Tables("ArrendatariosParteTransporte").Columns("NUM_DOC"), False)
                Result.Relations.Add("Notificados", Result.Tables("CartaPorte").Columns("NUM_DOC"), Result.Tables("Notificados").Columns("CartaPorteId"), False)

                Return Result

            Catch ex As Exception
                Throw New Exception(String.Format("GetOperacionCartaPorteDataSet: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Deletes every header row of the book named bookname that belongs to the given operation,
        ''' together with the detail rows that share their NUM_DOC, in one batch. Nothing runs
        ''' unless bookname is non-blank and both ids are above zero, and nothing runs when
        ''' CLS_MAESTRA finds no header table for the book; in those cases the method returns
        ''' silently.
        ''' </summary>
        Public Sub ClearDetails(ByVal bookname As String, ByVal operacion_bookid As Integer, ByVal operacion_id As Integer)
            Try
                If (Not String.IsNullOrWhiteSpace(bookname)) AndAlso (operacion_bookid > 0) AndAlso (operacion_id > 0) Then
                    Dim MaestraDao As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                    Dim HeaderTableName As String = MaestraDao.GetHeaderTableName(bookname)
                    Dim DetailTableName As String = MaestraDao.GetDetailTableName(bookname)
                    If (Not String.IsNullOrWhiteSpace(HeaderTableName)) Then
                        Dim SQLBuilder As New System.Text.StringBuilder
                        ' The matching NUM_DOC values are captured in a temporary table first
                        ' because the header rows are deleted before the detail rows; without this
                        ' snapshot the detail delete could no longer tell which NUM_DOC values
                        ' belonged to the operation. The NUM_DOC > 0 condition keeps rows with
                        ' zero or negative NUM_DOC out of both deletes.
                        SQLBuilder.AppendFormat("select NUM_DOC into #tmp from {0} where NUM_DOC > 0 and OperacionBookId = {1} and OperacionId = {2};{3}", HeaderTableName, operacion_bookid, operacion_id, System.Environment.NewLine)
                        SQLBuilder.AppendFormat("delete ENC from {0} as ENC inner join #tmp as TMP on TMP.NUM_DOC = ENC.NUM_DOC;{1}", HeaderTableName, System.Environment.NewLine)
                        SQLBuilder.AppendFormat("delete DET from {0} as DET inner join #tmp as TMP on TMP.NUM_DOC = DET.NUM_DOC;{1}", DetailTableName, System.Environment.NewLine)
                        SQLBuilder.AppendLine("drop table #tmp")

                        ' All four statements run as one batch on one connection. The #tmp table
                        ' needs this, because a local temporary table exists only for the session
                        ' that created it.
                        SqlHelper.ExecuteNonQuery(SQLBuilder.ToString, Me.ConnectionString)
                    End If
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("ClearDetails: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Builds one UNION ALL query over the header tables of the series the current user may
        ''' see, and returns only operations that have a ComplementoCartaPorte row, filtered by
        ''' IsGenerated. Series listed in SkipSeriesId and series whose book appears in the
        ''' payment-series table are left out. If no series remains the result is Nothing rather
        ''' than an empty table, and CamposExtra is added to the select list exactly as given.
        ''' </summary>
        Public Function GetOperacionesTable(ByVal IsGenerated As Boolean, Optional ByVal CamposExtra As String = "", Optional ByVal SkipSeriesId As List(Of Integer) = Nothing) As DataTable
            Dim SQLCommand As String
            Dim CurrentHeaderTable As String

            Try
                ' This CLS_MAESTRA instance is also used inside the series loop to resolve each
                ' book's header table.
                With New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                    Dim UserSucursalTableName As String = .GetHeaderTableName("eFact_UserSucursal")
                    Dim SucursalWhere As String = String.Empty
                    ' Branch restriction applies only when the eFact_UserSucursal book has a
                    ' header table and holds at least one row for any user. In that case rows are
                    ' limited to ExpedidoEn values assigned to the current login; if the table
                    ' exists but is empty, no restriction is added.
                    If Not String.IsNullOrEmpty(UserSucursalTableName) Then
                        With New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_UserSucursalBAL With {.ConnectionString = Me.ConnectionString}
                            Dim UserSucursalInfos As System.Collections.Generic.List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_UserSucursalInfo) = .GetUserSucursal("0=0")
                            If (UserSucursalInfos.Count > 0) Then
                                SucursalWhere = String.Format(" and ExpedidoEn in (select sucursal from {0} where AsignadoAUsuario='{1}' )", UserSucursalTableName, Replace(LORVAVEX.EVRERA.GLOBAL.gUsuario.Login, "'", "''"))
                            End If
                        End With
                    End If
                    ' Series work the same way: when eFact_UserSerie has any row, only series
                    ' assigned to the current login are queried; otherwise every series from
                    ' GetSeriesComprobantes is queried.
                    Dim UseUserSerie As Boolean = False
                    Dim UserSerieTableName As String = .GetHeaderTableName("eFact_UserSerie")
                    If Not String.IsNullOrEmpty(UserSerieTableName) Then

                        With New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_UserSerieBAL With {.ConnectionString = Me.ConnectionString}
                            Dim UserSerieInfos As System.Collections.Generic.List(Of LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.CLS_UserSerieInfo) = .GetUserSerie("0=0")
                            If (UserSerieInfos.Count > 0) Then
                                UseUserSerie = True
                            End If
                        End With

                    End If
                    Dim lstSeries As List(Of LORVAVEX.MINETRA.Satelites.Facturak.CLS_SerieInfo)

                    With New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_SerieDAO With {.ConnectionString = Me.ConnectionString}
                        If UseUserSerie Then
                            lstSeries = .GetSeriesComprobantes($"us.AsignadoAUsuario='{Replace(LORVAVEX.EVRERA.GLOBAL.gUsuario.Login, "'", "''")}'")
                        Else
                            lstSeries = .GetSeriesComprobantes()
                        End If
                    End With
                    Dim pagoSerieDAO As New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.Facturak.CLS_SerieDAL
                    Dim dtSeriesPago As DataTable = pagoSerieDAO.GetSeriesPAG
                    SQLCommand = ""
                    For Each headerSerie As LORVAVEX.MINETRA.Satelites.Facturak.CLS_SerieInfo In lstSeries
                        ' A series whose Id is in SkipSeriesId is dropped before its book is
                        ' checked. Nothing or an empty list drops none.
                        If SkipSeriesId IsNot Nothing AndAlso SkipSeriesId.Count > 0 Then
                            Dim IsSkip As Boolean = False
                            For Each sid As Integer In SkipSeriesId
                                If (headerSerie.Id = sid) Then
                                    IsSkip = True
                                    Exit For
                                End If
                            Next
                            If (IsSkip) Then
                                Continue For
                            End If
                        End If
                        ' One matching row is enough to drop the series: a series with BookId 7 is
                        ' skipped whenever the payment-series table has any row with BookId 7.
                        Dim rowSeriePago() As DataRow = dtSeriesPago.Select($"BookId={headerSerie.BookId}")
                        If rowSeriePago.Length > 0 Then
                            Continue For
                        End If

                        ' The branch reads the book's whole header table; the series enters only
                        ' as the literal Serie value attached to each row.
                        CurrentHeaderTable = .GetHeaderTableName(headerSerie.BookId)

                        ' UNION ALL keeps duplicate rows and requires every branch to have the
                        ' same columns. That holds here because the select list and CamposExtra
                        ' are identical for every branch.
                        If Not String.IsNullOrEmpty(SQLCommand) Then
                            SQLCommand &= String.Format("{0}UNION ALL{0}", vbCrLf)
                        End If

                        ' The placeholders are: {0} the table, {1} IsGenerated as 1 or 0, {2} the
                        ' NULL case plus the closing parenthesis, {3} the quoted series literal,
                        ' {4} the extra columns with their leading comma, and {5} the branch
                        ' filter. With IsGenerated False the filter reads (Serie.IsGenerated=0 or
                        ' serie.IsGenerated is null), so rows never flagged count as not
                        ' generated.
                        Dim _Args() As String = New String() {
                                                              CurrentHeaderTable, 'Tabla
                                                              IIf(IsGenerated, "1", "0"), 'Filtro
                                                              "or serie.IsGenerated is null)",
                                                              "'" & Replace(headerSerie.Serie.Trim, "'", "''") & "' as Serie",
                                                              IIf(CamposExtra = "", "", String.Format(",{0}", CamposExtra)),
                                                              SucursalWhere
                                                             }

                        ' The inner join keeps only header rows that have a ComplementoCartaPorte
                        ' row matching on CVE_BLOQ and NUM_DOC. IsDraft is returned as a BIT, with
                        ' NULL read as 0.
                        SQLCommand &= String.Format("select Serie.NUM_DOC,Serie.FHA_ALTA,Serie.USUARIO,Serie.ULTIMOUSR,Serie.RFC,Serie.RazonSocial,Serie.Municipio,Serie.Estado,Serie.ExpedidoEn,Serie.TOT_Importe,Serie.IVACalculado,Serie.TotalaPagar,
                    Serie.NoControl,Serie.IsGenerated,Serie.CVE_BLOQ as BookId, Serie.Moneda,Serie.Paridad,Serie.Departamento,{3},Serie.Observaciones2 as Huesped, Serie.Observaciones3 as Habitacion, Serie.NodeOrden as Referencia, CAST(isnull(Serie.IsDraft, 0) AS BIT) as IsDraft, Serie.Observaciones9{4} 
                    from {0} Serie 
                    inner join ComplementoCartaPorte ccp on ccp.operacionbookid=serie.cve_bloq and ccp.operacionid=serie.NUM_DOC
                    where(Serie.num_doc>0)and(Serie.IsGenerated={1} {2}{5}", _Args)

                    Next
                End With
                ' Nothing means no series survived the filters, so callers must check for Nothing
                ' before using the table.
                If String.IsNullOrEmpty(SQLCommand) Then Return Nothing

                With New LORVAVEX.MINETRA.Satelites.Facturak.CLS_BaseDataObject
                    GetOperacionesTable = .ExecuteDatatable(SQLCommand, Nothing, Nothing)
                End With

            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>Actualiza el Id de Carta Porte de una Operacion dada o especificada.</summary>
        ''' <param name="operacion_book_id">Entero que especifica el Id del Libro de la factura.</param>
        ''' <param name="operacion_id">Entero que especifica el Id de la factura.</param>
        ''' <remarks>Tambien requiere que se especifique la Conexion a Bsae de Datos como Propiedad de Entidad.</remarks>
        Public Sub SetOperacionCartaPorteId(ByVal operacion_book_id As Integer, ByVal operacion_id As Integer)
            Try
                ' Parameters are passed to the stored procedure by name through a Hashtable, and
                ' no result is returned to the caller.
                Dim SQLParams As New Hashtable

                SQLParams.Add("@OperacionBookId", operacion_book_id)
                SQLParams.Add("@OperacionId", operacion_id)

                SqlHelper.ExecuteStoredProcedure("usp_SetOperacionCartaPorteId", SQLParams, Me.ConnectionString)

            Catch ex As Exception
                Throw New Exception(String.Format("SetOperacionCartaPorteId: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>Inserta conceptos dados de alta en Mercancias de Carta Porte, que tengan IsConcepto=1, a la operacion en la que se captura Carta Porte.</summary>
        ''' <param name="operacion_book_id">Entero que especifica el Id del Libro de la factura.</param>
        ''' <param name="operacion_id">Entero que especifica el Id de la factura.</param>        
        Public Function CartaPorteMercanciasAConceptos(ByVal operacion_book_id As Integer, ByVal operacion_id As Integer, ByVal transac As LORVAVEX.EVRERA.DataAccess.CLS_SqlCommandWithTransaction) As String
            Try
                ' The integer ids are formatted straight into the EXEC text and run on the command
                ' object the caller passes, so the call shares that object's connection and any
                ' transaction it holds. A scalar result is returned as text, and Nothing stays
                ' Nothing.
                Dim result As Object = transac.ExecuteScalar(String.Format("EXEC usp_CartaPorteMercanciasAConceptos {0}, {1}", operacion_book_id, operacion_id))
                Return If(result Is Nothing, Nothing, result.ToString)
            Catch ex As Exception
                Throw New Exception(String.Format("CartaPorteMercanciasAConceptos: {0}", ex.Message))
            End Try
        End Function

    End Class

End Namespace
