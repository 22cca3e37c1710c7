''' <summary>
''' Lets the user edit the ClaveEntidad and Ambito columns of a DataRow that the caller supplies
''' through EditingRow. Load copies both values into the text boxes. Save checks that ClaveEntidad
''' is not empty, writes both boxes back into that same row, and closes the form with DialogResult
''' OK. Save uses EditingRow without checking it, so it must be set before the user saves.
''' </summary>
Public Class xFEC990010

    Dim _EditingRow As DataRow
    Public Property EditingRow() As DataRow
        Get
            Return _EditingRow
        End Get
        Set(ByVal Value As DataRow)
            _EditingRow = Value
        End Set
    End Property

    Private Sub xFEC990010_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' If no row was set, the text boxes keep whatever text they already had.
            If Me.EditingRow IsNot Nothing Then
                Me.ClaveEntidadTextEdit.Text = Me.EditingRow.Item("ClaveEntidad").ToString()
                Me.AmbitoTextEdit.Text = Me.EditingRow.Item("Ambito").ToString()
            End If
            Me.FormNameBarStaticItem.Caption = Me.Name
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Infomación", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub SaveBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        Try
            If Me.FormIsValid() Then
                ' Edits go straight into the caller's DataRow, and the caller reads them back from
                ' it.
                Me.EditingRow.Item("ClaveEntidad") = Me.ClaveEntidadTextEdit.Text
                Me.EditingRow.Item("Ambito") = Me.AmbitoTextEdit.Text
                Me.DialogResult = DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Function FormIsValid() As Boolean
        Try
            ' Only ClaveEntidad is required; an empty Ambito passes.
            If String.IsNullOrEmpty(Me.ClaveEntidadTextEdit.Text) Then
                Me.ClaveEntidadTextEdit.Focus()
                Throw New Exception("El campo Clave Entidad es obligatorio.")
            End If
            Return True
        Catch ex As Exception
            ' Only the message is rethrown, and the Save handler shows it in a message box.
            Throw New Exception(ex.Message)
        End Try
    End Function

End Class
