' Drives a wizard that registers a folio series read from a .lf file. InitData fills the
' document-type combo, and Load then creates m_SerieInfo, the single record that every later step
' shares. Leaving the file page loads the file into that record and checks its serial key, and
' leaving the type page stores the chosen type. Arriving at the info page shows a summary, and
' leaving it saves the series through ActivateFolioSerie. A failed step sets e.Page back to the
' current page, so the wizard does not move on.
Option Strict Off
Imports DevExpress.XtraWizard
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Core

Public Class xFEC240210
    Dim auxdt As DataTable
    ''' <summary>
    ''' LoadXmlFile fills this record, the type page adds to it, wpInfo displays it and
    ''' ActivateFolioSerie saves it. It is created in Load after InitData, so InitData must not use
    ''' it.
    ''' </summary>
    Dim m_SerieInfo As CLS_SerieInfo


    Private Sub xFEC240210_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call InitData()
        m_SerieInfo = New CLS_SerieInfo
    End Sub

    ''' <summary>
    ''' Runs after the page has switched and only reacts to forward moves. Reaching the final page
    ''' turns off Back and Cancel, so a series that was just saved cannot be stepped back over.
    ''' </summary>
    Private Sub WizardControl1_SelectedPageChanged(sender As Object, e As DevExpress.XtraWizard.WizardPageChangedEventArgs) Handles WizardControl1.SelectedPageChanged
        If e.Page Is wpFinalizar Then
            If e.Direction = Direction.Forward Then
                e.Page.AllowBack = False
                e.Page.AllowCancel = False
            End If
        End If

        If e.Page Is wpInfo Then
            If e.Direction = Direction.Forward Then
                lblInfo.Text = "Informacion:" + vbCrLf
                lblInfo.Text += vbTab + "Tipo: " + Me.cmbTipo.Text + vbCrLf
                lblInfo.Text += vbTab + "Serie: " + Me.m_SerieInfo.Serie + vbCrLf
                lblInfo.Text += vbTab + "RFC: " + Me.m_SerieInfo.Rfc + vbCrLf
                lblInfo.Text += vbTab + "No. Aprobación: " + Me.m_SerieInfo.ApprovalNumber.ToString + vbCrLf
                lblInfo.Text += vbTab + "Año Aprobación: " + Me.m_SerieInfo.ApprovalYear.ToString + vbCrLf
                lblInfo.Text += vbTab + "Folio Inicial: " + Me.m_SerieInfo.FirstFolio.ToString + vbCrLf
                lblInfo.Text += vbTab + "Folio Final: " + Me.m_SerieInfo.LastFolio.ToString + vbCrLf
                lblInfo.Text += vbTab + "Key: " + Me.m_SerieInfo.SerialKey + vbCrLf
                ' The flag is read from the checkbox here rather than from m_SerieInfo, because
                ' TimbraFactura is only written later, in ActivateFolioSerie.
                If Me.chkTimbraFactura.Checked Then
                    lblInfo.Text += vbTab + "Timbra Factura: Si" + vbCrLf
                Else
                    lblInfo.Text += vbTab + "Timbra Factura: No" + vbCrLf
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs before the switch. Assigning e.Page replaces the target page, which is how each check
    ''' keeps the user on the page being left.
    ''' </summary>
    Private Sub WizardControl1_SelectedPageChanging(ByVal sender As Object, ByVal e As DevExpress.XtraWizard.WizardPageChangingEventArgs) Handles WizardControl1.SelectedPageChanging
        Dim serieBAL As CLS_SerieBAL
        Dim serieInfo1 As CLS_SerieInfo

        If e.PrevPage Is wpArchivo Then
            If e.Direction = Direction.Forward Then
                If ValidateFile(Me.btneFile.Text) Then
                Else
                    e.Page = Me.wpArchivo
                End If

                ' Looks up the series just read from the file. A stored series (Id > 0) locks the
                ' type combo and checkbox and shows its saved type. Id 0 leaves both editable.
                serieBAL = New CLS_SerieBAL
                serieInfo1 = serieBAL.GetSeriesBySerie(Me.m_SerieInfo.Serie)
                If Not IsNothing(serieInfo1) Then
                    Me.cmbTipo.Enabled = (serieInfo1.Id = 0)
                    Me.chkTimbraFactura.Enabled = Me.cmbTipo.Enabled
                    If serieInfo1.Id > 0 Then
                        Me.cmbTipo.SelectedValue = serieInfo1.OperationType
                    End If
                End If

            End If
        End If

        If e.PrevPage Is wpTipoDocumentos Then
            If e.Direction = Direction.Forward Then
                Dim tmpTipo As String
                tmpTipo = Me.cmbTipo.SelectedText
                ' String.Equals here is ordinal, so only the exact display text "RETENCIONES"
                ' marks a withholding series. OperationType takes the combo's num_doc value.
                Me.m_SerieInfo.IsRetencion = String.Equals(cmbTipo.Text, "RETENCIONES")
                Me.m_SerieInfo.OperationType = cmbTipo.SelectedValue
            End If
        End If

        If e.PrevPage Is wpInfo Then
            If e.Direction = Direction.Forward Then
                ' A save that fails, an error, or a "No" to the confirmation all return False,
                ' which keeps the wizard on the info page.
                If Not ActivateFolioSerie(Me.m_SerieInfo) Then
                    e.Page = Me.wpInfo
                End If
            End If
        End If
    End Sub

    Private Sub btneFile_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles btneFile.ButtonClick
        Try
            ' Clearing FileName first stops the dialog from opening on the previous choice. The
            ' filter lists only .lf files.
            ofdFile.FileName = ""
            ofdFile.Filter = "(*.lf)|*.lf"
            If ofdFile.ShowDialog = Windows.Forms.DialogResult.OK Then
                btneFile.Text = ofdFile.FileName
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message + "")
        End Try
    End Sub

    ''' <summary>
    ''' Binds the document types to the combo, showing TypeDescription and storing num_doc, then
    ''' selects the first row when there is one. Any error is shown in a message box, and the combo
    ''' stays empty.
    ''' </summary>
    Private Sub InitData()
        Dim doctypedt As DataTable

        Try
            Dim tipodocumentadapter As CLS_TipoComprobanteBAL = New CLS_TipoComprobanteBAL
            doctypedt = tipodocumentadapter.GetTiposComprobanteTable()
            auxdt = doctypedt.Copy()

            Me.cmbTipo.DataSource = doctypedt
            Me.cmbTipo.DisplayMember = "TypeDescription"
            Me.cmbTipo.ValueMember = "num_doc"
            If Not doctypedt Is Nothing Then
                If doctypedt.Rows.Count > 0 Then Me.cmbTipo.SelectedIndex = 0
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message + "")
        End Try
    End Sub

    ''' <summary>
    ''' Returns False when loading gives Nothing. Otherwise the serial-key check runs on the shared
    ''' m_SerieInfo. After an exception it shows a message and falls through, so the result is the
    ''' default False.
    ''' </summary>
    Private Function ValidateFile(FileName As String) As Boolean
        Try

            Dim serieBAL As CLS_SerieBAL = New CLS_SerieBAL()
            If LoadXmlFile(FileName) Is Nothing Then Return False
            Return serieBAL.IsValidSerialKey(Me.m_SerieInfo)
        Catch ex As Exception
            MessageBox.Show(ex.Message + "", "Informacion", Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Function

    ''' <summary>
    ''' Reads the file as XML and copies it into the shared m_SerieInfo. The result is Nothing only
    ''' when an exception occurs, such as malformed XML or fewer than eight children. A missing file
    ''' still returns m_SerieInfo with its fields unchanged.
    ''' </summary>
    Private Function LoadXmlFile(ByVal FileName As String) As CLS_SerieInfo
        Dim datos As CLS_SerieInfo = Nothing
        Dim xdoc As Xml.XmlDocument
        Dim xnl As Xml.XmlNodeList
        Dim xrfc As String
        Dim xserie As String

        Dim appNumber As Double
        Dim appYear As Double
        Dim firstFolio As Double
        Dim lastFolio As Double

        Dim serialkey As String
        Dim XmlFolios As String

        Try
            If System.IO.File.Exists(FileName.Trim) Then
                xdoc = New Xml.XmlDocument
                xdoc.Load(FileName)

                xnl = xdoc.SelectNodes("/Folios")

                ' Children are read by position: 0 RFC, 1 series, 2 approval number, 3 approval
                ' year, 4 first folio, 6 last folio, 7 key. Index 5 is skipped. Val reads the
                ' leading number, so "12abc" gives 12 and text with no number gives 0.
                For Each xnode As Xml.XmlNode In xnl
                    xrfc = xnode.ChildNodes(0).InnerText
                    xserie = xnode.ChildNodes(1).InnerText

                    appNumber = Val(xnode.ChildNodes(2).InnerText)
                    appYear = Val(xnode.ChildNodes(3).InnerText)
                    firstFolio = Val(xnode.ChildNodes(4).InnerText)
                    lastFolio = Val(xnode.ChildNodes(6).InnerText)
                    serialkey = xnode.ChildNodes(7).InnerText
                    ' The whole document's XML is kept, not just this node's, and it is saved with
                    ' the folios.
                    XmlFolios = xdoc.InnerXml


                    m_SerieInfo.Rfc = xrfc
                    m_SerieInfo.Serie = xserie.Trim
                    m_SerieInfo.ApprovalNumber = appNumber
                    m_SerieInfo.ApprovalYear = appYear
                    m_SerieInfo.FirstFolio = firstFolio
                    m_SerieInfo.LastFolio = lastFolio
                    m_SerieInfo.SerialKey = serialkey
                    m_SerieInfo.XmlFolios = XmlFolios
                    m_SerieInfo.Active = True

                Next

            End If

            datos = m_SerieInfo

        Catch ex As Exception
            MessageBox.Show(ex.Message + "")
        End Try
        Return datos
    End Function

    ''' <summary>
    ''' Sets TimbraFactura to "S" or "N" and replaces Folios with one entry built from the series.
    ''' It then runs the SAT folio check and saves with the second argument False. The result is
    ''' True only when Save returns a value above 0.
    ''' </summary>
    Private Function ActivateFolioSerie(ByVal SerieInfo As CLS_SerieInfo) As Boolean
        Dim serieBAL As CLS_SerieBAL
        Dim foliosinfo As CLS_FoliosInfo

        Dim saveResult As Integer

        Try
            serieBAL = New CLS_SerieBAL

            If Me.chkTimbraFactura.Checked Then
                SerieInfo.TimbraFactura = "S"
            Else
                SerieInfo.TimbraFactura = "N"
            End If

            foliosinfo = New CLS_FoliosInfo
            foliosinfo.ApprovalNumber = SerieInfo.ApprovalNumber
            foliosinfo.ApprovalYear = SerieInfo.ApprovalYear
            foliosinfo.FirstFolio = SerieInfo.FirstFolio
            foliosinfo.LastFolio = SerieInfo.LastFolio
            foliosinfo.SerialKey = SerieInfo.SerialKey
            foliosinfo.XmlFolios = SerieInfo.XmlFolios

            SerieInfo.Folios.Clear()
            SerieInfo.Folios.Add(foliosinfo)

            Dim strMsg As String = ""
            ' The SAT check reads m_SerieInfo, which the only caller passes in as SerieInfo. If
            ' the check throws, a fixed advisory message takes its place, so the user is still
            ' asked before saving.
            Try
                strMsg = New CLS_SerieBAL().FoliosAreValidForSAT(Me.m_SerieInfo.Rfc, Me.m_SerieInfo.ApprovalNumber, Me.m_SerieInfo.ApprovalYear, Me.m_SerieInfo.Serie, Me.m_SerieInfo.FirstFolio)
            Catch ex As Exception
                strMsg = "El serie no ha sido validada con el archivo de folios publicado por el SAT. Es recomendable que primero actualice la lista de folios SAT con el botón [Folios SAT] de la pantalla anterior."
            End Try
            Dim result As Boolean = True
            ' An empty message means the check passed, so the save runs without asking. If the
            ' user answers No, the method ends without a Return and yields False.
            If Not String.IsNullOrEmpty(strMsg) Then
                result = MessageBox.Show(String.Format("{0} ¿Desea registrar los folios sin haber sido validados?", strMsg), "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes
            End If

            If result Then
                saveResult = serieBAL.Save(SerieInfo, False)
                If saveResult > 0 Then Return True Else Return False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message + "", "Informacion", Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Function

End Class
