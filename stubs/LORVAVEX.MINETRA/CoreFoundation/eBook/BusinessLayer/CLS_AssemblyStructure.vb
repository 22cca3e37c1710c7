' Stands in for the maker's framework class LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_AssemblyStructure: the
' base of a part's structure class; ExecuteAssemblyBookStructure creates or verifies every book the part declares.
Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
    Public MustInherit Class CLS_AssemblyStructure
        Public MustOverride Function GetAssemblyName() As String
        Public MustOverride Function GetAssemblyDescription() As String
        Public MustOverride Function GetAssemblyIcon() As Image
        Public MustOverride Function GetAssemblyUrl() As String
        Public MustOverride Function GetDefaultBookStruct() As List(Of CLS_BookStructure)

        ''' <summary>The progress table of the project check that runs this structure (its first row's Message shows the step).</summary>
        Public Property ProgressTable As LORVAVEX.PROCNASA.Data.GeneralTables.ProgressTableDataTable

        ''' <summary>Creates each declared book that is missing and adds the fields the stored ones lack; returns the number of changes.</summary>
        Public Overridable Function ExecuteAssemblyBookStructure() As Integer
            Dim changes = 0
            Dim book As New CLS_Book()
            For Each s In GetDefaultBookStruct()
                If s Is Nothing Then Continue For
                If String.IsNullOrEmpty(s.AssemblyName) Then s.AssemblyName = GetAssemblyName()
                changes += book.VerifyBookStruct(s)
            Next
            Return changes
        End Function
    End Class
End Namespace
