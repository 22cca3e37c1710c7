' Lists pending pre-invoice operations in GridView1 and lets the user create, edit, preview, add
' addenda to, delete, import and turn checked rows into CFDs. Load reads the general
' configuration, shows the import buttons that match ImportProcessPrefacturas, applies permissions
' and the configured extra columns, then calls InitData, which reloads dtOperationTable and binds
' it through LoadGridDataSource as a filtered DataView. Handlers that act on checked rows read
' num_doc and serie through TempGridCheckMarksSelection, which Load creates after the first
' InitData. Most actions end by clearing the check marks and calling InitData so the grid shows
' the current pending set.
Imports LORVAVEX.MINETRA.Utilities.Ambientes
Imports System.Runtime.InteropServices

Public Class xFEC500213

    ''' <summary>
    ''' Re-entry guard for AddendaBarLargeButtonItem_ItemClick: the handler does nothing while it is
    ''' False, sets it False on entry and restores True in its Finally block, so a second click
    ''' during the addenda edit is ignored.
    ''' </summary>
    Private bEnableEvents As Boolean = True

    ''' <summary>
    ''' Check-mark selection over GridView1, created in Load only after the first InitData.
    ''' GetSelectedRow(i) returns a DataRowView whose num_doc and serie columns identify the
    ''' operation; every handler that acts on checked rows reads that pair, and most clear the
    ''' selection around InitData.
    ''' </summary>
    Private TempGridCheckMarksSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection
    ''' <summary>
    ''' Table returned by the pending-operations query in InitData. LoadGridDataSource wraps it in a
    ''' DataView, so writing IsGenerated through a selected DataRowView in bbtnCFD_ItemClick changes
    ''' this table directly.
    ''' </summary>
    Private dtOperationTable As DataTable
    ''' <summary>
    ''' Loaded by LoadUserPermissions and read by position 0 to 4 to enable the New, Edit, preview,
    ''' addenda and CFD buttons.
    ''' </summary>
    Private FacturakPermissions As LORVAVEX.PROCNASA.Classes.CLS_PERMISOS
    ''' <summary>
    ''' Replaced on every InitData call with the HeaderTable of the "eProduct" book dataset.
    ''' </summary>
    Private dtCatalagoProductos As DataTable
    '//Agregado para pruebas de Garberex
    Private bStart As Boolean
    ''' <summary>
    ''' Shared instance used by Load and by bbtnCFD_ItemClick to re-read the general configuration.
    ''' </summary>
    Private GeneralConfigBAL As BusinessLayer.CLS_GeneralConfigBAL = New BusinessLayer.CLS_GeneralConfigBAL
    ''' <summary>
    ''' Set in Load and reloaded at the start of each CFD generation, so MostrarFhaGenerarCFD
    ''' reflects the configuration at click time. bbtnImportNavision_ItemClick reads the Load-time
    ''' copy; VerifyExtraColumnsOfOperation uses its own local of the same name.
    ''' </summary>
    Private GeneralConfig As CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo
    ''' <summary>
    ''' Stays Nothing unless ImportProcessPrefacturas is 2, in Load or in
    ''' bbtnImportNavision_ItemClick. Its presence changes the CFD print flag, lets
    ''' FacturaMasDeUnaRazonSocial choose between the single- and multi-company CFD paths, and adds
    ''' the SerieBoletos condition to the grid filter.
    ''' </summary>
    Private RenvovikOnQConfigInfo As EntityObjects.Interfaces.CLS_GalbedexOnQInfo
    ''' <summary>
    ''' Chooses the per-user pending query in InitData. It starts True and is overwritten from
    ''' PreFactPorUser only in the ImportProcessPrefacturas = 2 branch of Load, so with any other
    ''' import process the per-user query is used and Campos is never sent.
    ''' </summary>
    Private PreFacturasPorUsuario As Boolean = True

#Region "Properties"

    ''' <summary>
    ''' Holds the raw FieldsOperation text that VerifyExtraColumnsOfOperation splits into extra grid
    ''' columns and SQL select items.
    ''' </summary>
    Public Property FieldOperation As String
