' A Windows Forms editor that lets a user pick a pending invoice by its control number, view its
' receiver data read-only and edit five payment fields before writing them back through a SQL data
' access object. On load, InitData resolves the connection string, loads the pending-documents
' table and binds the payment-form and payment-method catalogs to their combo boxes. Aceptar looks
' up the typed number in the loaded table, fetches the full operation, fills the controls and
' opens the details tab. The print button validates the payment fields, copies them into the same
' operation object and saves it, then reloads the table and returns to the selection tab. The
' bEnableEvents flag is shared by the double-click and F4 handlers and stays False while a help
' lookup runs.
#Region "Imports"
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
#End Region

Public Class xFEC500510
    ''' <summary>
    ''' Pending editable invoices, replaced by LoadAndRefreshDocumentsTable before each document
    ''' help lookup and after each save; Aceptar checks a typed number against whatever snapshot was
    ''' last loaded.
    ''' </summary>
    Private dtOperationTable As DataTable
    ''' <summary>
    ''' Payment-form catalog, loaded once in InitData and shared by the combo box binding and the F4
    ''' help.
    ''' </summary>
    Private dtFormaPago As DataTable
    ''' <summary>
    ''' Payment-method catalog, loaded once in InitData and shared by the combo box binding and the
    ''' F4 help.
    ''' </summary>
    Private dtMetodoPago As DataTable

#Region "Declarations"
    ''' <summary>
    ''' ProgramName and SectionName are the keys VerifyInterfaseConnection passes to look up the
    ''' connection settings.
    ''' </summary>
    Public Const ProgramName As String = "WelvoNia"
    Public Const SectionName As String = "ProcessFacturas"
    Private GenericSQLConn As CLS_DatabaseConnectionInfo
    ''' <summary>
    ''' Empty means not yet resolved or failed; VerifyInterfaseConnection only resolves it while
    ''' empty, and InitData disables document selection if it is still empty.
    ''' </summary>
    Private GenericSQLConnectionString As String = ""
    Private m_InterfaseDAO As CLS_GenericSQLInterfaseDAO
    ''' <summary>
    ''' The invoice being edited: Nothing until Aceptar loads one, set back to Nothing if the fetch
    ''' returns Nothing, and read by the print handler when saving.
    ''' </summary>
    Private m_GenericOperationInfo As CLS_InterfaseGenericOperationInfo = Nothing
    ''' <summary>
    ''' Re-entry flag for the help lookups; the double-click handlers act only while it is True.
    ''' </summary>
    Private bEnableEvents As Boolean = True
#End Region

