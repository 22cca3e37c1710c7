' Shows a Crystal Reports document built from an RPT file and a DataSet, lets the user email it as
' a PDF, and cleans up when the form closes. Callers must set RPTPath, ReportSource,
' ComprobanteInfo and the optional parameter properties before the form loads, because Load reads
' them only once. Load validates the path, loads the RPT, binds the data, sets parameters and QR
' code values, then hands the document to the viewer cr. The email button exports the document the
' viewer holds to a timestamped PDF and opens xFER120010 with it. Closing calls DeleteQRCode for
' the same ComprobanteInfo and disposes the viewer's document.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions
Imports CrystalDecisions.Shared
Imports DevExpress.XtraBars
Imports CrystalDecisions.Windows.Forms
Imports System.Globalization
Imports System.Threading
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer

Partial Public Class xFER110112
    Inherits eBookGeneralRibbonForm

    ''' <summary>
    ''' Bound as the report's data source during Load; setting it after the form has loaded has no
    ''' effect on the report already shown.
    ''' </summary>
    Private m_dsSource As DataSet
    ''' <summary>
    ''' The empty default fails ReportConfigisValid, so Load shows a message and leaves the viewer
    ''' without a report.
    ''' </summary>
    Private m_RPTPath As String = ""
    ''' <summary>
    ''' When True, Load passes CertificateSerialNumber, DigitalSeal and OriginalString as report
    ''' parameters; when False, this form sets none of the three.
    ''' </summary>
    Private m_Pre_pago As Boolean = False
    Private m_CertificateSerialNumber As String = ""
    Private m_DigitalSeal As String = ""
    Private m_OriginalString As String = ""
    ''' <summary>
    ''' Used in three places: the QR code parameters during Load, the recipient address when
    ''' emailing, and the DeleteQRCode call on closing.
    ''' </summary>
    Private m_ComprobanteInfo As CLS_ComprobanteInfo
    Private m_IdPAG As Integer

    Public Property ReportSource As System.Data.DataSet
        Get
            Return m_dsSource
        End Get
        Set(value As System.Data.DataSet)
            Me.m_dsSource = value
        End Set
    End Property
    '================================================================================================================================================
    'TAREA: Obtiene o asigna el nombre del archivo RPT que se utilizarà para desplegar este reporte.
    '================================================================================================================================================
    Public Property RPTPath As String
        Get
            Return m_RPTPath
        End Get
        Set(value As String)
            Me.m_RPTPath = value
        End Set
    End Property
    '================================================================================================================================================
    'TAREA: Establece los datos del comprobante que se va a imprimir.
    '================================================================================================================================================
    Public Property ComprobanteInfo As CLS_ComprobanteInfo
        Get
            Return Me.m_ComprobanteInfo
        End Get
        Set(value As CLS_ComprobanteInfo)
            Me.m_ComprobanteInfo = value
        End Set
    End Property
    Public Property IdPAG As Integer
        Get
            Return Me.m_IdPAG
        End Get
        Set(value As Integer)
            Me.m_IdPAG = value
        End Set
    End Property

    Public Property Pre_pago As Boolean
        Get
            Return Me.m_Pre_pago
        End Get
        Set(value As Boolean)
            Me.m_Pre_pago = value
        End Set
    End Property

    Public Property DigitalSeal As String
        Get
            Return Me.m_DigitalSeal
        End Get
        Set(value As String)
            Me.m_DigitalSeal = value
        End Set
    End Property

    Public Property CertificateSerialNumber As String
        Get
            Return Me.m_CertificateSerialNumber
        End Get
        Set(value As String)
            Me.m_CertificateSerialNumber = value
        End Set
    End Property

    Public Property OriginalString As String
        Get
            Return Me.m_OriginalString
        End Get
        Set(value As String)
            Me.m_OriginalString = value
        End Set
    End Property
    '================================================================================================================================================
    'TAREA: Carga el archivo RPT con sus datos y parámetros y lo muestra en pantalla.
    '================================================================================================================================================
    Private Sub xFER110112_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        Dim rdReporte As ReportDocument = New ReportDocument
        Dim oCultureSave As CultureInfo = Nothing
        Try
            Me.Text = My.Resources.AssemblyName
            Me.FormNameBarStaticItem.Caption = Me.Name
            '
            oCultureSave = Thread.CurrentThread.CurrentCulture
            ' The thread culture is es-MX for all of the report setup below, and the Finally block
            ' restores the saved culture even when a step throws.
            Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("es-MX")
            '
            If Me.ReportConfigisValid Then
                '
                Me.SetProgramMessage("Cargando el archivo RPT...")
                ' Runs only after ReportConfigisValid has confirmed that the path is non-blank and
                ' the file exists.
                rdReporte.Load(Me.m_RPTPath)
                '
                Me.SetProgramMessage("Estableciendo el origen de datos...")
                rdReporte.SetDataSource(Me.m_dsSource)

                If Me.IdPAG > 0 Then
                    rdReporte.SetParameterValue("@num_doc", Me.IdPAG)
                End If

                If Me.m_Pre_pago Then
                    rdReporte.SetParameterValue("@CertificateSerialNumber", Me.CertificateSerialNumber)
                    rdReporte.SetParameterValue("@DigitalSeal", Me.DigitalSeal)
                    rdReporte.SetParameterValue("@OriginalString", Me.OriginalString)
                End If

                '
                Me.SetProgramMessage("Estableciendo la imagen de QRCode...")
                Dim oBAL As CLS_ComprobanteBAL = New CLS_ComprobanteBAL
                ' Runs after the data source and the other parameters are set and before the
                ' viewer receives the document, so the QR code values are part of the report when
                ' it is first shown.
                oBAL.LoadQRCodeParameters(rdReporte, Me.ComprobanteInfo)
                '
                Me.SetProgramMessage("Estableciendo el reporte a la pantalla...")
                ' From here on the viewer owns the document. The Finally check and FormClosing
                ' both rely on this assignment to decide who disposes it.
                cr.ReportSource = rdReporte
            End If


            '
        Catch ex As Exception
            ' The full exception text, with its stack trace, is shown, and the form stays open
            ' with whatever the viewer held before.
            MessageBox.Show(ex.ToString)
        Finally
            Thread.CurrentThread.CurrentCulture = oCultureSave
            ' If anything failed before the document reached the viewer, it is closed and disposed
            ' here. This also happens when validation fails, since the new document is then never
            ' assigned.
            If cr.ReportSource IsNot rdReporte Then
                rdReporte.Close()
                rdReporte.Dispose()
            End If
        End Try
    End Sub

    '================================================================================================================================================
    'TAREA: Valida que todos los datos necesarios para ejecutar el reporte estèn correctos.
    '================================================================================================================================================
    Private Function ReportConfigisValid() As Boolean
        Try
            ' A path of Nothing or only spaces, for example "   ", which trims to "", gets the
            ' "not set" message before the file check runs.
            If Me.m_RPTPath IsNot Nothing AndAlso Me.m_RPTPath.Trim <> "" Then
                If Not System.IO.File.Exists(Me.RPTPath) Then
                    MessageBox.Show("No encuentro el archivo RPT especificado.")
                    Return False
                End If
            Else
                MessageBox.Show("No estableció el nombre del archivo RPT que se utilizará para visualizar este reporte.")
                Return False
            End If
            '
            Return True
            '
        Catch ex As Exception
            Console.WriteLine("FR110010.ReportConfigisValid: " + ex.Message)
            ' Rethrown so Load's Catch shows the error. Expected configuration problems return
            ' False after a message instead of throwing.
            Throw ex
        End Try
    End Function
    '----------------------------------------------------------------------------------------------------
    Private Sub EmailBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles EmailBarButtonItem.ItemClick

        ' bEnableEvents blocks re-entry, so clicks made while a send is in progress are ignored
        ' until the Finally block sets it back to True.
        If bEnableEvents Then
            bEnableEvents = False
            Try
                Me.SetProgramMessage("Enviando el reporte por correo electrónico...")
                ' The name puts a yyyyMMddHHmmss timestamp under Temp in the current working
                ' directory. Two sends within the same second therefore target the same file.
                Dim PdfFileName As String = System.IO.Path.Combine(Environment.CurrentDirectory, String.Format("Temp\Report{0}.pdf", Format(Now(), "yyyyMMddHHmmss")))
                ' ExportReport shows its own errors instead of throwing them, so the send dialog
                ' only opens when the PDF was written.
                Me.ExportReport(ExportFormatType.PortableDocFormat, PdfFileName)
                If Not System.IO.File.Exists(PdfFileName) Then
                    ' Exiting from inside Try still runs Finally, which clears the message, resets
                    ' the cursor and re-enables events.
                    Return
                End If
                Using SendForm = New xFER120010()
                    With SendForm
                        .FileName = PdfFileName
                        ' Fills in the recipient from ComprobanteInfo.Email. If ComprobanteInfo is
                        ' Nothing, the exception is caught below and its message is shown.
                        .Email = Me.ComprobanteInfo.Email
                        .ShowDialog()
                    End With
                End Using
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                Me.bEnableEvents = True
            End Try
        End If
    End Sub
    '================================================================================================================================================
    'TAREA: Exporta el reporte que se está visualizando al formato y archivo especificados.
    '================================================================================================================================================
    Private Sub ExportReport(ByVal ExportFormat As ExportFormatType, ByVal FileName As String)
        Try
            ' First set up the destination  
            ReportDoc = Me.cr.ReportSource
            Dim DestinationOptions As New DiskFileDestinationOptions
            DestinationOptions.DiskFileName = FileName
            '
            ' Set up the export options  
            With Me.ReportDoc
                .ExportOptions.ExportDestinationType = ExportDestinationType.DiskFile
                ' PdfRtfWordFormatOptions is applied whatever ExportFormat is passed in.
                .ExportOptions.FormatOptions = New PdfRtfWordFormatOptions
                .ExportOptions.ExportFormatType = ExportFormat
                .ExportOptions.DestinationOptions = DestinationOptions
                '
                ' Then export  
                .Export()
            End With
            DestinationOptions = Nothing
        Catch ex As Exception
            ' Errors are shown and then swallowed, so callers must check whether the file exists
            ' to learn if the export succeeded.
            MessageBox.Show(String.Format("ExportReportToWord: {0}", ex.Message))
        End Try
    End Sub

    Private Sub xFER110112_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Before the report is released, DeleteQRCode is called with the stored ComprobanteInfo
        ' through a BAL bound to the system connection string.
        Dim oBal As New CLS_QRCodeBAL
        oBal.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        oBal.DeleteQRCode(Me.m_ComprobanteInfo)
        Dim oDoc As ReportDocument = TryCast(Me.cr.ReportSource, ReportDocument)
        If oDoc IsNot Nothing Then
            ' Detaching the source first keeps the viewer from holding a document that has already
            ' been closed and disposed.
            Me.cr.ReportSource = Nothing
            oDoc.Close()
            oDoc.Dispose()
        End If
    End Sub

End Class
