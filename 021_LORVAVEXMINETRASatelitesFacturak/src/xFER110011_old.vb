''' <summary>
''' Shows a Crystal report in the viewer cr when the form loads, so callers must set ReportSource,
''' RPTPath and ComprobanteInfo before showing it. Load first runs ReportConfigisValid, which needs
''' a dataset with at least one table and an RPT path naming an existing file; otherwise it shows a
''' Spanish message and returns False. When the check passes, Load loads the RPT and binds the
''' dataset. It then passes the document and ComprobanteInfo to LoadQRCodeParameters and gives the
''' document to the viewer. All of this runs under the es-MX thread culture, and the earlier culture
''' is restored in Finally. The viewer owns the document once it is assigned: Finally closes and
''' disposes it only if it never reached the viewer, and FormClosed detaches, closes and disposes
''' it.
''' </summary>
Public Class xFER110011_old
    Private m_dsSource As DataSet
    Private m_RPTPath As String = ""
    Private m_ComprobanteInfo As Satelites.Facturak.CLS_ComprobanteInfo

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

    Private Sub xFER110011_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim ReportDoc As New CrystalDecisions.CrystalReports.Engine.ReportDocument()
        Dim oCI As System.Globalization.CultureInfo = Nothing

        Try
            Me.staBar.Items(0).Text = Me.Name
            oCI = Threading.Thread.CurrentThread.CurrentCulture
            Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("es-MX")

            If ReportConfigisValid() = True Then
                ReportDoc.Load(m_RPTPath)

                ReportDoc.SetDataSource(m_dsSource)

                Call New Satelites.Facturak.BusinessLayer.CLS_ComprobanteBAL().LoadQRCodeParameters(ReportDoc, Me.ComprobanteInfo)


                Me.cr.ReportSource = ReportDoc
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = oCI
            If Me.cr.ReportSource IsNot ReportDoc Then
                ReportDoc.Close()
                ReportDoc.Dispose()
            End If
        End Try

    End Sub

    Private Sub xFER110011_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Dim oDoc As CrystalDecisions.CrystalReports.Engine.ReportDocument = TryCast(Me.cr.ReportSource, CrystalDecisions.CrystalReports.Engine.ReportDocument)
        If oDoc IsNot Nothing Then
            Me.cr.ReportSource = Nothing
            oDoc.Close()
            oDoc.Dispose()
        End If
    End Sub

    Private Function ReportConfigisValid() As Boolean
        Try
            If m_dsSource Is Nothing OrElse m_dsSource.Tables.Count <= 0 Then
                MessageBox.Show("No estableció el dataset que será utilizado como origen de datos para este reporte.")
                Return False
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
            Console.WriteLine("FR110010.ReportConfigisValid: " + ex.Message)
            Throw (ex)
        End Try


    End Function

End Class
