Imports System.Reflection

<Assembly: AssemblyTitle("Draviria.InverterOperatorComm")>
<Assembly: AssemblyDescription("Inverter operator communication DTM")>
<Assembly: AssemblyCompany("Draviria")>
<Assembly: AssemblyProduct("Draviria Inverter Operator Communication DTM")>
<Assembly: AssemblyCopyright("Copyright (C) Draviria")>
<Assembly: AssemblyVersion("1.0.0.0")>
<Assembly: AssemblyFileVersion("1.0.0.0")>
