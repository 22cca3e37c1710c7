' Shows a dialog that collects a cancellation reason code and, for code "01", the fiscal folio of
' the related document. On load it creates the reason lookup object. If OnlyBySustitution is set,
' the reason is fixed to "01". Clicking the reason editor opens a help list; the chosen code is
' stored in the editor's Tag, and the folio field is enabled only for "01". Accept validates the
' input, copies the results into MotivoCancelacion and UUID, and closes with OK. Each handler
' checks and sets the shared bEnableEvents flag so that it ignores events raised while it is
' running.
Imports System.Text.RegularExpressions
Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.PROCNASA

Namespace Forms
Public Class xFEC830010
    Public Property OnlyBySustitution As Boolean = False
    Private CFDIMotivoCancelacionBAL As CLS_CFDIMotivoCancelacionBAL
    Public Property MotivoCancelacion As String
    Public Property UUID As String
    Private Function FormIsValid() As Boolean
        Try
            ' The selected code lives in Tag, not Text; the null-conditional call makes an
            ' unselected reason count as empty.
            If String.IsNullOrEmpty(MotivoCancelacionButtonEdit.Tag?.ToString()) Then Throw New Exception("Debe seleccionar el motivo de la cancelación.")
            If MotivoCancelacionButtonEdit.Tag.ToString().Equals("01") Then
                If String.IsNullOrEmpty(UUIDTextEdit.Text.Trim()) Then Throw New Exception("Debe ingresar el folio fiscal del comprobante.")
                ' Accepts 8-4-4-4-12 hex groups in either case, for example
                ' "123e4567-e89b-12d3-a456-426614174000"; \z anchors the very end, so a trailing
                ' newline also fails.
                If Not Regex.IsMatch(UUIDTextEdit.Text.Trim(), "^[a-f0-9A-F]{8}-[a-f0-9A-F]{4}-[a-f0-9A-F]{4}-[a-f0-9A-F]{4}-[a-f0-9A-F]{12}\z") Then Throw New Exception("La estructura del folio fiscal no es válido.")
            End If
            Return True
        Catch ex As Exception
            ' Invalid input is reported by throwing, never by returning False, so the caller's
            ' catch shows the message and the dialog stays open.
            Throw New Exception($"FormIsValid: {ex.Message}")
        End Try
    End Function

    Private Sub xFEC830010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If bEnableEvents = False Then
            Exit Sub
        End If
        Try
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            FormNameBarStaticItem.Caption = Me.Name
            SetProgramMessage("Iniciando...")
            CFDIMotivoCancelacionBAL = New CLS_CFDIMotivoCancelacionBAL

            ' Setting Tag and disabling the editor stops the user from choosing any other reason.
            If OnlyBySustitution Then ConfigureMotive01()
        Catch ex As Exception
            MessageBox.Show($"xFEC830010_Load: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub ConfigureMotive01()
        MotivoCancelacionButtonEdit.Text = "Comprobantes emitidos con errores con relación"
        MotivoCancelacionButtonEdit.Tag = "01"
        MotivoCancelacionButtonEdit.Enabled = False
        UUIDTextEdit.Enabled = True
        ' A red caption marks the folio as required, matching the colouring used after a manual
        ' pick of "01".
        UUIDControlItem.AppearanceItemCaption.ForeColor = Color.Red
    End Sub

    Private Sub AceptarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles AceptarButtonItem.ItemClick
        If bEnableEvents = False Then
            Exit Sub
        End If
        Try
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            SetProgramMessage("Validando datos...")
            If FormIsValid() Then
                ' For any reason other than "01", UUID is set to Nothing even if text remains in
                ' the folio field.
                UUID = CStr(IIf(MotivoCancelacionButtonEdit.Tag = "01", UUIDTextEdit.Text.Trim(), Nothing))
                MotivoCancelacion = CStr(MotivoCancelacionButtonEdit.Tag)
                ' Assigning DialogResult closes the modal dialog and returns OK to whoever showed
                ' it.
                DialogResult = DialogResult.OK
            End If
        Catch ex As Exception
            MessageBox.Show($"AceptarButtonItem_ItemClick: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub MotivoCancelacionButtonEdit_Click(sender As Object, e As EventArgs) Handles MotivoCancelacionButtonEdit.Click
        If bEnableEvents = False Then
            Exit Sub
        End If
        Try
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Dim dtMotivosCancelacion = CFDIMotivoCancelacionBAL.GetSimpleHelpTable
            ' An empty or missing lookup table leaves the current selection unchanged.
            If (dtMotivosCancelacion IsNot Nothing) AndAlso (dtMotivosCancelacion.Rows.Count > 0) Then
                Dim dataRow = Funciones.ayudaF4x_(dtMotivosCancelacion, "", "Motivos de Cancelacion", "Clave", "Clave", "Descripcion", "Descripción", "", "", "", "")
                If (dataRow IsNot Nothing) Then
                    MotivoCancelacionButtonEdit.Text = dataRow("Descripcion").ToString()
                    MotivoCancelacionButtonEdit.Tag = dataRow("Clave").ToString()
                    ' Choosing "01" enables the folio field; choosing any other code disables it
                    ' and clears any folio already typed.
                    UUIDTextEdit.Enabled = dataRow("Clave").ToString().Equals("01")
                    If UUIDTextEdit.Enabled Then
                        UUIDControlItem.AppearanceItemCaption.ForeColor = Color.Red
                    Else
                        UUIDControlItem.AppearanceItemCaption.ForeColor = Color.Black
                        UUIDTextEdit.Text = String.Empty
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show($"MotivoCancelacionButtonEdit_Click: {ex.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

End Class
End Namespace
