' Lists the vouchers issued in a chosen year and month and rebuilds pre-invoices from the rows the
' user checks. On the first activation the form fills in the current year and the Spanish month
' name. Search turns those values into numbers through GetMesNumber, loads the table through
' CLS_ComprobanteBAL and binds it sorted. Rebuild walks the checked rows, loads each full voucher,
' parses its XML and calls ReconstruirPrefactura once for each Concepto line that has an
' identifier. Each handler sets the inherited bEnableEvents flag to False while it runs and
' restores it in Finally, so a click that arrives during the work is ignored.
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports System.IO
Imports LORVAVEX.MINETRA.WinForms.Common
Imports DevExpress.XtraSplashScreen
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business


Public Class xFEP140010

    ''' <summary>
    ''' Created on the first activation over ReconstruirGridView. The rebuild handler reads its
    ''' checked rows and clears it afterwards, so it must exist before any rebuild click.
    ''' </summary>
    Private CheckMarkSelection As GridCheckMarksSelection

#Region "Events"

    Private Sub SearchBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick
        ' The Exit Sub lines below return from inside the Try, so they still pass through Finally,
        ' which restores events and the cursor after a validation failure too.
        If MyBase.bEnableEvents Then
            MyBase.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Dim mBAL_COM As New BusinessLayer.CLS_ComprobanteBAL
                Dim mYear As Int32 = CInt(Me.YearBarEditItem.EditValue)
                Dim mMonth As Int32 = GetMesNumber(Me.MonthBarEditItem.EditValue.ToString())

                ' Only the lower bound is checked: a year of 2008 or below is refused, and any
                ' later year is accepted.
                If mYear <= 2008 Then
                    MessageBox.Show("Especifique un año valido dentro del rango [2009-2050]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If

                ' GetMesNumber yields 0 for any name it does not know, for example "January", and
                ' such a name stops the search here.
                If mMonth <= 0 Then
                    MessageBox.Show("Especifique un mes dentro del rango [enero-diciembre]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If

                Dim dtData As DataTable = mBAL_COM.GetComprobantesEmitidosRecPreFac(mYear, mMonth)
                Dim dvData As New DataView(dtData)
                ' The grid is bound to a DataView rather than the table so that rows show ordered
                ' by series, then by folio number within each series.
                dvData.Sort = "FolioSeries,FolioNumber"

                Me.GridControl1.DataSource = dvData

            Catch ex As Exception
                MessageBox.Show(String.Format("SearchBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                MyBase.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If

    End Sub
    Private Sub ExitBarLargeButtonItem_ItemClick_1(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExitBarLargeButtonItem.ItemClick
        Me.Close()
    End Sub

    ''' <summary>
    ''' The counter counts successful ReconstruirPrefactura calls per Concepto line, not per
    ''' voucher: two checked vouchers with three identified lines each can report up to 6.
    ''' </summary>
    Private Sub ReconstruirBarLargeButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ReconstruirBarLargeButtonItem.ItemClick

        Dim mBAL_IoXML As New CLS_IoXMLBAL()
        Dim mBAL_ADD As New CLS_AddendaBAL()
        Dim dValueCurrent As Decimal = 0
        Dim smeca As String = ""
        Dim iFacturasReconstruidas As Integer

        If MyBase.bEnableEvents Then
            MyBase.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try

                ' With nothing checked the handler exits at once, yet the Finally block still
                ' shows the result box, reporting 0.
                If Me.CheckMarkSelection.SelectedCount = 0 Then
                    MessageBox.Show("No se ha seleccionado ninguna Factura para Reconstruir.")
                    Exit Sub
                Else
                    If Me.CheckMarkSelection.SelectedCount > 0 Then
                        If Not SplashScreenManager1.IsSplashFormVisible Then
                            SplashScreenManager1.ShowWaitForm()
                        End If
                        SplashScreenManager1.SetWaitFormCaption("Reconstruyendo Pre-facturas...")
                        For index As Integer = 0 To Me.CheckMarkSelection.SelectedCount - 1
                            ' Each column is read from the checked row's DataRowView, and the
                            ' numeric ones are converted to Integer implicitly. A non-numeric
                            ' value raises an exception that ends the whole loop.
                            Dim num_doc As Integer = TryCast(Me.CheckMarkSelection.GetSelectedRow(index), DataRowView).Item("num_doc")
                            Dim bookId As Integer = TryCast(Me.CheckMarkSelection.GetSelectedRow(index), DataRowView).Item("BookId")
                            Dim folioSeries As String = TryCast(Me.CheckMarkSelection.GetSelectedRow(index), DataRowView).Item("FolioSeries").ToString()
                            Dim operationId As Integer = TryCast(Me.CheckMarkSelection.GetSelectedRow(index), DataRowView).Item("OperationId").ToString()
                            Dim operationbookId As Integer = TryCast(Me.CheckMarkSelection.GetSelectedRow(index), DataRowView).Item("OperationBookId").ToString()
                            Dim oCFDIComprobanteBAL As New BusinessLayer.CLS_ComprobanteBAL()
                            Dim oCFDIComprobanteInfo As New CLS_ComprobanteInfo()

                            oCFDIComprobanteInfo.Id = num_doc
                            oCFDIComprobanteInfo.ComprobanteBookId = bookId
                            oCFDIComprobanteInfo.FolioSeries = folioSeries
                            ' Id, book and series identify the voucher. The returned object
                            ' replaces the partly filled one and carries the CFDXML text parsed
                            ' below.
                            oCFDIComprobanteInfo = oCFDIComprobanteBAL.GetComprobante(oCFDIComprobanteInfo)

                            'Eliminar la Addendas 
                            mBAL_ADD.RemoveAddendaNode(oCFDIComprobanteInfo)
                            ' Both removal calls act on the loaded record before its CFDXML is
                            ' read into the DataSet.
                            mBAL_IoXML.RemoveComplementosNode(oCFDIComprobanteInfo)
                            Dim strReader As StringReader = New StringReader(oCFDIComprobanteInfo.CFDXML)
                            Dim dstXML As DataSet = New DataSet()
                            ' ReadXml infers one table for each repeated element, so the voucher's
                            ' line items become the "Concepto" table, with their attributes as
                            ' columns.
                            dstXML.ReadXml(strReader)
                            SplashScreenManager1.SetWaitFormDescription("Espere por Favor..." & index + 1 & " de " & Me.CheckMarkSelection.SelectedCount)
                            ' If the XML has no Concepto element, the table lookup yields Nothing
                            ' and the loop throws. The Catch then stops processing of all
                            ' remaining vouchers.
                            For Each drw As DataRow In dstXML.Tables("Concepto").Rows
                                smeca = ""
                                ' Contains returns a Boolean; turning it into "True" or "False"
                                ' and back with CBool gives the same value.
                                If CBool(dstXML.Tables("Concepto").Columns.Contains("noIdentificacion").ToString()) Then
                                    smeca = drw("noIdentificacion").ToString()
                                End If

                                If CBool(dstXML.Tables("Concepto").Columns.Contains("valorUnitario").ToString()) Then
                                    dValueCurrent = Convert.ToDecimal(drw("valorUnitario").ToString())
                                End If
                                ' smeca and dValueCurrent are declared outside both loops; smeca is
                                ' cleared for each Concepto line, and dValueCurrent is used only
                                ' when the line has its valorUnitario column.
                                If dstXML.Tables("Concepto").Columns.Contains("valorUnitario") And Not (String.IsNullOrEmpty(smeca)) Then

                                    ' The result is compared with 1; any other value leaves the
                                    ' line uncounted and raises no error.
                                    If CInt(oCFDIComprobanteBAL.ReconstruirPrefactura(operationbookId, dValueCurrent, smeca, operationId)) = 1 Then
                                        iFacturasReconstruidas += 1
                                    End If
                                End If
                            Next
                        Next
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("{0}", ex.Message))
            Finally
                ' This block runs on success, on failure and on early exit alike, so the checks
                ' are cleared and the wait form is closed each time.
                Me.CheckMarkSelection.ClearSelection()
                If SplashScreenManager1.IsSplashFormVisible Then
                    SplashScreenManager1.CloseWaitForm()
                End If
                MyBase.bEnableEvents = True
                Me.Cursor = Cursors.Default
                ' Because this is shown from Finally, after an exception the count covers only the
                ' lines rebuilt before the failure.
                MsgBox("Pre-facturas Reconstruidas: " & iFacturasReconstruidas, vbOKOnly, "Reconstruidos")
            End Try
        End If
    End Sub

    Private Sub xFEP140010_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        ' bStart makes this setup run on the first activation only; later activations skip it.
        If MyBase.bStart Then
            MyBase.bStart = False
            If MyBase.bEnableEvents Then
                MyBase.bEnableEvents = False
                Me.Text = My.Resources.AssemblyName
                StatusMinetraXtraStatusBar.FormName = Me.Name
                Me.Cursor = Cursors.WaitCursor
                MyBase.Show()

                Try

                    Me.CheckMarkSelection = New LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection(Me.ReconstruirGridView)
                    ' Mostrar Valores default 
                    Me.YearBarEditItem.EditValue = Now.Year()
                    ' The month name is taken in Spanish, because GetMesNumber matches Spanish
                    ' names only.
                    Me.MonthBarEditItem.EditValue = LORVAVEX.PROCNASA.BusinessLayer.CLS_DateTime.GetMonthName_ESMX(Now.Month) ' MesEnLetras


                Catch ex As Exception
                    CLS_EventLog.WriteToEventLog(String.Format("xFEP140010_Activated: {0}", ex.Message), My.Resources.AssemblyName, EventLogEntryType.Error, "Application")
                    MessageBox.Show(ex.Message)
                Finally
                    Me.SetProgramMessage("")
                    Me.Cursor = Cursors.Default
                    MyBase.bEnableEvents = True
                End Try
            End If
        End If

    End Sub


#End Region

    ''' <summary>
    ''' Matching ignores case through ToLower. Only Spanish names map, plus "february" for 2, and
    ''' anything else returns 0, which the search handler rejects.
    ''' </summary>
    Private Function GetMesNumber(ByVal MesName As String) As Integer
        Select Case MesName.ToLower
            Case "enero" : Return 1
            Case "february", "febrero" : Return 2
            Case "marzo" : Return 3
            Case "abril" : Return 4
            Case "mayo" : Return 5
            Case "junio" : Return 6
            Case "julio" : Return 7
            Case "agosto" : Return 8
            Case "septiembre" : Return 9
            Case "octubre" : Return 10
            Case "noviembre" : Return 11
            Case "diciembre" : Return 12
            Case Else : Return 0
        End Select
    End Function

End Class
