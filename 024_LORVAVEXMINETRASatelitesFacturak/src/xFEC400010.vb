' Runs a wizard that gathers a series' RFC, series name, approval number and year, and folio
' range, and then writes a response .lf file from them. The values come either from an XML request
' file or from typed fields. One CLS_SerieInfo in m_SerieInfo, created on Load, is the shared
' state. LoadXmlFile or the manual branch fills it when the generation page opens, the labels show
' it, and btnGenerar passes it to CLS_SerieBAL. SelectedPageChanging redirects Next and Back
' according to RadioGroup1, where index 0 is the file route.
Imports DevExpress.LookAndFeel
Imports System.Xml
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Public Class xFEC400010
    ''' <summary>
    ''' Both routes write into this same object, so values from one route remain until the other
    ''' route overwrites them; it is replaced with a fresh instance only after a failed file read.
    ''' </summary>
    Private m_SerieInfo As CLS_SerieInfo
    Private Sub xFEC400010_Load(sender As Object, e As EventArgs) Handles Me.Load
        m_SerieInfo = New CLS_SerieInfo
    End Sub

    Private Sub btneFile_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles btneFile.ButtonClick
        Try
            ' Clearing the name stops an earlier pick from being preselected; the chosen path goes
            ' into btneFile.Text, which LoadXmlFile reads later.
            ofdFile.FileName = ""
            ofdFile.Filter = "(*.lf)|*.lf"
            If ofdFile.ShowDialog() = DialogResult.OK Then
                btneFile.Text = ofdFile.FileName
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    Private Sub WizardControl1_SelectedPageChanged(sender As Object, e As DevExpress.XtraWizard.WizardPageChangedEventArgs) Handles WizardControl1.SelectedPageChanged

        'Setup the last page.
        If e.Page Is wpGenerarcion And e.Direction = DevExpress.XtraWizard.Direction.Forward Then
            ' Next stays off here, so the only way forward from this page is btnGenerar, which
            ' sets wpFinalizar itself.
            e.Page.AllowNext = False
            If RadioGroup1.SelectedIndex = 0 Then
                ' Generar stays off when the request file cannot be read.
                btnGenerar.Enabled = LoadXmlFile(btneFile.Text) IsNot Nothing
            Else
                btnGenerar.Enabled = True
                m_SerieInfo.Rfc = txtRfc.Text
                m_SerieInfo.Serie = txtSerie.Text
                ' Val reads the leading number and ignores the rest, so "12abc" gives 12 and an
                ' empty box gives 0; CInt then rounds half to even, so 2.5 becomes 2.
                m_SerieInfo.ApprovalNumber = CInt(Val(txtNoAprobacion.Text))
                m_SerieInfo.ApprovalYear = CInt(Val(txtAnioAprobacion.Text))
                m_SerieInfo.FirstFolio = CLng(Val(txtFolioInicio.Text))
                m_SerieInfo.LastFolio = CLng(Val(txtFolioFin.Text))
                m_SerieInfo.SerialKey = ""
            End If
            'Fill the labels on the last page.
            lblRfc.Text = m_SerieInfo.Rfc
            lblSerie.Text = m_SerieInfo.Serie
            lblNoAprobacion.Text = m_SerieInfo.ApprovalNumber.ToString
            lblAnioAprobacion.Text = m_SerieInfo.ApprovalYear.ToString
            lblFolioInicial.Text = m_SerieInfo.FirstFolio.ToString
            lblFolioFinal.Text = m_SerieInfo.LastFolio.ToString
            ' Example: Rfc ABC, Serie A and folios 1 to 100 give ABC_A_1_100_response.lf.
            btneFileOutput.Text = m_SerieInfo.Rfc & "_" & m_SerieInfo.Serie & "_" & m_SerieInfo.FirstFolio.ToString & "_" & m_SerieInfo.LastFolio.ToString & "_response.lf"

            Return
        End If

        ' For the Completion Page, disable the 'Back' and 'Cancel' buttons.
        If e.Page Is wpFinalizar And e.Direction = DevExpress.XtraWizard.Direction.Forward Then
            e.Page.AllowBack = False
            e.Page.AllowCancel = False
        End If

    End Sub
    Private Sub WizardControl1_SelectedPageChanging(sender As Object, e As DevExpress.XtraWizard.WizardPageChangingEventArgs) Handles WizardControl1.SelectedPageChanging

        ' Any index other than 0 skips straight from wpSeleccion to wpManual.
        If e.PrevPage Is wpSeleccion AndAlso e.Direction = DevExpress.XtraWizard.Direction.Forward AndAlso Me.RadioGroup1.SelectedIndex > 0 Then
            e.Page = wpManual
        End If

        ' The file route goes from wpArchivo directly to the generation page, passing over
        ' wpManual.
        If e.PrevPage Is wpArchivo AndAlso e.Direction = DevExpress.XtraWizard.Direction.Forward AndAlso Me.RadioGroup1.SelectedIndex = 0 Then
            e.Page = wpGenerarcion
        End If

        ' Back from wpManual returns to wpSeleccion, undoing the forward skip.
        If e.PrevPage Is wpManual AndAlso e.Direction = DevExpress.XtraWizard.Direction.Backward Then
            e.Page = wpSeleccion
        End If

        If e.PrevPage Is wpGenerarcion AndAlso e.Direction = DevExpress.XtraWizard.Direction.Backward AndAlso Me.RadioGroup1.SelectedIndex = 0 Then
            e.Page = wpArchivo
        End If

    End Sub
    Private Function LoadXmlFile(ByVal FileName As String) As CLS_SerieInfo
        Dim Resp As CLS_SerieInfo = Nothing
        Dim nodeList As XmlNodeList
        Dim Rfc, Serie As String
        Dim ApprovalNumber, ApprovalYear As Double
        Dim FirstFolio, LastFolio As Double
        Try
            If IO.File.Exists(FileName.Trim) Then
                Dim myXmlDocument As New XmlDocument
                ' With no resolver, external DTDs and entities referenced by the file are not
                ' fetched.
                myXmlDocument.XmlResolver = Nothing
                myXmlDocument.Load(FileName)
                ' The XPath matches only a root element named Folios, so the loop runs at most
                ' once; any other root leaves m_SerieInfo unchanged, and it is still returned.
                nodeList = myXmlDocument.SelectNodes("/Folios")
                For Each node As XmlNode In nodeList
                    Rfc = node.ChildNodes.Item(0).InnerText
                    Serie = node.ChildNodes.Item(1).InnerText
                    ApprovalNumber = Val(node.ChildNodes.Item(2).InnerText)
                    ApprovalYear = Val(node.ChildNodes.Item(3).InnerText)
                    FirstFolio = Val(node.ChildNodes.Item(4).InnerText)
                    ' Children are read by position, not by name, and index 5 is not read. A file
                    ' with fewer than seven children under Folios throws here, and the catch shows
                    ' the message, clears m_SerieInfo and returns Nothing.
                    LastFolio = Val(node.ChildNodes.Item(6).InnerText)
                    m_SerieInfo.Rfc = Rfc
                    m_SerieInfo.Serie = Serie
                    m_SerieInfo.ApprovalNumber = CInt(ApprovalNumber)
                    m_SerieInfo.ApprovalYear = CInt(ApprovalYear)
                    m_SerieInfo.FirstFolio = CLng(FirstFolio)
                    m_SerieInfo.LastFolio = CLng(LastFolio)
                    m_SerieInfo.SerialKey = ""
                Next
            End If
            ' This line is also reached when the file does not exist, so the current m_SerieInfo
            ' is returned then rather than Nothing.
            Resp = m_SerieInfo
        Catch ex As Exception
            m_SerieInfo = New CLS_SerieInfo
            MessageBox.Show(ex.Message & "")
        End Try
        Return Resp
    End Function
    Private Sub btnGenerar_Click(sender As Object, e As EventArgs) Handles btnGenerar.Click

        Try
            ' The last three arguments are passed as 0, 0 and an empty string. Only a result above
            ' zero counts as success and moves the wizard to wpFinalizar, where
            ' SelectedPageChanged turns off Back and Cancel if the move arrives as Forward.
            If CLS_SerieBAL.CreateResponseSerieFile(btneFileOutput.Text, m_SerieInfo, 0, 0, "") > 0 Then
                MessageBox.Show("Archivo de activacion generado")
                Me.WizardControl1.SelectedPage = wpFinalizar
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try

    End Sub
End Class
