' Lets the user pick how XFEC630016 searches and switch its menu options on or off, then saves
' both. On load, the stored search method preselects the radio group, and one check box is built
' per stored option. Saving writes the chosen method, calls GetReporteFacRec with the same index,
' and then writes every check box state back. A failed load sets ErrorBook, which blocks saving.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Shared
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors

Public Class xFEC100010

    Dim MetodoBusqueda As String = String.Empty
    ''' <summary>
    ''' Set only by a failed load, and then makes the save button do nothing.
    ''' </summary>
    Dim ErrorBook As Boolean = False

    Private Sub BarButtonItemGuardar_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemGuardar.ItemClick
        If ErrorBook = False Then
            Dim objComprobanteBAL As New CLS_ComprobanteBAL
            Dim obj_Configurar_Formulario As New CLS_Configurar_Formulario_BAL
            Dim objMet As New CLS_Configurar_Formulario_Info
            Dim Metodo(1) As String
            Metodo(0) = "Busqueda por Mes y Año"
            Metodo(1) = "Busqueda por Usuario y Fechas"
            objMet = obj_Configurar_Formulario.MetodoBusquedaActualInfo("XFEC630016")
            ' The selected index is used both as the Componente value and as the index into
            ' Metodo. If neither item is selected, no branch runs and objMet is saved as it was
            ' read.
            If Me.RadioGroupTiposB.SelectedIndex = 0 Then
                objMet.Componente = 0
                objMet.Estatus = True
                objMet.Descripcion = Metodo(0).ToString
                objComprobanteBAL.GetReporteFacRec(0)
            ElseIf Me.RadioGroupTiposB.SelectedIndex = 1 Then
                objMet.Componente = 1
                objMet.Estatus = True
                objMet.Descripcion = Metodo(1).ToString
                objComprobanteBAL.GetReporteFacRec(1)
            End If
            obj_Configurar_Formulario.Update(objMet)
            ' The search method is already stored by this point, so a failure here only leaves
            ' option states unsaved.
            Try
                ActualizarPermisosOpciones()
                MessageBox.Show("Datos Guardados.")
            Catch ex As Exception
                MessageBox.Show(String.Format("ActualizarPermisosOpciones: {0}", ex.Message))
            End Try
        End If
    End Sub

    Private Sub xFEC100010_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Try
            FormNameBarStaticItem.Caption = Me.Name
            Dim obj_Configurar_Formulario As New CLS_Configurar_Formulario_BAL
            MetodoBusqueda = obj_Configurar_Formulario.MetodoBusquedaActual("XFEC630016")
            ' The stored method is compared with 0 and 1; any other value keeps the designer's
            ' selection.
            If MetodoBusqueda = 0 Then
                Me.RadioGroupTiposB.SelectedIndex = 0
            End If
            If MetodoBusqueda = 1 Then
                Me.RadioGroupTiposB.SelectedIndex = 1
            End If
            ValidarOpcionesMenu()
        Catch ex As Exception
            MessageBox.Show(String.Format("xFEC100010_Load: {0}", ex.Message))
            ErrorBook = True
        End Try
    End Sub


    Private Sub ValidarOpcionesMenu()
        Dim ObjCnfg As New CLS_Configurar_Formulario_BAL
        Dim DT_Opciones As DataTable = ObjCnfg.GetComponente("XFEC630016", "M")
        ' cor is the next y position and col the x position; cor is raised before each box is
        ' placed, so the first box sits at (20, 30).
        Dim cor As Integer = 10
        Dim col As Integer = 20
        Dim Cont As Integer = 0
        If Not DT_Opciones Is Nothing Then
            For Each row As DataRow In DT_Opciones.Rows
                cor += 20
                Dim checkx As New CheckEdit
                checkx.Checked = row("Estatus")
                checkx.Location = New Point(col, cor)
                checkx.Text = row("Descripcion")
                ' Name and Tag keep the row's Componente and num_doc, so
                ' ActualizarPermisosOpciones can write each state back to the matching row.
                checkx.Name = row("Componente")
                checkx.Properties.AutoWidth = True
                checkx.Tag = row("num_doc")
                Me.GroupControlOpciones.Controls.Add(checkx)
                ' Boxes land at y 30 through 210. After the box at 210, the next column starts at
                ' y 35 with x moved to 170, and the one after that moves to 370.
                If cor > 200 Then
                    Cont += 1
                    cor = 15
                    If Cont = 1 Then
                        col += 150
                    End If
                    If Cont = 2 Then
                        col += 200
                    End If
                End If
            Next
            FormNameBarStaticItem.Caption = Me.Name
        End If
    End Sub

    Private Sub ActualizarPermisosOpciones()
        Try
            Dim objConfigurar_Formulario_BAL As New CLS_Configurar_Formulario_BAL
            ' Every control in this group must be a CheckEdit. A failed cast or Update ends the
            ' loop and is passed to the caller, leaving later options unsaved.
            For Each chekx As Windows.Forms.Control In Me.GroupControlOpciones.Controls
                Dim checkxx As New CheckEdit
                ' The check state is stored as 1 or 0.
                Dim chek As Integer = If(DirectCast(chekx, CheckEdit).Checked, 1, 0)
                objConfigurar_Formulario_BAL.Update(chekx.Tag, chekx.Name, chek, "XFEC630016")
            Next
        Catch ex As Exception
            Throw
        End Try
    End Sub

End Class
