' The screens' predefined tables: ValidateCFDs holds one row per validated CFD file with each check's result.
Partial Public Class dsPredefinedTables
    Inherits DataSet

    Public ReadOnly Property ValidateCFDs As New ValidateCFDsDataTable

    Public Sub New()
        DataSetName = "dsPredefinedTables"
        Tables.Add(ValidateCFDs)
    End Sub

    Public Class ValidateCFDsDataTable
        Inherits DataTable

        Public Sub New()
            MyBase.New("ValidateCFDs")
            Columns.Add("CfdFileName", GetType(String))
            For Each check As String In {"CFDStruct", "OriginalString", "Certificate", "Folios", "DigitalSeal", "BasicContent"}
                Columns.Add(check, GetType(Boolean))
            Next
            Columns.Add("ResultMessage", GetType(String))
        End Sub
    End Class
End Class
