' An edit dialog for one DataRow holding six customs fields (identification, tariff fraction,
' customs quantity, unit, unit value and dollar value). The caller sets EditingRow before showing
' the form. Load copies the row's columns into the text boxes, and Save validates them, writes
' them back into the same row, sets DialogResult to OK and closes. The tariff fraction and customs
' unit boxes fill themselves from catalog lookups built over CLS_BookDataset header tables.
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.PROCNASA.Funciones
Public Class xFEC930010
    Inherits eBookGeneralRibbonForm

    ''' <summary>
    ''' The row is edited in place. Nothing is written to it until Save passes validation, so
    ''' closing the form any other way leaves it unchanged.
    ''' </summary>
    Public Property EditingRow() As DataRow
    Private Sub xFEC930010_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            If EditingRow IsNot Nothing Then
                ' ToString on a DBNull column yields an empty string, so null values appear as
                ' blank boxes.
                NoIdentificacionTextEdit.Text = EditingRow("NoIdentificacion").ToString()
                FraccionArancelariaTextEdit.Text = EditingRow("FraccionArancelaria").ToString()
                CantidadAduanaTextEdit.Text = EditingRow("CantidadAduana").ToString()
                UnidadAduanaTextEdit.Text = EditingRow("UnidadAduana").ToString()
                ValorUnitarioAduanaTextEdit.Text = EditingRow("ValorUnitarioAduana").ToString()
                ValorDolaresTextEdit.Text = EditingRow("ValorDolares").ToString()
            End If
            FormNameBarStaticItem.Caption = Name
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Infomación", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Validation failures arrive here as exceptions from FormIsValid, and their text is shown in
    ''' the message box while the dialog stays open.
    ''' </summary>
    Private Sub SaveBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        Try
            If FormIsValid() Then
                EditingRow("NoIdentificacion") = NoIdentificacionTextEdit.Text
                EditingRow("FraccionArancelaria") = FraccionArancelariaTextEdit.Text
                ' A blank box stores DBNull instead of an empty string, so the column is cleared.
                ' UnidadAduana below has no such branch and stores an empty string.
                If Not String.IsNullOrEmpty(CantidadAduanaTextEdit.Text) Then
                    EditingRow("CantidadAduana") = CantidadAduanaTextEdit.Text
                Else
                    EditingRow("CantidadAduana") = DBNull.Value
                End If

                EditingRow("UnidadAduana") = UnidadAduanaTextEdit.Text
                If Not String.IsNullOrEmpty(ValorUnitarioAduanaTextEdit.Text) Then
                    EditingRow("ValorUnitarioAduana") = ValorUnitarioAduanaTextEdit.Text
                Else
                    EditingRow("ValorUnitarioAduana") = DBNull.Value
                End If

                If Not String.IsNullOrEmpty(ValorDolaresTextEdit.Text) Then
                    ' El formato debe ser a dólares*****
                    EditingRow("ValorDolares") = IIf(ValorDolaresTextEdit.Text.EndsWith("."), ValorDolaresTextEdit.Text.Substring(0, ValorDolaresTextEdit.Text.Length - 1), ValorDolaresTextEdit.Text)
                Else
                    EditingRow("ValorDolares") = DBNull.Value
                End If

                ' OK tells the caller that the row was updated.
                DialogResult = DialogResult.OK
                Close()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Never returns False. The first missing required field gets the focus, and its message is
    ''' thrown so the caller shows it. Only that first failure is reported.
    ''' </summary>
    Private Function FormIsValid() As Boolean
        Try
            If String.IsNullOrEmpty(NoIdentificacionTextEdit.Text) Then
                NoIdentificacionTextEdit.Focus()
                Throw New [Exception]("El campo No Identificacion es obligatorio.")
            End If

            If String.IsNullOrEmpty(ValorDolaresTextEdit.Text) Then
                ValorDolaresTextEdit.Focus()
                Throw New [Exception]("El campo Valor Dolares es obligatorio.")
            End If

            Return True
        Catch ex As Exception
            Throw New [Exception](ex.Message)
        End Try
    End Function

    Private Sub PerformHelp()
        Dim ayudaX As Object
        Dim cls As New CLS_BookDataset("CCEFraccionArancelaria")
        ' When the lookup returns a non-Nothing value, only its FraccionArancelaria field is
        ' copied into the box.
        ayudaX = ayudaF4x_(cls.HeaderTable, "", "Fracción Arancelaria", "FraccionArancelaria", "Clave", "Descripcion", "Descripcion", "UnidadDeMedida", "Unidad Medida", "", "")
        If ayudaX IsNot Nothing Then
            FraccionArancelariaTextEdit.Text = ayudaX("FraccionArancelaria")

        End If
    End Sub
    Private Sub FraccionArancelariaTextEdit_Enter(sender As Object, e As EventArgs) Handles FraccionArancelariaTextEdit.Enter
        ' A hint shown while the field has focus; Leave clears it.
        SetProgramMessage("Ayuda F4....")
    End Sub

    Private Sub FraccionArancelariaTextEdit_Leave(sender As Object, e As EventArgs) Handles FraccionArancelariaTextEdit.Leave
        SetProgramMessage("")
    End Sub
    Private Sub FraccionArancelariaTextEdit_DoubleClick(sender As Object, e As EventArgs) Handles FraccionArancelariaTextEdit.DoubleClick
        PerformHelp()
    End Sub
    Private Sub FraccionArancelariaTextEdit_KeyDown(sender As Object, e As KeyEventArgs) Handles FraccionArancelariaTextEdit.KeyDown
        ' KeyData includes modifier keys, so Shift+F4 or Ctrl+F4 does not open the lookup.
        If e.KeyData = Keys.F4 Then
            PerformHelp()
        End If
    End Sub
    Private Sub FraccionArancelariaTextEdit_DoubleClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles FraccionArancelariaTextEdit.ButtonClick

    End Sub

    Private Sub UnidadAduanaTextEdit_EditValueChanged(sender As Object, e As EventArgs) Handles UnidadAduanaTextEdit.EditValueChanged

    End Sub

    ''' <summary>
    ''' This field's lookup opens on double-click only; it has no F4 handler.
    ''' </summary>
    Private Sub UnidadAduanaTextEdit_DoubleClick(sender As Object, e As EventArgs) Handles UnidadAduanaTextEdit.DoubleClick
        Dim ayudaX As Object
        Dim cls As New CLS_BookDataset("CCEUnidadAduana")
        ayudaX = ayudaF4x_(cls.HeaderTable, "", "Unidad Aduana", "UnidadAduana", "Clave", "Descripcion", "Descripcion", "", "", "", "")
        If ayudaX IsNot Nothing Then
            UnidadAduanaTextEdit.Text = ayudaX("UnidadAduana")

        End If
    End Sub

    Private Sub UnidadAduanaTextEdit_DoubleClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles UnidadAduanaTextEdit.ButtonClick

    End Sub

End Class
