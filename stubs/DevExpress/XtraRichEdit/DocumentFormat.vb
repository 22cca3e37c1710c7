' Stand-in for DevExpress.XtraRichEdit.DocumentFormat (format a rich editor saves in; held only).
Namespace DevExpress.XtraRichEdit
    Public Enum DocumentFormat
        Undefined
        PlainText
        Rtf
        Html
        Mht
        OpenXml
        WordML
        OpenDocument
        Doc
    End Enum
End Namespace
