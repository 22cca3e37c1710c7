' Lets the user pick a folio file with the .lf extension, load its XML into a CLS_SerieInfo, check
' its serial key through CLS_SerieBAL, and choose an operation type from a lookup filled by
' CLS_TipoComprobanteBAL. Choosing a file sets the edit's text, and that edit's change event loads
' and validates the file. Changing the operation type writes it into the same SerieInfo and
' rebuilds the summary memo. SerieInfo is shared state: Load creates it when none was assigned,
' and LoadXmlFile fills that existing object in place, so it must exist before a file is read.
Imports System.Linq
Imports System.Windows.Forms
Imports DevExpress.XtraEditors.Controls
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.Contants.LogicLayer

Namespace Controls
Partial Public Class AgregarSerie_Folios
    Inherits DevExpress.XtraEditors.XtraUserControl
    ''' <summary>
    ''' Starts True and is set to False only when loading or checking a file throws; nothing here
    ''' sets it back.
    ''' </summary>
    Public isValid As Boolean = True
    ''' <summary>
    ''' Holds the operation types table bound to the lookup.
    ''' </summary>
    Public dt As System.Data.DataTable
    Private m_SerieInfo As CLS_SerieInfo
    Public Property SerieInfo() As CLS_SerieInfo
        Get
            Return m_SerieInfo
        End Get
        Set(ByVal value As CLS_SerieInfo)
            m_SerieInfo = value
        End Set
    End Property

    Public Sub New()
        ' Esta llamada es exigida por el diseñador.
        InitializeComponent()
        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
    End Sub

    Private Sub AgregarSerie_Folios_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' A caller may assign SerieInfo before the control loads; otherwise an empty one is
            ' created here, since LoadXmlFile and the operation-type handler write into it.
            If SerieInfo Is Nothing Then SerieInfo = New CLS_SerieInfo
            Call InitData()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Private Sub FileButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles FileButtonEdit.ButtonClick
        Try
            OpenFileDialog1.FileName = ""
            OpenFileDialog1.Filter = "(*.lf)|*.lf"
            ' Only an OK result updates the text, which then fires EditValueChanged and loads the
            ' file.
            If (OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK) Then
                FileButtonEdit.Text = OpenFileDialog1.FileName
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub
    Private Sub FileButtonEdit_EditValueChanged(sender As Object, e As EventArgs) Handles FileButtonEdit.EditValueChanged
        Try
            ' Runs on every text change, including typed text; the validation result is not used
            ' here.
            ValidateFile(FileButtonEdit.Text)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub TipoOperacionLookUpEdit_EditValueChanged(sender As Object, e As EventArgs) Handles TipoOperacionLookUpEdit.EditValueChanged
        ' ItemIndex is -1 when no row is selected. When both tests pass, EditValue is assigned
        ' last, so the NUM_DOC value stays in OperationType; e.g. row 0 with NUM_DOC 1 stores 0,
        ' then 1.
        If TipoOperacionLookUpEdit.ItemIndex >= 0 Then
            SerieInfo.OperationType = TipoOperacionLookUpEdit.ItemIndex
            Call ShowFinalyResults()
        End If
        If TipoOperacionLookUpEdit.EditValue >= 0 Then
            SerieInfo.OperationType = TipoOperacionLookUpEdit.EditValue
            Call ShowFinalyResults()
        End If
    End Sub
    Private Sub InitData()
        Try
            ' Without a configured connection string, the lookup stays empty and no message is
            ' shown.
            If [GLOBAL].CONFIG Is Nothing OrElse String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then Exit Sub

            Dim _Bll As New CLS_TipoComprobanteBAL
            dt = _Bll.GetTiposComprobanteTable
            TipoOperacionLookUpEdit.Properties.DataSource = dt
            TipoOperacionLookUpEdit.Properties.DisplayMember = "TypeDescription"
            TipoOperacionLookUpEdit.Properties.ValueMember = "NUM_DOC"
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                ' Preselects the row whose NUM_DOC is 1, which fires the operation-type handler.
                TipoOperacionLookUpEdit.EditValue = 1
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Private Function ValidateFile(ByVal FileName As String) As Boolean
        Try

            Dim Bll As New CLS_SerieBAL
            ' LoadXmlFile returns the same instance it filled, so this assignment keeps SerieInfo
            ' pointing at that object.
            SerieInfo = LoadXmlFile(FileName)
            Return Bll.IsValidSerialKey(SerieInfo)
        Catch ex As Exception
            isValid = False
            Throw ex
        End Try
    End Function
    Private Function LoadXmlFile(ByVal FileName As String) As CLS_SerieInfo
        Try
            ' If the file is missing, nothing is read and the current SerieInfo is returned
            ' unchanged.
            If System.IO.File.Exists(FileName.Trim) Then

                Dim xmlDoc As New System.Xml.XmlDocument, xmlNode As System.Xml.XmlNode, RFCText As String = ""
                Dim ApprovalNumber As Double = 0, ApprovalYear As Double = 0, FirstFolio As Double = 0, LastFolio As Double = 0
                Dim Key As String = "", xmlText As String = ""
                xmlDoc.Load(FileName)
                ' The absolute path matches only the document element, and only when it is named
                ' Folios, so the loop runs at most once.
                Dim xmlNodeList As System.Xml.XmlNodeList = xmlDoc.SelectNodes("/Folios")
                For Each xmlNode In xmlNodeList
                    ' Fields are read by position: 0 RFC, 1 series, 2 approval number, 3 approval
                    ' year, 4 first folio, 6 last folio, 7 key. Child 5 is skipped, and fewer than
                    ' eight children throws. Val gives 0 for non-numeric text, e.g. Val("ABC") is
                    ' 0.
                    RFCText = xmlNode.ChildNodes(0).InnerText
                    Dim SerieText As String = xmlNode.ChildNodes(1).InnerText
                    ApprovalNumber = Val(xmlNode.ChildNodes(2).InnerText)
                    ApprovalYear = Val(xmlNode.ChildNodes(3).InnerText)
                    FirstFolio = Val(xmlNode.ChildNodes(4).InnerText)
                    LastFolio = Val(xmlNode.ChildNodes(6).InnerText)
                    Key = xmlNode.ChildNodes(7).InnerText
                    ' The whole document's XML is stored with the series.
                    xmlText = xmlDoc.InnerXml
                    SerieInfo.Rfc = RFCText
                    SerieInfo.Serie = SerieText.Trim
                    SerieInfo.ApprovalNumber = ApprovalNumber
                    SerieInfo.ApprovalYear = ApprovalYear
                    SerieInfo.FirstFolio = FirstFolio
                    SerieInfo.LastFolio = LastFolio
                    SerieInfo.SerialKey = Key
                    SerieInfo.XmlFolios = xmlText
                    SerieInfo.Active = True
                Next
                'REGRESAMOS EL VALOR DEL OBJETO 
            End If
            Return SerieInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Private Sub ShowFinalyResults()
        ' The first assignment resets the memo. Each line ends in CR LF, and the field lines are
        ' tab-indented.
        FinallyMemoEdit.Text = "Informacion:" & Chr(13) & Chr(10)
        FinallyMemoEdit.Text += vbTab & "Tipo: " & Me.TipoOperacionLookUpEdit.Text & Chr(13) & Chr(10)
        FinallyMemoEdit.Text += vbTab & "Serie: " & SerieInfo.Serie & Chr(13) & Chr(10)
        FinallyMemoEdit.Text += vbTab & "RFC: " & SerieInfo.Rfc & Chr(13) & Chr(10)
        FinallyMemoEdit.Text += vbTab & "No. Aprobación: " & SerieInfo.ApprovalNumber.ToString & Chr(13) & Chr(10)
        FinallyMemoEdit.Text += vbTab & "Año Aprobación: " & SerieInfo.ApprovalYear.ToString & Chr(13) & Chr(10)
        FinallyMemoEdit.Text += vbTab & "Folio Inicial: " & SerieInfo.FirstFolio.ToString & Chr(13) & Chr(10)
        FinallyMemoEdit.Text += vbTab & "Folio Final: " & SerieInfo.LastFolio.ToString & Chr(13) & Chr(10)
        FinallyMemoEdit.Text += vbTab & "Key: " & SerieInfo.SerialKey & Chr(13) & Chr(10)
    End Sub
End Class
End Namespace
