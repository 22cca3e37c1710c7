' Fills the grid with the results of GetComprobantesHastaLaFecha for a cut-off date, showing a
' wait form while the query runs and closing it afterwards. SetProgramMessage shows that wait form
' for a non-empty message and closes it for an empty one.
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessEntities
Namespace Forms
Public Class xFEP140010
    Public Property FechaCorte As Date

    Private Sub xFEP140010_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' bStart is cleared first so the body runs only once; bEnableEvents stays false during
        ' loading and is restored in Finally.
        If bStart Then
            bStart = False
            Me.FormNameBarStaticItem.Caption = Me.Name

            If bEnableEvents Then
                bEnableEvents = False

                Try
                    ' An unset FechaCorte holds the default Date value, which is before 1901, so
                    ' it falls back to one day before now.
                    If FechaCorte < #1/1/1901# Then FechaCorte = Now().AddDays(-1)

                    SetProgramMessage($"Espere un momento por favor", $"Cargando las facturas previas a {FechaCorte:dd/MM/yyyy}...")
                    Dim oComp As New CLS_ComprobanteBAL
                    GridControl1.DataSource = oComp.GetComprobantesHastaLaFecha(FechaCorte)

                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                Finally

                    ' An empty message closes the wait form, even when loading failed.
                    Call SetProgramMessage("", "")

                    Me.Cursor = Cursors.Default
                    bEnableEvents = True
                End Try
            End If
        End If
    End Sub

#Region "Formulario para esperar data"
    Public Overloads Sub SetProgramMessage(ByVal Caption As String, ByVal Message As String)
        If Not String.IsNullOrEmpty(Message) Then
            If Not SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.ShowWaitForm()
            End If
            SplashScreenManager1.SetWaitFormCaption(Caption)
            SplashScreenManager1.SetWaitFormDescription(Message)
            ' DoEvents lets the wait form repaint before the caller's blocking work continues.
            Application.DoEvents()
        Else
            If SplashScreenManager1.IsSplashFormVisible Then
                SplashScreenManager1.CloseWaitForm()
            End If
        End If

        ' Only the message is passed to the base method, not the caption.
        MyBase.SetProgramMessage(Message)

    End Sub
#End Region

End Class
End Namespace
