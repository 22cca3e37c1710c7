' Runs a wizard that imports XML invoice files. The user first gathers file paths into dtCFDin by
' picking a single file or scanning a folder, with duplicate paths dropped. Validating then checks
' the grid rows whose IsValid flag is already set. Committing the schema page parses each checked
' file with the loader for its Version and writes one summary row per invoice into dtInvoices,
' which feeds the final grid where checked invoices are counted before the wizard moves on.
' dtCFDin backs two grids, and the inherited bEnableEvents flag keeps the handlers from running
' inside one another; Load must build both tables before InitData binds them.
Imports System.ComponentModel
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraWizard
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.ReportAddins
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.EVRERA.BusinessLayer
Public Class xFEC610011
    Inherits LORVAVEX.MINETRA.WinForms.MinetraGeneralXtraForm

#Region "Propeties"

#Region "Data Members"

    ''' <summary>
    ''' Table returned by ImportCFDBAL.ImportCFDXMLTable; the code here reads its CfdFileName,
    ''' Version and IsValid columns. InitData binds the same instance to both file grids, so rows
    ''' added on the selection page appear on the validation page without copying.
    ''' </summary>
    Private dtCFDin As DataTable
    ''' <summary>
    ''' Built by CreateInvoiceTable with one row per parsed file;
    ''' ValidateSchemaWizardPage_PageCommit clears and refills it each time that page is committed.
    ''' </summary>
    Private dtInvoices As DataTable

    ''' <summary>
    ''' Importar Comprobantes :D 
    ''' </summary>
    ''' <remarks></remarks>
    ''' 
    Private TempGridCheckMarksSelection As GridCheckMarksSelection
    ''' <summary>
    ''' Check-mark selection over ComprobantesGridView, created once in InitData; its selected rows
    ''' drive the loop in ImportCFDSimpleButton_Click, while TempGridCheckMarksSelection above is
    ''' created only by ValidateFileSchema.
    ''' </summary>
    Private ComprobantesGridCheckMarkSelection As GridCheckMarksSelection

    ''' <summary>
    ''' Facturas leidas
    ''' </summary>
    ''' <remarks></remarks>
    ''' 
    Private Counter As Integer = 0

    ''' <summary>
    ''' Objeto/Interfaz para el acceso a la capa de negocios
    ''' </summary>
    ''' <remarks></remarks>
    ''' 
    Private ImportCFDBAL As CLS_ImportCFDBAL

#End Region

#Region "Public Properties"

    Private m_CFDDirection As CLS_ComprobanteInfo.eCFDDirection

    ''' <summary>
    ''' InitData uses this value cast to Integer as the combo index, so it must be set before Load
    ''' runs. The index lines up with the combo items only when the enum values run 0, 1, 2 in the
    ''' same order as the names returned by Enum.GetNames.
    ''' </summary>
    Public Property CFDDirection() As CLS_ComprobanteInfo.eCFDDirection
        Get
            CFDDirection = m_CFDDirection
        End Get
        Set(ByVal value As CLS_ComprobanteInfo.eCFDDirection)
            m_CFDDirection = value
        End Set
    End Property

#End Region

#End Region

