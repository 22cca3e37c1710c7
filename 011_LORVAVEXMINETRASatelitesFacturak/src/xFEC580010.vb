' Lists the company's CFDIs for a date range and acts on the rows the user checks: it can show one
' XML, export the XMLs to a folder, or import them. The company RFC comes from CLS_CompaniaBAL.
' The range search calls the Facturak service proxy, and the duplicate search runs a stored
' procedure. Both bind a DataView sorted by Serie and Folio. Load must run first, because it
' creates the check-mark selection helper over GridView1 that every selection-based handler reads.
' ExportSelectedCFDIs downloads each checked row's XML from blob storage and is shared by the
' export and import handlers. The bEnableEvents flag stops two long actions from running at once.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.PROCNASA.Interfaces
Imports DevExpress
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports System.Threading.Tasks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CommonVariables
Imports System.IO

Public Class xFEC580010
    Implements iDocumentable

    ''' <summary>
    ''' Created in Load over GridView1. The view, export and import handlers read its SelectedCount
    ''' and GetSelectedRow(i), which return DataRowView items of the bound DataView. Each search
    ''' clears it so old check marks do not carry over to newly bound rows.
    ''' </summary>
    Private TempGridCheckMarksSelection As WinForms.Common.GridCheckMarksSelection
    Private FacturakPermissions As PROCNASA.Classes.CLS_PERMISOS

    ''' <summary>
    ''' Bool variable to Enable/Disable Events programatically
    ''' </summary>
    Protected bStart As Boolean = True
    ''' <summary>
    ''' Guards against re-entry. Each long handler runs only while this is True, sets it to False on
    ''' entry and restores it in Finally. In the Async handlers the form keeps pumping messages
    ''' during each Await, so this flag is what stops a second click from starting a parallel run.
    ''' </summary>
    Protected bEnableEvents As Boolean = True


    ''' <summary>
    ''' Function Element to identify the reference to call the Functions
    ''' </summary>
    ''' <remarks></remarks>
    Private InvoiceFunctions As CLS_Invoices

    Private m_UrlDocumentation As String = ""
    ''' <summary>
    ''' Load reads this only once: an empty value hides the help button for the form's lifetime. A
    ''' non-empty value is passed to Process.Start when help is clicked.
    ''' </summary>
    Public Property UrlDocumentation As String Implements iDocumentable.UrlDocumentation
        Get
            Return m_UrlDocumentation
        End Get
        Set(value As String)
            m_UrlDocumentation = value
        End Set
    End Property
    ''' <summary>
    ''' Nombre del programador que creo este formulario
    ''' </summary>
    Public Property ProgramadorAutor As String Implements iDocumentable.ProgramadorAutor
    ''' <summary>
    ''' Fecha en la que se crea este formulario
    ''' </summary>
    Public Property FechaCreacionFormulario As Date Implements iDocumentable.FechaCreacionFormulario
    ''' <summary>
    ''' Descripcion del Formulario 
    ''' </summary>
    Public Property DescripcionFormulario As String Implements iDocumentable.DescripcionFormulario
    ''' <summary>
    ''' Fecha en que se realizo la última modificación al formulario
    ''' </summary>
    Public Property FechaModificacionFormulario As Date Implements iDocumentable.FechaModificacionFormulario
    ''' <summary>
    ''' Nombre de la última persona en hacer modificaciones en el formulario de este formulario
    ''' </summary>
    Public Property ProgramadorUltimaModificacion As String Implements iDocumentable.ProgramadorUltimaModificacion


    ''' <summary>
    ''' Escape closes the form, but only for key events that reach the form's own KeyDown.
    ''' </summary>
    Private Sub eBookGeneralRibbonForm_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub ExitBarButtonItem_ItemClick(sender As Object,
                    e As DevExpress.XtraBars.ItemClickEventArgs) _
                    Handles ExitBarButtonItem.ItemClick
        Me.Close()
    End Sub

    Private Sub eBookGeneralRibbonForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Fills the status bar with the application's product version, the global user's name when
        ' one is set, and the form's Name.
        VersionBarStaticItem.Caption = Application.ProductVersion
        If [GLOBAL].gUsuario IsNot Nothing Then
            UserNameBarStaticItem.Caption = [GLOBAL].gUsuario.Nombre
        End If
        ProgramMessageBarStaticItem.Caption = ""
        If String.IsNullOrEmpty(Me.UrlDocumentation) Then
            Me.HelpBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        End If

        FormNameBarStaticItem.Caption = Me.Name

        ' Must run before any handler that uses the selection helper, since those handlers
        ' dereference it without a null check.
        TempGridCheckMarksSelection = New WinForms.Common.GridCheckMarksSelection(GridView1)

    End Sub

    Private Sub HelpBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles HelpBarButtonItem.ItemClick

        If Me.bEnableEvents Then
            bEnableEvents = False
            Try
                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

                ' The check is repeated here because Load only hides the button and the property
                ' stays writable after Load.
                If Not String.IsNullOrEmpty(Me.UrlDocumentation) Then
                    ' Display the user documentation
                    Dim MyHelp As Process = Process.Start(Me.UrlDocumentation)
                End If
            Catch Ex As Exception
                MessageBox.Show(String.Format("HelpBarButtonItem_ItemClick: {0}", Ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = System.Windows.Forms.Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Checks the date range, gets the company RFC, asks the service proxy for that RFC's CFDIs
    ''' between the two dates, and binds them to the grid sorted by Serie then Folio.
    ''' </summary>
    Private Sub SearchSimpleButtonRFC_Click(sender As Object, e As EventArgs) Handles SearchSimpleButtonRFC.Click
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Try
                Dim CFDIBal As CLS_ComprobanteBAL
                CFDIBal = New CLS_ComprobanteBAL



                'Validaciones de la primer seccion.....
                If InitialDateDateEdit.EditValue Is Nothing Then
                    MessageBox.Show("Debe seleccionar la fecha inicial.")
                    InitialDateDateEdit.Focus()
                    ' Exit Sub from inside Try still runs the Finally block, so the cursor, flag
                    ' and selection are reset even when validation fails.
                    Exit Sub
                End If

                If FinalDateDateEdit.EditValue Is Nothing Then
                    MessageBox.Show("Debe seleccionar la fecha final.")
                    FinalDateDateEdit.Focus()
                    Exit Sub
                End If

                ' Only a final date earlier than the initial date is rejected, so equal dates pass
                ' and query a single day.
                If FinalDateDateEdit.DateTime < InitialDateDateEdit.DateTime Then
                    MessageBox.Show("La fecha inicial debe ser menor a la fecha final.")
                    InitialDateDateEdit.Focus()
                    Exit Sub
                End If

                Dim CompaniaBal As New CLS_CompaniaBAL
                Dim CompaniaInfo As CLS_CompaniaInfo = CompaniaBal.GetCompaniaInfo()

                Dim FacturAkWsProxy As New BusinessLayer.CLS_FacturakServiceProxy
                ' The query is keyed only on the company RFC from CompaniaInfo, so each search
                ' covers that one company.
                Dim CFDIsDataTable As DataTable = FacturAkWsProxy.GetCFDIsXFechas(CompaniaInfo.Rfc, InitialDateDateEdit.DateTime, FinalDateDateEdit.DateTime)


                Dim dv As DataView = New DataView(CFDIsDataTable)
                ' The returned table must contain Serie and Folio columns for this sort to
                ' succeed. The export code later reads Serie, Folio, EmisorRfc and UUID from the
                ' selected rows of this view.
                dv.Sort = "Serie,Folio"
                GridControlInvoices.DataSource = dv

            Catch Ex As Exception
                MessageBox.Show(String.Format("SearchSimpleButton_Click: {0}", Ex.Message))
            Finally
                ' Clears the check marks after every attempt, whether it succeeded, failed or was
                ' rejected, so indices from the old grid are never used against new rows.
                TempGridCheckMarksSelection.ClearSelection()
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = System.Windows.Forms.Cursors.Default
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Uses the same date validation as the range search, but fills the grid from the
    ''' usp_FoliosDuplicadosxRFC stored procedure for the company RFC and the date range.
    ''' </summary>
    Private Sub DuplicatedFoliosSimpleButton_Click(sender As Object, e As EventArgs) Handles DuplicatedFoliosSimpleButton.Click
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Try
                Dim CFDIBal As CLS_ComprobanteBAL
                CFDIBal = New CLS_ComprobanteBAL

                'Validaciones de la primer seccion.....
                If InitialDateDateEdit.EditValue Is Nothing Then
                    MessageBox.Show("Debe seleccionar la fecha inicial.")
                    InitialDateDateEdit.Focus()
                    Exit Sub
                End If

                If FinalDateDateEdit.EditValue Is Nothing Then
                    MessageBox.Show("Debe seleccionar la fecha final.")
                    FinalDateDateEdit.Focus()
                    Exit Sub
                End If

                If FinalDateDateEdit.DateTime < InitialDateDateEdit.DateTime Then
                    MessageBox.Show("La fecha inicial debe ser menor a la fecha final.")
                    InitialDateDateEdit.Focus()
                    Exit Sub
                End If

                Dim CompaniaBal As New CLS_CompaniaBAL
                Dim CompaniaInfo As CLS_CompaniaInfo = CompaniaBal.GetCompaniaInfo()

                ' The keys must match the stored procedure's parameter names. The RFC is a string
                ' and both dates are DateTime values taken from the editors.
                Dim sqlParameters As New Hashtable
                sqlParameters.Add("@EmisorRFC", CompaniaInfo.Rfc)
                sqlParameters.Add("@InitialDate", InitialDateDateEdit.DateTime)
                sqlParameters.Add("@FinalDate", FinalDateDateEdit.DateTime)

                Dim ConnectionString As Object = PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt("")
                Dim CFDIsDataTable As DataTable = PROCNASA.DataAccess.SqlHelper.GetTableFromStoredProcedure("usp_FoliosDuplicadosxRFC", sqlParameters, ConnectionString)


                ' The grid is rebound only when a table comes back. Otherwise it keeps its
                ' previous rows, although the Finally block still clears their check marks.
                If CFDIsDataTable IsNot Nothing Then
                    Dim dv As DataView = New DataView(CFDIsDataTable)
                    dv.Sort = "Serie,Folio"
                    GridControlInvoices.DataSource = dv
                End If

            Catch Ex As Exception
                MessageBox.Show(String.Format("SearchSimpleButton_Click: {0}", Ex.Message))
            Finally
                TempGridCheckMarksSelection.ClearSelection()
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = System.Windows.Forms.Cursors.Default

            End Try
        End If
    End Sub

    Private Sub PreviewBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        GridView1.ShowPrintPreview()
    End Sub

    Private Sub Export2ExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles Export2ExcelBarButtonItem.ItemClick
        WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(GridControlInvoices)
    End Sub

    Private Sub SearchBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick
        GridView1.ShowFindPanel()

    End Sub

    ''' <summary>
    ''' Application.DoEvents lets the status caption repaint right away, even when the caller is in
    ''' the middle of synchronous work on the UI thread.
    ''' </summary>
    Protected Sub SetProgramMessage(ByVal Message As String)
        ProgramMessageBarStaticItem.Caption = Message
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Exports the checked CFDIs into a fresh temp folder, loads every XML file found there into
    ''' the import BAL's table, and imports each row. A success message reports how many were
    ''' imported.
    ''' </summary>
    Private Async Sub ImportCFDIsBarButtonItem_ItemClickAsync(ByVal sender As Object, _
            ByVal e As DevExpress.XtraBars.ItemClickEventArgs) _
            Handles ImportCFDIsBarButtonItem.ItemClick

        If Me.bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Try
                ' The path ends in a separator because ExportSelectedCFDIs builds file paths by
                ' plain string concatenation.
                Dim TempFolder As String = Path.Combine(System.Environment.CurrentDirectory, "TempImportPath\")
                ' Deleting and recreating the folder means LoadFilesFromDirectory sees only the
                ' files written by this run.
                If Directory.Exists(TempFolder) Then Directory.Delete(TempFolder, True)
                If Not Directory.Exists(TempFolder) Then Directory.CreateDirectory(TempFolder)

                Await ExportSelectedCFDIs(TempFolder)

                ''Se crea el BAL 
                Dim tmpGeneralConfigBAL As New CLS_GeneralConfigBAL

                ' The general configuration is loaded on first use and kept in the shared
                ' gGeneralConfig. Later imports reuse it, and its ImportedDirectory is passed to
                ' the import BAL.
                If gGeneralConfig Is Nothing Then gGeneralConfig = tmpGeneralConfigBAL.LoadGeneralConfiguracion()

                Dim importCFDIBAL As CLS_ImportCFDBAL = New CLS_ImportCFDBAL(CLS_ComprobanteInfo.eCFDDirection.Issued, gGeneralConfig.ImportedDirectory)
                importCFDIBAL.TempPath = TempFolder
                ' Fills ImportCFDXMLTable from the files just written. Each row carries at least
                ' CFDFileName, CFDXMLString and a Version column used below.
                importCFDIBAL.LoadFilesFromDirectory(TempFolder)

                Dim ImportedCounter As Integer = 0
                If importCFDIBAL.ImportCFDXMLTable IsNot Nothing Then
                    If importCFDIBAL.ImportCFDXMLTable.Rows.Count > 0 Then
                        ' With no checked rows, no files are exported, no rows are loaded, and the
                        ' message reports 0.
                        For Each drImportFile As DataRow In importCFDIBAL.ImportCFDXMLTable.Rows
                            Dim CFDIHandler As New CFDLib.Bussines.FacturaHandler
                            Dim XmlDocument As New System.Xml.XmlDocument
                            XmlDocument.LoadXml(drImportFile("CFDXMLString").ToString)

                            ' The version attribute is read from the XML itself and written into
                            ' the row before ImportCFD is called, because ImportCFD receives the
                            ' version both as a string argument and through the row.
                            drImportFile("Version") = CFDIHandler.GetDocumentAttribute(XmlDocument, "version")

                            ' Only calls that return True are counted. A row that throws ends the
                            ' whole loop, and the catch block then reports the error, so rows
                            ' after it are not imported.
                            If importCFDIBAL.ImportCFD(drImportFile("CFDFileName").ToString.Trim,
                                                               drImportFile("Version").ToString.Trim,
                                                               drImportFile, "1", False, Nothing) Then
                                ImportedCounter += 1
                            End If
                        Next
                    End If

                End If

                MessageBox.Show(String.Format("Se importaron satisfatoriamente {0}.", ImportedCounter), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                MessageBox.Show(String.Format("ImportCFDIsBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Shows only the first checked row in the xFEC750010 viewer, even when several rows are
    ''' checked.
    ''' </summary>
    Private Async Sub BarButtonItemVerXML_ItemClickAsync(ByVal sender As Object,
            ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemVerXML.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Try
                ' Exit Try leaves the Try block but still runs Finally, so the flag and cursor are
                ' restored.
                If TempGridCheckMarksSelection.SelectedCount = 0 Then
                    MessageBox.Show("No se ha seleccionado ninguna Factura para Visualizar.")
                    Exit Try
                End If

                SetProgramMessage("Intentado mostrar el XML de la factura...")

                ''Carga el xml desde el Blob Storage para mandarlo al visor.
                Dim blob As New BlobStorage.BlobStorage
                ' The blob path is built from the row's EmisorRfc and UUID columns, in the form
                ' XMLS/{EmisorRfc}/{UUID}.xml under a fixed prefix. ExportSelectedCFDIs builds the
                ' same path.
                Dim sourceblob As String = "lorvavex/XMLS/" + TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("EmisorRfc") + "/" +
                    TryCast(TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("UUID") + ".xml"
                ' The first argument to GetBlob is a resource value passed through
                ' CLS_Encryption.Decrypt before use. The result is awaited as a MemoryStream.
                Dim xmsArchivoXML As IO.MemoryStream = Await blob.GetBlob(PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(My.Resources.ContenedorAzure), "lorvavex", sourceblob)
                xmsArchivoXML.Flush()
                ' Rewinds the stream so the StreamReader starts reading at the first byte of the
                ' downloaded XML.
                xmsArchivoXML.Position = 0

                Dim facturaInfo = New CLS_ComprobanteInfo()

                Dim reader As New System.IO.StreamReader(xmsArchivoXML)

                facturaInfo.CFDXML = reader.ReadToEnd()

                'Mostrar Formulario
                Dim xFEC750010 As New xFEC750010(facturaInfo)
                ' ShowDialog blocks this handler until the viewer closes. The bEnableEvents flag
                ' stays False during that time, so this form's other actions are ignored.
                xFEC750010.ShowDialog(Me.ParentForm)
            Catch Ex As Exception
                MessageBox.Show(String.Format("BarButtonItemVerXML_ItemClick: {0}", Ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = System.Windows.Forms.Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Asks for confirmation and a destination folder, then writes each checked CFDI's XML there
    ''' through ExportSelectedCFDIs.
    ''' </summary>
    Private Async Sub BarButtonItemXML_ItemClickAsync(ByVal sender As Object,
            ByVal e As DevExpress.XtraBars.ItemClickEventArgs) _
            Handles BarButtonItemXML.ItemClick

        If Me.bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Try
                If TempGridCheckMarksSelection.SelectedCount = 0 Then
                    MessageBox.Show("No se ha seleccionado ninguna Factura para Visualizar.")
                    Exit Try
                End If

                SetProgramMessage("Intentado exportar el xml de las facturas seleccionadas...")

                If TempGridCheckMarksSelection.SelectedCount = 0 Then
                    MessageBox.Show("No se ha seleccionado ninguna Factura para Exportar.")
                    Exit Try
                End If

                If TempGridCheckMarksSelection.SelectedCount > 0 Then
                    Dim dialogResult As New DialogResult

                    ' Answering No ends the handler without exporting or showing any message.
                    dialogResult = MessageBox.Show("¿Desea exportar los XML seleccionados?.", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                    If dialogResult = Windows.Forms.DialogResult.Yes Then

                        Dim dlg As New FolderBrowserDialog
                        ' The dialog's result is not checked. Cancelling normally leaves
                        ' SelectedPath empty, which the next test turns into a message.
                        dlg.ShowDialog()
                        Dim directorio As String = dlg.SelectedPath

                        If directorio = "" Then
                            MessageBox.Show("No selecciono ningun directorio para guardar la información, favor de verificar")
                            Exit Try
                        End If

                        'Directorios xml
                        directorio = String.Format("{0}\", directorio)
                        ' A trailing backslash is appended just before this call because
                        ' ExportSelectedCFDIs joins the directory and file name without a
                        ' separator.
                        Await ExportSelectedCFDIs(directorio)

                        MessageBox.Show(String.Format("Archivo(s) XML guardado(s) correctamente en: {0}.", directorio), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    End If
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("BarButtonItemXML_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' For each checked row, downloads its XML from blob storage and saves it in directorio as
    ''' Serie+Folio.xml. Directorio must end with a path separator. Rows are processed one at a
    ''' time, each blob awaited in turn, and any failure propagates to the calling handler's catch
    ''' block.
    ''' </summary>
    Private Async Function ExportSelectedCFDIs(ByVal directorio As String) As Task
        For i As Integer = 0 To TempGridCheckMarksSelection.SelectedCount - 1

            ''Carga el xml desde el Blob Storage para mandarlo a la ruta seleccionada.
            Dim blob As New BlobStorage.BlobStorage
            ' The path comes from the EmisorRfc and UUID columns, the same scheme the single-XML
            ' viewer uses.
            Dim sourceblob As String = "lorvavex/XMLS/" + TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("EmisorRfc") + "/" +
                TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("UUID") + ".xml"
            Dim xmsArchivoXML As IO.MemoryStream = Await blob.GetBlob(PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(My.Resources.ContenedorAzure), "lorvavex", sourceblob)
            xmsArchivoXML.Flush()
            xmsArchivoXML.Position = 0

            Dim facturaInfo = New CLS_ComprobanteInfo()

            Dim reader As New System.IO.StreamReader(xmsArchivoXML)

            Dim CFDXMLString As String = reader.ReadToEnd()

            ' Serie and Folio are trimmed before they are used in the file name. An empty Serie
            ' simply drops out, so Serie "" and Folio "15" give 15.xml.
            Dim SerieCFDI As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("Serie").ToString.Trim
            Dim FolioCfdi As String = TryCast(TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("Folio").ToString.Trim
            ''Exportar
            Dim xDoc = New Xml.XmlDocument
            ' Parsing the XML before saving means a blob that is not well-formed XML throws here
            ' and ends the export.
            xDoc.LoadXml(CFDXMLString)

            Dim xmlFileNamePath As String = ""
            Dim flgFileExists As Integer = 0
            Dim flgFileExistsText As String = ""
            ' Picks the first free name. For example, with Serie "A" and Folio "12", the first
            ' pass tries A12.xml. If that file exists, the counter is now 1 and the next pass
            ' tries A12-1.xml, then A12-2.xml, and so on. Existing files are therefore never
            ' overwritten, and duplicate folios within one export get distinct names.
            Do
                If flgFileExists > 0 Then
                    flgFileExistsText = String.Format("-{0}", flgFileExists)
                End If
                Dim xmlFileName As String = String.Format("{0}{1}{2}.xml", SerieCFDI, FolioCfdi, flgFileExistsText)
                xmlFileNamePath = String.Format("{0}{1}", directorio, xmlFileName)
                flgFileExists += 1
            Loop While File.Exists(xmlFileNamePath)

            ' The document is saved through XmlDocument, not by writing the raw downloaded text,
            ' so the output is the parsed document as re-serialized by XmlDocument.Save.
            xDoc.Save(xmlFileNamePath)
        Next
    End Function
End Class
