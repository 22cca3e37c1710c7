' Stands in for the maker's framework control LORVAVEX.MINETRA.WinForms.XtraMinetraToolBar: a bar of the form's shortcut keys
' (keyNames) with their meaning (keyDescriptions); pressing a button sends its key to the form.
Namespace LORVAVEX.MINETRA.WinForms
    Public Class XtraMinetraToolBar
        Inherits UserControl

        Private ReadOnly Bar As New ToolStrip With {.Dock = DockStyle.Fill, .LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow}
        Private m_Names As String() = {}
        Private m_Descriptions As String() = {}

        Public Sub New()
            Controls.Add(Bar)
        End Sub

        Public Property keyNames As String()
            Get
                Return m_Names
            End Get
            Set(value As String())
                m_Names = If(value, {})
                Build()
            End Set
        End Property

        Public Property keyDescriptions As String()
            Get
                Return m_Descriptions
            End Get
            Set(value As String())
                m_Descriptions = If(value, {})
                Build()
            End Set
        End Property

        Private Sub Build()
            Bar.Items.Clear()
            For i = 0 To m_Names.Length - 1
                Dim key = m_Names(i)
                Dim b As New ToolStripButton(key) With {.ToolTipText = If(i < m_Descriptions.Length, m_Descriptions(i), "")}
                AddHandler b.Click, Sub()
                                        Dim f = FindForm()
                                        If f Is Nothing Then Return
                                        f.Activate()
                                        ' "F5" -> {F5}; "Ctrl>+<B" -> ^B
                                        SendKeys.Send(If(key.StartsWith("Ctrl", StringComparison.OrdinalIgnoreCase), "^" & key.Substring(key.Length - 1).ToLowerInvariant(), "{" & key & "}"))
                                    End Sub
                Bar.Items.Add(b)
            Next
        End Sub
    End Class
End Namespace
