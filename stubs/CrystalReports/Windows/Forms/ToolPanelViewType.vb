' Stands in for CrystalDecisions.Windows.Forms.ToolPanelViewType: which side panel the report viewer shows.
Namespace CrystalDecisions.Windows.Forms
    Public Enum ToolPanelViewType
        None = 0
        GroupTree = 1
        ParameterPanel = 2
    End Enum
End Namespace