#End Region

    ''' <summary>
    ''' Select-list fragment such as "e.total as Total,e.iva as IVA" built by
    ''' VerifyExtraColumnsOfOperation and passed to GetOperacionesPendientesTable when
    ''' PreFacturasPorUsuario is False. It is only appended to, and Load runs the builder once.
    ''' </summary>
    Private Campos As String = ""

#Region "Loaders"

    ''' <summary>
    ''' Setup order matters: the import buttons depend on GeneralConfig, the extra columns and
    ''' Campos must exist before InitData runs the pending query, and the check-mark selection is
    ''' attached to GridView1 only after the grid has data. An exception at any step shows a message
    ''' and skips the steps after it, leaving earlier ones applied.
    ''' </summary>
    Private Sub xFEC500010_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim SubsetInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo

        Try

            GeneralConfig = GeneralConfigBAL.LoadGeneralConfiguracion

            ' Import process 2 shows bbtnImportOnQ and loads RenvovikOnQConfigInfo, whose
            ' PreFactPorUser, TipoInterfaz and SerieBoletos then drive the query choice, the form
            ' title, the visible import button and the grid filter.
            If Not GeneralConfig Is Nothing _
                          AndAlso GeneralConfig.ImportProcessPrefacturas = 2 Then

                bbtnImportOnQ.Enabled = True
                bbtnImportOnQ.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                Dim oGalbedexOnQBAL As New BusinessLayer.Interfaces.CLS_GalbedexOnQBAL
                RenvovikOnQConfigInfo = oGalbedexOnQBAL.LoadGeneralConfiguracion

                PreFacturasPorUsuario = RenvovikOnQConfigInfo.PreFactPorUser
                ' aqui se le setea a todas las columnas para las facturas del onQ para que busquen cuando empieces a escribir
                Dim TotalColumnas As Integer = GridView1.Columns.Count()
                ' Only the columns present at this point get the Contains condition; columns added
                ' afterwards by VerifyExtraColumnsOfOperation are not covered by this loop.
                For i As Integer = 0 To TotalColumnas - 1
                    GridView1.Columns(i).OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Contains
                Next
                If PreFacturasPorUsuario = True Then
                    Me.Text &= " ( por Usuario )      USUARIO: " + PROCNASA.[GLOBAL].gUsuario.Iniciales
                End If
                ' TipoInterfaz 4 swaps the CSV import button for bbtnImportNavision, whose handler
                ' sees process 2 with TipoInterfaz 4 and imports XML through ImportXMLOnQ instead
                ' of the CLS_XMLNavisionBAL directory.
                If RenvovikOnQConfigInfo.TipoInterfaz = 4 Then
                    bbtnImportOnQ.Enabled = False
                    bbtnImportOnQ.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    bbtnImportNavision.Enabled = True
                    bbtnImportNavision.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                End If

            End If

            If Not GeneralConfig Is Nothing _
                AndAlso (GeneralConfig.ImportProcessPrefacturas = 3) Then
                bbtnImportMicrosPOS.Enabled = True
                bbtnImportMicrosPOS.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
            End If

            ' Process 4 shows bbtnImportNavision without loading RenvovikOnQConfigInfo, so its
            ' handler reads the input directory from CLS_XMLNavisionBAL.
            If Not GeneralConfig Is Nothing _
               AndAlso GeneralConfig.ImportProcessPrefacturas = 4 Then
                bbtnImportNavision.Enabled = True
                bbtnImportNavision.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
            End If


            LoadUserPermissions()

            VerifyExtraColumnsOfOperation()

            InitData()
            ' Created after InitData has bound the first DataView, and recreated nowhere else;
            ' later rebinds keep using this instance.
            TempGridCheckMarksSelection = New WinForms.Common.GridCheckMarksSelection(Me.GridView1)
            XtraProgressControl1.Visible = False
            CenterControls()
            sbpVersion.Caption = "v" & My.Application.Info.Version.ToString()
            ' Restores the saved GridView1 layout after the extra columns have been added;
            ' FormClosing saves the same view with SaveDevexpressLayout.
            RestoreDevexpressLayout(Me, Me.GridView1)

            'Facturas de Garberex
            Dim iBookopens As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet()
            ' Each subset button appears only when its subset configuration is found; bbtnConsumos
            ' and blbRefacturar are not toggled here.
            SubsetInfo = iBookopens.GetSubSetConfiguration("SubSet-Garberex_FGRecepcion")
            If Not IsNothing(SubsetInfo) Then
                bbtnPublicoGeneral.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
            End If

            SubsetInfo = iBookopens.GetSubSetConfiguration("SubSet-Garberex_Boletos")
            If Not IsNothing(SubsetInfo) Then
                bbtnBoletos.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("xFEC500213_Load: {0}", ex.Message))
        End Try

    End Sub

    Private Sub xFEC500010_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SaveDevexpressLayout(Me, Me.GridView1)
    End Sub

    ''' <summary>
    ''' Opens the creation dialog chosen by gGeneralConfig.CFDVersion, a separate setting from the
    ''' GeneralConfig field, and passes the possibly Nothing RenvovikOnQConfigInfo. After the modal
    ''' dialog closes the check marks are cleared only if the grid has rows, and InitData reloads
    ''' the list.
    ''' </summary>
    Private Sub bbtnNuevo_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnNuevo.ItemClick
        Dim newForm = If(gGeneralConfig.CFDVersion = 4 _
            , New xFEC500214_33 _
            , New xFEC500214())
        newForm.RenvovikOnQConfigInfo = RenvovikOnQConfigInfo
        newForm.ShowDialog()
        If GridView1.RowCount > 0 Then
            TempGridCheckMarksSelection.ClearSelection()
        End If
        InitData()
    End Sub

    ''' <summary>
    ''' Edits exactly one checked row: zero or several show a message and change nothing. The serie
    ''' must have a positive BookId and the operation must be found by serie and num_doc before the
    ''' edit dialog opens; after it closes the selection is cleared and the list reloaded.
    ''' </summary>
    Private Sub bbtnEditar_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnEditar.ItemClick
        Try
            If TempGridCheckMarksSelection.SelectedCount > 0 Then
                If TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show("Debe seleccionar solo una Pre-Factura para Editar.")
                    Exit Sub
                Else
                    Dim NumDoc As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                    Dim Serie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie")
                    Dim SerieBAL As New BusinessLayer.CLS_SerieBAL
                    Dim Serieinfo As CLS_SerieInfo = SerieBAL.GetSeriesBySerie(Serie)
                    Dim iOperacionBAL As New CLS_OperacionBAL
                    Dim iOperacionInfo As CLS_OperacionInfo = iOperacionBAL.GetOperacion(Serieinfo, NumDoc)
                    If Serieinfo.BookId > 0 And Not iOperacionInfo Is Nothing Then
                        ' Dialog type follows gGeneralConfig.CFDVersion as in bbtnNuevo_ItemClick;
                        ' the operation is handed over already loaded, with Origen fixed to
                        ' "ESTACIONAMIENTO".
                        Dim newForm = If(gGeneralConfig.CFDVersion = 4 _
                            , New xFEC500211_33 _
                            , New xFEC500211)
                        newForm.OperationInfo = iOperacionInfo
                        newForm.Origen = "ESTACIONAMIENTO"
                        newForm.ShowDialog()
                        TempGridCheckMarksSelection.ClearSelection()
                        InitData()
                    Else
                        MessageBox.Show("No existe Información de la Serie o de la Pre-Factura.")
                    End If
                End If
            Else
                MessageBox.Show("No a seleccionado ninguna Pre-Factura para Editar")
            End If

        Catch ex As Exception
            MessageBox.Show("bbtnEditar_ItemClick: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Generates the CFD for one checked row. The outer Finally runs on every exit, including the
    ''' early Exit Sub checks, a cancelled date dialog and any exception shown by the inner Catch,
    ''' so the list is reloaded, the progress bar hidden and the check marks cleared each time.
    ''' </summary>
    Private Sub bbtnCFD_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnCFD.ItemClick
        Try
            Try


                If TempGridCheckMarksSelection.SelectedCount = 0 Then
                    MessageBox.Show("No ha seleccionado ninguna factura para Generar")
                    Exit Sub
                End If

                ' With more than one row rejected here, the loop below runs once and the progress
                ' maximum is 1.
                If TempGridCheckMarksSelection.SelectedCount > 1 Then
                    MessageBox.Show("Favor de seleccionar solo una factura para Generar")
                    Exit Sub
                End If

                ' Re-read on each click so changes to MostrarFhaGenerarCFD made since Load take
                ' effect.
                GeneralConfig = GeneralConfigBAL.LoadGeneralConfiguracion()

                Dim CFDGenerados As Integer
                Dim NumDoc As Integer
                Dim Serie As String

                Dim Result As DialogResult
                Dim FechaFacturacion As DateTime
                ' With MostrarFhaGenerarCFD the user picks the invoice date in a dialog whose
                ' result also decides whether generation continues; otherwise generation continues
                ' with the current time as invoice date.
                If GeneralConfig.MostrarFhaGenerarCFD = True Then
                    Dim fechaFacturacionForm As New xFEC520010
                    Result = fechaFacturacionForm.ShowDialog(Me)
                    FechaFacturacion = fechaFacturacionForm.SelectedDate
                    fechaFacturacionForm.Dispose()
                Else
                    Result = DialogResult.OK
                    FechaFacturacion = DateTime.Now()
                End If

                ' Imprimir decides the printing of GeneraNotaCredito, and of the invoice when an
                ' OnQ configuration exists; otherwise, and in the multi-company branch, the invoice
                ' is always printed. The print question is asked even when the date dialog was
                ' cancelled. Without RenvovikOnQConfigInfo, which is loaded only when
                ' ImportProcessPrefacturas is 2, it stays False.
                Dim Imprimir As Boolean = False
                Select Case If(RenvovikOnQConfigInfo Is Nothing, EntityObjects.Interfaces.CLS_GalbedexOnQInfo.eImprimirFactura.NuncaImprimir, RenvovikOnQConfigInfo.ImprimirFactura)
                    Case EntityObjects.Interfaces.CLS_GalbedexOnQInfo.eImprimirFactura.SiemprePreguntar
                        If MsgBox("Favor de confirmar la impresión de la factura.", MsgBoxStyle.YesNo, "Facturak") = MsgBoxResult.Yes Then
                            Imprimir = True
                        End If
                    Case EntityObjects.Interfaces.CLS_GalbedexOnQInfo.eImprimirFactura.SiempreImprimir
                        Imprimir = True
                    Case EntityObjects.Interfaces.CLS_GalbedexOnQInfo.eImprimirFactura.NuncaImprimir
                        Imprimir = False
                End Select

                ' Any result other than OK returns at once; the outer Finally still reloads and
                ' clears the grid.
                If Result = DialogResult.OK Then
                    XtraProgressControl1.Visible = True
                    XtraProgressControl1.BringToFront()
                    XtraProgressControl1.Reset()
                    XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
                    ' DoEvents lets the progress bar paint before the blocking work starts; it is
                    ' repeated after each row step.
                    Application.DoEvents()


                    ' agregado para obtener la serie y actualizar el registro en el momento que se genere la factura para que no la vuelvan a generar
                    Dim oBookInfo As CLS_SerieInfo = Nothing
                    Dim oBookInfo2 As CLS_SerieInfo = Nothing
                    Dim oDatabaseConnectionBal As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_DatabaseConnection
                    Dim DatabaseConnectionInfoList As List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo) = Nothing

                    ' The connection list is read once, before the loop, and only for
                    ' multi-company configurations; the multi-company branch throws if it holds
                    ' fewer than two entries.
                    If Not RenvovikOnQConfigInfo Is Nothing AndAlso RenvovikOnQConfigInfo.FacturaMasDeUnaRazonSocial Then
                        DatabaseConnectionInfoList = oDatabaseConnectionBal.FindBy _
                        (New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo _
                        With {.ProgramName = "Facturak", .ProgramSectionName = "OnQ"})
                    End If


                    For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1

                        NumDoc = CType(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("num_doc")
                        Serie = CType(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("serie")
                        Dim oOperationBAL As New CLS_OperacionBAL
                        Dim SerieBal As New BusinessLayer.CLS_SerieBAL
                        Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
                        Dim SerieInfo As CLS_SerieInfo = SerieBal.GetSeriesBySerie(Serie)

                        ' A serie marked OmitirFactura is skipped with a message and no progress
                        ' step.
                        If SerieInfo.OmitirFactura = True Then
                            MessageBox.Show("Esta serie no está configurada para generar facturas.")
                            Continue For
                        End If

                        Dim TipoComprobante As CLS_TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(SerieInfo.OperationType)
                        Dim OperacionInfo As CLS_OperacionInfo = oOperationBAL.GetOperacion(SerieInfo, NumDoc)
                        ' Invoice date and comprobante type are written onto the loaded operation
                        ' before any CFD is built from it; the multi-company branch copies the
                        ' same two values onto each remote operation.
                        OperacionInfo.InvoiceDate = FechaFacturacion
                        OperacionInfo.TipoComprobante = TipoComprobante

                        ' Receptor RFC, business name, municipality and state must all be
                        ' non-empty; if any is missing the row gets a message naming its num_doc,
                        ' and neither a CFD nor a progress step is produced.
                        If Not String.IsNullOrEmpty(OperacionInfo.Receptor.Rfc) AndAlso
                            Not String.IsNullOrEmpty(OperacionInfo.Receptor.RazonSocial) AndAlso
                            Not String.IsNullOrEmpty(OperacionInfo.Receptor.DomicilioFical.Municipio) AndAlso
                            Not String.IsNullOrEmpty(OperacionInfo.Receptor.DomicilioFical.Estado) Then


                            If RenvovikOnQConfigInfo Is Nothing OrElse RenvovikOnQConfigInfo.FacturaMasDeUnaRazonSocial = False Then
                                Dim ComprobanteInfo As New CLS_ComprobanteInfo

                                ' Addenda is chosen from the receptor RFC, the numeric operation
                                ' type of the comprobante type set above, and the order number.
                                Dim AddendaInfo As CLS_AddendaInfo = CLS_Addenda.SelectAddenda(OperacionInfo.Receptor.Rfc, CInt(OperacionInfo.TipoComprobante.TipoOperacion), OperacionInfo.NumeroOrden)

                                ComprobanteInfo = oOperationBAL.CreateCfdWithLorvavexLibrary2(OperacionInfo, AddendaInfo)

                                Dim cfdbal As New BusinessLayer.CLS_ComprobanteBAL

                                CFDGenerados = cfdbal.PrintAndSendByMail(ComprobanteInfo, RenvovikOnQConfigInfo Is Nothing OrElse Imprimir, True)

                                ' A nonzero ExtraNumerico8 also calls GeneraNotaCredito with the
                                ' same Imprimir flag and configuration, whether or not
                                ' CFDGenerados is positive.
                                If OperacionInfo.ExtraNumerico8 <> 0 Then
                                    cfdbal.GeneraNotaCredito(OperacionInfo, Imprimir, RenvovikOnQConfigInfo)
                                End If

                                If CFDGenerados > 0 Then
                                    ' Writing 1 into the bound DataRowView changes
                                    ' dtOperationTable, and the view's RowFilter excludes rows
                                    ' with isGenerated = 1; the outer Finally reloads the table
                                    ' anyway. This branch sets the flag only on the grid row,
                                    ' while the multi-company branch calls UpdateStatusGenerado.
                                    CType(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("IsGenerated") = 1
                                    MessageBox.Show("CFDs generados correctamente", "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                            Else
                                ' The first serie lookup and CFD use connection 0, and the second
                                ' serie lookup and CFD use connection 1, so this branch needs two
                                ' configured connections.
                                If Not DatabaseConnectionInfoList Is Nothing AndAlso DatabaseConnectionInfoList.Count > 1 Then
                                    ' Each BAL gets its connection string through With, so the
                                    ' same serie code, FolioSerie, is looked up separately in the
                                    ' database of connection 0 and of connection 1.
                                    Dim SerieBal2 As New BusinessLayer.CLS_SerieBAL() With {.ConnectionString = oDatabaseConnectionBal.GetConnectionString(DatabaseConnectionInfoList.Item(0))}
                                    oBookInfo = SerieBal2.GetSeriesBySerie(OperacionInfo.FolioSerie)
                                    SerieBal2 = New BusinessLayer.CLS_SerieBAL() With {.ConnectionString = oDatabaseConnectionBal.GetConnectionString(DatabaseConnectionInfoList.Item(1))}
                                    oBookInfo2 = SerieBal2.GetSeriesBySerie(OperacionInfo.FolioSerie)

                                    Dim oOpPrincipalBAL As New CLS_OperacionBAL() With {.ConnectionString = oDatabaseConnectionBal.GetConnectionString(DatabaseConnectionInfoList.Item(0))}
                                    ' The matching operation in connection 0 is found by
                                    ' GetOperacionByNumeroControl from that database's serie and
                                    ' the local operation; a Nothing result or an Id of 0 or less
                                    ' skips this CFD without a message.
                                    Dim oOpPrincipalInfo As CLS_OperacionInfo = oOpPrincipalBAL.GetOperacionByNumeroControl(oBookInfo, OperacionInfo)
                                    If Not oOpPrincipalInfo Is Nothing AndAlso oOpPrincipalInfo.Id > 0 Then
                                        oOpPrincipalInfo.InvoiceDate = FechaFacturacion
                                        oOpPrincipalInfo.TipoComprobante = TipoComprobante
                                        ' Addenda is selected from the local operation's receptor,
                                        ' operation type and order number, not from the remote
                                        ' operation.
                                        Dim oAddendaInfo As CLS_AddendaInfo = CLS_Addenda.SelectAddenda(OperacionInfo.Receptor.Rfc,
                                                                                                       CInt(OperacionInfo.TipoComprobante.TipoOperacion),
                                                                                                       OperacionInfo.NumeroOrden)

                                        Dim oComprobanteInfo As CLS_ComprobanteInfo = oOpPrincipalBAL.CreateCfdWithLorvavexLibrary2(oOpPrincipalInfo, oAddendaInfo)

                                        Dim cfdbal As New BusinessLayer.CLS_ComprobanteBAL() With {.ConnectionString = oDatabaseConnectionBal.GetConnectionString(DatabaseConnectionInfoList.Item(0))}

                                        ' Both remote CFDs are printed and mailed with the print
                                        ' argument True, regardless of Imprimir, and their return
                                        ' values are not read.
                                        cfdbal.PrintAndSendByMail(oComprobanteInfo, True, True)
                                    End If

                                    '//Facturar en la BD de FG
                                    oOpPrincipalBAL = New CLS_OperacionBAL() With {.ConnectionString = oDatabaseConnectionBal.GetConnectionString(DatabaseConnectionInfoList.Item(1))}
                                    ' The same lookup is repeated against connection 1 with
                                    ' oBookInfo2; this second CFD is created without an addenda
                                    ' argument.
                                    Dim oOpPrincipal2Info As CLS_OperacionInfo = oOpPrincipalBAL.GetOperacionByNumeroControl(oBookInfo2, OperacionInfo)
                                    If Not oOpPrincipal2Info Is Nothing AndAlso oOpPrincipal2Info.Id > 0 Then
                                        oOpPrincipal2Info.InvoiceDate = FechaFacturacion
                                        oOpPrincipal2Info.TipoComprobante = TipoComprobante

                                        Dim oComprobanteInfo As CLS_ComprobanteInfo = oOpPrincipalBAL.CreateCfdWithLorvavexLibrary2(oOpPrincipal2Info)

                                        Dim cfdbal As New BusinessLayer.CLS_ComprobanteBAL() With {.ConnectionString = oDatabaseConnectionBal.GetConnectionString(DatabaseConnectionInfoList.Item(1))}

                                        cfdbal.PrintAndSendByMail(oComprobanteInfo, True, True)


                                    End If
                                    'debemos actualizar el status para que ya no se vuelvan a generar
                                    OperacionInfo.IsGenerated = True
                                    ' The local operation is marked generated after both attempts,
                                    ' whether or not either remote operation was found.
                                    oOperationBAL.UpdateStatusGenerado(OperacionInfo)

                                Else
                                    ' Caught by the inner Catch, which shows the message; rows
                                    ' after this one are not processed.
                                    Throw New Exception("No se han configurado las conexiones a los proyectos de facturak.")
                                End If
                            End If
                            ' Progress advances only for rows whose receptor data passed the
                            ' check.
                            XtraProgressControl1.PerformStep()
                            Application.DoEvents()
                        Else
                            MessageBox.Show(String.Format("No se puede generar CFD con ID {0} por falta de datos", NumDoc), "Presione el boton para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Next

                Else
                    Return

                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message & "")
            End Try
        Finally
            InitData()

            'Finally desactivar la Barra de Progreso
            XtraProgressControl1.Visible = False
            TempGridCheckMarksSelection.ClearSelection()
        End Try

    End Sub

    ''' <summary>
    ''' Keeps the hidden progress control centred so it is in place when a handler shows it.
    ''' </summary>
    Private Sub xFEC500010_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        CenterControls()
    End Sub

    ''' <summary>
    ''' Opens the addenda edit form for the first checked row only: its serie gives the comprobante
    ''' type, and that type is attached to the operation before SelectAddenda reads its
    ''' TipoOperacion. With no selection nothing opens; the Finally block clears the check marks and
    ''' restores the cursor and the guard.
    ''' </summary>
    Private Sub AddendaBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles AddendaBarLargeButtonItem.ItemClick
        If bEnableEvents = True Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                If Not TempGridCheckMarksSelection Is Nothing Then
                    If TempGridCheckMarksSelection.SelectedCount > 0 Then
                        Dim iId As Integer = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                        Dim iSerie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie")

                        Dim oBookBal As New BusinessLayer.CLS_SerieBAL
                        Dim oSerieInfo As CLS_SerieInfo = oBookBal.GetSeriesBySerie(iSerie)

                        Dim oTipoComprobanteBal As New CLS_TipoComprobanteBAL
                        Dim oTipoComprobante As CLS_TipoComprobanteInfo = oTipoComprobanteBal.GetTipoComprobante(oSerieInfo.OperationType)

                        Dim oOperationBal As New CLS_OperacionBAL
                        Dim oOperationInfo As CLS_OperacionInfo = oOperationBal.GetOperacion(oSerieInfo, iId)


                        oOperationInfo.TipoComprobante = oTipoComprobante

                        Dim oAddendaInfo As CLS_AddendaInfo = CLS_Addenda.SelectAddenda(oOperationInfo.Receptor.Rfc,
                                                                                      CInt(oOperationInfo.TipoComprobante.TipoOperacion),
                                                                                      oOperationInfo.NumeroOrden)
                        CLS_Addenda.PerformAddendaEditForm(oOperationInfo, oAddendaInfo)


                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("ExportExcelBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                TempGridCheckMarksSelection.ClearSelection()
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Shows the preview selector for the first checked row only, with the invoice date set to the
    ''' current time. NumDoc is kept as the grid's string value here. The progress bar is hidden and
    ''' the selection cleared both in the Try and in the Finally, so they also happen after an
    ''' exception.
    ''' </summary>
    Private Sub PrintPreviewBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintPreviewBarLargeButtonItem.ItemClick

        Try

            Try

                Dim OperationBal As New CLS_OperacionBAL
                Dim SerieBal As New BusinessLayer.CLS_SerieBAL
                Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL

                XtraProgressControl1.Visible = True
                XtraProgressControl1.BringToFront()
                XtraProgressControl1.Reset()
                XtraProgressControl1.MaxValue = TempGridCheckMarksSelection.SelectedCount
                Application.DoEvents()

                'Change to work with TempGridCheckMarksSelection
                If TempGridCheckMarksSelection.SelectedCount > 0 Then
                    Dim NumDoc As String = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("num_doc")
                    Dim Serie As String = CType(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("serie")
                    Dim SerieInfo As CLS_SerieInfo = SerieBal.GetSeriesBySerie(Serie)
                    Dim TipoComprobante As CLS_TipoComprobanteInfo = TipoComprobanteBAL.GetTipoComprobante(SerieInfo.OperationType)
                    Dim OperacionInfo As CLS_OperacionInfo = OperationBal.GetOperacion(SerieInfo, NumDoc)
                    OperacionInfo.InvoiceDate = Now
                    OperacionInfo.TipoComprobante = TipoComprobante
                    CLS_FacturaPreview.ShowPreviewSelector(OperacionInfo, SerieInfo, TipoComprobante)

                    XtraProgressControl1.PerformStep()
                    Application.DoEvents()
                End If

                XtraProgressControl1.Visible = False
                TempGridCheckMarksSelection.ClearSelection()
            Catch ex As Exception
                MessageBox.Show(String.Format("{0}", ex.Message))
            End Try
        Finally
            XtraProgressControl1.Visible = False
            TempGridCheckMarksSelection.ClearSelection()
        End Try
    End Sub

    Private Sub bbtnAutoFilter_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnAutoFilter.ItemClick
        Try
            GridView1.ShowFindPanel()
        Catch ex As Exception
            MessageBox.Show("bbtnAutoFilter_ItemClick : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes every checked row after one confirmation, then undoes the links that made it:
    ''' source-book marks, nocontrol prefixes and extranumerico7 references in the serie's own book.
    ''' Each statement runs separately on SystemConnectionString, so an exception midway leaves
    ''' earlier rows and statements applied and skips the reload.
    ''' </summary>
    Private Sub BarLargeButtonItemEliminar_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles DeleteBarLargeButtonItem.ItemClick
        Try
            Dim _iOperacionBAL As New CLS_OperacionBAL
            Dim _iOperacionInfo As New CLS_OperacionInfo
            Dim SerieBal As New BusinessLayer.CLS_SerieBAL

            Dim bookBal As CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            Dim bookInfo As CoreFoundation.eBOOK.EntityObjects.CLS_BookInfo

            Dim bookIdEstacionamiento As Integer
            Dim sqlString As String
            Dim rResulstado As String

            If MessageBox.Show("¿Confirma que desea eliminar la pre-factura seleccionada?", "Pregunta",
                               MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                Dim NumDoc As Integer
                Dim Serie As String

                For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1

                    NumDoc = CType(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("num_doc")
                    Serie = CType(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("serie")

                    Dim SerieInfo As CLS_SerieInfo = SerieBal.GetSeriesBySerie(Serie)
                    _iOperacionInfo = New CLS_OperacionInfo

                    ' Loaded before Delete because ExtraNumerico9 is needed after the operation
                    ' row is gone.
                    _iOperacionInfo = _iOperacionBAL.GetOperacion(SerieInfo, NumDoc)

                    _iOperacionBAL.Delete(SerieInfo.BookId, NumDoc)

                    bookBal = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                    bookInfo = New CoreFoundation.eBOOK.EntityObjects.CLS_BookInfo

                    ' ExtraNumerico9 is used as the id of the book the pre-invoice came from; 0 or
                    ' less means there is no source-book mark to clear.
                    bookIdEstacionamiento = CInt(_iOperacionInfo.ExtraNumerico9)

                    If bookIdEstacionamiento > 0 Then

                        bookInfo = bookBal.GetBook(bookIdEstacionamiento)

                        ' Clears the source-book mark whose value equals NumDoc: extranumerico10
                        ' for Garberex_FGRecepcion, isfacturado for Garberex_Boletos and
                        ' Garberex_Consumos. For NumDoc 57 and a Boletos header table T the
                        ' statement is "update T set isfacturado = 0 where isfacturado = 57". Any
                        ' other book name, or a blank HeaderTableName, clears nothing.
                        Select Case bookInfo.Name
                            Case "Garberex_FGRecepcion"
                                'query para actualizar la tabla de prenotas y quitar la marca de bandera de facturado
                                If bookInfo.HeaderTableName.Trim <> "" Then
                                    sqlString = String.Format("update {1} set extranumerico10 = 0 where extranumerico10 = {0}", NumDoc, bookInfo.HeaderTableName)
                                    PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sqlString, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString, 30)
                                End If
                            Case "Garberex_Boletos"
                                If bookInfo.HeaderTableName.Trim <> "" Then
                                    sqlString = String.Format("update {1} set isfacturado = 0 where isfacturado = {0}", NumDoc, bookInfo.HeaderTableName)
                                    PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sqlString, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString, 30)
                                End If
                            Case "Garberex_Consumos"
                                If bookInfo.HeaderTableName.Trim <> "" Then
                                    sqlString = String.Format("update {1} set isfacturado = 0 where isfacturado = {0}", NumDoc, bookInfo.HeaderTableName)
                                    PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sqlString, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString, 30)
                                End If

                        End Select
                    End If

                    ' The rest works on the header and detail tables of the book given by
                    ' SerieInfo.BookId.
                    bookInfo = bookBal.GetBook(SerieInfo.BookId)
                    'se actualiza el campo del nocontrol para que se vuelvan a generar despues las facturas 

                    sqlString = String.Format("select nocontrol from {0} where extranumerico7 = {1}", bookInfo.HeaderTableName, NumDoc)
                    ' Convert.ToString turns a null or DBNull result into an empty string, so
                    ' StartsWith below receives a string even when no row matched.
                    rResulstado = Convert.ToString(PROCNASA.DataAccess.SqlHelper.ExecuteScalar(sqlString, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString, 300))

                    ' SQL SUBSTRING is 1-based, so start 2 drops the first character: "X123"
                    ' becomes "123" in both nocontrol and nodeorden. Otherwise extranumericodet10
                    ' is turned into text with STR, trimmed, and loses its first two characters,
                    ' so "12345" becomes "345". An empty or null nocontrol takes this second
                    ' branch.
                    If rResulstado.StartsWith("X") Then
                        sqlString = String.Format("update {0} set nocontrol = substring(rtrim(ltrim(nocontrol)),2,50) , nodeorden = substring(rtrim(ltrim(nodeorden)),2,50) where extranumerico7 = {1}", bookInfo.HeaderTableName, NumDoc)
                    Else
                        sqlString = String.Format("update {0} set extranumericodet10 = substring(rtrim(ltrim(str(extranumericodet10))),3,50) where extranumericodet7 = {1} ", bookInfo.DetailTableName, NumDoc)
                    End If

                    PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sqlString, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString, 300)

                    ' Two UPDATE statements in one batch reset extranumerico7 in the header and
                    ' extranumericodet7 in the detail for rows with num_doc > 0 that point at
                    ' NumDoc. This must follow the nocontrol update, whose WHERE clause still
                    ' relies on extranumerico7 = NumDoc.
                    sqlString = String.Format("Update {0} set extranumerico7 = 0 where extranumerico7 = {2} and num_doc > 0 update {1} set extranumericodet7 = 0 where extranumericodet7 = {2} and num_doc > 0", bookInfo.HeaderTableName, bookInfo.DetailTableName, NumDoc)

                    PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sqlString, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString, 300)

                Next

                ' Runs once after all rows; with no checked rows the loop does nothing, but the
                ' confirmation is still asked.
                TempGridCheckMarksSelection.ClearSelection()
                InitData()

            End If

        Catch ex As Exception
            MessageBox.Show("BarLargeButtonItem1_ItemClick : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Imports CSV files from RenvovikOnQConfigInfo.DirectorioDeEntrada in two passes: first each
    ''' file whose name contains spaces or commas is copied to the stripped name and deleted, then
    ''' the directory is listed again and every CSV goes to the parser chosen by TipoInterfaz. iCont
    ''' counts files handed to a parser; an unknown TipoInterfaz stops at the first file and reports
    ''' 0.
    ''' </summary>
    Private Sub bbtnExcel_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnImportOnQ.ItemClick
        Try
            Dim iCont As Integer = 0
            Dim iDir As String = RenvovikOnQConfigInfo.DirectorioDeEntrada

            ' The global input directory gets the raw configured value, before mod_path_ and
            ' trimming are applied for the checks below.
            gSystemConfig.InputDirectory = iDir

            iDir = PROCNASA.Funciones.mod_path_(iDir.Trim)
            If String.IsNullOrEmpty(iDir.Trim) Then
                MessageBox.Show("No está configurado el Directorio de Entrada para los Archivos CSV")
                Exit Sub
            End If

            If Not IO.Directory.Exists(iDir) Then
                MessageBox.Show("No existe el Directorio de Entrada para los Archivos CSV: " & iDir)
                Exit Sub
            End If

            Dim files() As String
            files = IO.Directory.GetFiles(iDir, "*.csv")

            If Not files Is Nothing AndAlso files.Length > 0 Then

                For Each f As String In files
                    Dim info As New System.IO.FileInfo(f)
                    Dim nombreArchivo As String
                    nombreArchivo = comprobarArchivo(info)
                    ' For "a b,c.csv" comprobarArchivo gives "abc.csv", which is created by copy
                    ' and the original deleted. A name with no spaces or commas maps to itself,
                    ' File.Exists is True and nothing happens; if the stripped name already exists
                    ' the original stays and is imported too.
                    If Not IO.File.Exists(info.Directory.FullName & "\" & nombreArchivo) Then
                        System.IO.File.Copy(info.FullName, info.Directory.FullName & "\" & nombreArchivo)
                        System.IO.File.Delete(info.FullName)
                    End If
                Next

                files = IO.Directory.GetFiles(iDir, "*.csv")

                For Each f As String In files

                    Dim info As New System.IO.FileInfo(f)
                    Dim oGalbedexOnQBAL As New BusinessLayer.Interfaces.CLS_GalbedexOnQBAL
                    ' TipoInterfaz 0, 1 and 2 each select a different CLS_GalbedexOnQBAL parser;
                    ' with TipoInterfaz 4 Load hides this button and XML import goes through
                    ' bbtnImportNavision_ItemClick.
                    If RenvovikOnQConfigInfo.TipoInterfaz = 0 Then
                        oGalbedexOnQBAL.GetDataXLS(info)
                    ElseIf RenvovikOnQConfigInfo.TipoInterfaz = 1 Then
                        oGalbedexOnQBAL.GetDataXLSTampico(info)
                    ElseIf RenvovikOnQConfigInfo.TipoInterfaz = 2 Then
                        oGalbedexOnQBAL.GetDataXLSGarberex(info)
                    Else
                        MessageBox.Show("No existe este tipo de proceso, verifique la Configuración del OnQ.", "LORVAVEX")
                        Exit For
                    End If

                    iCont += 1
                Next

            End If

            MessageBox.Show("Total de Facturas Importadas: " & iCont)

            TempGridCheckMarksSelection.ClearSelection()
            InitData()

        Catch ex As Exception
            MessageBox.Show(String.Format("bbtnExcel_ItemClick: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' In OnQ mode with TipoInterfaz 4, XML files come from the OnQ input directory and go to
    ''' ImportXMLOnQ, which also reloads RenvovikOnQConfigInfo into the field. Otherwise the Navision
    ''' directory and configuration are used.
    ''' </summary>
    Private Sub bbtnImportNavision_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnImportNavision.ItemClick
        Try
            If Not GeneralConfig Is Nothing _
               AndAlso GeneralConfig.ImportProcessPrefacturas = 2 Then
                Dim oGalbedexOnQBAL As New BusinessLayer.Interfaces.CLS_GalbedexOnQBAL
                ' The field is replaced before TipoInterfaz is read, so later grid filtering and
                ' printing also use the reloaded configuration.
                RenvovikOnQConfigInfo = oGalbedexOnQBAL.LoadGeneralConfiguracion
                If RenvovikOnQConfigInfo.TipoInterfaz = 4 Then
                    ImportXMLOnQ()
                    Exit Sub
                End If
            End If

            Dim iCont As Integer = 0
            Dim oXMLNavisionBAL As New BusinessLayer.Interfaces.CLS_XMLNavisionBAL
            Dim iDir As String = oXMLNavisionBAL.LoadGeneralConfiguracion().DirectorioEntrada

            gSystemConfig.InputDirectory = iDir

            ' mod_path_ is applied to the trimmed directory before the empty and existence checks;
            ' an empty result stops with a message before any file is touched.
            iDir = PROCNASA.Funciones.mod_path_(iDir.Trim)
            If String.IsNullOrEmpty(iDir.Trim) Then
                MessageBox.Show("No está configurado el Directorio de Entrada para los Archivos XML")
                Exit Sub
            End If

            If Not IO.Directory.Exists(iDir) Then
                MessageBox.Show(String.Format("No existe el Directorio de Entrada para los Archivos XML: {0}", iDir))
                Exit Sub
            End If

            Dim oNavisionConfigBAL As New BusinessLayer.Interfaces.CLS_XMLNavisionBAL
            Dim NavisionConfigInfo As EntityObjects.Interfaces.CLS_XMLNavisionInfo = oNavisionConfigBAL.LoadGeneralConfiguracion()

            Dim files() As String
            files = IO.Directory.GetFiles(iDir, "*.xml")

            If Not files Is Nothing AndAlso files.Length > 0 Then

                ' Same rename pass as the CSV import: spaces and commas are removed from each XML
                ' file name before the directory is listed again.
                For Each f As String In files
                    Dim info As New System.IO.FileInfo(f)
                    Dim nombreArchivo As String
                    nombreArchivo = comprobarArchivo(info)
                    If Not IO.File.Exists(String.Format("{0}\{1}", info.Directory.FullName, nombreArchivo)) Then
                        System.IO.File.Copy(info.FullName, String.Format("{0}\{1}", info.Directory.FullName, nombreArchivo))
                        System.IO.File.Delete(info.FullName)
                    End If
                Next

                files = IO.Directory.GetFiles(iDir, "*.xml")

                For Each f As String In files

                    Dim info As New System.IO.FileInfo(f)
                    Dim oNavisionBal As New BusinessLayer.Interfaces.CLS_XMLNavisionBAL
                    ' Every file is handed to ImportXMLMGARZA with the configuration read once
                    ' before the loop; iCont counts the files passed to it.
                    oNavisionBal.ImportXMLMGARZA(info, NavisionConfigInfo)

                    iCont += 1
                Next

            End If

            MessageBox.Show(String.Format("Total de Facturas Importadas: {0}", iCont))

            If GridView1.RowCount > 0 Then
                TempGridCheckMarksSelection.ClearSelection()
            End If

            InitData()

        Catch ex As Exception
            MessageBox.Show(String.Format("bbtnImportNavision_ItemClick: {0}", ex.Message))
        End Try
    End Sub

    Private Sub SalirBarLargeButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles SalirBarLargeButtonItem.ItemClick
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds the name with every space and comma removed by walking it one character at a time
    ''' with 1-based Mid. For "Factura 12, A.xml" it returns "Factura12A.xml". On an exception it
    ''' shows a message and returns an empty string.
    ''' </summary>
    Public Function comprobarArchivo(ByVal fileName As System.IO.FileInfo) As String
        Dim result As String = ""
        Try
            Dim cArchivo As String = ""
            For i As Integer = 1 To fileName.Name.Length
                If Mid(fileName.Name, i, 1) = " " Or Mid(fileName.Name, i, 1) = "," Then
                    cArchivo = cArchivo & ""
                Else
                    cArchivo = cArchivo & Mid(fileName.Name, i, 1)
                End If
            Next
            result = cArchivo

        Catch ex As Exception
            MessageBox.Show(String.Format("comprobarArchivo: {0}", ex.Message))
        End Try
        Return result
    End Function
    ''' <summary>
    ''' XML counterpart of the CSV import for TipoInterfaz 4: rename pass, second listing, then
    ''' ImportXML with RenvovikOnQConfigInfo for each file. It has no Try block, so exceptions reach
    ''' the Catch of bbtnImportNavision_ItemClick. It returns True after a completed import and
    ''' False from the early exits, a value the caller does not read.
    ''' </summary>
    Private Function ImportXMLOnQ() As Boolean
        Dim Respuesta As Boolean
        Dim iCont As Integer = 0
        Dim iDir As String = RenvovikOnQConfigInfo.DirectorioDeEntrada

        gSystemConfig.InputDirectory = iDir

        iDir = PROCNASA.Funciones.mod_path_(iDir.Trim)
        If String.IsNullOrEmpty(iDir.Trim) Then
            MessageBox.Show("No está configurado el Directorio de Entrada para los Archivos XML")
            Exit Function
        End If

        If Not IO.Directory.Exists(iDir) Then
            MessageBox.Show(String.Format("No existe el Directorio de Entrada para los Archivos XML: {0}", iDir))
            Exit Function
        End If

        Dim files() As String
        files = IO.Directory.GetFiles(iDir, "*.xml")

        If Not files Is Nothing AndAlso files.Length > 0 Then

            For Each f As String In files
                Dim info As New System.IO.FileInfo(f)
                Dim nombreArchivo As String
                nombreArchivo = comprobarArchivo(info)
                If Not IO.File.Exists(String.Format("{0}\{1}", info.Directory.FullName, nombreArchivo)) Then
                    System.IO.File.Copy(info.FullName, String.Format("{0}\{1}", info.Directory.FullName, nombreArchivo))
                    System.IO.File.Delete(info.FullName)
                End If
            Next

            files = IO.Directory.GetFiles(iDir, "*.xml")

            For Each f As String In files

                Dim info As New System.IO.FileInfo(f)
                Dim oGalbedexOnQBal As New BusinessLayer.Interfaces.CLS_GalbedexOnQBAL
                oGalbedexOnQBal.ImportXML(info, RenvovikOnQConfigInfo)


                iCont += 1
            Next

        End If

        MessageBox.Show(String.Format("Total de Facturas Importadas: {0}", iCont))

        If GridView1.RowCount > 0 Then
            TempGridCheckMarksSelection.ClearSelection()
        End If

        InitData()

        Respuesta = True


        Return Respuesta
    End Function

    ''' <summary>
    ''' Reads folioexpOK2.csv from a fixed folder through the ODBC text driver with HDR=No, so the
    ''' first line is loaded as data; the resulting DataTable stays local.
    ''' </summary>
    Private Sub cargaXLS()
        Dim ConnectionString As String
        Dim cDirectorio As String = "C:\WSHENET\ARCHINN\"
        Dim cFileName As String = "folioexpOK2.csv"
        ConnectionString = "Driver={Microsoft Text Driver (*.txt; *.csv)};Dbq=" & cDirectorio & ";Extended Properties=""Text;HDR=No;FMT=Delimited"""
        Dim myConnection As New Odbc.OdbcConnection(ConnectionString)
        Dim myCommand As New Odbc.OdbcDataAdapter("SELECT * FROM [" & cFileName & "]", myConnection)
        Dim myDS As New DataTable
        myCommand.Fill(myDS)
    End Sub

    ''' <summary>
    ''' Reads test.csv from the root of drive C through the Jet OLE DB text provider into a DataSet
    ''' table named "Test"; the connection is opened before Fill and closed after it.
    ''' </summary>
    Private Sub cargaXLS2()
        Dim strConnection As String
        strConnection = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=c:\;Extended Properties=Text;"
        Dim objConn As OleDb.OleDbConnection
        objConn = New OleDb.OleDbConnection(strConnection)
        objConn.Open()

        Dim objCmd As OleDb.OleDbCommand
        Dim strSQL As String
        strSQL = "SELECT * FROM test.csv"
        objCmd = New OleDb.OleDbCommand(strSQL, objConn)

        Dim objDa As OleDb.OleDbDataAdapter
        objDa = New OleDb.OleDbDataAdapter
        objDa.SelectCommand = objCmd

        Dim objDs As DataSet
        objDs = New DataSet
        objDa.Fill(objDs, "Test")

        objConn.Close()
    End Sub

    ''' <summary>
    ''' Loads a CSV through the ODBC text driver with the folder as Dbq and the file name as the
    ''' table, with HDR=NO so every line becomes a row. The adapter opens and closes the connection
    ''' itself. Failures are written to the console and rethrown as a new Exception carrying the
    ''' prefixed message.
    ''' </summary>
    Private Function GetCSVFileData(ByVal FileFolder As String, ByVal FileShortName As String) As DataTable
        Try
            Dim cDirectorio As String = FileFolder
            Dim cFileName As String = FileShortName
            Dim ConnectionString As String = "Driver={Microsoft Text Driver (*.txt; *.csv)};Dbq=" & cDirectorio & ";Extended Properties=""Text;HDR=NO;FMT=Delimited"""
            Dim myConnection As New Odbc.OdbcConnection(ConnectionString)
            Dim myCommand As New Odbc.OdbcDataAdapter("SELECT * FROM [" & cFileName & "]", myConnection)
            Dim myDS As New DataTable

            myCommand.Fill(myDS)

            Return myDS

        Catch ex As Exception
            Dim [cStr] As String = String.Format("ModCommonFunctions.GEtCSVFileData: {0}", ex.Message)
            Console.WriteLine([cStr])
            Throw New Exception([cStr])
        End Try

    End Function


    ''' <summary>
    ''' Untyped overload that parses the file itself in two passes: the first line sets the column
    ''' count, then the file is reopened from the start so the first line is also added as a row.
    ''' Fields are cut at every comma without quote handling, and a line with fewer fields leaves
    ''' its remaining columns DBNull. On an exception it shows a message and returns Nothing.
    ''' </summary>
    Private Function GetCSVFileData(ByVal FullCSVFileName) As DataTable
        Dim iRtnDT As DataTable = Nothing


        Try

            Dim rd As System.IO.StreamReader = System.IO.File.OpenText(FullCSVFileName)
            Dim strLinea As String = ""

            strLinea = rd.ReadLine
            Dim sCampos() As String
            sCampos = strLinea.Split(",")

            Dim dt As New DataTable
            Dim iCont As Integer = 0
            For iCont = 0 To sCampos.Length
                Dim dC As New DataColumn
                dC.Caption = "Column" & iCont
                dt.Columns.Add(dC)
            Next

            rd.Close()

            'Leer nuevamente el archivo para importar los datos ahora que se conoce el numero de columnas
            rd = System.IO.File.OpenText(FullCSVFileName)
            Do Until rd.EndOfStream = True
                'Leer Lineas
                strLinea = ""
                strLinea = rd.ReadLine
                'Cortar Campos
                sCampos = strLinea.Split(",")

                Dim dR As DataRow

                dR = dt.NewRow
                For iCont = 0 To sCampos.Length - 1
                    dR.Item(iCont) = sCampos(iCont)
                Next
                dt.Rows.Add(dR)

            Loop

            rd.Close()

            iRtnDT = dt

        Catch ex As Exception
            MessageBox.Show(String.Format("GetCSVFileData : {0}", ex.Message))
        End Try

        Return iRtnDT
    End Function

#End Region

    ''' <summary>
    ''' Enables five buttons from permission positions 0 to 4 in order: New, Edit, preview, addenda
    ''' and CFD. Delete, import and subset buttons are not governed here, and a Nothing result
    ''' leaves all buttons as the designer set them.
    ''' </summary>
    Private Sub LoadUserPermissions()
        Try
            Dim PermissionBAL As New BusinessLayer.CLS_PermissionBAL
            FacturakPermissions = PermissionBAL.GetUserPermissionsOverFacturak()

            If Not FacturakPermissions Is Nothing Then
                bbtnNuevo.Enabled = FacturakPermissions(0)
                bbtnEditar.Enabled = FacturakPermissions(1)
                PrintPreviewBarLargeButtonItem.Enabled = FacturakPermissions(2)
                AddendaBarLargeButtonItem.Enabled = FacturakPermissions(3)
                bbtnCFD.Enabled = FacturakPermissions(4)
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("LoadUserPermissions: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds everything the list depends on and is called after almost every action: the
    ''' comprobante type combo, a near-exhaustion warning per serie, the pending table bound through
    ''' LoadGridDataSource, and the product catalogue. An exception shows its message and leaves
    ''' later steps undone.
    ''' </summary>
    Private Sub InitData()

        Try
            Dim TipoComprobanteBAL As New CLS_TipoComprobanteBAL
            Dim TipoComprobanteInfoList As List(Of CLS_TipoComprobanteInfo) = TipoComprobanteBAL.GetTiposComprobante()

            ' BeginUpdate and EndUpdate batch the clear and refill so the combo redraws once.
            With cmbOperacionType.Properties.Items
                .BeginUpdate()
                .Clear()
                For Each item As CLS_TipoComprobanteInfo In TipoComprobanteInfoList
                    .Add(item.Descripcion)
                Next

                .EndUpdate()
            End With

            Dim SerieBal As New BusinessLayer.CLS_SerieBAL

            Dim serieList As List(Of CLS_SerieInfo) = SerieBal.GetSeries()
            For Each serie As CLS_SerieInfo In serieList

                Dim serieInfo As CLS_SerieInfo = SerieBal.GetSerie(serie.Id)
                ' Ninety per cent of LastFolio, rounded to Integer with banker's rounding on the
                ' implicit conversion. LastFolio 1000 gives 900, so the warning appears when
                ' NextFolio is 901 and reports 100 folios left; LastFolio 105 gives 94.5, rounded
                ' to 94. Equality is exact, so the warning repeats on each InitData while
                ' NextFolio stays there and stops once it moves on.
                Dim foliosTresPorciento As Integer = -(serieInfo.LastFolio * 0.1) + serieInfo.LastFolio
                If foliosTresPorciento = serieInfo.NextFolio - 1 Then
                    System.Windows.Forms.MessageBox.Show(String.Format("La serie {0} está a {1} folios de terminar.", serieInfo.Serie.ToString().Trim(), serieInfo.LastFolio - foliosTresPorciento), "Advertencia", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                End If

            Next

            Dim oOperationBal As New CLS_OperacionBAL
            ' The per-user query takes no arguments; the general query receives the extra-column
            ' fragment Campos.
            If PreFacturasPorUsuario = True Then
                dtOperationTable = oOperationBal.GetOperacionesPendientesTablePorUsuario
            Else
                dtOperationTable = oOperationBal.GetOperacionesPendientesTable(Campos, Nothing)
            End If
            LoadGridDataSource()

            Dim eProduct_as_Book As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("eProduct")
            dtCatalagoProductos = eProduct_as_Book.HeaderTable

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Unbinds the grid, lets the UI process that, then binds a new DataView over the freshly
    ''' loaded dtOperationTable.
    ''' </summary>
    Private Sub LoadGridDataSource()
        Try
            GridControl1.DataSource = Nothing
            Application.DoEvents()
            Dim dv As New Data.DataView(dtOperationTable)
            ' Only rows not yet generated (IsGenerated not 1, or null) in the ticket serie from
            ' the OnQ configuration are kept. Without RenvovikOnQConfigInfo, which Load sets
            ' only when ImportProcessPrefacturas is 2, the serie condition is left out.
            If RenvovikOnQConfigInfo Is Nothing Then
                dv.RowFilter = "(isGenerated<>1 or isGenerated is null)"
            Else
                dv.RowFilter = String.Format("(isGenerated<>1 or isGenerated is null) and Serie = '{0}'", RenvovikOnQConfigInfo.SerieBoletos)
            End If

            GridControl1.DataSource = dv
            Application.DoEvents()
        Catch ex As Exception
            MessageBox.Show(String.Format("LoadGridDataSource: {0}", ex.Message))
        End Try
    End Sub

    Private Sub CenterControls()
        ' The divisions produce Doubles that are rounded back to Integer: an 800x600 client area
        ' and a 300x100 control give Left 250 and Top 250.
        XtraProgressControl1.Top = Me.ClientSize.Height / 2 - XtraProgressControl1.Height / 2
        XtraProgressControl1.Left = Me.ClientSize.Width / 2 - XtraProgressControl1.Width / 2
    End Sub

    ''' <summary>
    ''' Runs the "SubSet-Garberex_FGRecepcion" subset if it is configured and then reloads the list;
    ''' unlike bbtnBoletos_ItemClick it leaves the check marks as they are.
    ''' </summary>
    Private Sub BarLargeButtonItem1_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnPublicoGeneral.ItemClick
        Dim bookOpen As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet()
        Dim SubsetInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = bookOpen.GetSubSetConfiguration("SubSet-Garberex_FGRecepcion")
        If Not IsNothing(SubsetInfo) Then
            Dim eBookElement As New WinForms.eBOOK.CLS_eBookElement
            eBookElement.ExecuteSubSet(SubsetInfo.Id, Nothing, False)
        End If

        InitData()

    End Sub

    Private Sub bbtnBoletos_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnBoletos.ItemClick


        Dim bookOpen As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet()
        Dim SubsetInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = bookOpen.GetSubSetConfiguration("SubSet-Garberex_Boletos")
        If Not IsNothing(SubsetInfo) Then
            Dim eBookElement As New WinForms.eBOOK.CLS_eBookElement
            eBookElement.ExecuteSubSet(SubsetInfo.Id, Nothing, False)
        End If
        ' Check marks are cleared unconditionally here, while blbRefacturar_ItemClick clears them
        ' only when the grid has rows.
        TempGridCheckMarksSelection.ClearSelection()
        InitData()
    End Sub

    Private Sub bbtnConsumos_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnConsumos.ItemClick
        Dim bookOpen As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet()
        Dim SubsetInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = bookOpen.GetSubSetConfiguration("SubSet-Garberex_Consumos")
        If Not IsNothing(SubsetInfo) Then
            Dim eBookElement As New WinForms.eBOOK.CLS_eBookElement
            eBookElement.ExecuteSubSet(SubsetInfo.Id, Nothing, False)
        End If
        InitData()
    End Sub

    Private Sub blbRefacturar_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles blbRefacturar.ItemClick
        Dim bookOpen As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet()
        Dim SubsetInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = bookOpen.GetSubSetConfiguration("SubSet-Refacturar")
        If Not IsNothing(SubsetInfo) Then
            Dim eBookElement As New WinForms.eBOOK.CLS_eBookElement
            eBookElement.ExecuteSubSet(SubsetInfo.Id, Nothing, False)
        End If
        If GridView1.RowCount > 0 Then
            TempGridCheckMarksSelection.ClearSelection()
        End If

        InitData()
    End Sub

    ''' <summary>
    ''' Opens the form as an MDI child when this form has an MDI parent, otherwise modally; either
    ''' way ViewSeries gets SerieBoletos wrapped in single quotes, so "B" becomes "'B'".
    ''' </summary>
    Private Sub BarLargeButtonItem2_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarLargeButtonItem2.ItemClick
        Dim iForm As New xFEC540011
        If Not Me.MdiParent Is Nothing Then
            iForm.MdiParent = Me.MdiParent
            iForm.ViewSeries = String.Format("'{0}'", RenvovikOnQConfigInfo.SerieBoletos)
            iForm.Show()
        Else
            iForm.ViewSeries = String.Format("'{0}'", RenvovikOnQConfigInfo.SerieBoletos)
            iForm.ShowDialog()
        End If
    End Sub
    ''' <summary>
    ''' Same MDI-or-modal pattern as BarLargeButtonItem2_ItemClick, for xFEC510010 with the same
    ''' quoted SerieBoletos.
    ''' </summary>
    Private Sub BarLargeButtonItemPendientes_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarLargeButtonItemPendientes.ItemClick
        Dim iForm As New xFEC510010
        If Not Me.MdiParent Is Nothing Then
            iForm.MdiParent = Me.MdiParent
            iForm.ViewSeries = String.Format("'{0}'", RenvovikOnQConfigInfo.SerieBoletos)
            iForm.Show()
        Else
            iForm.ViewSeries = String.Format("'{0}'", RenvovikOnQConfigInfo.SerieBoletos)
            iForm.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Parses FieldsOperation, a "|"-separated list of "expression&amp;alias" pairs, into Campos
    ''' and extra currency-formatted grid columns. "e.total&amp;Total|e.iva&amp;IVA" yields Campos
    ''' "e.total as Total,e.iva as IVA" and columns Total and IVA. An element without "&amp;" raises
    ''' an exception that the empty Catch swallows, keeping the columns and Campos parts added
    ''' before it.
    ''' </summary>
    Private Sub VerifyExtraColumnsOfOperation()

        Try
            Dim oGeneralConfigBal As New BusinessLayer.CLS_GeneralConfigBAL
            Dim GeneralConfig As CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo = oGeneralConfigBal.LoadGeneralConfiguracion()
            FieldOperation = GeneralConfig.FieldsOperation
            If FieldOperation <> "" Then
                Dim Fields As String() = FieldOperation.Split("|")
                For f As Integer = 0 To Fields.Count - 1
                    Dim Column As New DevExpress.XtraGrid.Columns.GridColumn
                    Dim FieldsElement As String() = Fields(f).Split("&")
                    ' IIf puts a comma before every item except the first, based on whether Campos
                    ' is still empty.
                    Campos &= String.Format("{0}{1} as {2}", IIf(Campos = "", "", ","), FieldsElement(0), FieldsElement(1))
                    ' The alias is both FieldName and Caption, so the query must return a column
                    ' with that alias for the grid to show values.
                    Column.FieldName = FieldsElement(1)
                    Column.Caption = FieldsElement(1)
                    ' Cell text and summary both use the currency format with two decimals.
                    Column.SummaryItem.DisplayFormat = "{0:c2}"

                    Column.DisplayFormat.FormatString = "{0:c2}"
                    Column.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom

                    GridView1.Columns.Add(Column)

                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
