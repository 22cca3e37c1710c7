' Stands in for the maker's framework class CLS_AppExtAssemblyInfo (namespace taken as LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer):
' runs the assembly structure (CLS_AssemblyStructure) of every add-on installed in the project.
Imports System.IO
Imports System.Reflection

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
    Public Class CLS_AppExtAssemblyInfo
        ''' <summary>For each add-on registered in dbSATELITES, loads &lt;ProgramCode&gt;.dll/.exe from the program folder and runs its
        ''' ExecuteAssemblyBookStructure (or, when that program holds none, the structure named &lt;ProgramCode&gt; in the folder's
        ''' libraries), its progress shown on the check's progress table.</summary>
        Public Shared Sub VerifyInstalledAssemblies(Optional progressTable As LORVAVEX.PROCNASA.Data.GeneralTables.ProgressTableDataTable = Nothing)
            Dim dir = AppDomain.CurrentDomain.BaseDirectory
            For Each s In New Chk_Net.BusinessLayer.CLS_SatelliteBAL().GetSatellites()
                Dim file = {".dll", ".exe"}.Select(Function(x) Path.Combine(dir, s.ProgramCode & x)).FirstOrDefault(AddressOf IO.File.Exists)
                Dim structures = StructuresIn(file).ToList()
                ' The add-on's program (e.g. CartaPorte.exe) often keeps its structure in a library beside it: the structure
                ' whose GetAssemblyName is the add-on's code, found in the program folder's assemblies.
                If structures.Count = 0 Then structures = Directory.GetFiles(dir, "*.dll").SelectMany(AddressOf StructuresIn).Where(Function(x) String.Equals(x.GetAssemblyName(), s.ProgramCode, StringComparison.OrdinalIgnoreCase)).ToList()
                For Each st In structures
                    ' The structure's progress row (Maximum, Value, Message) is followed on the check's own progress row.
                    If progressTable IsNot Nothing AndAlso progressTable.Rows.Count > 0 Then
                        Dim target = progressTable.Rows(0)
                        AddHandler st.ProgressTable.RowChanged, Sub(sender, e)
                                                                    For Each c In {"Maximum", "Value", "Message"}
                                                                        If e.Row.Table.Columns.Contains(c) Then target(c) = e.Row(c)
                                                                    Next
                                                                End Sub
                    End If
                    st.ExecuteAssemblyBookStructure()
                Next
            Next
        End Sub

        Private Shared Function StructuresIn(file As String) As IEnumerable(Of CLS_AssemblyStructure)
            Dim types As Type()
            If file Is Nothing Then Return {}
            Try
                types = Assembly.LoadFrom(file).GetTypes()
            Catch ex As ReflectionTypeLoadException
                types = ex.Types.Where(Function(x) x IsNot Nothing).ToArray()
            Catch ex As BadImageFormatException
                Return {}
            End Try
            Return types.Where(Function(x) GetType(CLS_AssemblyStructure).IsAssignableFrom(x) AndAlso Not x.IsAbstract AndAlso x.GetConstructor(Type.EmptyTypes) IsNot Nothing) _
                        .Select(Function(x) CType(Activator.CreateInstance(x), CLS_AssemblyStructure)).ToList()
        End Function
    End Class
End Namespace
