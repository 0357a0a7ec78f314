' Paints a text string rotated by a chosen angle and centred in the control. A hidden, auto-sized
' Label measures the text's preferred size in the control's font. Trigonometry then gives the
' offset at which the rotated text box sits in the middle. Both properties invalidate only when
' their value actually changes. Like Line, the control is kept out of tab order and focus.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Namespace Wizard.Controls

    ''' <summary>
    '''     RotateLabelを定義するクラスです。
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultProperty("LabelText")> _
    <ComVisible(False)> _
    Public Class RotateLabel

        ''' <summary>
        ''' The angle is in degrees, positive clockwise as GDI+ rotates on a y-down surface.
        ''' </summary>
        Private mnTextAngle As Single = 0
        Private msText As String = String.Empty

        ''' <summary>
        '''     RotateLabelコントロールのインスタンスを生成します。
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()

            Me.InitializeComponent()
            Me.TabStop = False
            Me.SetStyle(ControlStyles.Selectable, False)
        End Sub

        ''' <summary>
        '''     テキストの角度を取得または設定します。
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        <Description("テキストの角度を示します。"), _
         DefaultValue(0), _
         Category("表示")> _
        Public Property TextAngle() As Single
            Get
                Return mnTextAngle
            End Get
            Set(ByVal value As Single)
                ' Setting the same value again skips the repaint.
                If mnTextAngle = value Then
                    Exit Property
                End If

                mnTextAngle = value

                MyBase.Invalidate()
            End Set
        End Property

        ''' <summary>
        '''     テキストを取得または設定します。
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        <Description("テキストを示します。"), _
         Browsable(True), _
         Localizable(True), _
         DefaultValue(""), _
         Category("表示"), _
         Editor("System.ComponentModel.Design.MultilineStringEditor, System.Design", "System.Drawing.Design.UITypeEditor")> _
        Public Property LabelText() As String
            Get
                Return msText
            End Get
            Set(ByVal value As String)
                If msText = value Then
                    Exit Property
                End If

                msText = value

                MyBase.Invalidate()
            End Set
        End Property

        ''' <summary>
        '''     Paintイベントの発生時に実行するイベントハンドラを定義します。
        ''' </summary>
        ''' <param name="e">イベントデータ。</param>
        ''' <remarks></remarks>
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim X, Y As Object
            Dim nPreferredWidth As Single
            Dim nPreferredHeight As Single

            ' The throwaway Label is used only for its PreferredWidth and PreferredHeight in this
            ' font, and it is disposed at once.
            Using oLabel As New Label

                oLabel.Visible = False
                oLabel.Font = MyBase.Font
                oLabel.AutoSize = True
                oLabel.Text = msText

                nPreferredWidth = oLabel.PreferredWidth
                nPreferredHeight = oLabel.PreferredHeight
            End Using

            ' Math.Cos and Math.Sin take radians, while RotateTransform below takes degrees.
            Dim nAngle As Double = mnTextAngle / 180 * Math.PI
            ' This is the origin that places the centre of the rotated text box at the control's
            ' centre. At 0° it reduces to X = (W − w) / 2 and Y = (H − h) / 2. At 90°, with cos 0
            ' and sin 1, it gives X = (W + h) / 2 and Y = (H − w) / 2, because the text then
            ' extends left of X by h and down from Y by w.
            X = (MyBase.Width - nPreferredWidth * Math.Cos(nAngle) + nPreferredHeight * Math.Sin(nAngle)) / 2
            Y = (MyBase.Height - nPreferredWidth * Math.Sin(nAngle) - nPreferredHeight * Math.Cos(nAngle)) / 2

            ' Translating first and then rotating makes the string's top-left corner the pivot, so
            ' drawing at (0, 0) lands at the computed origin.
            e.Graphics.TranslateTransform(X, Y)
            e.Graphics.RotateTransform(mnTextAngle)

            Using oBrush As New SolidBrush(MyBase.ForeColor)
                e.Graphics.DrawString(msText, MyBase.Font, oBrush, 0, 0)
            End Using
        End Sub
    End Class
End Namespace