#Region "Methods"
    Private Sub xFEC500510_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' Enter moves focus to the next control in tab order, as Tab would.
        If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Enter) Then
            Me.ProcessTabKey(True)
        End If
    End Sub

    ''' <summary>
    ''' InitData runs first because the captions and focus below need nothing from it, while
    ''' everything else on the form does; if InitData stops early the status bar is still filled.
    ''' </summary>
    Private Sub xFEC800010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Cursor = Cursors.WaitCursor
            InitData()
            SetControlsTextProperties()
            FormBarStaticItem.Caption = Me.Name
            VersionBarStaticItem.Caption = Application.ProductVersion
            UsuarioBarStaticItem.Caption = ""
            MensajeBarStaticItem.Caption = ""
            txtDocumento.Focus()
        Catch ex As Exception
            MessageBox.Show("xFEC800010_Activated: " & ex.Message)
        Finally
            Cursor = Cursors.Default
            ' Focus is requested again in Finally so the document box gets it even when loading
            ' fails.
            txtDocumento.Focus()
        End Try
    End Sub

    Private Sub txtDocumento_DoubleClick(sender As Object, e As EventArgs) Handles txtDocumento.DoubleClick
        ' The flag stays False for the length of the lookup, so a double-click arriving while it
        ' runs is ignored.
        If Me.bEnableEvents = True Then
            Me.bEnableEvents = False
            AyudaDocumentos()
            Me.bEnableEvents = True
        End If
    End Sub

    Private Sub txtDocumento_GotFocus(sender As Object, e As EventArgs) Handles txtDocumento.GotFocus
        MensajeBarStaticItem.Caption = "<F4> Ayuda Facturas Pendientes"
    End Sub

    Private Sub txtDocumento_LostFocus(sender As Object, e As EventArgs) Handles txtDocumento.LostFocus
        MensajeBarStaticItem.Caption = ""
    End Sub

    Private Sub txtDocumento_KeyDown(sender As Object, e As KeyEventArgs) Handles txtDocumento.KeyDown
        ' F4 opens the help without checking the flag, but it clears the flag for the lookup's
        ' duration so the double-click handlers stay inactive.
        If e.KeyCode = Keys.F4 Then
            Me.bEnableEvents = False
            AyudaDocumentos()
            Me.bEnableEvents = True
        End If
    End Sub

    Private Sub FormaPagoTextEdit_DoubleClick(sender As Object, e As EventArgs) Handles FormaPagoComboBox.DoubleClick
        If Me.bEnableEvents = True Then
            Me.bEnableEvents = False
            AyudaFormasPago()
            Me.bEnableEvents = True
        End If
    End Sub

    Private Sub FormaPagoTextEdit_GotFocus(sender As Object, e As EventArgs) Handles FormaPagoComboBox.GotFocus
        MensajeBarStaticItem.Caption = "<F4> Ayuda Catálogo Formas de Pago"
    End Sub

    Private Sub FormaPagoTextEdit_LostFocus(sender As Object, e As EventArgs) Handles FormaPagoComboBox.LostFocus
        MensajeBarStaticItem.Caption = ""
    End Sub

    Private Sub FormaPagoTextEdit_KeyDown(sender As Object, e As KeyEventArgs) Handles FormaPagoComboBox.KeyDown
        If e.KeyCode = Keys.F4 Then
            Me.bEnableEvents = False
            AyudaFormasPago()
            Me.bEnableEvents = True
        End If
    End Sub

    Private Sub MetodoPagoTextEdit_DoubleClick(sender As Object, e As EventArgs) Handles MetodoPagoComboBox.DoubleClick
        If Me.bEnableEvents = True Then
            Me.bEnableEvents = False
            AyudaMetodoPago()
            Me.bEnableEvents = True
        End If
    End Sub

    Private Sub MetodoPagoTextEdit_GotFocus(sender As Object, e As EventArgs) Handles MetodoPagoComboBox.GotFocus
        MensajeBarStaticItem.Caption = "<F4> Ayuda Catálogo Metodos de Pago"
    End Sub

    Private Sub MetodoPagoTextEdit_LostFocus(sender As Object, e As EventArgs) Handles MetodoPagoComboBox.LostFocus
        MensajeBarStaticItem.Caption = ""
    End Sub

    Private Sub MetodoPagoTextEdit_KeyDown(sender As Object, e As KeyEventArgs) Handles MetodoPagoComboBox.KeyDown
        If e.KeyCode = Keys.F4 Then
            Me.bEnableEvents = False
            AyudaMetodoPago()
            Me.bEnableEvents = True
        End If
    End Sub

    Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
        ' This handler builds its own DAO from the resolved connection string rather than using
        ' m_InterfaseDAO.
        Dim dal As CLS_GenericSQLInterfaseDAO = New CLS_GenericSQLInterfaseDAO(Me.GenericSQLConnectionString)

        Try
            If Me.txtDocumento.Text.Trim() <> String.Empty Then
                ' Single quotes are doubled so DataTable.Select reads the number as one literal;
                ' for example A'1 becomes the filter NoDeControl='A''1'.
                Dim selectionFilter As String = String.Format("NoDeControl='{0}'", Me.txtDocumento.Text.Trim().Replace("'", "''"))
                Dim aDataRowArray As DataRow() = dtOperationTable.Select(selectionFilter)
                ' Select returns an empty array when nothing matches; if several rows share the
                ' number, only the first is used.
                If aDataRowArray IsNot Nothing AndAlso aDataRowArray.Length > 0 Then
                    Dim DR As DataRow
                    DR = aDataRowArray(0)

                    m_GenericOperationInfo = New CLS_InterfaseGenericOperationInfo

                    ' Only the key columns are copied into a fresh object, with DBNull turned into
                    ' an empty string; GetEditableGenericSQLOperation receives these keys and
                    ' returns the full operation.
                    m_GenericOperationInfo.Id = IIf(IsDBNull(DR("Id")) = False, DR("Id"), "")
                    m_GenericOperationInfo.NumeroControl = IIf(IsDBNull(DR("NoDeControl")) = False, DR("NoDeControl"), "")
                    m_GenericOperationInfo.NumeroOrden = IIf(IsDBNull(DR("NoDeOrden")) = False, DR("NoDeOrden"), "")
                    m_GenericOperationInfo.NumeroRemision = IIf(IsDBNull(DR("NoDeRemision")) = False, DR("NoDeRemision"), "")
                    m_GenericOperationInfo.Serie.Serie = IIf(IsDBNull(DR("Serie")) = False, DR("Serie"), "")
                    m_GenericOperationInfo.FechaFactura = IIf(IsDBNull(DR("Fecha")) = False, DR("Fecha"), "")

                    ' When the DAO returns Nothing, the form stays on the selection tab with no
                    ' message, and the print handler later finds nothing to save.
                    m_GenericOperationInfo = dal.GetEditableGenericSQLOperation(m_GenericOperationInfo)

                    If m_GenericOperationInfo Is Nothing = False Then
                        ' Bindings are cleared so that the Text values assigned below are not
                        ' driven by any earlier binding.
                        ClearControlsDatabinding()

                        ' Receiver and observation fields are display only;
                        ' SetControlsTextProperties made them read-only and unfocusable, and they
                        ' are never written back.
                        RfcTextEdit.Text = m_GenericOperationInfo.Receptor.Rfc
                        RazonSocialTextEdit.Text = m_GenericOperationInfo.Receptor.RazonSocial
                        CalleTextEdit.Text = m_GenericOperationInfo.Receptor.DomicilioFical.Calle
                        NoExteriorTextEdit.Text = m_GenericOperationInfo.Receptor.DomicilioFical.noExterior
                        NoInteriorTextEdit.Text = m_GenericOperationInfo.Receptor.DomicilioFical.noInterior
                        ReferenciaTextEdit.Text = m_GenericOperationInfo.Receptor.DomicilioFical.Referencia
                        ColoniaTextEdit.Text = m_GenericOperationInfo.Receptor.DomicilioFical.Colonia
                        LocalidadTextEdit.Text = m_GenericOperationInfo.Receptor.DomicilioFical.Localidad
                        MunicipioTextEdit.Text = m_GenericOperationInfo.Receptor.DomicilioFical.Municipio
                        EstadoTextEdit.Text = m_GenericOperationInfo.Receptor.DomicilioFical.Estado
                        PaisTextEdit.Text = m_GenericOperationInfo.Receptor.DomicilioFical.Pais
                        CodigoPostalTextEdit.Text = m_GenericOperationInfo.Receptor.DomicilioFical.CodigoPostal
                        HabitacionTextEdit.Text = m_GenericOperationInfo.Observaciones1
                        EntradaTextEdit.Text = m_GenericOperationInfo.Observaciones2
                        SalidaTextEdit.Text = m_GenericOperationInfo.Observaciones3
                        HuespedTextEdit.Text = m_GenericOperationInfo.Observaciones4
                        SerieTextEdit.Text = m_GenericOperationInfo.FolioSerie

                        ' These five payment fields are the only editable values, and the print
                        ' handler copies the same five back into the operation.
                        CondicionesPagoTextEdit.Text = m_GenericOperationInfo.CondicionesPago
                        CuentaPagoTextEdit.Text = m_GenericOperationInfo.NumCtaPago
                        EmailTextEdit.Text = m_GenericOperationInfo.Receptor.Email
                        FormaPagoComboBox.Text = m_GenericOperationInfo.FormaPago
                        MetodoPagoComboBox.Text = m_GenericOperationInfo.MetodoPago

                        ' Enables saving and the details tab, then switches to it; the tab change
                        ' handler also enables the print button.
                        BarLargeButtonItemPrint.Enabled = True
                        XtraTabPageDetails.PageEnabled = True
                        XtraTabControl1.SelectedTabPage = XtraTabPageDetails

                        ' Focus goes to the first editable payment field.
                        FormaPagoComboBox.Focus()
                    End If
                Else
                    MessageBox.Show("No. de Documento seleccionado NO existe.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                End If
            Else
                ' An empty or blank document number never reaches the table lookup.
                MessageBox.Show("Seleccione Documento para Editar", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                txtDocumento.Focus()
            End If
        Catch ex As Exception
            MessageBox.Show("btnAceptar_Click: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the edited payment data; validation must pass and a document must have been loaded by
    ''' Aceptar.
    ''' </summary>
    Private Sub BarLargeButtonItemPrint_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarLargeButtonItemPrint.ItemClick
        Dim dal As CLS_GenericSQLInterfaseDAO = New CLS_GenericSQLInterfaseDAO(Me.GenericSQLConnectionString)
        Dim affectedRecords As Integer

        Try
            ' ValidationMandatoryFields shows its own message and moves focus to the first missing
            ' field when it returns False.
            If ValidationMandatoryFields() = True Then
                If m_GenericOperationInfo Is Nothing = False Then
                    ' Only the five editable fields are copied from the controls; all other
                    ' operation data is what the DAO returned in Aceptar.
                    m_GenericOperationInfo.FormaPago = FormaPagoComboBox.Text
                    m_GenericOperationInfo.CondicionesPago = CondicionesPagoTextEdit.Text
                    m_GenericOperationInfo.MetodoPago = MetodoPagoComboBox.Text
                    m_GenericOperationInfo.NumCtaPago = CuentaPagoTextEdit.Text
                    m_GenericOperationInfo.Receptor.Email = EmailTextEdit.Text

                    affectedRecords = dal.UpdateEditableInvoiceToProcess(m_GenericOperationInfo)
                    ' The table is reloaded so the next number check and the help list use the
                    ' data as it is after this update.
                    LoadAndRefreshDocumentsTable()

                    ' Resets the form to the selection state, ready for the next document.
                    BarLargeButtonItemPrint.Enabled = False
                    XtraTabPageDetails.PageEnabled = False
                    XtraTabControl1.SelectedTabPage = XtraTabPageSelect
                    txtDocumento.Text = String.Empty
                    txtDocumento.Focus()

                End If
            End If
        Catch ex As Exception
            MessageBox.Show("BarLargeButtonItemPrint_ItemClick: " & ex.Message)
        End Try
    End Sub

    Private Sub XtraTabControl1_SelectedPageChanged(sender As Object, e As DevExpress.XtraTab.TabPageChangedEventArgs) Handles XtraTabControl1.SelectedPageChanged
        ' Print is enabled on any page except the selection page; changing SelectedTabPage in code
        ' raises this handler too.
        If e.Page Is XtraTabPageSelect Then
            BarLargeButtonItemPrint.Enabled = False
        Else
            BarLargeButtonItemPrint.Enabled = True
        End If
    End Sub

    Private Sub InitData()
        Try
            ' Must run before the DAO is built, because the DAO takes the connection string it
            ' resolves. It shows its own errors and does not rethrow. After a failed check the
            ' string is empty, and InitData stops with the selection controls disabled.
            VerifyInterfaseConnection()
            If String.IsNullOrEmpty(Me.GenericSQLConnectionString) = True Then
                btnAceptar.Enabled = False
                txtDocumento.Enabled = False
                Exit Sub
            End If

            ' This DAO is used only to load the documents table; Aceptar and print build their own
            ' from the same connection string.
            Me.m_InterfaseDAO = New CLS_GenericSQLInterfaseDAO(Me.GenericSQLConnectionString)
            LoadAndRefreshDocumentsTable()

            ' The catalogs come from CLS_CatalogosBAL, which is created without the connection
            ' string resolved above.
            Dim catalogosBAL As CLS_CatalogosBAL = New CLS_CatalogosBAL

            dtFormaPago = catalogosBAL.GetFormasPagoTable

            dtMetodoPago = catalogosBAL.GetMetodosPagoTable

            Me.FormaPagoComboBox.DataSource = dtFormaPago
            ' Both combo boxes show the Descripcion column, which is also the text saved into the
            ' operation and matched against "efectivo".
            Me.FormaPagoComboBox.DisplayMember = "Descripcion"

            Me.MetodoPagoComboBox.DataSource = dtMetodoPago
            Me.MetodoPagoComboBox.DisplayMember = "Descripcion"

            ' Synced with the selected method after binding. Setting the method DataSource selects
            ' its first row, and later loads may not change the index.
            MetodoPagoComboBox_SelectedIndexChanged(MetodoPagoComboBox, EventArgs.Empty)
            ' The account field starts empty whichever method the sync selected.
            CuentaPagoTextEdit.Text = ""
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub LoadAndRefreshDocumentsTable()
        ' The whole table is replaced, so rows taken from an earlier snapshot are not part of the
        ' new one.
        Me.dtOperationTable = m_InterfaseDAO.GetEditableInvoicesToProcess
    End Sub

    Private Sub AyudaDocumentos()
        LoadAndRefreshDocumentsTable()
        ' The help receives the table, a title and column names each followed by a caption; a
        ' result of Nothing means no row was chosen and the box is left unchanged.
        Dim aDataRow As DataRow = LORVAVEX.PROCNASA.Funciones.ayudaF4x_(Me.dtOperationTable, "", "Documentos", "NoDeControl", "No. Control", "Observaciones1", "Habitación", "ReceptorRFC", "RFC", "ReceptorRazonSocial", "Razon Social")
        If aDataRow IsNot Nothing Then
            ' Only the number is filled in; the user still presses Aceptar to load the document.
            txtDocumento.Text = aDataRow("NoDeControl").ToString()
            txtDocumento.Properties.Tag = aDataRow("ID")
        End If
    End Sub

    Private Sub AyudaFormasPago()
        ' Unused column and caption slots are passed as empty strings; a chosen row's description
        ' becomes the combo box text.
        Dim aDataRow As DataRow = LORVAVEX.PROCNASA.Funciones.ayudaF4x_(Me.dtFormaPago, "", "Formas de Pago", "Descripcion", "Descripcion", "", "", "", "", "", "")
        If aDataRow IsNot Nothing Then
            FormaPagoComboBox.Text = aDataRow("Descripcion").ToString()
        End If
    End Sub

    Private Sub AyudaMetodoPago()
        ' Same help as for payment forms, over the payment-method catalog.
        Dim aDataRow As DataRow = LORVAVEX.PROCNASA.Funciones.ayudaF4x_(Me.dtMetodoPago, "", "Metodos de Pago", "Descripcion", "Descripcion", "", "", "", "", "", "")
        If aDataRow IsNot Nothing Then
            MetodoPagoComboBox.Text = aDataRow("Descripcion").ToString()
        End If
    End Sub

    Private Sub VerifyInterfaseConnection()
        Try
            ' The connection is resolved only once; when the string is already set, nothing is
            ' looked up or tested again.
            If String.IsNullOrEmpty(GenericSQLConnectionString) = True Then
                Dim CLSDatabaseConnection As CLS_DatabaseConnection
                CLSDatabaseConnection = New CLS_DatabaseConnection
                Me.GenericSQLConn = CLSDatabaseConnection.GetEntityObject(ProgramName, SectionName)
                Me.GenericSQLConnectionString = CLSDatabaseConnection.GetConnectionString(Me.GenericSQLConn)
                ' Tests the resolved connection; an exception from the lookup or the test clears
                ' the string, which InitData treats as failure.
                SqlHelper.VerifyDatabaseConnection(Me.GenericSQLConnectionString)
            End If
        Catch ex As Exception
            Me.GenericSQLConnectionString = ""
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Removes bindings from every field that Aceptar fills, so that assigning Text directly takes
    ''' effect.
    ''' </summary>
    Private Sub ClearControlsDatabinding()
        RfcTextEdit.DataBindings.Clear()
        RazonSocialTextEdit.DataBindings.Clear()
        CalleTextEdit.DataBindings.Clear()
        NoExteriorTextEdit.DataBindings.Clear()
        NoInteriorTextEdit.DataBindings.Clear()
        ReferenciaTextEdit.DataBindings.Clear()
        ColoniaTextEdit.DataBindings.Clear()
        LocalidadTextEdit.DataBindings.Clear()
        MunicipioTextEdit.DataBindings.Clear()
        EstadoTextEdit.DataBindings.Clear()
        PaisTextEdit.DataBindings.Clear()
        CodigoPostalTextEdit.DataBindings.Clear()
        HabitacionTextEdit.DataBindings.Clear()
        EntradaTextEdit.DataBindings.Clear()
        SalidaTextEdit.DataBindings.Clear()
        HuespedTextEdit.DataBindings.Clear()
        SerieTextEdit.DataBindings.Clear()

        FormaPagoComboBox.DataBindings.Clear()
        CondicionesPagoTextEdit.DataBindings.Clear()
        MetodoPagoComboBox.DataBindings.Clear()
        CuentaPagoTextEdit.DataBindings.Clear()
        EmailTextEdit.DataBindings.Clear()
    End Sub

    ''' <summary>
    ''' Receiver and observation fields cannot be focused or edited, leaving the five payment fields
    ''' and the document box as the only inputs.
    ''' </summary>
    Private Sub SetControlsTextProperties()
        RfcTextEdit.Properties.AllowFocused = False
        RazonSocialTextEdit.Properties.AllowFocused = False
        CalleTextEdit.Properties.AllowFocused = False
        NoExteriorTextEdit.Properties.AllowFocused = False
        NoInteriorTextEdit.Properties.AllowFocused = False
        ReferenciaTextEdit.Properties.AllowFocused = False
        ColoniaTextEdit.Properties.AllowFocused = False
        LocalidadTextEdit.Properties.AllowFocused = False
        MunicipioTextEdit.Properties.AllowFocused = False
        EstadoTextEdit.Properties.AllowFocused = False
        PaisTextEdit.Properties.AllowFocused = False
        CodigoPostalTextEdit.Properties.AllowFocused = False
        HabitacionTextEdit.Properties.AllowFocused = False
        EntradaTextEdit.Properties.AllowFocused = False
        SalidaTextEdit.Properties.AllowFocused = False
        HuespedTextEdit.Properties.AllowFocused = False
        SerieTextEdit.Properties.AllowFocused = False

        RfcTextEdit.Properties.ReadOnly = True
        RazonSocialTextEdit.Properties.ReadOnly = True
        CalleTextEdit.Properties.ReadOnly = True
        NoExteriorTextEdit.Properties.ReadOnly = True
        NoInteriorTextEdit.Properties.ReadOnly = True
        ReferenciaTextEdit.Properties.ReadOnly = True
        ColoniaTextEdit.Properties.ReadOnly = True
        LocalidadTextEdit.Properties.ReadOnly = True
        MunicipioTextEdit.Properties.ReadOnly = True
        EstadoTextEdit.Properties.ReadOnly = True
        PaisTextEdit.Properties.ReadOnly = True
        CodigoPostalTextEdit.Properties.ReadOnly = True
        HabitacionTextEdit.Properties.ReadOnly = True
        EntradaTextEdit.Properties.ReadOnly = True
        SalidaTextEdit.Properties.ReadOnly = True
        HuespedTextEdit.Properties.ReadOnly = True
        SerieTextEdit.Properties.ReadOnly = True
    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        ' Closes without saving; edits not yet saved with the print button are lost.
        Me.Close()
    End Sub

    Private Sub CuentaPagoTextEdit_EditValueChanged(sender As Object, e As EventArgs) Handles CuentaPagoTextEdit.EditValueChanged
    End Sub

    Private Sub CuentaPagoTextEdit_KeyPress(sender As Object, e As KeyPressEventArgs) Handles CuentaPagoTextEdit.KeyPress
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure, which shows a message, focuses
    ''' that field and returns False. The account is required unless the method text, trimmed and
    ''' lower-cased, is "efectivo": " Efectivo " with an empty account passes, "Transferencia" with
    ''' an empty account fails. Because an empty method is not "efectivo", an empty method with an
    ''' empty account reports the missing account first. And evaluates both sides, which is harmless
    ''' here.
    ''' </summary>
    Private Function ValidationMandatoryFields() As Boolean
        If CuentaPagoTextEdit.Text = String.Empty And MetodoPagoComboBox.Text.ToLower.Trim() <> "efectivo" Then
            MessageBox.Show("Especifique valor de [No. Cuenta de Pago]", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
            CuentaPagoTextEdit.Focus()
            Return False
        ElseIf MetodoPagoComboBox.Text = String.Empty Then
            MessageBox.Show("Especifique valor de [Metodo de Pago]", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
            MetodoPagoComboBox.Focus()
            Return False
        ElseIf FormaPagoComboBox.Text = String.Empty Then
            MessageBox.Show("Especifique valor de [Forma de Pago]", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
            FormaPagoComboBox.Focus()
            Return False
        ElseIf CondicionesPagoTextEdit.Text = String.Empty Then
            MessageBox.Show("Especifique valor de [Condiciones de Pago]", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
            CondicionesPagoTextEdit.Focus()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Cash turns off and clears the account field; any other method turns it back on but does not
    ''' restore a cleared value. InitData also calls this directly after binding.
    ''' </summary>
    Private Sub MetodoPagoComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles MetodoPagoComboBox.SelectedIndexChanged
        If MetodoPagoComboBox.Text.ToLower.Trim() = "efectivo" Then
            CuentaPagoTextEdit.Enabled = False
            CuentaPagoTextEdit.Text = ""
        Else
            CuentaPagoTextEdit.Enabled = True
        End If
    End Sub

    Private Sub MetodoPagoComboBox_TextChanged(sender As Object, e As EventArgs) Handles MetodoPagoComboBox.TextChanged

    End Sub


#End Region


End Class
