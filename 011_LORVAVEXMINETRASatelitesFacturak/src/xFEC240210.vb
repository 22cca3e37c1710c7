' Drives a wizard that registers a folio series from a .lf XML file. Loading fills the
' document-type combo and creates one shared CLS_SerieInfo that every step fills in. Leaving the
' file page parses the file into it and checks its serial key, leaving the type page stores the
' operation type, and leaving the summary page saves it through CLS_SerieBAL after a SAT check. A
' failed step keeps the wizard on the page being left by setting e.Page back to it.
Imports DevExpress.XtraWizard
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports System.Xml

Public Class xFEC240210
    Dim auxdt As DataTable
    ''' <summary>
    ''' Single series record shared by all wizard steps; LoadXmlFile writes into it and
    ''' ActivateFolioSerie saves it.
    ''' </summary>
    Dim m_SerieInfo As CLS_SerieInfo
    Private Sub xFEC240210_Load(sender As Object, e As EventArgs) Handles Me.Load
        InitData()
        ' Created after InitData, which does not touch it, and before any page change can read it.
        m_SerieInfo = New CLS_SerieInfo
    End Sub

    Private Sub WizardControl1_SelectedPageChanged(ByVal sender As Object, ByVal e As WizardPageChangedEventArgs) Handles WizardControl1.SelectedPageChanged
        If e.Page Is wpFinalizar Then
            If e.Direction = Direction.Forward Then
                ' Forward arrival here means leaving wpInfo succeeded, which only happens when
                ' ActivateFolioSerie saved the series; back and cancel are then switched off.
                e.Page.AllowBack = False
                e.Page.AllowCancel = False
            End If
        End If

        If e.Page Is wpInfo Then
            If e.Direction = Direction.Forward Then
                ' The summary is rebuilt from scratch on every forward entry, so it shows the
                ' current combo and checkbox values.
                lblInfo.Text = "Informacion:" & vbCrLf
                lblInfo.Text += vbTab & "Tipo: " & cmbTipo.Text & vbCrLf
                lblInfo.Text += vbTab & "Serie: " & m_SerieInfo.Serie & vbCrLf
                lblInfo.Text += vbTab & "RFC: " & m_SerieInfo.Rfc & vbCrLf
                lblInfo.Text += vbTab & "No. Aprobación: " & m_SerieInfo.ApprovalNumber.ToString & vbCrLf
                lblInfo.Text += vbTab & "Año Aprobación: " & m_SerieInfo.ApprovalYear.ToString & vbCrLf
                lblInfo.Text += vbTab & "Folio Inicial: " & m_SerieInfo.FirstFolio.ToString & vbCrLf
                lblInfo.Text += vbTab & "Folio Final: " & m_SerieInfo.LastFolio.ToString & vbCrLf
                lblInfo.Text += vbTab & "Key: " & m_SerieInfo.SerialKey & vbCrLf
                If chkTimbraFactura.Checked Then
                    lblInfo.Text += vbTab & "Timbra Factura: Si" & vbCrLf
                Else
                    lblInfo.Text += vbTab & "Timbra Factura: No" & vbCrLf
                End If

            End If
        End If
    End Sub

    Private Sub WizardControl1_SelectedPageChanging(sender As Object, e As WizardPageChangingEventArgs) Handles WizardControl1.SelectedPageChanging
        If e.PrevPage Is wpArchivo Then
            If e.Direction = Direction.Forward Then
                If Not ValidateFile(btneFile.Text) Then
                    ' Keeps the user on the file page; the series lookup below still runs with
                    ' whatever LoadXmlFile put into m_SerieInfo.
                    e.Page = wpArchivo
                End If
                Dim mserieBAL As New CLS_SerieBAL
                Dim mserie = mserieBAL.GetSeriesBySerie(m_SerieInfo.Serie)
                If Not IsNothing(mserie) Then
                    ' A series returned with Id 0 leaves both controls editable. With Id 5, say,
                    ' both are locked and the combo is set to that series' stored OperationType.
                    cmbTipo.Enabled = (mserie.Id = 0)
                    chkTimbraFactura.Enabled = cmbTipo.Enabled
                    If mserie.Id > 0 Then
                        cmbTipo.SelectedValue = mserie.OperationType
                    End If
                End If
            End If
        End If
        If e.PrevPage Is wpTipoDocumentos Then
            If e.Direction = Direction.Forward Then
                Dim mSerieDesc = cmbTipo.SelectedText
                ' Compares the displayed description text, so only an entry whose text is exactly
                ' "RETENCIONES" marks the series as a retention.
                m_SerieInfo.IsRetencion = (cmbTipo.Text = "RETENCIONES")
                m_SerieInfo.OperationType = CInt(cmbTipo.SelectedValue)
            End If
        End If
        If e.PrevPage Is wpInfo Then
            If e.Direction = Direction.Forward Then
                ' A False result, from a failed save, a declined prompt or an exception, keeps the
                ' wizard on the summary page.
                Dim mcancel As Boolean = Not ActivateFolioSerie(m_SerieInfo)
                If mcancel Then
                    e.Page = wpInfo
                End If
            End If
        End If

    End Sub

    Private Sub btneFile_ButtonClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles btneFile.ButtonClick
        Try
            ofdFile.FileName = ""
            ofdFile.Filter = "(*.lf)|*.lf"
            If ofdFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
                btneFile.Text = ofdFile.FileName
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")

        End Try
    End Sub

    Private Sub InitData()
        Try
            Dim mMgr = New CLS_TipoComprobanteBAL
            Dim dt = mMgr.GetTiposComprobanteTable()
            auxdt = dt.Copy
            cmbTipo.DataSource = dt
            cmbTipo.DisplayMember = "TypeDescription"
            ' SelectedValue therefore yields the num_doc column, which the type page converts with
            ' CInt into OperationType.
            cmbTipo.ValueMember = "num_doc"
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    cmbTipo.SelectedIndex = 0
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")

        End Try
    End Sub

    Private Function ValidateFile(ByVal FileName As String) As Boolean
        Try
            Dim mMgr As New CLS_SerieBAL
            ' LoadXmlFile returns Nothing only when reading threw; otherwise the key check runs on
            ' the shared m_SerieInfo.
            If LoadXmlFile(FileName) Is Nothing Then Return False
            Dim mBoo = mMgr.IsValidSerialKey(m_SerieInfo)

            Return mBoo
        Catch ex As Exception
            MessageBox.Show(ex.Message & "", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try
    End Function

    Private Function LoadXmlFile(ByVal FileName As String) As CLS_SerieInfo
        Try
            If IO.File.Exists(FileName.Trim) Then
                Dim xmlDoc As New XmlDocument
                xmlDoc.Load(FileName)
                Dim nodeList As XmlNodeList
                ' Only a root element named Folios matches, so the loop runs at most once.
                nodeList = xmlDoc.SelectNodes("/Folios")
                For Each node As XmlNode In nodeList
                    ' Children are read by position, not by name, and position 5 is skipped; a
                    ' file with fewer than eight children throws here and is caught below.
                    Dim mRFC As String = node.ChildNodes(0).InnerText
                    Dim mSerial As String = node.ChildNodes(1).InnerText
                    ' Val reads the leading number of the text: "123" gives 123, "12ab" gives 12,
                    ' and text with no leading digits gives 0.
                    Dim mAprobation As Double = Val(node.ChildNodes(2).InnerText)
                    Dim mYear As Double = Val(node.ChildNodes(3).InnerText)
                    Dim mFolioI As Double = Val(node.ChildNodes(4).InnerText)
                    Dim mFolioF As Double = Val(node.ChildNodes(6).InnerText)
                    Dim mKey As String = node.ChildNodes(7).InnerText
                    ' The whole file's XML is kept so it can be saved with the folio record.
                    Dim mXml As String = xmlDoc.InnerXml
                    m_SerieInfo.Rfc = mRFC
                    m_SerieInfo.Serie = mSerial.Trim
                    m_SerieInfo.ApprovalNumber = mAprobation
                    m_SerieInfo.ApprovalYear = mYear
                    m_SerieInfo.FirstFolio = mFolioI
                    m_SerieInfo.LastFolio = mFolioF
                    m_SerieInfo.SerialKey = mKey
                    m_SerieInfo.XmlFolios = mXml
                    m_SerieInfo.Active = True
                Next
            End If
            ' Returns the shared object itself, not a new copy.
            LoadXmlFile = m_SerieInfo
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")

        End Try
    End Function

    Private Function ActivateFolioSerie(ByVal SerieInfo As CLS_SerieInfo) As Boolean
        Try
            Dim mMgr = New CLS_SerieBAL
            If chkTimbraFactura.Checked Then
                SerieInfo.TimbraFactura = "S"
            Else
                SerieInfo.TimbraFactura = "N"
            End If
            Dim mFolio As New CLS_FoliosInfo
            mFolio.ApprovalNumber = SerieInfo.ApprovalNumber
            mFolio.ApprovalYear = SerieInfo.ApprovalYear
            mFolio.FirstFolio = SerieInfo.FirstFolio
            mFolio.LastFolio = SerieInfo.LastFolio
            mFolio.SerialKey = SerieInfo.SerialKey
            mFolio.XmlFolios = SerieInfo.XmlFolios
            ' Folios is replaced by exactly one entry copied from the series fields.
            SerieInfo.Folios.Clear()
            SerieInfo.Folios.Add(mFolio)
            Dim result As String = ""
            Try
                Dim mgr As New CLS_SerieBAL()
                ' An empty result means the folios passed; any other text is a message shown to
                ' the user. The values come from m_SerieInfo, the same object the wizard passes
                ' in.
                result = mgr.FoliosAreValidForSAT(m_SerieInfo.Rfc, m_SerieInfo.ApprovalNumber, m_SerieInfo.ApprovalYear, m_SerieInfo.Serie, m_SerieInfo.FirstFolio)
            Catch ex As Exception
                ' A failed check is turned into a message so the user is still asked whether to
                ' save.
                result = "El serie no ha sido validada con el archivo de folios publicado por el SAT. Es recomendable que primero actualice la lista de folios SAT con el botón [Folios SAT] de la pantalla anterior."
            End Try
            ' OrElse skips the prompt when the check passed; otherwise saving needs a Yes. A No
            ' answer reaches no Return, so the function yields False.
            If String.IsNullOrEmpty(result) OrElse MessageBox.Show(String.Format("{0} ¿Desea registrar los folios sin haber sido validados?", result), "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                Dim res = mMgr.Save(SerieInfo, False)
                ' Only a positive result from Save counts as success.
                If res > 0 Then
                    Return True
                Else
                    Return False
                End If
            End If

        Catch ex As Exception
            ' Any exception from building or saving the series also ends with the default False.
            MessageBox.Show(ex.Message & "", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Function

End Class
