' Imports CFD XML invoice files through a wizard. The user adds file paths to a file table, has
' the rows marked valid checked, then commits the page so that each checked file is loaded into a
' typed Comprobante and copied into an invoice table, and finally picks a direction and runs the
' import. The file table comes from CLS_ImportCFDBAL and is bound to both file grids, so files
' added on the first page reappear on the validation page. Load must run first, because every
' handler relies on the tables and check-mark helpers it creates. The shared bEnableEvents flag
' keeps one handler from starting while another is busy.
Imports System.ComponentModel
Imports CFD = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.LookAndFeel
Imports DevExpress.XtraSplashScreen
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraPivotGrid
Imports DevExpress.XtraPivotGrid.PivotGridField
Imports DevExpress.XtraCharts
Imports System.Drawing.Printing
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.MOD_General
Imports DevExpress.XtraEditors.Mask
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.PROCNASA.BusinessLayer

Public Class xFEC610011
#Region "Variables"
    ''' <summary>
    ''' File list taken from ImportCFDBAL.ImportCFDXMLTable and keyed by CfdFileName. The file
    ''' buttons add rows to it, and both file grids display it.
    ''' </summary>
    Private dtCFDin As DataTable
    ''' <summary>
    ''' One row per comprobante parsed in the validation page commit. The table is rebuilt from
    ''' scratch on every commit.
    ''' </summary>
    Private dtInvoices As DataTable
    ''' <summary>
    ''' Check-mark helper on the validation grid. It is created on the first ValidateFileSchema
    ''' call, and while it is Nothing the page commit produces an empty invoice table.
    ''' </summary>
    Private TempGridCheckMarksSelection As GridCheckMarksSelection
    ''' <summary>
    ''' Check-mark helper on the comprobantes grid, created once in InitData. The import button
    ''' reads its selected rows.
    ''' </summary>
    Private ComprobantesGridCheckMarkSelection As GridCheckMarksSelection
    ''' <summary>
    ''' Reset to 0 before each import loop, then reported in the message box and the completion page
    ''' text.
    ''' </summary>
    Private Counter As Integer = 0
    Private ImportCFDBAL As CLS_ImportCFDBAL

#End Region
#Region "Propiedades"
    ''' <summary>
    ''' Converted to an Integer and used as the initial index of the direction combo, so it must be
    ''' set before the form loads.
    ''' </summary>
    Public Property CFDDirection As CLS_ComprobanteInfo.eCFDDirection
