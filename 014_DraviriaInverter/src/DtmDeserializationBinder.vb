Imports System.Runtime.Serialization
Imports System.Reflection

<System.Runtime.InteropServices.ComVisible(False)> _
Friend NotInheritable Class DtmDeserializationBinder
    Inherits SerializationBinder
    Public Overrides Function BindToType(ByVal assemblyName As System.String, ByVal typeName As System.String) As System.Type
        Dim typeToDeserialize As Type = Nothing

        'If "Draviria.Inverter.DraviriaIES", then the name space must be modified as below
        Dim identifiedPos As Integer = typeName.IndexOf("Draviria.Inverter.DraviriaIES")
        If (0 <= identifiedPos) Then
            typeName = typeName.Replace("Draviria.Inverter.DraviriaIES", "Draviria.Inverter")
        End If


        ' The following line of code returns the type.
        typeToDeserialize = Type.GetType(String.Format("{0}, {1}", typeName, assemblyName))

        Return typeToDeserialize
    End Function
End Class
