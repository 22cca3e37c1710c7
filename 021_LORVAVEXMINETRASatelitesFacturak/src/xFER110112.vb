' Shows a Crystal report in the viewer cr, built from the dataset, RPT path and comprobante data
' that callers set through the properties before Load runs. Load checks the path, loads the RPT,
' binds the dataset and sets optional parameters. It then has CLS_ComprobanteBAL set the QR
' parameters and gives the document to the viewer. The email button exports that same viewer
' document to a PDF and opens xFER120010 with the file and the comprobante's email. On closing,
' the QR data is deleted through CLS_QRCodeBAL and the viewer's document is released.
Imports DevExpress.XtraBars

Public Class xFER110112
    Private m_dsSource As DataSet
    Private m_RPTPath As String = ""
    ''' <summary>
    ''' When True, Load sends the certificate serial number, digital seal and original string as
    ''' report parameters; when False they are never set.
    ''' </summary>
    Private m_Pre_pago As Boolean = False
    Private m_CertificateSerialNumber As String = ""
    Private m_DigitalSeal As String = ""
    Private m_OriginalString As String = ""
    Private m_ComprobanteInfo As Satelites.Facturak.CLS_ComprobanteInfo
    Private m_IdPAG As Integer

    Public Property ReportSource() As DataSet
        Get
            Return m_dsSource
        End Get
        Set(value As DataSet)
            m_dsSource = value
        End Set
    End Property

    Public Property RPTPath() As String
        Get
            Return m_RPTPath
        End Get
        Set(value As String)
            m_RPTPath = value
        End Set
    End Property

    Public Property ComprobanteInfo() As Satelites.Facturak.CLS_ComprobanteInfo
        Get
            Return m_ComprobanteInfo
        End Get
        Set(value As Satelites.Facturak.CLS_ComprobanteInfo)
            m_ComprobanteInfo = value
        End Set
    End Property

    Public Property IdPAG() As Integer
        Get
            Return m_IdPAG
        End Get
        Set(value As Integer)
            m_IdPAG = value
        End Set
    End Property

    Public Property Pre_pago() As Boolean
        Get
            Return m_Pre_pago
        End Get
        Set(value As Boolean)
            m_Pre_pago = value
        End Set
    End Property

    Public Property DigitalSeal() As String
        Get
            Return m_DigitalSeal
        End Get
        Set(value As String)
            m_DigitalSeal = value
        End Set
    End Property

    Public Property CertificateSerialNumber() As String
        Get
            Return m_CertificateSerialNumber
        End Get
        Set(value As String)
            m_CertificateSerialNumber = value
        End Set
    End Property

    Public Property OriginalString() As String
        Get
            Return m_OriginalString
        End Get
        Set(value As String)
            m_OriginalString = value
        End Set
    End Property

    Private Sub xFER110112_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim ReportDoc As New CrystalDecisions.CrystalReports.Engine.ReportDocument()
        Dim oCI As System.Globalization.CultureInfo = Nothing

        Try
            Me.Text = My.Resources.AssemblyName
            Me.FormNameBarStaticItem.Caption = Me.Name

            oCI = System.Threading.Thread.CurrentThread.CurrentCulture
            ' The thread culture is es-MX only while the report is built; Finally puts back the
            ' culture saved just above.
            System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("es-MX")

            If ReportConfigisValid() = True Then
                SetProgramMessage("Cargando el archivo RPT...")
                ReportDoc.Load(m_RPTPath)

                SetProgramMessage("Estableciendo el origen de datos...")
                ReportDoc.SetDataSource(m_dsSource)

                ' With IdPAG = 0, or any negative value, this block is skipped and the RPT uses
                ' whatever @num_doc handling it has of its own.
                If IdPAG > 0 Then
                    ReportDoc.SetParameterValue("@num_doc", IdPAG)
                End If

                If m_Pre_pago Then
                    ReportDoc.SetParameterValue("@CertificateSerialNumber", Me.CertificateSerialNumber)
                    ReportDoc.SetParameterValue("@DigitalSeal", Me.DigitalSeal)
                    ReportDoc.SetParameterValue("@OriginalString", Me.OriginalString)
                End If

                SetProgramMessage("Estableciendo la imagen de QRCode...")
                ' QR parameters are set after the data source and the other parameters, just
                ' before the viewer gets the document.
                Call New Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL().LoadQRCodeParameters(ReportDoc, Me.ComprobanteInfo)


                SetProgramMessage("Estableciendo el reporte a la pantalla...")
                Me.cr.ReportSource = ReportDoc
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        Finally
            System.Threading.Thread.CurrentThread.CurrentCulture = oCI
            ' The document is released here only when it never reached the viewer, for example
            ' after a failed check or an exception; otherwise FormClosing owns it.
            If Me.cr.ReportSource IsNot ReportDoc Then
                ReportDoc.Close()
                ReportDoc.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Only RPTPath decides the result: it must be non-blank after trimming and must name an
    ''' existing file, and each failure shows its own message and returns False.
    ''' </summary>
    Private Function ReportConfigisValid() As Boolean
        Try
            If Not m_dsSource Is Nothing Then
                Dim itms = m_dsSource.Tables.Count
            End If

            If (Not m_RPTPath Is Nothing AndAlso m_RPTPath.Trim() <> "") Then
                If System.IO.File.Exists(Me.RPTPath) = False Then
                    MessageBox.Show("No encuentro el archivo RPT especificado.")
                    Return False
                End If
            Else
                MessageBox.Show("No estableció el nombre del archivo RPT que se utilizará para visualizar este reporte.")
                Return False
            End If

            Return True

        Catch ex As Exception
            ' The message is logged and the exception rethrown, so Load's Catch shows it and
            ' Finally still releases the document.
            Console.WriteLine("FR110010.ReportConfigisValid: " + ex.Message)
            Throw (ex)
        End Try


    End Function
    Private Sub EmailBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EmailBarButtonItem.ItemClick
        Dim sFileName As String

        ' bEnableEvents blocks a second click from starting another export while this one runs;
        ' Finally turns it back on.
        If bEnableEvents = False Then Exit Sub
        Me.bEnableEvents = False
        Try
            SetProgramMessage("Enviando el reporte por correo electrónico...")
            ' The name holds the current time to the second under CurrentDirectory\Temp, so two
            ' clicks within the same second target the same file.
            sFileName = System.IO.Path.Combine(System.Environment.CurrentDirectory, String.Format("Temp\Report{0}.pdf", Format(Now(), "yyyyMMddHHmmss")))

            ExportReport(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, sFileName)
            ' ExportReport shows its own errors, so the dialog opens only when the PDF was written.
            If Not System.IO.File.Exists(sFileName) Then Return

            ' Using disposes the email dialog after it closes; Email is read from ComprobanteInfo,
            ' so that must be set.
            Using xF = New xFER120010
                xF.FileName = sFileName
                xF.Email = Me.ComprobanteInfo.Email
                xF.ShowDialog()
            End Using

        Catch ex As Exception
            MessageBox.Show(ex.Message)

        Finally
            ' The early Return above still passes through here, so the status text, cursor and
            ' event flag are always reset.
            SetProgramMessage("")
            Me.Cursor = Cursors.Default

            Me.bEnableEvents = True
        End Try
    End Sub

    ''' <summary>
    ''' Exports whatever document the viewer currently holds, not a new one. Any failure, such as a
    ''' viewer source that is not a ReportDocument or is Nothing, is shown in a message box and not
    ''' rethrown, so callers must check for the output file.
    ''' </summary>
    Private Sub ExportReport(ByVal ExportFormat As CrystalDecisions.Shared.ExportFormatType, ByVal FileName As String)
        Try
            ReportDoc = DirectCast(cr.ReportSource, CrystalDecisions.CrystalReports.Engine.ReportDocument)

            Dim DiskOpts As CrystalDecisions.Shared.DiskFileDestinationOptions
            DiskOpts = New CrystalDecisions.Shared.DiskFileDestinationOptions()
            DiskOpts.DiskFileName = FileName

            With ReportDoc
                .ExportOptions.ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
                ' PdfRtfWordFormatOptions is used with the ExportFormat passed in, which
                ' EmailBarButtonItem_ItemClick sets to PDF.
                .ExportOptions.FormatOptions = New CrystalDecisions.Shared.PdfRtfWordFormatOptions()
                .ExportOptions.ExportFormatType = ExportFormat
                .ExportOptions.DestinationOptions = DiskOpts
                .Export()
            End With

        Catch ex As Exception
            MessageBox.Show(String.Format("ExportReportToWord: {0}", ex.Message))
        End Try
    End Sub

    Private Sub xFER110112_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' CLS_QRCodeBAL uses the system connection string from EVRERA.[GLOBAL].CONFIG.
        Dim oBar As New Satelites.Facturak.BusinessLayer.CLS_QRCodeBAL With {.ConnectionString = EVRERA.[GLOBAL].CONFIG.SystemConnectionString}

        ' DeleteQRCode runs before the viewer lets go of the document, using the same
        ' ComprobanteInfo that Load passed to LoadQRCodeParameters.
        oBar.DeleteQRCode(Me.m_ComprobanteInfo)
        Dim oDoc As CrystalDecisions.CrystalReports.Engine.ReportDocument = TryCast(Me.cr.ReportSource, CrystalDecisions.CrystalReports.Engine.ReportDocument)
        If oDoc IsNot Nothing Then
            ' The viewer is detached before Close and Dispose, so it no longer points at a
            ' disposed document.
            Me.cr.ReportSource = Nothing
            oDoc.Close()
            oDoc.Dispose()
        End If
    End Sub

End Class
