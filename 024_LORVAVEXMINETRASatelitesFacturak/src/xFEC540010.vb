' Lists the invoices issued in a chosen year and month in a DevExpress grid and sends each toolbar
' action to a shared CLS_Invoices helper, passing it the rows ticked in the grid's checkbox
' column. The Load handler sets up the permissions, the column visibility, the checkbox selection,
' the default period and the saved layout before any button is used. The action handlers share one
' pattern: the bEnableEvents flag blocks a second click while an action runs, a wait cursor shows,
' and the flag and cursor reset in Finally. The grid layout is restored on load and saved on
' closing.
Imports System.ServiceModel
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Forms.Generic
Imports LORVAVEX.MINETRA.Framework.Net
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.MINETRA.WinForms.Node2Table
Imports LORVAVEX.PROCNASA.Classes


Public Class xFEC540010

    Private Sub xFEC540010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Permissions are applied first, so the buttons a user may not use are already off when
        ' the form appears.
        LoadUserPermissions()

        ' Column visibility is set before the saved layout is restored further down.
        SetCFDVersionColumns()
        ''Variable para hacer permitir la selección múltiple de registros, mediante el nuevo control "CheckBox" incorporado en la versión 16.2, del controlador de grid DevExpress
        TempGridCheckMarksSelection = New GridCheckMarksSelection(GridView1)

        Me.CreateImageColumn()
        ' The default period is the current year and month. MonthName returns the month in the
        ' current culture, and the query later maps that text back through GetMesNumber. In a
        ' Spanish culture, March gives "marzo" and then 3. In another culture the name matches no
        ' case, so the query stops with the month warning.
        benumAnio.EditValue = Now.Year
        becmbMes.EditValue = MonthName(Now.Month)
        sbpVersion.Caption = "v" & My.Application.Info.Version.ToString
        ' Restores the grid layout that FormClosing saved through SaveDevexpressLayout.
        RestoreDevexpressLayout(Me, Me.GridView1)
        ' InvoiceFunctions is created only here, so every action handler depends on Load having
        ' run.
        InvoiceFunctions = New CLS_Invoices()
    End Sub


    Private Sub xFEC540010_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Closing through BarLargeButtonItemSalir also passes through here, so the layout is saved
        ' on every normal close.
        SaveDevexpressLayout(Me, Me.GridView1)
    End Sub
    Private Sub bbtnVistaPrevia_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnVistaPrevia.ItemClick
        ' Reentrancy guard: while an action runs the flag is False, so a repeated click does
        ' nothing. It is reset in Finally, so an exception cannot leave every button dead.
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' The helper receives the checkbox selection object rather than the focused row,
                ' so it acts on the ticked rows.
                InvoiceFunctions.PrintPreview(TempGridCheckMarksSelection)
            Catch ex As Exception
                MessageBox.Show(String.Format("bbtnVistaPrevia_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub bbtnCfdXml_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbtnCfdXml.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' The form itself is passed so that the helper has an owner window for what it
                ' displays.
                InvoiceFunctions.ShowXML(TempGridCheckMarksSelection, Me)
            Catch ex As Exception
                MessageBox.Show(String.Format("bbtnCfdXml_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub bbtnEnviar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnEnviar.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Moves focus to the next control before the resend, so an editor that still holds
                ' focus gives it up first.
                Me.ProcessTabKey(True)
                InvoiceFunctions.ReSendByEmail(TempGridCheckMarksSelection, XtraProgressControl1, False)
            Catch ex As Exception
                MessageBox.Show(String.Format("bbtnEnviar_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub bbtnCancelarFactura_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnCancelarFactura.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' The two False arguments go to CLS_Invoices.Cancel as they stand. The progress
                ' control is passed so the helper can report progress.
                InvoiceFunctions.Cancel(TempGridCheckMarksSelection, XtraProgressControl1, False, False)
            Catch ex As Exception
                MessageBox.Show(String.Format("bbtnCancelarFactura_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub bbtnExportarExcel_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnExportarExcel.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Exports what GridControl1 currently holds and opens the file. This action is not
                ' tied to any permission in LoadUserPermissions.
                CLS_Excel.ExportAndOpenExcelFile(GridControl1)
            Catch ex As Exception
                MessageBox.Show(String.Format("bbtnExportarExcel_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Unlike the action handlers, the query does not use the bEnableEvents guard.
    ''' </summary>
    Private Sub bbtnConsultar_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbtnConsultar.ItemClick

        Try
            Dim oBAL = New BusinessLayer.CLS_ComprobanteBAL()
            Dim dt As DataTable
            ' CInt fails on an empty or non-numeric year. The outer Catch then shows only the
            ' exception message.
            Dim iAño As Integer = CInt(benumAnio.EditValue)
            Dim iMes As Integer = GetMesNumber(becmbMes.EditValue.ToString)
            Dim dv As DataView

            ' The caption changes before validation, so it shows the selected month even when the
            ' query stops below.
            Me.Text = String.Format("Facturas Emitidas [{0}]", becmbMes.EditValue.ToString)

            ' Only the lower bound is checked: 2008 stops here and 2009 passes. No upper limit is
            ' applied in this code.
            If iAño <= 2008 Then
                MessageBox.Show("Especifique un año valido dentro del rango [2009-2050]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            ' A return value of 0 from GetMesNumber means the text matched no month name.
            If iMes <= 0 Then
                MessageBox.Show("Especifique un mes dentro del rango [enero-diciembre]", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            dt = oBAL.GetComprobantesEmitidosTable(iAño, iMes)
            dv = New DataView(dt)
            ' Rows are sorted by series and then by folio number inside each series. For example,
            ' A-2 comes before A-10 as long as FolioNumber is a numeric column.
            dv.Sort = "FolioSeries,FolioNumber"
            ' The grid is bound to the sorted DataView rather than to the raw table, so the sort
            ' stays in place.
            GridControl1.DataSource = dv
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        End Try

    End Sub

    Private Sub bbtnAutoFilter_ItemClick(sender As Object, e As ItemClickEventArgs) Handles bbtnAutoFilter.ItemClick
        Try
            Me.GridView1.ShowFindPanel()
        Catch ex As Exception
            MessageBox.Show("bbtnAutoFilter_ItemClick : " & ex.Message)
        End Try

    End Sub

    Private Sub GridView1_RowStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles GridView1.RowStyle
        Dim View As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)
        ' Negative row handles are not data rows, for example group rows, so only real rows are
        ' read and coloured.
        If e.RowHandle >= 0 Then
            ' The "isCancelled" column must exist in the bound data. CreateImageColumn relies on
            ' the same column.
            Dim Category As Boolean = CBool(View.GetRowCellValue(e.RowHandle, View.Columns("isCancelled")))
            If Category = True Then
                ' Cancelled rows get a salmon-to-seashell background, alongside the icon drawn by
                ' CreateImageColumn.
                e.Appearance.BackColor = Color.Salmon
                e.Appearance.BackColor2 = Color.SeaShell
            End If
        End If
    End Sub

    Private Function GetMesNumber(ByVal MesName As String) As Integer
        Dim iNumMes As Integer
        ' The match ignores case through ToLower, so "Marzo" and "MARZO" both give 3. Any name not
        ' listed falls to Case Else.
        Select Case MesName.ToLower
            Case "enero"
                iNumMes = 1
            Case "febrero", "february"
                iNumMes = 2
            Case "marzo"
                iNumMes = 3
            Case "abril"
                iNumMes = 4
            Case "mayo"
                iNumMes = 5
            Case "junio"
                iNumMes = 6
            Case "julio"
                iNumMes = 7
            Case "agosto"
                iNumMes = 8
            Case "septiembre"
                iNumMes = 9
            Case "octubre"
                iNumMes = 10
            Case "noviembre"
                iNumMes = 11
            Case "diciembre"
                iNumMes = 12
            Case Else
                iNumMes = 0
        End Select
        Return iNumMes
    End Function

    ''' <summary>
    ''' Builds the report data for one voucher, found by its Id and book, together with the company,
    ''' voucher type and operation. On any failure it shows the message and returns Nothing.
    ''' </summary>
    Private Function SetDataSourceToReport(ByVal ComprobanteId As Integer, ByVal BookId As Integer, ByVal Serie As String) As CLS_InformeInfo
        Dim Informe As CLS_InformeInfo = Nothing

        Try
            Dim oComprobanteBal As New BusinessLayer.CLS_ComprobanteBAL
            Dim oOperacionBal As New CLS_OperacionBAL
            Dim oCompaniaBal As New CLS_CompaniaBAL
            Dim oSerieBal As New CLS_SerieBAL
            Dim oTipoComprobanteBal As New CLS_TipoComprobanteBAL
            Dim Compania As CLS_CompaniaInfo
            Dim Comprobante As New CLS_ComprobanteInfo
            Dim Operacion As CLS_OperacionInfo
            Dim Serieinfo As CLS_SerieInfo
            Dim TipoComprobante As CLS_TipoComprobanteInfo

            Comprobante.Id = ComprobanteId
            Comprobante.ComprobanteBookId = BookId

            ' The voucher must be loaded first, because the type and operation lookups below use
            ' its OperationType and OperationId.
            Comprobante = oComprobanteBal.GetComprobante(Comprobante)

            Compania = oCompaniaBal.GetCompaniaInfo()
            Serieinfo = oSerieBal.GetSeriesBySerie(Serie)
            TipoComprobante = oTipoComprobanteBal.GetTipoComprobante(Comprobante.OperationType)
            ' The operation is looked up through the series record returned for the Serie
            ' argument, not from the voucher alone.
            Operacion = oOperacionBal.GetOperacion(Serieinfo, Comprobante.OperationId)
            Informe = New CLS_InformeInfo() With {
                .Compania = Compania,
                .Comprobante = Comprobante,
                .Operacion = Operacion,
                .TipoComprobante = TipoComprobante}
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try

        Return Informe
    End Function

    ''' <summary>
    ''' Crear Columna para marcar en el grid los folios cancelados
    ''' </summary> 
    Private Sub CreateImageColumn()
        ' Create a repository check edit object
        Dim reCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit = TryCast(GridControl1.RepositoryItems.Add("CheckEdit"), DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit)
        ' With the UserDefined style, a checked value is drawn with the Deleted image, so
        ' cancelled rows show an icon instead of a tick.
        reCheckEdit.PictureChecked = My.Resources.Deleted
        reCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        ' Assign the repository check edit to the Check column
        With GridView1.Columns.Item("isCancelled")
            ' The repository item is assigned to the existing isCancelled column, so the column
            ' keeps its data binding and only its look changes.
            .ColumnEdit = reCheckEdit
            .Caption = .Caption & ""
        End With
    End Sub

    Private Sub CopyOperationBarLargeButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles CopyOperationBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Works on the ticked rows, and the progress control is passed so the helper can
                ' report progress.
                InvoiceFunctions.CopyOperation(TempGridCheckMarksSelection, XtraProgressControl1)
            Catch ex As Exception
                MessageBox.Show(String.Format("CopyOperationBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub


    Private Sub AddendaBarLargeButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles AddendaBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Adds addenda for the ticked rows through the shared helper.
                InvoiceFunctions.AddAddenda(TempGridCheckMarksSelection)
            Catch ex As Exception
                MessageBox.Show(String.Format("AddendaBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub ExportarXMLBarLargeButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ExportarXMLBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Exports the XML of the ticked rows through the shared helper.
                InvoiceFunctions.ExportXML(TempGridCheckMarksSelection)
            Catch ex As Exception
                MessageBox.Show(String.Format("ExportarXMLBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

#Region "REGION: Load Permissions"

    ''' <summary>
    ''' Carga los permisos del grupo de usuarios de la aplicación en Facturak,
    ''' deshabilita las opciones que no estén activas para el grupo de usuarios
    ''' </summary>
    Private Sub LoadUserPermissions()
        Try
            Dim oPermissionBal As New CLS_PermissionBAL

            ' The result is indexed by position. Each button below reads a fixed index.
            FacturakPermissions = oPermissionBal.GetUserPermissionsOverFacturak()

            ' If no permission object comes back, every button keeps the enabled state it was
            ' given in the designer.
            If FacturakPermissions IsNot Nothing Then

                ' Only the seven buttons listed here are gated. Query, search, Excel and PDF
                ' export stay as designed.
                Me.bbtnVistaPrevia.Enabled = FacturakPermissions(10)
                Me.bbtnEnviar.Enabled = FacturakPermissions(11)
                Me.CopyOperationBarLargeButtonItem.Enabled = FacturakPermissions(15)
                Me.bbtnCancelarFactura.Enabled = FacturakPermissions(16)
                Me.bbtnCfdXml.Enabled = FacturakPermissions(13)
                Me.AddendaBarLargeButtonItem.Enabled = FacturakPermissions(14)
                Me.ExportarXMLBarLargeButtonItem.Enabled = FacturakPermissions(17)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("LoadUserPermissions: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Oculta las columnas UUID y Fecha Timbrado según la versión de CFD configurada.
    ''' </summary>
    Private Sub SetCFDVersionColumns()
        Try

            Dim GeneralConfig As CLS_GeneralConfigInfo = New BusinessLayer.CLS_GeneralConfigBAL().LoadGeneralConfiguracion

            If GeneralConfig IsNot Nothing Then
                ' Both columns are hidden only when a saved configuration exists (Id > 0) and its
                ' version is CFD. In every other case, including a missing configuration, they
                ' stay visible.
                If GeneralConfig.Id > 0 AndAlso GeneralConfig.CFDVersion = (CLS_GeneralConfigInfo.eCFDVersion.CFD) Then
                    Me.UUIDGridColumn.Visible = False
                    Me.FechaTimbradoGridColumn.Visible = False
                End If
            End If


        Catch ex As Exception
            MessageBox.Show(String.Format("SetCFDVersionColumns: {0}", ex.Message))
        End Try
    End Sub

#End Region


    Private Sub BarLargeButtonItemSalir_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BarLargeButtonItemSalir.ItemClick
        Me.Close()
    End Sub

    Private Sub BarLargeButtonItemAyuda_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BarLargeButtonItemAyuda.ItemClick
        System.Diagnostics.Process.Start("")
    End Sub

    Private Sub BarLargeButtonItemExportarPDF_ItemClick(sender As Object, e As ItemClickEventArgs) Handles BarLargeButtonItemExportarPDF.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Exports PDFs for the ticked rows. This button is not gated by
                ' LoadUserPermissions.
                InvoiceFunctions.ExportPDF(TempGridCheckMarksSelection)
            Catch ex As Exception
                MessageBox.Show(String.Format("BarLargeButtonItemExportarPDF_ItemClick: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

#Region "Miembros"

    ''' <summary>
    ''' Starts as True so that the first click of any action is accepted. Each guarded handler sets
    ''' it to False and restores it.
    ''' </summary>
    Dim bEnableEvents As Boolean = True
    ''' <summary>
    ''' Created in Load over GridView1. Every invoice action reads the ticked rows from it.
    ''' </summary>
    Dim TempGridCheckMarksSelection As GridCheckMarksSelection
    Dim _xml As Xml.XmlDocument
    Private m_ComprobanteInfo As CLS_ComprobanteInfo
    ''' <summary>
    ''' Filled by LoadUserPermissions and kept for the life of the form.
    ''' </summary>
    Private FacturakPermissions As CLS_PERMISOS
    Private InvoiceFunctions As CLS_Invoices

#End Region

End Class
