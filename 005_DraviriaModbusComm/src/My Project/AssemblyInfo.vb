Imports System.Reflection

<Assembly: AssemblyTitle("Draviria.ModbusComm")>
<Assembly: AssemblyDescription("Modbus communication DTM (Modbus RTU, Modbus TCP, Modbus USB)")>
<Assembly: AssemblyCompany("Draviria")>
<Assembly: AssemblyProduct("Draviria Modbus Communication DTM")>
<Assembly: AssemblyCopyright("Copyright (C) Draviria")>
<Assembly: AssemblyVersion("1.0.0.0")>
<Assembly: AssemblyFileVersion("1.0.0.0")>
