' Edits the complement data of one operation across five tabs: three grids (DescInmuebles,
' Enajenantes, Adquirientes) and two single-row datasets (DatosOperacion, DatosNotarios), all
' filtered by m_OperaationId. The OperationId property has to be set before Load, because Load
' builds every grid filter and dataset query from that value. Save first checks every section,
' then stamps each current row with the operation id and writes the sections in a fixed order:
' descriptions, operation, notary, enajenantes, adquirientes. While a new row is being entered in
' any grid, the other tabs are disabled until that row is committed.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Public Class xFEC860010


    ''' <summary>
    ''' Load is where the grids and the two datasets are first filled. If OperationId was never set,
    ''' m_OperaationId keeps its default of 0 and every filter reads "OperationId = 0".
    ''' </summary>
    Private Sub xFEC860010_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load


        LoadTabularControl()
        FormNameBarStaticItem.Caption = Name
    End Sub
    Private Sub SaveBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick

        Try

            ' Every section is checked before the first one is saved, so a failed check leaves
            ' nothing stored. The property descriptions come first, so the form refuses to save
            ' anything while that grid is empty.
            If DescInmueblesTabularBookXtraUserControl.BookDataset IsNot Nothing AndAlso _
                DescInmueblesTabularBookXtraUserControl.BookDataset.HeaderTable IsNot Nothing AndAlso _
                Not DescInmueblesTabularBookXtraUserControl.BookDataset.HeaderTable.Rows.Count = 0 Then

                ' Select with DataViewRowState.CurrentRows skips deleted rows, so rows the user
                ' removed are not written to before Update sends their deletion.
                For Each oRow As DataRow In DescInmueblesTabularBookXtraUserControl.BookDataset.HeaderTable.Select("", Nothing, DataViewRowState.CurrentRows)

                    ' Stamping the id links rows added in the grid to this operation, and makes
                    ' them match the PredefinedFilter the next time the form is opened for the
                    ' same id.
                    oRow("OperationId") = m_OperaationId

                Next
                ' Comprobar las demás partes antes de guardar cualquiera
                DatosOperacionIsValid()
                ' Both validators throw instead of returning False, so their Boolean results are
                ' never read. The first empty field stops the save and shows its tab.
                DatosNotarioIsValid()
                ' The order of the checks decides which tab the user is sent to: descriptions,
                ' then operation, then notary, then Enajenantes, then Adquirientes.
                If EnajenantesTabularBookXtraUserControl.BookDataset Is Nothing OrElse _
                    EnajenantesTabularBookXtraUserControl.BookDataset.HeaderTable Is Nothing OrElse _
                    EnajenantesTabularBookXtraUserControl.BookDataset.HeaderTable.Rows.Count = 0 Then
                    XtraTabControl.SelectedTabPage = DatosEnajenantesXtraTabPage
                    Throw New Exception("Debe establecer enajenante.")
                End If
                If AdquirientesTabularBookXtraUserControl.BookDataset Is Nothing OrElse _
                    AdquirientesTabularBookXtraUserControl.BookDataset.HeaderTable Is Nothing OrElse _
                    AdquirientesTabularBookXtraUserControl.BookDataset.HeaderTable.Rows.Count = 0 Then
                    XtraTabControl.SelectedTabPage = DatosAdquirientesXtraTabPage
                    Throw New Exception("Debe establecer Adquirientes.")
                End If
                DescInmueblesTabularBookXtraUserControl.Update()
            Else
                XtraTabControl.SelectedTabPage = DescInmueblesXtraTabPage
                Throw New Exception("Debe establecer las descripciones del inmueble o inmuebles. ")
            End If

            ' Only row 0 is ever used. If LoadDatosOperacion found a row for this id, that row is
            ' edited; otherwise one is added, so Update later performs an insert.
            If DatosOperacion.HeaderTable.Rows.Count > 0 Then
                DatosOperacion.HeaderTable.Rows(0)("FechaInstNotarial") = FechaInstNotarialTextEdit.EditValue
                ' Val reads only the leading numeric part of the text, for example "16.5%" gives
                ' 16.5, "1,234" gives 1 and "abc" gives 0.
                DatosOperacion.HeaderTable.Rows(0)("IVA") = Val(IvaTextEdit.EditValue)
                DatosOperacion.HeaderTable.Rows(0)("MontoOperacion") = Val(MontoOperacionTextEdit.EditValue)
                DatosOperacion.HeaderTable.Rows(0)("NumInstrumentoNotarial") = NumInstrumentoNotarialTextEdit.Text
                DatosOperacion.HeaderTable.Rows(0)("Subtotal") = Val(SubTotalTextEdit.EditValue)
                DatosOperacion.HeaderTable.Rows(0)("OperationId") = m_OperaationId
            Else
                Dim dr As DataRow = DatosOperacion.HeaderTable.NewRow()
                dr("FechaInstNotarial") = FechaInstNotarialTextEdit.EditValue
                dr("IVA") = Val(IvaTextEdit.EditValue)
                dr("MontoOperacion") = Val(MontoOperacionTextEdit.EditValue)
                dr("NumInstrumentoNotarial") = NumInstrumentoNotarialTextEdit.Text
                dr("Subtotal") = Val(SubTotalTextEdit.EditValue)
                dr("OperationId") = m_OperaationId
                DatosOperacion.HeaderTable.Rows.Add(dr)
            End If
            ' DatosOperacion is created in LoadDatosOperacion, so this save path depends on Load
            ' having run first.
            DatosOperacion.Update()

            ' Same update-or-insert pattern as the operation data. Adscripcion is copied here but
            ' is not required by DatosNotarioIsValid.
            If DatosNotarios.HeaderTable.Rows.Count > 0 Then
                DatosNotarios.HeaderTable.Rows(0)("Adscripcion") = AdsripcionTextEdit.Text
                DatosNotarios.HeaderTable.Rows(0)("CURP") = CurpTextEdit.Text
                DatosNotarios.HeaderTable.Rows(0)("EntidadFederativa") = EntidadFederativaTextEdit.Text
                DatosNotarios.HeaderTable.Rows(0)("NumNotaria") = NumNotariaTextEdit.Text
                DatosNotarios.HeaderTable.Rows(0)("OperationId") = m_OperaationId
            Else
                Dim dr As DataRow = DatosNotarios.HeaderTable.NewRow()
                dr("Adscripcion") = AdsripcionTextEdit.Text
                dr("CURP") = CurpTextEdit.Text
                dr("EntidadFederativa") = EntidadFederativaTextEdit.Text
                dr("NumNotaria") = NumNotariaTextEdit.Text
                dr("OperationId") = m_OperaationId
                DatosNotarios.HeaderTable.Rows.Add(dr)
            End If
            DatosNotarios.Update()

            ' Both of these grids were confirmed non-empty above, so their BookDataset and
            ' HeaderTable exist when they are reached here.
            For Each oRow As DataRow In EnajenantesTabularBookXtraUserControl.BookDataset.HeaderTable.Select("", Nothing, DataViewRowState.CurrentRows)

                oRow("OperationId") = m_OperaationId

            Next
            EnajenantesTabularBookXtraUserControl.Update()

            For Each oRow As DataRow In AdquirientesTabularBookXtraUserControl.BookDataset.HeaderTable.Select("", Nothing, DataViewRowState.CurrentRows)

                oRow("OperationId") = m_OperaationId

            Next
            AdquirientesTabularBookXtraUserControl.Update()

            ' Reached only if every Update above completed without throwing. Success closes the
            ' form.
            MessageBox.Show("Complemento agregado correctamente.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Close()
        Catch ex As Exception
            ' Validation messages and errors from any Update come through this same Catch and are
            ' shown as information. The form stays open so the user can correct the data.
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    ''' <summary>
    ''' Opens a lookup over the HeaderTable of the EntidadesFederativas book, with Clave and
    ''' Descripcion columns. When a row comes back, only its Clave is written into the box; a
    ''' Nothing result leaves the box unchanged.
    ''' </summary>
    Private Sub EntidadFederativaTextEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles EntidadFederativaTextEdit.ButtonClick
        Dim codigoVehiculo = PROCNASA.Funciones.ayudaF4x_(New CLS_BookDataset(New EntidadesFederativas().m_BookName).HeaderTable, "", "Entidad Federativa", "Clave", "Clave", _
                                                            "Descripcion", "Descripcion", "", "", "", "")

        If codigoVehiculo IsNot Nothing Then
            EntidadFederativaTextEdit.Text = codigoVehiculo("Clave")
        End If
    End Sub
#Region " Eventos y Properties "
    ''' <summary>
    ''' Setting this after Load does not re-filter the grids or reload the two datasets. Save,
    ''' however, stamps every row with whatever value is current at that moment.
    ''' </summary>
    Public Property OperationId() As Integer
        Get
            Return m_OperaationId
        End Get
        Set(ByVal value As Integer)
            m_OperaationId = value
        End Set
    End Property

    ''' <summary>
    ''' Each grid gets a book id and a filter on the current operation. Application.DoEvents lets
    ''' pending UI messages run between grid loads. The two single-row datasets are loaded last, and
    ''' Save reuses them.
    ''' </summary>
    Private Sub LoadTabularControl()
        Dim oBookSecurityBLO As New CLS_Book

        ' With an id of 42, the filter becomes "OperationId = 42". The trailing empty string adds
        ' nothing.
        DescInmueblesTabularBookXtraUserControl.PredefinedFilter = "OperationId = " & m_OperaationId & ""
        DescInmueblesTabularBookXtraUserControl.BookId = oBookSecurityBLO.GetBook(New CLS_DescInmueblesBAL().m_BookName).Id
        Application.DoEvents()

        EnajenantesTabularBookXtraUserControl.BookId = oBookSecurityBLO.GetBook(New CLS_DatosEnajenantesBAL().m_BookName).Id
        EnajenantesTabularBookXtraUserControl.PredefinedFilter = "OperationId = " & m_OperaationId & ""
        Application.DoEvents()

        AdquirientesTabularBookXtraUserControl.BookId = oBookSecurityBLO.GetBook(New CLS_DatosAdquirientesBAL().m_BookName).Id
        AdquirientesTabularBookXtraUserControl.PredefinedFilter = "OperationId = " & m_OperaationId & ""
        Application.DoEvents()
        LoadDatosOperacion()
        LoadNotarios()
    End Sub
    ''' <summary>
    ''' Checks run in the order shown. Each EditValue is converted to text before the test, so
    ''' Nothing counts as empty. The first missing field gets focus, and the Catch switches to the
    ''' operation tab before rethrowing to the save handler.
    ''' </summary>
    Private Function DatosOperacionIsValid() As Boolean
        Try
            If String.IsNullOrEmpty(NumInstrumentoNotarialTextEdit.Text) Then
                NumInstrumentoNotarialTextEdit.Focus()
                Throw New Exception("Debe establecer NumInstrumentoNotarial")
            End If

            If String.IsNullOrEmpty(FechaInstNotarialTextEdit.EditValue) Then
                FechaInstNotarialTextEdit.Focus()
                Throw New Exception("Debe establecer FechaInstNotarial")
            End If

            If String.IsNullOrEmpty(MontoOperacionTextEdit.EditValue) Then
                MontoOperacionTextEdit.Focus()
                Throw New Exception("Debe establecer Monto Operacion")
            End If

            If String.IsNullOrEmpty(SubTotalTextEdit.EditValue) Then
                SubTotalTextEdit.Focus()
                Throw New Exception("Debe establecer Sub Total")
            End If

            If String.IsNullOrEmpty(IvaTextEdit.EditValue) Then
                IvaTextEdit.Focus()
                Throw New Exception("Debe establecer IVA")
            End If

            Return True

        Catch ex As Exception
            XtraTabControl.SelectedTabPage = DatosOperacionXtraTabPage
            ' Rethrows the exception so the save handler's Catch shows its message and stops the
            ' save.
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Requires CURP, NumNotaria and Entidad Federativa, in that order. The Catch switches to the
    ''' notary tab before rethrowing, so the focused field is on a visible page.
    ''' </summary>
    Private Function DatosNotarioIsValid() As Boolean
        Try
            If String.IsNullOrEmpty(CurpTextEdit.Text) Then
                CurpTextEdit.Focus()
                Throw New Exception("Debe establecer CURP")
            End If

            If String.IsNullOrEmpty(NumNotariaTextEdit.Text) Then
                NumNotariaTextEdit.Focus()
                Throw New Exception("Debe establecer NumNotaria")
            End If

            If String.IsNullOrEmpty(EntidadFederativaTextEdit.Text) Then
                EntidadFederativaTextEdit.Focus()
                Throw New Exception("Debe establecer Entidad Federativa")
            End If

            Return True

        Catch ex As Exception
            XtraTabControl.SelectedTabPage = DatosNotarioXtraTabPage
            Throw ex
        End Try
    End Function
#End Region
#Region " Logic Methods "
    ''' <summary>
    ''' These are created during Load and reused by Save, which either edits their first row or adds
    ''' one.
    ''' </summary>
    Private DatosOperacion As CLS_BookDataset
    Private DatosNotarios As CLS_BookDataset

    ''' <summary>
    ''' The key shared by all filters and saved rows. It is 0 until OperationId is set.
    ''' </summary>
    Private m_OperaationId As Integer
    ''' <summary>
    ''' Reads the operation data for this id. If rows exist, only the first row's values are copied
    ''' into the editors; an empty result leaves them blank for a new entry.
    ''' </summary>
    Private Sub LoadDatosOperacion()
        DatosOperacion = New CLS_BookDataset(New BusinessLayer.CLS_DatosOperacionBAL().BookName, "OperationId = " & m_OperaationId & "")
        If DatosOperacion.HeaderTable IsNot Nothing AndAlso Not DatosOperacion.HeaderTable.Rows.Count = 0 Then
            FechaInstNotarialTextEdit.EditValue = DatosOperacion.HeaderTable.Rows(0)("FechaInstNotarial")
            IvaTextEdit.Text = DatosOperacion.HeaderTable.Rows(0)("IVA")
            MontoOperacionTextEdit.EditValue = DatosOperacion.HeaderTable.Rows(0)("MontoOperacion")
            NumInstrumentoNotarialTextEdit.Text = DatosOperacion.HeaderTable.Rows(0)("NumInstrumentoNotarial")
            SubTotalTextEdit.Text = DatosOperacion.HeaderTable.Rows(0)("Subtotal")
        End If
    End Sub
    ''' <summary>
    ''' Same pattern as LoadDatosOperacion, for the notary data: only the first matching row fills
    ''' the text boxes.
    ''' </summary>
    Private Sub LoadNotarios()
        DatosNotarios = New CLS_BookDataset(New CLS_DatosNotarioBAL().m_BookName, "OperationId = " & m_OperaationId & "")
        If DatosNotarios.HeaderTable IsNot Nothing AndAlso Not DatosNotarios.HeaderTable.Rows.Count = 0 Then
            AdsripcionTextEdit.Text = DatosNotarios.HeaderTable.Rows(0)("Adscripcion")
            CurpTextEdit.Text = DatosNotarios.HeaderTable.Rows(0)("CURP")
            EntidadFederativaTextEdit.Text = DatosNotarios.HeaderTable.Rows(0)("EntidadFederativa")
            NumNotariaTextEdit.Text = DatosNotarios.HeaderTable.Rows(0)("NumNotaria")
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Disabling the other tabs keeps the user on this grid until the new row is committed. The
    ''' header panel height is H - H/3/2, so a control 600 high gives 600 - 100 = 500, which is five
    ''' sixths of its height.
    ''' </summary>
    Private Sub DescInmueblesTabularBookXtraUserControl_Lorvavex_AddNewRow(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles DescInmueblesTabularBookXtraUserControl.Lorvavex_AddNewRow

        DatosOperacionXtraTabPage.PageEnabled = False
        DatosEnajenantesXtraTabPage.PageEnabled = False
        DatosNotarioXtraTabPage.PageEnabled = False
        DatosAdquirientesXtraTabPage.PageEnabled = False

        DescInmueblesTabularBookXtraUserControl.HeaderViewPanelControl.Size = New Point(0, DescInmueblesTabularBookXtraUserControl.Size.Height - DescInmueblesTabularBookXtraUserControl.Size.Height / 3 / 2)


    End Sub

    ''' <summary>
    ''' Committing the description row re-enables the four tabs that AddNewRow disabled.
    ''' </summary>
    Private Sub DescInmueblesTabularBookXtraUserControl_Lorvavex_NewRowCommited(ByVal Sender As System.Object, ByVal e As System.EventArgs, ByVal dr As System.Data.DataRow) Handles DescInmueblesTabularBookXtraUserControl.Lorvavex_NewRowCommited

        DatosOperacionXtraTabPage.PageEnabled = True
        DatosEnajenantesXtraTabPage.PageEnabled = True
        DatosNotarioXtraTabPage.PageEnabled = True
        DatosAdquirientesXtraTabPage.PageEnabled = True

    End Sub

    ''' <summary>
    ''' Same behaviour as the description grid, except that the tab left enabled is the Enajenantes
    ''' page itself.
    ''' </summary>
    Private Sub EnajenantesTabularBookXtraUserControl_Lorvavex_AddNewRow(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles EnajenantesTabularBookXtraUserControl.Lorvavex_AddNewRow
        DatosOperacionXtraTabPage.PageEnabled = False
        DescInmueblesXtraTabPage.PageEnabled = False
        DatosNotarioXtraTabPage.PageEnabled = False
        DatosAdquirientesXtraTabPage.PageEnabled = False

        EnajenantesTabularBookXtraUserControl.HeaderViewPanelControl.Size = New Point(0, EnajenantesTabularBookXtraUserControl.Size.Height - EnajenantesTabularBookXtraUserControl.Size.Height / 3 / 2)
    End Sub

    ''' <summary>
    ''' Re-enables the four tabs that the Enajenantes AddNewRow handler disabled.
    ''' </summary>
    Private Sub EnajenantesTabularBookXtraUserControl_Lorvavex_NewRowCommited(ByVal Sender As System.Object, ByVal e As System.EventArgs, ByVal dr As System.Data.DataRow) Handles EnajenantesTabularBookXtraUserControl.Lorvavex_NewRowCommited
        DatosOperacionXtraTabPage.PageEnabled = True
        DescInmueblesXtraTabPage.PageEnabled = True
        DatosNotarioXtraTabPage.PageEnabled = True
        DatosAdquirientesXtraTabPage.PageEnabled = True
    End Sub

    ''' <summary>
    ''' Same behaviour as the other grids, for the Adquirientes page. The panel height is again five
    ''' sixths of the control's height.
    ''' </summary>
    Private Sub AdquirientesTabularBookXtraUserControl_Lorvavex_AddNewRow(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles AdquirientesTabularBookXtraUserControl.Lorvavex_AddNewRow
        DatosOperacionXtraTabPage.PageEnabled = False
        DescInmueblesXtraTabPage.PageEnabled = False
        DatosNotarioXtraTabPage.PageEnabled = False
        DatosEnajenantesXtraTabPage.PageEnabled = False

        AdquirientesTabularBookXtraUserControl.HeaderViewPanelControl.Size = New Point(0, AdquirientesTabularBookXtraUserControl.Size.Height - AdquirientesTabularBookXtraUserControl.Size.Height / 3 / 2)

    End Sub
    ''' <summary>
    ''' Re-enables the four tabs that the Adquirientes AddNewRow handler disabled.
    ''' </summary>
    Private Sub AdquirientesTabularBookXtraUserControl_Lorvavex_NewRowCommited(ByVal Sender As System.Object, ByVal e As System.EventArgs, ByVal dr As System.Data.DataRow) Handles AdquirientesTabularBookXtraUserControl.Lorvavex_NewRowCommited
        DatosOperacionXtraTabPage.PageEnabled = True
        DescInmueblesXtraTabPage.PageEnabled = True
        DatosNotarioXtraTabPage.PageEnabled = True
        DatosEnajenantesXtraTabPage.PageEnabled = True
    End Sub
End Class
