Imports System.Reflection

<Assembly: AssemblyVersion("1.0.0.4")> 
<Assembly: AssemblyFileVersion("1.0.0.4")> 
