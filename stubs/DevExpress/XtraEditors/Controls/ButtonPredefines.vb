' Stand-in for DevExpress.XtraEditors.Controls.ButtonPredefines (the glyph kind of an editor button).
Namespace DevExpress.XtraEditors.Controls
    Public Enum ButtonPredefines
        Glyph
        Close
        Right
        Left
        Up
        Down
        Ellipsis
        Combo
        DropDown
        Plus
        Minus
        Redo
        Undo
        Delete
        OK
        Clear
        Search
        Separator
        OpenText
    End Enum
End Namespace
