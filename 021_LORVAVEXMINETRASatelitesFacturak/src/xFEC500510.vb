' Lets a user pick one pending, editable invoice from an interface database and change only its
' payment data. On load the form resolves the connection, builds a DAO, and caches the
' pending-document table and the two payment catalogs. btnAceptar_Click then finds the typed
' control number in that cached table, fetches the full operation through the DAO, and fills the
' read-only fields and the editable ones. BarLargeButtonItemPrint_ItemClick validates the editable
' fields, copies them onto the same m_GenericOperationInfo object, writes it back and resets the
' form. A document must therefore be loaded with Aceptar before the update does anything, and the
' cached tables are shared by the lookup dialogs, the Aceptar search and the combo boxes.
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.Funciones
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Public Class xFEC500510

    ''' <summary>
    ''' Pending documents as returned by GetEditableInvoicesToProcess. The table is replaced, not
    ''' merged, each time LoadAndRefreshDocumentsTable runs, and it stays Nothing if InitData stops
    ''' for lack of a connection.
    ''' </summary>
    Dim dtOperationTable As DataTable
    ''' <summary>
    ''' Payment catalogs bound to the two combo boxes and reused by their F4 lookups; both are shown
    ''' and searched by their "Descripcion" column.
    ''' </summary>
    Dim dtFormaPago As DataTable
    Dim dtMetodoPago As DataTable

    ''' <summary>
    ''' These two keys are passed to GetEntityObject in VerifyInterfaseConnection and select which
    ''' stored connection settings the form uses.
    ''' </summary>
    Public Const ProgramName As String = "WelvoNia"
    Public Const SectionName As String = "ProcessFacturas"

    ''' <summary>
    ''' Objeto que contendra los datos de la conexion 
    ''' </summary>
    ''' <remarks></remarks>
    Private GenericSQLConn As CLS_DatabaseConnectionInfo

    ''' <summary>
    ''' Propiedad para almacenar la conexion SQL a la base de datos de interfaces
    ''' </summary>
    ''' <remarks></remarks>
    Private GenericSQLConnectionString As String = ""

    ''' <summary>
    ''' Created once in InitData and used to reload the pending-document table; the two button
    ''' handlers each build their own DAO on the same connection string instead.
    ''' </summary>
    Private m_InterfaseDAO As CLS_GenericSQLInterfaseDAO

    ''' <summary>
    ''' The document currently loaded for editing. btnAceptar_Click sets it, and it becomes Nothing
    ''' when the DAO finds no editable operation. The print handler reads it and skips the update
    ''' while it is Nothing.
    ''' </summary>
    Private m_GenericOperationInfo As CLS_InterfaseGenericOperationInfo = Nothing

    ''' <summary>
    ''' Cleared while a lookup dialog is open, so a double-click arriving meanwhile does not open a
    ''' second dialog. The F4 handlers do not test it; they only set and restore it.
    ''' </summary>
    Private bEnableEvents As Boolean = True

    ''' <summary>
    ''' Enter pressed on the form moves focus to the next control in tab order, as Tab would.
    ''' </summary>
    Private Sub xFEC500510_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        If e.KeyChar = Microsoft.VisualBasic.ChrW(System.Windows.Forms.Keys.Enter) Then
            Me.ProcessTabKey(True)
        End If
    End Sub

#Region " Metodos Eventos Form "
    ''' <summary>
    ''' InitData runs before the status-bar captions are set. If it throws, the message is shown,
    ''' and the Finally block still restores the cursor and moves focus to the document box.
    ''' </summary>
    Private Sub xFEC800010_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            Cursor = Cursors.WaitCursor

            Call InitData()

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
            txtDocumento.Focus()
        End Try
    End Sub

#End Region

#Region " Metodos Eventos del Text Box Documento "
    Private Sub txtDocumento_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDocumento.DoubleClick
        If bEnableEvents Then
            bEnableEvents = False
            Call AyudaDocumentos()
            bEnableEvents = True
        End If
    End Sub

    Private Sub txtDocumento_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDocumento.GotFocus
        MensajeBarStaticItem.Caption = "<F4> Ayuda Facturas Pendientes"
    End Sub

    Private Sub txtDocumento_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDocumento.LostFocus
        MensajeBarStaticItem.Caption = ""
    End Sub
    Private Sub txtDocumento_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDocumento.KeyDown
        If e.KeyCode = Keys.F4 Then
            bEnableEvents = False
            Call AyudaDocumentos()
            bEnableEvents = True
        End If
    End Sub
#End Region

#Region " Metodos Eventos del Text Box Forma de Pago "

    Private Sub FormaPagoTextEdit_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles FormaPagoComboBox.DoubleClick
        If bEnableEvents Then
            bEnableEvents = False
            Call AyudaFormasPago()
            bEnableEvents = True
        End If
    End Sub

    Private Sub FormaPagoTextEdit_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles FormaPagoComboBox.GotFocus
        MensajeBarStaticItem.Caption = "<F4> Ayuda Catálogo Formas de Pago"
    End Sub

    Private Sub FormaPagoTextEdit_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles FormaPagoComboBox.LostFocus
        MensajeBarStaticItem.Caption = ""
    End Sub

    Private Sub FormaPagoTextEdit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FormaPagoComboBox.KeyDown
        If e.KeyCode = Keys.F4 Then
            bEnableEvents = False
            Call AyudaFormasPago()
            bEnableEvents = True
        End If
    End Sub
#End Region

#Region " Metodos Eventos del Text Box Metodo de Pago "
    Private Sub MetodoPagoTextEdit_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MetodoPagoComboBox.DoubleClick
        If bEnableEvents Then
            bEnableEvents = False
            AyudaMetodoPago()
            bEnableEvents = True
        End If
    End Sub

    Private Sub MetodoPagoTextEdit_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MetodoPagoComboBox.GotFocus
        MensajeBarStaticItem.Caption = "<F4> Ayuda Catálogo Metodos de Pago"
    End Sub

    Private Sub MetodoPagoTextEdit_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MetodoPagoComboBox.LostFocus
        MensajeBarStaticItem.Caption = ""
    End Sub
    Private Sub MetodoPagoTextEdit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MetodoPagoComboBox.KeyDown
        If e.KeyCode = Keys.F4 Then
            bEnableEvents = False
            AyudaMetodoPago()
            bEnableEvents = True
        End If
    End Sub
#End Region

    Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click

        Dim GenericSQLDB As New CLS_GenericSQLInterfaseDAO(GenericSQLConnectionString)

        Try

            ' An empty or blank entry asks the user to choose a document instead of searching.
            If txtDocumento.Text.Trim() <> String.Empty Then

                ' The entry is trimmed and each single quote is doubled for DataTable filter
                ' syntax; for example "  O'B-12 " becomes NoDeControl='O''B-12'.
                Dim strSelect = String.Format("NoDeControl='{0}'", txtDocumento.Text.Trim().Replace("'", "''"))

                Dim foundRows() As DataRow

                foundRows = dtOperationTable.Select(strSelect)

                ' If several rows share the control number, only the first is used. An unknown
                ' number leads to the "does not exist" message below.
                If ((Not (foundRows) Is Nothing) AndAlso foundRows.Length > 0) Then

                    Dim row As DataRow = foundRows(0)

                    m_GenericOperationInfo = New CLS_InterfaseGenericOperationInfo

                    ' The key fields are copied from the cached row as lookup criteria for the
                    ' DAO. IIf evaluates both arguments, and any DBNull column becomes an empty
                    ' string.
                    m_GenericOperationInfo.Id = IIf(Not (IsDBNull(row("Id")) = True), row("Id"), "")
                    m_GenericOperationInfo.NumeroControl = IIf(Not (IsDBNull(row("NoDeControl")) = True), row("NoDeControl"), "")
                    m_GenericOperationInfo.NumeroOrden = IIf(Not (IsDBNull(row("NoDeOrden")) = True), row("NoDeOrden"), "")
                    m_GenericOperationInfo.NumeroRemision = IIf(Not (IsDBNull(row("NoDeRemision")) = True), row("NoDeRemision"), "")
                    m_GenericOperationInfo.Serie.Serie = IIf(Not (IsDBNull(row("Serie")) = True), row("Serie"), "")
                    m_GenericOperationInfo.FechaFactura = IIf(Not (IsDBNull(row("Fecha")) = True), row("Fecha"), "")

                    ' The DAO returns the complete operation, including receptor and address, and
                    ' it replaces the criteria object. A Nothing result leaves the form unchanged
                    ' and shows no message.
                    m_GenericOperationInfo = GenericSQLDB.GetEditableGenericSQLOperation(m_GenericOperationInfo)

                    ' Every display field below is overwritten on each load, so values from a
                    ' previously loaded document do not remain on screen.
                    If Not (m_GenericOperationInfo Is Nothing) Then

                        'Quitamos las referencias del DataBinding del DataSet a los Text Edit
                        ClearControlsDatabinding()

                        'Asignamos los datos al formulario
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

                        'Datos editables del documento
                        CondicionesPagoTextEdit.Text = m_GenericOperationInfo.CondicionesPago
                        ' The account number is set before the payment method is applied. The
                        ' explicit handler call a few lines down then empties it again when the
                        ' loaded method is cash.
                        CuentaPagoTextEdit.Text = m_GenericOperationInfo.NumCtaPago
                        EmailTextEdit.Text = m_GenericOperationInfo.Receptor.Email

                        FormaPagoComboBox.Text = m_GenericOperationInfo.FormaPago
                        MetodoPagoComboBox.Text = m_GenericOperationInfo.MetodoPago
                        ' Setting Text may leave the selected index unchanged, and then the event
                        ' does not fire. Calling the handler directly makes the account box match
                        ' the loaded method; for example, method "Efectivo" with account "1234"
                        ' ends with the box disabled and empty.
                        MetodoPagoComboBox_SelectedIndexChanged(MetodoPagoComboBox, EventArgs.Empty)

                        'Habilita las opciones para actualizar datos del documento
                        BarLargeButtonItemPrint.Enabled = True

                        'Habilitamos el TabPage de Detalles
                        Me.XtraTabPageDetails.PageEnabled = True
                        ' Selecting the details tab raises SelectedPageChanged, which also enables
                        ' the print button.
                        Me.XtraTabControl1.SelectedTabPage = Me.XtraTabPageDetails

                        'Enfoca al control de Forma de Pago
                        Me.FormaPagoComboBox.Focus()

                    End If

                Else

                    MessageBox.Show("No. de Documento seleccionado NO existe.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

                End If


            Else

                MessageBox.Show("Seleccione Documento para Editar", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

                txtDocumento.Focus()

            End If

        Catch ex As Exception
            ' Errors from the filter, the DAO or the field assignments are only reported. The form
            ' keeps what it already showed, which is partly filled if the error came midway
            ' through the assignments.
            MessageBox.Show("btnAceptar_Click: " & ex.Message)
        End Try

    End Sub

    Private Sub BarLargeButtonItemPrint_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarLargeButtonItemPrint.ItemClick
        'Imprime/actualiza documento
        Dim GenericSQLDB As New CLS_GenericSQLInterfaseDAO(GenericSQLConnectionString)

        Try
            ' Validation shows its own message and focuses the first failing field, so a False
            ' result simply ends the handler.
            If ValidationMandatoryFields() Then

                ' Nothing here means no document was loaded through Aceptar, for instance when the
                ' details tab was opened by hand; then nothing is written and the form is not
                ' reset. Only the five editable values below are copied back, and the read-only
                ' fields on screen are never read into the object.
                If Not (m_GenericOperationInfo Is Nothing) Then

                    'Asignamos los datos del formulario al documento
                    m_GenericOperationInfo.FormaPago = FormaPagoComboBox.Text
                    m_GenericOperationInfo.CondicionesPago = CondicionesPagoTextEdit.Text
                    m_GenericOperationInfo.MetodoPago = MetodoPagoComboBox.Text
                    m_GenericOperationInfo.NumCtaPago = CuentaPagoTextEdit.Text
                    m_GenericOperationInfo.Receptor.Email = EmailTextEdit.Text

                    'Actualizamos los datos de Editables 
                    GenericSQLDB.UpdateEditableInvoiceToProcess(m_GenericOperationInfo)

                    'Actualizamos el datatable de documentos para los controles
                    LoadAndRefreshDocumentsTable()

                    'Desabilita las opciones para actualizar datos del documento
                    Me.BarLargeButtonItemPrint.Enabled = False

                    'Deshabilitamos el TabPage de Detalles
                    Me.XtraTabPageDetails.PageEnabled = False
                    ' Returning to the selection tab raises SelectedPageChanged, which disables
                    ' the print button as well.
                    Me.XtraTabControl1.SelectedTabPage = Me.XtraTabPageSelect

                    'Coloca el control del No. de Documento en blanco
                    Me.txtDocumento.Text = String.Empty

                    txtDocumento.Focus()
                End If

            End If

        Catch ex As Exception
            ' If the update throws, the following reset steps are skipped. The form stays on the
            ' details tab with the entered values, so the user can retry.
            MessageBox.Show("BarLargeButtonItemPrint_ItemClick: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The print button is usable only away from the selection tab. Any switch to the details tab
    ''' turns it on, whether or not a document was loaded, so the print handler checks
    ''' m_GenericOperationInfo.
    ''' </summary>
    Private Sub XtraTabControl1_SelectedPageChanged(sender As Object, e As DevExpress.XtraTab.TabPageChangedEventArgs) Handles XtraTabControl1.SelectedPageChanged
        If e.Page Is XtraTabPageSelect Then
            Me.BarLargeButtonItemPrint.Enabled = False
        Else
            Me.BarLargeButtonItemPrint.Enabled = True
        End If
    End Sub

