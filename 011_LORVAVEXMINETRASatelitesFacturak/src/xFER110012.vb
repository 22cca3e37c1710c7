' Displays a Crystal Reports document built from a caller-supplied DataSet and RPT file, with a QR
' code loaded through the business layer, and can email a PDF export of it. Callers set
' ReportSource, RPTPath, ComprobanteInfo and optionally IdPAG before the form loads, because the
' Load handler reads them once. The loaded ReportDocument is handed to the viewer cr, which holds
' it until FormClosing closes and disposes it. The email button exports whatever the viewer
' currently shows, and closing also asks CLS_QRCodeBAL to delete the QR code for the same
' ComprobanteInfo.
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports DevExpress.XtraBars
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.IO
Imports System.Threading
Imports System.Globalization

Public Class xFER110012
    Public Property ReportSource() As DataSet
        Get
            Return m_dsSource
        End Get
        Set(ByVal vNewValue As DataSet)
            m_dsSource = vNewValue
        End Set
    End Property
    Private m_dsSource As DataSet

    Public Property RPTPath() As String
        Get
            Return m_RPTPath
        End Get
        Set(ByVal vNewValue As String)
            m_RPTPath = vNewValue
        End Set
    End Property
    Private m_RPTPath As String = ""

    ''' <summary>
    ''' Propiedad para conocer el objeto que se manda con toda la información para crear el archivo QRCode
    ''' </summary>
    Public Property ComprobanteInfo() As CLS_ComprobanteInfo
        Get
            Return m_ComprobanteInfo
        End Get
        Set(ByVal value As CLS_ComprobanteInfo)
            m_ComprobanteInfo = value
        End Set
    End Property
    Private m_ComprobanteInfo As CLS_ComprobanteInfo

    ''' <summary>
    ''' ESta propiedad se utiliza en el SP para saber que ID de la factura se debe imprimir. Es en caso de que se imprima 2 pesos en una sola hoja
    ''' </summary>
    Public Property IdPAG() As Integer
        Get
            Return m_IdPAG
        End Get
        Set(ByVal value As Integer)
            m_IdPAG = value
        End Set
    End Property
    Private m_IdPAG As Integer

    Private Sub xFER110012_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim rReportDoc As New ReportDocument
        Dim ci As CultureInfo = Nothing

        Try
            Me.Text = My.Resources.AssemblyName

            FormNameBarStaticItem.Caption = Me.Name
            ' The caller's culture is saved so the Finally block can restore it after loading
            ' under es-MX.
            ci = Thread.CurrentThread.CurrentCulture
            Thread.CurrentThread.CurrentCulture = New CultureInfo("es-MX")

            If ReportConfigisValid() Then
                SetProgramMessage("Cargando el archivo RPT...")
                rReportDoc.Load(m_RPTPath)
                SetProgramMessage("Estableciendo el origen de datos...")

                Dim data As Boolean = PROCNASA.GLOBAL.CONFIG.VerifyConnectionToDatabases()

                rReportDoc.SetDataSource(m_dsSource)

                ' Only a positive IdPAG is passed to the report; zero or a negative value skips
                ' the parameter.
                If IdPAG > 0 Then rReportDoc.SetParameterValue("@num_doc", IdPAG)

                SetProgramMessage("Estableciendo la imagen de QRCode...")
                Dim BLL As New CLS_ComprobanteBAL
                ' Uses ComprobanteInfo to put the QR code into the report that already has its
                ' data source.
                BLL.LoadQRCodeParameters(rReportDoc, ComprobanteInfo)
                SetProgramMessage("Estableciendo el reporte a la pantalla...")
                cr.ReportSource = rReportDoc
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        Finally
            Thread.CurrentThread.CurrentCulture = ci
            ' When the report never reached the viewer, because the configuration was invalid or a
            ' step threw, it is released here. Otherwise the viewer keeps it until FormClosing.
            If Not rReportDoc Is cr.ReportSource Then
                rReportDoc.Close()
                rReportDoc.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns False after showing a message when the path is Nothing, blank after trimming (such
    ''' as "  "), or names no existing file. Exceptions are logged and rethrown to the Load
    ''' handler's Catch.
    ''' </summary>
    Private Function ReportConfigisValid() As Boolean
        Try
            If Not m_RPTPath Is Nothing AndAlso m_RPTPath.Trim <> "" Then
                If Not File.Exists(RPTPath) Then
                    MessageBox.Show("No encuentro el archivo RPT especificado.")
                    Return False
                End If
            Else
                MessageBox.Show("No estableció el nombre del archivo RPT que se utilizará para visualizar este reporte.")
                Return False
            End If

            Return True
        Catch ex As Exception
            Console.WriteLine("FR110010.ReportConfigisValid: " & ex.Message)
            Throw ex
        End Try
    End Function

    Private Sub EmailBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles EmailBarButtonItem.ItemClick
        ' The flag blocks a second click while an export and email are in progress; Finally always
        ' sets it back.
        If bEnableEvents Then
            bEnableEvents = False
            Try
                SetProgramMessage("Enviando el reporte por correo electrónico...")
                ' The name carries a timestamp to the second, so two clicks within one second
                ' produce the same path. The Temp folder under the current directory must already
                ' exist or the export fails.
                Dim file As String = System.IO.Path.Combine(System.Environment.CurrentDirectory, String.Format("Temp\Report{0}.pdf", Format(Now, "yyyyMMddHHmmss")))

                ExportReport(ExportFormatType.PortableDocFormat, file)
                ' ExportReport shows its errors instead of throwing them, so a missing file is the
                ' only failure signal here.
                If Not System.IO.File.Exists(file) Then Return

                Using obj As New xFER120010
                    With obj
                        .FileName = file
                        ' ComprobanteInfo must have been set, or this line throws and the Catch
                        ' shows the message.
                        .Email = Me.ComprobanteInfo.Email
                        .ShowDialog()
                    End With
                End Using
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage("")
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub ExportReport(ByVal ExportFormat As CrystalDecisions.[Shared].ExportFormatType, ByVal FileName As String)
        Try
            ' Exports the document the viewer holds, not a reloaded copy.
            Me.ReportDoc = Me.cr.ReportSource
            Dim dskOpt = New DiskFileDestinationOptions

            dskOpt.DiskFileName = FileName

            With Me.ReportDoc
                .ExportOptions.ExportDestinationType = ExportDestinationType.DiskFile
                ' These format options are applied whatever ExportFormat is passed.
                .ExportOptions.FormatOptions = New PdfRtfWordFormatOptions
                .ExportOptions.ExportFormatType = ExportFormat
                .ExportOptions.DestinationOptions = dskOpt
                .Export()
            End With
        Catch ex As Exception
            ' The error is shown but not rethrown; the caller checks for the file before opening
            ' the email dialog.
            MessageBox.Show(String.Format("ExportReportToWord: {0}", ex.Message))
        End Try
    End Sub

    Private Sub xFER110012_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Borrar los archivos QRCCode del directorio
        Dim qrBAL As New CLS_QRCodeBAL
        ' The connection string must be assigned before DeleteQRCode is called.
        qrBAL.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        qrBAL.DeleteQRCode(m_ComprobanteInfo)

        ' TryCast yields Nothing when the viewer holds no report, such as after a failed load. The
        ' viewer is detached before the document is closed and disposed.
        Dim doc As ReportDocument = TryCast(Me.cr.ReportSource, ReportDocument)
        If doc IsNot Nothing Then
            Me.cr.ReportSource = Nothing
            doc.Close()
            doc.Dispose()
        End If
    End Sub
End Class
