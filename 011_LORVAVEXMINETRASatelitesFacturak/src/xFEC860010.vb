' Windows form that edits the data of one operation across five tab pages. Three of the pages hold
' tabular book controls, for property descriptions, Enajenantes and Adquirientes. The other two
' hold plain edit fields, for operation and notary data. On load, the three controls and the two
' datasets are all filtered by the OperationId set on the form, so that id must be assigned before
' the form is shown. Saving runs every check first, then writes the descriptions, operation data,
' notary data, Enajenantes and Adquirientes in that order, stamping the id on each row. While a
' new row is being entered in one tabular control, the other tab pages stay disabled until that
' row is committed.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.PROCNASA


Public Class xFEC860010
#Region "Definitions"
    ''' <summary>
    ''' Holds the operation data book, loaded in LoadDatosOperacion with a filter on m_OperaationId;
    ''' the save handler edits or adds its header row and writes it back.
    ''' </summary>
    Dim DatosOperacion As CLS_BookDataset
    ''' <summary>
    ''' Same pattern as DatosOperacion, for the notary book: filled by LoadNotarios and written in
    ''' the save handler.
    ''' </summary>
    Dim DatosNotarios As CLS_BookDataset
    ''' <summary>
    ''' Id of the operation being edited. It is read once at load to build every filter and written
    ''' into the OperationId column of every saved row. It defaults to 0, which gives the filter
    ''' "OperationId = 0".
    ''' </summary>
    Private m_OperaationId As Integer
#End Region

#Region "Form Events"

    ''' <summary>
    ''' Load runs once per form, so the filters built here take the OperationId value at that
    ''' moment.
    ''' </summary>
    Private Sub xFEC860010_Load(sender As Object, e As EventArgs) Handles Me.Load
        LoadTabularControl()
        FormNameBarStaticItem.Caption = Me.Name
    End Sub

    ''' <summary>
    ''' Every part is checked before any part is saved, so a missing field in a later part leaves
    ''' nothing written. The catch below only shows the message and keeps the form
    ''' open.
    ''' </summary>
    Private Sub SaveBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        Try
            ' Guardar descripción del inmueble
            If Not DescInmueblesTabularBookXtraUserControl.BookDataset Is Nothing AndAlso
                                DescInmueblesTabularBookXtraUserControl.BookDataset.HeaderTable IsNot Nothing AndAlso
                                DescInmueblesTabularBookXtraUserControl.BookDataset.HeaderTable.Rows.Count <> 0 Then
                ' CurrentRows leaves out deleted rows, whose fields can't be written, and Select
                ' returns a separate array, so editing rows doesn't disturb the loop.
                Dim _rows As DataRow() = DescInmueblesTabularBookXtraUserControl.BookDataset.HeaderTable.Select(String.Empty, Nothing, DataViewRowState.CurrentRows)
                For Each _row In _rows
                    _row("OperationId") = Me.m_OperaationId
                Next
                ' Comprobar las demás partes antes de guardar cualquiera
                Call DatosOperacionIsValid()
                ' Both validators report failure only by throwing after switching tab; their
                ' Boolean results are ignored, and a failed check goes straight to the catch at
                ' the end of this handler.
                Call DatosNotarioIsValid()
                ' Enajenantes and Adquirientes are only checked to have at least one row; their
                ' field contents aren't checked here.
                If EnajenantesTabularBookXtraUserControl.BookDataset Is Nothing OrElse
                    EnajenantesTabularBookXtraUserControl.BookDataset.HeaderTable Is Nothing OrElse
                    EnajenantesTabularBookXtraUserControl.BookDataset.HeaderTable.Rows.Count = 0 Then
                    ' The tab is switched before throwing, so the message appears with the empty
                    ' page in view.
                    XtraTabControl.SelectedTabPage = DatosEnajenantesXtraTabPage
                    Throw New Exception("Debe establecer enajenante.")
                End If
                If AdquirientesTabularBookXtraUserControl.BookDataset Is Nothing OrElse
                    AdquirientesTabularBookXtraUserControl.BookDataset.HeaderTable Is Nothing OrElse
                    AdquirientesTabularBookXtraUserControl.BookDataset.HeaderTable.Rows.Count = 0 Then
                    XtraTabControl.SelectedTabPage = DatosAdquirientesXtraTabPage
                    Throw New Exception("Debe establecer Adquirientes.")
                End If
                ' Descriptions are written here, ahead of the operation, notary, Enajenantes and
                ' Adquirientes parts below.
                Call DescInmueblesTabularBookXtraUserControl.Update()
            Else
                ' Reached when the description control has no dataset, no header table or no rows;
                ' this check comes before all the others.
                XtraTabControl.SelectedTabPage = DescInmueblesXtraTabPage
                Throw New Exception("Debe establecer las descripciones del inmueble o inmuebles. ")
            End If

            ' Guardar datos del operacion
            ' Only the first row is used. The dataset was loaded with an OperationId filter,
            ' so there is at most one row per operation here.
            If DatosOperacion.HeaderTable.Rows.Count > 0 Then
                DatosOperacion.HeaderTable.Rows(0)("FechaInstNotarial") = FechaInstNotarialTextEdit.EditValue
                ' Val reads the leading number of the value, so "1500.50" becomes 1500.5; blanks
                ' were already rejected by DatosOperacionIsValid.
                DatosOperacion.HeaderTable.Rows(0)("IVA") = Val(IvaTextEdit.EditValue)
                DatosOperacion.HeaderTable.Rows(0)("MontoOperacion") = Val(MontoOperacionTextEdit.EditValue)
                ' The instrument number is stored as text, unlike the amounts, so leading zeros
                ' are kept as typed.
                DatosOperacion.HeaderTable.Rows(0)("NumInstrumentoNotarial") = NumInstrumentoNotarialTextEdit.Text
                DatosOperacion.HeaderTable.Rows(0)("Subtotal") = Val(SubTotalTextEdit.EditValue)
                ' The id is rewritten even on an existing row, so the row is saved under the
                ' current OperationId.
                DatosOperacion.HeaderTable.Rows(0)("OperationId") = Me.m_OperaationId
            Else
                ' No row exists yet for this operation, so a new one is filled from the same
                ' fields and added to the table before Update.
                Dim _DataRow As DataRow = DatosOperacion.HeaderTable.NewRow
                _DataRow("FechaInstNotarial") = FechaInstNotarialTextEdit.EditValue
                _DataRow("IVA") = Val(IvaTextEdit.EditValue)
                _DataRow("MontoOperacion") = Val(MontoOperacionTextEdit.EditValue)
                _DataRow("NumInstrumentoNotarial") = NumInstrumentoNotarialTextEdit.Text
                _DataRow("Subtotal") = Val(SubTotalTextEdit.EditValue)
                _DataRow("OperationId") = Me.m_OperaationId
                DatosOperacion.HeaderTable.Rows.Add(_DataRow)
            End If
            ' Update is called on both branches, whether the row was edited or newly added.
            Call DatosOperacion.Update()

            ' Guardar datos notario
            If DatosNotarios.HeaderTable.Rows.Count > 0 Then
                ' Adscripcion is not among the fields DatosNotarioIsValid checks, so it may be
                ' saved empty.
                DatosNotarios.HeaderTable.Rows(0)("Adscripcion") = AdsripcionTextEdit.Text
                DatosNotarios.HeaderTable.Rows(0)("CURP") = CurpTextEdit.Text
                DatosNotarios.HeaderTable.Rows(0)("EntidadFederativa") = EntidadFederativaTextEdit.Text
                DatosNotarios.HeaderTable.Rows(0)("NumNotaria") = NumNotariaTextEdit.Text
                DatosNotarios.HeaderTable.Rows(0)("OperationId") = Me.m_OperaationId
            Else
                Dim myRow As DataRow = DatosNotarios.HeaderTable.NewRow
                myRow("Adscripcion") = AdsripcionTextEdit.Text
                myRow("CURP") = CurpTextEdit.Text
                myRow("EntidadFederativa") = EntidadFederativaTextEdit.Text
                myRow("NumNotaria") = NumNotariaTextEdit.Text
                myRow("OperationId") = Me.m_OperaationId
                DatosNotarios.HeaderTable.Rows.Add(myRow)
            End If
            Call DatosNotarios.Update()

            ' Guardar enajenantes
            For Each _row In EnajenantesTabularBookXtraUserControl.BookDataset.HeaderTable.Select(String.Empty, Nothing, DataViewRowState.CurrentRows)
                ' Rows added in this control since loading carry no id yet; stamping every current
                ' row ties them to this operation, so a later load filtered by this id includes
                ' them.
                _row("OperationId") = Me.m_OperaationId
            Next
            Call EnajenantesTabularBookXtraUserControl.Update()

            ' Guardar Adquirientes
            For Each _row In AdquirientesTabularBookXtraUserControl.BookDataset.HeaderTable.Select(String.Empty, Nothing, DataViewRowState.CurrentRows)
                _row("OperationId") = Me.m_OperaationId
            Next
            Call AdquirientesTabularBookXtraUserControl.Update()

            ' Only reached when every Update returned without throwing; the form then closes.
            MessageBox.Show("Complemento agregado correctamente.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
        Catch ex As Exception
            ' Validation messages and any exception from an Update land here alike; the form stays
            ' open so the user can correct the data and save again.
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub EntidadFederativaTextEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles EntidadFederativaTextEdit.ButtonClick
        Dim results As Object
        ' Passes the header table of the EntidadesFederativas book to Funciones.ayudaF4x_, with
        ' Clave and Descripcion as columns, and reads the returned selection by its Clave column.
        results = Funciones.ayudaF4x_(New CLS_BookDataset(New EntidadesFederativas().m_BookName).HeaderTable, "", "Entidad Federativa", "Clave", "Clave",
                                      "Descripcion", "Descripcion", "", "", "", String.Empty)
        ' A Nothing result leaves the current text unchanged.
        If Not results Is Nothing Then
            EntidadFederativaTextEdit.Text = results("Clave")
        End If
    End Sub
#End Region

#Region "Propiedades"

    ''' <summary>
    ''' Must be set before the form loads. Setting it later doesn't reload the controls, but the
    ''' save still stamps the new value on every row.
    ''' </summary>
    Public Property OperationId() As Integer
        Get
            Return Me.m_OperaationId
        End Get
        Set(value As Integer)
            Me.m_OperaationId = value
        End Set
    End Property
#End Region

#Region "Methods"

    ''' <summary>
    ''' Binds the three tabular controls to their books by id and filter, then fills the operation
    ''' and notary fields.
    ''' </summary>
    Private Sub LoadTabularControl()
        ' Obtiene los libros y los asigna a los controles respectivos
        Dim _book As New CLS_Book

        ' Descripciones del inmueble.
        DescInmueblesTabularBookXtraUserControl.PredefinedFilter = "OperationId = " & CStr(Me.m_OperaationId) & ""
        Me.DescInmueblesTabularBookXtraUserControl.BookId = _book.GetBook(New CLS_DescInmueblesBAL().m_BookName).Id
        ' DoEvents lets pending window messages run before the next control is bound.
        Application.DoEvents()

        ' Datos de los enajenantes
        EnajenantesTabularBookXtraUserControl.BookId = _book.GetBook(New CLS_DatosEnajenantesBAL().m_BookName).Id
        EnajenantesTabularBookXtraUserControl.PredefinedFilter = "OperationId = " & CStr(Me.m_OperaationId) & ""
        Application.DoEvents()

        ' Datos del adquiriente
        AdquirientesTabularBookXtraUserControl.BookId = _book.GetBook(New CLS_DatosAdquirientesBAL().m_BookName).Id
        AdquirientesTabularBookXtraUserControl.PredefinedFilter = "OperationId = " & CStr(Me.m_OperaationId) & ""
        Application.DoEvents()

        ' Operation and notary data go into edit fields, and the datasets behind them are kept in
        ' the form's fields for the save.
        LoadDatosOperacion()
        LoadNotarios()

    End Sub

    ''' <summary>
    ''' Checks the operation fields in a fixed order and stops at the first empty one, focusing it.
    ''' The catch selects the operation tab and rethrows, so the caller gets the message; the only
    ''' value ever returned is True.
    ''' </summary>
    Private Function DatosOperacionIsValid() As Boolean
        Try
            If String.IsNullOrEmpty(Me.NumInstrumentoNotarialTextEdit.Text) Then
                Me.NumInstrumentoNotarialTextEdit.Focus()
                Throw New Exception("Debe establecer NumInstrumentoNotarial")
            ElseIf String.IsNullOrEmpty(Me.FechaInstNotarialTextEdit.EditValue) Then
                Me.FechaInstNotarialTextEdit.Focus()
                Throw New Exception("Debe establecer FechaInstNotarial")
            ElseIf String.IsNullOrEmpty(Me.MontoOperacionTextEdit.EditValue) Then
                Me.MontoOperacionTextEdit.Focus()
                Throw New Exception("Debe establecer Monto Operacion")
            ElseIf String.IsNullOrEmpty(Me.SubTotalTextEdit.EditValue) Then
                Me.SubTotalTextEdit.Focus()
                Throw New Exception("Debe establecer Sub Total")
            ElseIf String.IsNullOrEmpty(Me.IvaTextEdit.EditValue) Then
                Me.IvaTextEdit.Focus()
                Throw New Exception("Debe establecer IVA")
            End If
            Return True
        Catch ex As Exception
            XtraTabControl.SelectedTabPage = DatosOperacionXtraTabPage
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same scheme for the notary tab: CURP, NumNotaria and Entidad Federativa are required in that
    ''' order.
    ''' </summary>
    Private Function DatosNotarioIsValid() As Boolean
        Try
            If String.IsNullOrEmpty(Me.CurpTextEdit.Text) Then
                Me.CurpTextEdit.Focus()
                Throw New Exception("Debe establecer CURP")
            ElseIf String.IsNullOrEmpty(Me.NumNotariaTextEdit.Text) Then
                Me.NumNotariaTextEdit.Focus()
                Throw New Exception("Debe establecer NumNotaria")
            ElseIf String.IsNullOrEmpty(Me.EntidadFederativaTextEdit.Text) Then
                EntidadFederativaTextEdit.Focus()
                Throw New Exception("Debe establecer Entidad Federativa")
            End If
            Return True
        Catch ex As Exception
            XtraTabControl.SelectedTabPage = DatosNotarioXtraTabPage
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Loads the operation book filtered to this OperationId. If a row comes back, the five edit
    ''' fields are filled from the first one; otherwise they are left as they are.
    ''' </summary>
    Private Sub LoadDatosOperacion()
        ' Obtener el libro de datos del operacion
        DatosOperacion = New CLS_BookDataset(New CLS_DatosOperacionBAL().m_BookName, "OperationId = " & CStr(Me.m_OperaationId) & "")
        If Not DatosOperacion.HeaderTable Is Nothing AndAlso DatosOperacion.HeaderTable.Rows.Count <> 0 Then
            FechaInstNotarialTextEdit.EditValue = DatosOperacion.HeaderTable.Rows(0)("FechaInstNotarial")
            IvaTextEdit.Text = DatosOperacion.HeaderTable.Rows(0)("IVA")
            MontoOperacionTextEdit.EditValue = DatosOperacion.HeaderTable.Rows(0)("MontoOperacion")
            NumInstrumentoNotarialTextEdit.Text = DatosOperacion.HeaderTable.Rows(0)("NumInstrumentoNotarial")
            SubTotalTextEdit.Text = DatosOperacion.HeaderTable.Rows(0)("Subtotal")
        End If
    End Sub

    ''' <summary>
    ''' Same as LoadDatosOperacion, for the notary book and its four fields.
    ''' </summary>
    Private Sub LoadNotarios()
        ' Obtener el libro de datos del notario
        DatosNotarios = New CLS_BookDataset(New CLS_DatosNotarioBAL().m_BookName, "OperationId = " & CStr(Me.m_OperaationId) & "")
        If Not DatosNotarios.HeaderTable Is Nothing AndAlso DatosNotarios.HeaderTable.Rows.Count <> 0 Then
            AdsripcionTextEdit.Text = DatosNotarios.HeaderTable.Rows(0)("Adscripcion")
            CurpTextEdit.Text = DatosNotarios.HeaderTable.Rows(0)("CURP")
            EntidadFederativaTextEdit.Text = DatosNotarios.HeaderTable.Rows(0)("EntidadFederativa")
            NumNotariaTextEdit.Text = DatosNotarios.HeaderTable.Rows(0)("NumNotaria")
        End If
    End Sub

#End Region

#Region "Descripciones Inmueble"

    ''' <summary>
    ''' While a new description row is being entered, the other four tab pages are disabled, so the
    ''' user can't leave until NewRowCommited re-enables them.
    ''' </summary>
    Private Sub DescInmueblesTabularBookXtraUserControl_Lorvavex_AddNewRow(Sender As Object, e As EventArgs) Handles DescInmueblesTabularBookXtraUserControl.Lorvavex_AddNewRow
        DatosOperacionXtraTabPage.PageEnabled = False
        DatosEnajenantesXtraTabPage.PageEnabled = False
        DatosNotarioXtraTabPage.PageEnabled = False
        DatosAdquirientesXtraTabPage.PageEnabled = False

        ' Sets the header panel to five-sixths of the control's height with width 0. For a height
        ' of 600, 600/3/2 is 100 and the panel gets 500. The division is floating-point, so a
        ' height of 400 gives 333.33, which is converted to an integer when the Point is built.
        DescInmueblesTabularBookXtraUserControl.HeaderViewPanelControl.Size = New Point(0, DescInmueblesTabularBookXtraUserControl.Size.Height - (DescInmueblesTabularBookXtraUserControl.Size.Height / 3 / 2))

    End Sub

    ''' <summary>
    ''' Re-enables the four pages disabled in the matching AddNewRow handler.
    ''' </summary>
    Private Sub DescInmueblesTabularBookXtraUserControl_Lorvavex_NewRowCommited(Sender As Object, e As EventArgs) Handles DescInmueblesTabularBookXtraUserControl.Lorvavex_NewRowCommited
        DatosOperacionXtraTabPage.PageEnabled = True
        DatosEnajenantesXtraTabPage.PageEnabled = True
        DatosNotarioXtraTabPage.PageEnabled = True
        DatosAdquirientesXtraTabPage.PageEnabled = True
    End Sub

#End Region

#Region "Enajenates Inmueble"

    ''' <summary>
    ''' Same as the description handler, keeping only the Enajenantes page enabled.
    ''' </summary>
    Private Sub EnajenantesTabularBookXtraUserControl_Lorvavex_AddNewRow(Sender As Object, e As EventArgs) Handles EnajenantesTabularBookXtraUserControl.Lorvavex_AddNewRow
        DatosOperacionXtraTabPage.PageEnabled = False
        DescInmueblesXtraTabPage.PageEnabled = False
        DatosNotarioXtraTabPage.PageEnabled = False
        DatosAdquirientesXtraTabPage.PageEnabled = False

        ' Same five-sixths height as for the description control.
        EnajenantesTabularBookXtraUserControl.HeaderViewPanelControl.Size = New Point(0, EnajenantesTabularBookXtraUserControl.Size.Height - (EnajenantesTabularBookXtraUserControl.Size.Height / 3 / 2))

    End Sub

    ''' <summary>
    ''' Undoes the page disabling done when the Enajenantes row was started.
    ''' </summary>
    Private Sub EnajenantesTabularBookXtraUserControl_Lorvavex_NewRowCommited(Sender As Object, e As EventArgs) Handles EnajenantesTabularBookXtraUserControl.Lorvavex_NewRowCommited
        DatosOperacionXtraTabPage.PageEnabled = True
        DescInmueblesXtraTabPage.PageEnabled = True
        DatosNotarioXtraTabPage.PageEnabled = True
        DatosAdquirientesXtraTabPage.PageEnabled = True
    End Sub

#End Region

#Region "Adquirientes"

    ''' <summary>
    ''' Same as the description handler, keeping only the Adquirientes page enabled.
    ''' </summary>
    Private Sub AdquirientesTabularBookXtraUserControl_Lorvavex_AddNewRow(Sender As Object, e As EventArgs) Handles AdquirientesTabularBookXtraUserControl.Lorvavex_AddNewRow
        DatosOperacionXtraTabPage.PageEnabled = False
        DescInmueblesXtraTabPage.PageEnabled = False
        DatosNotarioXtraTabPage.PageEnabled = False
        DatosEnajenantesXtraTabPage.PageEnabled = False

        ' Same five-sixths height as for the description control.
        AdquirientesTabularBookXtraUserControl.HeaderViewPanelControl.Size = New Point(0, AdquirientesTabularBookXtraUserControl.Size.Height - (AdquirientesTabularBookXtraUserControl.Size.Height / 3 / 2))

    End Sub

    ''' <summary>
    ''' Undoes the page disabling done when the Adquirientes row was started.
    ''' </summary>
    Private Sub AdquirientesTabularBookXtraUserControl_Lorvavex_NewRowCommited(Sender As Object, e As EventArgs) Handles AdquirientesTabularBookXtraUserControl.Lorvavex_NewRowCommited
        DatosOperacionXtraTabPage.PageEnabled = True
        DescInmueblesXtraTabPage.PageEnabled = True
        DatosNotarioXtraTabPage.PageEnabled = True
        DatosEnajenantesXtraTabPage.PageEnabled = True
    End Sub

#End Region
End Class
