' Provides a dialog in which the user picks an operation type and a series, and stores the book id
' of the chosen series for the caller. On first activation, LoadCombos fills both combos. The
' operation list is optionally limited by ViewOperation. The series table may be replaced by the
' series assigned to the current login. Changing the operation type filters the series table's
' default view. btnContinue checks the choices, stores the series row's bookid in m_OperationBook
' and closes the form with DialogResult OK, so OperationBook is meaningful only after that result.
Imports System.Windows.Forms
Imports DevExpress.Utils
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports System.Drawing
Imports System.Data
Imports System.Collections.Generic


Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Extensions
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasCoreControls
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms.Controls.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.EVRERA.GLOBAL

Partial Public Class FC210010
    Inherits eBookGeneralRibbonForm

#Region "Variables Locales"

    ''' <summary>
    ''' Set only by btnContinue_Click from the "bookid" column of the selected series row; it keeps
    ''' whatever value it had if the dialog is closed any other way.
    ''' </summary>
    Private m_OperationBook As Integer

#End Region

#Region "Propiedades Publicas"

    Public Property OperationBook() As Integer
        Get
            Return m_OperationBook
        End Get
        Set(ByVal value As Integer)
            m_OperationBook = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the combo's display text rather than its value, so a series with no name reads "(Sin
    ''' Serie)" here.
    ''' </summary>
    Public ReadOnly Property Serie() As Object
        Get
            Return cboSerie.Text
        End Get
    End Property
    ''' <summary>
    ''' Inserted verbatim between the parentheses of an "in" row filter, so it must already be a
    ''' valid list in DataView expression syntax, for example 'A','B'.
    ''' </summary>
    Public Property ViewSeries() As String
    ''' <summary>
    ''' Comma-separated operation type Ids; each entry is compared exactly against Id.ToString, so
    ''' "1, 2" matches Id 1 but not Id 2 because of the leading space.
    ''' </summary>
    Public Property ViewOperation() As String

#End Region

#Region "Eventos"
    Private Sub FC210010_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' The bStart check makes the combo loading run on the first activation only, not every
        ' time the form regains focus.
        If bStart = True Then
            bStart = False
            If bEnableEvents = True Then
                Try
                    bEnableEvents = False
                    Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

                    FormNameBarStaticItem.Caption = Me.Name
                    LoadCombos()

                Catch ex As Exception
                    System.Windows.Forms.MessageBox.Show(String.Format("FC210010_Activated: {0}", ex.Message), _
                                                        "Error", _
                                                        System.Windows.Forms.MessageBoxButtons.OK, _
                                                        System.Windows.Forms.MessageBoxIcon.Error)

                Finally
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                    bEnableEvents = True
                End Try
            End If
        End If
    End Sub

    Private Sub cboOperationType_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboOperationType.SelectedValueChanged
        Try
            bEnableEvents = False
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

            If cboOperationType.DataSource IsNot Nothing Then
                With cboOperationType
                    Dim iOperation As Integer
                    ' Only a positive numeric selection applies a filter; otherwise the series
                    ' view keeps its previous RowFilter.
                    If .SelectedValue IsNot Nothing AndAlso IsNumeric(.SelectedValue) = True AndAlso CInt(.SelectedValue) > 0 Then
                        iOperation = CInt(.SelectedValue)
                        ' When this handler fires before cboSerie has been bound, nothing is
                        ' filtered; LoadCombos calls it again once the series table is in place.
                        If (cboSerie.DataSource IsNot Nothing AndAlso _
                            GetType(DataTable).Equals(cboSerie.DataSource.GetType) = True) Then
                            If Not String.IsNullOrEmpty(ViewSeries) AndAlso ViewSeries.Trim <> "" Then
                                ' With iOperation 3 and ViewSeries 'A','B', the filter becomes
                                ' "operationtype = 3 and Series in ('A','B')".
                                CType(cboSerie.DataSource, DataTable).DefaultView.RowFilter = "operationtype = " & iOperation & _
                                                                                           " and Series in (" & ViewSeries & ")"
                            Else
                                CType(cboSerie.DataSource, DataTable).DefaultView.RowFilter = "operationtype = " & iOperation
                            End If
                        End If
                    End If
                End With
            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(String.Format("cboOperationType_SelectedValueChanged: {0}", ex.Message), _
                                                "Error", _
                                                System.Windows.Forms.MessageBoxButtons.OK, _
                                                System.Windows.Forms.MessageBoxIcon.Error)

        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
            bEnableEvents = True
        End Try
    End Sub
#End Region

