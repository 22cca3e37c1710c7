' Lists the company's issued invoices (CFDIs) for a chosen date range in a check-mark grid, and
' lets the user view, export or re-import the XML of the checked rows. Rows come from a service
' proxy or, for duplicated folios, from a stored procedure; both searches take the company RFC
' from the company record and sort by Serie then Folio. The viewer, the XML export and the import
' each fetch the XML under a path built from a row's EmisorRfc and UUID; export and import share
' ExportSelectedCFDIs. The selection helper is created in Load, and every later handler depends on
' it.
Imports System.Xml
Imports MinetraPresentation.WinForms
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.Interfaces
Imports LORVAVEX.MINETRA.WinForms.Common.Common
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.CoreFoundation


Public Class xFEC580010
    Implements IDocumentable

    Protected bStart As Boolean = True
    ''' <summary>
    ''' Re-entrancy guard shared by all long-running handlers: each one clears it on entry, ignores
    ''' clicks while it is False, and restores it in Finally. This matters because SetProgramMessage
    ''' pumps messages and the Async handlers yield at each Await, so a second click could otherwise
    ''' start overlapping work.
    ''' </summary>
    Protected bEnableEvents As Boolean = True
    ''' <summary>
    ''' Tracks the check-marked rows of GridView1. It is built in Load, so Load must run before any
    ''' handler that reads it or clears it in Finally.
    ''' </summary>
    Private TempGridCheckMarksSelection As GridCheckMarksSelection
    Private FacturakPermissions As LORVAVEX.PROCNASA.Classes.CLS_PERMISOS
    Private InvoiceFunctions As CLS_Invoices
    ''' <summary>
    ''' Starts empty, so the Help button stays hidden unless a URL is assigned before Load runs.
    ''' </summary>
    Private m_UrlDocumentation As String = ""

#Region "Form Methods"

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

#Region "Form Properties"

    Public Property UrlDocumentation() As String Implements iDocumentable.UrlDocumentation
        Get
            Return m_UrlDocumentation
        End Get
        Set(value As String)
            m_UrlDocumentation = value
        End Set
    End Property

    Public Property ProgramadorAutor As String Implements iDocumentable.ProgramadorAutor

    Public Property FechaCreacionFormulario As Date Implements iDocumentable.FechaCreacionFormulario

    Public Property DescripcionFormulario As String Implements iDocumentable.DescripcionFormulario

    Public Property FechaModificacionFormulario As Date Implements iDocumentable.FechaModificacionFormulario

    Public Property ProgramadorUltimaModificacion As String Implements iDocumentable.ProgramadorUltimaModificacion

#End Region

    ''' <summary>
    ''' Escape closes the form, the same as the Exit button.
    ''' </summary>
    Private Sub eBookGeneralRibbonForm_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub ExitBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExitBarButtonItem.ItemClick
        Me.Close()
    End Sub

    Private Sub eBookGeneralRibbonForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        Me.VersionBarStaticItem.Caption = Application.ProductVersion

        ' gUsuario is optional; when it is Nothing the user caption keeps its designer value.
        If Not gUsuario Is Nothing Then
            Me.UserNameBarStaticItem.Caption = gUsuario.Nombre
        End If

        Me.ProgramMessageBarStaticItem.Caption = ""

        ' The Help button's visibility is decided once, here; changing UrlDocumentation after Load
        ' does not show the button again.
        If String.IsNullOrEmpty(Me.UrlDocumentation) Then
            Me.HelpBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        End If

        Me.FormNameBarStaticItem.Caption = Me.Name

        'Initialize the GridCheckMarksSelection Temporary variable
        TempGridCheckMarksSelection = New GridCheckMarksSelection(GridView1)
    End Sub

    Private Sub HelpBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles HelpBarButtonItem.ItemClick
        ' A second click made while a request is running is dropped, not queued.
        If bEnableEvents Then
            bEnableEvents = False

            Me.Cursor = Cursors.WaitCursor

            Try
                If (Not String.IsNullOrEmpty(Me.UrlDocumentation)) Then
                    ' Process.Start passes the URL to the shell, which opens it in the registered
                    ' handler.
                    Process.Start(Me.UrlDocumentation)
                End If
            Catch ex As Exception
                Windows.Forms.MessageBox.Show(String.Format("HelpBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub SearchSimpleButtonRFC_Click(sender As Object, e As EventArgs) Handles SearchSimpleButtonRFC.Click
        If bEnableEvents Then
            bEnableEvents = False

            Me.Cursor = Cursors.WaitCursor

            Try
                'Initialize FacturasBAL
                Dim FacturakBAL As New BusinessLayer.CLS_ComprobanteBAL

                'Validamos que tenga Inicial
                If Me.InitialDateDateEdit.EditValue Is Nothing Then
                    MessageBox.Show("Debe seleccionar la fecha inicial.")
                    Me.InitialDateDateEdit.Focus()
                    Exit Sub
                End If

                'Validamos que tenga Final
                If Me.FinalDateDateEdit.EditValue Is Nothing Then
                    MessageBox.Show("Debe seleccionar la fecha final.")
                    Me.FinalDateDateEdit.Focus()
                    Exit Sub
                End If

                'Validamos el rango de fechas
                If Me.FinalDateDateEdit.DateTime < Me.InitialDateDateEdit.DateTime Then
                    MessageBox.Show("La fecha inicial debe ser menor a la fecha final.")
                    Me.InitialDateDateEdit.Focus()
                    Exit Sub
                End If

                'Get Compañía 
                Dim CompaniaInfo As ebook.EntityObjects.DefaultBooks.CLS_CompaniaInfo

                CompaniaInfo = (New ebook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL).GetCompaniaInfo

                Dim facturasDataTable As DataTable
                Dim FacturakServiceProxy As New BusinessLayer.CLS_FacturakServiceProxy


                ' Both date bounds go to the proxy as full DateTime values, time of day included.
                ' The table has to contain Serie and Folio columns, or the Sort below throws and
                ' the Catch reports it.
                facturasDataTable = FacturakServiceProxy.GetCFDIsXFechas(CompaniaInfo.Rfc, Me.InitialDateDateEdit.DateTime, Me.FinalDateDateEdit.DateTime)

                Dim GridAuxDataView As New DataView(facturasDataTable)
                ' Orders the grid by series and then by folio. In the duplicated-folios view this
                ' places rows that share a series and folio next to each other.
                GridAuxDataView.Sort = "Serie,Folio"
                Me.GridControlInvoices.DataSource = GridAuxDataView

            Catch ex As Exception
                MessageBox.Show(String.Format("SearchSimpleButton_Click: {0}", ex.Message))
            Finally
                'Turn off the selected rows.
                TempGridCheckMarksSelection.ClearSelection()
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If


    End Sub
    Private Sub DuplicatedFoliosSimpleButton_Click(sender As Object, e As EventArgs) Handles DuplicatedFoliosSimpleButton.Click
        If bEnableEvents Then
            bEnableEvents = False

            Me.Cursor = Cursors.WaitCursor

            Try
                'Initialize FacturasBAL
                Dim FacturakBAL As New BusinessLayer.CLS_ComprobanteBAL

                'Validamos que tenga Inicial
                If Me.InitialDateDateEdit.EditValue Is Nothing Then
                    MessageBox.Show("Debe seleccionar la fecha inicial.")
                    Me.InitialDateDateEdit.Focus()
                    Exit Sub
                End If

                'Validamos que tenga Final
                If Me.FinalDateDateEdit.EditValue Is Nothing Then
                    MessageBox.Show("Debe seleccionar la fecha final.")
                    Me.FinalDateDateEdit.Focus()
                    Exit Sub
                End If

                'Validamos el rango de fechas
                If Me.FinalDateDateEdit.DateTime < Me.InitialDateDateEdit.DateTime Then
                    MessageBox.Show("La fecha inicial debe ser menor a la fecha final.")
                    Me.InitialDateDateEdit.Focus()
                    Exit Sub
                End If

                'Get Compañía 
                Dim CompaniaInfo As Ebook.EntityObjects.DefaultBooks.CLS_CompaniaInfo

                CompaniaInfo = (New ebook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL).GetCompaniaInfo

                Dim facturasDataTable As DataTable

                'Parameters for SP
                Dim ParamsHT As New Hashtable

                ParamsHT.Add("@EmisorRFC", CompaniaInfo.Rfc)
                ParamsHT.Add("@InitialDate", Me.InitialDateDateEdit.DateTime)
                ParamsHT.Add("@FinalDate", Me.FinalDateDateEdit.DateTime)

                ' The third argument is the decrypted value of a resource, which the helper uses
                ' to reach the database.
                facturasDataTable = LORVAVEX.PROCNASA.DataAccess.SqlHelper.GetTableFromStoredProcedure("usp_FoliosDuplicadosxRFC", ParamsHT, LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt(My.Resources.Alfa))

                'Validamos que Tenga Comprobantes
                If facturasDataTable IsNot Nothing Then
                    Dim GridAuxDataView As New DataView(facturasDataTable)
                    GridAuxDataView.Sort = "Serie,Folio"
                    Me.GridControlInvoices.DataSource = GridAuxDataView
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("SearchSimpleButton_Click: {0}", ex.Message))
            Finally
                'Turn off the selected rows.
                TempGridCheckMarksSelection.ClearSelection()
                SetProgramMessage("")
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub PreviewBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        Me.GridView1.ShowPrintPreview()
    End Sub
    Private Sub Export2ExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles Export2ExcelBarButtonItem.ItemClick
        CLS_Excel.ExportAndOpenExcelFile(Me.GridControlInvoices)
    End Sub
    Private Sub SearchBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick
        Me.GridView1.ShowFindPanel()
    End Sub

#Region "Common Functions"
    ''' <summary>
    ''' DoEvents lets the status caption repaint while the caller is still busy on the UI thread. It
    ''' also processes pending clicks, which is one reason the bEnableEvents guard exists.
    ''' </summary>
    Protected Sub SetProgramMessage(ByVal Message As String)
        Me.ProgramMessageBarStaticItem.Caption = Message
        Application.DoEvents()
    End Sub
#End Region

    Private Async Sub ImportCFDIsBarButtonItem_ItemClickAsync(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ImportCFDIsBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False

            Me.Cursor = Cursors.WaitCursor

            Try
                ' The path is relative to the process's current directory, not the executable's
                ' folder. The trailing backslash is needed because ExportSelectedCFDIs appends
                ' file names directly.
                Dim tempCFDPath As String = System.IO.Path.Combine(Environment.CurrentDirectory, "TempImportPath\")

                'Creamos o limpiamos el directorio a utilizar.
                If IO.Directory.Exists(tempCFDPath) Then
                    IO.Directory.Delete(tempCFDPath, True)
                End If

                If Not IO.Directory.Exists(tempCFDPath) Then
                    IO.Directory.CreateDirectory(tempCFDPath)
                End If

                'Exportamos los CFDIs seleccionados.
                Await ExportSelectedCFDIs(tempCFDPath)

                Dim generalConfigBal As New BusinessLayer.CLS_GeneralConfigBAL

                ' The general configuration is loaded once and kept in the global, so later
                ' imports reuse it.
                If gGeneralConfig Is Nothing Then
                    gGeneralConfig = generalConfigBal.LoadGeneralConfiguracion
                End If

                ' The importer is set up for issued invoices and pointed at the configured
                ' imported directory. Its temporary path is then moved to the folder filled above.
                Dim ImportCFDBal As New BusinessLayer.Interfaces.CLS_ImportCFDBAL(CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas, gGeneralConfig.ImportedDirectory)

                'Reemplazamos la ruta temporal de archivos.
                ImportCFDBal.TempPath = tempCFDPath

                'Cargamos los archivos del directorio temporal único.
                ImportCFDBal.LoadFilesFromDirectory(tempCFDPath)

                'Load XML Files
                Dim xmlFilesXMLDocument As XmlDocument
                Dim facturaHandler As CFDLib.Bussines.FacturaHandler

                Dim importedCFDs As Integer = 0

                ' With no rows, the loop is skipped and the message reports 0 imported.
                If ImportCFDBal.ImportCFDXMLTable IsNot Nothing AndAlso ImportCFDBal.ImportCFDXMLTable.Rows.Count > 0 Then
                    'Recorremos los registros.
                    For Each xmlFileRow As DataRow In ImportCFDBal.ImportCFDXMLTable.Rows
                        'Creamos una instancia de la clase Factura Handler.
                        facturaHandler = New CFDLib.Bussines.FacturaHandler

                        'Cargamos el documento xml del cfdi, para poder obtener la versión.
                        xmlFilesXMLDocument = New XmlDocument
                        ' Each row already holds the file's XML text, so it is parsed from the
                        ' string and not read from disk again.
                        xmlFilesXMLDocument.LoadXml(xmlFileRow("CFDXMLString").ToString)

                        'Get Version
                        xmlFileRow("Version") = facturaHandler.GetDocumentAttribute(xmlFilesXMLDocument, "version")

                        ' Only calls that return True are counted. A row that fails this way does
                        ' not stop the loop, but an exception (for example from malformed XML)
                        ' ends the whole import and the Catch reports it.
                        If ImportCFDBal.ImportCFD(xmlFileRow("CFDFileName").ToString.Trim, xmlFileRow("Version").ToString.Trim, xmlFileRow, "1", False, Nothing) Then
                            importedCFDs += 1
                        End If

                    Next xmlFileRow
                End If

                MessageBox.Show(String.Format("Se importaron satisfatoriamente {0}.", importedCFDs), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Catch ex As Exception
                MessageBox.Show(String.Format("ImportCFDIsBarButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub
    Private Async Sub BarButtonItemVerXML_ItemClickAsync(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemVerXML.ItemClick
        If bEnableEvents Then
            bEnableEvents = False

            Me.Cursor = Cursors.WaitCursor

            Try
                'Seleccionamos un solo registro.
                If Me.TempGridCheckMarksSelection.SelectedCount = 0 Then
                    MessageBox.Show("No se ha seleccionado ninguna Factura para Visualizar.")
                Else
                    SetProgramMessage("Intentado mostrar el XML de la factura...")

                    Dim blb As New BlobStorage.BlobStorage
                    ' The blob path is lorvavex/XMLS/<EmisorRfc>/<UUID>.xml. For example, a row
                    ' with EmisorRfc R1 and UUID U1 reads lorvavex/XMLS/R1/U1.xml. The same layout
                    ' is used in ExportSelectedCFDIs.
                    Dim fileName As String = "lorvavex/XMLS/" + TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("EmisorRfc") + "/" + TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(0), DataRowView)("UUID") + ".xml"
                    Dim xmlBlob As IO.MemoryStream
                    ' The first argument is a container name decrypted from a resource. The second
                    ' argument and the path prefix are both fixed to lorvavex.
                    xmlBlob = Await blb.GetBlob(LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(My.Resources.ContenedorAzure), "lorvavex", fileName)

                    Dim memoryStream As IO.MemoryStream = xmlBlob
                    Dim objStreamReader As IO.StreamReader

                    memoryStream.Flush()
                    ' Rewinds the stream so ReadToEnd starts at the first byte, wherever GetBlob
                    ' left the position.
                    memoryStream.Position = 0

                    Dim c As New CLS_ComprobanteInfo
                    objStreamReader = New IO.StreamReader(memoryStream)
                    ' Only the CFDXML property is filled, and it is the only data the viewer form
                    ' receives here.
                    c.CFDXML = objStreamReader.ReadToEnd()

                    Dim HelpForm As xFEC750010

                    HelpForm = New xFEC750010(c)
                    ' The viewer is modal, so the guard stays off until the user closes it.
                    HelpForm.ShowDialog(Me.ParentForm)
                End If


            Catch ex As Exception
                Windows.Forms.MessageBox.Show(String.Format("BarButtonItemVerXML_ItemClick: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try

        End If
    End Sub

    Private Async Sub BarButtonItemXML_ItemClickAsync(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemXML.ItemClick
        If bEnableEvents Then
            bEnableEvents = False

            Me.Cursor = Cursors.WaitCursor

            Try
                'No hay elementos seleccionados
                If Me.TempGridCheckMarksSelection.SelectedCount = 0 Then
                    MessageBox.Show("No se ha seleccionado ninguna Factura para Visualizar.")
                Else
                    SetProgramMessage("Intentado exportar el xml de las facturas seleccionadas...")

                    'No hay elementos seleccionados
                    If Me.TempGridCheckMarksSelection.SelectedCount = 0 Then
                        MessageBox.Show("No se ha seleccionado ninguna Factura para Exportar.")
                    Else
                        If Me.TempGridCheckMarksSelection.SelectedCount > 0 Then
                            If MessageBox.Show("¿Desea exportar los XML seleccionados?.", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                                Dim openDirDlg As FolderBrowserDialog = New FolderBrowserDialog
                                ' The dialog's result is not checked. If the user cancels,
                                ' SelectedPath stays empty, which leads to the empty-path branch
                                ' below.
                                openDirDlg.ShowDialog()
                                Dim directorio As String = openDirDlg.SelectedPath
                                If directorio = "" Then
                                    MessageBox.Show("No selecciono ningun directorio para guardar la información, favor de verificar")
                                    ' Leaving here still runs Finally, which restores the guard
                                    ' and the cursor.
                                    Exit Sub
                                End If

                                ' ExportSelectedCFDIs joins the folder and the file name without a
                                ' separator, so the trailing backslash is required.
                                directorio = String.Format("{0}\", directorio)
                                Await Me.ExportSelectedCFDIs(directorio)

                                MessageBox.Show(String.Format("Archivo(s) XML guardado(s) correctamente en: {0}.", directorio), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End If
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
    ''' Downloads the XML of each checked row, in selection order, and saves it into the given
    ''' folder. The folder must exist and must end in a path separator. A failed download or parse
    ''' throws to the caller, and any files already saved stay where they are.
    ''' </summary>
    Private Async Function ExportSelectedCFDIs(directorio As String) As Task
        Dim squentialNumber As Integer

        For i As Integer = 0 To Me.TempGridCheckMarksSelection.SelectedCount - 1

            Dim blb As New BlobStorage.BlobStorage
            Dim filename As String = "lorvavex/XMLS/" + TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("EmisorRfc") + "/" + TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("UUID") + ".xml"
            Dim xmlBlob As IO.MemoryStream
            xmlBlob = Await blb.GetBlob(LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(My.Resources.ContenedorAzure), "lorvavex", filename)

            Dim ms As IO.MemoryStream = xmlBlob
            Dim objStreamReader As IO.StreamReader
            ms.Flush()
            ms.Position = 0
            Dim c As New CLS_ComprobanteInfo

            objStreamReader = New IO.StreamReader(ms)
            ' The downloaded text is parsed and saved through XmlDocument, so the file holds the
            ' re-serialized document and not the original bytes.
            Dim capturedXML As String = objStreamReader.ReadToEnd()

            ' Files are named by series plus folio, trimmed. For example, Serie A and Folio 15
            ' give A15.xml.
            Dim serie As String = TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("Serie").ToString.Trim
            Dim folio As String = TryCast(Me.TempGridCheckMarksSelection.GetSelectedRow(i), DataRowView)("Folio").ToString.Trim
            Dim xmlDoc As New XmlDocument
            xmlDoc.LoadXml(capturedXML)
            Dim directorioCompleto As String = ""

            'Reinicializamos las variables 
            squentialNumber = 0
            Dim suffix As String = ""
            Do
                'Increment sequential Number
                If squentialNumber > 0 Then
                    suffix = String.Format("-{0}", squentialNumber)
                End If

                filename = String.Format("{0}{1}{2}.xml", serie, folio, suffix)
                directorioCompleto = String.Format("{0}{1}", directorio, filename)

                squentialNumber += 1

                'Validamos que no exista el archivo
            Loop Until Not IO.File.Exists(directorioCompleto)

            xmlDoc.Save(directorioCompleto)
        Next i

    End Function

End Class
