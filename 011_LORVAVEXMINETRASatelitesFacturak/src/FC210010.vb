' Lets the user pick an operation type and a series, then hands the chosen series' book back to
' the caller. On the first activation it fills both combos. The series table may be narrowed by
' the ViewSeries list and the series assigned to the logged-in user. Whenever the operation type
' changes, the series view is filtered to that type. Continue checks the choice and stores the
' row's bookid in OperationBook. It then closes with DialogResult.OK, so the caller should read
' OperationBook only after an OK result.
Imports LORVAVEX.MINETRA.CoreFoundation.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA.[GLOBAL]

Public Class FC210010

    ''' <summary>
    ''' Set only by btnContinue_Click, from the "bookid" column of the selected series row; it keeps
    ''' whatever value it had when the form closes without OK.
    ''' </summary>
    Private m_OperationBook As Int32
    Public Property OperationBook() As Integer
        Get
            Return m_OperationBook
        End Get
        Set(ByVal Value As Integer)
            m_OperationBook = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the combo's display text rather than its value, so a blank series reads as "(Sin
    ''' Serie)", the text LoadCombos puts in place.
    ''' </summary>
    ReadOnly Property Serie() As Object
        Get
            Serie = cboSerie.Text
        End Get
    End Property

    ''' <summary>
    ''' Raw text spliced into a RowFilter "in (...)" clause, so each entry must already be a valid
    ''' filter literal, e.g. 'A','B'.
    ''' </summary>
    Public Property ViewSeries As String
    ''' <summary>
    ''' Comma-separated operation type Ids such as "1,3"; each piece is compared to Id.ToString()
    ''' exactly, so " 3" with a space would not match.
    ''' </summary>
    Public Property ViewOperation As String

    Private Sub FC210010_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' bStart is cleared first so the combos are loaded only on the first activation, not every
        ' time the form regains focus.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                Try
                    bEnableEvents = False
                    Me.Cursor = Cursors.WaitCursor

                    FormNameBarStaticItem.Caption = Me.Name

                    Call LoadCombos()

                Catch ex As Exception
                    Call MessageBox.Show(String.Format("FC210010_Activated: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Finally
                    Me.Cursor = Cursors.Default
                    bEnableEvents = True
                End Try
            End If
        End If
    End Sub

    Private Sub cboOperationType_SelectedValueChanged(sender As Object, e As EventArgs) Handles cboOperationType.SelectedValueChanged
        Try
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            ' Runs both for user changes and from LoadCombos, so it guards against combos that are
            ' not yet bound.
            If (Not (cboOperationType.DataSource Is Nothing)) Then
                Dim iOperationType As Integer
                With cboOperationType
                    If Not (.SelectedValue Is Nothing) AndAlso IsNumeric(.SelectedValue) AndAlso CInt(.SelectedValue) > 0 Then
                        iOperationType = .SelectedValue

                        ' Filtering only works through DataTable.DefaultView, so any other kind of
                        ' data source is left unfiltered.
                        If Not (cboSerie.DataSource Is Nothing) AndAlso GetType(DataTable).Equals(cboSerie.DataSource.GetType) Then
                            If Not String.IsNullOrEmpty(ViewSeries) AndAlso ViewSeries.Trim() <> "" Then
                                ' With type 3 and ViewSeries "'A','B'" the filter becomes
                                ' "operationtype = 3 and Series in ('A','B')".
                                DirectCast(cboSerie.DataSource, DataTable).DefaultView.RowFilter = "operationtype = " & iOperationType & " and Series in (" & ViewSeries & ")"
                            Else
                                DirectCast(cboSerie.DataSource, DataTable).DefaultView.RowFilter = "operationtype = " & iOperationType
                            End If
                        End If

                    End If
                End With
            End If

        Catch ex As Exception
            Call MessageBox.Show(String.Format("cboOperationType_SelectedValueChanged: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    Private Sub btnContinue_Click(sender As Object, e As EventArgs) Handles btnContinue.Click
        If bEnableEvents Then
            Try
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor

                If (Not (cboOperationType.DataSource Is Nothing)) AndAlso (Not (cboSerie.DataSource Is Nothing)) Then
                    If (Not (cboOperationType.SelectedValue Is Nothing)) AndAlso (Not (cboSerie.SelectedValue Is Nothing)) Then
                        If Not (cboSerie.SelectedItem Is Nothing) AndAlso GetType(DataRowView).Equals(cboSerie.SelectedItem.GetType) Then

                            Dim iTipoComprobanteBAL As New CLS_TipoComprobanteBAL
                            Dim iTipoComprobanteInfo As New CLS_TipoComprobanteInfo
                            ' The combo's value is the operation type Id, bound through
                            ' ValueMember in LoadCombos.
                            iTipoComprobanteInfo = iTipoComprobanteBAL.GetTipoComprobante(cboOperationType.SelectedValue)

                            ' A TipoOperacion of 0 blocks continuing; Exit Sub still passes
                            ' through Finally, so the cursor and bEnableEvents are restored.
                            If iTipoComprobanteInfo.TipoOperacion = 0 Then
                                Call MessageBox.Show(String.Format("Debe configurar el tipo de operación"), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            End If

                            ' The selected item is the DataRowView behind the filtered series
                            ' view, so bookid comes from the same row the user sees.
                            m_OperationBook = DirectCast(cboSerie.SelectedItem, DataRowView)("bookid")
                            Me.DialogResult = DialogResult.OK
                            Me.Close()
                        End If
                    Else
                        Call MessageBox.Show("Debe elegir tanto el tipo de operación como la serie a utilizar.", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                Else
                    Call MessageBox.Show("No es posible continuar, favor de revisar que tenga bien configurados los tipos de operación y la serie a utilizar.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If

            Catch ex As Exception
                Call MessageBox.Show(String.Format("btnContinue_Click: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub LoadCombos()
        Try
            Dim iTipoComprobanteBAL As New CLS_TipoComprobanteBAL
            Dim iSerieBAL As New CLS_SerieBAL

            If Not String.IsNullOrEmpty(ViewOperation) AndAlso ViewOperation.Trim() <> "" Then
                Dim itp As New List(Of CLS_TipoComprobanteInfo)
                Dim itpRes As New List(Of CLS_TipoComprobanteInfo)

                ' Keeps types in the order the list returns them. Exit For stops at the first
                ' matching Id, so a repeated Id in ViewOperation adds the type only once.
                itp = iTipoComprobanteBAL.GetTiposComprobanteParaEmision()
                Dim ArrOper() As String = ViewOperation.Split(CChar(","))

                For Each itemp As CLS_TipoComprobanteInfo In itp

                    For Each ArrOper2 In ArrOper

                        If ArrOper2 = itemp.Id.ToString() Then
                            itpRes.Add(itemp)
                            Exit For
                        End If

                    Next

                Next

                cboOperationType.DataSource = itpRes
            Else
                cboOperationType.DataSource = iTipoComprobanteBAL.GetTiposComprobanteParaEmision()
            End If

            cboOperationType.ValueMember = "Id"
            cboOperationType.DisplayMember = "Descripcion"

            Dim iSeriesList As DataTable = iSerieBAL.GetSeriesTable

            Dim iBAL As New CLS_Book
            ' The user-series source is used only when the "eFact_UserSerie" book names a header
            ' table and the unfiltered query ("0=0") returns at least one row; otherwise every
            ' series from GetSeriesTable is offered.
            Dim iBook As CLS_BookInfo = iBAL.GetBook("eFact_UserSerie")
            Dim sTable As String = iBook.HeaderTableName
            If Not String.IsNullOrEmpty(sTable) Then
                Dim bal As New CLS_UserSerieBAL
                Dim liList As List(Of CLS_UserSerieInfo) = bal.GetUserSerie("0=0")
                If liList.Count > 0 Then
                    ' Single quotes in the login are doubled so the name stays one literal inside
                    ' the condition.
                    iSeriesList = bal.GetUserSerieAsDataTable("us.AsignadoAUsuario='" & Replace(gUsuario.Login, "'", "''") & "'")
                End If
            End If

            ' Null or empty series are given the text "(Sin Serie)" so they show in the combo.
            For Each dr As DataRow In iSeriesList.Select("Series is null or Series = ''")
                dr("Series") = "(Sin Serie)"
            Next

            cboSerie.DataSource = iSeriesList
            cboSerie.ValueMember = "num_doc"
            cboSerie.DisplayMember = "Series"

            ' Applies the operation-type filter to the freshly bound series table, because the
            ' handler does not run just from binding the series combo.
            cboOperationType_SelectedValueChanged(cboOperationType, New System.EventArgs)

        Catch ex As Exception
            MessageBox.Show("FC210010.LoadCombos: " & ex.Message)
        End Try
    End Sub
End Class