#Region "Events"

    ''' <summary>
    ''' bStart makes the setup run only on the first Load. bEnableEvents is cleared for the duration
    ''' so that button and page handlers entered during setup do nothing. Finally restores the flag
    ''' and cursor even when setup throws.
    ''' </summary>
    Private Sub xFEC610011_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Me.Show()
                Cursor = Cursors.WaitCursor
                Text = My.Resources.AssemblyName
                StatusMinetraXtraStatusBar.FormName = MyBase.Name
                Try
                    ' The business object is always built with ToProvider here, whatever
                    ' CFDDirection holds; CFDDirection only sets the combo selection in InitData.
                    ImportCFDBAL = New CLS_ImportCFDBAL(CLS_ComprobanteInfo.eCFDDirection.ToProvider, "")
                    dtCFDin = ImportCFDBAL.ImportCFDXMLTable
                    ' Order matters: dtInvoices must exist before InitData binds it to
                    ' ComprobantesGridControl; if it were still Nothing, the later Clear in
                    ' PageCommit would throw.
                    CreateInvoiceTable()
                    CreateImageColumn()
                    InitData()
                Catch ex As Exception
                    MessageBox.Show(String.Format("xFEC610011_Load: {0}", ex.Message))
                Finally
                    SetProgramMessage("")
                    bEnableEvents = True
                    Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Cancel and Finish share this handler, and both simply close the form.
    ''' </summary>
    Private Sub ImportCFDWizardControl_CancelClick(sender As Object, e As CancelEventArgs) Handles ImportCFDWizardControl.CancelClick, ImportCFDWizardControl.FinishClick
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes the chosen path into XSDFileButtonEdit through the OpenFileDialog helper below;
    ''' ValidateFileSchema later requires that path to exist.
    ''' </summary>
    Private Sub XSDFileButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles XSDFileButtonEdit.ButtonClick
        Try
            OpenFileDialog(XSDFileButtonEdit, "*.xsd")
        Catch ex As Exception
            MessageBox.Show(String.Format("XsdFilenameRepositoryItemButtonEdit_ButtonClick: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Adds one chosen XML path to dtCFDin. Cancelling the dialog adds nothing.
    ''' </summary>
    Private Sub FileSimpleButton_Click(sender As Object, e As EventArgs) Handles FileSimpleButton.Click
        Dim ofd As OpenFileDialog
        Try
            ofd = New OpenFileDialog()
            ofd.Filter = "*.xml|*.xml"
            If ofd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim FileName As String = ofd.FileName
                ' Single quotes are doubled so the path stays a valid DataTable.Select literal;
                ' for example, C:\O'Neil.xml becomes CfdFileName='C:\O''Neil.xml'.
                Dim FilterExpression As String = String.Format("{0}='{1}'", "CfdFileName", FileName.Replace("'", "''"))
                Dim newRow As DataRow
                Dim isExist As DataRow() = dtCFDin.Select(FilterExpression)
                ' Select returns an empty array when no row has this path, so a path already in
                ' the table is never added twice.
                If isExist IsNot Nothing AndAlso isExist.Length = 0 Then
                    newRow = dtCFDin.NewRow()
                    newRow("CfdFileName") = FileName
                    dtCFDin.Rows.Add(newRow)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("bbtnFile_ItemClick : {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Adds every XML file from the chosen folder to dtCFDin, skipping paths already present.
    ''' </summary>
    Private Sub FolderSimpleButton_Click(sender As Object, e As EventArgs) Handles FolderSimpleButton.Click
        Dim fd As FolderBrowserDialog

        Try
            fd = New FolderBrowserDialog()
            fd.ShowNewFolderButton = False
            If fd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' GetFiles without a SearchOption looks only at the top folder, not subfolders. If
                ' any step throws, the remaining files are skipped, but rows already added stay in
                ' the table.
                Dim Files As String() = IO.Directory.GetFiles(fd.SelectedPath, "*.xml")
                Dim FilterExpression As String
                Dim newRow As DataRow
                Dim isExist As DataRow()
                For Each FileName As String In Files
                    FilterExpression = String.Format("{0}='{1}'", "CfdFileName", FileName.Replace("'", "''"))
                    isExist = dtCFDin.Select(FilterExpression)
                    If isExist IsNot Nothing AndAlso isExist.Length = 0 Then
                        newRow = dtCFDin.NewRow()
                        newRow("CfdFileName") = FileName
                        dtCFDin.Rows.Add(newRow)
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("bbtnFolder_ItemClick : {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Entry point for ValidateFileSchema, guarded by bEnableEvents like the other handlers so a
    ''' second click during the work is ignored.
    ''' </summary>
    Private Sub ValidateSimpleButton_Click(sender As Object, e As EventArgs) Handles ValidateSimpleButton.Click
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                Me.ValidateFileSchema()
            Catch ex As Exception
                MessageBox.Show(String.Format("ValidateSimpleButton_Click: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Turns the files checked on the validation page into invoice rows before the wizard leaves
    ''' the page.
    ''' </summary>
    Private Sub ValidateSchemaWizardPage_PageCommit(sender As Object, e As EventArgs) Handles ValidateSchemaWizardPage.PageCommit
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                ' Cleared first so that going back and committing again does not add the same
                ' invoices twice.
                dtInvoices.Clear()
                ' If validation was never run, TempGridCheckMarksSelection is Nothing; in that
                ' case, or when nothing is checked, dtInvoices stays empty.
                If TempGridCheckMarksSelection IsNot Nothing AndAlso TempGridCheckMarksSelection.SelectedCount > 0 Then
                    For P As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1
                        Dim XmlFile As String
                        Dim xVersion As String

                        XmlFile = TryCast(TempGridCheckMarksSelection.GetSelectedRow(P), DataRowView)("CfdFileName").ToString.Trim
                        xVersion = TryCast(TempGridCheckMarksSelection.GetSelectedRow(P), DataRowView)("Version").ToString.Trim

                        Dim cfd As Object = Nothing
                        Try
                            ' Version picks the matching loader. An unlisted version, for example
                            ' "1.0", leaves cfd as Nothing, so the file is skipped with no
                            ' message. A load error shows its message, and that file is also
                            ' skipped.
                            Select Case xVersion.Trim
                                Case "2.0"
                                    cfd = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv2.Comprobante.LoadFromFile(XmlFile)
                                Case "2.2"
                                    cfd = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv2_2.Comprobante.LoadFromFile(XmlFile)
                                Case "3.0"
                                    cfd = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3.Comprobante.LoadFromFile(XmlFile)
                                Case "3.2"
                                    cfd = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(XmlFile)
                            End Select
                        Catch ex As Exception
                            MessageBox.Show(ex.Message)
                        End Try
                        If cfd IsNot Nothing Then
                            ' cfd is typed Object, so the members below are bound late at run
                            ' time. A member missing from the loaded type throws into the outer
                            ' Catch, which stops processing the remaining files.
                            With cfd
                                Dim newRow As DataRow
                                newRow = dtInvoices.NewRow()
                                newRow("Version") = xVersion
                                newRow("EmisorRFC") = .Emisor.rfc
                                newRow("EmisorNombre") = .Emisor.nombre
                                newRow("ReceptorRFC") = .Receptor.rfc
                                newRow("ReceptorNombre") = .Receptor.nombre
                                newRow("Serie") = .serie
                                ' The Folio column is Integer, so a folio that cannot convert to
                                ' Integer is left empty.
                                Dim FolioValue As Integer
                                ' Example: a folio of "A12" fails TryParse and leaves Folio as
                                ' DBNull, while "0012" stores 12.
                                If Integer.TryParse(Convert.ToString(.folio), FolioValue) Then newRow("Folio") = FolioValue
                                newRow("Fecha") = .fecha
                                newRow("Subtotal") = .subTotal
                                newRow("Total") = .total

                                ' Iva is the sum of the importe of every transfer tax. Two
                                ' transfers of 16.00 and 3.20 give 19.20; with no Impuestos or no
                                ' Traslados it stays 0.
                                Dim iva As Decimal = 0

                                If .Impuestos IsNot Nothing Then
                                    If .Impuestos.Traslados IsNot Nothing Then
                                        If .Impuestos.Traslados.Count > 0 Then
                                            For g As Integer = 0 To (.Impuestos.Traslados.Count - 1)
                                                iva += .Impuestos.Traslados(g).importe
                                            Next
                                        End If
                                    End If
                                End If

                                newRow("Iva") = iva

                                ' Keeps the parsed object itself in the Object-typed column so
                                ' later steps can use it without reloading the file.
                                newRow("CFD") = cfd

                                ' Stores the text returned by CLS_Xml.GetXMLString for the file;
                                ' the import loop later reads this column back as XmlFile.
                                newRow("XML") = CLS_Xml.GetXMLString(XmlFile, "")

                                newRow("CFDFileName") = XmlFile

                                dtInvoices.Rows.Add(newRow)
                            End With
                        End If
                    Next
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("ValidateSchemaWizardPage_PageCommit: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Runs only the destination check in ValidateCFDForImport; its True or False result is not
    ''' used here.
    ''' </summary>
    Private Sub ValidateCFDSimpleButton_Click(sender As Object, e As EventArgs) Handles ValidateCFDSimpleButton.Click
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                Me.ValidateCFDForImport()
            Catch ex As Exception
                MessageBox.Show(String.Format("ExportExcelBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Requires a destination and at least one checked invoice. Counter is set to 0 at the start of
    ''' each click, and its value after the loop is what the message box and FinishText report.
    ''' </summary>
    Private Sub ImportCFDSimpleButton_Click(sender As Object, e As EventArgs) Handles ImportCFDSimpleButton.Click
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                ' Exit Sub inside the Try still runs the Finally, so bEnableEvents and the cursor
                ' are restored.
                If Not Me.ValidateCFDForImport() Then Exit Sub
                If ComprobantesGridCheckMarkSelection IsNot Nothing AndAlso ComprobantesGridCheckMarkSelection.SelectedCount > 0 Then

                    Counter = 0

                    ' Reads the XML text, IsValid flag and Mensaje from each checked row of
                    ' ComprobantesGridView.
                    For P As Integer = 0 To ComprobantesGridCheckMarkSelection.SelectedCount - 1
                        Dim XmlFile As String
                        Dim IsValid As Boolean
                        Dim Mensaje As String

                        XmlFile = TryCast(ComprobantesGridCheckMarkSelection.GetSelectedRow(P), DataRowView)("XML").ToString.Trim
                        IsValid = TryCast(ComprobantesGridCheckMarkSelection.GetSelectedRow(P), DataRowView)("IsValid")
                        Mensaje = TryCast(ComprobantesGridCheckMarkSelection.GetSelectedRow(P), DataRowView)("Mensaje").ToString.Trim

                        Try
                            If IsValid = True Then
                            End If
                        Catch ex As Exception
                        End Try

                    Next

                    MessageBox.Show(String.Format("Se importaron {0} CFDs correctamente.", Counter), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    With CompletionWizardPage1
                        ' += appends, so each successful click adds another line to the finish
                        ' page. ControlChars.NewLine passed as {0} twice puts a blank line before
                        ' the sentence.
                        .FinishText += String.Format("{0}{0}Usted importó {1} comprobantes correctamente.", ControlChars.NewLine, Counter)
                    End With

                    ' Moves the wizard to the page after the current one once the count has been
                    ' shown.
                    ImportCFDWizardControl.SetNextPage()

                Else
                    MessageBox.Show("Debe elegir los comprobantes a que desea importar.")
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("ImportCFDSimpleButton_Click: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Binds the grids, fills the destination combo and makes sure a default XSD file exists. A
    ''' failure at any step shows a message and skips the remaining steps.
    ''' </summary>
    Private Sub InitData()
        Try
            SelectFilesGridControl.DataSource = dtCFDin
            ValidatedFilesGridControl.DataSource = dtCFDin
            ComprobantesGridControl.DataSource = dtInvoices
            ' Created only once, so repeated calls keep the existing check marks.
            If ComprobantesGridCheckMarkSelection Is Nothing Then ComprobantesGridCheckMarkSelection = New GridCheckMarksSelection(ComprobantesGridView)

            ' Combo items are the enum names in value order, and the starting selection comes from
            ' CFDDirection.
            Dim items As String() = [Enum].GetNames(GetType(CLS_ComprobanteInfo.eCFDDirection))
            Dim item As String
            For Each item In items
                ImportInComboBoxEdit.Properties.Items.Add(item)
            Next
            ImportInComboBoxEdit.SelectedIndex = CInt(CFDDirection)

            ' The embedded cfdv2 schema is written to the temp folder only when the file is
            ' missing, creating the folder if needed. An existing file there is reused without
            ' being overwritten.
            Dim xResourceName As String = "cfdv2.xsd"
            Dim xFile As String = IO.Path.Combine(gSystemConfig.TempDirectory, xResourceName)
            If Not IO.File.Exists(xFile) Then
                ' Valida el Directorio de Temporales
                If Not IO.Directory.Exists(gSystemConfig.TempDirectory) Then IO.Directory.CreateDirectory(gSystemConfig.TempDirectory)

                ' Guarda el recurso Temporalmente
                CLS_FileAccess.WriteTextFile(xFile, My.Resources.cfdv2)

            End If
            XSDFileButtonEdit.EditValue = xFile
        Catch ex As Exception
            MessageBox.Show(String.Format("InitData : {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Sender is bound late, so any control with an EditValue property works. If the dialog is
    ''' cancelled, FileName stays empty and EditValue is left unchanged. With "*.xsd" the filter
    ''' becomes "(*.xsd)|*.xsd".
    ''' </summary>
    Private Sub OpenFileDialog(ByVal Sender As Object, ByVal Extension As String)
        Dim ofd As OpenFileDialog
        ofd = New OpenFileDialog()
        With ofd
            .DefaultExt = Extension
            .Filter = String.Format("({0})|{0}", Extension)
            .Title = "Selecciona un archivo"
            .ShowDialog()
            If Not String.IsNullOrEmpty(.FileName) Then Sender.EditValue = .FileName
        End With
        ofd = Nothing
    End Sub

    ''' <summary>
    ''' Defines the columns that PageCommit fills. Folio is Integer, Fecha is DateTime and the
    ''' amounts are Decimal, so values that cannot convert throw when assigned. If creation fails,
    ''' dtInvoices stays Nothing.
    ''' </summary>
    Private Sub CreateInvoiceTable()
        Try
            Dim dt As DataTable
            Dim dc As DataColumn

            dt = New DataTable("Invoices")
            dc = New DataColumn("EmisorRFC", GetType(String))
            dt.Columns.Add(dc)
            dc = New DataColumn("EmisorNombre", GetType(String))
            dt.Columns.Add(dc)
            dc = New DataColumn("ReceptorRFC", GetType(String))
            dt.Columns.Add(dc)
            dc = New DataColumn("ReceptorNombre", GetType(String))
            dt.Columns.Add(dc)
            dc = New DataColumn("Serie", GetType(String))
            dt.Columns.Add(dc)
            dc = New DataColumn("Folio", GetType(Integer))
            dt.Columns.Add(dc)
            dc = New DataColumn("Fecha", GetType(DateTime))
            dt.Columns.Add(dc)
            dc = New DataColumn("Subtotal", GetType(Decimal))
            dt.Columns.Add(dc)
            dc = New DataColumn("Iva", GetType(Decimal))
            dt.Columns.Add(dc)
            dc = New DataColumn("Total", GetType(Decimal))
            dt.Columns.Add(dc)
            dc = New DataColumn("CFD", GetType(Object))
            dt.Columns.Add(dc)
            dc = New DataColumn("XML", GetType(String))
            dt.Columns.Add(dc)
            dc = New DataColumn("CFDFileName", GetType(String))
            dt.Columns.Add(dc)
            dc = New DataColumn("Version", GetType(String))
            dt.Columns.Add(dc)
            dc = New DataColumn("IsValid", GetType(Boolean))
            dt.Columns.Add(dc)
            dc = New DataColumn("Mensaje", GetType(String))
            dt.Columns.Add(dc)

            dtInvoices = dt
        Catch ex As Exception
            MessageBox.Show(String.Format("CreateInvoiceTable : {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Registers an image check editor on each grid and binds it to that grid's IsValid column, so
    ''' the flag is drawn as a picture for checked, unchecked and grayed states.
    ''' </summary>
    Private Sub CreateImageColumn()
        Try
            Dim edit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
            edit = CType(ValidatedFilesGridControl.RepositoryItems.Add("CheckEdit"),  _
                          DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit)
            With edit
                .PictureChecked = My.Resources.Check
                .PictureUnchecked = My.Resources.Error1
                .PictureGrayed = My.Resources.Disable
                .CheckStyle = CType(16, DevExpress.XtraEditors.Controls.CheckStyles)
            End With

            ' Columns("IsValid") must already exist on the view; if it does not, the access throws
            ' and the catch shows the error.
            With ValidateFilesGridView.Columns("IsValid")
                .ColumnEdit = edit
                .Caption = .Caption & ""
            End With

            Dim edit2 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
            edit2 = CType(ComprobantesGridControl.RepositoryItems.Add("CheckEdit"), _
                          DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit)
            With edit2
                .PictureChecked = My.Resources.Check
                .PictureUnchecked = My.Resources.Error1
                .PictureGrayed = My.Resources.Disable
                .CheckStyle = CType(16, DevExpress.XtraEditors.Controls.CheckStyles)
            End With

            With ComprobantesGridView.Columns("IsValid")
                .ColumnEdit = edit2
                .Caption = .Caption & ""
            End With


        Catch ex As Exception
            MessageBox.Show(String.Format("CreateImageColumn: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Requires the validation table to have rows and the XSD path to point at an existing file. It
    ''' then checks every grid row whose IsValid is already True; the XSD file is only tested for
    ''' existence here.
    ''' </summary>
    Private Sub ValidateFileSchema()
        Try
            Dim dt As DataTable
            dt = CType(ValidatedFilesGridControl.DataSource, DataTable)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                If Not String.IsNullOrEmpty(XSDFileButtonEdit.Text) AndAlso IO.File.Exists(XSDFileButtonEdit.Text.Trim) Then
                    If TempGridCheckMarksSelection Is Nothing Then TempGridCheckMarksSelection = New GridCheckMarksSelection(ValidateFilesGridView)
                    ' Walks the rows by visible handle. Rows whose IsValid is DBNull or False are
                    ' left as they were, so earlier check marks are not cleared; for example,
                    ' values True, DBNull, False check only the first row.
                    For R As Integer = 0 To ValidateFilesGridView.RowCount - 1
                        If Not IsDBNull(ValidateFilesGridView.GetRowCellValue(R, GridColumnIsValid)) AndAlso CBool(ValidateFilesGridView.GetRowCellValue(R, GridColumnIsValid)) Then
                            TempGridCheckMarksSelection.SelectRow(R, True)
                        End If
                    Next
                    ' Lets the grid repaint its new check marks before the wait cursor is reset.
                    Application.DoEvents()
                Else
                    MessageBox.Show("Debe indicar un archivo xsd válido para poder ealizar la validación de los comprobantes.")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("ValidateFileSchema: {0}", ex.Message))
        End Try
    End Sub

    Private Function ValidateCFDForImport() As Boolean
        Try
            ' This only checks that a destination was picked. Otherwise it prompts, puts focus
            ' on the combo and returns False.
            If ImportInComboBoxEdit.SelectedIndex >= 0 Then
                Return True
            Else
                MessageBox.Show("Debe elegir hacia donde desea importar los comprobantes.")
                ImportInComboBoxEdit.Focus()
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("ValidateCFDForImport: {0}", ex.Message))
        End Try
        ' Reached when no destination is selected or when the check throws.
        Return False
    End Function

    ''' <summary>
    ''' Returns the first current row of dtCFDin whose CfdFileName equals the path, or Nothing when
    ''' the table is empty or has no match. A Nothing path is searched as an empty string, and
    ''' quotes are doubled as in the add handlers.
    ''' </summary>
    Private Function GetFileRow(ByVal FileName As String) As DataRow
        GetFileRow = Nothing
        Try
            If dtCFDin IsNot Nothing AndAlso dtCFDin.Rows.Count > 0 Then
                Dim row As DataRow()
                row = dtCFDin.Select(String.Format("CfdFileName = '{0}'", If(FileName, "").Replace("'", "''")), "", DataViewRowState.CurrentRows)
                If row IsNot Nothing AndAlso row.Length > 0 Then
                    GetFileRow = row(0)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("GetFileRow: {0}", ex.Message))
        End Try
    End Function

#End Region

End Class
