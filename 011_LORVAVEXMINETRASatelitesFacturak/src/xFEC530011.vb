' Lists receipt types with their stored report layouts in a grid, and lets the user edit a row's
' layout either in a Crystal Reports dialog or in a DevExpress report designer, chosen by the
' row's ReportType. InitData loads the grid from CLS_TipoComprobanteBAL and is called again after
' every change so the grid shows current data. For DevExpress, the designer is opened without
' blocking, and its save event is wired to SaveFromDesigner, which feeds SaveReportClicked. That
' method serialises the layout and stores it against the Id of the row the designer was opened
' for.
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.MODELS.ContractModels
Imports LORVAVEX.PROCNASA.BusinessLayer.CLS_FileAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.MODELS.ServiceModels
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.MODELS.DAL_BLL
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.XtraReportFactura
Imports DevExpress.XtraReports.UI

Public Class xFEC530011

#Region "Variables"
    ''' <summary>
    ''' The designer most recently opened or saved; SaveReportClicked reads its report and disposes
    ''' it.
    ''' </summary>
    Private FrmRptDesign As xFERV00010
    ''' <summary>
    ''' Id of the receipt type from the NUM_DOC column, used as the key when a layout is saved.
    ''' </summary>
    Private _TipoId As Integer
    Private _TypeName As String
    ''' <summary>
    ''' ReportType text of the focused row; a trimmed value of "Rpt" selects the Crystal path.
    ''' </summary>
    Private _TypeRpt As String
#End Region

    Private Sub xFEC530011_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            FormNameBarStaticItem.Caption = Me.Name
            ' The find panel opens on load so the grid can be searched right away.
            GridView1.ShowFindPanel()
            Call InitData()
        Catch ex As Exception
            MessageBox.Show("xFEC530011_Load: " & ex.Message)
        End Try
    End Sub

#Region "Eventos"
    Private Sub UploadFileBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles UploadFileBarLargeButtonItem.ItemClick
        Using xFEC530120 As New xFEC530120
            If xFEC530120.ShowDialog() = DialogResult.OK Then
            End If
        End Using
    End Sub

    Private Sub DownloadFileBarLargeButtonItem_ItemClick(sender As Object,
                                                         e As DevExpress.XtraBars.ItemClickEventArgs) Handles _
            DownloadFileBarLargeButtonItem.ItemClick
        Using xFEC530130 As New xFEC530130
            If xFEC530130.ShowDialog() = DialogResult.OK Then
                Call InitData()
            End If
            ' The grid is reloaded whenever the dialog closes, whatever its result.
            Call InitData()
        End Using
    End Sub

    Private Sub RepositoryItemButtonEdit1_Click(sender As Object, e As EventArgs) Handles RepositoryItemButtonEdit1.Click
        Try
            With GridView1
                ' These fields are read again by SaveReportClicked, so a save stores the layout
                ' under the Id of the row its designer was opened for.
                _TipoId = CInt(.GetRowCellValue(.FocusedRowHandle, "NUM_DOC"))
                _TypeRpt = .GetRowCellValue(.FocusedRowHandle, "ReportType").ToString()

                Dim bl As New CLS_TipoComprobanteBAL
                Dim tipoComprobanteInfo As CLS_TipoComprobanteInfo = bl.GetTipoComprobante(_TipoId)
                ' The grid's ReportType replaces the one from the database before either editor
                ' gets the info.
                tipoComprobanteInfo.ReportType = _TypeRpt
                ' Only a trimmed "Rpt" goes to Crystal; any other value, including "Rptx" as
                ' written by SaveReportClicked, opens the DevExpress designer.
                If _TypeRpt IsNot Nothing AndAlso _TypeRpt.Trim = "Rpt" Then
                    SetReportTemplateWithCrystalReport(tipoComprobanteInfo)
                Else
                    SetReportTemplateWithDevExpress(tipoComprobanteInfo)
                End If
            End With
        Catch e1 As Exception
            MessageBox.Show(e1.Message + "")
        End Try
    End Sub

    Private Sub PreviewBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        GridControl1.ShowPrintPreview()
    End Sub

    Private Sub Export2ExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles Export2ExcelBarButtonItem.ItemClick
        'Export and open excel file
        Call LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(GridControl1)
    End Sub

    Private Sub SearchBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick
        GridView1.ShowFindPanel()
    End Sub

