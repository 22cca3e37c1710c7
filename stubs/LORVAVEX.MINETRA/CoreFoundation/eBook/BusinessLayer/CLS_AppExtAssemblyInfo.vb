' Stands in for the maker's framework class CLS_AppExtAssemblyInfo (namespace taken as LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer):
' runs the assembly structure (CLS_AssemblyStructure) of every add-on installed in the project.
Imports System.IO
Imports System.Reflection

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
    Public Class CLS_AppExtAssemblyInfo
        ''' <summary>For each add-on registered in dbSATELITES, loads &lt;ProgramCode&gt;.dll/.exe from the program folder and runs its ExecuteAssemblyBookStructure.</summary>
        Public Shared Sub VerifyInstalledAssemblies(Optional progressTable As LORVAVEX.PROCNASA.Data.GeneralTables.ProgressTableDataTable = Nothing)
            Dim dir = AppDomain.CurrentDomain.BaseDirectory
            For Each s In New Chk_Net.BusinessLayer.CLS_SatelliteBAL().GetSatellites()
                Dim file = {".dll", ".exe"}.Select(Function(x) Path.Combine(dir, s.ProgramCode & x)).FirstOrDefault(AddressOf IO.File.Exists)
                If file Is Nothing Then Continue For
                For Each t In Assembly.LoadFrom(file).GetTypes().Where(Function(x) GetType(CLS_AssemblyStructure).IsAssignableFrom(x) AndAlso Not x.IsAbstract)
                    CType(Activator.CreateInstance(t), CLS_AssemblyStructure).ExecuteAssemblyBookStructure()
                Next
            Next
        End Sub
    End Class
End Namespace
