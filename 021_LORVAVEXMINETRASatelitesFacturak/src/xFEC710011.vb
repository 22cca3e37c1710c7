' Lets the user browse print templates in a grid and edit each template's layout in either a
' Crystal Reports editor or a DevExpress report designer. InitData binds the grid to a DataView
' over the template table, and the grid's row button looks the template up by name and routes it
' by ReportType. A "Rpt" template opens the Crystal editor modally, and any other type opens the
' DevExpress designer modelessly. A designer save serializes the layout back through
' CLS_PrintTemplateBAL and rebinds the grid, while the ribbon save button writes added or changed
' grid rows and closes the form. The four fields carry the chosen template between these steps.
Imports LORVAVEX.MINETRA.Library.ClsLogin
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasCore
Imports System.IO
Imports CrystalDecisions.CrystalReports.Engine
Imports DevExpress.XtraEditors
Imports CFDLib
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraGrid.Columns

Public Class xFEC710011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Declaration"
    ''' <summary>
    ''' These fields are shared by the row button handler, the designer setup and SaveReportClicked.
    ''' They describe the template opened most recently, so opening a second row overwrites them.
    ''' </summary>
    Dim FrmRptDesign As xFERV00010
    Dim TemplateId As Integer
    Dim TemplateName As String
    Dim TemplateType As String
#End Region