#End Region

    Private Sub InitData()
        Try
            Dim bl As New CLS_TipoComprobanteBAL
            Dim dt As DataTable = bl.GetTiposComprobanteWithReportTable()

            ' The grid is bound through a DataView because SetReportTemplateWithDevExpress casts
            ' DataSource back to DataView to reach the underlying table.
            Dim mydataview As New DataView(dt)

            GridControl1.DataSource = mydataview
        Catch e As Exception
            MessageBox.Show(e.Message + "")
        End Try
    End Sub

    Private Sub SaveReportClicked(sender As Object, e As EventArgs)
        Try
            Dim report As XtraReport
            report = FrmRptDesign.XrDesignPanel1.Report
            Dim stream = New MemoryStream()
            report.SaveLayout(stream)
            ' SaveLayout leaves the position at the end, so it is reset before the layout is read
            ' back as text.
            stream.Position = 0
            Using reader As New StreamReader(stream)
                Dim myContent As String = reader.ReadToEnd()
                ' Date parts are formatted without zero padding; for example, hour 9 and minute 5
                ' become "95" in the file name.
                Dim timestat = {Now.Year.ToString(), Now.Month.ToString(), Now.Day.ToString(), Now.Hour.ToString(), Now.Minute.ToString(), Now.Second.ToString()}
                Dim bl As New CLS_TipoComprobanteBAL
                Dim info As New CLS_TipoComprobanteInfo
                info.Id = _TipoId
                info.ReportName = String.Format("Report{0}{1}{2}{3}{4}{5}.repx", timestat)
                ' Marking the saved row as "Rptx" sends later edits of this row to the DevExpress
                ' designer.
                info.ReportType = "Rptx"
                bl.SaveReportLayout(info, myContent)
                Call InitData()
            End Using
            ' If the save throws, the Catch shows the message and the designer stays open.
            FrmRptDesign.Dispose()
        Catch e1 As Exception
            MessageBox.Show(e1.Message + "")
        End Try
    End Sub

    ''' <summary>
    ''' Points the shared fields at the designer and Id captured when that designer was opened, so
    ''' the save cannot pick up a different row focused since then.
    ''' </summary>
    Private Sub SaveFromDesigner(designer As xFERV00010, tipoId As Integer)
        FrmRptDesign = designer
        _TipoId = tipoId
        SaveReportClicked(designer, EventArgs.Empty)
    End Sub

    Private Sub SetReportTemplateWithDevExpress(TipoInfo As CLS_TipoComprobanteInfo)
        Const fileXtraReport As String = "facturaPDF.xml"
        Try
            With GridView1
                _TipoId = CInt(.GetRowCellValue(.FocusedRowHandle, "NUM_DOC"))
                _TypeRpt = .GetRowCellValue(.FocusedRowHandle, "ReportType").ToString()
                ' A DBNull ReportName becomes an empty string; IIf evaluates both arguments before
                ' choosing.
                Dim _TemplateReport As String = IIf(Not IsDBNull(.GetRowCellValue(.FocusedRowHandle, "ReportName")), .GetRowCellValue(.FocusedRowHandle, "ReportName"), "")
                Dim _FilePathApp As String = gSystemConfig.ApplicationDirectory + "\" + fileXtraReport
                Dim _FilePathTemp As String = gSystemConfig.TempDirectory + "\" + fileXtraReport
                ' The sample data file is written from the embedded resource only when it is
                ' missing from the application directory.
                If Not File.Exists(_FilePathApp) Then
                    WriteTextFile(_FilePathApp, My.Resources.facturaPDF)
                End If
                If File.Exists(_FilePathApp) Then
                    ' The temp copy is made only when it is absent, so File.Copy never meets an
                    ' existing target and an edited temp file is kept.
                    If Not Directory.Exists(gSystemConfig.TempDirectory) Then
                        Directory.CreateDirectory(gSystemConfig.TempDirectory)
                        File.Copy(_FilePathApp, _FilePathTemp)
                    Else
                        If Not File.Exists(_FilePathTemp) Then
                            File.Copy(_FilePathApp, _FilePathTemp)
                        End If
                    End If
                End If

                FrmRptDesign = New xFERV00010()
                Dim designer As xFERV00010 = FrmRptDesign
                Dim tipoId As Integer = _TipoId

                Dim reportStr As String
                ' Get the current value of the "Report" cell. 
                Dim view As DataView = CType(GridControl1.DataSource, DataView)
                Dim tempTable As DataTable = view.Table
                ' Retrieve the column from the table. 
                Dim newColumn As DataColumn = tempTable.Columns("Report")
                ' A DBNull cell's ToString gives an empty string, which the next check treats as
                ' having no stored layout.
                reportStr = .GetRowCellValue(.FocusedRowHandle, newColumn.ColumnName).ToString()
                Dim report As XtraReport
                ' A stored layout is loaded only when both the report name and the layout text are
                ' non-empty; otherwise a fresh XtraReportFactura is opened.
                If _TemplateReport IsNot Nothing AndAlso _TemplateReport <> String.Empty AndAlso Not String.IsNullOrEmpty(reportStr) Then
                    Using writer As New StreamWriter(New MemoryStream)
                        writer.Write(reportStr)
                        writer.Flush()
                        writer.BaseStream.Position = 0
                        ' The report is built before the Using block disposes the writer together
                        ' with its MemoryStream.
                        report = XtraReport.FromStream(writer.BaseStream, True)
                    End Using
                    ' Either report reads its data from the temp copy of facturaPDF.xml prepared
                    ' above.
                    report.XmlDataPath = _FilePathTemp
                    FrmRptDesign.XrDesignPanel1.OpenReport(report)
                    FrmRptDesign.Show()
                    ' Each open creates a new designer, and this handler saves that designer
                    ' under the Id of the row it was opened for.
                    AddHandler FrmRptDesign.SaveReportClick, Sub() SaveFromDesigner(designer, tipoId)
                Else
                    report = New XtraReportFactura()
                    report.XmlDataPath = _FilePathTemp
                    FrmRptDesign.XrDesignPanel1.OpenReport(report)
                    FrmRptDesign.Show()
                    AddHandler FrmRptDesign.SaveReportClick, Sub() SaveFromDesigner(designer, tipoId)
                End If
            End With
        Catch e As Exception
            MessageBox.Show(e.Message + "")
        End Try
    End Sub

    Private Sub SetReportTemplateWithCrystalReport(TipoInfo As CLS_TipoComprobanteInfo)
        Dim xFEC530110 As xFEC530110 = Nothing
        Try
            xFEC530110 = New xFEC530110(TipoInfo)
            ' The grid is reloaded only when the Crystal dialog returns OK.
            If xFEC530110.ShowDialog(Me) = DialogResult.OK Then
                Call InitData()
            End If
        Catch e As Exception
            MessageBox.Show(e.Message + "")
        Finally
            ' The dialog is disposed in Finally, so it is released even when constructing or
            ' showing it throws.
            If (xFEC530110 IsNot Nothing) Then
                xFEC530110.Dispose()
            End If
        End Try
    End Sub

End Class
