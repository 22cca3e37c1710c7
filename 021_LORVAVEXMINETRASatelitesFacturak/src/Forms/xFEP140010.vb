' On its first load, fills the grid with invoices up to FechaCorte, fetched through
' CLS_ComprobanteBAL, while a wait form is shown. FechaCorte should be set before the form loads.
' bStart lets the body run once, and bEnableEvents is cleared while it runs.
Option Strict Off
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Namespace Forms
Public Class xFEP140010

    Public Property FechaCorte As DateTime

    Private Sub xFEP140010_Load(sender As Object, e As EventArgs) Handles Me.Load
        If bStart = True Then
            bStart = False
            FormNameBarStaticItem.Caption = Me.Name
            If bEnableEvents = True Then
                bEnableEvents = False
                Try
                    ' An unset DateTime (01/01/0001) falls below 1901, so it becomes yesterday at
                    ' the current time of day.
                    If FechaCorte < #01/01/1901# Then FechaCorte = Now.AddDays(-1)

                    SetProgramMessage("Espere un momento por favor", String.Format("Cargando las facturas previas a {0}...", FechaCorte.ToString("dd/MM/yyyy")))

                    Dim oObjeto As New CLS_ComprobanteBAL
                    Me.GridControl1.DataSource = oObjeto.GetComprobantesHastaLaFecha(FechaCorte)
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                Finally
                    ' The empty message closes the wait form after both success and error.
                    SetProgramMessage("", "")
                    Me.Cursor = Cursors.Default
                    bEnableEvents = True
                End Try
            End If
        End If
    End Sub

#Region " Mensajes del programa "
    ''' <summary>
    ''' A non-empty message shows or updates the wait form, and DoEvents lets it repaint before the
    ''' blocking query. An empty one closes it. Either way the message is passed to the base class.
    ''' </summary>
    Overloads Sub SetProgramMessage(ByVal Caption As String, ByVal Message As String)
        If String.IsNullOrEmpty(Message) = False Then
            If SplashScreenManager1.IsSplashFormVisible = False Then SplashScreenManager1.ShowWaitForm()
            SplashScreenManager1.SetWaitFormCaption(Caption)
            SplashScreenManager1.SetWaitFormDescription(Message)
            Application.DoEvents()
        Else
            If SplashScreenManager1.IsSplashFormVisible Then SplashScreenManager1.CloseWaitForm()
        End If
        MyBase.SetProgramMessage(Message)
    End Sub

#End Region

End Class
End Namespace
