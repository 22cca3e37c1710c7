' Prepayment data access for the payment-receipt DAO. It lists documents not yet generated in
' every active payment series, soft-deletes payment rows and their related-document rows, loads or
' relinks payment rows for a document, and validates a new installment against the latest earlier
' installment. Table names are resolved from book names through CLS_MAESTRA on each call. Deletion
' negates num_doc, and most lookups keep only rows with num_doc>0. DeletePagosPagoPrepago reads
' the live ids before negating them, then hands those positive ids to DeleteDocrelPrepagos.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Complementos
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports System.Text
Imports System.Globalization
Imports LORVAVEX.MINETRA.CoreFoundation.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Namespace DataLayer.Complementos

    Partial Public Class CLS_RecepcionPagosDAO
        Inherits CLS_BaseDataObject

        Public Function GetPrepagosXEmitir() As DataTable
            Try

                Dim oMaestra As New eBOOK.DataLayer.CLS_MAESTRA With {
            .ConnectionString = Me.ConnectionString
                      }
                Dim TablaPagos As String = oMaestra.GetHeaderTableName(BookName2)
                Dim TablaSeriesFacturacion As String = oMaestra.GetHeaderTableName("efact_Folios")
                Dim sQry As String = String.Empty

                sQry &= "DECLARE @BOOKNAME AS NVARCHAR(50)" & vbCrLf
                sQry &= "DECLARE @OPERTYPE NVARCHAR(50)" & vbCrLf
                sQry &= "DECLARE @queryOT NVARCHAR(2000)" & vbCrLf
                sQry &= "DECLARE @BookIdPago INT" & vbCrLf
                sQry &= "DECLARE @Seriepago nvarchar(20)" & vbCrLf
                sQry &= "DECLARE @QUERY AS NVARCHAR(MAX)" & vbCrLf
                sQry &= "SET @BookIdPago=0" & vbCrLf
                sQry &= "Set @Seriepago=''" & vbCrLf
                sQry &= "SET @QUERY=''" & vbCrLf

                ' The INSERT further down has no column list, so this column order must match its
                ' SELECT list exactly.
                sQry &= "CREATE TABLE #PREPAGOS(Num_Doc INT,FolioSeries NVARCHAR(50), Fecha DATETIME,RFC NVARCHAR(50),RazonSocial NVARCHAR(1000),CuentaPago NVARCHAR(50),FormaDePagoP NVARCHAR(10),MonedaP NVARCHAR(10),TipoDeCambioP FLOAT,Monto FLOAT,NoControl nvarchar(50))" & vbCrLf
                sQry &= "SELECT @BOOKNAME=tab_enc FROM dbMaestra m inner join dbconf_bloq b ON m.cve_bloq = b.cve_bloq WHERE b.estatus = 'A' and b.des_bloq = 'eFact_OperType'" & vbCrLf
                ' The book table name is concatenated into dynamic SQL because a table name cannot
                ' be passed as a parameter. The doubled quotes keep PAGOS a literal inside the
                ' dynamic string.
                sQry &= $"SET @queryOT = 'SELECT @OPERTYPEOUT = operationType FROM {TablaSeriesFacturacion} where operationType = (Select NUM_DOC from ' + @BOOKNAME + ' WHERE TypeDescription = ''PAGOS'')' " & vbCrLf
                sQry &= "EXECUTE SP_EXECUTESQL @queryOT,N'@OPERTYPEOUT nvarchar(50) output',@OPERTYPEOUT = @OPERTYPE output" & vbCrLf

                'CURSOR PAGOS
                sQry &= "DECLARE #SeriesPagos CURSOR LOCAL " & vbCrLf
                ' The cursor is LOCAL, so it is scoped to this batch. Only series with a positive
                ' num_doc and the PAGOS operation type are visited.
                sQry &= $"FOR SELECT  F.BookId,F.Series FROM {TablaSeriesFacturacion} F   where F.active=1 and F.num_doc>0 and F.operationType=@OPERTYPE" & vbCrLf
                sQry &= "OPEN #SeriesPagos " & vbCrLf
                sQry &= "FETCH #SeriesPagos INTO @BookIdPago,@Seriepago" & vbCrLf
                sQry &= "WHILE @@FETCH_STATUS=0" & vbCrLf
                sQry &= "BEGIN  " & vbCrLf

                ' Each series' header table name is built from its BookId, so BookId 12 reads
                ' DBENC12. The left join keeps documents that have no payment row; their payment
                ' columns come back NULL, except TipoDeCambioP, which ISNULL turns into 1.
                sQry &= "    SET @QUERY = N'INSERT INTO #PREPAGOS SELECT P.NUM_DOC,P.FolioSerie,P.InvoiceDate,P.RFC,P.RazonSocial,PP.CuentaPago,PP.FormaDePagoP,PP.MonedaP,ISNULL(PP.TipoCambioP,1),PP.Monto,P.NoControl from DBENC'+CAST(@BookIdPago AS NVARCHAR(10)) +' P left outer join " & TablaPagos & " PP on PP.ComprobanteBookId=P.CVE_BLOQ and PP.ComprobanteId= P.NUM_DOC" & vbCrLf
                sQry &= "                 WHERE P.IsGenerated=0 AND P.num_doc>0' " & vbCrLf
                sQry &= "    EXECUTE SP_EXECUTESQL @QUERY" & vbCrLf

                ' The loop re-fetches at the end so that @@FETCH_STATUS turns nonzero after the
                ' last series and the loop ends.
                sQry &= "    FETCH #SeriesPagos INTO @BookIdPago,@Seriepago " & vbCrLf
                sQry &= "END" & vbCrLf
                sQry &= "CLOSE #SeriesPagos " & vbCrLf
                sQry &= "DEALLOCATE #SeriesPagos" & vbCrLf

                sQry &= "SELECT * from #PREPAGOS" & vbCrLf
                sQry &= "DROP TABLE #PREPAGOS " & vbCrLf

                Dim dt As DataTable = ExecuteDatatable(sQry.ToString(), Nothing, Nothing)
                ' An empty result yields Nothing rather than an empty table, so callers must check
                ' for Nothing.
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    Return dt
                End If
            Catch ex As Exception
                Throw ex
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns 1 when live payment rows for the document existed and were negated. Returns 0
        ''' when the table name does not resolve or no live rows match.
        ''' </summary>
        Public Function DeletePagosPagoPrepago(BookId As Integer, OperacionId As Integer) As Integer
            Try
                Dim oMaestra As New eBOOK.DataLayer.CLS_MAESTRA With {
            .ConnectionString = Me.ConnectionString
                      }
                Dim TablePagosPago As String = oMaestra.GetHeaderTableName(m_BookName2)
                Dim listPagoPago As String = String.Empty
                If Not String.IsNullOrEmpty(TablePagosPago) Then
                    ' The ids are read before the update on purpose. After negation, the num_doc>0
                    ' filter would no longer find them, and their values would be negative.
                    Dim sqlCheck As String = String.Format("Select num_doc From {0} where ComprobanteBookId={1} and ComprobanteId={2} and num_doc>0", TablePagosPago, BookId, OperacionId)
                    Dim dtPagosPago As DataTable = ExecuteDatatable(sqlCheck, Nothing, Nothing)
                    If dtPagosPago IsNot Nothing AndAlso dtPagosPago.Rows.Count > 0 Then
                        For Each drPAgoPago As DataRow In dtPagosPago.Rows
                            listPagoPago &= String.Format("{0},", drPAgoPago("num_doc"))
                        Next
                        ' Drops the trailing comma, so "5,9," becomes "5,9". At least one row
                        ' exists here, so the length is never zero.
                        listPagoPago = Mid(listPagoPago, 1, listPagoPago.Length - 1)

                        ' Negating num_doc hides the rows from every num_doc>0 filter and keeps
                        ' the absolute id.
                        sqlCheck = String.Format("update {0} set num_doc=(num_doc*(-1)) where ComprobanteBookId={1} and ComprobanteId={2} and num_doc>0", TablePagosPago, BookId, OperacionId)
                        ExecuteNonQuery(sqlCheck, Nothing, Nothing)

                        ' The original positive ids are passed on because related-document rows
                        ' point to payments through OperacionID. The count this call returns is
                        ' ignored, so the 1 below reports the payment rows only.
                        DeleteDocrelPrepagos(listPagoPago)

                        Return 1
                    Else
                        Return 0
                    End If
                Else
                    Return 0
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Negates num_doc on the live related-document rows whose OperacionID is in the list, and
        ''' returns ExecuteNonQuery's result. Returns 0 when the table name does not resolve.
        ''' </summary>
        Public Function DeleteDocrelPrepagos(ListaPagosPago As String) As Integer
            Try
                Dim o As New eBOOK.DataLayer.CLS_MAESTRA With {
            .ConnectionString = Me.ConnectionString
                       }
                Dim Table As String = o.GetHeaderTableName(m_BookName3)
                If Not String.IsNullOrEmpty(Table) Then
                    ' The list is rebuilt by ToIdList before it goes into the IN clause, so only
                    ' whole numbers reach the SQL.
                    Dim sql As String = String.Format("update {0} set num_doc=(num_doc*(-1)) where OperacionID in ({1}) and num_doc>0", Table, ToIdList(ListaPagosPago))
                    Return ExecuteNonQuery(sql, Nothing, Nothing)
                Else
                    Return 0
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Splits on commas, trims each item, parses it as a Long under invariant culture, and
        ''' rejoins the parsed values. For example, " 5, 9" becomes "5,9". Any empty item throws,
        ''' including Nothing, "", "5,,9" or a trailing comma. A leading sign is accepted, so "-3"
        ''' passes through.
        ''' </summary>
        Private Shared Function ToIdList(lista As String) As String
            Dim ids As New List(Of String)
            For Each item As String In If(lista, String.Empty).Split(","c)
                Dim value As Long
                If Not Long.TryParse(item.Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, value) Then
                    Throw New ArgumentException("La lista de pagos contiene un valor no numérico.", NameOf(lista))
                End If
                ids.Add(value.ToString(CultureInfo.InvariantCulture))
            Next
            Return String.Join(",", ids)
        End Function

        ''' <summary>
        ''' Maps each live payment row linked to the given document through GetEntityObject2.
        ''' Returns an empty list, never Nothing, when the table name does not resolve or no rows
        ''' match.
        ''' </summary>
        Public Function GetComplementoByPrepago(BookId As Integer, OperacionId As Integer) As List(Of CLS_Pago)
            Try
                Dim itemNew As CLS_Pago = New CLS_Pago
                Dim oMaestra As New eBOOK.DataLayer.CLS_MAESTRA With {
                        .ConnectionString = Me.ConnectionString
                      }
                Dim TBLPagoPago = oMaestra.GetHeaderTableName(m_BookName2)
                Dim Lista As New List(Of CLS_Pago)
                If Not String.IsNullOrEmpty(TBLPagoPago) Then
                    Dim sqlBoxnfo As String = String.Format("select * from {0} where ComprobanteBookId={1} and ComprobanteId={2} and num_doc>0;", TBLPagoPago, BookId, OperacionId)

                    Dim dt As DataTable = ExecuteDatatable(sqlBoxnfo, Nothing, Nothing)
                    If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each dr As DataRow In dt.Rows
                            itemNew = GetEntityObject2(dr)
                            Lista.Add(itemNew)
                        Next
                    End If
                End If
                Return Lista
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Points a live payment row (num_doc = ID) at another document. Returns True even if no
        ''' row matched, because the affected count is ignored. Any exception, such as one from an
        ''' unresolved table name producing invalid SQL, is swallowed and returns False.
        ''' </summary>
        Public Function UpdateComprobanteBookIdAndComprobanteId(ID As Integer, BookId As Integer, ComprobanteId As Integer) As Boolean
            Try
                Dim oMaestra As New eBOOK.DataLayer.CLS_MAESTRA With {
                            .ConnectionString = Me.ConnectionString
                          }
                Dim TBLPagoPago = oMaestra.GetHeaderTableName(m_BookName2)
                Dim sqlBoxnfo As String = String.Format("update {0} set ComprobanteBookId={1} , ComprobanteId={2} where num_doc>0 and Num_doc={3}", TBLPagoPago, BookId, ComprobanteId, ID)
                ExecuteNonQuery(sqlBoxnfo, Nothing, Nothing)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Builds validation messages for a new installment against a document UUID; an empty
        ''' string means nothing was flagged or there was nothing to compare. It first finds the
        ''' latest earlier installment whose payment document is not cancelled. If the document has
        ''' related notes, it folds their totals into that installment's amount and balances. It
        ''' then checks the incoming amounts against that baseline.
        ''' </summary>
        Public Function GetValidaCantidadesPagadas(UUID As String, ImpPagado As Decimal, ImpSaldoAnt As Decimal, ImpSaldoInsoluto As Decimal, Parcialidad As Integer) As String
            Try
                Dim oMaestra As New eBOOK.DataLayer.CLS_MAESTRA With {
                            .ConnectionString = Me.ConnectionString
                          }
                Dim TablePagosDoc = oMaestra.GetHeaderTableName(m_BookName3)
                Dim TablePagosPago = oMaestra.GetHeaderTableName(m_BookName2)
                Dim dtPagoAnterior As DataTable
                Dim dtPagoConNotas As DataTable
                Dim dtNotasCargoRelacionadas As DataTable
                ' Both the related-document table and the payment table must resolve; otherwise
                ' the method skips every check and returns "".
                If Not String.IsNullOrEmpty(TablePagosDoc) AndAlso Not String.IsNullOrEmpty(TablePagosPago) Then
                    Dim sb As New StringBuilder
                    sb.AppendLine(String.Format("create table #TMPSaldos (FHA_ALTA datetime,ImpPagado nvarchar(50), ComprobanteId nvarchar(50), comprobanteBookId nvarchar(50),NumParcialidad int,ImpSaldoAnt nvarchar(50), ImpSaldoInsoluto nvarchar(50) )"))
                    sb.AppendLine(String.Format("insert into #TMPSaldos select doc.FHA_ALTA, isnull(doc.ImpPagado,0), pago.ComprobanteId ,pago.ComprobanteBookId, doc.NumParcialidad,doc.ImpSaldoAnt, doc.ImpSaldoInsoluto  from {0} doc inner join {1}  pago on doc.OperacionID = pago.NUM_DOC", TablePagosDoc, TablePagosPago))
                    ' Doubling single quotes keeps the UUID inside one SQL literal, and Nothing is
                    ' treated as an empty UUID.
                    sb.AppendLine(String.Format("where doc.num_doc > 0 and doc.IdDocumento='{0}'", If(UUID, String.Empty).Replace("'", "''")))
                    sb.AppendLine(String.Format("select * from #TMPSaldos"))
                    sb.AppendLine(String.Format("drop table #TMPSaldos"))
                    Dim dtPagos As DataTable = ExecuteDatatable(sb.ToString, Nothing, Nothing)
                    If Not dtPagos Is Nothing AndAlso dtPagos.Rows.Count > 0 Then
                        Dim dataPagos As DataRow
                        Dim oBookDoc2 As CLS_BookInfo
                        sb = New StringBuilder
                        sb.AppendLine(String.Format("create table #TMP2 (Saldo nvarchar(50),FHA_ALTA datetime,NumParcialidad int,ImpSaldoAnt nvarchar(50), ImpSaldoInsoluto nvarchar(50) )"))
                        For Each dataPagos In dtPagos.Rows
                            Dim oBook2 As New CLS_Book With {
                            .ConnectionString = Me.ConnectionString
                             }
                            oBookDoc2 = oBook2.GetBook(Convert.ToInt32(dataPagos("comprobanteBookId")))
                            ' Each earlier payment is written as a literal row and kept only if
                            ' the document it points to exists in that book's header table and is
                            ' not cancelled. A payment whose document was cancelled therefore
                            ' counts as no installment.
                            sb.AppendLine(String.Format("insert into #TMP2 select {0},'{1}',{2},{3},{4} from {5} where Num_doc={6} and isnull(IsCancelled,0) = 0", dataPagos("ImpPagado"), Convert.ToDateTime(dataPagos("FHA_ALTA")).ToString("yyyy-MM-dd HH: mm:ss"), dataPagos("NumParcialidad"), dataPagos("ImpSaldoAnt"), dataPagos("ImpSaldoInsoluto"), oBookDoc2.HeaderTableName, dataPagos("ComprobanteId")))
                        Next
                        ' Picks the highest installment number, then the highest previous balance,
                        ' then the newest date. For example, of two rows for installment 2 with
                        ' ImpSaldoAnt 800 and 500, the 800 row is chosen.
                        sb.AppendLine(String.Format("select top 1 Saldo,FHA_ALTA,NumParcialidad,ImpSaldoAnt,ImpSaldoInsoluto from #TMP2 order by NumParcialidad desc,ImpSaldoAnt  desc,FHA_ALTA desc"))
                        sb.AppendLine(String.Format("drop table #TMP2"))
                        dtPagoAnterior = ExecuteDatatable(sb.ToString, Nothing, Nothing)
                    End If
                    ' Notes are fetched whether or not an earlier installment was found.
                    dtNotasCargoRelacionadas = GetNotasCreditoByUUUID(UUID)
                    Dim row As DataRow
                    If Not dtNotasCargoRelacionadas Is Nothing AndAlso dtNotasCargoRelacionadas.Rows.Count > 0 Then
                        Dim oBookDoc3 As CLS_BookInfo
                        sb = New StringBuilder
                        sb.AppendLine(String.Format("create table #TMP2 (Saldo float)"))
                        For Each row In dtNotasCargoRelacionadas.Rows
                            Dim oBook3 As New CLS_Book With {
                                    .ConnectionString = Me.ConnectionString
                                     }
                            oBookDoc3 = oBook3.GetBook(Convert.ToInt32(row("comprobanteBookId")))
                            sb.AppendLine(String.Format("insert into #TMP2 select Total from {0} where Num_doc={1}", oBookDoc3.HeaderTableName, row("ComprobanteId")))
                        Next
                        ' Each note contributes the Total of its own document, and the SUM gives
                        ' the single TotalPagado value.
                        sb.AppendLine(String.Format("select SUM(Saldo) AS TotalPagado from #TMP2"))
                        sb.AppendLine(String.Format("drop table #TMP2"))
                        Dim dtNotasCargoAnterior As DataTable = ExecuteDatatable(sb.ToString, Nothing, Nothing)
                        If Not dtPagoAnterior Is Nothing AndAlso dtPagoAnterior.Rows.Count > 0 Then
                            ' The values are added and subtracted numerically and kept as text for
                            ' the insert. For example, prior paid 300, notes 100, prior
                            ' ImpSaldoAnt 1000 and prior insoluto 700 give Saldo 400, ImpSaldoAnt
                            ' 600 and ImpSaldoInsoluto 600.
                            Dim ImpTotalPagado As String = dtPagoAnterior.Rows(0)("Saldo") + dtNotasCargoAnterior.Rows(0)("TotalPagado")

                            Dim dImpSaldoAnt As String = dtPagoAnterior.Rows(0)("ImpSaldoAnt") - ImpTotalPagado
                            Dim dImpSaldoInsoluto As String = dtPagoAnterior.Rows(0)("ImpSaldoInsoluto") - dtNotasCargoAnterior.Rows(0)("TotalPagado")
                            sb = New StringBuilder
                            sb.AppendLine(String.Format("create table #TMP3 (Saldo nvarchar(50),FHA_ALTA datetime,NumParcialidad int,ImpSaldoAnt nvarchar(50), ImpSaldoInsoluto nvarchar(50) )"))
                            ' The single adjusted row goes through #TMP3 and is selected back, so
                            ' the checks below can read it by column name like the other tables.
                            sb.AppendLine(String.Format("insert into #TMP3 values({0},'{1}',{2},{3},{4})", ImpTotalPagado, Convert.ToDateTime(dtPagoAnterior.Rows(0)("FHA_ALTA")).ToString("yyyy-MM-dd HH: mm:ss"), dtPagoAnterior.Rows(0)("NumParcialidad"), dImpSaldoAnt, dImpSaldoInsoluto))
                            sb.AppendLine(String.Format("select  Saldo,FHA_ALTA,NumParcialidad,ImpSaldoAnt,ImpSaldoInsoluto from #TMP3 order by NumParcialidad desc,ImpSaldoAnt  desc,FHA_ALTA desc"))
                            sb.AppendLine(String.Format("drop table #TMP3"))
                        Else

                            ' With no earlier installment, all three values equal the notes total.
                            ' The installment number is '' (stored as 0) and the date is now.
                            Dim ImpTotalPagado As String = dtNotasCargoAnterior.Rows(0)("TotalPagado")
                            Dim dImpSaldoAnt As String = ImpTotalPagado
                            Dim dImpSaldoInsoluto As String = dtNotasCargoAnterior.Rows(0)("TotalPagado")

                            sb = New StringBuilder
                            sb.AppendLine(String.Format("create table #TMP3 (Saldo nvarchar(50),FHA_ALTA datetime,NumParcialidad int,ImpSaldoAnt nvarchar(50), ImpSaldoInsoluto nvarchar(50) )"))
                            sb.AppendLine(String.Format("insert into #TMP3 values({0},'{1}',{2},{3},{4})", ImpTotalPagado, Convert.ToDateTime(Now).ToString("yyyy-MM-dd HH: mm:ss"), "''", dImpSaldoAnt, dImpSaldoInsoluto))
                            sb.AppendLine(String.Format("select  Saldo,FHA_ALTA,NumParcialidad,ImpSaldoAnt,ImpSaldoInsoluto from #TMP3 order by NumParcialidad desc,ImpSaldoAnt  desc,FHA_ALTA desc"))
                            sb.AppendLine(String.Format("drop table #TMP3"))
                        End If
                        dtPagoConNotas = ExecuteDatatable(sb.ToString, Nothing, Nothing)
                    End If
                    Dim sValidacion As String = ""
                    ' The notes-adjusted balances are checked only against a previous installment;
                    ' without one they hold the notes total alone, not the document's balance.
                    If Not dtPagoConNotas Is Nothing AndAlso dtPagoConNotas.Rows.Count > 0 AndAlso Not dtPagoAnterior Is Nothing AndAlso dtPagoAnterior.Rows.Count > 0 Then
                        ' The incoming previous balance must equal the adjusted outstanding
                        ' balance. With an adjusted balance of 600, an ImpSaldoAnt of 650 is
                        ' flagged.
                        If ImpSaldoAnt <> Convert.ToDecimal(dtPagoConNotas.Rows(0)("ImpSaldoInsoluto")) Then
                            sValidacion = "El saldo anterior no coincide con el saldo insoluto de la parcialidad anterior. "
                        End If
                        ' The payment may not exceed either the adjusted outstanding balance or
                        ' the stated previous balance.
                        If ImpPagado > Convert.ToDecimal(dtPagoConNotas.Rows(0)("ImpSaldoInsoluto")) Or ImpPagado > ImpSaldoAnt Then
                            sValidacion &= "El saldo anterior no coincide con el saldo insoluto de la parcialidad anterior. "
                        End If
                        ' Only a balance larger than ImpSaldoAnt minus ImpPagado is flagged. With
                        ' 600 - 200 = 400, an ImpSaldoInsoluto of 450 is flagged and 380 is not.
                        If ImpSaldoInsoluto > (ImpSaldoAnt - ImpPagado) Then
                            sValidacion &= "El saldo insoluto no cuadra con el calculo importe anterior menos importe pagado."
                        End If
                        If ImpSaldoInsoluto > (Convert.ToDecimal(dtPagoConNotas.Rows(0)("ImpSaldoInsoluto")) - ImpPagado) Then
                            sValidacion &= "El saldo insoluto no cuadra con el calculo importe anterior menos importe pagado, de la parcialidad anterior. "
                        End If
                        ' The installment number must be strictly greater than the earlier one.
                        If Parcialidad <= Convert.ToInt32(dtPagoConNotas.Rows(0)("NumParcialidad")) Then
                            sValidacion &= "El Num. Parcialidad no puede ser menor o igual ala parcialidad anterior. "
                        End If
                        Return sValidacion
                    ElseIf Not dtPagoAnterior Is Nothing AndAlso dtPagoAnterior.Rows.Count > 0 Then
                        If ImpSaldoAnt <> Convert.ToDecimal(dtPagoAnterior.Rows(0)("ImpSaldoInsoluto")) Then
                            sValidacion = "El saldo anterior no coincide con el saldo insoluto de la parcialidad anterior. "
                        End If
                        If ImpPagado > Convert.ToDecimal(dtPagoAnterior.Rows(0)("ImpSaldoInsoluto")) Or ImpPagado > ImpSaldoAnt Then
                            sValidacion &= "El saldo anterior no coincide con el saldo insoluto de la parcialidad anterior. "
                        End If
                        If ImpSaldoInsoluto > (ImpSaldoAnt - ImpPagado) Then
                            sValidacion &= "El saldo insoluto no cuadra con el calculo importe anterior menos importe pagado."
                        End If
                        If ImpSaldoInsoluto > (Convert.ToDecimal(dtPagoAnterior.Rows(0)("ImpSaldoInsoluto")) - ImpPagado) Then
                            sValidacion &= "El saldo insoluto no cuadra con el calculo importe anterior menos importe pagado, de la parcialidad anterior. "
                        End If
                        If Parcialidad <= Convert.ToInt32(dtPagoAnterior.Rows(0)("NumParcialidad")) Then
                            sValidacion &= "El Num. Parcialidad no puede ser menor o igual ala parcialidad anterior. "
                        End If
                        Return sValidacion
                    Else
                        ' With no earlier installment there is nothing to compare, so the first
                        ' payment passes.
                        Return ""
                    End If
                End If
                Return ""
            Catch ex As Exception
                Throw ex
            End Try
        End Function

    End Class
End Namespace
