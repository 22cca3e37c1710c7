' Stand-in for DevExpress.XtraRichEdit.RichEditControl: a rich text editor.
Namespace DevExpress.XtraRichEdit
    ''' <summary>
    ''' Built on RichTextBox, unlike DevExpress's own editor.
    ''' </summary>
    Public Class RichEditControl
        Inherits RichTextBox

        Public Property MenuManager As Object
        Public ReadOnly Property Options As Object = New OptionBag()
        Public ReadOnly Property LookAndFeel As Object = New OptionBag()
        Public ReadOnly Property Appearance As Object = New OptionBag()
    End Class
End Namespace
