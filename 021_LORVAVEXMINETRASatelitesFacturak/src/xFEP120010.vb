' Shows a voucher's XML in a browser control, lets the user edit it in a child dialog, and posts
' it to a production or test web service proxy, picked by the mode selector. Load copies
' Comprobante.CFDXML into XMLData and renders it, so Comprobante must be set before the form is
' shown. On send, the reply is parsed as XML and its root attribute decides acceptance. The
' voucher is saved through the business layer with the reply text in both outcomes.
Imports LORVAVEX.MINETRA.Satelites.Facturak.WsDalvolioProduccion
Imports System.IO
Imports System.Xml
Public Class xFEP120010
#Region "Constantes"
    ''' <summary>
    ''' Attribute read from the reply's root element; its value is compared with AcceptResponse
    ''' after trimming and upper-casing both sides.
    ''' </summary>
    Private Const ResponseNodeName As String = "documentStatus"
    Private Const AcceptResponse As String = "ACCEPTED"
#End Region
#Region "Variables privadas"
    ''' <summary>
    ''' Working copy of the XML that the send handler posts; edits replace this copy and never write
    ''' back to Comprobante.CFDXML.
    ''' </summary>
    Private XMLData As String
#End Region
#Region "Propiedades públicas"
    Private m_Comprobante As CLS_ComprobanteInfo
    Public Property Comprobante As CLS_ComprobanteInfo
        Get
            Return m_Comprobante
        End Get
        Set(value As CLS_ComprobanteInfo)
            m_Comprobante = value
        End Set
    End Property
