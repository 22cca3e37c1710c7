' Stand-in for DevExpress.XtraGrid.Views.Layout.FieldTextAlignMode.
Namespace DevExpress.XtraGrid.Views.Layout
    Public Enum FieldTextAlignMode
        AlignInLayoutControl
        AutoSize
        CustomSize
        AlignGlobal
        AlignInGroups
    End Enum
End Namespace
