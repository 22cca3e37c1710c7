' A WinForms form lists the credits of one chosen periodicity, each with the interest it has
' accrued up to a cut-off date. For each credit the user ticks, it generates an interest invoice
' document. Load fills the periodicity lookup. Consultar runs LoadData, which reads the credits,
' fetches daily balances from a stored procedure and sums them into an Interes column before
' binding the grid. Generar walks the ticked rows, then saves a document and its book header per
' credit, stamps UltimoCalculo and reloads. While any handler works, bEnableEvents is held False
' and is restored in Finally, so a second click is ignored until the first one finishes.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Repository
Imports LORVAVEX.MINETRA.Core
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL

Namespace Forms
Public Class xFEC500610
    ''' <summary>
    ''' Created on the first LoadData that reaches the binding step and reused after that. While it
    ''' is Nothing, Generar treats the form as having no selection.
    ''' </summary>
    Dim CheckMarchSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection
    ''' <summary>
    ''' Replaced on every LoadData. It holds the Creditos and Saldos tables and the relation between
    ''' them.
    ''' </summary>
    Dim CreditosDataset As DataSet

    Private Sub xFEC500610_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' bStart makes the initialisation run once, even if Load fires again.
        If bStart Then
            bStart = False
            Me.Cursor = Cursors.WaitCursor
            FormNameBarStaticItem.Caption = Me.Name
            If bEnableEvents Then
                bEnableEvents = False
                Try

                    LoadPeridicidades()

                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                Finally
                    SetProgramMessage("")
                    Me.Cursor = Cursors.Default
                    bEnableEvents = True
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' LoadData catches and shows its own errors, so the Catch here only sees failures from the
    ''' surrounding calls.
    ''' </summary>
    Private Sub ConsultarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ConsultarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                SetProgramMessage("Obteniendo la información de los créditos...")
                LoadData()
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub GenerarBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles GenerarBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Try
                If Not CheckMarchSelection Is Nothing AndAlso CheckMarchSelection.SelectedCount > 0 Then
                    ' The branch, series and voucher type are looked up once, by fixed ids, and
                    ' every document generated in the loop shares them.
                    Dim sucursal As CLS_SurcursalInfo = (New CLS_SucursalBAL).GetSucursal(1)
                    Dim serie As CLS_SerieInfo = (New CLS_SerieBAL).GetSerie(2)
                    Dim tipocomprobanteINFO As CLS_TipoComprobanteInfo = (New CLS_TipoComprobanteBAL).GetTipoComprobante(1)
                    Dim strerr As String = ""
                    Dim intcont As Integer = 0

                    For indrw As Integer = 0 To CheckMarchSelection.SelectedCount - 1

                        Dim drw As DataRow = CType(CheckMarchSelection.GetSelectedRow(indrw), DataRowView).Row

                        ' A credit with no daily-balance rows has a DBNull Interes, taken as 0.
                        Dim interes As Decimal = If(IsDBNull(drw("Interes")), 0D, CDec(drw("Interes")))
                        ' These conversions sit outside the per-credit Try. If one fails, the
                        ' outer Catch ends the whole loop, and neither the summary nor the reload
                        ' runs.
                        Dim numcliente As Integer = drw("cliente")
                        Dim ivaintereses As Decimal = drw("IVAIntereses")
                        Dim clientes As List(Of CLS_ClienteInfo) = (New CLS_ClienteBAL).FindBy(New CLS_ClienteInfo With {.Id = numcliente})

                        ' A credit whose client is not found is skipped silently. It is neither
                        ' counted nor listed in the error text.
                        If Not clientes Is Nothing AndAlso clientes.Count > 0 Then

                            Dim documentoINFO As New CLS_OperacionInfo
                            Dim documentoBAL As CLS_OperacionBAL
                            With documentoINFO
                                .ExpedidoEn = sucursal
                                .FormaPago = "PAGO EN UNA SOLA EXHIBICION"
                                ' ivaintereses is a percentage. For example, interes 1000 at 16
                                ' gives a tax Importe of 1000 * 0.16 = 160.
                                .Impuestos.Add(New CLS_ImpuestoInfo With {.Tasa = ivaintereses, .Importe = interes * (ivaintereses / 100)})
                                .MetodoPago = "EFECTIVO"
                                .Moneda = "MXN"
                                .Paridad = 1
                                .Receptor = clientes(0)
                                .Serie = serie
                                .Subtotal = interes
                                .TasaIva = ivaintereses
                                .TipoComprobante = tipocomprobanteINFO
                                ' This reads the tax just added at index 0, so Impuestos must be
                                ' filled first. With the example above, TotalIva is 160 and
                                ' TotalImporte is 1000 + 160 = 1160.
                                .TotalIva = .Impuestos(0).Importe
                                .TotalImporte = .Subtotal + .TotalIva
                                .Detalle.Add(New CLS_OperacionDetalleInfo With {.Cantidad = 1, .Descripcion = "Interes Normal", .Identificacion = "2", .Importe = interes, .Unidades = "MXN", .ValorUnitario = interes})
                            End With

                            documentoBAL = New CLS_OperacionBAL
                            Try
                                ' Save returns the new document id. If it returns zero or less,
                                ' the credit gets no book header, no UltimoCalculo update and no
                                ' count, and no error text is recorded for it.
                                Dim intid As Integer = documentoBAL.Save(serie, documentoINFO)
                                If intid > 0 Then
                                    Dim bookinfo As CLS_BookInfo = (New CLS_Book).GetBook(serie.BookId)
                                    Dim bookdocmGestor As New CLS_Book_Document(bookinfo)
                                    bookdocmGestor.SetNumDocto(intid)
                                    ' The header fields are written only when dtEnc holds a row
                                    ' after SetNumDocto. Even without that row,
                                    ' bookdocmGestor.Save still runs.
                                    If Not bookdocmGestor.dtEnc Is Nothing AndAlso bookdocmGestor.dtEnc.Rows.Count > 0 Then
                                        bookdocmGestor.dtEnc.Rows(0)("numerodecredito") = drw("Id")
                                        bookdocmGestor.dtEnc.Rows(0)("nombrecliente") = drw("nombre").ToString.Trim
                                        bookdocmGestor.dtEnc.Rows(0)("numerodecliente") = numcliente
                                        bookdocmGestor.dtEnc.Rows(0)("tipodecredito") = drw("tipocredito").ToString.Trim
                                        bookdocmGestor.dtEnc.Rows(0)("rfccridito") = clientes(0).Rfc
                                    End If
                                    bookdocmGestor.Save()
                                    ' Sets UltimoCalculo on the ticked loan only. It runs only after
                                    ' both saves succeed, and the cut-off date is written as MM/dd/yyyy.
                                    SqlHelper.ExecuteNonQuery(String.Format("update dbenc112 set UltimoCalculo = '{0}' where cliente = {1} and num_doc = {2} and num_doc > 0", Format(FechaCorteBarEditItem.EditValue, "MM/dd/yyyy"), numcliente, drw("Id")), CONFIG.SystemConnectionString)
                                    intcont += 1
                                End If
                            Catch ex As Exception
                                ' A failure on one credit is recorded and the loop moves on to the
                                ' next. Messages are appended one after another with no separator.
                                strerr &= String.Format("En el cliente [{0}]: {1}", numcliente, ex.Message)
                            End Try

                        End If
                    Next

                    ' intcont counts only the documents saved with a positive id.
                    Dim msg As String = String.Format("{0} se generaron correctamente. ", intcont)
                    If Not String.IsNullOrEmpty(strerr) Then
                        msg &= String.Format("{0}{0}Sin embargo se presentaron los siguientes errores: {0}{1}", vbNewLine, strerr)
                    End If
                    MessageBox.Show(msg, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Clearing the ticks and reloading shows the updated UltimoCalculo values and
                    ' prevents the same credits being generated twice by accident.
                    CheckMarchSelection.ClearSelection()
                    LoadData()
                Else
                    MessageBox.Show("Debe seleccionar los creditos de los cuales desea generar su prefactura para intereses.")
                End If
                ' This message is cleared straight away by the Finally block.
                SetProgramMessage("Ejecutando la verificacion de tablas...")
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub LoadData()
        Try
            ' Both the periodicity and the cut-off date are required. If either is missing, the
            ' method returns and the grid keeps its current data.
            If PeriodicidadBarEditItem.EditValue Is Nothing Then
                MessageBox.Show("Debe seleccionar la periodicidad")
                Exit Sub
            End If
            If FechaCorteBarEditItem.EditValue Is Nothing Then
                MessageBox.Show("Debe seleccionar la fecha de corte.")
                Exit Sub
            End If
            If Not PeriodicidadBarEditItem.EditValue Is Nothing Then
                SetProgramMessage("Cargando la información de los créditos...")
                CreditosDataset = New DataSet("Creditos")
                'Carga de los creditos que tienen intereses
                Dim sbsql As New Text.StringBuilder
                ' Id is num_doc cast to int and must stay the first column. The relation and the
                ' per-credit interest filter both rely on it.
                sbsql.AppendLine("select Convert(int, num_doc) as Id, tipocredito, periodicidad, nombre, observaciones, cliente, monto, mesesdeplazo, pagospormes, totaldepagos, rfc, ivaintereses, ultimocalculo")
                sbsql.AppendLine("from dbenc112")
                ' Single quotes in the periodicity text are doubled so they stay inside the string
                ' literal.
                sbsql.AppendLine(String.Format("where num_doc > 0 and Periodicidad = '{0}'", PeriodicidadBarEditItem.EditValue.ToString.Replace("'", "''")))

                Dim DataTableCreditos As DataTable = SqlHelper.ExecuteDatatable(sbsql.ToString, CONFIG.SystemConnectionString)
                DataTableCreditos.TableName = "Creditos"
                CreditosDataset.Tables.Add(DataTableCreditos)

                'Carga de los intereses detallados por credito
                Dim htparam As New Hashtable
                ' The stored procedure receives the raw EditValue objects, not formatted text.
                htparam.Add("@FINALDATE", FechaCorteBarEditItem.EditValue)
                htparam.Add("@PERIODICIDAD", PeriodicidadBarEditItem.EditValue)
                Dim dtSaldosXDia As DataTable = SqlHelper.GetTableFromStoredProcedure("usp_GET_SALDOXDIACREDITOS", htparam, CONFIG.SystemConnectionString)
                dtSaldosXDia.TableName = "Saldos"
                CreditosDataset.Tables.Add(dtSaldosXDia)
                ' The relation joins the first column of each table. By default it also adds
                ' constraints, so the credit Ids must be unique or Add throws, which the Catch
                ' below reports.
                CreditosDataset.Relations.Add(New DataRelation("Saldos", DataTableCreditos.Columns(0), dtSaldosXDia.Columns(0)))

                'Se arma la tabla final en base a la suma de los intereses diarios
                DataTableCreditos.Columns.Add("Interes", GetType(Decimal))
                For Each drwInt As DataRow In DataTableCreditos.Rows
                    ' Sums Interes over the balance rows whose CVEDEPARTAMENTO equals the credit
                    ' Id. For example, rows of 10.50 and 12.25 give 22.75. A credit with no
                    ' matching rows gets DBNull.
                    drwInt("Interes") = dtSaldosXDia.Compute("sum(Interes)", String.Format("CVEDEPARTAMENTO = {0}", drwInt(DataTableCreditos.Columns(0))))
                Next

                ' The grid is bound to the whole DataSet, with DataMember selecting the Creditos
                ' table.
                CreditosGridControl.DataSource = CreditosDataset
                CreditosGridControl.DataMember = "Creditos"
                CreditosGridControl.RefreshDataSource()
                CreditosGridView.BestFitColumns()
                ' The selection helper is attached to the grid view only once. Later loads just
                ' clear the existing ticks.
                If CheckMarchSelection Is Nothing Then
                    CheckMarchSelection = New WinForms.Common.GridCheckMarksSelection(CreditosGridView)
                Else
                    CheckMarchSelection.ClearSelection()
                End If

            End If
        Catch ex As Exception
            ' The prefix identifies which step failed, because this message box is the only
            ' report.
            MessageBox.Show(String.Format("LoadData: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' The first column serves as both display and value member, so EditValue is the periodicity
    ''' text itself. LoadData uses that text in its SQL filter and its stored procedure parameter.
    ''' </summary>
    Private Sub LoadPeridicidades()
        Try
            SetProgramMessage("Cargando las periodicidades...")

            Dim sbsql As New Text.StringBuilder
            sbsql.AppendLine("select Periodicidad from dbenc120 where num_doc > 0;")
            Dim dtdata As DataTable = SqlHelper.ExecuteDatatable(sbsql.ToString, CONFIG.SystemConnectionString)

            ' If no table comes back, the lookup keeps its previous data source.
            If Not dtdata Is Nothing Then
                PeriodicidadRepositoryItemLookUpEdit.DataSource = dtdata
                PeriodicidadRepositoryItemLookUpEdit.DisplayMember = dtdata.Columns(0).ColumnName
                PeriodicidadRepositoryItemLookUpEdit.ValueMember = dtdata.Columns(0).ColumnName
            End If


        Catch ex As Exception
            MessageBox.Show(String.Format("LoadPeriodicidades: {0}", ex.Message))
        End Try
    End Sub
End Class
End Namespace