#End Region
#Region "Eventos"
    Private Sub xFEP120010_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Setup runs only while bStart is True and clears it first, so a later Load event skips
        ' all of it.
        If bStart Then
            bStart = False

            ' bEnableEvents is a re-entrancy guard: every handler here runs only while it is True,
            ' clears it, and restores it in Finally.
            If bEnableEvents Then
                bEnableEvents = False

                Me.Text = My.Resources.AssemblyName
                FormNameBarStaticItem.Caption = Name

                Cursor = Cursors.WaitCursor

                Try
                    If Not (Comprobante Is Nothing) Then
                        XMLData = Comprobante.CFDXML
                        ' Shows the reply stored from an earlier send before anything is resent.
                        ResponseMemoEdit.Text = Comprobante.ReceptorResponse
                        LoadXMLData()
                    Else
                        MessageBox.Show("No se recibió el comprobante a enviar.")
                    End If
                Catch ex As Exception
                    PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(String.Format("xFEP120010_Load: {0}", ex.Message), My.Resources.AssemblyName, EventLogEntryType.Error, "Application")
                    MessageBox.Show(ex.Message)
                Finally
                    SetProgramMessage("")
                    Cursor = Cursors.Default
                    bEnableEvents = True
                End Try
            End If
        End If
    End Sub
    Private Sub SendXMLBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SendXMLBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False

            Cursor = Cursors.WaitCursor
            Try
                If FormIsValid() Then
                    ResponseMemoEdit.Text = ""
                    SetProgramMessage("Instanciando al webservice...")

                    ' Only the text "PRODUCCIÓN", after trimming and upper-casing, selects the
                    ' production proxy; any other value, or no selection, goes to the test proxy.
                    If Not (ModeBarEditItem.EditValue Is Nothing) AndAlso ModeBarEditItem.EditValue.ToString.Trim.ToUpper = "PRODUCCIÓN" Then
                        Dim ws1 As New WsDalvolioProduccion.wseDocRecibo
                        SetProgramMessage("Enviando los datos al Web Service...")
                        ResponseMemoEdit.Text = ws1.RecibeCFD(XMLData)
                    Else
                        Dim ws2 As New WsDalvolioTest.wseDocRecibo
                        SetProgramMessage("Enviando los datos al Web Service...")
                        ResponseMemoEdit.Text = ws2.RecibeCFD(XMLData)
                    End If

                    Dim EventMessage As String = ""

                    SetProgramMessage("Obteniendo la información de respuesta...")
                    If Not String.IsNullOrEmpty(ResponseMemoEdit.Text) Then
                        Dim xml As New XmlDocument
                        ' Malformed reply text throws here and reaches the Catch below, so nothing
                        ' is saved.
                        xml.LoadXml(ResponseMemoEdit.Text.Trim)
                        ' Each reply overwrites aperak.xml in the current working directory.
                        xml.Save(Path.Combine(Environment.CurrentDirectory, "aperak.xml"))

                        ' For example documentStatus="accepted" matches "ACCEPTED". If the
                        ' attribute is absent, GetNamedItem returns Nothing and the exception
                        ' reaches the Catch without saving.
                        If xml.DocumentElement.Attributes.GetNamedItem(ResponseNodeName).InnerText.Trim.ToUpper = AcceptResponse.Trim.ToUpper Then
                            ' Only an accepted reply sets IsSent; the rejected branch stores the
                            ' reply but leaves IsSent as it was.
                            Comprobante.IsSent = True
                            Comprobante.ReceptorResponse = ResponseMemoEdit.Text.Trim

                            Dim oBal As New BusinessLayer.CLS_ComprobanteBAL

                            oBal.Save(Comprobante, DateTime.MinValue)

                            MessageBox.Show("Documento enviado y aceptado de forma correcta.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            DialogResult = Windows.Forms.DialogResult.OK
                            Close()
                        Else
                            Comprobante.ReceptorResponse = ResponseMemoEdit.Text.Trim

                            Dim oBal As New BusinessLayer.CLS_ComprobanteBAL

                            oBal.Save(Comprobante, DateTime.MinValue)

                            ' "//text" matches the first text element anywhere in the reply, not
                            ' only under the root.
                            Dim xNode As XmlNode = xml.DocumentElement.SelectSingleNode("//text")

                            If (Not xNode Is Nothing) AndAlso (Not String.IsNullOrEmpty(xNode.InnerText)) Then
                                EventMessage = xNode.InnerText
                            End If

                            ' {0} is used twice, which leaves a blank line between the notice and
                            ' the reply text.
                            MessageBox.Show(String.Format("El documento fue enviado pero no fue aceptado por el cliente. La respuesta es la siguiente: {0}{0}{1}", ControlChars.NewLine, EventMessage), "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                    Else
                        MessageBox.Show("No se recibió respuesta en la comunicación con el servicio.")
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("SendXMLBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub
    Private Sub EditXMLBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EditXMLBarLargeButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False

            Cursor = Cursors.WaitCursor
            Try
                ' The dialog edits a copy; XMLData and the rendered view change only when it
                ' closes with OK.
                Using f As New xFEP130010
                    With f
                        .XMLData = XMLData

                        If .ShowDialog = DialogResult.OK Then
                            XMLData = .XMLData
                            LoadXMLData()
                        End If
                    End With
                End Using
            Catch ex As Exception
                MessageBox.Show(String.Format("EditXMLBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                SetProgramMessage("")
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub
#End Region
#Region "Métodos privados"
    ''' <summary>
    ''' Any non-empty XMLData passes, including whitespace. If the Try throws, the function ends
    ''' without a Return and so yields False.
    ''' </summary>
    Private Function FormIsValid() As Boolean
        Try
            If String.IsNullOrEmpty(XMLData) Then
                MessageBox.Show("No especificó el XML a enviar a Dalvolio.")
                Return False
            End If

            Return True
        Catch ex As Exception
            MessageBox.Show(String.Format("FormIsValid: {0}", ex.Message))
        End Try
    End Function
    Private Sub LoadXMLData()
        Try
            Dim xml As New XmlDocument
            ' Parsing first means invalid XML is reported here and the browser keeps showing the
            ' previous file.
            xml.LoadXml(XMLData.Trim)

            If Not Directory.Exists(gSystemConfig.TempDirectory) Then Directory.CreateDirectory(gSystemConfig.TempDirectory)
            ' A random file name is used on each call, so every render writes a new temp file
            ' instead of reusing one.
            Dim FilePath As String = Path.ChangeExtension(Path.GetRandomFileName, ".xml")
            FilePath = Path.Combine(gSystemConfig.TempDirectory, FilePath)
            xml.Save(FilePath)
            WebXMLBrowser.Navigate(FilePath)
        Catch ex As Exception
            MessageBox.Show(String.Format("LoadXMLData: {0}", ex.Message))
        End Try
    End Sub
#End Region
End Class
