' Border line styles; None is -1, so the real styles start at 0 with Solid.
Imports System.Runtime.InteropServices

Namespace Wizard.Controls
    <ComVisible(False)> _
    Public Enum EnumSingleBorderStyle
        None = -1
        Solid = 0
        Dash
        Dot
        DashDot
        DashDotDot
    End Enum
End Namespace
