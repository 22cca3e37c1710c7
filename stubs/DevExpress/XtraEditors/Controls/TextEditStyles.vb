' Stand-in for DevExpress.XtraEditors.Controls.TextEditStyles (whether a button editor's text box is editable/shown).
Namespace DevExpress.XtraEditors.Controls
    Public Enum TextEditStyles
        Standard
        DisableTextEditor
        HideTextEditor
    End Enum
End Namespace
