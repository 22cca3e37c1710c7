' Stand-in for DevExpress.XtraEditors.LabelControl: a text label; with AllowHtmlString it shows its caption without
' tags and a click on it raises HyperlinkClick for the caption's <href> link.
Imports System.Text.RegularExpressions

Namespace DevExpress.XtraEditors
    Public Class LabelControl
        Inherits Label

        Private _mode As LabelAutoSizeMode = LabelAutoSizeMode.Default
        Private _raw As String = ""
        Private _html As Boolean
        Public ReadOnly Property Appearance As Object = New OptionBag()
        Public ReadOnly Property ImageOptions As Object = New OptionBag()
        Public Property LineStyle As Object = New OptionBag()
        Public Property LineLocation As LineLocation
        Public Property LineVisible As Boolean
        Public Property ImageAlignToText As ImageAlignToText
        Public Property StyleController As Object
        Public Shadows Property BorderStyle As Controls.BorderStyles
        Public Property ToolTip As String
        Public Property ToolTipIconType As DevExpress.Utils.ToolTipIconType
        Public Event HyperlinkClick As EventHandler(Of DevExpress.Utils.HyperlinkClickEventArgs)

        Public Sub New()
            AutoSize = True
        End Sub

        Public Property AutoSizeMode As LabelAutoSizeMode
            Get
                Return _mode
            End Get
            Set(value As LabelAutoSizeMode)
                _mode = value
                ' Vertical only turns AutoSize off, unlike DevExpress, where it wraps the text and
                ' grows the height.
                AutoSize = value <> LabelAutoSizeMode.None AndAlso value <> LabelAutoSizeMode.Vertical
            End Set
        End Property

        ''' <summary>The caption as set (tags included).</summary>
        Public Overrides Property Text As String
            Get
                Return _raw
            End Get
            Set(value As String)
                _raw = If(value, "")
                ShowText()
            End Set
        End Property

        Public Property AllowHtmlString As Boolean
            Get
                Return _html
            End Get
            Set(value As Boolean)
                _html = value
                ShowText()
            End Set
        End Property

        Private Sub ShowText()
            MyBase.Text = If(_html, Regex.Replace(Regex.Replace(_raw, "<br\s*/?>", vbCrLf, RegexOptions.IgnoreCase), "<[^>]+>", ""), _raw)
        End Sub

        Protected Overrides Sub OnClick(e As EventArgs)
            MyBase.OnClick(e)
            ' Any click reports the first href link in the caption, not the one under the pointer
            ' as in DevExpress.
            Dim m = Regex.Match(_raw, "<href\s*=\s*([^>]+)>(.*?)</href>", RegexOptions.IgnoreCase)
            If _html AndAlso m.Success Then RaiseEvent HyperlinkClick(Me, New DevExpress.Utils.HyperlinkClickEventArgs With {.Link = m.Groups(1).Value.Trim(""""c, "'"c), .Text = m.Groups(2).Value})
        End Sub
    End Class
End Namespace
