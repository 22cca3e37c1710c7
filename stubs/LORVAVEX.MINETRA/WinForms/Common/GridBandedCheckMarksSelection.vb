' Stands in for the maker's framework class LORVAVEX.MINETRA.WinForms.Common.GridBandedCheckMarksSelection: the check-mark
' row selection of GridCheckMarksSelection on a banded grid view.
Imports DevExpress.XtraGrid.Views.BandedGrid

Namespace LORVAVEX.MINETRA.WinForms.Common
    Public Class GridBandedCheckMarksSelection
        Inherits GridCheckMarksSelection

        Public Sub New(view As BandedGridView)
            MyBase.New(view)
        End Sub
    End Class
End Namespace
