' Stands in for the maker's framework control LORVAVEX.MINETRA.WinForms.ABCP.Controls.BasicCreateAdminUserUserControl:
' the same user capture, for a project's administrator.
Namespace LORVAVEX.MINETRA.WinForms.ABCP.Controls
    Public Class BasicCreateAdminUserUserControl
        Inherits BasicCreateSuperUserUserControl
    End Class
End Namespace
