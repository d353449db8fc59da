Imports System.Reflection

' My.Application.Info.Description is the application name and the main window's caption; the
' status bar shows the file version.
<Assembly: AssemblyTitle("Lanvalor.QC.Mobile")>
<Assembly: AssemblyDescription("Lanvalor QC Mobile")>
<Assembly: AssemblyCompany("RentaRio Software Limited")>
<Assembly: AssemblyProduct("Lanvalor QC")>
<Assembly: AssemblyVersion("1.0.0.0")>
<Assembly: AssemblyFileVersion("1.0.0.0")>
