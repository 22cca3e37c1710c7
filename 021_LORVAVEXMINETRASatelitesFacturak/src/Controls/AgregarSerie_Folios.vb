' A WinForms control for registering a folio series. On load it makes sure a SerieInfo exists, and
' when a system connection string is configured it fills the operation-type lookup from the
' comprobante-type table. Choosing a .lf file puts its path in the button edit, and that text
' change runs ValidateFile. ValidateFile reads the file's Folios XML into the shared SerieInfo and
' asks CLS_SerieBAL whether the serial key is valid. Changing the operation type stores it in
' SerieInfo and rebuilds the summary memo.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Namespace Controls
Public Class AgregarSerie_Folios
    ''' <summary>
    ''' Starts True and is set False only when ValidateFile throws; nothing in this control sets it
    ''' back to True.
    ''' </summary>
    Public isValid As Boolean = True
    Public dt As DataTable
    Private m_SerieInfo As CLS_SerieInfo
    Public Property SerieInfo() As CLS_SerieInfo
        Get
            Return m_SerieInfo
        End Get
        Set(ByVal value As CLS_SerieInfo)
            m_SerieInfo = value
        End Set
    End Property


    Private Sub AgregarSerie_Folios_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            ' LoadXmlFile writes into SerieInfo's properties instead of creating a new object, so
            ' SerieInfo must exist before any file is loaded.
            If SerieInfo Is Nothing Then
                SerieInfo = New CLS_SerieInfo()
            End If

            InitData()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

