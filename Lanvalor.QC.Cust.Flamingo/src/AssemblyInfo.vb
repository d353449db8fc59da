Imports System.Reflection

<Assembly: AssemblyTitle("Lanvalor.QC.Cust.Flamingo")>
<Assembly: AssemblyDescription("Lanvalor QC Flamingo reports")>
<Assembly: AssemblyCompany("RentaRio Software Limited")>
<Assembly: AssemblyProduct("Lanvalor QC")>
<Assembly: AssemblyVersion("1.0.0.0")>
<Assembly: AssemblyFileVersion("1.0.0.0")>
