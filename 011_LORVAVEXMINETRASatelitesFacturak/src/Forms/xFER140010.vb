' Lets a user assign grouping folders to logins. Users come from a help table, groupings come from
' subfolders named AGRUPACION_* under the configured import input directory, and existing
' assignments come from the business layer. All edits happen in the in-memory list
' ListaUsuarioAgrupacion, which the check list box handler changes for the selected user and the
' Save button writes back. The bEnableEvents flag gates the load sequence and ActualizarListas, so
' re-checking items does not run before the list and controls are ready.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports System.IO

Namespace Forms
Public Class xFER140010
    ''' <summary>
    ''' Users table bound to UsersListBoxControl. Its "login" column is both the display and the
    ''' value member, and Save walks its rows to clear each user's stored assignments.
    ''' </summary>
    Dim dtUsuarios As DataTable
    Dim UsuarioAgrupacionBAL As CLS_UsuarioAgrupacion_BAL
    ''' <summary>
    ''' Pending assignments for every user, not just the selected one. Save persists exactly this
    ''' list.
    ''' </summary>
    Dim ListaUsuarioAgrupacion As List(Of CLS_UsuarioAgrupacion_Info)
    ''' <summary>
    ''' Groupings parsed from folders. This list is the check list box's data source, so its indexes
    ''' match the item indexes.
    ''' </summary>
    Dim ListAgrupation As List(Of CLS_Agrupaciones_Info)

    ''' <summary>
    ''' The load steps run only when bEnableEvents is already set, and the flag is cleared while
    ''' they run. Users and groupings are bound before InitData, which needs the BAL created here
    ''' and calls ActualizarListas. The Finally block leaves the flag set even after an error.
    ''' </summary>
    Private Sub xFER140010_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            If bEnableEvents Then
                bEnableEvents = False
                UsuarioAgrupacionBAL = New CLS_UsuarioAgrupacion_BAL
                ListarUsuarios()
                ListarBuzones()
                InitData()
            End If
        Catch ex As Exception
            MessageBox.Show($"{NameOf(xFER140010_Load)}: {ex.Message}", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            bEnableEvents = True
        End Try
    End Sub

    ''' <summary>
    ''' Replaces stored assignments. It first deletes by IdUsuario for each user in dtUsuarios, then
    ''' saves every entry in the in-memory list, so a user with no entries ends up with none stored.
    ''' An exception stops the loop where it occurs and shows the message; deletes and saves already
    ''' made stay in place.
    ''' </summary>
    Private Sub SaveBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        Try
            For Each DRUsuarios As DataRow In dtUsuarios.Rows
                UsuarioAgrupacionBAL.Delete(New CLS_UsuarioAgrupacion_Info With {.IdUsuario = CType(DRUsuarios("LOGIN".ToLower()), String)})
            Next
            For Each _UsuarioAgrupacion_Info_ItemCheck As CLS_UsuarioAgrupacion_Info In ListaUsuarioAgrupacion
                UsuarioAgrupacionBAL.Save(_UsuarioAgrupacion_Info_ItemCheck)
            Next
            MessageBox.Show("La información se guardó correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show($"{NameOf(SaveBarButtonItem_ItemClick)}: {ex.Message}", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds ListAgrupation from disk on every call, both at load and from ActualizarListas on
    ''' each user change. If the setting or the directory is missing, only a message is shown, and
    ''' ListAgrupation and the data source keep their previous values.
    ''' </summary>
    Sub ListarBuzones()
        Try
            Dim _CLS_GeneralconfigBAL As New CLS_GeneralConfigBAL
            Dim _CLS_GeneralConfigInfo As CLS_GeneralConfigInfo = _CLS_GeneralconfigBAL.LoadGeneralConfiguracion()
            AgrupationCheckedListBoxControl.ValueMember = "Id"
            AgrupationCheckedListBoxControl.DisplayMember = "Descripcion"
            If _CLS_GeneralConfigInfo IsNot Nothing AndAlso Not String.IsNullOrEmpty(_CLS_GeneralConfigInfo.ImportInputDirectory.Trim()) Then
                If Directory.Exists(_CLS_GeneralConfigInfo.ImportInputDirectory.Trim()) Then
                    Dim ListSubDirectories As String() = Directory.GetDirectories(_CLS_GeneralConfigInfo.ImportInputDirectory.Trim(), "AGRUPACION_*")
                    ListAgrupation = New List(Of CLS_Agrupaciones_Info)
                    For Each SubDirectory As String In ListSubDirectories
                        ' Folder names that fail to parse come back as Nothing and are left out of
                        ' the list.
                        Dim _CLS_Agrupaciones_Info As CLS_Agrupaciones_Info = GetDirectoryGroupId(SubDirectory)
                        If _CLS_Agrupaciones_Info IsNot Nothing Then
                            ListAgrupation.Add(_CLS_Agrupaciones_Info)
                        End If
                    Next
                    AgrupationCheckedListBoxControl.DataSource = ListAgrupation
                Else
                    MessageBox.Show("El directorio de entrada no existe.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Else
                MessageBox.Show("Configure el directorio de entrada.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            MessageBox.Show($"{NameOf(ListarBuzones)}: {ex.Message}", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Binds only when the table has at least one row. An empty or missing table leaves the list
    ''' box unbound, and ActualizarListas then skips checking items.
    ''' </summary>
    Sub ListarUsuarios()
        Try
            Dim _CLS_User As New CLS_User
            dtUsuarios = _CLS_User.GetSimpleHelpTable()
            If dtUsuarios IsNot Nothing AndAlso dtUsuarios.Rows.Count > 0 Then
                UsersListBoxControl.DataSource = dtUsuarios
                ' "LOGIN".ToLower() yields "login", the column name used for both members here and
                ' by Save.
                UsersListBoxControl.DisplayMember = "LOGIN".ToLower()
                UsersListBoxControl.ValueMember = "LOGIN".ToLower()
            End If
        Catch ex As Exception
            MessageBox.Show($"{NameOf(ListarUsuarios)}: {ex.Message}", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Turns a folder name into a grouping: the second underscore-separated part is the numeric Id,
    ''' and the third part, if present, is appended to the description. For example,
    ''' AGRUPACION_12_Norte gives Id "12" and Descripcion "[12] Norte", AGRUPACION_7 gives "7" for
    ''' both, AGRUPACION_-3 gives "0", and AGRUPACION_5_Zona_Sur keeps only "Zona".
    ''' </summary>
    Private Function GetDirectoryGroupId(Directory As String) As CLS_Agrupaciones_Info
        Try
            Dim _DirectoryInfo As New DirectoryInfo(Directory)
            If _DirectoryInfo.Exists Then
                ' The prefix test is case-insensitive because the name is upper-cased before its
                ' first 11 characters are compared.
                If _DirectoryInfo.Name.ToUpper().Substring(0, $"AGRUPACION_".Length) = $"AGRUPACION_" Then
                    Dim nameDir As String() = _DirectoryInfo.Name.Split("_"c)
                    Dim _CLS_Agrupaciones_Info As New CLS_Agrupaciones_Info
                    If nameDir.Length >= 2 Then
                        _CLS_Agrupaciones_Info.Id = CStr(If(CInt(nameDir(1).Trim()) > 0, CInt(nameDir(1).Trim()), 0))
                        _CLS_Agrupaciones_Info.Descripcion = CStr(If(CInt(nameDir(1).Trim()) > 0, CInt(nameDir(1).Trim()), 0))
                    End If
                    If nameDir.Length >= 3 Then
                        _CLS_Agrupaciones_Info.Descripcion = $"[{_CLS_Agrupaciones_Info.Descripcion}] {nameDir(2).Trim()}"
                    End If
                    Return _CLS_Agrupaciones_Info
                End If
            End If
        Catch ex As Exception

        End Try
        ' Reached for a missing folder or a wrong prefix, and also when the empty Catch swallows
        ' an error, such as CInt failing on a non-numeric second part.
        Return Nothing
    End Function
    ''' <summary>
    ''' Falls back to an empty list when the BAL returns Nothing, so the check handler can add
    ''' entries without a null check. It sets bEnableEvents itself because Load cleared it, and
    ''' ActualizarListas does nothing while the flag is False.
    ''' </summary>
    Private Sub InitData()
        Try
            ListaUsuarioAgrupacion = UsuarioAgrupacionBAL.getEntityObject
            If ListaUsuarioAgrupacion Is Nothing Then
                ListaUsuarioAgrupacion = New List(Of CLS_UsuarioAgrupacion_Info)
            End If
            bEnableEvents = True
            ActualizarListas()
        Catch ex As Exception
            MessageBox.Show($"{NameOf(ListarUsuarios)}: {ex.Message}", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the in-memory list in step with the check boxes for the selected user. Checking adds
    ''' one entry with Id 0 unless that grouping and user pair already exists, which also stops the
    ''' checks made by ActualizarListas from adding duplicates. Unchecking removes every matching
    ''' entry.
    ''' </summary>
    Private Sub AgrupationCheckedListBoxControl_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles AgrupationCheckedListBoxControl.ItemCheck
        Try
            If e.State = CheckState.Checked Then
                If Not ListaUsuarioAgrupacion.Exists(Function(x) x.IdAgrupacion = AgrupationCheckedListBoxControl.GetItemValue(e.Index) And x.IdUsuario = UsersListBoxControl.SelectedValue.ToString()) Then
                    ListaUsuarioAgrupacion.Add(New CLS_UsuarioAgrupacion_Info With {.Id = 0, .IdAgrupacion = CInt(AgrupationCheckedListBoxControl.GetItemValue(e.Index)), .NombreAgrupacion = CStr(AgrupationCheckedListBoxControl.GetDisplayItemValue(e.Index)), .IdUsuario = UsersListBoxControl.SelectedValue.ToString()})
                End If
            Else
                ListaUsuarioAgrupacion.RemoveAll(Function(x) x.IdAgrupacion = AgrupationCheckedListBoxControl.GetItemValue(e.Index) And x.IdUsuario = UsersListBoxControl.SelectedValue.ToString())
            End If
        Catch ex As Exception
            MessageBox.Show($"{NameOf(AgrupationCheckedListBoxControl_ItemCheck)}: {ex.Message}", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Each selection change rescans the folders and reapplies the checks for the newly selected
    ''' user.
    ''' </summary>
    Private Sub UsersListBoxControl_SelectedIndexChanged(sender As Object, e As EventArgs) Handles UsersListBoxControl.SelectedIndexChanged
        ActualizarListas()
    End Sub
    ''' <summary>
    ''' Checks each grouping the selected user has in the in-memory list, matching the grouping Id
    ''' to its index in ListAgrupation. It only sets items to checked and never clears a check.
    ''' </summary>
    Private Sub ActualizarListas()
        Try
            If bEnableEvents Then
                ListarBuzones()
                ' Rows.count is late-bound on the data source. The guard requires that users are
                ' bound and that groupings were loaded at least once.
                If UsersListBoxControl IsNot Nothing AndAlso UsersListBoxControl.DataSource IsNot Nothing AndAlso UsersListBoxControl.DataSource.Rows.count > 0 AndAlso ListAgrupation IsNot Nothing Then
                    ListaUsuarioAgrupacion.ForEach(Sub(item As CLS_UsuarioAgrupacion_Info)
                                                       If item.IdUsuario = UsersListBoxControl.SelectedValue.ToString() Then
                                                           For Index = 0 To ListAgrupation.Count - 1
                                                               If ListAgrupation(Index).Id = item.IdAgrupacion Then
                                                                   AgrupationCheckedListBoxControl.SetItemChecked(Index, True)
                                                               End If
                                                           Next
                                                       End If
                                                   End Sub)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show($"{NameOf(ActualizarListas)}: {ex.Message}", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
End Namespace
