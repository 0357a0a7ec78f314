' Maps each serialized assembly name and type name to a Type by joining them into an
' assembly-qualified name.
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization
Imports System.Security.Permissions
Imports System
<ComVisibleAttribute(False)> _
Friend NotInheritable Class DeserializationBinder

   Inherits SerializationBinder
  Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
     Dim typeToReturn As Type = Nothing
     ' For example, "A.B" and "Lib" give "A.B, Lib"; if Type.GetType finds no type, Nothing is
     ' returned.
     typeToReturn = Type.GetType(String.Format("{0}, {1}", typeName, assemblyName))

     Return typeToReturn
  End Function

End Class
