' A Label that paints its own rectangular border with a chosen width, colour and dash style. The
' constructor turns off the base label's border. OnPaint lets the base class draw the text first
' and then adds the border on top, skipping it when the style is None or the width is 0.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Namespace Wizard.Controls
''' <summary> comes with a standard label '3D' extended border </summary>
<ComVisible(false) _
> _
Public Class LabelEx
    Inherits System.Windows.Forms.Label

    Public Sub New()
        MyBase.New()
        MyBase.BorderStyle = System.Windows.Forms.BorderStyle.None
    End Sub
    Private m_iBorderWidth As Integer = 1

    Public Property BorderWidth() As Integer

        Get
            Return Me.m_iBorderWidth
        End Get

        Set(ByVal Value As Integer)
            Me.m_iBorderWidth = Value

            Me.Invalidate()
        End Set

    End Property
    Private m_oBorderColor As Color = Color.Black

    Public Property BorderColor() As Color
        Get
            Return Me.m_oBorderColor
        End Get

        Set(ByVal Value As Color)
            Me.m_oBorderColor = Value

            Me.Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Hides the base BorderStyle with a different enum type; the base border itself stays at None.
    ''' </summary>
    Private m_eBorderStyle As EnumSingleBorderStyle = EnumSingleBorderStyle.None

    Public Property BorderStyle() As EnumSingleBorderStyle
        Get
            Return Me.m_eBorderStyle
        End Get

        Set(ByVal Value As EnumSingleBorderStyle)
            Me.m_eBorderStyle = Value

            Me.Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)

        MyBase.OnPaint(e)

        ' With no style or zero width, only the base label's drawing remains.
        If Me.BorderStyle = EnumSingleBorderStyle.None Then
            Return
        End If
        If Me.BorderWidth = 0 Then
            Return
        End If

        Using oPen As New Pen(Me.BorderColor, CSng(Me.BorderWidth))

            ' The conversion is by numeric value, so each EnumSingleBorderStyle member selects the
            ' DashStyle with the same number.
            oPen.DashStyle = CType(Me.BorderStyle, Drawing.Drawing2D.DashStyle)

            ' Width - 1 and Height - 1 keep the right and bottom edges inside the client area,
            ' where they would otherwise be cut off.
            e.Graphics.DrawRectangle(oPen, 0, 0, Me.Width - 1, Me.Height - 1)

            oPen.Dispose()

        End Using

    End Sub

End Class
End Namespace
