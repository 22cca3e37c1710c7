' Stands in for CrystalDecisions.Windows.Forms.CrystalReportViewer: shows its ReportSource (a ReportDocument) as the
' report's text lines in a read-only box; the toolbar switches only hold their value.
Imports CrystalDecisions.CrystalReports.Engine

Namespace CrystalDecisions.Windows.Forms
    Public Class CrystalReportViewer
        Inherits UserControl

        Private ReadOnly _page As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both,
            .WordWrap = False, .BackColor = SystemColors.Window, .Font = New Font(FontFamily.GenericMonospace, 9)}
        Private _source As Object
        Public Property ActiveViewIndex As Integer = -1
        Public Property EnableRefresh As Boolean = True
        Public Property SelectionFormula As String = ""
        Public Property ViewTimeSelectionFormula As String = ""
        Public Property ShowGroupTreeButton As Boolean = True
        Public Property ShowLogo As Boolean = True
        Public Property ShowParameterPanelButton As Boolean = True
        Public Property ShowRefreshButton As Boolean = True
        Public Property ToolPanelView As ToolPanelViewType = ToolPanelViewType.GroupTree

        Public Sub New()
            Controls.Add(_page)
        End Sub

        Public Property ReportSource As Object
            Get
                Return _source
            End Get
            Set(value As Object)
                _source = value
                Dim doc = TryCast(value, ReportDocument)
                ' A source that is not a ReportDocument, such as a report file path that Crystal's
                ' viewer would load, leaves the box empty.
                _page.Lines = If(doc Is Nothing, New String() {}, doc.Lines().ToArray())
            End Set
        End Property
    End Class
End Namespace
