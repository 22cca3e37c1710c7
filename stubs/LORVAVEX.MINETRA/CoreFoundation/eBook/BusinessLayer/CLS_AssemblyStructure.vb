' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_AssemblyStructure: the
' base of a part's structure class; ExecuteAssemblyBookStructure creates or verifies every book the part declares.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
    Public MustInherit Class CLS_AssemblyStructure
        Public MustOverride Function GetAssemblyName() As String
        Public MustOverride Function GetAssemblyDescription() As String
        Public MustOverride Function GetAssemblyIcon() As Image
        Public MustOverride Function GetAssemblyUrl() As String
        Public MustOverride Function GetDefaultBookStruct() As List(Of CLS_BookStructure)

        ''' <summary>A part's structure is made on the project's system database: what project creation puts there is made first.</summary>
        Public Sub New()
            EnsureProject()
        End Sub

        ''' <summary>Creates each declared book that is missing and adds the fields the stored ones lack; returns the number of changes.</summary>
        Public Overridable Function ExecuteAssemblyBookStructure() As Integer
            Dim changes = 0
            Dim book As New CLS_Book()
            Dim structs = GetDefaultBookStruct()
            Progress(structs.Count, 0, "Verificando books...")
            For Each s In structs
                If s Is Nothing Then Continue For
                If String.IsNullOrEmpty(s.AssemblyName) Then s.AssemblyName = GetAssemblyName()
                Progress(structs.Count, structs.IndexOf(s) + 1, String.Format("Verificando book {0}...", If(s.Book Is Nothing, "", s.Book.Name)))
                changes += book.VerifyBookStruct(s)
            Next
            Return changes
        End Function

        ''' <summary>The progress of the structure's verification, one row (Maximum, Value, Message) that a progress window
        ''' (xFrmProgress) follows.</summary>
        Public ReadOnly Property ProgressTable As DataTable = NewProgressTable()

        Private Shared Function NewProgressTable() As DataTable
            Dim t As New DataTable("ProgressTable")
            t.Columns.Add("Maximum", GetType(Integer))
            t.Columns.Add("Value", GetType(Integer))
            t.Columns.Add("Message", GetType(String))
            t.Rows.Add(0, 0, "")
            Return t
        End Function

        ''' <summary>Writes the progress row.</summary>
        Protected Sub Progress(maximum As Integer, value As Integer, message As String)
            Dim r = ProgressTable.Rows(0)
            r("Maximum") = maximum
            r("Value") = value
            r("Message") = message
        End Sub
    End Class
End Namespace
