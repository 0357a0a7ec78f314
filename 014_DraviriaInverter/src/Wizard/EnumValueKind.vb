' Flag bits that choose which value of a parameter to use; UserRead is 3, the user and read bits
' together.
Imports System
Imports System.Runtime.InteropServices

Namespace Wizard
    <ComVisible(False)> _
    <System.FlagsAttribute()> _
    Public Enum EnumValueKind
        None = 0
        UserValue = &H1
        ReadValue = &H2
        MinValue = &H4
        MaxValue = &H8
        UserRead = UserValue Or ReadValue
        EditValue = &H10
    End Enum
End Namespace
