' Flag values that combine with Or, such as UserRead = 3 for the user and read bits together, plus
' results for comparing and syncing settings.
Imports System
Imports System.Runtime.InteropServices

Namespace Trace
    <ComVisible(False)> _
    <FlagsAttribute()> _
    Public Enum EnumValueKind
        None = &H0
        UserValue = &H1
        ReadValue = &H2
        MinValue = &H4
        MaxValue = &H8
        UserRead = (UserValue Or ReadValue)
        Dec = &H10
    End Enum

    Public Enum EnumCompareResult
        Match
        UnMatch
    End Enum

    Public Enum EnumSyncSettingResult
        Cancel
        ApplyPC = 0
        ApplyInverter = 1
    End Enum
End Namespace
