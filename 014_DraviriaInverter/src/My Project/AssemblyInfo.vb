Imports System.Reflection
Imports System.Runtime.InteropServices

' The DTM reports product, vendor and version in its DTM information (IDtmInformation).
<Assembly: AssemblyTitle("Draviria.Inverter")>
<Assembly: AssemblyCompany("Draviria")>
<Assembly: AssemblyProduct("Draviria Inverter DTM")>
<Assembly: AssemblyVersion("1.0.0.0")>
<Assembly: AssemblyFileVersion("1.0.0.0")>
<Assembly: ComVisible(False)>
