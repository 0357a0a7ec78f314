' Draws a circle-shaped control: an ellipse fitted to the control's bounds with a configurable
' fill and a border of chosen colour, width and dash style. Label text and alignment pass straight
' through to lblText. Each appearance setter stores its value and calls Invalidate, so the next
' OnPaint redraws with it. The control is kept out of the tab order and cannot take focus.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Drawing.Design
Namespace Wizard.Controls

    ''' <summary> 例外の事も考慮して円形改造 </summary>
Public Class Circle

    ''' <summary>
    ''' Turning off both TabStop and the Selectable style means neither Tab nor a click can move
    ''' focus to this control.
    ''' </summary>
    Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.TabStop = False
        ' 解説: SetStyle では、以下のスタイルの設定を行っています。
        ' Selectable を false にし、フォーカスを取得できない。
        Me.SetStyle(ControlStyles.Selectable, False)

    End Sub

    ''' <summary> 境界線色です。 </summary>
    <Category("表示") _
    , DefaultValue(GetType(Color), "Black") _
    , Description("境界線色です。") _
    > _
    Public Property BorderColor() As Color
        Get
            Return Me.moBorderColor
        End Get

        Set(ByVal Value As Color)
            ' A write of the current value returns early, here and in the other drawing setters,
            ' so no needless repaint is queued.
            If Me.moBorderColor = Value Then Return

            Me.moBorderColor = Value
            Me.Invalidate()
        End Set
    End Property
    Private moBorderColor As Color = Color.Black

    ''' <summary> 境界線スタイルを示します。 </summary>
    <Category("表示") _
    , DefaultValue(DashStyle.Solid) _
    , Description("境界線スタイルを示します。") _
    > _
    Public Property BorderDashStyle() As DashStyle
        Get
            Return Me.meBorderDashStyle
        End Get

        Set(ByVal Value As DashStyle)
            If Me.meBorderDashStyle = Value Then Return

            Me.meBorderDashStyle = Value
            Me.Invalidate()
        End Set
    End Property
    Private meBorderDashStyle As DashStyle = DashStyle.Solid

    ''' <summary> 境界線幅を示します。 </summary>
    <Category("表示") _
    , DefaultValue(1) _
    , Description("境界線幅を示します。") _
    > _
    Public Property BorderWidth() As Single
        Get
            Return Me.mnBorderWidth
        End Get

        Set(ByVal Value As Single)
            If Me.mnBorderWidth = Value Then Return

            Me.mnBorderWidth = Value
            Me.Invalidate()
        End Set
    End Property
    Private mnBorderWidth As Single = 1.0F

    ''' <summary> 塗りつぶし色を示します。 </summary>
    <Category("表示") _
    , DefaultValue(GetType(Color), "Transparent") _
    , Description("塗りつぶし色を示します。") _
    > _
    Public Property FillColor() As Color
        Get
            Return Me.moFillColor
        End Get

        Set(ByVal Value As Color)
            If Me.moFillColor = Value Then Return

            Me.moFillColor = Value
            Me.Invalidate()
        End Set
    End Property
    Private moFillColor As Color = Color.Transparent

    ''' <summary> コントロールに関連付けられたテキストです。 </summary>
    <Category("表示") _
    , Localizable(True) _
    , DefaultValue("") _
    , Description("コントロールに関連付けられたテキストです。") _
    > _
    Public Property LabelText() As String
        Get
            Return Me.lblText.Text
        End Get

        Set(ByVal Value As String)
            ' Unlike the drawing setters, this one always invalidates, even when the text is the
            ' same.
            Me.lblText.Text = Value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary> ラベル文字の配置を示します。 </summary>
    <Category("表示") _
    , DefaultValue(ContentAlignment.MiddleCenter) _
    , Description("ラベル文字の配置を示します。") _
    > _
    Public Property LabelAlign() As ContentAlignment
        Get
            Return Me.lblText.TextAlign
        End Get

        Set(ByVal Value As ContentAlignment)
            Me.lblText.TextAlign = Value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary> コントロールの境界線と塗り範囲および表示テキストを描画します。 </summary>  

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' The pen and brush are created and disposed on every paint.
        Using oBorder As New Drawing.Pen(Me.moBorderColor, Me.mnBorderWidth)

            oBorder.DashStyle = Me.meBorderDashStyle

            Using oFill As New SolidBrush(Me.moFillColor)
                Dim oBounds As System.Drawing.RectangleF
                oBounds = New RectangleF()
                ' The pen strokes along the centre of the outline, so the ellipse is inset by half
                ' the border width. For example, a 100-pixel control with a 4-pixel border gets an
                ' ellipse at 2 with width 96, whose stroke spans 0 to 100 without clipping.
                oBounds.X = Me.mnBorderWidth / 2
                oBounds.Y = Me.mnBorderWidth / 2
                oBounds.Width = Me.Width - Me.mnBorderWidth
                oBounds.Height = Me.Height - Me.mnBorderWidth

                ' The fill is drawn first and the border second, so the border stays visible on
                ' top; with the default Transparent fill, nothing shows inside the circle.
                e.Graphics.FillEllipse(oFill, oBounds)
                e.Graphics.DrawEllipse(oBorder, oBounds)

            End Using
        End Using
        ' The base call comes last, so Paint event handlers draw over the circle.
        MyBase.OnPaint(e)
    End Sub

End Class
End Namespace
