' Edits one addenda configuration record, stored as a document of the "eFact_Addendas" book. On
' first activation the form loads the record or starts a blank row, binds every editor to the
' document's dtEnc header table, and fills the lookups for addenda types, books and views. Saving
' first pushes the editor values into dtEnc, then checks RFC, name and file path, saves the
' document, and finally uploads or deletes the attached text file under the saved header id. Most
' handlers use the shared bEnableEvents flag as a guard: they clear it while they run and restore
' it in Finally, so changes they make to bound controls do not set off the other guarded handlers.
' AddendaId must be set before the form first activates, because activation reads it only once to
' choose between a new row and an existing document.
Imports LORVAVEX.PROCNASA
Imports Procnasa.BusinessLayer.CLS_CompaniasBAL
Imports System.IO
Imports Procnasa.BusinessLayer
Imports Procnasa.EntityObjects
Imports CFDLib.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks

Public Class xFEC700011
    ''' <summary>
    ''' Reloads the client catalogue twice: at activation and after the add-client dialog closes.
    ''' </summary>
    Private m_ClienteBAL As New CLS_ClienteBAL
    ''' <summary>
    ''' Source rows for the F4 client help on the RFC box. It is reloaded after the add-client
    ''' dialog so that newly added clients appear in the help.
    ''' </summary>
    Private dtClientes As DataTable
    ''' <summary>
    ''' Its dtEnc table backs every bound editor. It is created during activation, so any handler
    ''' that touches it depends on activation having completed.
    ''' </summary>
    Private BookDocument As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document
    ''' <summary>
    ''' Zero means a new record. A positive value loads that document at activation, lets F9 and F10
    ''' work, and lets an empty file path on save delete the stored attachment.
    ''' </summary>
    Private m_AddendaId As Integer

    ''' <summary>
    ''' Set this before the form first activates. Changing it later does not reload BookDocument,
    ''' but it still changes how save, F9 and F10 behave.
    ''' </summary>
    Public Property AddendaId() As Integer
        Set(ByVal value As Integer)
            m_AddendaId = value
        End Set
        Get
            Return m_AddendaId
        End Get
    End Property


    ''' <summary>
    ''' Setup runs only once, because bStart is cleared on the first activation and later
    ''' activations return immediately. bEnableEvents stays False during setup, so a CheckedChanged
    ''' raised by binding IsAddendaGeneral does not clear the fields being loaded.
    ''' </summary>
    Private Sub xFEC700011_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If Not bStart Then Exit Sub
        bStart = False
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        FormNameBarStaticItem.Caption = Name
        TextEditRFC.Focus()
        Try
            Dim oBook As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            Dim oBookInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo = oBook.GetBook("eFact_Addendas")
            BookDocument = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(oBookInfo)
            ' These defaults must be set before a row is added. A new row then starts with 0 or
            ' False, not DBNull, in the columns bound to the book and view lookups and to the two
            ' check boxes.
            BookDocument.dtEnc.Columns.Item("AddendaBookId").DefaultValue = 0
            BookDocument.dtEnc.Columns.Item("AddendaViewId").DefaultValue = 0
            BookDocument.dtEnc.Columns.Item("AddendaComplemento").DefaultValue = 0
            BookDocument.dtEnc.Columns.Item("IsAddendaGeneral").DefaultValue = False

            ' A zero id adds one empty row for a new record. A non-zero id loads the stored
            ' document into dtEnc, and the bindings below then show it.
            If m_AddendaId = 0 Then
                BookDocument.dtEnc.Rows.Add(BookDocument.dtEnc.NewRow())
            Else
                BookDocument.SetNumDocto(m_AddendaId)
            End If


            ' The bindings are added only after dtEnc has a row. TipoComprobante is bound to Tag
            ' rather than Text: Tag holds the stored key, and the visible description is filled
            ' later by GetTipoComprobanteDescription.
            TextEditRFC.DataBindings.Add("Text", BookDocument.dtEnc, "RFC")
            TextEditNombre.DataBindings.Add("Text", BookDocument.dtEnc, "NombreComercial")
            TipoComprobanteButtonEdit.DataBindings.Add("Tag", BookDocument.dtEnc, "TipoComprobante")
            ButtonEditXMLFile.DataBindings.Add("Text", BookDocument.dtEnc, "AddendaXmlFile")
            AddendaTypeLookupEdit.DataBindings.Add("EditValue", BookDocument.dtEnc, "AddendaType")
            AddendaBookLookupEdit.DataBindings.Add("EditValue", BookDocument.dtEnc, "AddendaBookId")
            AddendaViewLookupEdit.DataBindings.Add("EditValue", BookDocument.dtEnc, "AddendaViewId")
            AddendaComplementoCheckEdit.DataBindings.Add("Checked", BookDocument.dtEnc, "AddendaComplemento")
            AddendaGeneralCheckEdit.DataBindings.Add("Checked", BookDocument.dtEnc, "IsAddendaGeneral")

            ' Loaded once here for the F4 client help. SimpleButtonAddRfc_Click reloads it.
            dtClientes = m_ClienteBAL.GetCatalogoDeClientes()
            Dim dtBooks As New DataTable
            Dim oBookBAL As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            ' RefreshBooks repeats the same three settings after a book may have been created:
            ' cve_bloq is the stored value and des_bloq is the shown text.
            dtBooks = oBookBAL.GetBookSimpleReport()
            AddendaBookLookupEdit.Properties.DataSource = dtBooks
            AddendaBookLookupEdit.Properties.DisplayMember = "des_bloq"
            AddendaBookLookupEdit.Properties.ValueMember = "cve_bloq"


            ' Only header rows of efact_AddendaType with Num_Doc > 0 are offered. NUM_DOC is
            ' stored in AddendaType, while the shown "code" text is what
            ' AddendaTypeLookupEdit_Leave compares in its Select Case.
            Dim oTypes As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(
                           "efact_AddendaType", "Num_Doc > 0")
            AddendaTypeLookupEdit.Properties.DataSource = oTypes.HeaderTable
            AddendaTypeLookupEdit.Properties.DisplayMember = "code"
            AddendaTypeLookupEdit.Properties.ValueMember = "NUM_DOC"

            ' This must run after binding, so that Tag already holds the stored TipoComprobante
            ' key that the description is looked up from.
            GetTipoComprobanteDescription()
        Catch ex As Exception
            MessageBox.Show(String.Format("xFEC700011_Activated: {0}", ex.Message))
        Finally
            ' Runs even if setup failed, so events are switched back on and the form stays usable
            ' with whatever was bound.
            SetProgramMessage("<F4> ayuda de empresas")
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' The order matters. EndCurrentEdit must come before validation and Save, or values still held
    ''' in the editors would not reach dtEnc. The attachment step follows Save because the file is
    ''' keyed by the header id that Save produces.
    ''' </summary>
    Private Sub BarButtonItemSave_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemSave.ItemClick
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Cursor = Cursors.WaitCursor

        Try
            EndCurrentEdit()
            If FormIsValid() Then
                BookDocument.Save()

                ' The file is attached to the saved header id. When the id is not positive, the
                ' upload and delete are skipped.
                Dim HDRId As Integer = BookDocument.HDRId
                If HDRId > 0 Then
                    Dim oBook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                    Dim oFileBAL As New CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL
                    ' An empty path on an existing record deletes the stored attachment, while a
                    ' new record has nothing to delete. A non-empty path uploads that local file
                    ' under the AddendaXmlFile field, together with the current user's initials.
                    If String.IsNullOrEmpty(ButtonEditXMLFile.Text.Trim()) Then
                        If m_AddendaId > 0 Then oFileBAL.DeleteFile(oBook.GetId("eFact_Addendas"), "E", HDRId, "AddendaXmlFile")
                    Else
                        oFileBAL.UploadFile(oBook.GetId("eFact_Addendas"), "E", HDRId, "AddendaXmlFile", gUsuario.Iniciales, ButtonEditXMLFile.Text.Trim())
                    End If
                End If
                MessageBox.Show("Configuración de Addenda guardada correctamente.", "Información",
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Setting DialogResult OK tells the caller a record was saved. It is reached only
                ' when validation passed and Save did not throw.
                DialogResult = DialogResult.OK
                Close()
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("BarButtonItemSave_ItemClick: {0}", ex.Message))
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub


    ''' <summary>
    ''' Accepts only .txt files, and writes a path into the box only if the file exists. The path
    ''' reaches dtEnc when the edit is ended on save, and the file itself is uploaded only then.
    ''' </summary>
    Private Sub ButtonEditXMLFile_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ButtonEditXMLFile.ButtonClick
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        Try
            Dim FileUri = MINETRA.WinForms.Common.Classes.CLS_FileAccess.PerformOpenFileDialog("Seleccione el archivo de texto para la Addenda",
                                                                              "Archivos de texto (*.txt)|*.txt", "txt")
            If Not String.IsNullOrEmpty(FileUri) Then
                If Not IO.File.Exists(FileUri) Then
                    MessageBox.Show("El archivo especificado no existe.")
                Else
                    ButtonEditXMLFile.Text = FileUri
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("ButtonEditXMLFile_ButtonClick: {0}", ex.Message))
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Opens the client book as a modal dialog. When it closes, the catalogue is reloaded so the F4
    ''' help shows any clients added there.
    ''' </summary>
    Private Sub SimpleButtonAddRfc_Click(sender As Object, e As EventArgs) Handles SimpleButtonAddRfc.Click
        Using frmClientes As New MINETRA.WinForms.eBook.xEBC110014
            With frmClientes
                Dim oBook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                .BookId = oBook.GetId("eClient")
                .ShowDialog()
                dtClientes = m_ClienteBAL.GetCatalogoDeClientes()
            End With
        End Using
    End Sub

    Private Sub TextEditRFC_DoubleClick(sender As Object, e As EventArgs) Handles TextEditRFC.DoubleClick
        getHelp_Clients()
    End Sub

    ''' <summary>
    ''' F4 opens the client help, and both Enter and Tab move focus to the name box.
    ''' </summary>
    Private Sub TextEditRFC_KeyDown(sender As Object, e As KeyEventArgs) Handles TextEditRFC.KeyDown
        If e.KeyCode = Keys.F4 Then
            getHelp_Clients()
        ElseIf e.KeyCode = Keys.Enter Then
            TextEditNombre.Focus()
        ElseIf e.KeyCode = Keys.Tab Then
            TextEditNombre.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the view list whenever the book value changes. Nothing or DBNull becomes book id 0.
    ''' Example: a book with help rows sets the view lookup to those rows, storing cve_doc and
    ''' showing desc_doc. A book id of 0, or an empty result, clears the data source and refreshes
    ''' the shown value. A first cell holding DBNull leaves the previous list in place.
    ''' </summary>
    Private Sub SpinEditAddendaBook_EditValueChanged(sender As Object, e As EventArgs) Handles AddendaBookLookupEdit.EditValueChanged
        Dim dt As New DataTable
        Dim bookId As Integer = 0
        If AddendaBookLookupEdit.EditValue IsNot Nothing AndAlso Not IsDBNull(AddendaBookLookupEdit.EditValue) Then
            bookId = CInt(AddendaBookLookupEdit.EditValue)
        End If
        dt = CoreFoundation.eBook.BusinessLayer.CLS_View.GetSimpleHelpTable(bookId)

        If bookId > 0 AndAlso dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            If Not IsDBNull(dt.Rows(0)(0)) Then
                AddendaViewLookupEdit.Properties.DataSource = dt
                AddendaViewLookupEdit.Properties.DisplayMember = "desc_doc"
                AddendaViewLookupEdit.Properties.ValueMember = "cve_doc"

                AddendaViewLookupEdit.Show()
            End If
        Else
            AddendaViewLookupEdit.Properties.DataSource = Nothing
            AddendaViewLookupEdit.RefreshEditValue()
        End If


    End Sub

