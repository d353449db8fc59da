Imports System.Reflection

' My.Application.Info.Description is the application name (SystemGlobals.ApplicationName).
<Assembly: AssemblyTitle("Lanvalor.Sync.DBModify")>
<Assembly: AssemblyDescription("Lanvalor Database Update")>
<Assembly: AssemblyCompany("RentaRio Software Limited")>
<Assembly: AssemblyProduct("Lanvalor QC")>
<Assembly: AssemblyVersion("1.0.0.0")>
<Assembly: AssemblyFileVersion("1.0.0.0")>
