' General information about the AQT assembly (the project sets GenerateAssemblyInfo to false, so
' this file gives it). The version is the one AQT_Version names; My.Application.Info.Version is
' what the update check compares the latest version with.

<Assembly: System.Reflection.AssemblyTitle("Advanced Query Tool")>
<Assembly: System.Reflection.AssemblyDescription("Advanced Query Tool")>
<Assembly: System.Reflection.AssemblyCompany("Zalvitra Associates Ltd")>
<Assembly: System.Reflection.AssemblyProduct("Advanced Query Tool")>
<Assembly: System.Reflection.AssemblyCopyright("Copyright 1999-2024 Zalvitra Associates Ltd")>
<Assembly: System.Runtime.InteropServices.ComVisible(False)>

<Assembly: System.Reflection.AssemblyVersion("11.0.8.0")>
<Assembly: System.Reflection.AssemblyFileVersion("11.0.8.0")>
