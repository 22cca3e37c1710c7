' Shows a Crystal Reports document in the viewer cr, using a DataSet and an .rpt file path that
' callers must set through the properties before the form loads. On load the form checks that
' setup. It then loads the report file, binds the data and lets CLS_ComprobanteBAL add QR code
' parameters from ComprobanteInfo. Finally it hands the report to the viewer. The report object is
' closed and disposed right away if it never reached the viewer, and otherwise when the form
' closes.
Imports CrystalDecisions.CrystalReports.Engine
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms
Imports System.Data.SqlClient
Imports System.Threading

Public Class xFER110011_old
    Inherits DevExpress.XtraEditors.XtraForm

    Private m_dsSource As DataSet
    Private m_RPTPath As String = ""

    Public Property ReportSource As DataSet
        Get
            Return m_dsSource
        End Get
        Set(ByVal Value As DataSet)
            m_dsSource = Value
        End Set
    End Property

    Public Property RPTPath As String
        Get
            Return m_RPTPath
        End Get
        Set(ByVal Value As String)
            m_RPTPath = Value
        End Set
    End Property

    Private m_ComprobanteInfo As CLS_ComprobanteInfo
    Public Property ComprobanteInfo As CLS_ComprobanteInfo
        Get
            Return m_ComprobanteInfo
        End Get
        Set(value As CLS_ComprobanteInfo)
            m_ComprobanteInfo = value
        End Set
    End Property

    Private Sub xFER110011_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        Dim oRpt As New ReportDocument
        Dim oOriginalCulture As System.Globalization.CultureInfo = Nothing

        Try
            staBar.Items(0).Text = Me.Name ' nombre del formulario
            oOriginalCulture = Thread.CurrentThread.CurrentCulture
            ' The culture is switched to Mexican Spanish only while the report loads and binds;
            ' Finally restores the saved culture even after an error.
            Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("es-MX")

            If ReportConfigisValid() = True Then
                oRpt.Load(m_RPTPath)
                oRpt.SetDataSource(m_dsSource)

                Dim cclsComprobanteBAL As New CLS_ComprobanteBAL
                cclsComprobanteBAL.LoadQRCodeParameters(oRpt, ComprobanteInfo)

                cr.ReportSource = oRpt
            End If

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        Finally
            System.Threading.Thread.CurrentThread.CurrentCulture = oOriginalCulture
            ' A report that never reached the viewer, because the setup was invalid or an
            ' exception occurred, is released here; one that did is left for FormClosed to
            ' release.
            If cr.ReportSource IsNot oRpt Then
                oRpt.Close()
                oRpt.Dispose()
            End If
        End Try

    End Sub

    Private Sub xFER110011_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Dim oRpt As ReportDocument = TryCast(cr.ReportSource, ReportDocument)
        If oRpt IsNot Nothing Then
            ' The viewer is detached first, so it no longer refers to the document being disposed.
            cr.ReportSource = Nothing
            oRpt.Close()
            oRpt.Dispose()
        End If
    End Sub

    Private Function ReportConfigisValid() As Boolean
        Try

            ' The checks stop at the first failure and show one message. A DataSet with zero
            ' tables counts as not set.
            If m_dsSource Is Nothing OrElse m_dsSource.Tables.Count <= 0 Then
                MessageBox.Show("No estableció el dataset que será utilizado como origen de datos para este reporte.")
                Return False
            End If

            ' A path that is empty or only whitespace counts as not set; only a non-blank path
            ' goes on to the file existence check.
            If m_RPTPath Is Nothing OrElse m_RPTPath.Trim = "" Then
                MessageBox.Show("No estableció el nombre del archivo RPT que se utilizará para visualizar este reporte.")
                Return False
            Else
                If IO.File.Exists(Me.RPTPath) = False Then
                    MessageBox.Show("No encuentro el archivo RPT especificado.")
                    Return False
                End If
            End If

            Return True

        Catch ex As Exception
            Console.WriteLine("FR110010.ReportConfigisValid: " & ex.Message)
            Throw ex
        End Try
    End Function
End Class
