' Shows a dialog that collects a cancellation reason key and, only for key "01", a folio in UUID
' form. Load creates the business-layer object that the reason lookup later queries. If
' OnlyBySustitution was set before showing, Load also locks the reason to "01". Picking a reason
' enables or clears the UUID field. Accept checks the input through FormIsValid, copies the
' results into the public properties and closes with OK. Every handler skips work while
' bEnableEvents is False, clears it while running and restores it in Finally.
Imports LORVAVEX.PROCNASA

Namespace Forms
Public Class xFEC830010

#Region "Propiedades"

    ''' <summary>
    ''' Read only in Load, so it must be set before the form is shown to take effect.
    ''' </summary>
    Public Property OnlyBySustitution As Boolean = False

    Public Property MotivoCancelacion As String

    Public Property UUID As String

#End Region

#Region "Subrutinas y funciones"

    ''' <summary>
    ''' Never returns False: every failure throws, and the message is rewrapped with a prefix for
    ''' the caller's message box. Reasons other than "01" pass without a UUID.
    ''' </summary>
    Private Function FormIsValid() As Boolean

        Try
            If String.IsNullOrEmpty(MotivoCancelacionButtonEdit.Tag?.ToString) Then
                Throw New Exception("Debe seleccionar el motivo de la cancelación.")
            End If
            If Not MotivoCancelacionButtonEdit.Tag.ToString.Equals("01") Then
                Return True
            End If
            If String.IsNullOrEmpty(UUIDTextEdit.Text.Trim) Then
                Throw New Exception("Debe ingresar el folio fiscal del comprobante.")
            End If
            ' Requires five hex groups of 8-4-4-4-12 characters in either case, such as
            ' 0123abcd-0000-4a1b-9C2D-00aa11bb22cc. \z anchors at the very end of the trimmed
            ' text.
            If Not System.Text.RegularExpressions.Regex.IsMatch(UUIDTextEdit.Text.Trim, "^[a-f0-9A-F]{8}-[a-f0-9A-F]{4}-[a-f0-9A-F]{4}-[a-f0-9A-F]{4}-[a-f0-9A-F]{12}\z") Then
                Throw New Exception("La estructura del folio fiscal no es válido.")
            End If
            Return True
        Catch ex As Exception
            Throw New Exception(String.Format("FormIsValid: {0}", ex.Message))
        End Try

    End Function

    Private Sub xFEC830010_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Blocks re-entry while another handler holds the flag.
        If Not bEnableEvents Then
            Exit Sub
        End If

        Try
            bEnableEvents = False
            Cursor = Cursors.WaitCursor

            FormNameBarStaticItem.Caption = MyBase.Name
            SetProgramMessage("Iniciando...")

            ' Must exist before MotivoCancelacionButtonEdit_Click runs, because that handler
            ' queries it without a null check.
            CFDIMotivoCancelacionBAL = New BusinessLayer.CLS_CFDIMotivoCancelacionBAL

            If OnlyBySustitution Then
                ConfigureMotive01()
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("xFEC830010_Load: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub ConfigureMotive01()

        MotivoCancelacionButtonEdit.Text = "Comprobantes emitidos con errores con relación"
        MotivoCancelacionButtonEdit.Tag = "01"
        ' Keeps the user from replacing the forced reason through the lookup.
        MotivoCancelacionButtonEdit.Enabled = False
        UUIDTextEdit.Enabled = True
        UUIDControlItem.AppearanceItemCaption.ForeColor = Color.Red

    End Sub

#End Region

    Private Sub AceptarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AceptarButtonItem.ItemClick

        If Not bEnableEvents Then
            Exit Sub
        End If

        Try
            bEnableEvents = False
            Cursor = Cursors.WaitCursor

            SetProgramMessage("Validando datos...")

            If FormIsValid() Then
                ' UUID stays Nothing for any reason other than "01", so callers can test it
                ' directly.
                UUID = IIf(MotivoCancelacionButtonEdit.Tag = "01", UUIDTextEdit.Text.Trim, Nothing)
                MotivoCancelacion = MotivoCancelacionButtonEdit.Tag
                ' Setting DialogResult closes the modal dialog. A validation exception skips this,
                ' so the form stays open for correction.
                DialogResult = DialogResult.OK
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("AceptarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            SetProgramMessage("")
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try

    End Sub

    Private CFDIMotivoCancelacionBAL As BusinessLayer.CLS_CFDIMotivoCancelacionBAL
    Private Sub MotivoCancelacionButtonEdit_Click(sender As Object, e As EventArgs) Handles MotivoCancelacionButtonEdit.Click

        If Not bEnableEvents Then
            Exit Sub
        End If

        Try
            bEnableEvents = False
            Cursor = Cursors.WaitCursor

            Dim DT As DataTable = CFDIMotivoCancelacionBAL.GetSimpleHelpTable

            If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then

                ' Shows the key and description columns in the lookup. When no row comes back, the
                ' current selection is left as it was.
                Dim DR As DataRow = Funciones.ayudaF4x_(DT, "", "Motivos de Cancelacion", "Clave", "Clave", "Descripcion", "Descripción", "", "", "", "")

                If DR IsNot Nothing Then
                    MotivoCancelacionButtonEdit.Text = DR("Descripcion").ToString
                    MotivoCancelacionButtonEdit.Tag = DR("Clave").ToString
                    ' Only key "01" enables the folio field.
                    UUIDTextEdit.Enabled = DR("Clave").ToString.Equals("01")
                    If UUIDTextEdit.Enabled Then
                        UUIDControlItem.AppearanceItemCaption.ForeColor = Color.Red
                    Else
                        UUIDControlItem.AppearanceItemCaption.ForeColor = Color.Black
                        ' Clears the folio when the reason moves away from "01", so a stale value
                        ' is not kept.
                        UUIDTextEdit.Text = String.Empty
                    End If
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("MotivoCancelacionButtonEdit_Click: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' Restores the guard and cursor even when the lookup throws.
            bEnableEvents = True
            Cursor = Cursors.Default
        End Try

    End Sub

End Class
End Namespace
