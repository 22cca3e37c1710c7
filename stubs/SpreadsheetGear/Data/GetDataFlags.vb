' Stands in for SpreadsheetGear.Data.GetDataFlags: how cells are read into a DataTable.
Namespace SpreadsheetGear.Data
    <Flags>
    Public Enum GetDataFlags
        None = 0
        NoColumnHeaders = 1
        FormattedText = 2
    End Enum
End Namespace
