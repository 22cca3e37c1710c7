' Stands in for SpreadsheetGear.Data.SetDataFlags: how a DataTable is copied into cells.
Namespace SpreadsheetGear.Data
    <Flags>
    Public Enum SetDataFlags
        None = 0
        NoColumnHeaders = 1
    End Enum
End Namespace
