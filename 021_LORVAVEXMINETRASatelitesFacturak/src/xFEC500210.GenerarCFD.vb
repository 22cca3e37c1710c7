' Handles the toolbar commands of a grid of pre-invoices: generating a CFD for one checked row,
' editing its addenda, previewing it, deleting pre-invoices and unmarking their source rows, and
' importing CSV files from the configured input directory. Each row-based handler reads "num_doc"
' and "serie" from the rows checked in TempGridCheckMarksSelection. It then resolves the series,
' its comprobante type and the operation through the business-layer classes before acting. The
' handlers share the check-mark selection, XtraProgressControl1 and the configuration objects
' RenvovikOnQConfigInfo and GeneralConfig. Most of them end by clearing the selection and calling
' InitData, so the grid is rebuilt from the database after every action.
Imports System.Math
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.Common
Imports System.Drawing.Drawing2D
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CFD
Imports DevExpress.XtraEditors
Imports LORVAVEX.PROCNASA.Funciones
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.Datatype

Partial Public Class xFEC500210
    Inherits DevExpress.XtraEditors.XtraForm

#Region "Declarations"
#End Region

    ''' <summary>
    ''' Generates the CFD for the single checked pre-invoice. It picks the emission date and the
    ''' print choice, then loads the series and operation. It then generates on the default
    ''' connection, or on two company connections when one invoice spans more than one legal entity.
    ''' Every exit path, including the early Exit Sub calls, runs the Finally block, which hides the
    ''' progress bar, clears the checks and reloads the grid.
    ''' </summary>
    Private Sub bbtnCFD_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnCFD.ItemClick
        Try
            ' Together with the next guard, this leaves exactly one checked row, so the loop below
            ' runs once.
            If TempGridCheckMarksSelection.SelectedCount = 0 Then
                MessageBox.Show("No ha seleccionado ninguna Pre-factura para Generar")
                Exit Sub
            End If
            If TempGridCheckMarksSelection.SelectedCount > 1 Then
                MessageBox.Show("Favor de seleccionar solo una Pre-factura para Generar")
                Exit Sub
            End If

            ' Configuration is reloaded on every click, so the date-dialog flag read next reflects
            ' what is stored at this moment.
            GeneralConfig = GeneralConfigBAL.LoadGeneralConfiguracion

            Dim strSerie As String
            Dim intNumDoc As Integer

            Dim fecha_emision As DateTime
            Dim result As DialogResult
            ' When the dialog is shown, its DialogResult gates all generation: any result other
            ' than OK skips the whole generation block, and the selected date is then unused.
            If GeneralConfig.MostrarFhaGenerarCFD Then
                Dim FechaGenDialog As New xFEC520010
                result = FechaGenDialog.ShowDialog(Me)
                fecha_emision = FechaGenDialog.SelectedDate
                FechaGenDialog.Dispose()
            Else
                ' Without the dialog the run counts as confirmed and the current time becomes the
                ' emission date.
                result = Windows.Forms.DialogResult.OK
                fecha_emision = DateTime.Now
            End If

            Dim OperacionBAL As CLS_OperacionBAL
            Dim OperacionInfo As CLS_OperacionInfo
            Dim ComprobanteInfo As CLS_ComprobanteInfo

            Dim SerieBAL As CLS_SerieBAL
            Dim SerieInfo As CLS_SerieInfo

            Dim TipoComprobanteBAL As CLS_TipoComprobanteBAL
            Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo
            Dim AddendaInfo As CLS_AddendaInfo

            Dim bImprimirFact As Boolean = False


            ' 0 prints always, 1 asks once for the run, 2 never prints; any other value leaves
            ' printing off. The question comes before the date result is checked, so it is asked
            ' even when the dialog was cancelled.
            Select Case RenvovikOnQConfigInfo.ImprimirFactura
                Case 0  'Siempre
                    bImprimirFact = True
                Case 1  'Preguntar
                    If MsgBox("Favor de confirmar la impresión de la factura.", MsgBoxStyle.YesNo, "Facturak") = MsgBoxResult.Yes Then bImprimirFact = True
                Case 2  'Nunca
                    bImprimirFact = False
            End Select


            If result = Windows.Forms.DialogResult.OK Then

                XtraProgressControl1.Visible = True
                XtraProgressControl1.BringToFront()
                XtraProgressControl1.Reset()
                ' MaxValue equals the selected count, which the guards above fix at 1, so one
                ' PerformStep fills the bar.
                XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
                ' Lets the progress control paint before the blocking database work starts.
                Application.DoEvents()


                Dim SerieInfoAdd As CLS_SerieInfo = Nothing
                Dim SerieInfoIC As CLS_SerieInfo = Nothing

                Dim oDatabaseConnectionBAL As New CLS_DatabaseConnection
                Dim oDatabaseConnectionInfo As List(Of CLS_DatabaseConnectionInfo) = Nothing
                ' Connections are only loaded in multi-company mode; in single-company mode the
                ' list stays Nothing and is never read.
                If RenvovikOnQConfigInfo.FacturaMasDeUnaRazonSocial Then
                    oDatabaseConnectionInfo = oDatabaseConnectionBAL.FindBy(New CLS_DatabaseConnectionInfo With {.ProgramName = "Facturak", .ProgramSectionName = "OnQ"})
                End If

                For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1

                    ' A DBNull or non-numeric value in these columns throws, and the outer handler
                    ' shows its message.
                    intNumDoc = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("num_doc"), Integer)
                    strSerie = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("serie"), String)

                    OperacionBAL = New CLS_OperacionBAL
                    SerieBAL = New CLS_SerieBAL
                    TipoComprobanteBAL = New CLS_TipoComprobanteBAL
                    SerieInfo = SerieBAL.GetSeriesBySerie(strSerie)

                    ' A series flagged to omit invoicing only shows a message; with one row
                    ' nothing else runs before Finally.
                    If SerieInfo.OmitirFactura Then
                        MessageBox.Show("Esta serie no está configurada para generar facturas.")
                        Continue For
                    End If
                    TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(SerieInfo.OperationType)

                    ' The loaded operation gets the chosen emission date and the comprobante type
                    ' resolved from the series, replacing whatever it carried.
                    OperacionInfo = OperacionBAL.GetOperacion(SerieInfo, intNumDoc)
                    OperacionInfo.InvoiceDate = fecha_emision
                    OperacionInfo.TipoComprobante = TipoComprobanteInfo

                    ' For credit notes, it looks for comprobantes of the Anticipos operation type
                    ' issued to the same RFC whose EstatusRelacion is null or 0. If any exist,
                    ' answering No aborts the whole click; Finally still runs.
                    If TipoComprobanteInfo.TipoOperacion = TipoOperacion.NotaCredito Then
                        Dim ComprobanteBAL As New CLS_ComprobanteBAL
                        Dim whereFilter As String = "isnull(EstatusRelacion,0) = 0"
                        Dim dtComprobantes As DataTable = ComprobanteBAL.GetComprobantesEmitidos33Table(OperacionInfo.Receptor.Rfc, CONFIG.DbSystem, TipoOperacion.Anticipos, whereFilter)
                        If Not IsNothing(dtComprobantes) AndAlso dtComprobantes.Rows.Count > 0 Then
                            If MessageBox.Show(String.Format("Existen anticipos sin relacionar con el RFC {0}.{1}¿Desea continuar con la generación del CFD?", OperacionInfo.Receptor.Rfc, vbNewLine), "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                                Exit Sub
                            End If
                        End If
                    End If

                    ComprobanteInfo = New CLS_ComprobanteInfo
                    ' The addenda is chosen by receptor RFC, operation type and order number. It
                    ' is passed to the main and first-company CFDs but not to the counterpart one.
                    AddendaInfo = CLS_Addenda.SelectAddenda(OperacionInfo.Receptor.Rfc, OperacionInfo.TipoComprobante.TipoOperacion, OperacionInfo.NumeroOrden)


                    ' The receptor's RFC, business name, municipality and state must all be
                    ' non-empty; otherwise nothing is generated and the informational message
                    ' below names the num_doc.
                    If Not String.IsNullOrEmpty(OperacionInfo.Receptor.Rfc) AndAlso _
                        Not String.IsNullOrEmpty(OperacionInfo.Receptor.RazonSocial) AndAlso _
                        Not String.IsNullOrEmpty(OperacionInfo.Receptor.DomicilioFical.Municipio) AndAlso _
                        Not String.IsNullOrEmpty(OperacionInfo.Receptor.DomicilioFical.Estado) Then

                        If Not RenvovikOnQConfigInfo.FacturaMasDeUnaRazonSocial Then
                            ' Single-company path: the CFD is created on the default connection,
                            ' then printed according to bImprimirFact and always mailed.
                            ComprobanteInfo = OperacionBAL.CreateCfdWithLorvavexLibrary2(OperacionInfo, AddendaInfo)

                            Dim bCfdComprobanteBAL As New CLS_ComprobanteBAL With {.ConnectionString = CONFIG.SystemConnectionString}
                            Dim print As Integer = bCfdComprobanteBAL.PrintAndSendByMail(ComprobanteInfo, bImprimirFact, True)
                            ' A non-zero ExtraNumerico8 on the operation makes this call also
                            ' generate a credit note from it, using the same print choice.
                            If OperacionInfo.ExtraNumerico8 <> 0 Then
                                bCfdComprobanteBAL.GeneraNotaCredito(OperacionInfo, bImprimirFact, RenvovikOnQConfigInfo)
                            End If
                            ' A positive result sets IsGenerated on the bound row; InitData in
                            ' Finally then reloads the grid from the database.
                            If print > 0 Then
                                TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("IsGenerated") = 1
                            End If
                        Else
                            ' The first company uses connection 0 and the IC counterpart
                            ' connection 1. Without two configured OnQ connections the exception
                            ' below ends generation, and its message reaches the user through
                            ' the outer handler.
                            If oDatabaseConnectionInfo IsNot Nothing AndAlso oDatabaseConnectionInfo.Count > 1 Then
                                ' Both series lookups use the operation's FolioSerie, not the
                                ' grid's serie column, each against its own company connection.
                                SerieBAL = New CLS_SerieBAL With {.ConnectionString = oDatabaseConnectionBAL.GetConnectionString(oDatabaseConnectionInfo(0))}
                                SerieInfoAdd = SerieBAL.GetSeriesBySerie(OperacionInfo.FolioSerie)

                                SerieBAL = New CLS_SerieBAL With {.ConnectionString = oDatabaseConnectionBAL.GetConnectionString(oDatabaseConnectionInfo(1))}
                                SerieInfoIC = SerieBAL.GetSeriesBySerie(OperacionInfo.FolioSerie)

                                Dim OperacionBALAdd As New CLS_OperacionBAL With {.ConnectionString = oDatabaseConnectionBAL.GetConnectionString(oDatabaseConnectionInfo(0))}

                                ' The matching operation in the first company is found from the
                                ' current operation; an Id of 0 or Nothing means no match, and
                                ' that company is skipped without a message.
                                Dim OperacionInfoAdd As CLS_OperacionInfo = OperacionBALAdd.GetOperacionByNumeroControl(SerieInfoAdd, OperacionInfo)
                                If OperacionInfoAdd IsNot Nothing AndAlso OperacionInfoAdd.Id > 0 Then
                                    OperacionInfoAdd.InvoiceDate = fecha_emision
                                    OperacionInfoAdd.TipoComprobante = TipoComprobanteInfo
                                    ComprobanteInfo = OperacionBALAdd.CreateCfdWithLorvavexLibrary2(OperacionInfoAdd, AddendaInfo)

                                    Dim bCfdComprobanteBAL As New CLS_ComprobanteBAL With {.ConnectionString = oDatabaseConnectionBAL.GetConnectionString(oDatabaseConnectionInfo(0))}
                                    ' In multi-company mode every CFD is both printed and mailed,
                                    ' regardless of the print choice made above.
                                    bCfdComprobanteBAL.PrintAndSendByMail(ComprobanteInfo, True, True)
                                End If

                                OperacionBALAdd = New CLS_OperacionBAL With {.ConnectionString = oDatabaseConnectionBAL.GetConnectionString(oDatabaseConnectionInfo(1))}

                                Dim OperacionInfoIC As CLS_OperacionInfo = OperacionBALAdd.GetOperacionByNumeroControl(SerieInfoIC, OperacionInfo)
                                If OperacionInfoIC IsNot Nothing AndAlso OperacionInfoIC.Id > 0 Then
                                    OperacionInfoIC.InvoiceDate = fecha_emision
                                    OperacionInfoIC.TipoComprobante = TipoComprobanteInfo
                                    Dim oComprobanteICInfo As CLS_ComprobanteInfo
                                    ' The counterpart CFD is created without an addenda argument.
                                    oComprobanteICInfo = OperacionBALAdd.CreateCfdWithLorvavexLibrary2(OperacionInfoIC)

                                    Dim bCfdComprobanteBAL As New CLS_ComprobanteBAL With {.ConnectionString = oDatabaseConnectionBAL.GetConnectionString(oDatabaseConnectionInfo(1))}
                                    bCfdComprobanteBAL.PrintAndSendByMail(oComprobanteICInfo, True, True)
                                End If

                                ' Marked generated on the default connection after both attempts,
                                ' even when neither company had a matching operation.
                                OperacionInfo.IsGenerated = True
                                OperacionBAL.UpdateStatusGenerado(OperacionInfo)
                            Else
                                Throw New Exception("No se han configurado las conexiones a los proyectos de facturak.")
                            End If

                        End If

                        Dim tipCompBal As New CLS_TipoComprobanteBAL

                        ' Runs for Ingreso comprobantes whose relation type code is "07". In
                        ' multi-company mode ComprobanteInfo is the first company's CFD, or the
                        ' empty instance created above when that company had no match.
                        If tipCompBal.GetTipoComprobante(SerieInfo.OperationType).TipoCfd = TypeCFD.Ingreso AndAlso OperacionInfo.TipoRelacionCFDIRelacionado = "07" Then
                            Dim NotaDocumentoBalance As New CLS_DocumentoRelacionBAL
                            Dim NotaInfoBalance As New CLS_OperacionInfo

                            ' The relation status is set on the comprobante before the balancing
                            ' note is built from it.
                            NotaDocumentoBalance.SetEstatusRelacion(ComprobanteInfo, True)
                            NotaInfoBalance = NotaDocumentoBalance.CreateNotaByComprobante(ComprobanteInfo)
                            Dim oNotaCompInfo As CLS_ComprobanteInfo = OperacionBAL.CreateCfdWithLorvavexLibrary2(NotaInfoBalance, AddendaInfo)
                            If oNotaCompInfo IsNot Nothing Then
                                Dim bCfdComprobanteBAL As New CLS_ComprobanteBAL With {.ConnectionString = CONFIG.SystemConnectionString}
                                ' Both flags set prints and mails, only sending mails without
                                ' printing, only printing prints without mailing; with neither set
                                ' the note is created but not dispatched.
                                If gGeneralConfig.SeEnviaAlGenerar = True Or gGeneralConfig.SeImprimeAlGenerar Then

                                    If GeneralConfig.SeEnviaAlGenerar And gGeneralConfig.SeImprimeAlGenerar Then
                                        bCfdComprobanteBAL.PrintAndSendByMail(oNotaCompInfo, True, True)
                                    ElseIf gGeneralConfig.SeEnviaAlGenerar Then
                                        bCfdComprobanteBAL.PrintAndSendByMail(oNotaCompInfo, False, True)
                                    Else
                                        bCfdComprobanteBAL.PrintAndSendByMail(oNotaCompInfo, True, False)
                                    End If
                                End If
                            End If
                        End If

                        ' One step fills the bar, since MaxValue is the single selected row.
                        XtraProgressControl1.PerformStep()
                        Application.DoEvents()
                        XtraProgressControl1.Visible = False
                    Else
                        MessageBox.Show(String.Format("No se puede generar CFD con ID {0} por falta de datos", intNumDoc), "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                Next
            End If

        Catch ex As Exception
            ' Shows an empty string when the exception carries no message.
            MessageBox.Show(If(ex.Message, ""))
        Finally
            ' Runs on every path, including validation exits and a No answer, so the grid is
            ' always reloaded and the checks cleared.
            XtraProgressControl1.Visible = False
            TempGridCheckMarksSelection.ClearSelection()
            InitData()
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the form's controls centred whenever the form size changes.
    ''' </summary>
    Private Sub xFEC500010_Resize(sender As System.Object, e As System.EventArgs) Handles Me.Resize
        CenterControls()
    End Sub

    ''' <summary>
    ''' Opens the addenda editor for the first checked row. bEnableEvents blocks re-entry while the
    ''' work runs and is restored in Finally along with the cursor. The operation is loaded as for
    ''' generation, with the comprobante type attached but no emission date. With nothing checked,
    ''' no editor opens.
    ''' </summary>
    Private Sub AddendaBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AddendaBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                If TempGridCheckMarksSelection IsNot Nothing Then
                    If TempGridCheckMarksSelection.SelectedCount > 0 Then
                        Dim intNumDoc As Integer = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc"), Integer)
                        Dim strSerie As String = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie"), String)
                        Dim SerieInfo As CLS_SerieInfo = New CLS_SerieBAL().GetSeriesBySerie(strSerie)
                        Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo = New CLS_TipoComprobanteBAL().GetTipoComprobante(SerieInfo.OperationType)
                        Dim OperacionInfo As CLS_OperacionInfo = New CLS_OperacionBAL().GetOperacion(SerieInfo, intNumDoc)
                        OperacionInfo.TipoComprobante = TipoComprobanteInfo
                        Dim AddendaInfo As CLS_AddendaInfo = CLS_Addenda.SelectAddenda(OperacionInfo.Receptor.Rfc, OperacionInfo.TipoComprobante.TipoOperacion, OperacionInfo.NumeroOrden)
                        CLS_Addenda.PerformAddendaEditForm(OperacionInfo, AddendaInfo)
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("ExportExcelBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                TempGridCheckMarksSelection.ClearSelection()
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Previews only the first checked row, using the current time as invoice date. The progress
    ''' bar is shown and hidden around the work, and both the try body and Finally hide it and clear
    ''' the checks.
    ''' </summary>
    Private Sub PrintPreviewBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintPreviewBarLargeButtonItem.ItemClick
        Try
            Dim OperacionBAL As New CLS_OperacionBAL
            Dim SerieBAL As New CLS_SerieBAL
            Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL

            XtraProgressControl1.Visible = True
            XtraProgressControl1.BringToFront()
            XtraProgressControl1.Reset()
            XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
            Application.DoEvents()

            If TempGridCheckMarksSelection.SelectedCount > 0 Then
                Dim intNumDoc As String = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc"), String)
                Dim strSerie As String = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie"), String)

                Dim SerieInfo As CLS_SerieInfo = SerieBAL.GetSeriesBySerie(strSerie)
                Dim TipoComprobanteInfo As CLS_TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(SerieInfo.OperationType)

                Dim OperacionInfo As CLS_OperacionInfo = OperacionBAL.GetOperacion(SerieInfo, intNumDoc)
                OperacionInfo.InvoiceDate = Now
                OperacionInfo.TipoComprobante = TipoComprobanteInfo

                ' The preview selector receives the operation together with its series and
                ' comprobante type, so the preview uses the same series-derived type as
                ' generation.
                CLS_FacturaPreview.ShowPreviewSelector(OperacionInfo, SerieInfo, TipoComprobanteInfo)

                XtraProgressControl1.PerformStep()
                Application.DoEvents()

            End If

            XtraProgressControl1.Visible = False
            TempGridCheckMarksSelection.ClearSelection()

        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        Finally
            XtraProgressControl1.Visible = False
            TempGridCheckMarksSelection.ClearSelection()
        End Try
    End Sub

    Private Sub bbtnAutoFilter_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnAutoFilter.ItemClick
        Try

            ' Opens the grid's find panel for text search over the rows.
            GridView1.ShowFindPanel()

        Catch ex As Exception
            MessageBox.Show("bbtnAutoFilter_ItemClick : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes every checked pre-invoice after one confirmation for the whole batch. For each row
    ''' it deletes the operation, then releases the source rows that were marked with this num_doc
    ''' so they can be invoiced again. The grid is only reloaded when all rows succeed; an exception
    ''' skips InitData.
    ''' </summary>
    Private Sub BarLargeButtonItemEliminar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles DeleteBarLargeButtonItem.ItemClick
        Try

            Dim OperacionBAL As New CLS_OperacionBAL
            Dim OperacionInfo As New CLS_OperacionInfo
            Dim SerieBAL As New CLS_SerieBAL
            Dim res As DialogResult = DialogResult.No
            res = MessageBox.Show("¿Confirma que desea eliminar la pre-factura seleccionada?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If res = Windows.Forms.DialogResult.Yes Then

                Dim intNumDoc As Integer
                Dim strSerie As String
                Dim sSql As String

                For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                    intNumDoc = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("num_doc"), Integer)
                    strSerie = CType(TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("serie"), String)
                    Dim SerieInfo As CLS_SerieInfo = SerieBAL.GetSeriesBySerie(strSerie)
                    Dim iOperacion As New CLS_OperacionInfo
                    ' The operation must be read before Delete, because its ExtraNumerico9 is
                    ' still needed afterwards.
                    iOperacion = OperacionBAL.GetOperacion(SerieInfo, intNumDoc)
                    OperacionBAL.Delete(SerieInfo.BookId, intNumDoc)

                    'DESMARCAR FACTURA DESDE ETL ORIGINAL
                    Dim cBook As New CLS_Book
                    Dim iBook As New CLS_BookInfo
                    ' ExtraNumerico9 holds the id of the source book; 0 or less means there is no
                    ' source book to unmark.
                    Dim idBookExtradata As Integer = Convert.ToInt32(iOperacion.ExtraNumerico9)
                    If idBookExtradata > 0 Then
                        iBook = cBook.GetBook(idBookExtradata)
                        ' Each known book name resets its own marker column in that book's header
                        ' table wherever it equals num_doc; an unknown name or blank table name
                        ' leaves the source untouched.
                        Select Case iBook.Name
                            Case "Hilton_FGRecepcion" ' ETL original
                                If (iBook.HeaderTableName.Trim() <> "") Then
                                    sSql = String.Format("update {1} set extranumerico10 = 0 where extranumerico10 = {0} and num_doc > 0", intNumDoc, iBook.HeaderTableName)
                                    SqlHelper.ExecuteNonQuery(sSql, CONFIG.SystemConnectionString, 3000)
                                End If
                            Case "Hilton_Boletos" ' Boletos
                                If (iBook.HeaderTableName.Trim() <> "") Then
                                    sSql = String.Format("update {1} set isfacturado = 0 where isfacturado = {0} and num_doc > 0", intNumDoc, iBook.HeaderTableName)
                                    SqlHelper.ExecuteNonQuery(sSql, CONFIG.SystemConnectionString, 30)
                                End If
                            Case "Hilton_Consumos" ' Consumos
                                If (iBook.HeaderTableName.Trim() <> "") Then
                                    sSql = String.Format("update {1} set isfacturado = 0 where isfacturado = {0} and num_doc > 0", intNumDoc, iBook.HeaderTableName)
                                    SqlHelper.ExecuteNonQuery(sSql, CONFIG.SystemConnectionString, 300)
                                End If
                        End Select
                    End If

                    'quitar x del nocontrol y nodeorden

                    iBook = cBook.GetBook(SerieInfo.BookId)

                    ' Reads nocontrol from the header row still marked with num_doc, so this must
                    ' run before the unmarking statements below clear extranumerico7. A missing
                    ' row yields an empty string, which takes the Else branch.
                    sSql = String.Format("select nocontrol from {0} where extranumerico7 = {1}", iBook.HeaderTableName, intNumDoc)
                    Dim strNoControl As String = Convert.ToString(SqlHelper.ExecuteScalar(sSql, CONFIG.SystemConnectionString, 300))

                    If strNoControl.StartsWith("X") Then
                        ' Drops the leading character after trimming, for example "X123" becomes
                        ' "123"; nodeorden gets the same cut.
                        sSql = String.Format("update {0} set nocontrol = substring(rtrim(ltrim(nocontrol)),2,50) , nodeorden = substring(rtrim(ltrim(nodeorden)),2,50) where extranumerico7 = {1}", iBook.HeaderTableName, intNumDoc)
                    Else
                        'Para Tampico
                        sSql = String.Format("update {0} set extranumericodet10 = substring(rtrim(ltrim(str(extranumericodet10))),3,50) where extranumericodet7 = {1} ", iBook.DetailTableName, intNumDoc)
                    End If

                    SqlHelper.ExecuteNonQuery(sSql, CONFIG.SystemConnectionString, 300)


                    'Desmarcar de Facturak
                    sSql = String.Format("Update {0} set extranumerico7 = 0 where extranumerico7 = {2} and num_doc > 0 " & _
                                         "update {1} set extranumericodet7 = 0 where extranumericodet7 = {2} and num_doc > 0", iBook.HeaderTableName, iBook.DetailTableName, intNumDoc)
                    ' Both statements run in one batch, zeroing the header and detail markers that
                    ' point at this num_doc.
                    SqlHelper.ExecuteNonQuery(sSql, CONFIG.SystemConnectionString, 300)

                Next

                ' Clears the checks and reloads the grid only after every selected row is
                ' processed.
                TempGridCheckMarksSelection.ClearSelection()
                InitData()
            End If
        Catch ex As Exception
            MessageBox.Show("BarLargeButtonItem1_ItemClick : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Imports CSV files from the configured input directory in two passes. First each file is
    ''' renamed to the name comprobarArchivo returns. Then the list is read again and each file is
    ''' handed to the parser chosen by TipoInterfaz. The configured directory is also stored in
    ''' gSystemConfig.InputDirectory before it is normalised by mod_path_.
    ''' </summary>
    Private Sub bbtnExcel_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnImportOnQ.ItemClick

        Try
            Dim FilesCount As Integer = 0
            Dim Directory As String = RenvovikOnQConfigInfo.DirectorioDeEntrada
            gSystemConfig.InputDirectory = Directory
            Directory = mod_path_(Directory.Trim)

            ' An empty or blank configured directory stops the import before any file access.
            If String.IsNullOrEmpty(Directory.Trim()) Then
                MessageBox.Show("No está configurado el Directorio de Entrada para los Archivos CSV")
                Exit Sub
            End If

            If Not System.IO.Directory.Exists(Directory) Then
                MessageBox.Show("No existe el Directorio de Entrada para los Archivos CSV: " & Directory)
                Exit Sub
            End If

            Dim Files() As String = System.IO.Directory.GetFiles(Directory, "*.csv")

            If Files IsNot Nothing AndAlso Files.Length > 0 Then

                For Each m_File As String In Files
                    Dim oFileInfo As New FileInfo(m_File)

                    ' When a file already has the target name, or the target exists, the file
                    ' stays as it is and is still imported in the second pass.
                    Dim strFileNameValid As String = comprobarArchivo(oFileInfo)
                    If Not File.Exists(oFileInfo.Directory.FullName & "\" & strFileNameValid) Then
                        ' Copy then delete acts as a rename within the same directory.
                        File.Copy(oFileInfo.FullName, oFileInfo.Directory.FullName & "\" & strFileNameValid)
                        File.Delete(oFileInfo.FullName)
                    End If
                Next

                ' The list is read again because the first pass may have changed file names.
                Files = System.IO.Directory.GetFiles(Directory, "*.csv")

                For Each m_File As String In Files

                    Dim oFileInfo As New FileInfo(m_File)
                    Dim GalbedexOnQBAL As New CLS_GalbedexOnQBAL

                    ' 0, 1 and 2 select the parser; any other value shows a message and stops the
                    ' loop, keeping the count of files already imported.
                    If RenvovikOnQConfigInfo.TipoInterfaz = 0 Then 'Interfaz original
                        GalbedexOnQBAL.GetDataXLS(oFileInfo)
                    ElseIf RenvovikOnQConfigInfo.TipoInterfaz = 1 Then 'Interfaz Tampico
                        GalbedexOnQBAL.GetDataXLSTampico(oFileInfo)

                    ElseIf RenvovikOnQConfigInfo.TipoInterfaz = 2 Then 'Hilton
                        GalbedexOnQBAL.GetDataXLSHilton(oFileInfo)
                    Else
                        MessageBox.Show("No existe este tipo de proceso, verifique la Configuración del OnQ.", "LORVAVEX")
                        Exit For
                    End If
                    ' Counts processed files, so the total shown below is one per CSV file,
                    ' whatever each file holds.
                    FilesCount += 1

                Next


            End If

            ' No message is shown when no file was processed.
            If FilesCount > 0 Then
                MessageBox.Show("Total de Facturas Importadas: " & FilesCount)
            End If

            ' The grid is reloaded even when there were no files, so new imports become visible
            ' right away.
            TempGridCheckMarksSelection.ClearSelection()
            InitData()
        Catch ex As Exception
            MessageBox.Show(String.Format("bbtnExcel_ItemClick: {0}", ex.Message))
        End Try
    End Sub

End Class