#Region "Atajos / OpenFile / DownloadFile "

    ''' <summary>
    ''' F9 opens the stored attachment and F10 saves a copy of it. Each runs under the bEnableEvents
    ''' guard, and each acts only on a record already saved.
    ''' </summary>
    Private Sub ButtonEditXMLFile_KeyDown(sender As Object, e As KeyEventArgs) Handles ButtonEditXMLFile.KeyDown
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Cursor = Cursors.WaitCursor
        Try
            If e.KeyCode = Keys.F9 Then
                OpenFile()
            ElseIf e.KeyCode = Keys.F10 Then
                DownloadFile()
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("ButtonEditXMLFile_KeyDown: {0}", ex.Message))
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Click and Enter show the key hint for the box, and Leave clears it.
    ''' </summary>
    Private Sub TextEditRFC_Click(sender As Object, e As EventArgs) Handles TextEditRFC.Click
        SetProgramMessage("<F4> ayuda de empresas")
    End Sub

    Private Sub TextEditRFC_Leave(sender As Object, e As EventArgs) Handles TextEditRFC.Leave
        SetProgramMessage("")
    End Sub

    Private Sub ButtonEditXMLFile_Click(sender As Object, e As EventArgs) Handles ButtonEditXMLFile.Click
        SetProgramMessage("<F8> cargar archivo <F9> abrir <F10> descargar")
    End Sub

    Private Sub ButtonEditXMLFile_Leave(sender As Object, e As EventArgs) Handles ButtonEditXMLFile.Leave
        SetProgramMessage("")
    End Sub

    Private Sub ButtonEditXMLFile_Enter(sender As Object, e As EventArgs) Handles ButtonEditXMLFile.Enter
        SetProgramMessage("<F8> cargar archivo <F9> abrir <F10> descargar")
    End Sub

    Private Sub TextEditRFC_Enter(sender As Object, e As EventArgs) Handles TextEditRFC.Enter
        SetProgramMessage("<F4> ayuda de empresas")
    End Sub

#End Region

    ''' <summary>
    ''' After the user confirms, the shown type text picks the addenda class that builds a book
    ''' structure. VerifyBookStruct creates or checks that book and returns its number. The book
    ''' list is then reloaded, and the book lookup is set to that book's name. The check runs on
    ''' every leave while the text is not empty, and text matching no Case passes Nothing to
    ''' VerifyBookStruct.
    ''' </summary>
    Private Sub AddendaTypeLookupEdit_Leave(sender As Object, e As EventArgs) Handles AddendaTypeLookupEdit.Leave
        Try
            Dim numdoc As Integer
            Dim addendaTypeName As String = AddendaTypeLookupEdit.Text
            Dim isnew As Boolean = False
            Dim bookBal As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
            Dim oBookStruct As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = Nothing

            If Not String.IsNullOrEmpty(addendaTypeName) Then
                If MessageBox.Show(String.Format("¿Crear/verificar el book para generar la addenda de {0}?", addendaTypeName),
                                   "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                    ' Matches on the exact display text of the type lookup (its "code" column),
                    ' not on the stored NUM_DOC.
                    Select Case addendaTypeName

                        Case "Dalvolio" : oBookStruct = BusinessLayer.Addendas.CLS_AddendaDalvolioBAL.GetBookStructure(My.Resources.AssemblyName)
                        Case "AHMSA" : oBookStruct = BusinessLayer.Addendas.CLS_AddendaAHMSABAL.GetBookStructure(My.Resources.AssemblyName)
                        Case "Oxxo" : oBookStruct = BusinessLayer.Addendas.CLS_AddendaOxxoBAL.GetBookStructure(My.Resources.AssemblyName)
                        Case "Comex" : oBookStruct = BusinessLayer.Addendas.CLS_AddendaComexBAL.GetBookStructure(My.Resources.AssemblyName)
                        Case "Volkswagen" : oBookStruct = BusinessLayer.Addendas.CLS_AddendaVolkswagenBAL.GetBookStructure(My.Resources.AssemblyName)
                        Case "Superneto" : oBookStruct = BusinessLayer.Addendas.CLS_AddendaSupernetoBAL.GetBookStructure(My.Resources.AssemblyName)
                        Case "Qualitas" : oBookStruct = BusinessLayer.Addendas.CLS_AddendaQualitasBAL.GetBookStructure(My.Resources.AssemblyName)
                        Case "ArcelorMittal" : oBookStruct = BusinessLayer.Addendas.CLS_AddendaArcelorMittalBAL.GetBookStructure(My.Resources.AssemblyName)
                        Case "Wellario" : oBookStruct = BusinessLayer.Addendas.CLS_AddendaWellarioBAL.GetBookStructure(My.Resources.AssemblyName)
                        Case "Liverpool" : oBookStruct = BusinessLayer.Addendas.CLS_AddendaLiverpoolBAL.GetBookStructure(My.Resources.AssemblyName)
                    End Select

                    numdoc = bookBal.VerifyBookStruct(oBookStruct, isnew)
                    MessageBox.Show(String.Format("Book addenda de {0} creado/verificado correctamente.", addendaTypeName),
                                    "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    ' The list must be refreshed before the name is set, so that a book just
                    ' created is in the list the name is matched against.
                    RefreshBooks()

                    ' Sets the shown name rather than the key, so the lookup must match it against
                    ' des_bloq in the refreshed list.
                    AddendaBookLookupEdit.Text = bookBal.GetBookName(numdoc)
                Else
                    MessageBox.Show("Proceso fué cancelado.")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("AddendaTypeLookupEdit_Leave: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the double-click and F4 paths, which call the help directly, this path runs under the
    ''' bEnableEvents guard and catches errors from the help.
    ''' </summary>
    Private Sub TipoComprobanteButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles TipoComprobanteButtonEdit.ButtonClick
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Try
            ShowTipoComprobanteHelp(sender)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            SetProgramMessage("")
            Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    Private Sub TipoComprobanteButtonEdit_DoubleClick(sender As Object, e As EventArgs) Handles TipoComprobanteButtonEdit.DoubleClick
        ShowTipoComprobanteHelp(sender)
    End Sub

    Private Sub TipoComprobanteButtonEdit_Enter(sender As Object, e As EventArgs) Handles TipoComprobanteButtonEdit.Enter
        SetProgramMessage("<F4> Para ayuda de tipos de documento.")
    End Sub

    Private Sub TipoComprobanteButtonEdit_KeyDown(sender As Object, e As KeyEventArgs) Handles TipoComprobanteButtonEdit.KeyDown
        If e.KeyCode = Keys.F4 Then ShowTipoComprobanteHelp(sender)
    End Sub

    Private Sub TipoComprobanteButtonEdit_Leave(sender As Object, e As EventArgs) Handles TipoComprobanteButtonEdit.Leave
        SetProgramMessage("")
    End Sub

    ''' <summary>
    ''' Runs on every change of Checked, whether the user or the binding makes it. A change made
    ''' while bEnableEvents is True first clears the type, book, view and retail-detail fields.
    ''' </summary>
    Private Sub AddendaGeneralCheckEdit_CheckedChanged(sender As Object, e As EventArgs) Handles AddendaGeneralCheckEdit.CheckedChanged
        ' When checked, the RFC and name come from the company record, and the add-client button
        ' and the type, book, view and complement editors are locked. When cleared, RFC and name
        ' are emptied and those editors are unlocked.
        Try
            If bEnableEvents Then
                TipoComprobanteButtonEdit.Text = String.Empty
                AddendaTypeLookupEdit.Text = String.Empty
                AddendaBookLookupEdit.Text = 0
                AddendaViewLookupEdit.Text = String.Empty
                AddendaComplementoCheckEdit.Checked = False
            End If

            If AddendaGeneralCheckEdit.Checked Then
                Dim CompaniaBAL As New CLS_CompaniaBAL()
                Dim oCompaniaInfo As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo
                oCompaniaInfo = CompaniaBAL.GetCompaniaInfo()

                ' These values are written to the control Text. They reach dtEnc only when the
                ' edits are ended on save.
                TextEditRFC.Text = oCompaniaInfo.Rfc
                TextEditNombre.Text = oCompaniaInfo.RazonSocial
                SimpleButtonAddRfc.Enabled = False
                AddendaTypeLookupEdit.Enabled = False
                AddendaBookLookupEdit.Enabled = False
                AddendaViewLookupEdit.Enabled = False
                AddendaComplementoCheckEdit.Enabled = False
            Else
                TextEditRFC.Text = String.Empty
                TextEditNombre.Text = String.Empty
                TextEditRFC.Focus()

                SimpleButtonAddRfc.Enabled = True
                TipoComprobanteButtonEdit.Enabled = True
                AddendaTypeLookupEdit.Enabled = True
                AddendaBookLookupEdit.Enabled = True
                AddendaViewLookupEdit.Enabled = True
                AddendaComplementoCheckEdit.Enabled = True
            End If


        Catch ex As Exception
            Dim Msg As String = "AddendaGeneralCheckEdit_CheckedChanged" & ex.Message
            MessageBox.Show(Msg)
        End Try
    End Sub

#Region "Private Functions "
    ''' <summary>
    ''' Copies every bound editor's value into dtEnc. DBNull in the three lookups is first replaced
    ''' with 0, so their columns receive a number. All bindings point at the same dtEnc, so each
    ''' call ends the edit of the same current row.
    ''' </summary>
    Private Sub EndCurrentEdit()
        Try
            If IsDBNull(AddendaTypeLookupEdit.EditValue) Then
                AddendaTypeLookupEdit.EditValue = 0
            End If
            If IsDBNull(AddendaBookLookupEdit.EditValue) Then
                AddendaBookLookupEdit.EditValue = 0
            End If
            If IsDBNull(AddendaViewLookupEdit.EditValue) Then
                AddendaViewLookupEdit.EditValue = 0
            End If

            TextEditRFC.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            TextEditNombre.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            TipoComprobanteButtonEdit.DataBindings("Tag").BindingManagerBase.EndCurrentEdit()
            ButtonEditXMLFile.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            AddendaTypeLookupEdit.DataBindings("EditValue").BindingManagerBase.EndCurrentEdit()
            AddendaBookLookupEdit.DataBindings("EditValue").BindingManagerBase.EndCurrentEdit()
            AddendaViewLookupEdit.DataBindings("EditValue").BindingManagerBase.EndCurrentEdit()
            AddendaComplementoCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
        Catch ex As Exception
            MessageBox.Show(String.Format("EndCurrentEdit: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Checks RFC, then name, then file path. The first empty one shows a message, takes focus and
    ''' returns False. Only IsNullOrEmpty is tested, so text made only of spaces passes.
    ''' </summary>
    Private Function FormIsValid() As Boolean
        Try
            If String.IsNullOrEmpty(TextEditRFC.Text) Then
                MessageBox.Show("Debe indicar el RFC.")
                TextEditRFC.Focus()
                Return False
            End If
            If String.IsNullOrEmpty(TextEditNombre.Text) Then
                MessageBox.Show("Debe indicar el nombre.")
                TextEditNombre.Focus()
                Return False
            End If
            If String.IsNullOrEmpty(ButtonEditXMLFile.Text) Then
                MessageBox.Show("Debe indicar la ruta del archivo de texto.")
                ButtonEditXMLFile.Focus()
                Return False
            End If
            Return True

        Catch ex As Exception
            MessageBox.Show(String.Format("FormIsValid: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Shows the F4 help over dtClientes with id, RFC, trade name and legal name columns. A chosen
    ''' row fills the RFC box from RFC and the name box from RazonSocial. Closing the help without a
    ''' choice changes nothing.
    ''' </summary>
    Private Sub getHelp_Clients()
        Try

            Dim dr As DataRow
            dr = Funciones.ayudaF4x_(dtClientes, "", _
            "Ayuda de Clientes", _
            "Num_Doc", "Id", "RFC", "RFC Cliente", "NombreComercial", "Nombre Comercial", "RazonSocial", "Razón Social")

            If Not IsNothing(dr) Then
                TextEditRFC.Text = dr("RFC").ToString().Trim()
                TextEditNombre.Text = dr("RazonSocial").ToString().Trim()
            End If
        Catch ex As Exception
            MessageBox.Show("getHelp_Clients-> " + ex.Message, "Warning")
        End Try
    End Sub

    ''' <summary>
    ''' Works only for a saved record whose first header row has a cve_enc above 0 and whose stored
    ''' attachment has a name. The bytes are written to a temp folder under the current directory,
    ''' with a yyyyMMddHHmmss prefix on the stored name, and the written file is then started. The
    ''' prefix gives each open its own file name.
    ''' </summary>
    Private Sub OpenFile() 'F9
        Try
            SetProgramMessage("Abriendo archivo. Espere un momento por favor...")
            Dim Padre_Id As Integer
            If m_AddendaId > 0 Then
                ' cve_enc of the first header row is the parent id the attachment is stored under.
                Padre_Id = BookDocument.dtEnc.Rows(0)("cve_enc")
                If (Padre_Id > 0) Then

                    Dim oBook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                    Dim oFileBAL As New CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL
                    Dim FileName As String = oFileBAL.GetFileName(oBook.GetId("eFact_Addendas"), "E", Padre_Id, "AddendaXmlFile")

                    If Not String.IsNullOrEmpty(FileName) Then

                        Dim RootPath As String = Environment.CurrentDirectory & "\MINETRATEMP\"
                        Dim RootDir As New System.IO.DirectoryInfo(RootPath)
                        ' The temp folder is created on first use, so the write below has a
                        ' directory to go into.
                        If (Not RootDir.Exists) Then
                            RootDir.Create()
                        End If
                        Dim Prefix As String = Format(Now, "yyyyMMddHHmmss")
                        Dim Path As String = RootPath & Prefix & FileName

                        Try
                            Dim bytes As Byte() = oFileBAL.GetFileData(oBook.GetId("eFact_Addendas"), "E", Padre_Id, "AddendaXmlFile")
                            If Not bytes Is Nothing Then
                                LORVAVEX.PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(Path, bytes)

                                ' Disposing the Process object releases only the object, not the
                                ' program it started.
                                Using p As New Process()
                                    Dim psi As New ProcessStartInfo(Path)
                                    psi.WorkingDirectory = RootPath
                                    p.StartInfo = psi
                                    p.Start()
                                End Using
                            End If
                        Catch ex As Exception

                            MessageBox.Show(ex.Message)
                        End Try
                    End If

                End If
            End If
        Catch ex As Exception
            MessageBox.Show("OpenFile(): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Same preconditions as OpenFile. It asks for a save path, suggesting the extension of the
    ''' stored name, and writes the stored bytes there. In VB's = comparison, a name of Nothing also
    ''' counts as empty and ends the method.
    ''' </summary>
    Private Sub DownloadFile() 'F10
        Try
            SetProgramMessage("Descargando archivo. Espere un momento por favor...")
            Dim Padre_Id As Integer
            If m_AddendaId > 0 Then
                Padre_Id = BookDocument.dtEnc.Rows(0)("cve_enc")
                If (Padre_Id > 0) Then

                    Dim oBook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                    Dim oFileBAL As New CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL
                    Dim FileName As String = oFileBAL.GetFileName(oBook.GetId("eFact_Addendas"), "E", Padre_Id, "AddendaXmlFile")
                    If (FileName = String.Empty) Then Exit Sub

                    Dim Extension = FileName
                    Dim SuggestedFileName = FileName
                    ' Mid is 1-based, so the extension is taken from the dot onward. Example: for
                    ' "report.v2.txt", LastIndexOf gives 9, and Mid(name, 10) returns ".txt". A
                    ' name with no dot, or one starting with a dot, passes the whole name as the
                    ' extension.
                    Dim indexOfDot As Integer = FileName.LastIndexOf(".")
                    If indexOfDot > 0 Then
                        Extension = New String((Mid(FileName, indexOfDot + 1)).ToCharArray())
                    End If

                    Dim Path As String = MINETRA.WinForms.Common.Classes.CLS_FileAccess.PerformSaveFileDialog("Guardar Como", "(*.*)|*.*", Extension)
                    ' An empty or blank path from the dialog skips the write.
                    If Not String.IsNullOrEmpty(Path.ToString().Trim()) Then

                        Dim bytes As Byte() = oFileBAL.GetFileData(oBook.GetId("eFact_Addendas"), "E", Padre_Id, "AddendaXmlFile")
                        If Not bytes Is Nothing Then
                            LORVAVEX.PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(Path, bytes)
                        End If

                    End If

                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Error en la función DownloadFile(): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the books after AddendaTypeLookupEdit_Leave may have created one, with the same
    ''' value and display columns used at activation.
    ''' </summary>
    Private Sub RefreshBooks()
        Dim dtBooks As New DataTable
        Dim bll As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
        dtBooks = bll.GetBookSimpleReport()
        AddendaBookLookupEdit.Properties.DataSource = dtBooks
        AddendaBookLookupEdit.Properties.DisplayMember = "des_bloq"
        AddendaBookLookupEdit.Properties.ValueMember = "cve_bloq"
    End Sub

    ''' <summary>
    ''' Finds the help definition whose Description is "AYUDA-TipoComprobantes", and throws if none
    ''' is found. A selected row puts NUM_DOC into Tag and TypeDescription into the visible value.
    ''' sender is used late-bound, so it must expose Tag and EditValue.
    ''' </summary>
    Private Sub ShowTipoComprobanteHelp(sender As Object)
        Dim oBookBAL As New CoreFoundation.eBook.BusinessLayer.CLS_HELP
        Dim oSample As New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo
        Dim results As List(Of CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo)
        Dim HelpDescription As String = "AYUDA-TipoComprobantes"
        oSample.Description = HelpDescription
        results = oBookBAL.FindBy(oSample)
        If Not results Is Nothing AndAlso results.Count > 0 Then
            oSample = results(0)
        Else
            Throw New Exception(String.Format("No encuentro la ayuda {0}", HelpDescription))
        End If

        Dim oHELP As New LORVAVEX.MINETRA.WinForms.eBook.CLS_PERFORMHELP(sender, oSample, False, "", 0)
        Dim ReturnedRow = oHELP.SelectFromHelp(oSample, "")

        If Not ReturnedRow Is Nothing Then
            ' Tag is the property bound to the TipoComprobante column, so this is the value that
            ' gets saved. EditValue only shows the description.
            sender.Tag = ReturnedRow("NUM_DOC")
            sender.EditValue = ReturnedRow("TypeDescription").ToString().Trim()
        End If

    End Sub

    ''' <summary>
    ''' Acts only when Tag is non-null, not DBNull, numeric and non-zero. Example: a Tag of 3 loads
    ''' that type and, if its Id is above 0, shows its Descripcion. A Tag of 0 or a non-numeric Tag
    ''' leaves the text as it is.
    ''' </summary>
    Private Sub GetTipoComprobanteDescription()
        If TipoComprobanteButtonEdit.Tag IsNot Nothing _
        AndAlso Not IsDBNull(TipoComprobanteButtonEdit.Tag) _
        AndAlso IsNumeric(TipoComprobanteButtonEdit.Tag) AndAlso
           CInt(TipoComprobanteButtonEdit.Tag) <> 0 Then
            Dim oTipoComprobanteBAL As New CLS_TipoComprobanteBAL()
            Dim oTipoComprobante As CLS_TipoComprobanteInfo = oTipoComprobanteBAL.GetTipoComprobante(TipoComprobanteButtonEdit.Tag)
            If Not oTipoComprobante Is Nothing AndAlso oTipoComprobante.Id > 0 Then
                TipoComprobanteButtonEdit.EditValue = oTipoComprobante.Descripcion
            End If

        End If
    End Sub
#End Region

End Class
