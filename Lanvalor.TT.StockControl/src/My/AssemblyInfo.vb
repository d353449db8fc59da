Imports System.Reflection

' AppGlobals.MyApp (the message box caption) is this assembly's description.
<Assembly: AssemblyTitle("Lanvalor.TT.StockControl")>
<Assembly: AssemblyDescription("Lanvalor T&T Stock Control")>
<Assembly: AssemblyCompany("Lanvalor")>
<Assembly: AssemblyProduct("Lanvalor T&T")>
<Assembly: AssemblyVersion("1.0.0.0")>
