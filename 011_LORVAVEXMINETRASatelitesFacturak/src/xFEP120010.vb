' Shows a voucher's XML in a browser control, lets the user edit it in a second dialog, and sends
' it to a production or test receiving web service. Load copies the voucher's XML and any earlier
' reply into the form, and LoadXMLData renders that XML from a temporary file. Sending parses the
' reply's root attribute: an accepted reply marks the voucher as sent, saves it and closes with
' OK, while any other value saves the reply and shows its text. Comprobante must be assigned
' before the form loads, and the bEnableEvents flag keeps handlers from running on top of each
' other.
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasCore
Imports System.IO
Imports System.Xml
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Public Class xFEP120010

    ''' <summary>
    ''' The reply's root element carries an attribute with this name, and its value decides whether
    ''' the document was accepted.
    ''' </summary>
    Private Const ResponseNodeName As String = "documentStatus"
    ''' <summary>
    ''' Both sides are trimmed and uppercased before comparing, so a value such as " accepted " also
    ''' counts as acceptance.
    ''' </summary>
    Private Const AcceptResponse As String = "ACCEPTED"

#Region "Atributos de la clase"

    ''' <summary>
    ''' Working copy of the XML to send; it starts as the voucher's CFDXML and is replaced after
    ''' edits, but the voucher's CFDXML is not updated from it here.
    ''' </summary>
    Private XMLData As String
    Private m_Comprobante As CLS_ComprobanteInfo

#End Region

#Region "Propiedades de la clase"

    Public Property Comprobante() As CLS_ComprobanteInfo
        Get
            Return m_Comprobante
        End Get
        Set(ByVal value As CLS_ComprobanteInfo)
            m_Comprobante = value
        End Set
    End Property

#End Region

