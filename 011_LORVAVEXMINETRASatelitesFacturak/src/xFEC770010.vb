''' <summary>
''' Shows a voucher's cancellation acknowledgment XML (AcuseCancelado) in the browser control and
''' lets the user save the voucher's CFDXML to a file of their choice. On load, it sets the shared
''' configuration directories, parses the acknowledgment, writes it to a randomly named .xml file in
''' the temp directory, and navigates the browser to that file. ViewXML repeats the display step for
''' any string, but it relies on the temp directory that Load set and created. _fileName always
''' holds the last temp file written, and only that file is deleted when the form closes. Parse or
''' I/O errors are caught and shown in a message box.
''' </summary>
Public Class xFEC770010
    Inherits DevExpress.XtraEditors.XtraForm

    Private m_ComprobanteInfo As CLS_ComprobanteInfo

    ''' <summary>
    ''' Stays Nothing if loading fails before a file name is assigned, which is why the close
    ''' handler checks it first.
    ''' </summary>
    Private _fileName As String
    Private _xml As Xml.XmlDocument

    ''' <summary>
    ''' Constructor del formulario
    ''' </summary>
    ''' <param name="ComprobanteInfo"></param>

    Public Sub New(ComprobanteInfo As CLS_ComprobanteInfo)
        InitializeComponent()
        m_ComprobanteInfo = ComprobanteInfo
    End Sub

    ''' <summary>
    ''' Evento de Load
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>

    Private Sub xFEC750010_Load(sender As Object, e As EventArgs) Handles Me.Load

        Try
            gSystemConfig.ModuleName = "eFact"
            gSystemConfig.ApplicationDirectory = String.Format("{0}\", Application.StartupPath)
            ' The temp folder is under the current directory, not the startup path used for
            ' ApplicationDirectory.
            gSystemConfig.TempDirectory = System.Environment.CurrentDirectory & "\eFactTMP\"

            _xml = New Xml.XmlDocument
            ' Malformed XML throws here, before any file is created, so the browser stays empty.
            _xml.LoadXml(m_ComprobanteInfo.AcuseCancelado.Trim)

            If Not IO.Directory.Exists(gSystemConfig.TempDirectory) Then
                IO.Directory.CreateDirectory(gSystemConfig.TempDirectory)
            End If

            ' A random name such as "k3j2x1qz.abc" becomes "k3j2x1qz.xml", so the browser renders
            ' it as XML.
            _fileName = IO.Path.ChangeExtension(IO.Path.GetRandomFileName(), ".xml")
            _fileName = IO.Path.Combine(gSystemConfig.TempDirectory, _fileName)
            _xml.Save(_fileName)
            webXmlBrowse.Navigate(_fileName)

        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try

    End Sub

    Private Sub xFEC770010_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' A failed delete is ignored so the form still closes.
        Try
            'borrando el archivo guardado
            If _fileName IsNot Nothing Then IO.File.Delete(_fileName)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Muestra en el visor el XML del comprobante.
    ''' </summary>
    ''' <param name="xmlString"></param>

    Public Sub ViewXML(ByVal xmlString As String)

        Try
            _xml = New Xml.XmlDocument
            _xml.LoadXml(xmlString.Trim)

            ' Replaces _fileName, so only this newest file is deleted when the form closes.
            _fileName = IO.Path.ChangeExtension(IO.Path.GetRandomFileName(), ".xml")
            _fileName = IO.Path.Combine(gSystemConfig.TempDirectory, _fileName)
            _xml.Save(_fileName)
            webXmlBrowse.Navigate(_fileName)

        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    ''' <summary>
    ''' Evento de Click del botón Guardar de tipo BarButtonItem
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>

    Private Sub bbtnGuardar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnGuardar.ItemClick
        Try
            Dim _SaveFileDialog As New SaveFileDialog

            With _SaveFileDialog
                .AddExtension = True
                .DefaultExt = "xml"
                .Filter = "(*.xml)|*.xml"
                .Title = "Seleccione la ruta donde guardará el archivo XML"

                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    _xml = New Xml.XmlDocument
                    ' Parsing only validates the string; the bytes written below come from the raw
                    ' trimmed text, not from this document.
                    _xml.LoadXml(m_ComprobanteInfo.CFDXML.Trim)

                    LORVAVEX.PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(.FileName, New System.Text.UTF8Encoding().GetBytes(m_ComprobanteInfo.CFDXML.Trim))

                    MessageBox.Show("Archivo XML guardado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(String.Format("bbtnGuardar_ItemClick: {0}", ex.Message))
        End Try
    End Sub

    Private Function formatXML(_text As String) As String
        Dim oXmlDoc As Xml.XmlDocument = New Xml.XmlDocument()
        oXmlDoc.LoadXml(_text)
        Dim stringBuilder As System.Text.StringBuilder = New System.Text.StringBuilder()
        Dim stringWriter As IO.StringWriter = New IO.StringWriter(stringBuilder)
        Dim xmlTextWriter As Xml.XmlTextWriter = Nothing
        Try
            xmlTextWriter = New Xml.XmlTextWriter(stringWriter)
            ' With Formatting.None the output has no added indentation or line breaks.
            xmlTextWriter.Formatting = Xml.Formatting.None
            oXmlDoc.WriteTo(xmlTextWriter)
        Finally
            ' Closing flushes the writer's buffered output into the StringBuilder before it is
            ' read.
            If xmlTextWriter IsNot Nothing Then xmlTextWriter.Close()
        End Try

        Return stringBuilder.ToString()
    End Function
End Class