#Region "Botones"

    Private Sub btnContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContinue.Click
        If (bEnableEvents = True) Then
            Try
                bEnableEvents = False
                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

                ' Both combos must be bound before any selection is checked; an unbound combo
                ' means the catalogs could not be loaded.
                If cboOperationType.DataSource IsNot Nothing AndAlso _
                    cboSerie.DataSource IsNot Nothing Then
                    If cboOperationType.SelectedValue IsNot Nothing AndAlso _
                        cboSerie.SelectedValue IsNot Nothing Then
                        ' If the selected series is not a DataRowView, nothing happens and the
                        ' form stays open with no message.
                        If cboSerie.SelectedItem IsNot Nothing AndAlso _
                            GetType(DataRowView).Equals(cboSerie.SelectedItem.GetType) = True Then

                            Dim operationType As New CLS_TipoComprobanteBAL
                            Dim item As New CLS_TipoComprobanteInfo
                            ' Reloads the chosen operation type so its TipoOperacion setting can
                            ' be checked before the dialog is accepted.
                            item = operationType.GetTipoComprobante(CInt(cboOperationType.SelectedValue))
                            If item.TipoOperacion = 0 Then
                                System.Windows.Forms.MessageBox.Show(String.Format("Debe configurar el tipo de operación"), _
                                                                     "Información", _
                                                                     System.Windows.Forms.MessageBoxButtons.OK, _
                                                                     System.Windows.Forms.MessageBoxIcon.Information)
                                ' Leaves the form open for another choice; the Finally block still
                                ' restores the cursor and re-enables events.
                                Return
                            End If

                            ' Reads bookid from the selected row itself; ValueMember is num_doc,
                            ' so SelectedValue would give a different column.
                            m_OperationBook = CInt(CType(cboSerie.SelectedItem, System.Data.DataRowView)("bookid"))
                            Me.DialogResult = System.Windows.Forms.DialogResult.OK
                            Me.Close()
                        End If
                    Else
                        System.Windows.Forms.MessageBox.Show("Debe elegir tanto el tipo de operación como la serie a utilizar.", _
                                                    "Importante", _
                                                    System.Windows.Forms.MessageBoxButtons.OK, _
                                                    System.Windows.Forms.MessageBoxIcon.Warning)
                    End If
                Else
                    System.Windows.Forms.MessageBox.Show("No es posible continuar, favor de revisar que tenga bien configurados los tipos de operación y la serie a utilizar.", _
                                                "Error", _
                                                System.Windows.Forms.MessageBoxButtons.OK, _
                                                System.Windows.Forms.MessageBoxIcon.Error)
                End If

            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show(String.Format("btnContinue_Click: {0}", ex.Message), _
                                                "Error", _
                                                System.Windows.Forms.MessageBoxButtons.OK, _
                                                System.Windows.Forms.MessageBoxIcon.Error)

            Finally
                Me.Cursor = System.Windows.Forms.Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

#End Region

    Private Sub LoadCombos()
        Try
            Dim bllOperationType As New CLS_TipoComprobanteBAL
            Dim blSerie As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL
            Dim dtSerie As System.Data.DataTable

            If Not String.IsNullOrEmpty(ViewOperation) AndAlso ViewOperation.Trim <> "" Then
                Dim listOperationType As New List(Of CLS_TipoComprobanteInfo)
                Dim listOperationFiltered As New List(Of CLS_TipoComprobanteInfo)
                listOperationType = bllOperationType.GetTiposComprobanteParaEmision()
                ' Entries are not trimmed, and the result keeps the order of the service list, not
                ' the order given in ViewOperation.
                Dim tiposFiltred = ViewOperation.Split(","c)
                For Each _operation In listOperationType
                    For Each _viewOperation In tiposFiltred
                        If _viewOperation = _operation.Id.ToString Then
                            listOperationFiltered.Add(_operation)
                            ' Stops at the first match, so an Id listed twice in ViewOperation is
                            ' still added only once.
                            Exit For
                        End If
                    Next
                Next

                cboOperationType.DataSource = listOperationFiltered
            Else
                cboOperationType.DataSource = bllOperationType.GetTiposComprobanteParaEmision()
            End If

            ' Id is the value that the series filter compares against the table's operationtype
            ' column.
            cboOperationType.ValueMember = "Id"
            cboOperationType.DisplayMember = "Descripcion"

            dtSerie = blSerie.GetSeriesTable

            Dim userSerieBAL As CLS_UserSerieBAL
            ' A non-empty header table name for the "eFact_UserSerie" book is the condition for
            ' trying per-user series assignments.
            Dim existeCatalogoAsignacion As String = New CLS_Book().GetBook("eFact_UserSerie").HeaderTableName

            If Not String.IsNullOrEmpty(existeCatalogoAsignacion) Then
                userSerieBAL = New CLS_UserSerieBAL

                ' The "0=0" filter asks for all assignments; only when at least one exists is the
                ' full series table replaced by the user's own series.
                If userSerieBAL.GetUserSerie("0=0").Count > 0 Then
                    ' Single quotes in the login are doubled so the value stays a single literal
                    ' inside the filter string.
                    dtSerie = userSerieBAL.GetUserSerieAsDataTable(String.Concat("us.AsignadoAUsuario='", Replace(gUsuario.Login, "'", "''"), "'"))
                End If
            End If

            ' Rows with a null or empty Series get a visible label. A ViewSeries filter then has
            ' to use "(Sin Serie)" to match those rows.
            For Each row In dtSerie.Select("Series is null or Series = ''")
                row("Series") = "(Sin Serie)"
            Next

            ' The table must contain the operationtype, Series, num_doc and bookid columns that
            ' the filter, the bindings and btnContinue_Click read.
            cboSerie.DataSource = dtSerie
            cboSerie.ValueMember = "num_doc"
            cboSerie.DisplayMember = "Series"
            ' Applies the filter for the operation type that is selected right after binding,
            ' because its change event may have fired before cboSerie had a table.
            cboOperationType_SelectedValueChanged(cboOperationType, New EventArgs)

        Catch ex As Exception
            ' Errors are only shown to the user, so a failed load leaves the combos partly bound
            ' or empty; btnContinue_Click then reports that the configuration must be checked.
            Dim msgErr As String = "FC210010.LoadCombos: " & ex.Message
            MessageBox.Show(msgErr)
        End Try
    End Sub

End Class
