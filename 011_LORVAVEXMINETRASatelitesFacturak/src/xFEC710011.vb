' Shows the stored print templates in an editable grid and opens the template designer that
' matches each row's report type. A row whose trimmed ReportType is "Rpt" goes to the modal
' xFEC710111 dialog; any other type goes to the xFERV00010 designer. A layout from that designer
' is saved through SaveFromDesigner and SaveReportClicked, which use the shared fields
' FrmRptDesign, TemplateId and TemplateName. The toolbar save writes added or changed grid rows
' back through CLS_PrintTemplateBAL and then closes the form.
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasCore
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraReports.UI

Public Class xFEC710011
    ''' <summary>
    ''' Holds the designer most recently opened or being saved; SaveReportClicked reads its panel's
    ''' report and disposes it.
    ''' </summary>
    Private FrmRptDesign As xFERV00010

    ''' <summary>
    ''' Set from the focused row, then from the looked-up template, and read again when a layout is
    ''' saved.
    ''' </summary>
    Private TemplateId As Integer
    Private TemplateName As String
    Private TemplateType As String

    Private Sub xFEC710011_Load(sender As Object, e As EventArgs) Handles Me.Load
        InitData()

        sbpVersion.Caption = "v" & My.Application.Info.Version.ToString
        FormNameBarStaticItem.Caption = MyBase.Name

    End Sub

    Private Sub RepositoryItemButtonEdit1_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles RepositoryItemButtonEdit1.ButtonClick

        Try

            With GridView1

                ' NUM_DOC falls back to 0 when null; for the DevExpress path this value is
                ' replaced by the looked-up template's Id.
                TemplateId = IIf(Not IsDBNull(.GetRowCellValue(.FocusedRowHandle, "NUM_DOC")), .GetRowCellValue(.FocusedRowHandle, "NUM_DOC"), 0)
                TemplateName = .GetRowCellValue(.FocusedRowHandle, "TemplateName").ToString
                TemplateType = .GetRowCellValue(.FocusedRowHandle, "ReportType").ToString

                ' The lookup is by description only, so when several templates share a name the
                ' first match returned is used.
                Dim _CLS_PrintTemplateInfo_4Search As New CLS_PrintTemplateInfo
                _CLS_PrintTemplateInfo_4Search.Descripcion = TemplateName

                Dim _CLS_PrintTemplateBAL As New CLS_PrintTemplateBAL
                Dim _List_CLS_PrintTemplateInfo As List(Of CLS_PrintTemplateInfo)
                _List_CLS_PrintTemplateInfo = _CLS_PrintTemplateBAL.FindBy(_CLS_PrintTemplateInfo_4Search)

                ' When nothing matches, the search object itself is passed on, carrying only the
                ' description.
                If Not _List_CLS_PrintTemplateInfo Is Nothing AndAlso _List_CLS_PrintTemplateInfo.Count > 0 Then

                    ' Only an exact "Rpt" after trimming picks the Crystal dialog; a null or any
                    ' other type goes to DevExpress.
                    If Not TemplateType Is Nothing AndAlso TemplateType.Trim() = "Rpt" Then
                        SetReportTemplateWithCrystalReport(_List_CLS_PrintTemplateInfo(0))
                    Else
                        SetReportTemplateWithDevExpress(_List_CLS_PrintTemplateInfo(0))

                    End If


                Else

                    If Not TemplateType Is Nothing AndAlso TemplateType.Trim() = "Rpt" Then
                        SetReportTemplateWithCrystalReport(_CLS_PrintTemplateInfo_4Search)
                    Else
                        SetReportTemplateWithDevExpress(_CLS_PrintTemplateInfo_4Search)
                    End If
                End If

            End With

        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try

    End Sub

    Private Sub bbtnNuevo_ItemClick(sender As Object, e As ItemClickEventArgs) Handles NewBarButtonItem.ItemClick, bbtnNuevo.ItemClick
        Try
            GridView1.AddNewRow()
        Catch ex As Exception
            MessageBox.Show($"bbtnNuevo_ItemClick :{ex.Message}")
        End Try
    End Sub


    Private Sub GridView1_ShowingEditor(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles GridView1.ShowingEditor
        With GridView1
            If .FocusedColumn.FieldName = "TemplateName" Then
                ' The template name can be typed only in the new-item row, so existing rows keep
                ' the name that the lookup depends on.
                e.Cancel = Not (.FocusedRowHandle = DevExpress.XtraGrid.GridControl.NewItemRowHandle)
            End If
        End With
    End Sub

    Private Sub bbtnGuardar_ItemClick(sender As Object, e As ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick, bbtnGuardar.ItemClick
        ' Saves the rows added or changed in the grid, then closes the form. Layouts are saved
        ' through the designer's save event in SaveReportClicked.
        GridView1.UpdateCurrentRow()
        ' The DataSource is the DataView set in InitData. Rows in the Added or ModifiedCurrent
        ' state are saved; deleted rows are not in this selection.
        For Each row As DataRow In CType(GridControl1.DataSource, DataView).Table.Select("", "", DataViewRowState.Added Or DataViewRowState.ModifiedCurrent)
            ' A new row with a null NUM_DOC is saved with Id 0.
            Call New CLS_PrintTemplateBAL().Save(New CLS_PrintTemplateInfo With {.Id = If(IsDBNull(row("NUM_DOC")), 0, CInt(row("NUM_DOC"))), .Descripcion = row("TemplateName").ToString, .ReportType = row("ReportType").ToString, .ReportName = row("ReportName").ToString, .Report = row("Report").ToString})
        Next
        Me.Dispose(True)
    End Sub

    Private Sub InitData()
        Try

            Dim _CLS_PrintTemplateBAL As New CLS_PrintTemplateBAL
            Dim _List_CLS_PrintTemplateInfo As DataTable
            ' Wrapping the table in a DataView matters because the save button casts DataSource
            ' back to DataView to reach the table's row states.
            _List_CLS_PrintTemplateInfo = _CLS_PrintTemplateBAL.GetPrintTemplatesTable
            Dim _DataView As New DataView(_List_CLS_PrintTemplateInfo)
            GridControl1.DataSource = _DataView

        Catch ex As Exception
            MessageBox.Show($"{ex.Message}")
        End Try
    End Sub

    Private Sub SaveReportClicked(sender As Object, e As EventArgs)
        Try
            Dim _XtraReport As XtraReport = FrmRptDesign.XrDesignPanel1.Report
            Dim _MemoryStream As New System.IO.MemoryStream()
            ' The layout is written into memory and rewound, so the reader returns the whole
            ' layout as one string for storage.
            _XtraReport.SaveLayout(_MemoryStream)
            _MemoryStream.Position = 0
            Using reader As New System.IO.StreamReader(_MemoryStream)
                Dim _ReportString As String = reader.ReadToEnd()
                ' Passed as a String array, so String.Format takes it as its six arguments. Parts
                ' are not zero-padded: month 3 and day 5 appear as "35".
                Dim fecha As String() = {Now.Year().ToString, Now.Month().ToString, Now.Day().ToString, Now.Hour().ToString(), Now.Minute().ToString(), Now.Second().ToString()}

                Dim _NewCLS_PrintTemplateBAL As New CLS_PrintTemplateBAL
                ' Any designer save stores the template as type "Rptx", so it reopens in the
                ' DevExpress designer.
                Dim _NewCLS_PrintTemplateInfo As New CLS_PrintTemplateInfo With {
                    .Id = TemplateId, .Descripcion = TemplateName, .ReportName = String.Format("Report{0}{1}{2}{3}{4}{5}.repx", fecha), .ReportType = "Rptx", .Report = _ReportString}

                _NewCLS_PrintTemplateBAL.Save(_NewCLS_PrintTemplateInfo)

                ' Reloads the grid so the saved row shows its new ReportName and Report.
                InitData()
            End Using

            ' The designer is disposed only after a successful save; an exception skips this and
            ' leaves it open.
            FrmRptDesign.Dispose()

        Catch ex As Exception
            MessageBox.Show(ex.Message & "")

        End Try
    End Sub

    ''' <summary>
    ''' Restores the fields to the values captured when this designer was opened, so a later button
    ''' click on another row cannot redirect the save.
    ''' </summary>
    Private Sub SaveFromDesigner(designer As xFERV00010, designerTemplateId As Integer, designerTemplateName As String)
        FrmRptDesign = designer
        TemplateId = designerTemplateId
        TemplateName = designerTemplateName
        SaveReportClicked(designer, EventArgs.Empty)
    End Sub

    Private Sub SetReportTemplateWithDevExpress(TemplateInfo As CLS_PrintTemplateInfo)
        Try

            With GridView1
                ' Id and type come from the looked-up template, but ReportName and Report below
                ' are read from the focused grid row.
                TemplateId = TemplateInfo.Id

                TemplateType = TemplateInfo.ReportType

                Dim ReportName As String = IIf(Not IsDBNull(.GetRowCellValue(.FocusedRowHandle, "ReportName")), .GetRowCellValue(.FocusedRowHandle, "ReportName"), "")
                Dim _FacturaPDFPath As String = gSystemConfig.ApplicationDirectory & "\facturaPDF.xml"
                Dim _NewFacturaPDFPath As String = gSystemConfig.TempDirectory & "\facturaPDF.xml"

                ' The sample data is copied to the temp directory once; an existing temp copy is
                ' not refreshed. If the source is missing, the report still points at the temp
                ' path.
                If System.IO.File.Exists(_FacturaPDFPath) Then

                    If Not System.IO.Directory.Exists(gSystemConfig.TempDirectory) Then
                        System.IO.Directory.CreateDirectory(gSystemConfig.TempDirectory)
                        System.IO.File.Copy(_FacturaPDFPath, _NewFacturaPDFPath)
                    Else

                        If Not System.IO.File.Exists(_NewFacturaPDFPath) Then
                            System.IO.File.Copy(_FacturaPDFPath, _NewFacturaPDFPath)
                        End If

                    End If

                End If

                FrmRptDesign = New xFERV00010
                Dim _Designer As xFERV00010 = FrmRptDesign
                ' Copied into locals so each designer's save handler keeps its own Id and name.
                Dim _DesignerTemplateId As Integer = TemplateId
                Dim _DesignerTemplateName As String = TemplateName

                If Not ReportName Is Nothing AndAlso Not ReportName = String.Empty Then

                    Dim reportString As String = .GetRowCellValue(.FocusedRowHandle, "Report").ToString

                    Dim report As XtraReport
                    ' The stored layout string is written back into a stream and rewound, so
                    ' XtraReport can load it from position 0.
                    Using writer As New System.IO.StreamWriter(New System.IO.MemoryStream())
                        writer.Write(reportString)
                        writer.Flush()
                        writer.BaseStream.Position = 0
                        report = XtraReport.FromStream(writer.BaseStream, True)
                    End Using
                    ' Binds the designer preview to the temp copy of facturaPDF.xml.
                    report.XmlDataPath = _NewFacturaPDFPath


                    FrmRptDesign.XrDesignPanel1.OpenReport(report)
                    FrmRptDesign.Show()

                    ' SaveReportClicked reads FrmRptDesign, TemplateId and TemplateName, which
                    ' are set to this designer and row before it runs.
                    AddHandler FrmRptDesign.SaveReportClick, Sub() SaveFromDesigner(_Designer, _DesignerTemplateId, _DesignerTemplateName)

                Else

                    ' When the row has no ReportName, the designer starts from a new
                    ' XtraReportFactura.
                    Dim _XtraReport As XtraReport = New XtraReportFactura()
                    _XtraReport.XmlDataPath = _NewFacturaPDFPath

                    FrmRptDesign.XrDesignPanel1.OpenReport(_XtraReport)
                    FrmRptDesign.Show()

                    AddHandler FrmRptDesign.SaveReportClick, Sub() SaveFromDesigner(_Designer, _DesignerTemplateId, _DesignerTemplateName)

                End If

            End With

        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the Crystal dialog modally over this form.
    ''' </summary>
    Private Sub SetReportTemplateWithCrystalReport(TemplateInfo As CLS_PrintTemplateInfo)
        Dim dlgReportDesigner As xFEC710111 = Nothing
        Try
            dlgReportDesigner = New xFEC710111(TemplateInfo)
            Dim Result As DialogResult = dlgReportDesigner.ShowDialog(Me)
            ' The grid is reloaded only when the dialog returns OK.
            If Result = Windows.Forms.DialogResult.OK Then InitData()
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        Finally
            ' The dialog is disposed here on every path, including after an exception.
            If Not dlgReportDesigner Is Nothing Then
                dlgReportDesigner.Dispose()
            End If
        End Try
    End Sub

End Class
