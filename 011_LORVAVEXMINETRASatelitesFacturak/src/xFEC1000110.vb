' Loads payment receipts for a date range into a grid, checks each one's status with the SAT, and
' lets the user re-stamp the checked rows that are not valid. The search button fills the shared
' DataTable dt and binds it to GridControlPagos. ValidarPagosSAT then walks dt: it removes rows
' the SAT reports as VIGENTE or CANCELADO and sets Valido to False on rows whose stored
' comprobante gets any other answer. The stamp button reads the checked rows through
' TempGridCheckMarksSelection, rebuilds each invalid payment with GenerarPago and writes the new
' UUID, certificate and dates back into the row. Both buttons use the bEnableEvents flag to refuse
' re-entry while they run, and reset it, the wait form and the cursor in Finally.
Imports System.Xml
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.WinForms.Common

Public Class xFEC1000110
    ''' <summary>
    ''' The instance created here is replaced in Load by one bound to GridViewPagos, and that one
    ''' supplies SelectedCount and GetSelectedRow to the stamp button.
    ''' </summary>
    Private TempGridCheckMarksSelection As New GridCheckMarksSelection
    ''' <summary>
    ''' Written by each GenerarPago call, so it holds the header of the last payment built.
    ''' </summary>
    Public OperacionPago As CLS_OperacionInfo
    ''' <summary>
    ''' Shared by the search and ValidarPagosSAT. The grid is bound to this same table, so rows
    ''' removed or edited here appear in the grid after RefreshDataSource.
    ''' </summary>
    Private dt As DataTable
    ''' <summary>
    ''' Used by the stamp button and GenerarPago; the search handler declares a local of the same
    ''' name and uses that one instead.
    ''' </summary>
    Private RecepcionPagosBAL As New CLS_RecepcionPagosBAL
    ''' <summary>
    ''' Overwritten for each selected row with the payments parsed from that row's stored XML.
    ''' </summary>
    Private PagosList As New List(Of CLS_Pago)
    ''' <summary>
    ''' Cleared and refilled on every GenerarPago call with the operations of the payment's related
    ''' documents.
    ''' </summary>
    Public OperacionList As New List(Of CLS_OperacionInfo)


    Private Sub xFEC1000110_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Both ends default to today, so a search run without changes covers only the current day.
        DateEditFHAINI.EditValue = Now.Date
        DateEditFHAFIN.EditValue = Now.Date
        Me.FormNameBarStaticItem.Caption = Me.Name
        ' Binding the selection helper to GridViewPagos adds the check-mark column that the stamp
        ' button counts and reads.
        Me.TempGridCheckMarksSelection = New GridCheckMarksSelection(Me.GridViewPagos)
    End Sub

    Private Sub SimpleButtonBuscar_Click(sender As Object, e As EventArgs) Handles SimpleButtonBuscar.Click
        ' Re-entry guard: a second click while a search runs is ignored until Finally sets the
        ' flag back.
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            Try


                If Not Me.SplashScreenManager1.IsSplashFormVisible Then
                    Me.SplashScreenManager1.ShowWaitForm()
                End If
                SplashScreenManager1.SetWaitFormCaption("Espere por Favor...")
                SplashScreenManager1.SetWaitFormDescription("Cargando la información de los rangos de fecha...")
                Dim RecepcionPagosBAL As New CLS_RecepcionPagosBAL()
                ' CDate throws if either date editor is empty; the catch below shows the message,
                ' and Finally closes the wait form.
                Me.dt = RecepcionPagosBAL.GetComprobantesPagoByFechas(CDate(Me.DateEditFHAINI.EditValue), CDate(Me.DateEditFHAFIN.EditValue))
                ' The table is bound before validation, because ValidarPagosSAT removes and edits
                ' rows of this same table in place.
                Me.GridControlPagos.DataSource = dt

                SplashScreenManager1.SetWaitFormDescription("Validando pagos contra SAT...")
                ' ValidarPagosSAT's own Finally also sets bEnableEvents to True and restores the
                ' cursor, so the guard is released there before this handler's Finally runs.
                Me.ValidarPagosSAT()

                ' Needed so the grid shows rows removed and Valido values changed during
                ' validation.
                Me.GridControlPagos.RefreshDataSource()

            Catch ex As Exception
                MessageBox.Show(String.Format("SimpleButtonBuscar_Click: {0}", ex.Message))
            Finally
                If Me.SplashScreenManager1.IsSplashFormVisible Then
                    Me.SplashScreenManager1.CloseWaitForm()
                End If
                bEnableEvents = True
                Me.Cursor = System.Windows.Forms.Cursors.Default
            End Try
        End If
    End Sub


    ''' <summary>
    ''' For each row, looks up the stored comprobante by UUID and BookId, reads its total from the
    ''' CFD XML and asks the SAT for its status. For example, three rows answered VIGENTE, another
    ''' status and CANCELADO leave only the second row in the grid, with Valido set to False.
    ''' </summary>
    Private Sub ValidarPagosSAT()
        Try


            ' An empty result returns at once; Finally still runs and resets the guard and cursor.
            If Me.dt.Rows.Count = 0 Then
                Exit Sub

            End If

            If Me.dt.Rows.Count > 0 Then
                Dim RowsToDelete As New List(Of DataRow)

                Dim Pos As Integer = 0
                Dim ErrorFila As String = ""
                ' Each row has its own Try, so one bad row does not stop the others from being
                ' checked.
                For Each drow As DataRow In dt.Rows
                    Try

                    Pos = Pos + 1
                    SplashScreenManager1.SetWaitFormDescription(String.Format("Validando pagos contra SAT  {0} de {1}", Pos, dt.Rows.Count))
                    ' A DBNull or non-numeric value here throws; that row keeps its Valido and
                    ' the first such error is shown after the loop.
                    Dim ComprobanteId As Integer = drow("OperationId")

                    Dim m_Book As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                    Dim Ejercicio As Integer = drow("OperationBookId")
                    Dim FolioSeries As String = drow("FolioSeries")
                    Dim Uuid As String = drow("UUID")
                    Dim BookId As String = drow("BookId")
                    Dim ComprobanteBAL2 As New CLS_ComprobanteBAL
                    Dim MyComprobante As New CLS_ComprobanteInfo
                    MyComprobante.Id = ComprobanteId
                    MyComprobante.ComprobanteBookId = Ejercicio
                    MyComprobante.FolioSeries = FolioSeries
                    ' Lookup is by UUID and BookId; CInt throws on a non-numeric BookId, which the
                    ' row catch records.
                    MyComprobante = ComprobanteBAL2.GetComprobante2(Uuid, CInt(BookId))

                    ' A missing comprobante or an Id of 0 skips the SAT query, so that row stays
                    ' in the grid with its Valido unchanged.
                    If MyComprobante IsNot Nothing AndAlso MyComprobante.Id > 0 Then
                        Dim YaEstaEnSAT As Boolean = False

                        Dim doc As XmlDocument = New XmlDocument()
                        Dim dataSet As DataSet = New DataSet()
                        doc.LoadXml(MyComprobante.CFDXML)
                        Dim reader As XmlNodeReader = New XmlNodeReader(doc)
                        ' ReadXml infers tables from the CFD XML, and the total is read from the
                        ' first row of the first inferred table.
                        dataSet.ReadXml(reader)
                        Dim SourceTable2 As DataTable = New DataTable
                        SourceTable2 = dataSet.Tables(0)
                        ' The text is converted to Decimal with the current culture; a non-numeric
                        ' total throws and is caught per row.
                        Dim ComprobanteTotal As Decimal = SourceTable2.Rows(0).Item("total").ToString
                        Dim Resultado As String = ComprobanteBAL2.EstatusAnteSAT(MyComprobante.EmisorRFC, MyComprobante.ReceptorRfc, ComprobanteTotal, MyComprobante.UUID)
                        ' Only these two answers count as the comprobante being known to the SAT;
                        ' the row is removed later rather than now.
                        If Resultado = "VIGENTE" Or Resultado = "CANCELADO" Then
                            YaEstaEnSAT = True
                            RowsToDelete.Add(drow)
                        End If

                        If YaEstaEnSAT = False Then
                            ' Only rows with a found comprobante and any other SAT answer are
                            ' marked invalid, which lets the stamp button pick them up.
                            drow("Valido") = False
                        End If


                    End If

                    Catch exFila As Exception
                        ' Only the first row error is kept, so the user sees one message after the
                        ' loop, however many rows failed.
                        If ErrorFila = "" Then ErrorFila = exFila.Message
                    End Try
                Next
                ' Removal waits until the loop ends, because removing rows from dt.Rows during For
                ' Each would break the enumeration.
                For Each MyRow As DataRow In RowsToDelete
                    dt.Rows.Remove(MyRow)
                Next
                If ErrorFila <> "" Then MessageBox.Show(ErrorFila, "Informacion ", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion ", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' This Finally runs both when the method returns early and at the end of the normal
            ' run, resetting the guard and cursor.
            Me.SetProgramMessage("")


            bEnableEvents = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try

    End Sub


    Private Sub xFEC1000110_Activated(sender As Object, e As EventArgs) Handles Me.Activated


    End Sub


    ''' <summary>
    ''' Re-stamps each checked row whose Valido is False; checked rows already marked valid are
    ''' skipped without a message.
    ''' </summary>
    Private Sub BarButtonItemTimbrar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemTimbrar.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            Try
                ' Exit Sub inside the Try still runs Finally, so the guard and cursor are
                ' restored.
                If Me.TempGridCheckMarksSelection.SelectedCount = 0 Then
                    MessageBox.Show("No se ha seleccionado ninguna Factura para Validar.")
                    Exit Sub
                End If
                If Me.TempGridCheckMarksSelection.SelectedCount > 0 Then

                    If Not Me.SplashScreenManager1.IsSplashFormVisible Then
                        Me.SplashScreenManager1.ShowWaitForm()
                    End If
                    SplashScreenManager1.SetWaitFormCaption("Espere por Favor...")

                    Dim m_Pago As New CLS_Pago
                    Dim ComprobanteBAL As New CLS_ComprobanteBAL()
                    Dim m_ComprobanteInfo As New CLS_ComprobanteInfo()
                    Dim Errores As New List(Of String)

                    For i As Integer = 0 To Me.TempGridCheckMarksSelection.SelectedCount - 1
                        SplashScreenManager1.SetWaitFormDescription(String.Format("Re-Timbrando Pago..{0} de {1}.", i + 1, Me.TempGridCheckMarksSelection.SelectedCount))
                        ' Each row has its own Try so one failing payment does not stop the rest.
                        ' A failed row keeps its old values and is listed in the closing message.
                        Try
                            Dim CheckStatus As Boolean = False
                            ' CBool throws on a DBNull Valido; the row catch lists that payment as
                            ' an error.
                            CheckStatus = CBool(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), System.Data.DataRowView)("Valido"))

                            If CheckStatus = False Then
                                Dim m_ComprobanteInfo2 As New CLS_ComprobanteInfo
                                Dim ComprobanteId As Integer = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), System.Data.DataRowView)("OperationId"))
                                Dim m_Book As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                                Dim Ejercicio As Integer = CInt(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), System.Data.DataRowView)("OperationBookId"))
                                Dim FolioSeries As String = CStr(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), System.Data.DataRowView)("FolioSeries"))
                                Dim Uuid As String = CStr(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), System.Data.DataRowView)("UUID"))
                                Dim BookId As String = CStr(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), System.Data.DataRowView)("BookId"))
                                Dim InvoiceDate As Date = CDate(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), System.Data.DataRowView)("InvoiceDate"))

                                m_ComprobanteInfo.Id = ComprobanteId
                                m_ComprobanteInfo.ComprobanteBookId = Ejercicio
                                m_ComprobanteInfo.FolioSeries = FolioSeries
                                ' This is the same UUID and BookId lookup used during validation.
                                ' The grid's InvoiceDate is then set on the returned object, so
                                ' that date goes into GenerarPago.
                                m_ComprobanteInfo = ComprobanteBAL.GetComprobante2(Uuid, CInt(BookId))
                                m_ComprobanteInfo.InvoiceDate = InvoiceDate
                                Dim m_Operacion As New CLS_OperacionInfo
                                ' The payments parsed from the stored CFD XML are what GenerarPago
                                ' turns into the new document.
                                PagosList = RecepcionPagosBAL.GetListPagosFromXML(m_ComprobanteInfo.CFDXML)
                                m_ComprobanteInfo2 = GenerarPago(PagosList, m_ComprobanteInfo)
                                ' A Nothing result or an empty UUID leaves the row unchanged and
                                ' is listed as an error; an exception lands in the catch below,
                                ' and the loop moves on.
                                If m_ComprobanteInfo2 IsNot Nothing And String.IsNullOrEmpty(m_ComprobanteInfo2.UUID) = False Then

                                    ' Writing through the DataRowView updates the row in dt;
                                    ' RefreshDataSource after the loop shows the new values.
                                    CType(TempGridCheckMarksSelection.GetSelectedRow(i), System.Data.DataRowView)("Valido") = True
                                    CType(TempGridCheckMarksSelection.GetSelectedRow(i), System.Data.DataRowView)("UUID") = m_ComprobanteInfo2.UUID
                                    CType(TempGridCheckMarksSelection.GetSelectedRow(i), System.Data.DataRowView)("CertificateSerialNumber") = m_ComprobanteInfo2.CertificateSerialNumber
                                    CType(TempGridCheckMarksSelection.GetSelectedRow(i), System.Data.DataRowView)("InvoiceDate") = m_ComprobanteInfo2.InvoiceDate
                                    CType(TempGridCheckMarksSelection.GetSelectedRow(i), System.Data.DataRowView)("FechaTimbrado") = m_ComprobanteInfo2.FechaTimbrado
                                Else
                                    ' Example message: "Pago 2 (A-15): no se obtuvo UUID", where 2
                                    ' is the position among the selected rows.
                                    Errores.Add(String.Format("Pago {0} ({1}): no se obtuvo UUID", i + 1, FolioSeries))
                                End If

                            End If


                        Catch ex As Exception
                            Errores.Add(String.Format("Pago {0}: {1}", i + 1, ex.Message))
                        End Try

                    Next

                    ' One summary box is shown at the end, listing every per-row failure collected
                    ' in Errores.
                    If Errores.Count = 0 Then
                        MessageBox.Show("Proceso de Re-Timbrado Finalizado", "Re-Timbrar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBox.Show("Proceso de Re-Timbrado Finalizado con errores:" & Environment.NewLine & String.Join(Environment.NewLine, Errores), "Re-Timbrar", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If

                    Me.GridControlPagos.RefreshDataSource()


                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("BarButtonItemTimbrar_ItemClick: {0}", ex.Message))
            Finally
                If Me.SplashScreenManager1.IsSplashFormVisible Then
                    Me.SplashScreenManager1.CloseWaitForm()
                End If
                bEnableEvents = True
                Me.Cursor = System.Windows.Forms.Cursors.Default
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Any exception is passed on to the caller, which lists it as a failed re-stamp.
    ''' </summary>
    Private Function GenerarPago(ByVal ListaPagos As List(Of CLS_Pago), ByVal m_ComprobanteInfo As CLS_ComprobanteInfo) As CLS_ComprobanteInfo
        Try


            ' Builds the operation list from every related document of every payment. For each one
            ' it looks up the stored comprobante by document UUID, the series by its serie, and
            ' then the operation; operations that come back Nothing are left out.
            Dim SerieBAL2 As New CLS_SerieBAL()
            Dim OperacionBAL2 As CLS_OperacionBAL
            OperacionBAL2 = New CLS_OperacionBAL()

            Dim ComprobanteBAL2 As New CLS_ComprobanteBAL



            ' OperacionList is cleared first, so each payment takes the operations of its own
            ' related documents.
            OperacionList.Clear()
            If OperacionList Is Nothing OrElse OperacionList.Count <= 0 Then

                For Each DocMyPago As CLS_Pago In ListaPagos

                    For Each DoctoRel As CLS_DoctoRelacionado In DocMyPago.Documentos
                        Dim m_OperacionInfo2 As New CLS_OperacionInfo
                        Dim mySerie As New CLS_SerieInfo
                        Dim m_ComprobanteInfo2 As New CLS_ComprobanteInfo
                        m_ComprobanteInfo2 = ComprobanteBAL2.GetComprobanteByUUID(DoctoRel.IdDocumento)
                        mySerie = SerieBAL2.GetSeriesBySerie(DoctoRel.Serie)

                        m_OperacionInfo2 = OperacionBAL2.GetOperacion(mySerie, m_ComprobanteInfo2.OperationId)
                        If m_OperacionInfo2 IsNot Nothing Then
                            OperacionList.Add(m_OperacionInfo2)
                        End If
                    Next
                Next

            End If

            ' Header data comes from the first related operation. If no operation was found,
            ' OperacionList(0) throws and the exception reaches the caller.
            OperacionPago = RecepcionPagosBAL.CreateOperacionPago(OperacionList(0).ExpedidoEn.CodigoPostal, OperacionList(0).Receptor.Rfc, OperacionList(0).Receptor.RazonSocial, OperacionList(0).ResidenciaFiscal, OperacionList(0).NumRegIdTrib, "", "", Nothing, m_ComprobanteInfo.FolioSeries)

            ' The receiver is overwritten with the stored comprobante's RFC and name, so the new
            ' payment keeps the original receiver rather than the first operation's.
            OperacionPago.Receptor.Rfc = m_ComprobanteInfo.ReceptorRfc
            OperacionPago.Receptor.RazonSocial = m_ComprobanteInfo.ReceptorName

            ' Builds the CFD from the header, the payments converted to CFD payment form, and the
            ' original comprobante; the caller judges success by the UUID on the result.
            Dim ComprobanteInfo3 As CLS_ComprobanteInfo = RecepcionPagosBAL.CreateCfdWithLorvavexLibrary2(OperacionPago, RecepcionPagosBAL.ConvertPagotoCFDPago(ListaPagos), Nothing, m_ComprobanteInfo)



            Return ComprobanteInfo3
        Catch ex As Exception
            ' Throw without an argument rethrows the same exception with its stack trace intact.
            Throw
        End Try
    End Function


End Class
