Imports System.Reflection

' The description is the module's message-box caption (AppGlobals.MyApp).
<Assembly: AssemblyTitle("Lanvalor.TT.Dispatch")>
<Assembly: AssemblyDescription("Lanvalor T&T Dispatch")>
<Assembly: AssemblyProduct("Lanvalor T&T")>
<Assembly: AssemblyVersion("1.0.0.0")>
<Assembly: AssemblyFileVersion("1.0.0.0")>
