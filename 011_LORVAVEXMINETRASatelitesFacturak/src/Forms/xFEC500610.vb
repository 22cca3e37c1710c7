' Lets the user choose a periodicity and a cut-off date, lists the matching credits with the
' interest accrued up to that date, and issues one interest invoice for each checked credit. The
' Load handler fills the periodicity lookup once. The query and generate buttons both go through
' LoadData, which rebuilds CreditosDataset and binds it to the grid. Generation reads the checked
' rows through CheckMarchSelection, saves an operation and its book document for each, stamps the
' credit's last calculation date, then reloads the grid. Each handler holds bEnableEvents false
' while it runs, so guarded handlers ignore events raised in the meantime.
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.Common
Namespace Forms
Public Class xFEC500610
    ''' <summary>
    ''' Created by the first LoadData that reaches binding and reused after that. It is Nothing
    ''' before then, which the generate handler treats as no selection.
    ''' </summary>
    Private CheckMarchSelection As GridCheckMarksSelection
    ''' <summary>
    ''' Replaced on every LoadData. It holds the Creditos table, with its added Interes column, and
    ''' the Saldos table, linked by their first columns.
    ''' </summary>
    Private CreditosDataset As DataSet
    Private Sub xFEC500610_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' bStart makes this setup run only on the first Load event.
        If bStart Then
            bStart = False

            Cursor = Cursors.WaitCursor

            FormNameBarStaticItem.Caption = Name

            If bEnableEvents Then
                bEnableEvents = False

                Try
                    ' Fills the periodicity lookup whose value LoadData later reads from
                    ' PeriodicidadBarEditItem.
                    LoadPeridicidades()
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                Finally
                    ' These run even when loading fails, so the status text, cursor and event
                    ' guard are always restored.
                    SetProgramMessage("")
                    Cursor = Cursors.Default
                    bEnableEvents = True
                End Try
            End If
        End If
    End Sub

    Private Sub ConsultarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ConsultarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False

            Try
                SetProgramMessage("Obteniendo la información de los créditos...")
                ' LoadData catches its own exceptions and shows its own validation messages, so
                ' those never reach this Catch.
                LoadData()
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub GenerarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles GenerarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False

            Try
                ' Nothing is generated unless the grid has been loaded and at least one row is
                ' checked.
                If CheckMarchSelection IsNot Nothing AndAlso CheckMarchSelection.SelectedCount > 0 Then
                    ' The branch, series and voucher type are looked up once, before the loop, and
                    ' shared by every document in the batch.
                    Dim facturakBO As New CLS_SucursalBAL
                    Dim clsSucursal As CLS_SurcursalInfo = facturakBO.GetSucursal(1)

                    Dim serieBO As New CLS_SerieBAL
                    Dim clsSerie As CLS_SerieInfo = serieBO.GetSerie(2)

                    Dim clsTipoComprobante As New CLS_TipoComprobanteBAL
                    Dim clsTipoComprobanteInfo As CLS_TipoComprobanteInfo = clsTipoComprobante.GetTipoComprobante(1)

                    ' Collects per-client failures so that one bad credit does not stop the rest.
                    ' They are shown in the summary.
                    Dim clsLogErrores As String = ""
                    Dim cantDocumentosAprobados As Integer = 0
                    For i As Integer = 0 To CheckMarchSelection.SelectedCount - 1
                        Dim drCredit = CType(CheckMarchSelection.GetSelectedRow(i), DataRowView).Row

                        ' Interes is DBNull when a credit has no Saldos rows, because Compute of a
                        ' sum over no rows returns DBNull. Such a credit gets a zero-interest
                        ' invoice.
                        Dim interesMes As Decimal = If(IsDBNull(drCredit("Interes")), 0D, CDec(drCredit("Interes")))
                        Dim idCliente As Integer = CInt(drCredit("cliente"))
                        ' These conversions sit outside the per-credit Try. A null cliente or
                        ' IVAIntereses therefore throws to the outer Catch, which ends the loop
                        ' with no summary and no reload.
                        Dim tasaIva As Decimal = CDec(drCredit("IVAIntereses"))


                        Dim clienteBO As New CLS_ClienteBAL
                        Dim clientes As List(Of CLS_ClienteInfo) = clienteBO.FindBy(New CLS_ClienteInfo() With {.Id = idCliente})

                        ' A credit whose client is not found is skipped, and it is neither counted
                        ' nor logged.
                        If clientes IsNot Nothing AndAlso clientes.Count > 0 Then
                            'REGISTRO DEL COMPROBANTE
                            Dim clsOperacion As New CLS_OperacionInfo()
                            With clsOperacion
                                .ExpedidoEn = clsSucursal
                                .FormaPago = "PAGO EN UNA SOLA EXHIBICION"
                                ' The rate is a percentage. With Interes 1000 and IVAIntereses 16,
                                ' the tax is 1000 * (16 / 100) = 160.
                                .Impuestos.Add(New CLS_ImpuestoInfo() With {.Tasa = tasaIva, .Importe = interesMes * (tasaIva / 100)})
                                .MetodoPago = "EFECTIVO"
                                .Moneda = "MXN"
                                .Paridad = 1D
                                .Receptor = clientes(0)
                                .Serie = clsSerie
                                .Subtotal = interesMes
                                .TasaIva = tasaIva
                                .TipoComprobante = clsTipoComprobanteInfo
                                .TotalIva = .Impuestos(0).Importe
                                ' Continuing the example, the total is 1000 + 160 = 1160. TotalIva
                                ' has to be set before this line because it reads the tax added
                                ' above.
                                .TotalImporte = .Subtotal + .TotalIva
                                .Detalle.Add(New CLS_OperacionDetalleInfo() With {
                                .Cantidad = 1D,
                                .Descripcion = "Interes Normal",
                                .Identificacion = "2",
                                .Importe = interesMes,
                                .Unidades = "MXN",
                                .ValorUnitario = interesMes
                             })
                            End With


                            Dim operacionControlBO As New CLS_OperacionBAL
                            Try
                                ' Save returns the new document number. A value of zero or less
                                ' skips the book and the date stamp, and the credit is neither
                                ' counted nor logged.
                                Dim lastID As Integer = operacionControlBO.Save(clsSerie, clsOperacion)
                                If lastID > 0 Then
                                    Dim bookBO As New CLS_Book()
                                    Dim clsBook As CLS_BookInfo = bookBO.GetBook(clsSerie.BookId)

                                    Dim bookDocumentBO As New CLS_Book_Document(clsBook)
                                    bookDocumentBO.SetNumDocto(lastID)
                                    ' The header fields are written only if dtEnc already has a
                                    ' row, but Save below runs either way.
                                    If bookDocumentBO.dtEnc IsNot Nothing AndAlso bookDocumentBO.dtEnc.Rows.Count > 0 Then
                                        bookDocumentBO.dtEnc.Rows(0)("numerodecredito") = drCredit("Id")
                                        bookDocumentBO.dtEnc.Rows(0)("nombrecliente") = drCredit("nombre").ToString().Trim()
                                        bookDocumentBO.dtEnc.Rows(0)("numerodecliente") = idCliente
                                        bookDocumentBO.dtEnc.Rows(0)("tipodecredito") = drCredit("tipocredito").ToString().Trim()
                                        bookDocumentBO.dtEnc.Rows(0)("rfccridito") = clientes(0).Rfc
                                    End If
                                    bookDocumentBO.Save()

                                    ' Only the selected credit is stamped with the last calculation
                                    ' date. This runs after the document is saved; if it fails, the
                                    ' document remains but is not counted.
                                    Dim querySQL As String = String.Format("update dbenc112 set UltimoCalculo = '{0}' where cliente = {1} and num_doc = {2} and num_doc > 0", Format(FechaCorteBarEditItem.EditValue, "MM/dd/yyyy"), idCliente, drCredit("Id"))
                                    SqlHelper.ExecuteNonQuery(querySQL, [GLOBAL].CONFIG.SystemConnectionString)

                                    cantDocumentosAprobados += 1
                                End If
                            Catch ex As Exception
                                ' Any failure in saving, filling the book or running the update
                                ' lands here. A document already saved by then stays saved.
                                clsLogErrores &= String.Format("En el cliente [{0}]: {1}", idCliente, ex.Message)
                            End Try

                        End If
                    Next

                    Dim msj As String = String.Format("{0} se generaron correctamente. ", cantDocumentosAprobados)
                    If Not String.IsNullOrEmpty(clsLogErrores) Then
                        msj &= String.Format("{0}{0}Sin embargo se presentaron los siguientes errores: {0}{1}", vbCrLf, clsLogErrores)
                    End If
                    MessageBox.Show(msj, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    CheckMarchSelection.ClearSelection()

                    ' Reloading replaces the dataset, so the grid shows the updated UltimoCalculo
                    ' values.
                    LoadData()
                Else
                    MessageBox.Show("Debe seleccionar los creditos de los cuales desea generar su prefactura para intereses.")
                End If
                SetProgramMessage("Ejecutando la verificacion de tablas...")
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub LoadData()
        Try


            ' obtener datos de los creditos segun la periodicidad
            If PeriodicidadBarEditItem.EditValue Is Nothing Then
                MessageBox.Show("Debe seleccionar la periodicidad")
                Return
            End If

            ' The cut-off date becomes the @FINALDATE bound for the balances procedure. Returning
            ' here leaves the previous grid contents in place.
            If FechaCorteBarEditItem.EditValue Is Nothing Then
                MessageBox.Show("Debe seleccionar la fecha de corte.")
                Return
            End If

            If PeriodicidadBarEditItem.EditValue IsNot Nothing Then
                SetProgramMessage("Cargando la información de los créditos...")
                ' A fresh dataset is built each time, so earlier tables and relations are
                ' discarded.
                CreditosDataset = New DataSet("Creditos")

                Dim builder As New Text.StringBuilder
                ' num_doc is converted to int and placed first because the relation and the
                ' Interes lookup below use column 0 as the credit key.
                builder.AppendLine("select Convert(int, num_doc) as Id, tipocredito, periodicidad, nombre, observaciones, cliente, monto, mesesdeplazo, pagospormes, totaldepagos, rfc, ivaintereses, ultimocalculo")
                builder.AppendLine("from dbenc112")
                ' Apostrophes in the periodicity are doubled so the value stays inside the SQL
                ' string literal.
                builder.AppendLine(String.Format("where num_doc > 0 and Periodicidad = '{0}'", PeriodicidadBarEditItem.EditValue.ToString().Replace("'", "''")))
                Dim creditosDt As DataTable = SqlHelper.ExecuteDatatable(builder.ToString(), [GLOBAL].CONFIG.SystemConnectionString)
                creditosDt.TableName = "Creditos"
                CreditosDataset.Tables.Add(creditosDt)

                Dim params As New Hashtable
                params.Add("@FINALDATE", FechaCorteBarEditItem.EditValue)
                params.Add("@PERIODICIDAD", PeriodicidadBarEditItem.EditValue)
                ' The procedure receives the same periodicity and cut-off date as the credit
                ' query, so Saldos is limited to those filters.
                Dim saldosDt As DataTable = SqlHelper.GetTableFromStoredProcedure("usp_GET_SALDOXDIACREDITOS", params, [GLOBAL].CONFIG.SystemConnectionString)
                saldosDt.TableName = "Saldos"
                CreditosDataset.Tables.Add(saldosDt)

                ' With default constraints, the relation needs unique credit ids, a matching
                ' credit for every Saldos key and key columns of the same type. Otherwise Add
                ' throws, and the Catch below reports the error.
                CreditosDataset.Relations.Add(New DataRelation("Saldos", creditosDt.Columns(0), saldosDt.Columns(0)))


                creditosDt.Columns.Add("Interes", GetType(Decimal))

                For Each row As DataRow In creditosDt.Rows
                    ' Each credit's interest is the sum of Interes over the Saldos rows whose
                    ' CVEDEPARTAMENTO equals its Id. For example, rows of 12.5 and 7.5 give 20.
                    row("Interes") = saldosDt.Compute("sum(Interes)", String.Format("CVEDEPARTAMENTO = {0}", row(creditosDt.Columns(0))))
                Next

                CreditosGridControl.DataSource = CreditosDataset
                CreditosGridControl.DataMember = "Creditos"
                CreditosGridControl.RefreshDataSource()

                CreditosGridView.BestFitColumns()

                ' The selection helper attaches to the view only once. Later loads just clear the
                ' checks, because the rows they referred to have been replaced.
                If CheckMarchSelection Is Nothing Then
                    CheckMarchSelection = New GridCheckMarksSelection(CreditosGridView)
                Else
                    CheckMarchSelection.ClearSelection()
                End If
            End If
        Catch ex As Exception
            ' Errors are shown here and not rethrown, so callers carry on as if loading had
            ' finished.
            MessageBox.Show(String.Format("LoadData: {0}", ex.Message))
        End Try
    End Sub

    Private Sub LoadPeridicidades()
        Try
            SetProgramMessage("Cargando las periodicidades...")
            Dim builder As New Text.StringBuilder
            ' Only the first column is used, as both display text and value, so the editor's
            ' EditValue is the periodicity text that LoadData filters on.
            builder.AppendLine("select Periodicidad from dbenc120 where num_doc > 0;")
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(builder.ToString(), [GLOBAL].CONFIG.SystemConnectionString)
            If dt IsNot Nothing Then
                PeriodicidadRepositoryItemLookUpEdit.DataSource = dt
                PeriodicidadRepositoryItemLookUpEdit.DisplayMember = dt.Columns(0).ColumnName
                PeriodicidadRepositoryItemLookUpEdit.ValueMember = dt.Columns(0).ColumnName
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("LoadPeriodicidades: {0}", ex.Message))
        End Try
    End Sub

End Class
End Namespace