#Region "Eventos del formulario"

    Private Sub xFEP120010_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' bStart limits this setup to the first Load event.
        If Me.bStart Then
            Me.bStart = False
            ' Each handler clears bEnableEvents while it works and restores it in Finally, so
            ' clicks that arrive during the work are ignored.
            If Me.bEnableEvents Then
                Me.bEnableEvents = False
                Me.Text = My.Resources.AssemblyName
                Me.FormNameBarStaticItem.Caption = Me.Name

                Me.Cursor = Cursors.WaitCursor
                Try
                    ' Without a voucher, XMLData stays empty, and FormIsValid then blocks any
                    ' send.
                    If Not (Comprobante Is Nothing) Then
                        Me.XMLData = Me.Comprobante.CFDXML
                        Me.ResponseMemoEdit.Text = Me.Comprobante.ReceptorResponse
                        Me.LoadXMLData()
                    Else
                        MessageBox.Show("No se recibió el comprobante a enviar.")
                    End If
                Catch ex As Exception
                    Dim ErrMsg As String = String.Format("xFEP120010_Load: {0}", ex.Message)
                    CLS_EventLog.WriteToEventLog(ErrMsg, My.Resources.AssemblyName, EventLogEntryType.Error, "Application")
                    MessageBox.Show(ex.Message)
                Finally
                    Me.SetProgramMessage("")
                    Me.Cursor = Cursors.Default
                    Me.bEnableEvents = True
                End Try
            End If
        End If
    End Sub

    Private Sub SendXMLBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SendXMLBarLargeButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                If Me.FormIsValid() Then
                    Me.ResponseMemoEdit.Text = ""
                    Me.SetProgramMessage("Instanciando al webservice...")

                    ' Only the text "PRODUCCIÓN", after trimming and uppercasing, selects
                    ' production; a null, empty or any other value goes to the test service.
                    If Not (Me.ModeBarEditItem.EditValue Is Nothing) AndAlso Me.ModeBarEditItem.EditValue.ToString.Trim.ToUpper = "PRODUCCIÓN" Then
                        Dim DalvolioProduccionService As New WsDalvolioProduccion.wseDocRecibo

                        Me.SetProgramMessage("Enviando los datos al Web Service...")
                        ' The returned string goes straight into the memo, which is then read back
                        ' below as the reply to parse.
                        Me.ResponseMemoEdit.Text = DalvolioProduccionService.RecibeCFD(Me.XMLData)
                    Else
                        Dim DalvolioTestService As New WsDalvolioTest.wseDocRecibo

                        Me.SetProgramMessage("Enviando los datos al Web Service...")
                        Me.ResponseMemoEdit.Text = DalvolioTestService.RecibeCFD(Me.XMLData)
                    End If

                    Dim InvoiceResponse As String = String.Empty
                    Me.SetProgramMessage("Obteniendo la información de respuesta...")
                    If Not String.IsNullOrEmpty(Me.ResponseMemoEdit.Text) Then
                        Dim ResponseDoc As New XmlDocument
                        ResponseDoc.LoadXml(Me.ResponseMemoEdit.Text.Trim)

                        ' Each reply overwrites aperak.xml in the process's current working
                        ' directory.
                        ResponseDoc.Save(Path.Combine(Environment.CurrentDirectory, "aperak.xml"))

                        ' This reads an attribute of the root element, not a child node; if the
                        ' attribute is absent, the next line throws, the catch shows the error,
                        ' and nothing is saved.
                        Dim ResponseNode As XmlNode = ResponseDoc.DocumentElement.Attributes.GetNamedItem(ResponseNodeName)
                        Dim ResponseValue As String = ResponseNode.InnerText

                        If ResponseValue.Trim.ToUpper = AcceptResponse.Trim.ToUpper Then
                            ' Both branches save the voucher together with the reply, but only
                            ' acceptance sets IsSent and closes the dialog with OK.
                            Comprobante.IsSent = True
                            Me.Comprobante.ReceptorResponse = Me.ResponseMemoEdit.Text.Trim
                            Dim BLComp As New CLS_ComprobanteBAL
                            BLComp.Save(Me.Comprobante, Nothing)

                            MessageBox.Show("Documento enviado y aceptado de forma correcta.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Me.DialogResult = Windows.Forms.DialogResult.OK
                            Me.Close()
                        Else
                            Me.Comprobante.ReceptorResponse = Me.ResponseMemoEdit.Text.Trim
                            Dim BLComp As New CLS_ComprobanteBAL
                            BLComp.Save(Me.Comprobante, Nothing)

                            ' "//text" finds the first text element anywhere in the reply; if none
                            ' is found or it is empty, the message shows no detail.
                            Dim NodeText As XmlNode = ResponseDoc.DocumentElement.SelectSingleNode("//text")
                            If Not (NodeText Is Nothing) AndAlso Not String.IsNullOrEmpty(NodeText.InnerText) Then
                                InvoiceResponse = NodeText.InnerText
                            End If
                            MessageBox.Show(String.Format("El documento fue enviado pero no fue aceptado por el cliente. La respuesta es la siguiente: {0}{0}{1}", vbCrLf, InvoiceResponse), "Importante", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                    Else
                        ' An empty reply leaves the voucher unsaved.
                        MessageBox.Show("No se recibió respuesta en la comunicación con el servicio.")
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("SendXMLBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The editor receives the current XML; only an OK result copies the edited text back and
    ''' re-renders it, so cancelling leaves everything unchanged.
    ''' </summary>
    Private Sub EditXMLBarLargeButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EditXMLBarLargeButtonItem.ItemClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Using frm As New xFEP130010
                    With frm
                        .XMLData = Me.XMLData
                        If .ShowDialog = Windows.Forms.DialogResult.OK Then
                            Me.XMLData = .XMLData
                            Me.LoadXMLData()
                        End If
                    End With
                End Using
            Catch ex As Exception
                MessageBox.Show(String.Format("EditXMLBarLargeButtonItem_ItemClick: {0}", ex.Message))
            Finally
                Me.SetProgramMessage("")
                Me.bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

#End Region

#Region "Metodos de la clase"

    ''' <summary>
    ''' Only checks that XML text exists; it does not check here that the XML is well formed.
    ''' </summary>
    Private Function FormIsValid() As Boolean
        Try
            If String.IsNullOrEmpty(Me.XMLData) Then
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
            Dim XMLDoc As New XmlDocument
            ' Trimming keeps leading whitespace from breaking LoadXml; malformed XML throws into
            ' the catch below and leaves the browser showing its previous content.
            XMLDoc.LoadXml(Me.XMLData.Trim)

            If Not (Directory.Exists(gSystemConfig.TempDirectory)) Then
                Directory.CreateDirectory(gSystemConfig.TempDirectory)
            End If

            ' A random name gives each render its own file in the configured temp directory, so
            ' earlier renders are not overwritten and this method deletes none of them.
            Dim FileName As String = Path.ChangeExtension(Path.GetRandomFileName, ".xml")
            FileName = Path.Combine(gSystemConfig.TempDirectory, FileName)
            XMLDoc.Save(FileName)

            ' The browser displays the saved file from disk rather than the in-memory string.
            Me.WebXMLBrowser.Navigate(FileName)

        Catch ex As Exception
            MessageBox.Show(String.Format("LoadXMLData: {0}", ex.Message))
        End Try
    End Sub

#End Region

End Class
