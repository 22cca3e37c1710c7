' Lists addenda templates in a grid and lets the user add, edit, delete, preview, export to Excel
' and search them. On first activation it opens the find panel and fills the grid through
' LoadDatasource, which each add, edit or delete calls again after it succeeds. The data-changing
' handlers share the bEnableEvents flag as a reentrancy guard, and each one clears the program
' message and restores the cursor in Finally. New and edit both open xFEC700011 as a modal dialog,
' and only edit passes it the focused row's Id.
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Public Class xFEC700010

#Region "Métodos Protegidos"

  Private Sub xFEC700010_Activated(sender As Object, e As EventArgs) Handles Me.Activated

    ' bStart is cleared at once so the load runs on the first activation only, not each time the
    ' form regains focus.
    If bStart Then

      bStart = False

      If bEnableEvents Then

        ' Clearing the flag keeps the other guarded handlers from running during the load, and
        ' Finally sets it back even if loading throws.
        bEnableEvents = False
        Cursor = Cursors.WaitCursor

        FormNameBarStaticItem.Caption = Name

        Try

          ' Habilita la búsqueda dentro del GridControl
          GridView1.ShowFindPanel()

          LoadDatasource()

        Catch ex As Exception
          MessageBox.Show($"xFEC700010_Activated: {ex.Message}")
        Finally

          SetProgramMessage("")
          bEnableEvents = True

          Cursor = Cursors.Default

        End Try

      End If

    End If

  End Sub

  Private Sub BarButtonItemDelete_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemDelete.ItemClick

    If bEnableEvents Then

      bEnableEvents = False
      Cursor = Cursors.WaitCursor

      Try

        ' With no bound data or no focused row, the handler ends without any message.
        If GridControlAddendas.DataSource IsNot Nothing AndAlso GridView1.GetFocusedRow() IsNot Nothing Then

          ' TryCast gives Nothing instead of throwing when the row is not a CLS_AddendaInfo, which
          ' leads to the message below.
          Dim pCLS_Addenda = TryCast(GridView1.GetFocusedRow(), CLS_AddendaInfo)

          If pCLS_Addenda IsNot Nothing Then

            If MessageBox.Show("¿Confirma que desea eliminar la addenda seleccionada?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

              ' The row goes to Save with its Id negated, for example 12 becomes -12.
              pCLS_Addenda.Id *= -1

              Dim bal As New CLS_AddendaBAL
              Try
                bal.Save(pCLS_Addenda)
              Catch
                ' If Save throws, the Id is negated back from -12 to 12 so the grid's object keeps
                ' its original value, and the rethrow lets the outer Catch show the error.
                pCLS_Addenda.Id *= -1
                Throw
              End Try

              LoadDatasource()
              MessageBox.Show("Addenda eliminada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

            End If

          Else
            MessageBox.Show("No es posible eliminar la addenda seleccionada.")
          End If

        End If

      Catch ex As Exception
        MessageBox.Show($"BarButtonItemDelete_ItemClick: {ex.Message}")
      Finally

        SetProgramMessage("")
        bEnableEvents = True

        Cursor = Cursors.Default

      End Try

    End If

  End Sub

  Private Sub BarButtonItemEdit_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemEdit.ItemClick

    If bEnableEvents Then

      bEnableEvents = False
      Cursor = Cursors.WaitCursor

      Try

        If GridControlAddendas.DataSource IsNot Nothing AndAlso GridView1.GetFocusedRow() IsNot Nothing Then

          Using oFEC700011 As New xFEC700011
            ' Unlike the TryCast in delete, DirectCast throws if the row has another type, and the
            ' outer Catch reports it.
            oFEC700011.AddendaId = DirectCast(GridView1.GetFocusedRow(), CLS_AddendaInfo).Id

            ' The grid is reloaded only when the dialog returns OK, so a cancelled edit leaves it
            ' as it was.
            If (oFEC700011.ShowDialog = DialogResult.OK) Then
              LoadDatasource()
            End If

          End Using

        End If

      Catch ex As Exception
        MessageBox.Show($"EditBarLargeButtonItem_ItemClick: {ex.Message}")
      Finally

        SetProgramMessage("")
        bEnableEvents = True

        Cursor = Cursors.Default

      End Try

    End If

  End Sub

  Private Sub BarButtonItemNew_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItemNew.ItemClick

    If bEnableEvents Then

      bEnableEvents = False
      Cursor = Cursors.WaitCursor

      Try

        Using oFEC700011 As New xFEC700011
          ' No AddendaId is set here, unlike the edit path.
          If (oFEC700011.ShowDialog = DialogResult.OK) Then
            LoadDatasource()
          End If
        End Using

      Catch ex As Exception
        MessageBox.Show($"AddBarLargeButtonItem_ItemClick: {ex.Message}")
      Finally

        SetProgramMessage("")
        bEnableEvents = True

        Cursor = Cursors.Default

      End Try

    End If

  End Sub

  Private Sub GridControlAddendas_DoubleClick(sender As Object, e As EventArgs) Handles GridControlAddendas.DoubleClick
    ' PerformClick sends the double-click through the edit handler, so its guard and row checks
    ' apply.
    BarButtonItemEdit.PerformClick()
  End Sub

  Private Sub PreviewBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
    GridControlAddendas.ShowPrintPreview()
  End Sub

  Private Sub Export2ExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles Export2ExcelBarButtonItem.ItemClick
    CLS_Excel.ExportAndOpenExcelFile(GridControlAddendas)
  End Sub

  Private Sub SearchBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick
    GridView1.ShowFindPanel()
  End Sub

#End Region

#Region "Métodos privados"

  Private Sub LoadDatasource()

    Try

      ' The caller's Finally clears this message.
      SetProgramMessage("Obteniendo las addendas configuradas...")

      Dim bal As New CLS_AddendaBAL
      GridControlAddendas.DataSource = bal.GetAddendaTemplates()

    Catch ex As Exception
      ' Errors are shown here and not rethrown, so a caller's Catch never sees a failed load.
      MessageBox.Show($"LoadDatasource: {ex.Message}")
    End Try

  End Sub

#End Region

End Class
