Imports System.Reflection

' My.Application.Info.Description is the message-box caption (AppGlobals.MyApp); the status bar shows the version.
<Assembly: AssemblyTitle("Lanvalor.TT.Office")>
<Assembly: AssemblyDescription("Lanvalor T&T Office")>
<Assembly: AssemblyCompany("Lanvalor")>
<Assembly: AssemblyProduct("Lanvalor T&T")>
<Assembly: AssemblyVersion("1.0.0.0")>
<Assembly: AssemblyFileVersion("1.0.0.0")>