#Region "Form Events"

    Private Sub xFEC710011_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitData()
        sbpVersion.Caption = "v" & My.Application.Info.Version.ToString
        FormNameBarStaticItem.Caption = Me.Name
    End Sub

    Private Sub RepositoryItemButtonEdit1_ButtonClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles RepositoryItemButtonEdit1.ButtonClick
        Try
            With Me.GridView1
                ' An empty NUM_DOC becomes 0. TemplateName and ReportType then go through
                ' ToString, so the focused row must hold both cells; any failure falls to the
                ' Catch and shows its message.
                TemplateId = IIf(Not IsDBNull(.GetRowCellValue(.FocusedRowHandle, "NUM_DOC")), .GetRowCellValue(.FocusedRowHandle, "NUM_DOC"), 0)
                TemplateName = .GetRowCellValue(.FocusedRowHandle, "TemplateName").ToString
                TemplateType = .GetRowCellValue(.FocusedRowHandle, "ReportType").ToString
                Dim ReportTemplateInfo As New CLS_PrintTemplateInfo
                ReportTemplateInfo.Descripcion = TemplateName

                ' Templates are matched by description alone, and only the first match is used.
                ' With no match, the info carrying just the name is passed on, so the editor
                ' starts from that bare record.
                Dim TemplatesInfo As List(Of CLS_PrintTemplateInfo) = (New CLS_PrintTemplateBAL).FindBy(ReportTemplateInfo)
                If (Not TemplatesInfo Is Nothing AndAlso TemplatesInfo.Count > 0) Then
                    ' Only a type that is exactly "Rpt" after trimming goes to Crystal Reports;
                    ' any other value, including an empty one, opens the DevExpress designer.
                    If Not TemplateType Is Nothing AndAlso TemplateType.Trim = "Rpt" Then
                        SetReportTemplateWithCrystalReport(TemplatesInfo(0))
                    Else
                        SetReportTemplateWithDevExpress(TemplatesInfo(0))
                    End If
                Else
                    If Not TemplateType Is Nothing AndAlso TemplateType.Trim = "Rpt" Then
                        SetReportTemplateWithCrystalReport(ReportTemplateInfo)
                    Else
                        SetReportTemplateWithDevExpress(ReportTemplateInfo)
                    End If
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    Private Sub bbtnNuevo_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnNuevo.ItemClick, NewBarButtonItem.ItemClick
        Try
            Me.GridView1.AddNewRow()
        Catch ex As Exception
            MessageBox.Show(String.Format("bbtnNuevo_ItemClick :{0}", ex.Message))
        End Try
    End Sub

    Private Sub GridView1_ShowingEditor(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles GridView1.ShowingEditor
        If (Me.GridView1.FocusedColumn.FieldName = "TemplateName") Then
            ' The name can be typed only in the new-item row. Existing names stay fixed because
            ' the row button finds templates by this name.
            e.Cancel = GridView1.FocusedRowHandle <> DevExpress.XtraGrid.GridControl.NewItemRowHandle
        End If
    End Sub

    Private Sub bbtnGuardar_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnGuardar.ItemClick, SaveBarButtonItem.ItemClick
        ' Saves the rows added or changed in the grid, then closes the form. Layouts are saved from
        ' the designer's own save event.
        GridView1.UpdateCurrentRow()
        ' Select with an empty filter and sort returns only rows in the Added or modified state,
        ' so unchanged rows are skipped and deleted rows are not saved. A row with no NUM_DOC is
        ' saved with Id 0.
        For Each row As DataRow In CType(GridControl1.DataSource, DataView).Table.Select("", "", DataViewRowState.Added Or DataViewRowState.ModifiedCurrent)
            Call New CLS_PrintTemplateBAL().Save(New CLS_PrintTemplateInfo With {.Id = If(IsDBNull(row("NUM_DOC")), 0, CInt(row("NUM_DOC"))), .Descripcion = row("TemplateName").ToString, .ReportType = row("ReportType").ToString, .ReportName = row("ReportName").ToString, .Report = row("Report").ToString})
        Next
        ' Dispose(True) closes the form straight after the loop without re-reading the grid.
        Dispose(True)
    End Sub
#End Region

    Private Sub InitData()
        Try
            Dim dt As DataTable = New CLS_PrintTemplateBAL().GetPrintTemplatesTable
            Dim dv As New DataView(dt)
            ' bbtnGuardar casts DataSource back to DataView, so the grid must stay bound to a
            ' DataView.
            Me.GridControl1.DataSource = dv
        Catch ex As Exception
            MessageBox.Show(String.Format("{0}", ex.Message))
        End Try
    End Sub

    Private Sub SaveReportClicked(sender As Object, e As EventArgs)
        Try
            Dim XRD As XtraReport = FrmRptDesign.XrDesignPanel1.Report
            Dim ms As New MemoryStream
            ' Position is reset after SaveLayout so the reader starts at the beginning of the
            ' written layout rather than at its end.
            XRD.SaveLayout(ms)
            ms.Position = 0

            Dim reportLayout As String
            Using sr As New StreamReader(ms)
                reportLayout = sr.ReadToEnd()
                Dim NowDate As String() = {Now.Year.ToString, Now.Month.ToString, Now.Day.ToString, Now.Hour.ToString, Now.Minute.ToString, Now.Second.ToString}
                Dim XCL As New CLS_PrintTemplateBAL
                Dim CRTInfo As New CLS_PrintTemplateInfo
                CRTInfo.Id = TemplateId
                CRTInfo.Descripcion = TemplateName
                ' Each timestamp part is unpadded: with month 3, day 5, hour 9, minute 7 and
                ' second 2, the name is Report, then the year, then 35972, then .repx.
                CRTInfo.ReportName = String.Format("Report{0}{1}{2}{3}{4}{5}.repx", NowDate)
                ' Whatever the template's earlier type, a designer save always stores it as
                ' "Rptx".
                CRTInfo.ReportType = "Rptx"
                CRTInfo.Report = reportLayout
                XCL.Save(CRTInfo)
                ' Rebinds the grid to a new DataView built from the table GetPrintTemplatesTable
                ' returns, so the saved row is shown.
                InitData()
            End Using
            ' The designer is disposed only after a successful save; on an error it stays open and
            ' the message is shown.
            FrmRptDesign.Dispose()
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    Private Sub SaveFromDesigner(designer As xFERV00010, designerTemplateId As Integer, designerTemplateName As String)
        ' SaveReportClicked reads these fields, so they are set back to this designer and row.
        FrmRptDesign = designer
        TemplateId = designerTemplateId
        TemplateName = designerTemplateName
        SaveReportClicked(designer, EventArgs.Empty)
    End Sub

    Private Sub SetReportTemplateWithDevExpress(TemplateInfo As CLS_PrintTemplateInfo)
        Try
            With Me.GridView1
                ' Id comes from the looked-up record, while TemplateName keeps the grid row's
                ' value set by the row button.
                TemplateId = TemplateInfo.Id
                TemplateType = TemplateInfo.ReportType

                ' ReportName, and the layout read below, come from the focused grid row, not from
                ' TemplateInfo.
                Dim ReportName As String = IIf(Not IsDBNull(.GetRowCellValue(.FocusedRowHandle, "ReportName")), .GetRowCellValue(.FocusedRowHandle, "ReportName"), "")
                Dim PdfFacXml As String = MOD_General.gSystemConfig.ApplicationDirectory & "\facturaPDF.xml"
                Dim TempPdfFacXml As String = MOD_General.gSystemConfig.TempDirectory & "\facturaPDF.xml"
                If File.Exists(PdfFacXml) Then
                    If Not Directory.Exists(MOD_General.gSystemConfig.TempDirectory) Then
                        Directory.CreateDirectory(MOD_General.gSystemConfig.TempDirectory)
                        ' The data file is copied to the temp directory only when the temp copy is
                        ' missing, and an existing temp copy is left as it is. If the application
                        ' copy is absent, nothing is copied, yet the report still points at the
                        ' temp path.
                        File.Copy(PdfFacXml, TempPdfFacXml)
                    Else
                        If Not File.Exists(TempPdfFacXml) Then
                            File.Copy(PdfFacXml, TempPdfFacXml)
                        End If
                    End If
                End If
                'Creamos una instancia del formulario con el diseñador de reportes
                FrmRptDesign = New xFERV00010
                ' These locals are captured by the save lambdas, so this designer saves to the Id
                ' and name it opened with even after the fields change for another row.
                Dim Designer As xFERV00010 = FrmRptDesign
                Dim DesignerTemplateId As Integer = TemplateId
                Dim DesignerTemplateName As String = TemplateName
                ' A non-empty ReportName means the row holds a stored layout to load; otherwise a
                ' fresh XtraReportFactura is started.
                If Not ReportName Is Nothing AndAlso ReportName <> String.Empty Then
                    Dim ReportLayout As String = .GetRowCellValue(.FocusedRowHandle, "Report").ToString
                    Dim XRpt As XtraReport
                    Using StreamWriter As StreamWriter = New StreamWriter(New MemoryStream())
                        StreamWriter.Write(ReportLayout)
                        StreamWriter.Flush()
                        StreamWriter.BaseStream.Position = 0
                        ' The layout string is written into a memory stream and rewound so
                        ' FromStream reads it whole. The report is built before the Using block
                        ' disposes the writer and its stream.
                        XRpt = XtraReport.FromStream(StreamWriter.BaseStream, True)
                    End Using
                    XRpt.XmlDataPath = TempPdfFacXml
                    'Implementamos el reporte que esta en la tabla PrintTemplates
                    FrmRptDesign.XrDesignPanel1.OpenReport(XRpt)
                    ' Show is modeless, so this method returns at once and the save arrives later
                    ' through the SaveReportClick handler.
                    FrmRptDesign.Show()
                    'Agregamos el handler al evento SaveReportClick de XtraReportDesigner 
                    AddHandler FrmRptDesign.SaveReportClick, Sub() SaveFromDesigner(Designer, DesignerTemplateId, DesignerTemplateName)
                Else
                    'Creamos un nuevo reporte XtraReportFactura
                    Dim XRpt As New XtraReportFactura
                    XRpt.XmlDataPath = TempPdfFacXml
                    'Implementamos en el formulario
                    FrmRptDesign.XrDesignPanel1.OpenReport(XRpt)
                    FrmRptDesign.Show()
                    'Agregamos el handler al evento SaveReportClick de XtraReportDesigner 
                    AddHandler FrmRptDesign.SaveReportClick, Sub() SaveFromDesigner(Designer, DesignerTemplateId, DesignerTemplateName)
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    Private Sub SetReportTemplateWithCrystalReport(TemplateInfo As CLS_PrintTemplateInfo)
        Dim FrmRptEDI As xFEC710111 = Nothing
        Try
            'Instanciamos el reporte
            FrmRptEDI = New xFEC710111(TemplateInfo)
            ' ShowDialog blocks until the Crystal editor closes, and the grid is reloaded only
            ' when the editor returns OK.
            If FrmRptEDI.ShowDialog(Me) = DialogResult.OK Then
                InitData()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        Finally
            If Not FrmRptEDI Is Nothing Then
                ' Finally disposes the dialog whether it closed normally or threw.
                FrmRptEDI.Dispose()
            End If
        End Try
    End Sub


End Class
