' Stands in for the maker's framework control LORVAVEX.MINETRA.WinForms.HTMLEditor: edits the HTML of a body
' (BodyInnerHTML, bindable); BodyInnerText is that body without its tags.
Imports System.ComponentModel
Imports System.Text.RegularExpressions

Namespace LORVAVEX.MINETRA.WinForms
    Public Class HTMLEditor
        Inherits UserControl

        Private ReadOnly Editor As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ScrollBars = ScrollBars.Both, .AcceptsReturn = True, .AcceptsTab = True}
        Public Event BodyInnerHTMLChanged As EventHandler
        Public Property Document As Object

        Public Sub New()
            Controls.Add(Editor)
            AddHandler Editor.TextChanged, Sub() RaiseEvent BodyInnerHTMLChanged(Me, EventArgs.Empty)
        End Sub

        <Bindable(True)>
        Public Property BodyInnerHTML As String
            Get
                Return Editor.Text
            End Get
            Set(value As String)
                Editor.Text = If(value, "")
            End Set
        End Property

        Public Property BodyInnerText As String
            Get
                Return System.Net.WebUtility.HtmlDecode(Regex.Replace(Editor.Text, "<[^>]*>", ""))
            End Get
            Set(value As String)
                Editor.Text = System.Net.WebUtility.HtmlEncode(If(value, ""))
            End Set
        End Property

        Public Property BodyBackColor As Color
            Get
                Return Editor.BackColor
            End Get
            Set(value As Color)
                Editor.BackColor = value
            End Set
        End Property
    End Class
End Namespace
