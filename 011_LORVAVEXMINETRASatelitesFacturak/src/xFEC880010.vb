''' <summary>
''' A dialog that edits the permit and address columns of a DataRow handed in by the caller through
''' EditingRow. On load it copies those columns into text editors. On save it checks the required
''' fields, writes the editors back into the same row and closes with DialogResult OK. The state
''' field has a lookup, opened with F4 or a double-click, that fills it from a help table. Load
''' skips the copy when EditingRow is Nothing, but save writes to it without a check, so the caller
''' sets it before showing the form.
''' </summary>
Public Class xFEC880010

#Region "Miembros"
    ''' <summary>
    ''' The save handler writes straight into this row object, so a caller holding the same row sees
    ''' the changes without any copy step.
    ''' </summary>
    Public Property EditingRow As DataRow
#End Region

#Region "Eventos"
    Private Sub xFEC880010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            If EditingRow IsNot Nothing Then
                ' ToString turns a DBNull column into an empty string, so null values appear blank
                ' and then fail the required-field checks on save.
                versionTextEdit.Text = EditingRow("Version").ToString
                NumPerLicoAutTextEdit.Text = EditingRow("NumPerLicoAut").ToString
                calleTextEdit.Text = EditingRow("Calle").ToString
                noExteriorTextEdit.Text = EditingRow("NoExterior").ToString
                noInteriorTextEdit.Text = EditingRow("NoInterior").ToString
                coloniaTextEdit.Text = EditingRow("Colonia").ToString
                localidadTextEdit.Text = EditingRow("Localidad").ToString
                referenciaTextEdit.Text = EditingRow("Referencia").ToString
                municipioTextEdit.Text = EditingRow("Municipio").ToString
                estadoTextEdit.Text = EditingRow("Estado").ToString
                codigopostalTextEdit.Text = EditingRow("CodigoPostal").ToString

            End If
            Me.FormNameBarStaticItem.Caption = Me.Name
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Infomación", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Private Sub SaveBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        Try
            ' FormIsValid never returns False; it either returns True or throws. Any failure
            ' therefore lands in the Catch below, which shows the message while focus stays on the
            ' offending field.
            If FormIsValid() Then
                EditingRow("Version") = versionTextEdit.Text
                EditingRow("NumPerLicoAut") = NumPerLicoAutTextEdit.Text
                EditingRow("Calle") = calleTextEdit.Text
                EditingRow("NoExterior") = noExteriorTextEdit.Text
                EditingRow("NoInterior") = noInteriorTextEdit.Text
                EditingRow("Colonia") = coloniaTextEdit.Text
                EditingRow("Localidad") = localidadTextEdit.Text
                EditingRow("Referencia") = referenciaTextEdit.Text
                EditingRow("Municipio") = municipioTextEdit.Text
                EditingRow("Estado") = estadoTextEdit.Text
                EditingRow("CodigoPostal") = codigopostalTextEdit.Text
                ' A caller using ShowDialog can test for OK to know the row was changed; closing
                ' any other way leaves the row untouched.
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Private Sub estadoTextEdit_Enter(sender As Object, e As EventArgs) Handles estadoTextEdit.Enter
        ' The F4 hint appears only while the state field has focus; Leave clears it again.
        SetProgramMessage("Ayuda F4....")
    End Sub
    Private Sub estadoTextEdit_Leave(sender As Object, e As EventArgs) Handles estadoTextEdit.Leave
        SetProgramMessage(String.Empty)
    End Sub
    ''' <summary>
    ''' The checks run in order and stop at the first empty field, which receives focus. Only
    ''' version, permit number, street, municipality, state and postal code are required. A value
    ''' made of spaces passes, because only null or empty text fails.
    ''' </summary>
    Private Function FormIsValid() As Boolean
        Try
            If String.IsNullOrEmpty(versionTextEdit.Text) Then
                versionTextEdit.Focus()
                Throw New Exception("El campo version es obligatorio.")
            End If
            If String.IsNullOrEmpty(NumPerLicoAutTextEdit.Text) Then
                NumPerLicoAutTextEdit.Focus()
                Throw New Exception("El campo numero de permiso es obligatorio.")
            End If
            If String.IsNullOrEmpty(calleTextEdit.Text) Then
                calleTextEdit.Focus()
                Throw New Exception("El campo calle es obligatorio.")
            End If
            If String.IsNullOrEmpty(municipioTextEdit.Text) Then
                municipioTextEdit.Focus()
                Throw New Exception("El campo municipio es obligatorio.")
            End If
            If String.IsNullOrEmpty(estadoTextEdit.Text) Then
                estadoTextEdit.Focus()
                Throw New Exception("El campo estado es obligatorio.")
            End If
            If String.IsNullOrEmpty(codigopostalTextEdit.Text) Then
                codigopostalTextEdit.Focus()
                Throw New Exception("El campo codigo postal es obligatorio.")
            End If
            Return True
        Catch ex As Exception
            ' The exception is rethrown carrying only the original message, which is all the save
            ' handler displays.
            Throw New Exception(ex.Message)
        End Try
    End Function
    Private Sub estadoTextEdit_DoubleClick(sender As Object, e As EventArgs) Handles estadoTextEdit.DoubleClick
        PerformHelp()
    End Sub
    ''' <summary>
    ''' Shared by the double-click and F4 handlers. No Try is used here, so an error while loading
    ''' or showing the lookup is not caught in this form.
    ''' </summary>
    Private Sub PerformHelp()
        Dim objE As New CLS_Estado_BAL()
        Dim tbl As DataTable = objE.GetSimpleHelpTable()
        Dim row As DataRow

        ' An empty or missing help table opens no lookup and changes nothing.
        If (Not tbl Is Nothing) AndAlso tbl.Rows.Count > 0 Then
            row = LORVAVEX.PROCNASA.Funciones.ayudaF4x_(tbl, "", "Ayuda servicios", "Clave", "Clave", "Descripcion", "Descripcion", "", "", "", "")
            ' The first column of the chosen row becomes the state value. A Nothing row or an
            ' empty first column leaves the current text as it is.
            If (Not row Is Nothing) AndAlso (Not String.IsNullOrEmpty(row.Item(0).ToString)) Then
                Me.estadoTextEdit.Text = row.Item(0).ToString
            End If
        End If
    End Sub
    Private Sub estadoTextEdit_KeyDown(sender As Object, e As KeyEventArgs) Handles estadoTextEdit.KeyDown
        ' KeyData includes modifier keys, so only a plain F4 matches; Shift+F4, for example, does
        ' not open the lookup.
        If e.KeyData = Keys.F4 Then
            PerformHelp()
        End If
    End Sub
#End Region
End Class