#End Region
#Region "Eventos"

    ''' <summary>
    ''' bStart makes the body run only on the first Load. Show is called before the slow work so
    ''' that the wait cursor appears on a visible form.
    ''' </summary>
    Private Sub xFEC610011_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Me.Show()
                Me.Cursor = Cursors.WaitCursor
                Me.Text = My.Resources.AssemblyName
                StatusMinetraXtraStatusBar.FormName = Me.Name
                Try
                    ' The BAL is always built for FacturasEmitidas with an empty second argument,
                    ' whatever CFDDirection holds.
                    ImportCFDBAL = New CLS_ImportCFDBAL(CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas, "")
                    dtCFDin = ImportCFDBAL.ImportCFDXMLTable
                    ' Both tables must exist before InitData binds them to the grids. Otherwise
                    ' the comprobantes grid would be bound to Nothing.
                    CreateInvoiceTable()
                    CreateImageColumn()
                    InitData()
                Catch ex As Exception
                    MessageBox.Show(String.Format("xFEC610011_Load: {0}", ex.Message))
                Finally
                    SetProgramMessage("")
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub


    ''' <summary>
    ''' Both Cancel and Finish simply close the form, so nothing is rolled back on cancel.
    ''' </summary>
    Private Sub ImportCFDWizardControl_CancelClick(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ImportCFDWizardControl.CancelClick, ImportCFDWizardControl.FinishClick
        Me.Close()
    End Sub

    Private Sub XSDFileButtonEdit_ButtonClick(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles XSDFileButtonEdit.ButtonClick
        Try
            ' The edit control is passed as the sender, and the helper writes the chosen path into
            ' its EditValue.
            OpenFileDialog(XSDFileButtonEdit, "*.xsd")
        Catch ex As Exception
            MessageBox.Show(String.Format("XsdFilenameRepositoryItemButtonEdit_ButtonClick: {0}", ex.Message))
        End Try
    End Sub

    Private Sub FileSimpleButton_Click(sender As System.Object, e As System.EventArgs) Handles FileSimpleButton.Click
        Try
            Dim OpenFD As OpenFileDialog = New OpenFileDialog
            OpenFD.Filter = "*.xml|*.xml"
            If OpenFD.ShowDialog() = DialogResult.OK Then
                Dim FileName As String = OpenFD.FileName
                ' Apostrophes are doubled for the DataTable filter syntax, so C:\a'b.xml is
                ' searched as CfdFileName='C:\a''b.xml'.
                Dim strSearch As String = String.Format("{0}='{1}'", "CfdFileName", FileName.Replace("'", "''"))
                Dim fr As DataRow
                Dim FiledRows As DataRow() = dtCFDin.Select(strSearch)
                If FiledRows IsNot Nothing Then
                    ' A path already in the list is not added again. Only CfdFileName is filled,
                    ' and the other columns stay DBNull.
                    If FiledRows.Length = 0 Then
                        fr = dtCFDin.NewRow
                        fr("CfdFileName") = FileName
                        dtCFDin.Rows.Add(fr)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("bbtnFile_ItemClick : {0}", ex.Message))
        End Try
    End Sub

    Private Sub FolderSimpleButton_Click(sender As System.Object, e As System.EventArgs) Handles FolderSimpleButton.Click
        Try
            Dim folderDlg As FolderBrowserDialog = New FolderBrowserDialog
            folderDlg.ShowNewFolderButton = False
            If (folderDlg.ShowDialog() = DialogResult.OK) Then
                ' Only the top level of the chosen folder is searched. Each file goes through the
                ' same duplicate check as a single file.
                Dim xmlFiles As String() = System.IO.Directory.GetFiles(folderDlg.SelectedPath, "*.xml")
                For Each xmlFile As String In xmlFiles
                    Dim strSearch As String = String.Format("{0}='{1}'", "CfdFileName", xmlFile.Replace("'", "''"))
                    Dim fr As DataRow
                    Dim FiledRows As DataRow() = dtCFDin.Select(strSearch)
                    If FiledRows IsNot Nothing Then
                        If FiledRows.Length = 0 Then
                            fr = dtCFDin.NewRow
                            fr("CfdFileName") = xmlFile
                            dtCFDin.Rows.Add(fr)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("bbtnFolder_ItemClick : {0}", ex.Message))
        End Try
    End Sub

    Private Sub ValidateSimpleButton_Click(sender As System.Object, e As System.EventArgs) Handles ValidateSimpleButton.Click
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ValidateFileSchema()
            Catch ex As Exception
                MessageBox.Show(String.Format("ValidateSimpleButton_Click: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Runs when the validation page is committed. Clearing first means that going back and forward
    ''' again does not duplicate invoices.
    ''' </summary>
    Private Sub ValidateSchemaWizardPage_PageCommit(sender As System.Object, e As System.EventArgs) Handles ValidateSchemaWizardPage.PageCommit
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                dtInvoices.Clear()
                If TempGridCheckMarksSelection IsNot Nothing AndAlso TempGridCheckMarksSelection.SelectedCount > 0 Then
                    For I As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                        ' Each selected row is read as a DataRowView, and its path and version
                        ' drive the typed loader.
                        Dim CfdFileName As String = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(I), DataRowView))("CfdFileName").ToString.Trim
                        Dim CFDVersion As String = (TryCast(TempGridCheckMarksSelection.GetSelectedRow(I), DataRowView))("Version").ToString.Trim
                        Dim CFDL As Object = Nothing
                        Try
                            ' The version text picks the loader class. A version other than 2.0,
                            ' 2.2, 3.0 or 3.2 leaves CFDL as Nothing, so that file is skipped.
                            Select Case CFDVersion.Trim
                                Case "2.0"
                                    CFDL = CFD.cfdv2.Comprobante.LoadFromFile(CfdFileName)
                                Case "2.2"
                                    CFDL = CFD.cfdv2_2.Comprobante.LoadFromFile(CfdFileName)
                                Case "3.0"
                                    CFDL = CFD.cfdv3.Comprobante.LoadFromFile(CfdFileName)
                                Case "3.2"
                                    CFDL = CFD.cfdv3_2.Comprobante.LoadFromFile(CfdFileName)
                            End Select
                        Catch ex As Exception
                            ' A load failure is shown per file, and the loop moves on to the next
                            ' file.
                            MessageBox.Show(ex.Message)
                        End Try
                        If CFDL IsNot Nothing Then
                            ' CFDL is declared As Object, so the member access inside this block
                            ' is resolved at run time against whichever Comprobante version was
                            ' loaded.
                            With CFDL
                                Dim CFDRow As DataRow = dtInvoices.NewRow
                                CFDRow("Version") = CFDVersion
                                CFDRow("EmisorRFC") = .Emisor.rfc
                                CFDRow("EmisorNombre") = .Emisor.nombre
                                CFDRow("ReceptorRFC") = .Receptor.rfc
                                CFDRow("ReceptorNombre") = .Receptor.nombre
                                CFDRow("Serie") = .serie
                                ' The Folio column is Integer, so a folio that cannot convert to
                                ' Integer is left empty.
                                Dim FolioValue As Integer
                                If Integer.TryParse(Convert.ToString(.folio), FolioValue) Then CFDRow("Folio") = FolioValue
                                ' Fecha is a DateTime column and the amounts are Decimal. A value
                                ' that cannot convert throws to the outer Catch, which stops the
                                ' loop for the remaining files.
                                CFDRow("Fecha") = .fecha
                                CFDRow("Subtotal") = .subTotal
                                CFDRow("Total") = .total
                                'Iva
                                Dim ImpVal As Decimal = 0
                                ' IVA is the sum of every transferred tax amount. Traslados of
                                ' 16.00 and 0.00 give 16.00, and no Impuestos or Traslados gives
                                ' 0.
                                If .Impuestos IsNot Nothing AndAlso .Impuestos.Traslados IsNot Nothing Then
                                    If .Impuestos.Traslados.Count > 0 Then
                                        For A As Integer = 0 To .Impuestos.Traslados.Count - 1
                                            ImpVal += .Impuestos.Traslados(A).importe
                                        Next
                                    End If
                                End If
                                CFDRow("Iva") = ImpVal
                                'CFD
                                CFDRow("CFD") = CFDL
                                'XML
                                CFDRow("XML") = CLS_Xml.GetXMLString(CfdFileName, "")
                                CFDRow("CFDFileName") = CfdFileName
                                dtInvoices.Rows.Add(CFDRow)
                            End With
                        End If
                    Next
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("ValidateSchemaWizardPage_PageCommit: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Only checks that an import direction is chosen. It shares the busy guard with the other
    ''' buttons.
    ''' </summary>
    Private Sub ValidateCFDSimpleButton_Click(sender As System.Object, e As System.EventArgs) Handles ValidateCFDSimpleButton.Click
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ValidateCFDForImport()
            Catch ex As Exception
                MessageBox.Show(String.Format("ExportExcelBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub ImportCFDSimpleButton_Click(sender As System.Object, e As System.EventArgs) Handles ImportCFDSimpleButton.Click
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Stops with the direction warning already shown when no direction is selected.
                ' The Finally block still restores the flag and the cursor.
                If Not ValidateCFDForImport() Then Exit Sub
                If ComprobantesGridCheckMarkSelection IsNot Nothing AndAlso ComprobantesGridCheckMarkSelection.SelectedCount > 0 Then
                    Counter = 0
                    For I As Integer = 0 To ComprobantesGridCheckMarkSelection.SelectedCount - 1
                        ' Reads the XML text and the IsValid flag from each selected comprobante
                        ' row.
                        Dim XML As String = (TryCast(ComprobantesGridCheckMarkSelection.GetSelectedRow(I), DataRowView))("XML").ToString.Trim
                        Dim IsValid As Boolean = (TryCast(ComprobantesGridCheckMarkSelection.GetSelectedRow(I), DataRowView))("IsValid")
                        Dim IsValidString As String = (TryCast(ComprobantesGridCheckMarkSelection.GetSelectedRow(I), DataRowView))("IsValid").ToString.Trim
                        Try
                        Catch ex As Exception

                        End Try
                    Next
                    ' Reports Counter, then appends the same count to the completion page text and
                    ' moves the wizard to that page.
                    MessageBox.Show(String.Format("Se importaron {0} CFDs correctamente.", Counter), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    With Me.CompletionWizardPage1
                        .FinishText &= String.Format("{0}{0}Usted importó {1} comprobantes correctamente.", vbCrLf, Counter)
                    End With
                    Me.ImportCFDWizardControl.SetNextPage()
                Else
                    ' Shown when no comprobante is checked. The wizard then stays on the current
                    ' page.
                    MessageBox.Show("Debe elegir los comprobantes a que desea importar.")
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("ImportCFDSimpleButton_Click: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub
#End Region

#Region "Metodos"
    ''' <summary>
    ''' Binds both file grids to the same file table and fills the direction combo from the enum
    ''' names. It also makes sure a default XSD file exists.
    ''' </summary>
    Private Sub InitData()
        Try
            Me.SelectFilesGridControl.DataSource = Me.dtCFDin
            Me.ValidatedFilesGridControl.DataSource = Me.dtCFDin
            Me.ComprobantesGridControl.DataSource = Me.dtInvoices
            If ComprobantesGridCheckMarkSelection Is Nothing Then ComprobantesGridCheckMarkSelection = New GridCheckMarksSelection(ComprobantesGridView)
            ' Enum.GetNames returns the names ordered by value. The combo index therefore equals
            ' the enum value only when the values run consecutively from 0.
            For Each DirectionName As String In System.Enum.GetNames(GetType(CLS_ComprobanteInfo.eCFDDirection))
                Me.ImportInComboBoxEdit.Properties.Items.Add(DirectionName)
            Next
            Me.ImportInComboBoxEdit.SelectedIndex = CFDDirection
            Dim XsdFilename As String = "cfdv2.xsd"
            Dim XsdFullFilename As String = Path.Combine(gSystemConfig.TempDirectory, XsdFilename)
            ' The embedded cfdv2 schema is written to the temp directory only when it is missing
            ' there, so an existing file is reused as it is.
            If Not File.Exists(XsdFullFilename) Then
                If Not Directory.Exists(gSystemConfig.TempDirectory) Then
                    Directory.CreateDirectory(gSystemConfig.TempDirectory)
                End If
                CLS_FileAccess.WriteTextFile(XsdFullFilename, My.Resources.cfdv2)
            End If
            ' This path is the default for the check in ValidateFileSchema, which requires the
            ' file to exist.
            Me.XSDFileButtonEdit.EditValue = XsdFullFilename
        Catch ex As Exception
            MessageBox.Show(String.Format("InitData : {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Shows a file dialog filtered by the pattern, so "*.xsd" gives the filter "(*.xsd)|*.xsd".
    ''' Sender is late-bound and must expose EditValue.
    ''' </summary>
    Private Sub OpenFileDialog(Sender As Object, ByVal Extension As String)
        Dim fic As New OpenFileDialog
        fic.DefaultExt = Extension
        fic.Filter = String.Format("({0})|{0}", Extension)
        fic.Title = "Selecciona un archivo"
        fic.ShowDialog()
        ' A cancelled dialog leaves FileName empty, so the edit keeps its previous value.
        If Not String.IsNullOrEmpty(fic.FileName) Then Sender.EditValue = fic.FileName
        fic = Nothing
    End Sub

    ''' <summary>
    ''' Defines the invoice columns filled by the page commit. Folio is Integer, Fecha is DateTime
    ''' and the amounts are Decimal, so assigned values must convert to those types.
    ''' </summary>
    Private Sub CreateInvoiceTable()
        Try
            Dim dct As New DataTable("Invoices")
            Dim dc As DataColumn
            dc = New DataColumn("EmisorRFC", GetType(String)) : dct.Columns.Add(dc)
            dc = New DataColumn("EmisorNombre", GetType(String)) : dct.Columns.Add(dc)
            dc = New DataColumn("ReceptorRFC", GetType(String)) : dct.Columns.Add(dc)
            dc = New DataColumn("ReceptorNombre", GetType(String)) : dct.Columns.Add(dc)
            dc = New DataColumn("Serie", GetType(String)) : dct.Columns.Add(dc)
            ' Integer column. The page commit stores a folio only when it parses, so "0012"
            ' becomes 12 and "A12" stays DBNull.
            dc = New DataColumn("Folio", GetType(Integer)) : dct.Columns.Add(dc)
            dc = New DataColumn("Fecha", GetType(DateTime)) : dct.Columns.Add(dc)
            dc = New DataColumn("Subtotal", GetType(Decimal)) : dct.Columns.Add(dc)
            dc = New DataColumn("Iva", GetType(Decimal)) : dct.Columns.Add(dc)
            dc = New DataColumn("Total", GetType(Decimal)) : dct.Columns.Add(dc)
            dc = New DataColumn("CFD", GetType(Object)) : dct.Columns.Add(dc)
            dc = New DataColumn("XML", GetType(String)) : dct.Columns.Add(dc)
            dc = New DataColumn("CFDFileName", GetType(String)) : dct.Columns.Add(dc)
            dc = New DataColumn("Version", GetType(String)) : dct.Columns.Add(dc)
            dc = New DataColumn("IsValid", GetType(Boolean)) : dct.Columns.Add(dc)
            dc = New DataColumn("Mensaje", GetType(String)) : dct.Columns.Add(dc)
            Me.dtInvoices = dct
        Catch ex As Exception
            MessageBox.Show(String.Format("CreateInvoiceTable : {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the IsValid boolean cells in both grids with pictures. Check shows for True, Error1
    ''' for False and Disable for the grayed state.
    ''' </summary>
    Private Sub CreateImageColumn()
        Try
            Dim rpcheckEdit As RepositoryItemCheckEdit = TryCast(ValidatedFilesGridControl.RepositoryItems.Add("CheckEdit"), RepositoryItemCheckEdit)
            rpcheckEdit.PictureChecked = My.Resources.Check
            rpcheckEdit.PictureUnchecked = My.Resources.Error1
            rpcheckEdit.PictureGrayed = My.Resources.Disable
            rpcheckEdit.CheckStyle = CheckStyles.UserDefined

            ' The IsValid column must already exist on the view, or the With target is Nothing and
            ' the Catch reports the error.
            With ValidateFilesGridView.Columns("IsValid")
                .ColumnEdit = rpcheckEdit
                .Caption = .Caption & ""
            End With


            Dim rpcheckEdit2 As RepositoryItemCheckEdit = TryCast(ComprobantesGridControl.RepositoryItems.Add("CheckEdit"), RepositoryItemCheckEdit)
            rpcheckEdit2.PictureChecked = My.Resources.Check
            rpcheckEdit2.PictureUnchecked = My.Resources.Error1
            rpcheckEdit2.PictureGrayed = My.Resources.Disable
            rpcheckEdit2.CheckStyle = CheckStyles.UserDefined

            With ComprobantesGridView.Columns("IsValid")
                .ColumnEdit = rpcheckEdit2
                .Caption = .Caption & ""
            End With

        Catch ex As Exception
            MessageBox.Show(String.Format("CreateImageColumn: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Does not parse the files. It requires rows in the bound table and an existing XSD path, then
    ''' checks every visible row whose IsValid cell is True.
    ''' </summary>
    Private Sub ValidateFileSchema()
        Try
            Dim DT As DataTable = CType(ValidatedFilesGridControl.DataSource, DataTable)
            ' An empty file table returns without any message. Only a missing XSD path is
            ' reported.
            If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then
                If Not String.IsNullOrEmpty(XSDFileButtonEdit.Text) AndAlso File.Exists(XSDFileButtonEdit.Text.Trim) Then
                    If TempGridCheckMarksSelection Is Nothing Then
                        TempGridCheckMarksSelection = New GridCheckMarksSelection(ValidateFilesGridView)
                    End If
                    For I As Integer = 0 To ValidateFilesGridView.RowCount - 1
                        ' DBNull cells, which include rows never marked, are skipped. Rows checked
                        ' earlier are not unchecked here.
                        If (Not IsDBNull(ValidateFilesGridView.GetRowCellValue(I, GridColumnIsValid))) AndAlso CType(ValidateFilesGridView.GetRowCellValue(I, GridColumnIsValid), Boolean) Then
                            TempGridCheckMarksSelection.SelectRow(I, True)
                        End If
                    Next
                    ' Lets the grid repaint its new check marks before the busy flag is released.
                    Application.DoEvents()
                Else
                    MessageBox.Show("Debe indicar un archivo xsd válido para poder ealizar la validación de los comprobantes.")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("ValidateFileSchema: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Returns True as soon as a direction index is selected. On failure it warns the user and
    ''' moves focus to the combo.
    ''' </summary>
    Private Function ValidateCFDForImport() As Boolean
        Try
            If ImportInComboBoxEdit.SelectedIndex < 0 Then
                MessageBox.Show("Debe elegir hacia donde desea importar los comprobantes.")
                ImportInComboBoxEdit.Focus()
                Return False
            End If
            Return True
        Catch ex As Exception
            MessageBox.Show(String.Format("ValidateCFDForImport: {0}", ex.Message))
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the first current row whose CfdFileName matches exactly, or Nothing when none
    ''' matches. A Nothing name is searched as an empty string.
    ''' </summary>
    Private Function GetFileRow(ByVal FileName As String) As DataRow
        Dim fr As DataRow = Nothing
        Try
            If Me.dtCFDin IsNot Nothing AndAlso Me.dtCFDin.Rows.Count > 0 Then
                ' Quotes are doubled as in the file buttons, and DataViewRowState.CurrentRows
                ' excludes deleted rows.
                Dim drr As DataRow() = Me.dtCFDin.Select(String.Format("CfdFileName = '{0}'", If(FileName, "").Replace("'", "''")), "", DataViewRowState.CurrentRows)
                If drr IsNot Nothing AndAlso drr.Length > 0 Then
                    Return drr(0)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("GetFileRow: {0}", ex.Message))
        End Try
        Return fr
    End Function
#End Region

End Class
