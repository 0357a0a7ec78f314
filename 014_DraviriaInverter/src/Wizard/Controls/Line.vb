' Draws a single straight line across the control: horizontally through the vertical middle, or
' vertically through the horizontal middle. Colour, width, dash style and optional arrow heads at
' either end are held in fields. Each property setter stores its value and invalidates the
' control. OnPaint then rebuilds a pen from the current field values on every repaint, so nothing
' is cached between paints. The constructor takes the control out of tab order and focus, so it is
' only decoration on a form.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Namespace Wizard.Controls

    ''' <summary>
    '''     Lineを定義するクラスです。
    ''' </summary>
    ''' <remarks></remarks>
    <ComVisible(False)> _
    Public Class Line

        ''' <summary>
        ''' Picks the axis of the line: Horizontal runs left to right at half the height, and
        ''' Vertical runs top to bottom at half the width.
        ''' </summary>
        <ComVisible(False)> _
        Public Enum EnumDirection
            Horizontal
            Vertical
        End Enum

        Private moLineColor As Color = Color.Black
        Private mnLineWidth As Single = 4
        Private meDirection As EnumDirection = EnumDirection.Horizontal
        Private meLineDashStyle As DashStyle = DashStyle.Solid
        Private mbStartArrow As Boolean = False
        Private mbEndArrow As Boolean = False

        ''' <summary>
        '''     Lineコントロールのインスタンスを生成します。
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()

            ' With TabStop off and the Selectable style cleared, keyboard focus and tabbing skip
            ' this control.
            Me.InitializeComponent()
            Me.TabStop = False
            Me.SetStyle(ControlStyles.Selectable, False)
        End Sub

        ''' <summary>
        '''     ラインの太さを取得、または設定します。
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property LineWidth() As Single
            Get
                Return Me.mnLineWidth
            End Get
            Set(ByVal value As Single)

                Me.mnLineWidth = value

                ' Invalidate only queues a repaint, so setting several properties in a row usually
                ' ends in a single OnPaint that uses all the new values. The other setters follow
                ' the same pattern.
                MyBase.Invalidate()
            End Set
        End Property

        ''' <summary>
        '''     ラインの色を取得、または設定します。
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property LineColor() As Color
            Get
                Return Me.moLineColor
            End Get
            Set(ByVal value As Color)

                Me.moLineColor = value

                MyBase.Invalidate()
            End Set
        End Property

        ''' <summary>
        '''     ラインの方向を取得または設定します。
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property LineDirection() As EnumDirection
            Get
                Return Me.meDirection
            End Get
            Set(ByVal value As EnumDirection)

                Me.meDirection = value

                MyBase.Invalidate()
            End Set
        End Property

        ''' <summary>
        '''     ラインの形式を取得または設定します。
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property LineDashStyle() As DashStyle
            Get
                Return Me.meLineDashStyle
            End Get
            Set(ByVal value As DashStyle)

                Me.meLineDashStyle = value

                MyBase.Invalidate()
            End Set
        End Property

        ''' <summary>
        '''     開始位置の端点を示す矢印を表示するかを取得または設定します。
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property StartArrow() As Boolean
            Get
                Return Me.mbStartArrow
            End Get
            Set(ByVal value As Boolean)

                Me.mbStartArrow = value

                MyBase.Invalidate()
            End Set
        End Property

        ''' <summary>
        '''     終了位置の端点を示す矢印を表示するかを取得または設定します。
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property EndArrow() As Boolean
            Get
                Return Me.mbEndArrow
            End Get
            Set(ByVal value As Boolean)

                Me.mbEndArrow = value

                MyBase.Invalidate()
            End Set
        End Property

        ''' <summary>
        '''     Paintイベントの発生時に実行するイベントハンドラを定義します。
        ''' </summary>
        ''' <param name="e">イベントデータ。</param>
        ''' <remarks></remarks>
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)

            ' The pen and the arrow cap are GDI+ objects, so Using disposes them once the line is
            ' drawn.
            Using oPen As New Pen(moLineColor, mnLineWidth)

                oPen.DashStyle = meLineDashStyle

                ' Width and height of 4 are multiples of the pen width, and False leaves the arrow
                ' head unfilled. The same cap instance serves both ends.
                Using oArrowCap As New Drawing2D.AdjustableArrowCap(4, 4, False)

                    If mbStartArrow Then
                        oPen.CustomStartCap = oArrowCap
                    End If

                    If mbEndArrow Then
                        oPen.CustomEndCap = oArrowCap
                    End If

                    Dim nX1, nX2, nY1, nY2 As Single

                    ' Endpoints span the full width or height, and the other coordinate sits at
                    ' the centre. Because / is floating-point division, a height of 9 puts the
                    ' line at y = 4.5.
                    If meDirection = EnumDirection.Horizontal Then

                        nX1 = 0
                        nX2 = MyBase.Width
                        nY1 = MyBase.Height / 2
                        nY2 = nY1

                        ' A capped end is pulled in by one line width. With Width 100, LineWidth 4
                        ' and both arrows on, the line runs from x = 4 to x = 96.
                        If mbStartArrow Then
                            nX1 += mnLineWidth
                        End If

                        If mbEndArrow Then
                            nX2 -= mnLineWidth
                        End If
                    Else

                        ' The vertical case mirrors the horizontal one, with x fixed at half the
                        ' width and any arrow ends pulled in along y.
                        nX1 = MyBase.Width / 2
                        nX2 = nX1
                        nY1 = 0
                        nY2 = MyBase.Height

                        If mbStartArrow Then
                            nY1 += mnLineWidth
                        End If

                        If mbEndArrow Then
                            nY2 -= mnLineWidth
                        End If
                    End If

                    e.Graphics.DrawLine(oPen, nX1, nY1, nX2, nY2)
                End Using
            End Using

            ' The base call raises the Paint event after the line is drawn, so Paint subscribers
            ' draw on top of it.
            MyBase.OnPaint(e)
        End Sub
    End Class
End Namespace
