' Shows a grid of document types with their stored report templates and lets the user edit the
' template of the focused row. The row button reads NUM_DOC and ReportType: a trimmed type of
' "Rpt" opens a modal Crystal Reports form, and any other type opens a non-modal DevExpress
' designer loaded with the stored layout or a default report. Saving from the designer turns the
' layout into XML text, stores it under a new timestamped .repx name with type "Rptx", and reloads
' the grid. FrmRptDesign and _TipoId are shared between opening and saving, so the save path first
' resets them from values captured when the designer opened.
Imports System.IO
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraReports.UI
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasCore
Imports LORVAVEX.PROCNASA.BusinessLayer

Public Class xFEC530011
    ''' <summary>
    ''' Holds the designer that was opened or saved most recently; opening another row replaces it.
    ''' </summary>
    Dim FrmRptDesign As xFERV00010
    ''' <summary>
    ''' Id of the document type being edited, taken from the NUM_DOC column and later used as the Id
    ''' of the saved layout.
    ''' </summary>
    Private _TipoId As Integer

    Private Sub xFEC530011_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Visualiza los mensajes de Error
        Try
            FormNameBarStaticItem.Caption = Name
            GridView1.ShowFindPanel()
            ' Fills the grid only after the find panel is shown; any failure is reported under
            ' this handler's name.
            InitData()
        Catch ex As Exception
            MessageBox.Show(String.Format("xFEC530011_Load: {0}", ex.Message))
        End Try
    End Sub

    Private Sub UploadFileBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles UploadFileBarLargeButtonItem.ItemClick
        Using Frm As New xFEC530120
            Frm.ShowDialog()
        End Using
    End Sub

    Private Sub DownloadFileBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles DownloadFileBarLargeButtonItem.ItemClick
        Using Frm As New xFEC530130
            If Frm.ShowDialog() = DialogResult.OK Then
                InitData()
            End If
            ' The grid reloads after the download dialog closes, whatever result the dialog
            ' returns.
            InitData()
        End Using
    End Sub


    Private _TypeName As String
    Private _TypeRpt As String
    Private Sub RepositoryItemButtonEdit1_Click(sender As Object, e As EventArgs) Handles RepositoryItemButtonEdit1.Click
        Try

            With GridView1
                ' _TipoId is kept in a field; each designer's save handler restores the value of
                ' the row it was opened for before SaveReportClicked reads it.
                _TipoId = CInt(.GetRowCellValue(.FocusedRowHandle, "NUM_DOC"))
                _TypeRpt = .GetRowCellValue(.FocusedRowHandle, "ReportType").ToString()
            End With
            ' Loads the stored record by id, then replaces its ReportType with the grid's value so
            ' the chosen form sees the same type that picked the branch.
            Dim TipoInfo As CLS_TipoComprobanteInfo = New CLS_TipoComprobanteBAL().GetTipoComprobante(_TipoId)
            TipoInfo.ReportType = _TypeRpt
            ' Only "Rpt", after trimming, goes to Crystal Reports; "Rptx", any other text or an
            ' empty type opens the DevExpress designer.
            If Not _TypeRpt Is Nothing AndAlso _TypeRpt.Trim = "Rpt" Then
                SetReportTemplateWithCrystalReport(TipoInfo)
            Else
                SetReportTemplateWithDevExpress(TipoInfo)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    Private Sub PreviewBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        GridControl1.ShowPrintPreview()
    End Sub

    Private Sub Export2ExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles Export2ExcelBarButtonItem.ItemClick
        MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(GridControl1)
    End Sub

    Private Sub SearchBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick
        GridView1.ShowFindPanel()
    End Sub


#Region "Procedimientos y Funciones"

    Private Sub InitData()
        ' Visualiza los mensajes de Error
        Try
            Dim FacturaService As New CLS_TipoComprobanteBAL()
            ' Obtiene los tipos de comprobante con su plantilla
            Dim Table As DataTable = FacturaService.GetTiposComprobanteWithReportTable()
            Dim View As New DataView(Table)
            ' Wraps the table in a DataView because SetReportTemplateWithDevExpress casts the
            ' DataSource back to DataView to find the Report column.
            GridControl1.DataSource = View
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    Private Sub SaveReportClicked(sender As Object, e As EventArgs)
        Try
            ' SaveLayout writes the layout as XML into the memory stream; rewinding lets it be
            ' read back as the text that SetReportTemplateWithDevExpress later loads from the
            ' Report column.
            Dim CRpt As XtraReport = FrmRptDesign.XrDesignPanel1.Report
            Dim ms As MemoryStream = New MemoryStream()
            CRpt.SaveLayout(ms)
            ms.Position = 0
            Using sr As New StreamReader(ms)
                Dim strXmlLayout As String = sr.ReadToEnd

                ' Date and time parts are not zero-padded, so a month of 3 and a day of 7 add "37"
                ' to the name, not "0307".
                Dim AppDatetime As String() = {Now.Year.ToString, Now.Month.ToString, Now.Day.ToString, Now.Hour.ToString, Now.Minute.ToString(), Now.Second.ToString()}
                Dim TipoService As New CLS_TipoComprobanteBAL
                ' Each save gets a new name and type "Rptx", so the next click on this row takes
                ' the DevExpress path.
                Dim InfoTipo As New CLS_TipoComprobanteInfo() With {.Id = _TipoId, .ReportName = String.Format("Report{0}{1}{2}{3}{4}{5}.repx", AppDatetime), .ReportType = "Rptx"}

                TipoService.SaveReportLayout(InfoTipo, strXmlLayout)
                InitData()
            End Using
            ' The designer is disposed only after a successful save; on an error the message is
            ' shown and the designer stays open.
            FrmRptDesign.Dispose()
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    ''' <summary>
    ''' Restores the shared fields from the designer's captured values before saving, so a save
    ''' still targets its own row after another row has been opened.
    ''' </summary>
    Private Sub SaveFromDesigner(designer As xFERV00010, tipoId As Integer)
        FrmRptDesign = designer
        _TipoId = tipoId
        SaveReportClicked(designer, EventArgs.Empty)
    End Sub

#End Region

    Private Sub SetReportTemplateWithDevExpress(ByVal TipoInfo As CLS_TipoComprobanteInfo)
        Try
            With GridView1
                _TipoId = CInt(.GetRowCellValue(.FocusedRowHandle, "NUM_DOC"))
                _TypeRpt = .GetRowCellValue(.FocusedRowHandle, "ReportType").ToString()
                ' A DBNull ReportName becomes an empty string, which later selects the default
                ' report.
                Dim ReportName As String = CStr(IIf(Not IsDBNull(.GetRowCellValue(.FocusedRowHandle, "ReportName")), .GetRowCellValue(.FocusedRowHandle, "ReportName"), ""))
                Dim SourceDir As String = gSystemConfig.ApplicationDirectory & "\facturaPDF.xml"

                Dim TargetDir As String = gSystemConfig.TempDirectory & "\facturaPDF.xml"
                ' Writes the sample data file from resources if it is missing, then copies it to
                ' the temp directory only when no copy is there yet, so an existing temp copy is
                ' never overwritten.
                If Not File.Exists(SourceDir) Then
                    Call CLS_FileAccess.WriteTextFile(SourceDir, My.Resources.facturaPDF)
                End If
                If File.Exists(SourceDir) Then
                    If Not Directory.Exists(gSystemConfig.TempDirectory) Then
                        Directory.CreateDirectory(gSystemConfig.TempDirectory)
                        File.Copy(SourceDir, TargetDir)
                    Else
                        If Not File.Exists(TargetDir) Then
                            File.Copy(SourceDir, TargetDir)
                        End If
                    End If
                End If

                FrmRptDesign = New xFERV00010
                ' Copied into locals so the lambda below keeps this designer and id after the
                ' fields change.
                Dim designer As xFERV00010 = FrmRptDesign
                Dim tipoId As Integer = _TipoId
                Dim Column As DataColumn = CType(GridControl1.DataSource, DataView).Table.Columns("Report")
                ' The Report column holds the layout as XML text, not bytes.
                Dim ReportBytes As String = .GetRowCellValue(.FocusedRowHandle, Column.ColumnName).ToString()
                'VALIDA SI LA PLANTILLA YA EXISTE
                If Not ReportName Is Nothing AndAlso ReportName <> String.Empty AndAlso Not String.IsNullOrEmpty(ReportBytes) Then
                    Dim myReport As XtraReport
                    ' Writes the text into a memory stream and rewinds it so FromStream reads from
                    ' the start; the Using block closes both after the load.
                    Using m As New StreamWriter(New MemoryStream)
                        m.Write(ReportBytes)
                        m.Flush()
                        m.BaseStream.Position = 0
                        myReport = XtraReport.FromStream(m.BaseStream, True)
                    End Using
                    ' Points the report at the temp copy of the sample XML so the designer has
                    ' data to preview.
                    myReport.XmlDataPath = TargetDir
                    FrmRptDesign.XrDesignPanel1.OpenReport(myReport)
                    FrmRptDesign.Show()


                    ' The save handler is attached to this designer instance only, and saves it
                    ' under the row it was opened for.
                    AddHandler FrmRptDesign.SaveReportClick, Sub() SaveFromDesigner(designer, tipoId)
                Else
                    Dim XtraReportFactura As New XtraReportFactura
                    XtraReportFactura.XmlDataPath = TargetDir
                    FrmRptDesign.XrDesignPanel1.OpenReport(XtraReportFactura)
                    FrmRptDesign.Show()
                    AddHandler FrmRptDesign.SaveReportClick, Sub() SaveFromDesigner(designer, tipoId)
                End If

            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try

    End Sub

    Private Sub SetReportTemplateWithCrystalReport(ByVal TipoInfo As CLS_TipoComprobanteInfo)
        Dim form As xFEC530110 = Nothing
        Try
            form = New xFEC530110(TipoInfo)
            ' The grid is reloaded only when the Crystal form returns OK; the Finally block
            ' disposes the form even after an exception.
            If form.ShowDialog(Me) = DialogResult.OK Then
                InitData()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        Finally
            If Not form Is Nothing Then
                form.Dispose()
            End If
        End Try
    End Sub
End Class