#Region "CLS_SerieInfo"
    Private Sub FileButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles FileButtonEdit.ButtonClick
        Try
            OpenFileDialog1.FileName = ""
            OpenFileDialog1.Filter = "(*.lf)|*.lf"
            If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
                FileButtonEdit.Text = OpenFileDialog1.FileName
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    Private Sub FileButtonEdit_EditValueChanged(sender As Object, e As EventArgs) Handles FileButtonEdit.EditValueChanged
        Try
            ' Runs on every text change, including typed characters, so partial paths reach here;
            ' LoadXmlFile ignores paths that don't exist.
            ValidateFile(FileButtonEdit.Text)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub TipoOperacionLookUpEdit_EditValueChanged(sender As Object, e As EventArgs) Handles TipoOperacionLookUpEdit.EditValueChanged
        ' Both blocks can run: ItemIndex is the row position and EditValue is that row's NUM_DOC,
        ' and the second assignment wins. For example, on row 0 with NUM_DOC 1, OperationType is
        ' set to 0 and then to 1.
        If TipoOperacionLookUpEdit.ItemIndex >= 0 Then
            SerieInfo.OperationType = CType(TipoOperacionLookUpEdit.ItemIndex, TypeCFD)
            ShowFinalyResults()
        End If
        If TipoOperacionLookUpEdit.EditValue >= 0 Then
            SerieInfo.OperationType = CType(TipoOperacionLookUpEdit.EditValue, TypeCFD)
            ShowFinalyResults()
        End If
    End Sub


    Private Sub InitData()
        Try

            If Not LORVAVEX.PROCNASA.[GLOBAL].CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString) Then


                Dim tipoComprobante As New CLS_TipoComprobanteBAL
                dt = tipoComprobante.GetTiposComprobanteTable()
                TipoOperacionLookUpEdit.Properties.DataSource = dt
                TipoOperacionLookUpEdit.Properties.DisplayMember = "TypeDescription"
                TipoOperacionLookUpEdit.Properties.ValueMember = "NUM_DOC"
                If (dt IsNot Nothing AndAlso dt.Rows.Count > 0) Then
                    ' Selects the row whose NUM_DOC is 1, which raises EditValueChanged and fills
                    ' the memo.
                    TipoOperacionLookUpEdit.EditValue = 1
                End If

            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Function ValidateFile(FileName As String) As Boolean
        Try
            Dim serieBal As New CLS_SerieBAL()
            SerieInfo = LoadXmlFile(FileName)

            Return serieBal.IsValidSerialKey(SerieInfo)
        Catch ex As Exception
            isValid = False
            Throw ex
        End Try
    End Function
    Private Function LoadXmlFile(FileName As String) As CLS_SerieInfo
        Dim retVal As CLS_SerieInfo = Nothing
        Try
            ' If the file is missing, nothing is read and the current SerieInfo is returned
            ' unchanged.
            If System.IO.File.Exists(FileName.Trim()) Then
                Dim xmlDoc As New System.Xml.XmlDocument()
                ' With no resolver, the document loads without resolving external resources.
                xmlDoc.XmlResolver = Nothing
                xmlDoc.Load(FileName)

                ' This path selects only a root element named Folios, so the loop runs at most
                ' once.
                Dim xmlOrderNl As System.Xml.XmlNodeList = xmlDoc.SelectNodes("/Folios")

                For Each node As System.Xml.XmlNode In xmlOrderNl
                    ' Children are read by position: 0 RFC, 1 serie, 2 and 3 approval number and
                    ' year, 4 first folio, 6 last folio, 7 key; child 5 is never read. Val takes
                    ' the leading number and gives 0 when there is none, so "12abc" becomes 12.
                    Dim RFC As String = node.ChildNodes(0).InnerText
                    Dim Serie As String = node.ChildNodes(1).InnerText
                    Dim ApprovalNumber As Double = Val(node.ChildNodes(2).InnerText)
                    Dim ApprovalYear As Double = Val(node.ChildNodes(3).InnerText)
                    Dim FirstFolio As Double = Val(node.ChildNodes(4).InnerText)
                    Dim LastFolio As Double = Val(node.ChildNodes(6).InnerText)
                    Dim SerialKey As String = node.ChildNodes(7).InnerText
                    ' Stores the whole document's XML, not just this node's.
                    Dim xmlFolios As String = xmlDoc.InnerXml

                    SerieInfo.Rfc = RFC
                    SerieInfo.Serie = Serie.Trim()
                    SerieInfo.ApprovalNumber = CInt(ApprovalNumber)
                    SerieInfo.ApprovalYear = CInt(ApprovalYear)
                    SerieInfo.FirstFolio = CLng(FirstFolio)
                    SerieInfo.LastFolio = CLng(LastFolio)
                    SerieInfo.SerialKey = SerialKey
                    SerieInfo.XmlFolios = xmlFolios
                    SerieInfo.Active = True

                Next
            End If

            retVal = SerieInfo

        Catch ex As Exception
            Throw ex
        End Try

        Return retVal
    End Function

    ''' <summary>
    ''' Rebuilds the memo from scratch each call, using the lookup's display text and the current
    ''' SerieInfo values.
    ''' </summary>
    Private Sub ShowFinalyResults()
        FinallyMemoEdit.Text = "Informacion:" & vbNewLine
        FinallyMemoEdit.Text += vbTab & "Tipo: " & TipoOperacionLookUpEdit.Text & vbNewLine
        FinallyMemoEdit.Text += vbTab & "Serie: " & SerieInfo.Serie & vbNewLine
        FinallyMemoEdit.Text += vbTab & "RFC: " & SerieInfo.Rfc & vbNewLine
        FinallyMemoEdit.Text += vbTab & "No. Aprobación: " & SerieInfo.ApprovalNumber.ToString() & vbNewLine
        FinallyMemoEdit.Text += vbTab & "Año Aprobación: " & SerieInfo.ApprovalYear.ToString() & vbNewLine
        FinallyMemoEdit.Text += vbTab & "Folio Inicial: " & SerieInfo.FirstFolio.ToString() & vbNewLine
        FinallyMemoEdit.Text += vbTab & "Folio Final: " & SerieInfo.LastFolio.ToString() & vbNewLine
        FinallyMemoEdit.Text += vbTab & "Key: " & SerieInfo.SerialKey & vbNewLine
    End Sub
#End Region

End Class


End Namespace
