' Shows a stored electronic invoice's XML in an embedded browser and lets the user save it to
' disk. On load, the invoice XML is parsed and written to a randomly named file in a temporary
' folder, and the browser then opens that file. Closing the form deletes the file. ViewXML repeats
' these steps for another XML string but relies on Load having set and created the temporary
' folder.
Imports System.Xml
Imports System.IO
Imports System.Text
Imports LORVAVEX.PROCNASA.BusinessLayer

Public Class xFEC750010
    ''' <summary>
    ''' Invoice passed to the constructor; its CFDXML text is what Load shows and Guardar saves.
    ''' </summary>
    Dim m_ComprobanteInfo As CLS_ComprobanteInfo
    ''' <summary>
    ''' Path of the temporary file currently shown; each Load or ViewXML call overwrites it, and
    ''' FormClosed deletes only the file it names.
    ''' </summary>
    Dim _fileName As String
    Dim _xml As XmlDocument

    Public Sub New(ComprobanteInfo As CLS_ComprobanteInfo)
        MyBase.New()
        InitializeComponent()
        'Se passou uma entidade
        m_ComprobanteInfo = ComprobanteInfo
    End Sub

    Private Sub xFEC750010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            gSystemConfig.ModuleName = "eFact"
            gSystemConfig.ApplicationDirectory = String.Format("{0}\",
                                                               Application.StartupPath)
            ' Built from the current working directory rather than the startup path, so the two
            ' can refer to different folders.
            gSystemConfig.TempDirectory = Environment.CurrentDirectory & "\eFactTMP\"
            _xml = New Xml.XmlDocument()
            ' LoadXml throws on malformed text, which goes to the Catch, so no file is written and
            ' nothing is shown.
            _xml.LoadXml(m_ComprobanteInfo.CFDXML.Trim())
            If (Not Directory.Exists(gSystemConfig.TempDirectory)) Then
                Directory.CreateDirectory(gSystemConfig.TempDirectory)
            End If

            ' A random name such as x1y2z3w4.abc has its extension replaced, giving x1y2z3w4.xml.
            _fileName = Path.ChangeExtension(Path.GetRandomFileName(), ".xml")
            _fileName = Path.Combine(gSystemConfig.TempDirectory, _fileName)
            _xml.Save(_fileName)
            webXmlBrowse.Navigate(_fileName)
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    Private Sub xFEC750010_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            If Not String.IsNullOrEmpty(_fileName) Then
                ' Any error during deletion is swallowed, so closing the form is never interrupted
                ' by it.
                File.Delete(_fileName)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub ViewXML(ByVal xmlString As String)
        Try
            _xml = New Xml.XmlDocument()
            _xml.LoadXml(xmlString.Trim())

            _fileName = Path.ChangeExtension(Path.GetRandomFileName(), ".xml")
            _fileName = Path.Combine(gSystemConfig.TempDirectory, _fileName)
            _xml.Save(_fileName)
            webXmlBrowse.Navigate(_fileName)
        Catch ex As Exception
            MessageBox.Show(ex.Message & "")
        End Try
    End Sub

    Private Sub bbtnGuardar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles bbtnGuardar.ItemClick
        Try
            Dim saveFileDialog1 As New SaveFileDialog()

            ' Initialize the SaveFileDialog to specify the XML extension for the file.
            With saveFileDialog1
                .AddExtension = True
                .DefaultExt = "xml"
                .Filter = "(*.xml)|*.xml"
                .Title = "Seleccione la ruta donde guardará el archivo XML"
            End With
            ' Determine whether the user wants to save the file.


            If saveFileDialog1.ShowDialog() = DialogResult.OK Then
                _xml = New Xml.XmlDocument()
                ' Parsing here only checks that the XML is well formed; the bytes written below
                ' come from the trimmed original string, so its layout is kept as stored.
                _xml.LoadXml(m_ComprobanteInfo.CFDXML.Trim())

                CLS_FileAccess.WriteFile(saveFileDialog1.FileName,
                                         (New UTF8Encoding).GetBytes(m_ComprobanteInfo.CFDXML.Trim()))

                MessageBox.Show("Archivo XML guardado correctamente.",
                                "Información",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("bbtnGuardar_ItemClick: {0}",
                                          ex.Message))
        End Try
    End Sub

    Private Function formatXML(_text As String) As String
        Dim docxml As New XmlDocument()
        docxml.LoadXml(_text)
        Dim sb As New StringBuilder()
        Dim sw As New StringWriter(sb)
        Dim xw As XmlTextWriter = Nothing
        Try
            xw = New XmlTextWriter(sw)
            ' Formatting.None adds no indentation, so the returned string is the parsed document
            ' serialized compactly.
            xw.Formatting = Formatting.None
            docxml.WriteTo(xw)
        Finally
            If xw IsNot Nothing Then
                xw.Close()
            End If
        End Try

        Return sb.ToString()

    End Function

End Class
