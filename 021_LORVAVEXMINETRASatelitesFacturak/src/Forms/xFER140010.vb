' Lets an operator assign users to groups, where each group is a subfolder named AGRUPACION_*
' under the configured import input directory. On load the form fills the user list and the group
' list, then reads the stored user-group links into ListaUsuarioAgrupacion. Selecting a user
' rebuilds the group list and checks that user's groups, and check or uncheck events edit the
' in-memory list. Saving deletes the stored links of every listed user and then writes the whole
' in-memory list back. The bEnableEvents flag holds back list refreshes while loading.
Imports System.Web.Services
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports DevExpress.XtraEditors.Controls
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.BusinessLayer
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak

Namespace Forms
Public Class xFER140010
    ''' <summary>
    ''' User table from CLS_User; Save also walks it to clear each user's stored links.
    ''' </summary>
    Dim dtUsuarios As DataTable
    Dim UsuarioAgrupacionBAL As CLS_UsuarioAgrupacion_BAL
    ''' <summary>
    ''' In-memory links for all users, not just the selected one; Save writes it out.
    ''' </summary>
    Dim ListaUsuarioAgrupacion As List(Of CLS_UsuarioAgrupacion_Info)
    ''' <summary>
    ''' Matches the checked list box item by item because it is the control's data source, so an
    ''' index here is the same item index there.
    ''' </summary>
    Dim ListAgrupation As List(Of CLS_Agrupaciones_Info)

    Private Sub xFER140010_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' The flag is cleared while loading so that selection changes raised while binding
            ' don't run ActualizarListas early. The Finally block sets it back even if loading
            ' fails.
            If bEnableEvents Then
                bEnableEvents = False
                UsuarioAgrupacionBAL = New CLS_UsuarioAgrupacion_BAL()
                ListarUsuarios()
                ListarBuzones()
                InitData()
            End If

        Catch ex As Exception
            MessageBox.Show($"xFER140010_Load: {ex.Message}", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            bEnableEvents = True
        End Try
    End Sub

    Private Sub SaveBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        Try
            ' Every listed user's links are deleted before the full list is saved, so that
            ' unchecked links disappear from storage too.
            For Each row As DataRow In dtUsuarios.Rows
                UsuarioAgrupacionBAL.Delete(New CLS_UsuarioAgrupacion_Info With {.IdUsuario = row("login".ToLower())})
            Next
            For Each item In ListaUsuarioAgrupacion
                UsuarioAgrupacionBAL.Save(item)
            Next
            MessageBox.Show($"La información se guardó correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show($"SaveBarButtonItem_ItemClick: {ex.Message}", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Public Sub ListarBuzones()
        Try
            Dim oConfig As New CLS_GeneralConfigBAL()
            Dim oConfigInfo As CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo = oConfig.LoadGeneralConfiguracion()
            AgrupationCheckedListBoxControl.ValueMember = "Id"
            AgrupationCheckedListBoxControl.DisplayMember = "Descripcion"
            ' If the directory is missing or not configured, ListAgrupation keeps its old value,
            ' which is Nothing on first load.
            If oConfigInfo IsNot Nothing AndAlso (Not String.IsNullOrEmpty(oConfigInfo.ImportInputDirectory.Trim())) Then
                If (Directory.Exists(oConfigInfo.ImportInputDirectory.Trim())) Then

                    ' Only subfolders whose names start with AGRUPACION_ are read; folders whose
                    ' names can't be parsed come back as Nothing and are skipped.
                    Dim ListDirectories As String() = Directory.GetDirectories(oConfigInfo.ImportInputDirectory.Trim(), "AGRUPACION_*")
                    ListAgrupation = New List(Of CLS_Agrupaciones_Info)
                    For Each Item As String In ListDirectories
                        Dim oCLS_Agrupaciones_Info As CLS_Agrupaciones_Info = GetDirectoryGroupId(Item)
                        If oCLS_Agrupaciones_Info IsNot Nothing Then ListAgrupation.Add(oCLS_Agrupaciones_Info)
                    Next
                    ' The list is rebuilt and rebound on every call, and ActualizarListas calls
                    ' this each time the user selection changes.
                    AgrupationCheckedListBoxControl.DataSource = ListAgrupation
                Else
                    MessageBox.Show($"El directorio de entrada no existe.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Else
                MessageBox.Show($"Configure el directorio de entrada.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Catch ex As Exception
            MessageBox.Show($"ListarBuzones: {ex.Message}", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Public Sub ListarUsuarios()
        Try
            Dim UsersBal As New CLS_User()
            dtUsuarios = UsersBal.GetSimpleHelpTable()
            ' An empty or missing table leaves the list box unbound, so ActualizarListas then does
            ' nothing.
            If dtUsuarios IsNot Nothing AndAlso dtUsuarios.Rows.Count > 0 Then
                UsersListBoxControl.DataSource = dtUsuarios
                UsersListBoxControl.DisplayMember = "login".ToLower()
                UsersListBoxControl.ValueMember = "login".ToLower()
            End If
        Catch ex As Exception
            MessageBox.Show($"ListarUsuarios: {ex.Message}", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Function GetDirectoryGroupId(Directory As String) As CLS_Agrupaciones_Info
        Dim oCLS_Agrupaciones_Info As CLS_Agrupaciones_Info = Nothing
        Try
            Dim oDirectoryInfo As New DirectoryInfo(Directory)
            ' The name is parsed as AGRUPACION_<id>[_<text>]. Any exception, such as a non-numeric
            ' id, is swallowed and gives Nothing.
            If (oDirectoryInfo.Exists AndAlso oDirectoryInfo.Name.ToUpper().Substring(0, "AGRUPACION_".Length) = "AGRUPACION_") Then
                Dim ListCharId As String() = oDirectoryInfo.Name.Split("_")
                oCLS_Agrupaciones_Info = New CLS_Agrupaciones_Info()
                If ListCharId.Length >= 2 Then
                    ' The id is the second piece and values of zero or less become 0. For example,
                    ' AGRUPACION_-2 gives 0.
                    oCLS_Agrupaciones_Info.Id = CInt(If(CInt(ListCharId(1).Trim()) > 0, CInt(ListCharId(1).Trim()), 0))
                    oCLS_Agrupaciones_Info.Descripcion = CInt(If(CInt(ListCharId(1).Trim()) > 0, CInt(ListCharId(1).Trim()), 0))
                End If
                If ListCharId.Length >= 3 Then
                    ' AGRUPACION_12_Ventas gives Id 12 and Descripcion "[12] Ventas". AGRUPACION_5
                    ' gives "5", and pieces after the third are dropped, so AGRUPACION_3_A_B gives
                    ' "[3] A".
                    oCLS_Agrupaciones_Info.Descripcion = $"[{oCLS_Agrupaciones_Info.Descripcion}] {ListCharId(2).Trim()}"
                End If
                Return oCLS_Agrupaciones_Info
            End If
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    Private Sub InitData()
        Try
            ' A Nothing result becomes an empty list so the check handlers and Save can use it
            ' without null checks.
            ListaUsuarioAgrupacion = UsuarioAgrupacionBAL.getEntityObject()
            If ListaUsuarioAgrupacion Is Nothing Then
                ListaUsuarioAgrupacion = New List(Of CLS_UsuarioAgrupacion_Info)()
            End If
            ' The flag must be true before ActualizarListas runs, because it returns at once while
            ' the flag is false.
            bEnableEvents = True
            ActualizarListas()
        Catch ex As Exception
            MessageBox.Show($"ListarUsuarios: {ex.Message}", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub AgrupationCheckedListBoxControl_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles AgrupationCheckedListBoxControl.ItemCheck
        Try
            If e.State = CheckState.Checked Then
                ' SetItemChecked in ActualizarListas also raises this event, and this existence
                ' check stops those calls from adding duplicate links.
                If Not ListaUsuarioAgrupacion.Exists(Function(x) x.IdAgrupacion = AgrupationCheckedListBoxControl.GetItemValue(e.Index) And x.IdUsuario = UsersListBoxControl.SelectedValue.ToString()) Then
                    Dim Objeto As New CLS_UsuarioAgrupacion_Info()
                    ' Id 0 marks a link that has not yet been stored.
                    Objeto.Id = 0
                    Objeto.IdAgrupacion = CInt(AgrupationCheckedListBoxControl.GetItemValue(e.Index))
                    Objeto.NombreAgrupacion = AgrupationCheckedListBoxControl.GetDisplayItemValue(e.Index)
                    Objeto.IdUsuario = UsersListBoxControl.SelectedValue.ToString()
                    ListaUsuarioAgrupacion.Add(Objeto)
                End If
            Else
                ' Unchecking removes every link between this group and the selected user.
                ListaUsuarioAgrupacion.RemoveAll(Function(x) x.IdAgrupacion = AgrupationCheckedListBoxControl.GetItemValue(e.Index) And x.IdUsuario = UsersListBoxControl.SelectedValue.ToString())
            End If
        Catch ex As Exception
            MessageBox.Show($"AgrupationCheckedListBoxControl_ItemCheck: {ex.Message}", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub UsersListBoxControl_SelectedIndexChanged(ByVal sender As Object, e As EventArgs) Handles UsersListBoxControl.SelectedIndexChanged
        ActualizarListas()
    End Sub

    Private Sub ActualizarListas()
        Try
            If Me.bEnableEvents Then
                ListarBuzones()
                ' The list box data source is used as a DataTable here, via its Rows collection.
                If Me.UsersListBoxControl IsNot Nothing AndAlso Me.UsersListBoxControl.DataSource IsNot Nothing AndAlso Me.UsersListBoxControl.DataSource.Rows.count > 0 AndAlso Me.ListAgrupation IsNot Nothing Then
                    Me.ListaUsuarioAgrupacion.ForEach(Sub(item As CLS_UsuarioAgrupacion_Info)
                                                          ' Only the selected user's links are applied. For
                                                          ' each one, the matching group's index in
                                                          ' ListAgrupation is checked in the control.
                                                          If item.IdUsuario = Me.UsersListBoxControl.SelectedValue.ToString() Then
                                                              For i As Integer = 0 To Me.ListAgrupation.Count - 1
                                                                  If Me.ListAgrupation(i).Id = item.IdAgrupacion Then
                                                                      AgrupationCheckedListBoxControl.SetItemChecked(i, True)
                                                                  End If
                                                              Next
                                                          End If
                                                      End Sub)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show($"ActualizarListas: {ex.Message}", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
End Namespace
