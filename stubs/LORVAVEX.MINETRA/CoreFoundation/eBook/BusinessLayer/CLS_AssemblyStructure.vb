' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_AssemblyStructure: the
' base of a part's structure class; ExecuteAssemblyBookStructure creates or verifies every book the part declares.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
    Public MustInherit Class CLS_AssemblyStructure
        Public MustOverride Function GetAssemblyName() As String
        Public MustOverride Function GetAssemblyDescription() As String
        Public MustOverride Function GetAssemblyIcon() As Image
        Public MustOverride Function GetAssemblyUrl() As String
        Public MustOverride Function GetDefaultBookStruct() As List(Of CLS_BookStructure)

        ''' <summary>One row (Maximum, Value, Message) that ExecuteAssemblyBookStructure moves on each book it verifies.</summary>
        Public ReadOnly Property ProgressTable As New LORVAVEX.PROCNASA.Data.GeneralTables.ProgressTableDataTable
        ''' <summary>Raised with the percentage done after each book verified.</summary>
        Public Event ProgressPercent(ByVal Percent As Integer)

        Protected Sub ReportProgress(ByVal Value As Integer, ByVal Maximum As Integer, ByVal Message As String)
            If ProgressTable.Rows.Count = 0 Then ProgressTable.Rows.Add(ProgressTable.NewProgressTableRow())
            Dim row = CType(ProgressTable.Rows(0), LORVAVEX.PROCNASA.Data.GeneralTables.ProgressTableRow)
            row.Maximum = Maximum : row.Value = Value : row.Message = Message
            RaiseEvent ProgressPercent(If(Maximum > 0, CInt(Value * 100 / Maximum), 100))
        End Sub

        ''' <summary>Creates each declared book that is missing and adds the fields the stored ones lack; returns the number of changes.</summary>
        Public Overridable Function ExecuteAssemblyBookStructure() As Integer
            Dim changes = 0
            Dim book As New CLS_Book()
            Dim structs = GetDefaultBookStruct()
            For Each s In structs
                If s Is Nothing Then Continue For
                If String.IsNullOrEmpty(s.AssemblyName) Then s.AssemblyName = GetAssemblyName()
                changes += book.VerifyBookStruct(s)
                ReportProgress(structs.IndexOf(s) + 1, structs.Count, s.Book.Name)
            Next
            Return changes
        End Function
    End Class
End Namespace
