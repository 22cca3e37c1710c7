' Shows the payment columns of one DataRow in editors so they can be edited, and writes them back
' on save. The caller sets EditingRow before the form loads. Load copies each column's text into
' its editor. Save runs FormIsValid first, then copies every editor's text back to the same
' column, sets DialogResult to OK and closes. Any error is shown in a message box, and the form
' stays open.
Imports DevExpress.XtraBars

Partial Public Class xFEC1030010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Friend WithEvents FormaPagoTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents FechaPagoTextEdit As DevExpress.XtraEditors.DateEdit
    Friend WithEvents MonedaTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents RfcEmisorCtaOrdTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents NumOperacionTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents MontoTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TipoCambioTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents NomBancoOrdExtTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents CtaOrdenanteTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents RfcEmisorCtaBenTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents CtaBeneficiarioTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents CadPagoTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents CertPagoTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents SelloPagoTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TipoCadPagoTextEdit As DevExpress.XtraEditors.ComboBoxEdit

    ' Propiedades y Delegados

    Public Property EditingRow As DataRow

    ' Sucesos

    Private Sub xFEC1030010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            ' With no row, the editors stay blank, but the caption below is still set.
            If EditingRow IsNot Nothing Then

                'Cargar informacion de cada campo

                FechaPagoTextEdit.Text = EditingRow("FechaPago").ToString
                ' Each column goes through ToString, so a DBNull value shows as an empty editor
                ' rather than raising.
                FormaPagoTextEdit.Text = EditingRow("FormaDePagoP").ToString
                MonedaTextEdit.Text = EditingRow("MonedaP").ToString
                TipoCambioTextEdit.Text = EditingRow("TipoCambioP").ToString
                MontoTextEdit.Text = EditingRow("Monto").ToString
                NumOperacionTextEdit.Text = EditingRow("NumOperacion").ToString
                RfcEmisorCtaOrdTextEdit.Text = EditingRow("RfcEmisorCtaOrd").ToString
                NomBancoOrdExtTextEdit.Text = EditingRow("NomBancoOrdExt").ToString
                CtaOrdenanteTextEdit.Text = EditingRow("CtaOrdenante").ToString
                RfcEmisorCtaBenTextEdit.Text = EditingRow("RfcEmisorCtaBen").ToString
                CtaBeneficiarioTextEdit.Text = EditingRow("CtaBeneficiario").ToString
                TipoCadPagoTextEdit.Text = EditingRow("TipoCadPago").ToString
                CertPagoTextEdit.Text = EditingRow("CertPago").ToString
                CadPagoTextEdit.Text = EditingRow("CadPago").ToString
                SelloPagoTextEdit.Text = EditingRow("SelloPago").ToString


            End If

            ' This sits outside the If, so the caption bar shows the form's Name whether or not a
            ' row was given.
            FormNameBarStaticItem.Caption = Name

        Catch ex As Exception
            ' Only the message is shown. The form still opens, with just the editors filled before
            ' the failure.
            MessageBox.Show(ex.Message, "Infomación", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub SaveBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        Try
            ' A failed check throws instead of returning False, so control jumps to the Catch
            ' below and the user sees which field is missing.
            If FormIsValid() Then

                'Asignar todos los valores a la columna del renglon

                EditingRow("FechaPago") = FechaPagoTextEdit.Text
                ' Plain text is assigned to every column. If a column's type can't take that text,
                ' the exception stops the loop here, and columns already assigned keep their new
                ' values.
                EditingRow("FormaDePagoP") = FormaPagoTextEdit.Text
                EditingRow("MonedaP") = MonedaTextEdit.Text
                EditingRow("TipoCambioP") = TipoCambioTextEdit.Text
                EditingRow("Monto") = MontoTextEdit.Text
                EditingRow("NumOperacion") = NumOperacionTextEdit.Text
                EditingRow("RfcEmisorCtaOrd") = RfcEmisorCtaOrdTextEdit.Text
                EditingRow("NomBancoOrdExt") = NomBancoOrdExtTextEdit.Text
                EditingRow("CtaOrdenante") = CtaOrdenanteTextEdit.Text
                EditingRow("RfcEmisorCtaBen") = RfcEmisorCtaBenTextEdit.Text
                EditingRow("CtaBeneficiario") = CtaBeneficiarioTextEdit.Text
                EditingRow("TipoCadPago") = TipoCadPagoTextEdit.Text
                EditingRow("CertPago") = CertPagoTextEdit.Text
                EditingRow("CadPago") = CadPagoTextEdit.Text
                EditingRow("SelloPago") = SelloPagoTextEdit.Text

                ' A caller that opened the form with ShowDialog gets OK only on this path. Closing
                ' any other way does not give OK.
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Function FormIsValid() As Boolean
        Try
            'Validar todos los campos

            ' Campos Obligatorios.

            If String.IsNullOrEmpty(FechaPagoTextEdit.Text) = True Then
                ' Focus moves to the first empty required field before throwing. The checks run in
                ' on-screen order: date, form of payment, currency, amount.
                FechaPagoTextEdit.Focus()
                Throw New Exception("El campo FechaPago es obligatorio.")
            End If

            If String.IsNullOrEmpty(FormaPagoTextEdit.Text) = True Then
                FormaPagoTextEdit.Focus()
                Throw New Exception("El campo FormaPago es obligatorio.")
            End If

            If String.IsNullOrEmpty(MonedaTextEdit.Text) = True Then
                MonedaTextEdit.Focus()
                Throw New Exception("El campo Moneda es obligatorio.")
            End If

            If String.IsNullOrEmpty(MontoTextEdit.Text) = True Then
                MontoTextEdit.Focus()
                Throw New Exception("El campo Monto es obligatorio.")
            End If

            ' Only these four fields are required. Every other field may be left empty and is
            ' saved as an empty string.
            Return True
        Catch ex As Exception
            ' Only the message is carried forward. The Save handler catches it and shows it.
            Throw New Exception(ex.Message)
        End Try


    End Function

End Class
