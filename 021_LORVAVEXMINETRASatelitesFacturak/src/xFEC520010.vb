' Lets the user pick an invoicing date and time, preset to now on load. The OK button accepts it
' only if it is neither later than now nor more than 72 hours back; otherwise it shows a message
' and resets the picker to now. SelectedDate exposes the chosen value.
Imports System.ComponentModel

Public Class xFEC520010

#Region "Operations"

    Private Sub xFEC520010_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.xdtpFecha.EditValue = Date.Now
    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property SelectedDate As Date

        Get

            ' A time on an earlier day gets one minute added: 09:59 yesterday returns 10:00.
            If Me.xdtpFecha.DateTime.Date < Now.Date Then
                Return Me.xdtpFecha.DateTime.AddMinutes(1)
            End If

            Return Me.xdtpFecha.DateTime

        End Get

    End Property

#End Region

#Region "Methods"

    Private Sub SimpleButton1_Click(sender As System.Object, e As System.EventArgs) Handles SimpleButton1.Click

        ' Applies the same one-minute adjustment as SelectedDate, so the checks test the value
        ' that is exposed.
        Dim df As Date = Me.xdtpFecha.DateTime

        If Me.xdtpFecha.DateTime.Date < Now.Date Then
            df = Me.xdtpFecha.DateTime.AddMinutes(1)
        End If

        ' Rejects any moment later than now, including later today.
        If Not (df <= Now) Then
            MessageBox.Show("La fecha de Facturación NO puede ser posterior al día de hoy.")
            Me.xdtpFecha.DateTime = Now
            Exit Sub
        End If

        ' Compares full date and time, not whole days, as stamping allows 72 hours: at 10:00 on
        ' the 5th the limit is 10:00 on the 2nd, and the message names that time.
        If Not (df >= Now.AddHours(-72)) Then
            MessageBox.Show(String.Format("La fecha de Facturación NO puede ser anterior al dia {0}", Now.AddHours(-72).ToString("g")))
            Me.xdtpFecha.DateTime = Now
            Exit Sub
        End If

        ' This is the only path that closes the dialog with OK.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub 'SimpleButton1_Click

    Private Sub SimpleButton2_Click(sender As System.Object, e As System.EventArgs) Handles SimpleButton2.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

#End Region

End Class