#Region " Metodos Funciones/Subrutinas "
    ''' <summary>
    ''' The order is required: the connection string feeds the DAO, and the DAO fills the document
    ''' table. When no connection resolves, the document box and Aceptar are disabled, and the
    ''' routine exits before the DAO, the table and the catalogs are created, leaving the payment
    ''' combos empty.
    ''' </summary>
    Private Sub InitData()
        Try

            'Obtenemos las conexiones de SQL
            Call VerifyInterfaseConnection()
            If String.IsNullOrEmpty(GenericSQLConnectionString) Then
                btnAceptar.Enabled = False
                txtDocumento.Enabled = False
                Exit Sub
            End If

            'Creamos el objeto DAO de las interfases
            m_InterfaseDAO = New CLS_GenericSQLInterfaseDAO(GenericSQLConnectionString)

            'Método que se encarga de cargar y actualizar el datatable de datos documento
            Call LoadAndRefreshDocumentsTable()

            ' The payment catalogs are read through CLS_CatalogosBAL rather than through the
            ' interface DAO.
            Dim CatalogosLogic As New CLS_CatalogosBAL
            dtFormaPago = CatalogosLogic.GetFormasPagoTable
            dtMetodoPago = CatalogosLogic.GetMetodosPagoTable

            'Asignar el DataSource
            FormaPagoComboBox.DataSource = dtFormaPago
            ' With DisplayMember set to "Descripcion", the combo Text is the catalog description.
            ' That text is what gets saved into FormaPago and MetodoPago and compared with
            ' "efectivo".
            FormaPagoComboBox.DisplayMember = "Descripcion"

            MetodoPagoComboBox.DataSource = dtMetodoPago
            MetodoPagoComboBox.DisplayMember = "Descripcion"

            ' Setting MetodoPagoComboBox.DataSource above selects its first item, and a later
            ' load with that same method does not change the index. The account box is synced
            ' with the selected method here and emptied.
            MetodoPagoComboBox_SelectedIndexChanged(MetodoPagoComboBox, EventArgs.Empty)
            CuentaPagoTextEdit.Text = ""

        Catch ex As Exception
            ' Any error while loading is shown by its message only; steps already done stay in
            ' effect.
            MessageBox.Show(ex.Message())
        End Try
    End Sub
    ''' <summary>
    ''' Called at start-up, before every document lookup and after every update. The lookups and the
    ''' Aceptar search therefore see the database as of the last refresh.
    ''' </summary>
    Private Sub LoadAndRefreshDocumentsTable()

        dtOperationTable = m_InterfaseDAO.GetEditableInvoicesToProcess()

    End Sub

    ''' <summary>
    ''' Reloads the pending list before showing it, so the dialog reflects the database as it is
    ''' when the dialog opens.
    ''' </summary>
    Private Sub AyudaDocumentos()
        Dim row As DataRow

        'Obtenemos los documentos editables pendientes
        LoadAndRefreshDocumentsTable()

        ' ayudaF4x_ receives the table, a title, and pairs of column name and caption to display.
        ' A Nothing result leaves the document box as it was.
        row = ayudaF4x_(dtOperationTable, "", "Documentos", "NoDeControl", "No. Control", "Observaciones1", "Habitación", "ReceptorRFC", "RFC", "ReceptorRazonSocial", "Razon Social")
        If Not (row Is Nothing) Then
            txtDocumento.Text = row("NoDeControl").ToString
            ' The row's ID is kept in the Tag, but btnAceptar_Click searches again by the text.
            ' Editing the text after a selection therefore changes which document is loaded.
            txtDocumento.Properties.Tag = row("ID")
        End If
    End Sub

    Private Sub AyudaFormasPago()
        ' Same kind of lookup, showing only the description column. The chosen description is
        ' written to the combo Text, which selects the matching item.
        Dim aDataRow As DataRow = ayudaF4x_(dtFormaPago, "", "Formas de Pago", "Descripcion", "Descripcion", "", "", "", "", "", "")
        If aDataRow IsNot Nothing Then FormaPagoComboBox.Text = aDataRow("Descripcion").ToString()
    End Sub
    Private Sub AyudaMetodoPago()
        ' Choosing a method here changes the combo text. When that moves the selection,
        ' SelectedIndexChanged updates the account box.
        Dim aDataRow As DataRow = ayudaF4x_(dtMetodoPago, "", "Metodos de Pago", "Descripcion", "Descripcion", "", "", "", "", "", "")
        If aDataRow IsNot Nothing Then MetodoPagoComboBox.Text = aDataRow("Descripcion").ToString()
    End Sub

    ''' <summary>
    ''' Metodo para verificar las conexiones de SQL
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub VerifyInterfaseConnection()
        Try
            ' The connection is resolved only once; an empty string means not yet resolved. Errors
            ' are shown and not rethrown; the string is then emptied, and InitData stops.
            If String.IsNullOrEmpty(GenericSQLConnectionString) Then
                Dim ConnectionLogic As New CLS_DatabaseConnection
                GenericSQLConn = ConnectionLogic.GetEntityObject(ProgramName, SectionName)
                GenericSQLConnectionString = ConnectionLogic.GetConnectionString(GenericSQLConn)  'generates the connection string
                ' Verification runs only on first resolution. Once a string is kept, later calls
                ' return without checking the database again.
                SqlHelper.VerifyDatabaseConnection(GenericSQLConnectionString)
            End If
        Catch ex As Exception
            GenericSQLConnectionString = ""
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs before each document is shown. It strips every binding from the read-only fields and
    ''' the five editable fields, so afterwards their Text holds only what btnAceptar_Click assigns.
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

        '----------------------------------------------
        'Datos editables del documento
        FormaPagoComboBox.DataBindings.Clear()
        CondicionesPagoTextEdit.DataBindings.Clear()
        MetodoPagoComboBox.DataBindings.Clear()
        CuentaPagoTextEdit.DataBindings.Clear()
        EmailTextEdit.DataBindings.Clear()
        '----------------------------------------------
    End Sub

    ''' <summary>
    ''' Applied once at load. The receptor, address, observation and series fields become read-only
    ''' and cannot take focus, while the payment fields keep their default settings and stay
    ''' editable.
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

#End Region

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        Me.Close()
    End Sub

    Private Sub CuentaPagoTextEdit_EditValueChanged(sender As Object, e As EventArgs) Handles CuentaPagoTextEdit.EditValueChanged

    End Sub

    Private Sub CuentaPagoTextEdit_KeyPress(sender As Object, e As KeyPressEventArgs) Handles CuentaPagoTextEdit.KeyPress

    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure, focusing that control: account,
    ''' payment method, payment form, then conditions. Only an empty string fails a check; text made
    ''' of spaces passes.
    ''' </summary>
    Private Function ValidationMandatoryFields() As Boolean

        'Validación para los campos obligatorios

        'Campo [No. Cuenta de Pago], excepto en caso de efectivo

        If CuentaPagoTextEdit.Text = String.Empty And MetodoPagoComboBox.Text.ToLower.Trim <> "efectivo" Then
            ' The account is required unless the trimmed, lower-cased method is "efectivo". "
            ' Efectivo " with no account passes, while any other method text with no account stops
            ' here. Because this check runs first, an empty method together with an empty account
            ' reports the account.
            MessageBox.Show("Especifique valor de [No. Cuenta de Pago]", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
            CuentaPagoTextEdit.Focus()
            Return False
        End If

        If MetodoPagoComboBox.Text = String.Empty Then
            MessageBox.Show("Especifique valor de [Metodo de Pago]", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
            MetodoPagoComboBox.Focus()
            Return False
        End If

        If FormaPagoComboBox.Text = String.Empty Then
            MessageBox.Show("Especifique valor de [Forma de Pago]", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
            FormaPagoComboBox.Focus()
            Return False
        End If

        If CondicionesPagoTextEdit.Text = String.Empty Then
            MessageBox.Show("Especifique valor de [Condiciones de Pago]", "Presione el botón para continuar", MessageBoxButtons.OK, MessageBoxIcon.Information)
            CondicionesPagoTextEdit.Focus()
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Cash needs no account, so the box is disabled and emptied; any other text, including empty,
    ''' enables it. Besides firing on selection changes, this is called directly at start-up and
    ''' after a document is loaded.
    ''' </summary>
    Private Sub MetodoPagoComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles MetodoPagoComboBox.SelectedIndexChanged
        If MetodoPagoComboBox.Text.ToLower.Trim = "efectivo" Then
            CuentaPagoTextEdit.Enabled = False
            CuentaPagoTextEdit.Text = ""
        Else
            CuentaPagoTextEdit.Enabled = True
        End If

    End Sub

    Private Sub MetodoPagoComboBox_TextChanged(sender As Object, e As EventArgs) Handles MetodoPagoComboBox.TextChanged

    End Sub
End Class
