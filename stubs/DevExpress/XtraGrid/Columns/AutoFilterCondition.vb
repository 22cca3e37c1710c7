' Stand-in for DevExpress.XtraGrid.Columns.AutoFilterCondition.
Namespace DevExpress.XtraGrid.Columns
    Public Enum AutoFilterCondition
        [Default]
        [Like]
        [Equals]
        Contains
        BeginsWith
        EndsWith
        DoesNotContain
        DoesNotEqual
        Greater
        GreaterOrEqual
        Less
        LessOrEqual
    End Enum
End Namespace
