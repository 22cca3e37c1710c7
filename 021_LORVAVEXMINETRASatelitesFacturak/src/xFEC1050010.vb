' Checks that the document id, currency and payment method fields of a ribbon form are filled in,
' focusing the first empty one and reporting it as an exception.
Partial Public Class xFEC1050010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Friend WithEvents MonedaDRTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents IdDocumentoTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents MetodoDePagoDRTextEdit As DevExpress.XtraEditors.ComboBoxEdit

    ''' <summary>
    ''' Never returns False: a missing field arrives as an exception naming it, so callers must
    ''' catch it.
    ''' </summary>
    Private Function FormIsValid() As Boolean
        Try
            If String.IsNullOrEmpty(IdDocumentoTextEdit.Text) Then
                IdDocumentoTextEdit.Focus()
                Throw New Exception("El campo IdDocumento es obligatorio.")
            End If
            If String.IsNullOrEmpty(MonedaDRTextEdit.Text) Then
                MonedaDRTextEdit.Focus()
                Throw New Exception("El campo MonedaDR es obligatorio.")
            End If
            If String.IsNullOrEmpty(MetodoDePagoDRTextEdit.Text) Then
                MetodoDePagoDRTextEdit.Focus()
                Throw New Exception("El campo MetodoDePagoDR es obligatorio.")
            End If

            Return True
        Catch ex As Exception
            ' Callers receive only the message text, not the original exception.
            Throw New Exception(ex.Message)
        End Try
    End Function
End Class
