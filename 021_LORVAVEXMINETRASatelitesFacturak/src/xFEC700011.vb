''' <summary>
''' Edits a single addenda configuration record held in a book document. On first activation the
''' form loads the record: a blank row when AddendaId is zero, otherwise the record with that
''' number. It then binds the editors to the record's header table and fills the book, addenda-type
''' and client lookups. Saving commits the bound edits to the row, checks the RFC, name and file
''' path, saves the document, and uploads or deletes the attached text file against the saved header
''' id. Handlers clear bEnableEvents while they run so that guarded handlers fired meanwhile do
''' nothing. Every method that touches BookDocument depends on Activated having created it first.
''' </summary>
Public Class xFEC700011

#Region " Variables "

    ''' <summary>
    ''' Supplies the client catalog, which is read once on activation and again each time the
    ''' add-client dialog closes.
    ''' </summary>
    Private m_ClienteBAL As New CLS_ClienteBAL
    ''' <summary>
    ''' Client catalog used as the row source for the F4 client help, so clients added during the
    ''' session only appear after it is reloaded.
    ''' </summary>
    Private dtClientes As DataTable
    ''' <summary>
    ''' Document whose header table dtEnc holds one row that all the editors bind to; it is created
    ''' only in Activated.
    ''' </summary>
    Private BookDocument As CoreFoundation.eBook.BusinessLayer.CLS_Book_Document
    ''' <summary>
    ''' Zero means a new record. A positive value loads that record and lets open, download and
    ''' attachment deletion act on it.
    ''' </summary>
    Private m_AddendaId As Integer

#End Region

#Region " Propiedades "

    ''' <summary>
    ''' Activated reads this value only once, so it has to be set before the form is first
    ''' activated.
    ''' </summary>
    Public Property AddendaId() As Integer
        Get
            Return m_AddendaId
        End Get
        Set(ByVal value As Integer)
            m_AddendaId = value
        End Set
    End Property

#End Region

#Region " Eventos "

    Private Sub xFEC700011_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        ' Runs setup on the first activation only. Later activations, such as returning from a
        ' dialog, would otherwise add a second binding to the same control property, and WinForms
        ' rejects that.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                ' Stays cleared while the bindings fill the controls, so the CheckedChanged
                ' handler on the general-addenda box does not wipe fields as a record loads.
                bEnableEvents = False

                Me.Cursor = Cursors.WaitCursor

                FormNameBarStaticItem.Caption = Me.Name

                TextEditRFC.Focus()

                Try

                    Dim oBook As CoreFoundation.eBook.EntityObjects.CLS_BookInfo = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook("eFact_Addendas")
                    BookDocument = New CoreFoundation.eBook.BusinessLayer.CLS_Book_Document(oBook)
                    ' These defaults must be set before a row is added or loaded. Otherwise a new
                    ' row starts with DBNull in the lookup and check columns that the editors bind
                    ' to.
                    BookDocument.dtEnc.Columns("AddendaBookId").DefaultValue = 0
                    BookDocument.dtEnc.Columns("AddendaViewId").DefaultValue = 0
                    BookDocument.dtEnc.Columns("AddendaComplemento").DefaultValue = 0
                    BookDocument.dtEnc.Columns("IsAddendaGeneral").DefaultValue = False

                    ' A zero id appends one blank row, and any other id loads the stored record;
                    ' either way the bindings below attach to that single row.
                    If AddendaId = 0 Then
                        BookDocument.dtEnc.Rows.Add(BookDocument.dtEnc.NewRow)
                    Else
                        BookDocument.SetNumDocto(AddendaId)
                    End If

                    Me.TextEditRFC.DataBindings.Add("Text", BookDocument.dtEnc, "RFC")
                    Me.TextEditNombre.DataBindings.Add("Text", BookDocument.dtEnc, "NombreComercial")
                    ' The voucher type is bound to Tag, which holds the id. The visible text is
                    ' the description, filled separately by GetTipoComprobanteDescription or the
                    ' help window.
                    Me.TipoComprobanteButtonEdit.DataBindings.Add("Tag", BookDocument.dtEnc, "TipoComprobante")
                    Me.ButtonEditXMLFile.DataBindings.Add("Text", BookDocument.dtEnc, "AddendaXmlFile")
                    Me.AddendaTypeLookupEdit.DataBindings.Add("EditValue", BookDocument.dtEnc, "AddendaType")
                    Me.AddendaBookLookupEdit.DataBindings.Add("EditValue", BookDocument.dtEnc, "AddendaBookId")
                    Me.AddendaViewLookupEdit.DataBindings.Add("EditValue", BookDocument.dtEnc, "AddendaViewId")
                    Me.AddendaComplementoCheckEdit.DataBindings.Add("Checked", BookDocument.dtEnc, "AddendaComplemento")
                    Me.AddendaGeneralCheckEdit.DataBindings.Add("Checked", BookDocument.dtEnc, "IsAddendaGeneral")

                    dtClientes = m_ClienteBAL.GetCatalogoDeClientes

                    Dim dtBooks As New DataTable
                    ' The book list shows des_bloq and stores cve_bloq into AddendaBookId;
                    ' RefreshBooks repeats this same setup.
                    dtBooks = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBookSimpleReport
                    AddendaBookLookupEdit.Properties.DataSource = dtBooks
                    AddendaBookLookupEdit.Properties.DisplayMember = "des_bloq"
                    AddendaBookLookupEdit.Properties.ValueMember = "cve_bloq"

                    ' Only addenda types with Num_Doc above zero are offered. The list shows the
                    ' code, and AddendaTypeLookupEdit_Leave later matches on exactly that
                    ' displayed code.
                    Dim oAddendaTypes As New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("efact_AddendaType", "Num_Doc > 0")
                    AddendaTypeLookupEdit.Properties.DataSource = oAddendaTypes.HeaderTable
                    AddendaTypeLookupEdit.Properties.DisplayMember = "code"
                    AddendaTypeLookupEdit.Properties.ValueMember = "NUM_DOC"

                    ' Called after the bindings so that Tag already holds the record's voucher
                    ' type id when the description is looked up.
                    GetTipoComprobanteDescription()


                Catch ex As Exception
                    ' Any failure in setup is only reported; the Finally block still restores
                    ' bEnableEvents and the cursor.
                    MessageBox.Show(String.Format("xFEC700011_Activated: {0}", ex.Message))
                Finally
                    Me.SetProgramMessage("<F4> ayuda de empresas")
                    bEnableEvents = True
                    Cursor = Cursors.Default
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Commits the edits, validates, saves, then syncs the attachment; the form closes with OK only
    ''' when validation passes and nothing throws.
    ''' </summary>
    Private Sub BarButtonItemSave_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemSave.ItemClick
        If bEnableEvents Then
            bEnableEvents = False

            Me.Cursor = Cursors.WaitCursor

            Try

                ' The bound values reach dtEnc only here, so the editors must be committed before
                ' BookDocument.Save or the row would keep its old values.
                EndCurrentEdit()

                ' Validation reads the controls' text rather than the row, so it sees exactly what
                ' the user typed.
                If FormIsValid() Then

                    BookDocument.Save()

                    ' HDRId is read after the save, so a new record also has its id by the time
                    ' the attachment calls run.
                    Dim nAddendaId As Integer = BookDocument.HDRId

                    If nAddendaId > 0 Then
                        Dim oBook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                        Dim oAdFieldAttachment As New CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL
                        ' FormIsValid does not trim, so a path of only spaces passes validation
                        ' and ends up here as empty. For an existing record that deletes the
                        ' stored file; for a new record nothing is done.
                        If String.IsNullOrEmpty(ButtonEditXMLFile.Text.Trim) Then
                            If AddendaId > 0 Then
                                oAdFieldAttachment.DeleteFile(oBook.GetId("eFact_Addendas"), "E", nAddendaId, "AddendaXmlFile")
                            End If
                        Else
                            ' The local file at the trimmed path is uploaded under the saved
                            ' header id, along with the current user's initials.
                            oAdFieldAttachment.UploadFile(oBook.GetId("eFact_Addendas"), "E", nAddendaId, "AddendaXmlFile", PROCNASA.GLOBAL.gUsuario.Iniciales, ButtonEditXMLFile.Text.Trim)
                        End If

                    End If

                    ' This message is also shown when HDRId is not positive, in which case no
                    ' attachment call was made.
                    MessageBox.Show("Configuración de Addenda guardada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

                    ' Setting DialogResult lets the caller tell a completed save from a cancelled
                    ' form.
                    DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()

                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("BarButtonItemSave_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try

        End If
    End Sub

    Private Sub ButtonEditXMLFile_ButtonClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ButtonEditXMLFile.ButtonClick

        If bEnableEvents Then
            bEnableEvents = False

            Me.Cursor = Cursors.WaitCursor

            Try

                ' The dialog is limited to .txt files; a returned path is accepted only if the
                ' file still exists.
                Dim fileName As String = WinForms.Common.Classes.CLS_FileAccess.PerformOpenFileDialog("Seleccione el archivo de texto para la Addenda", "Archivos de texto (*.txt)|*.txt", "txt")
                If Not String.IsNullOrEmpty(fileName) Then
                    If IO.File.Exists(fileName) Then
                        ButtonEditXMLFile.Text = fileName
                    Else
                        MessageBox.Show("El archivo especificado no existe.")
                    End If
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("ButtonEditXMLFile_ButtonClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try

        End If

    End Sub

    Private Sub SimpleButtonAddRfc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SimpleButtonAddRfc.Click

        ' The Using block disposes the client dialog once it closes. The catalog is then reloaded
        ' so that a client added in the dialog shows up in the F4 help.
        Using dialogForm As New WinForms.eBook.xEBC110014
            Dim oBook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            dialogForm.BookId = oBook.GetId("eClient")
            dialogForm.ShowDialog()
            dtClientes = m_ClienteBAL.GetCatalogoDeClientes
        End Using

    End Sub

    Private Sub TextEditRFC_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextEditRFC.DoubleClick
        getHelp_Clients()
    End Sub

    Private Sub TextEditRFC_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextEditRFC.KeyDown
        ' Key code 115 is F4 and 13 is Enter; Enter and Tab both move focus to the name field.
        If e.KeyCode = 115 Then  'F4
            getHelp_Clients()
            Exit Sub
        End If

        If e.KeyCode = 13 Then
            TextEditNombre.Focus()
            Exit Sub
        End If

        If (e.KeyCode = Keys.Tab) Then
            TextEditNombre.Focus()
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the view list each time the selected addenda book changes; a cleared or DBNull
    ''' value is treated as book 0.
    ''' </summary>
    Private Sub SpinEditAddendaBook_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddendaBookLookupEdit.EditValueChanged

        Dim oView As New DataTable
        Dim BookId As Integer = 0
        If AddendaBookLookupEdit.EditValue IsNot Nothing AndAlso Not IsDBNull(AddendaBookLookupEdit.EditValue) Then
            BookId = CInt(AddendaBookLookupEdit.EditValue)
        End If
        oView = CoreFoundation.eBook.BusinessLayer.CLS_View.GetSimpleHelpTable(BookId)
        ' The view list is loaded only for a positive book id with views. Zero, a cleared value or
        ' a book without views empties the list and refreshes the shown view.
        If BookId > 0 AndAlso oView IsNot Nothing AndAlso oView.Rows.Count > 0 Then
            ' When the first cell of the first row is DBNull, neither branch runs, so the
            ' previously loaded view list is kept.
            If Not IsDBNull(oView.Rows(0).Item(0)) Then
                AddendaViewLookupEdit.Properties.DataSource = oView
                AddendaViewLookupEdit.Properties.DisplayMember = "desc_doc"
                AddendaViewLookupEdit.Properties.ValueMember = "cve_doc"
                AddendaViewLookupEdit.Show()
            End If
        Else
            AddendaViewLookupEdit.Properties.DataSource = Nothing
            AddendaViewLookupEdit.RefreshEditValue()
        End If

    End Sub

    ''' <summary>
    ''' F9 opens the stored attachment and F10 saves it to a chosen location. Both read the record
    ''' id from dtEnc.
    ''' </summary>
    Private Sub ButtonEditXMLFile_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ButtonEditXMLFile.KeyDown
        If bEnableEvents Then
            bEnableEvents = False

            Me.Cursor = Cursors.WaitCursor

            Try
                If e.KeyCode = Keys.F9 Then
                    OpenFile()
                ElseIf (e.KeyCode = Keys.F10) Then
                    DownloadFile()
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("ButtonEditXMLFile_KeyDown: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try

        End If

    End Sub

    ''' <summary>
    ''' These focus and click handlers only change the status-bar hint that names the active
    ''' shortcut keys.
    ''' </summary>
    Private Sub TextEditRFC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextEditRFC.Click
        SetProgramMessage("<F4> ayuda de empresas")
    End Sub

    Private Sub TextEditRFC_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextEditRFC.Leave
        SetProgramMessage("")
    End Sub

    Private Sub ButtonEditXMLFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonEditXMLFile.Click
        SetProgramMessage("<F8> cargar archivo <F9> abrir <F10> descargar")
    End Sub

    Private Sub ButtonEditXMLFile_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonEditXMLFile.Leave
        SetProgramMessage("")
    End Sub

    Private Sub ButtonEditXMLFile_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonEditXMLFile.Enter
        SetProgramMessage("<F8> cargar archivo <F9> abrir <F10> descargar")
    End Sub

    Private Sub TextEditRFC_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextEditRFC.Enter
        SetProgramMessage("<F4> ayuda de empresas")
    End Sub

    ''' <summary>
    ''' Each time focus leaves with non-empty text, the user is asked whether to create or verify
    ''' the book that belongs to the chosen addenda type.
    ''' </summary>
    Private Sub AddendaTypeLookupEdit_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddendaTypeLookupEdit.Leave

        Try

            Dim sAddendaType As String = AddendaTypeLookupEdit.Text
            Dim bExists As Boolean = False
            Dim oBook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
            Dim book As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = Nothing

            If Not String.IsNullOrEmpty(sAddendaType) Then

                If MessageBox.Show(String.Format("¿Crear/verificar el book para generar la addenda de {0}?", sAddendaType), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                    ' Matches the displayed code against the ten known addenda types; any other
                    ' text leaves book as Nothing when it reaches VerifyBookStruct.
                    Select Case sAddendaType
                        Case "Dalvolio"
                            book = BusinessLayer.Addendas.CLS_AddendaDalvolioBAL.GetBookStructure(My.Resources.AssemblyName)
                        Case "AHMSA"
                            book = BusinessLayer.Addendas.CLS_AddendaAHMSABAL.GetBookStructure(My.Resources.AssemblyName)
                        Case "Oxxo"
                            book = BusinessLayer.Addendas.CLS_AddendaOxxoBAL.GetBookStructure(My.Resources.AssemblyName)
                        Case "Comex"
                            book = BusinessLayer.Addendas.CLS_AddendaComexBAL.GetBookStructure(My.Resources.AssemblyName)
                        Case "Volkswagen"
                            book = BusinessLayer.Addendas.CLS_AddendaVolkswagenBAL.GetBookStructure(My.Resources.AssemblyName)
                        Case "Superneto"
                            book = BusinessLayer.Addendas.CLS_AddendaSupernetoBAL.GetBookStructure(My.Resources.AssemblyName)
                        Case "Qualitas"
                            book = BusinessLayer.Addendas.CLS_AddendaQualitasBAL.GetBookStructure(My.Resources.AssemblyName)
                        Case "ArcelorMittal"
                            book = BusinessLayer.Addendas.CLS_AddendaArcelorMittalBAL.GetBookStructure(My.Resources.AssemblyName)
                        Case "Wellario"
                            book = BusinessLayer.Addendas.CLS_AddendaWellarioBAL.GetBookStructure(My.Resources.AssemblyName)
                        Case "Liverpool"
                            book = BusinessLayer.Addendas.CLS_AddendaLiverpoolBAL.GetBookStructure(My.Resources.AssemblyName)
                    End Select

                    ' The returned value is the id of the created or verified book, and it is used
                    ' to select that book below.
                    Dim nAddendaType As Integer = oBook.VerifyBookStruct(book, bExists)

                    MessageBox.Show(String.Format("Book addenda de {0} creado/verificado correctamente.", sAddendaType), "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

                    ' The book list is reloaded first so that a newly created book is in the list
                    ' when it is selected by name.
                    RefreshBooks()

                    ' The book is selected by its display name through Text, so the lookup
                    ' resolves it against the des_bloq column.
                    AddendaBookLookupEdit.Text = oBook.GetBookName(nAddendaType)
                Else
                    MessageBox.Show("Proceso fué cancelado.")
                End If


            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("AddendaTypeLookupEdit_Leave: {0}", ex.Message))
        End Try

    End Sub

    Private Sub TipoComprobanteButtonEdit_ButtonClick(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles TipoComprobanteButtonEdit.ButtonClick
        If bEnableEvents Then
            bEnableEvents = False

            Try
                ' ShowTipoComprobanteHelp throws when the help structure is missing; here that
                ' error is shown and the event flag is restored.
                Call ShowTipoComprobanteHelp(sender)

            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub TipoComprobanteButtonEdit_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TipoComprobanteButtonEdit.DoubleClick
        Call ShowTipoComprobanteHelp(sender)
    End Sub

    Private Sub TipoComprobanteButtonEdit_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TipoComprobanteButtonEdit.Enter
        SetProgramMessage("<F4> Para ayuda de tipos de documento.")
    End Sub

    Private Sub TipoComprobanteButtonEdit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TipoComprobanteButtonEdit.KeyDown
        ' The double-click and F4 paths call the help directly, without the bEnableEvents guard
        ' used by the button click.
        If e.KeyCode = Keys.F4 Then
            Call ShowTipoComprobanteHelp(sender)
        End If
    End Sub

    Private Sub TipoComprobanteButtonEdit_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TipoComprobanteButtonEdit.Leave
        SetProgramMessage("")
    End Sub

    ''' <summary>
    ''' A toggle made while bEnableEvents is True clears the addenda fields, so switching either
    ''' way discards what was entered; the binding's own change while a record loads does not.
    ''' </summary>
    Private Sub AddendaGeneralCheckEdit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddendaGeneralCheckEdit.CheckedChanged

        Try

            If bEnableEvents Then
                Me.TipoComprobanteButtonEdit.Text = String.Empty
                Me.AddendaTypeLookupEdit.Text = String.Empty
                Me.AddendaBookLookupEdit.Text = 0
                Me.AddendaViewLookupEdit.Text = String.Empty
                Me.AddendaComplementoCheckEdit.Checked = False
            End If

            ' This branch runs whether or not events are enabled. A record loaded with the general
            ' flag set therefore shows the company's RFC and legal name, with the addenda editors
            ' disabled.
            If (AddendaGeneralCheckEdit.Checked) Then

                Dim oCompania As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL().GetCompaniaInfo
                Me.TextEditRFC.Text = oCompania.Rfc
                Me.TextEditNombre.Text = oCompania.RazonSocial
                Me.SimpleButtonAddRfc.Enabled = False
                Me.AddendaTypeLookupEdit.Enabled = False
                Me.AddendaBookLookupEdit.Enabled = False
                Me.AddendaViewLookupEdit.Enabled = False
                Me.AddendaComplementoCheckEdit.Enabled = False

            Else

                ' Unchecking clears the RFC and name, re-enables the editors and puts focus back
                ' on the RFC field for new input.
                Me.TextEditRFC.Text = String.Empty
                Me.TextEditNombre.Text = String.Empty
                Me.TextEditRFC.Focus()
                Me.SimpleButtonAddRfc.Enabled = True
                Me.TipoComprobanteButtonEdit.Enabled = True
                Me.AddendaTypeLookupEdit.Enabled = True
                Me.AddendaBookLookupEdit.Enabled = True
                Me.AddendaViewLookupEdit.Enabled = True
                Me.AddendaComplementoCheckEdit.Enabled = True

            End If

        Catch ex As Exception
            MessageBox.Show("AddendaGeneralCheckEdit_CheckedChanged" & ex.Message)
        End Try

    End Sub

#End Region

#Region " Implementacion "

    ''' <summary>
    ''' Lookups holding DBNull are set to 0 before committing, so the row receives 0 instead of
    ''' DBNull. Errors are only reported, and the save then continues with whatever was committed.
    ''' </summary>
    Private Sub EndCurrentEdit()
        Try
            If DBNull.Value.Equals(AddendaTypeLookupEdit.EditValue) Then
                AddendaTypeLookupEdit.EditValue = 0
            End If
            If DBNull.Value.Equals(AddendaBookLookupEdit.EditValue) Then
                AddendaBookLookupEdit.EditValue = 0
            End If
            If DBNull.Value.Equals(AddendaViewLookupEdit.EditValue) Then
                AddendaViewLookupEdit.EditValue = 0
            End If
            ' All of these bindings use the same dtEnc source on one form, so each call reaches
            ' the same binding manager.
            Me.TextEditRFC.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            Me.TextEditNombre.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            Me.TipoComprobanteButtonEdit.DataBindings("Tag").BindingManagerBase.EndCurrentEdit()
            Me.ButtonEditXMLFile.DataBindings("Text").BindingManagerBase.EndCurrentEdit()
            Me.AddendaTypeLookupEdit.DataBindings("EditValue").BindingManagerBase.EndCurrentEdit()
            Me.AddendaBookLookupEdit.DataBindings("EditValue").BindingManagerBase.EndCurrentEdit()
            Me.AddendaViewLookupEdit.DataBindings("EditValue").BindingManagerBase.EndCurrentEdit()
            Me.AddendaComplementoCheckEdit.DataBindings("Checked").BindingManagerBase.EndCurrentEdit()
        Catch ex As Exception
            MessageBox.Show(String.Format("EndCurrentEdit: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Checks RFC, name and file path in that order and focuses the first one that is empty. If an
    ''' exception occurs, the function falls off the end and returns False, its default value.
    ''' </summary>
    Private Function FormIsValid() As Boolean

        Try
            If String.IsNullOrEmpty(TextEditRFC.Text) Then
                MessageBox.Show("Debe indicar el RFC.")
                TextEditRFC.Focus()
                Return False
            ElseIf String.IsNullOrEmpty(TextEditNombre.Text) Then
                MessageBox.Show("Debe indicar el nombre.")
                TextEditNombre.Focus()
                Return False
            ElseIf String.IsNullOrEmpty(ButtonEditXMLFile.Text) Then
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
    ''' Opens the F4 help over the client catalog. A selected row fills the RFC and the name field,
    ''' the latter from RazonSocial rather than NombreComercial; cancelling leaves both fields
    ''' unchanged.
    ''' </summary>
    Private Sub getHelp_Clients()

        Try

            Dim oCliente As DataRow = PROCNASA.Funciones.ayudaF4x_(dtClientes, "", "Ayuda de Clientes" _
                        , "Num_Doc", "Id" _
                        , "RFC", "RFC Cliente" _
                        , "NombreComercial", "Nombre Comercial" _
                        , "RazonSocial", "Razón Social")

            If Not IsNothing(oCliente) Then
                Me.TextEditRFC.Text = oCliente.Item("RFC").ToString.Trim
                Me.TextEditNombre.Text = oCliente.Item("RazonSocial").ToString.Trim
            End If

        Catch ex As Exception
            MessageBox.Show("getHelp_Clients-> " & ex.Message, "Warning")
        End Try

    End Sub

    ''' <summary>
    ''' Works only for a saved record: AddendaId must be positive and so must cve_enc in the single
    ''' header row. Otherwise nothing happens beyond the status message.
    ''' </summary>
    Private Sub OpenFile()
        Try
            Me.SetProgramMessage("Abriendo archivo. Espere un momento por favor...")
            If AddendaId > 0 Then
                Dim nRecordId As Integer = BookDocument.dtEnc.Rows(0).Item("cve_enc")
                If nRecordId > 0 Then
                    Dim oBook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                    Dim oAdFieldAttachment As New CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL
                    Dim filename As String = oAdFieldAttachment.GetFileName(oBook.GetId("eFact_Addendas"), "E", nRecordId, "AddendaXmlFile")
                    If Not String.IsNullOrEmpty(filename) Then
                        Dim tempDir As String = Environment.CurrentDirectory & "\MINETRATEMP\"
                        Dim dirInfo As New IO.DirectoryInfo(tempDir)
                        If Not dirInfo.Exists Then dirInfo.Create()
                        ' A 14-digit timestamp prefix keeps repeated opens from overwriting each
                        ' other; for example, a.txt is written as that prefix followed by a.txt.
                        Dim nowText As String = Format(Now, "yyyyMMddHHmmss")
                        Dim fileToOpen As String = tempDir & nowText & filename
                        ' Failures while fetching, writing or launching the file are shown here
                        ' with the bare message, without the OpenFile prefix.
                        Try
                            Dim oFieldContent As Byte() = oAdFieldAttachment.GetFileData(oBook.GetId("eFact_Addendas"), "E", nRecordId, "AddendaXmlFile")
                            If oFieldContent IsNot Nothing Then
                                PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(fileToOpen, oFieldContent)
                                Dim oProcessInfo As New ProcessStartInfo(fileToOpen)
                                oProcessInfo.WorkingDirectory = tempDir
                                ' Disposing the Process object only releases the handle; the
                                ' program that opened the file keeps running.
                                Using oProcess As New Process
                                    oProcess.StartInfo = oProcessInfo
                                    oProcess.Start()
                                End Using
                            End If
                        Catch ex As Exception
                            MessageBox.Show(ex.Message)
                        End Try
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("OpenFile(): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Saves a copy of the stored attachment to a path the user picks, under the same record
    ''' conditions as OpenFile.
    ''' </summary>
    Private Sub DownloadFile()
        Try
            Me.SetProgramMessage("Descargando archivo. Espere un momento por favor...")
            If AddendaId > 0 Then
                Dim nRecordId As Integer = BookDocument.dtEnc.Rows(0).Item("cve_enc")
                If nRecordId > 0 Then
                    Dim oBook As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                    Dim oAdFieldAttachment As New CoreFoundation.eBook.BusinessLayer.CLS_FileFieldAttachmentBAL
                    Dim filename As String = oAdFieldAttachment.GetFileName(oBook.GetId("eFact_Addendas"), "E", nRecordId, "AddendaXmlFile")
                    If filename <> String.Empty Then
                        Dim defaultExtension As String = filename
                        ' For addenda.txt the dot is at index 7, and Mid, which counts from 1,
                        ' returns .txt from position 8. A name with no dot, or with a dot only at
                        ' index 0, is used whole as the default extension.
                        Dim dotIndex As Integer = filename.LastIndexOf(".")
                        If dotIndex > 0 Then
                            defaultExtension = New String(Mid(filename, dotIndex + 1).ToCharArray)
                        End If
                        Dim saveFileName As String = WinForms.Common.Classes.CLS_FileAccess.PerformSaveFileDialog("Guardar Como", "(*.*)|*.*", defaultExtension)
                        ' An empty path from the dialog means it was cancelled, and nothing is
                        ' fetched or written.
                        If Not String.IsNullOrEmpty(saveFileName.ToString.Trim) Then
                            Dim oFieldContent As Byte() = oAdFieldAttachment.GetFileData(oBook.GetId("eFact_Addendas"), "E", nRecordId, "AddendaXmlFile")
                            If oFieldContent IsNot Nothing Then
                                PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(saveFileName, oFieldContent)
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("Error en la función DownloadFile(): " & ex.Message, "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the book list with the same columns as Activated, so books created by
    ''' AddendaTypeLookupEdit_Leave become selectable.
    ''' </summary>
    Private Sub RefreshBooks()
        Dim dtBooks As New DataTable
        dtBooks = New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBookSimpleReport
        AddendaBookLookupEdit.Properties.DataSource = dtBooks
        AddendaBookLookupEdit.Properties.DisplayMember = "des_bloq"
        AddendaBookLookupEdit.Properties.ValueMember = "cve_bloq"
    End Sub

    ''' <summary>
    ''' Finds the voucher-type help definition by its description and uses the first match; if none
    ''' is found it throws. A row chosen in the help writes NUM_DOC into sender.Tag, which is bound
    ''' to TipoComprobante, and TypeDescription into EditValue.
    ''' </summary>
    Private Sub ShowTipoComprobanteHelp(ByVal sender As Object)
        Dim oHelpBAL As New CoreFoundation.eBook.BusinessLayer.CLS_HELP
        Dim oEstructura As New CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo With {.Description = "AYUDA-TipoComprobantes"}
        Dim oEstructuras As List(Of CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo) = oHelpBAL.FindBy(oEstructura)
        If Not oEstructuras Is Nothing AndAlso oEstructuras.Count > 0 Then
            oEstructura = oEstructuras.Item(0)
        Else
            Throw New Exception(String.Format("No encuentro la ayuda {0}", "AYUDA-TipoComprobantes"))
        End If
        ' sender is used late-bound, so it has to be a control that exposes both Tag and
        ' EditValue.
        Dim oDataRowView As DataRowView = New WinForms.eBook.CLS_PERFORMHELP(sender, oEstructura, False, "", 0).SelectFromHelp(oEstructura, "")
        If Not oDataRowView Is Nothing Then
            sender.Tag = oDataRowView.Item("NUM_DOC")
            sender.EditValue = oDataRowView.Item("TypeDescription").ToString.Trim
        End If
    End Sub

    ''' <summary>
    ''' Fills in the description only when Tag is a non-null, non-DBNull, numeric value other than
    ''' zero. A new row has no default for TipoComprobante, so its DBNull Tag is skipped and the
    ''' editor stays blank.
    ''' </summary>
    Private Sub GetTipoComprobanteDescription()
        If Not Me.TipoComprobanteButtonEdit.Tag Is Nothing AndAlso
            Not IsDBNull(Me.TipoComprobanteButtonEdit.Tag) AndAlso
            IsNumeric(Me.TipoComprobanteButtonEdit.Tag) AndAlso
            CInt(Me.TipoComprobanteButtonEdit.Tag) <> 0 Then
            Dim oTipoComprobanteInfo As CLS_TipoComprobanteInfo =
                                            New CLS_TipoComprobanteBAL().GetTipoComprobante(Me.TipoComprobanteButtonEdit.Tag)
            ' The description is applied only when the lookup returns an object with a positive
            ' Id; otherwise the editor keeps its current text.
            If Not oTipoComprobanteInfo Is Nothing AndAlso oTipoComprobanteInfo.Id > 0 Then
                Me.TipoComprobanteButtonEdit.EditValue = oTipoComprobanteInfo.Descripcion
            End If
        End If
    End Sub

#End Region

End Class
