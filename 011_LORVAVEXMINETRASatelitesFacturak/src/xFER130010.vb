' A screen for assigning invoicing series and branches (sucursales) to users, open only to users
' whose level is 1. On load it checks that two book configurations give header table names, then
' fills the user list and the two checked lists. Selecting a user reloads that user's stored
' assignments as check marks. Saving deletes all of the user's assignments and re-inserts the
' checked ones, then reruns the select handler so the lists show what was stored. Check marks are
' set by position, so item order in each checked list must match the order of SeriesInfo and
' SucursalesInfo.
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.PROCNASA

Public Class xFER130010

   Dim estaCargando As Boolean = True
   Dim seGuardo As Boolean
   Dim indiceUsuario As Integer = 0
   Dim respondioCancelar As Boolean = False
   Dim ultimoUsuarioGuardado As String
   ''' <summary>
   ''' Login chosen by the last select; saving is refused while it is Nothing or empty.
   ''' </summary>
   Dim usuarioSeleccionado As String
   Dim dtUsuarios As New DataTable
   ''' <summary>
   ''' Order here equals item index in SeriesCheckedListBoxControl, because ListarSeries adds items
   ''' in list order and the select handler checks items by position.
   ''' </summary>
   Dim SeriesInfo As New List(Of CLS_SerieInfo)
   Dim SucursalesInfo As New List(Of CLS_SurcursalInfo)
   ''' <summary>
   ''' Binds only when the help table has rows; login is both display and value member, so
   ''' SelectedValue yields the login string.
   ''' </summary>
   Sub ListarUsuarios()
      Dim us As New CLS_User
      dtUsuarios = us.GetSimpleHelpTable
      If Not dtUsuarios Is Nothing Then
         If dtUsuarios.Rows.Count > 0 Then
            UsersListBoxControl.DataSource = dtUsuarios
            UsersListBoxControl.DisplayMember = "login"
            UsersListBoxControl.ValueMember = "login"
         End If
      End If
   End Sub

   ''' <summary>
   ''' Items are appended, not cleared first, so a second call would duplicate entries and break
   ''' index alignment with SeriesInfo.
   ''' </summary>
   Sub ListarSeries()
      Dim serieBol As New CLS_SerieBAL
      SeriesInfo = serieBol.GetSeries()
      If Not SeriesInfo Is Nothing Then
         For Each serie As CLS_SerieInfo In SeriesInfo
            SeriesCheckedListBoxControl.Items.Add(serie.Serie)
         Next
      End If
   End Sub

   ''' <summary>
   ''' Adds branch names in SucursalesInfo order, with the same append-only rule as ListarSeries.
   ''' </summary>
   Sub ListarSucursales()
      Dim sucursalBol As New CLS_SucursalBAL
      SucursalesInfo = sucursalBol.GetSucursales()
      If Not SucursalesInfo Is Nothing Then
         For Each sucursal As CLS_SurcursalInfo In SucursalesInfo
            SucursalesCheckedListBoxControl.Items.Add(sucursal.Nombre)
         Next
      End If
   End Sub

   ''' <summary>
   ''' Looks up the logged-in user by initials; only level 1 counts as admin, and when no user is
   ''' found the function ends without Return and yields the default False.
   ''' </summary>
   Function UserIsAdmin() As Boolean
      Dim busUser As New CLS_User()
      Dim infoUser As New CLS_UserInfo()

      infoUser = busUser.GetUser(gUsuario.Iniciales)

      If Not infoUser Is Nothing Then
         If infoUser.Level = 1 Then
            Return True
         Else
            Return False
         End If
      Else

      End If

   End Function

   Private Sub xFER130010_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
      FormNameBarStaticItem.Caption = Me.Name
      ' Validar si existe el book
      Dim busBook As New CLS_Book
      ' Both books must resolve to non-empty header table names before anything is listed or
      ' editable.
      Dim bookInfo As CLS_BookInfo = busBook.GetBook("eFact_UserSerie")

      Dim tablaUserSerie As String = bookInfo.HeaderTableName

      bookInfo = busBook.GetBook("eFact_UserSucursal")
      Dim tablaUserSucursal As String = bookInfo.HeaderTableName
      If Not String.IsNullOrEmpty(tablaUserSerie) AndAlso
         Not String.IsNullOrEmpty(tablaUserSucursal) Then
         ' Validar que la persona que
         ' se logueo tenga permisos de administrador
         If UserIsAdmin() Then
            ' Poblar grids 
            ListarUsuarios()
            estaCargando = False
            ListarSeries()
            ListarSucursales()
            ' Loads check marks for whichever user the list selected after binding.
            SelectBarButtonItem.PerformClick()
         Else
            MessageBox.Show("Este usuario (" & gUsuario.Login & ") no es Administrador, " &
                            "no tiene permisos para configurar.", "Sin Permisos",
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' With both buttons disabled the screen can show data but cannot load or save
            ' assignments.
            SelectBarButtonItem.Enabled = False
            GuardarBarButtonItem.Enabled = False
         End If
      Else
         MessageBox.Show("El sistema no cuenta con esta configuración, " &
                         "contacte a su administrador de sistema para " &
                         "su actualización.", "Sin Configuración",
                         MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
         SelectBarButtonItem.Enabled = False
         GuardarBarButtonItem.Enabled = False
      End If
   End Sub

   Private Sub UsersListBoxControl_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UsersListBoxControl.SelectedValueChanged
      ' Every selection change reloads the check marks, so unsaved edits for the previous user are
      ' discarded.
      SelectBarButtonItem.PerformClick()
   End Sub

   Private Sub SelectBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles SelectBarButtonItem.ItemClick
      Cursor.Current = Cursors.WaitCursor
      seGuardo = False
      Dim usuario As String = UsersListBoxControl.SelectedValue.ToString
      usuarioSeleccionado = usuario
      SeriesCheckedListBoxControl.Visible = True
      SucursalesCheckedListBoxControl.Visible = True
      TodosSeriesCheckEdit.Visible = True
      TodosSucursalesCheckEdit.Visible = True

      ' Actualizar grids con las relaciones a series y sucursales
      ' de este usuario
      Dim busUserSerie As New CLS_UserSerieBAL
      Dim busUserSucursal As New CLS_UserSucursalBAL
      ' Actualizar Series
      ' - Obtiene series asignadas al usuario
      Dim seriesDeUsuario As List(Of CLS_UserSerieInfo) = busUserSerie.GetUserSerie("AsignadoAUsuario='" & usuario.Replace("'", "''") & "'")
      ' - Itera sobre las series en SerieCheckedList
      ' validando las que están asignadas para marcarlas como checked
      Dim serieRow As Integer = 0
      Dim serieCheck As Integer = 0
      ' serieCheck counts assignments that do not match the current series; only when every
      ' assignment differs is the row unchecked. Example: the user has 3 assignments; series A
      ' matches one, giving 2 mismatches, so it stays checked; series B matches none, giving 3 =
      ' 3, so it is unchecked. With zero assignments, 0 = 0 unchecks every row, clearing marks
      ' left from the previous user.
      For Each serie As CLS_SerieInfo In SeriesInfo
         For Each userSerie In seriesDeUsuario
            ' - Nested loop, buscando las iteradas del primer ciclo
            '   con el resultado del query, lo asigna checked
            If serie.Serie = userSerie.Serie Then
               SeriesCheckedListBoxControl.SetItemChecked(serieRow, True)
            Else
               serieCheck += 1
            End If
         Next
         If seriesDeUsuario.Count = serieCheck Then
            SeriesCheckedListBoxControl.SetItemChecked(serieRow, False)
         End If
         serieRow += 1
         ' The counter is reset per row so mismatches from one series do not carry into the next.
         serieCheck = 0
      Next

      ' Actualizar Sucursales
      ' - Obtiene las sucursales asignadas
      Dim sucursalesDeUsuario As List(Of CLS_UserSucursalInfo) = busUserSucursal.GetUserSucursal("AsignadoAUsuario='" & usuario.Replace("'", "''") & "'")

      ' - Itera sobre las sucursales en SucursalesCheckedList
      ' validando las que están asignadas para marcarlas como checked
      Dim sucursalRow As Integer = 0
      Dim sucursalCheck As Integer = 0
      ' Same positional matching as for series, comparing the branch name with the assignment's
      ' Sucursal.
      For Each sucursal As CLS_SurcursalInfo In SucursalesInfo
         For Each userSucursal In sucursalesDeUsuario
            ' - Nested loop, buscando las iteradas del primer ciclo
            '   con el resultado del query, lo asigna checked
            If sucursal.Nombre = userSucursal.Sucursal Then
               SucursalesCheckedListBoxControl.SetItemChecked(sucursalRow, True)
            Else
               sucursalCheck += 1
            End If
         Next
         If sucursalesDeUsuario.Count = sucursalCheck Then
            SucursalesCheckedListBoxControl.SetItemChecked(sucursalRow, False)
         End If
         sucursalRow += 1
         sucursalCheck = 0
      Next
      Cursor.Current = Cursors.Default
   End Sub

   Private Sub GuardarBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles GuardarBarButtonItem.ItemClick
      Try
         ' And evaluates both sides. The checked lists become visible only after a select has run,
         ' so this also requires that a user was loaded.
         If Not String.IsNullOrEmpty(usuarioSeleccionado) And SeriesCheckedListBoxControl.Visible Then
            ' Guarda los que están checked y elimina cualquier
            ' otro que no esté checked
            ' === Series ===
            ' - Limpia relación del usuario a todas sus series antes de guardar
            Dim busUserSerie As New CLS_UserSerieBAL()
            ' Delete-then-insert: if a later Save throws, the deletions are already done and only
            ' the items saved before the error remain.
            busUserSerie.DeleteByUser("AsignadoAUsuario='" & usuarioSeleccionado.Replace("'", "''") & "'")
            ' - Guarda de nuevo las que quedaron checked en el listbox
            For Each item As CheckedListBoxItem In SeriesCheckedListBoxControl.CheckedItems
               Dim infoUserSerie As New CLS_UserSerieInfo()
               infoUserSerie.Usuario = usuarioSeleccionado
               ' The item value is the series text that ListarSeries added, so the stored value
               ' matches CLS_SerieInfo.Serie on the next load.
               infoUserSerie.Serie = CStr(item.Value)
               busUserSerie.Save(infoUserSerie)
            Next

            ' === Sucursales ===
            ' - Limpia relación del usuario a todas sus sucursales antes de guardar
            Dim busUserSucursal As New CLS_UserSucursalBAL()
            ' Same delete-then-insert sequence for branches, keyed by the same quoted login.
            busUserSucursal.DeleteByUser("AsignadoAUsuario='" & usuarioSeleccionado.Replace("'", "''") & "'")
            ' - Guarda de nuevo las que quedaron checked en el listbox
            Dim sucursalesSeleccionadas As New List(Of String)
            For Each item As CheckedListBoxItem In SucursalesCheckedListBoxControl.CheckedItems
               Dim infoUserSucursal As New CLS_UserSucursalInfo()
               infoUserSucursal.Usuario = usuarioSeleccionado
               ' The item value is the branch name from ListarSucursales, matched against Sucursal
               ' when the user is reloaded.
               infoUserSucursal.Sucursal = CStr(item.Value)
               busUserSucursal.Save(infoUserSucursal)
               sucursalesSeleccionadas.Add(item.Value.ToString)
            Next

            MessageBox.Show("La información se guardó correctamente para el usuario " & usuarioSeleccionado, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

         Else
            MessageBox.Show("Debe seleccionar algún usuario antes de guardar", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
         End If
      Catch ex As Exception
         MessageBox.Show("Error al Guardar: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
      Finally
         ' Finally runs after success, error or no selection, and the forced select rereads
         ' storage so the lists reflect what was actually persisted.
         seGuardo = True
         ultimoUsuarioGuardado = usuarioSeleccionado

         SelectBarButtonItem.PerformClick()
      End Try
   End Sub

   Private Sub UsersListBoxControl_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UsersListBoxControl.DoubleClick
      SelectBarButtonItem.PerformClick()
   End Sub

   Private Sub TodosSeriesCheckEdit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TodosSeriesCheckEdit.CheckedChanged
      ' Toggling off unchecks every item, including ones checked individually.
      If TodosSeriesCheckEdit.Checked Then
         SeriesCheckedListBoxControl.CheckAll()
      Else
         SeriesCheckedListBoxControl.UnCheckAll()
      End If
   End Sub

   Private Sub TodosSucursalesCheckEdit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TodosSucursalesCheckEdit.CheckedChanged
      ' Same all-or-nothing toggle for branches; changes are kept only when Guardar is clicked.
      If TodosSucursalesCheckEdit.Checked Then
         SucursalesCheckedListBoxControl.CheckAll()
      Else
         SucursalesCheckedListBoxControl.UnCheckAll()
      End If
   End Sub
End Class
