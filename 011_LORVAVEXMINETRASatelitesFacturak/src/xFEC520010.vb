' Lets the user pick an invoicing date, defaulting to the current moment, and accepts it only if
' it is not in the future and no more than 72 hours back. OK closes the dialog with
' DialogResult.OK, after which callers read SelectedDate, which applies the same one-minute shift
' as the check.
Imports DevExpress.XtraEditors

Public Class xFEC520010

    Private Sub xFEC520010_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.xdtpFecha.EditValue = Date.Now

    End Sub

    ''' <summary>
    ''' A time on an earlier calendar day gains one minute, so 23:59 yesterday becomes 00:00 today;
    ''' today's times are returned unchanged.
    ''' </summary>
    Public ReadOnly Property SelectedDate As DateTime
        Get
            If Me.xdtpFecha.DateTime.Date < Now.Date Then
                Return Me.xdtpFecha.DateTime.AddMinutes(1)
            Else
                Return Me.xdtpFecha.DateTime
            End If
        End Get
    End Property

    Private Sub SimpleButton1_Click(sender As System.Object, e As System.EventArgs) Handles SimpleButton1.Click
        Dim dtFecha As DateTime = Me.xdtpFecha.DateTime
        ' Applying the same shift as SelectedDate means the validated value equals what the caller
        ' later reads.
        If Me.xdtpFecha.DateTime.Date < Now.Date Then
            dtFecha = Me.xdtpFecha.DateTime.AddMinutes(1)
        End If


        ' Bounds include time of day, as stamping allows 72 hours: at 10:00 on the 10th, the
        ' earliest accepted is 10:00 on the 7th, and the message names that time.
        If dtFecha > Now Then
            MessageBox.Show("La fecha de Facturación NO puede ser posterior al día de hoy.")
            ' On rejection the picker resets to now and the dialog stays open for another attempt.
            Me.xdtpFecha.DateTime = Now
        ElseIf dtFecha < Now.AddHours(-72) Then
            MessageBox.Show(String.Format("La fecha de Facturación NO puede ser anterior al dia {0}", Now.AddHours(-72).ToString("g")))
            Me.xdtpFecha.DateTime = Now
        Else
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub SimpleButton2_Click(sender As System.Object, e As System.EventArgs) Handles SimpleButton2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
