' Lets an administrator assign each user a set of series and branches (sucursales) on a DevExpress
' ribbon form. On load it requires two configured books and an administrator login, then fills the
' user list and the two checklists and runs the select button. Selecting a user reads that user's
' stored series and branch rows and ticks checklist items by position, so each checklist must be
' filled in the same order as its backing list. Saving deletes all of the user's rows, inserts one
' row per ticked item, and then reselects the user to refresh the checkmarks.
Imports System.Windows.Forms
Imports LORVAVEX.PROCNASA.GLOBAL

Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects

Imports DevExpress.XtraEditors

Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer


Imports System.Data
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.PROCNASA

Public Class xFER130010
    Inherits eBookGeneralRibbonForm

    Dim estaCargando As Boolean = True
    Dim seGuardo As Boolean
    Dim indiceUsuario As Integer = 0
    Dim respondioCancelar As Boolean = False
    Dim ultimoUsuarioGuardado As String
    Dim usuarioSeleccionado As String
    Dim dtUsuarios As New DataTable
    ''' <summary>
    ''' Filled in the same order as SeriesCheckedListBoxControl's items, so an index into this list
    ''' is also the index of the matching checklist item.
    ''' </summary>
    Dim SeriesInfo As New List(Of CLS_SerieInfo)
    ''' <summary>
    ''' Same index-for-index pairing with SucursalesCheckedListBoxControl.
    ''' </summary>
    Dim SucursalesInfo As New List(Of CLS_SurcursalInfo)

    Sub ListarUsuarios()
        Dim usrBO As New CLS_User
        dtUsuarios = usrBO.GetSimpleHelpTable
        ' The list is bound only when rows exist, so an empty result leaves the list box without a
        ' data source.
        If Not dtUsuarios Is Nothing AndAlso dtUsuarios.Rows.Count > 0 Then
            UsersListBoxControl.DataSource = dtUsuarios
            UsersListBoxControl.DisplayMember = "login"
            UsersListBoxControl.ValueMember = "login"
        End If
    End Sub

    Sub ListarSeries()
        Dim bo As New CLS_SerieBAL
        SeriesInfo = bo.GetSeries
        If Not SeriesInfo Is Nothing Then
            ' Each series name is added in list order, which keeps checklist indexes aligned with
            ' SeriesInfo.
            For Each serie In SeriesInfo
                SeriesCheckedListBoxControl.Items.Add(serie.Serie)
            Next
        End If
    End Sub

    Sub ListarSucursales()
        Dim bo As New CLS_SucursalBAL
        SucursalesInfo = bo.GetSucursales
        If Not SucursalesInfo Is Nothing Then
            For Each sucursal In SucursalesInfo
                SucursalesCheckedListBoxControl.Items.Add(sucursal.Nombre)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the logged-in user's record has Level 1; a missing record leaves
    ''' result at its default False.
    ''' </summary>
    Function UserIsAdmin() As Boolean
        Dim userBO As New CLS_User
        Dim userInfo As New CLS_UserInfo
        Dim result As Boolean

        userInfo = userBO.GetUser(gUsuario.Iniciales)

        If Not userInfo Is Nothing Then
            If userInfo.Level = 1 Then
                result = True
            Else
                result = False
            End If
        End If

        Return result
    End Function

    Private Sub xFER130010_Load(sender As Object, e As EventArgs) Handles Me.Load
        FormNameBarStaticItem.Caption = Me.Name

        Dim Book As New CLS_Book

        Dim eFact_UserSerie As String = Book.GetBook("eFact_UserSerie").HeaderTableName
        Dim eFact_UserSucursal As String = Book.GetBook("eFact_UserSucursal").HeaderTableName

        ' Both book header table names must be non-empty; otherwise the select and save buttons
        ' are disabled and nothing is listed.
        If Not String.IsNullOrEmpty(eFact_UserSerie) _
            AndAlso Not String.IsNullOrEmpty(eFact_UserSucursal) Then

            If UserIsAdmin() Then

                ListarUsuarios()
                estaCargando = False
                ListarSeries()
                ListarSucursales()

                ' Shows the assignments of whichever user is selected after binding, so the
                ' checklists start out populated.
                SelectBarButtonItem.PerformClick()
            Else
                MessageBox.Show("Este usuario (" & gUsuario.Login & ") no es Administrador, no tiene permisos para configurar.", "Sin Permisos", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                SelectBarButtonItem.Enabled = False
                GuardarBarButtonItem.Enabled = False
            End If
        Else
            MessageBox.Show("El sistema no cuenta con esta configuración, contacte a su administrador de sistema para su actualización.", "Sin Configuración", MessageBoxButtons.OK, MessageBoxIcon.Warning)

            SelectBarButtonItem.Enabled = False
            GuardarBarButtonItem.Enabled = False
        End If


    End Sub

    Private Sub UsersListBoxControl_SelectedValueChanged(sender As System.Object, e As System.EventArgs) Handles UsersListBoxControl.SelectedValueChanged
        ' Reloads the checkmarks from storage on every selection change, so unsaved ticks for the
        ' previous user are discarded.
        SelectBarButtonItem.PerformClick()
    End Sub

    Private Sub SelectBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SelectBarButtonItem.ItemClick
        Cursor.Current = Cursors.WaitCursor
        seGuardo = False
        ' Also sets the user that a later save writes to.
        usuarioSeleccionado = UsersListBoxControl.SelectedValue.ToString

        SeriesCheckedListBoxControl.Visible = True
        SucursalesCheckedListBoxControl.Visible = True
        TodosSeriesCheckEdit.Visible = True
        TodosSucursalesCheckEdit.Visible = True

        'Verificar series
        Dim serieBO As New CLS_UserSerieBAL
        Dim sucursalBO As New CLS_UserSucursalBAL

        ' Single quotes in the login are doubled so they stay inside the SQL-style filter literal.
        Dim usersSeriesInfo As List(Of CLS_UserSerieInfo) _
            = serieBO.GetUserSerie("AsignadoAUsuario='" + usuarioSeleccionado.Replace("'", "''") + "'")

        Dim contador As Integer = 0

        Dim internalcontador As Integer = 0

        ' For each series, the inner loop counts stored rows that don't match it. If every row
        ' fails to match, the item is unticked. Example: series [A, B, C] with stored rows [B]
        ' gives A count 1 = 1 (untick index 0), B matched (tick index 1), C count 1 = 1 (untick
        ' index 2). With no stored rows, 0 = 0 unticks every item.
        For Each serieinf As CLS_SerieInfo In SeriesInfo
            For Each userserieinf As CLS_UserSerieInfo In usersSeriesInfo
                If serieinf.Serie = userserieinf.Serie Then
                    SeriesCheckedListBoxControl.SetItemChecked(contador, True)
                Else
                    internalcontador = internalcontador + 1
                End If
            Next
            If usersSeriesInfo.Count = internalcontador Then
                SeriesCheckedListBoxControl.SetItemChecked(contador, False)
            End If
            contador = contador + 1
            ' Reset so each series is compared against the full set of stored rows.
            internalcontador = 0
        Next

        Dim usersSucursalesInfo As List(Of CLS_UserSucursalInfo) _
            = sucursalBO.GetUserSucursal("AsignadoAUsuario='" + usuarioSeleccionado.Replace("'", "''") + "'")

        Dim contSucursal As Integer = 0

        Dim internalContSucursal As Integer = 0

        ' Same matching as for series, comparing branch names with the Sucursal column.
        For Each sucInf As CLS_SurcursalInfo In SucursalesInfo

            For Each usrSucInf As CLS_UserSucursalInfo In usersSucursalesInfo

                If sucInf.Nombre = usrSucInf.Sucursal Then

                    SucursalesCheckedListBoxControl.SetItemChecked(contSucursal, True)

                Else
                    internalContSucursal = internalContSucursal + 1
                End If

            Next

            If usersSucursalesInfo.Count = internalContSucursal Then
                SucursalesCheckedListBoxControl.SetItemChecked(contSucursal, False)
            End If

            contSucursal = contSucursal + 1
            internalContSucursal = 0

        Next

        Cursor.Current = Cursors.Default

    End Sub

    Private Sub GuardarBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles GuardarBarButtonItem.ItemClick
        Try
            ' Saving requires a chosen user and visible checklists, which become visible only
            ' after the select handler has run.
            If Not String.IsNullOrEmpty(usuarioSeleccionado) _
                And SeriesCheckedListBoxControl.Visible Then
                Dim seriBO As New CLS_UserSerieBAL
                ' Existing rows are removed first, so the saved set becomes exactly the items
                ' currently ticked; an unticked item drops its assignment.
                seriBO.DeleteByUser("AsignadoAUsuario='" + usuarioSeleccionado.Replace("'", "''") + "'")

                For Each chk As DevExpress.XtraEditors.Controls.CheckedListBoxItem In SeriesCheckedListBoxControl.CheckedItems
                    Dim userSerie As New CLS_UserSerieInfo
                    userSerie.Usuario = usuarioSeleccionado
                    ' The item value is the series name that ListarSeries added.
                    userSerie.Serie = chk.Value
                    seriBO.Save(userSerie)
                Next

                Dim sucursaBO As New CLS_UserSucursalBAL
                ' Branches are replaced the same way, independently of the series step above.
                sucursaBO.DeleteByUser("AsignadoAUsuario='" + usuarioSeleccionado.Replace("'", "''") + "'")

                Dim sucursalesPermitidas As New List(Of String)

                For Each suc As DevExpress.XtraEditors.Controls.CheckedListBoxItem In SucursalesCheckedListBoxControl.CheckedItems
                    Dim userSucursal As New CLS_UserSucursalInfo
                    userSucursal.Usuario = usuarioSeleccionado
                    userSucursal.Sucursal = suc.Value
                    sucursaBO.Save(userSucursal)
                    sucursalesPermitidas.Add(suc.Value.ToString)
                Next

                MessageBox.Show("La información se guardó correctamente para el usuario " + usuarioSeleccionado, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("Debe seleccionar algún usuario antes de guardar", "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        Catch ex As Exception
            ' A failure part-way leaves only the rows deleted or saved before it; the Finally
            ' block below then shows what was actually stored.
            MessageBox.Show("Error al Guardar: " + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            seGuardo = True
            ultimoUsuarioGuardado = usuarioSeleccionado
            ' Reselecting re-reads storage, so the checkmarks reflect the saved state even after
            ' an error.
            SelectBarButtonItem.PerformClick()
        End Try

    End Sub

    Private Sub UsersListBoxControl_DoubleClick(sender As System.Object, e As System.EventArgs) Handles UsersListBoxControl.DoubleClick
        SelectBarButtonItem.PerformClick()
    End Sub

    ''' <summary>
    ''' Ticks or unticks every series in the list only; nothing is stored until Guardar is clicked.
    ''' </summary>
    Private Sub TodosSeriesCheckEdit_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles TodosSeriesCheckEdit.CheckedChanged
        If TodosSeriesCheckEdit.Checked Then
            SeriesCheckedListBoxControl.CheckAll()
        Else
            SeriesCheckedListBoxControl.UnCheckAll()
        End If
    End Sub

    Private Sub TodosSucursalesCheckEdit_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles TodosSucursalesCheckEdit.CheckedChanged
        If TodosSucursalesCheckEdit.Checked Then
            SucursalesCheckedListBoxControl.CheckAll()
        Else
            SucursalesCheckedListBoxControl.UnCheckAll()
        End If
    End Sub

End Class
