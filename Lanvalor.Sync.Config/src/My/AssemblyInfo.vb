Imports System.Reflection

' My.Application.Info.Description is the application name and the windows' caption.
<Assembly: AssemblyTitle("Lanvalor.Sync.Config")>
<Assembly: AssemblyDescription("Lanvalor Sync Client Config")>
<Assembly: AssemblyCompany("RentaRio Software Limited")>
<Assembly: AssemblyProduct("Lanvalor QC")>
<Assembly: AssemblyVersion("1.0.0.0")>
<Assembly: AssemblyFileVersion("1.0.0.0")>
