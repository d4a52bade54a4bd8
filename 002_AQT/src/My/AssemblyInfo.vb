' The assembly's version (the project sets GenerateAssemblyInfo to false, so this file gives it).
' It is the one AQT_Version names; My.Application.Info.Version is what the update check compares
' the latest version with.

<Assembly: System.Runtime.InteropServices.ComVisible(False)>
<Assembly: System.Reflection.AssemblyVersion("11.0.8.0")>
<Assembly: System.Reflection.AssemblyFileVersion("11.0.8.0")>
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("AQT.Tests")>
