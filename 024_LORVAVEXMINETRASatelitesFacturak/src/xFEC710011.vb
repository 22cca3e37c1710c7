' Keeps a grid of print templates that users can add, rename, save, and open for layout editing.
' InitData loads the templates into a DataView bound to the grid, and the Save button writes back
' only rows that were added or changed. A row's button records the row's id, name and type in the
' form's fields, finds the stored template by name, and routes "Rpt" templates to the xFEC710111
' dialog. SaveReportClicked later reads those same fields to save a designed layout.
Imports DevExpress.XtraEditors.Controls
Imports LORVAVEX.CFDLib
Imports LORVAVEX.MINETRA.Presentation
Imports DevExpress.XtraReports.UI
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms

Public Class xFEC710011

#Region "Glovales"
  ''' <summary>
  ''' Designer form whose panel supplies the report layout that SaveReportClicked saves.
  ''' </summary>
  Private FrmRptDesign As xFERV00010
  ''' <summary>
  ''' These three fields are set by the row button and reused by SaveReportClicked, so that button
  ''' must run first.
  ''' </summary>
  Private TemplateId As Integer
  Private TemplateName As String
  Private TemplateType As String
#End Region

#Region "Load"

  Private Sub xFEC710011_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
    Call InitData()
    Me.sbpVersion.Caption = "v" & My.Application.Info.Version.ToString
  End Sub

#End Region

#Region "Preview"

  Private Sub RepositoryItemButtonEdit1_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles RepositoryItemButtonEdit1.ButtonClick
    Try
      With Me.GridView1
        ' IIf evaluates both arguments, and a DBNull NUM_DOC (an unsaved row) becomes id 0.
        TemplateId = IIf(Not IsDBNull(.GetRowCellValue(.FocusedRowHandle, "NUM_DOC")), .GetRowCellValue(.FocusedRowHandle, "NUM_DOC"), 0)
        TemplateName = .GetRowCellValue(.FocusedRowHandle, "TemplateName").ToString()
        TemplateType = .GetRowCellValue(.FocusedRowHandle, "ReportType").ToString()
      End With
      Dim ITemplate As New CFDLib.CLS_PrintTemplateInfo
      ITemplate.Descripcion = TemplateName
      Dim BTemplate As New CFDLib.CLS_PrintTemplateBAL
      ' The lookup matches on Descripcion only; the first match is used when several share a name.
      Dim oTemplate = BTemplate.FindBy(ITemplate)
      If Not oTemplate Is Nothing AndAlso oTemplate.Count > 0 Then
        If Not TemplateType Is Nothing AndAlso TemplateType.Trim() = "Rpt" Then
          Call SetReportTemplateWithCrystalReport(oTemplate(0))
        Else
          Call SetReportTemplateWithDevExpress(oTemplate(0))
        End If
      Else
        ' With no stored match, the editor gets a record holding only the name.
        If Not TemplateType Is Nothing AndAlso TemplateType.Trim() = "Rpt" Then
          Call SetReportTemplateWithCrystalReport(ITemplate)
        Else
          Call SetReportTemplateWithDevExpress(ITemplate)
        End If
      End If

    Catch ex As Exception
      MessageBox.Show(ex.Message & "")
    End Try
  End Sub


#End Region

#Region "GridView"


  Private Sub bbtnNuevo_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnNuevo.ItemClick
    Try
      Me.GridView1.AddNewRow()
    Catch ex As Exception
      MessageBox.Show(String.Format("bbtnNuevo_ItemClick :{0}", ex.Message))
    End Try
  End Sub

  Private Sub GridView1_ShowingEditor(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles GridView1.ShowingEditor
    With Me.GridView1
      If .FocusedColumn.FieldName = "TemplateName" Then
        ' -2147483647 is the DevExpress new-item row handle, so the name is editable only there
        ' and stays fixed on existing rows.
        e.Cancel = Not (.FocusedRowHandle = -2147483647)
      End If
    End With
  End Sub

#End Region

#Region "Save"

  Private Sub bbtnGuardar_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnGuardar.ItemClick
    ' Saves the rows added or changed in the grid, then closes the form.
    Me.GridView1.UpdateCurrentRow()
    ' The empty filter and sort keep every row in the Added or ModifiedCurrent state; unchanged
    ' and deleted rows are skipped.
    For Each row As DataRow In CType(Me.GridControl1.DataSource, DataView).Table.Select("", "", DataViewRowState.Added Or DataViewRowState.ModifiedCurrent)
      ' A null NUM_DOC is saved with Id 0.
      Call New CFDLib.CLS_PrintTemplateBAL().Save(New CFDLib.CLS_PrintTemplateInfo With {.Id = If(IsDBNull(row("NUM_DOC")), 0, CInt(row("NUM_DOC"))), .Descripcion = row("TemplateName").ToString(), .ReportType = row("ReportType").ToString(), .ReportName = row("ReportName").ToString(), .Report = row("Report").ToString()})
    Next
    Me.Dispose(True)
  End Sub

#End Region

#Region "Data"
  Private Sub InitData()
    Try
      Dim DT = New CLS_PrintTemplateBAL().GetPrintTemplatesTable()
      Me.GridControl1.DataSource = New DataView(DT)
    Catch ex As Exception
      MessageBox.Show($"{ex.Message}")
    End Try
  End Sub
#End Region

#Region "CrystalReport"
  Private Sub SaveReportClicked(sender As Object, e As EventArgs)
    Try
      Dim ds As DevExpress.XtraReports.UI.XtraReport
      ds = Me.FrmRptDesign.XrDesignPanel1.Report

      Dim memory As New MemoryStream()
      ds.SaveLayout(memory)

      ' Rewinds the stream after SaveLayout so the reader gets the whole layout, not an empty
      ' string.
      memory.Position = 0
      Dim ReportSource As String
      Using reader As StreamReader = New StreamReader(memory)
        ReportSource = reader.ReadToEnd()

        ' The parts are not zero-padded, so month 3 gives "3", not "03".
        Dim arg = New String() {Now.Year.ToString(), Now.Month.ToString(), Now.Day.ToString(), Now.Hour.ToString(), Now.Minute.ToString(), Now.Second.ToString()}
        Dim BTemplate As New CFDLib.CLS_PrintTemplateBAL
        Dim ITemplate As New CFDLib.CLS_PrintTemplateInfo
        ITemplate.Id = TemplateId
        ITemplate.Descripcion = TemplateName
        ITemplate.ReportName = String.Format("Report{0}{1}{2}{3}{4}{5}.repx", arg)
        ITemplate.ReportType = "Rptx"
        ITemplate.Report = ReportSource
        BTemplate.Save(ITemplate)
        ' Reloads the grid so it shows the saved row.
        Call InitData()
      End Using
      Me.FrmRptDesign.Dispose()
    Catch ex As Exception
      MessageBox.Show(ex.Message & "")
    End Try
  End Sub
#End Region

  Private Sub SetReportTemplateWithCrystalReport(TemplateInfo As CLS_PrintTemplateInfo)
    Dim FERV00011 As xFEC710111 = Nothing
    Try
      FERV00011 = New xFEC710111(TemplateInfo)
      If FERV00011.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
        Call InitData()
      End If
      ' Finally still runs after this Return, so the dialog is always disposed.
      Return
    Catch ex As Exception
      MessageBox.Show(ex.Message & "")
    Finally
      If Not FERV00011 Is Nothing Then
        FERV00011.Dispose()
      End If
    End Try
  End Sub

End Class
