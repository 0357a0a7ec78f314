' A base user control that can show what lies behind it when its BackColor is partly transparent.
' When AllowTransparency is on and the colour's alpha is below 255, OnPaintBackground first copies
' the parent's own painting under this control. It then paints each visible sibling that lies
' behind it and overlaps it, and finally fills the semi-transparent BackColor and any
' BackgroundImage on top. The background image is laid out by hand according to
' BackgroundImageLayout, because base background painting is skipped on this path. Every
' compositing step needs Parent to be set.
Option Strict On

Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Imaging

Namespace Wizard.Controls
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class TransparencyControl
    Inherits UserControl

    ''' <summary>
    ''' Protected, so subclasses can read or set it directly; only setting it through the property
    ''' triggers a repaint.
    ''' </summary>
    Protected mbAllowTransparency As Boolean = False

    ''' <summary>
    ''' Protected, so only derived controls can be created. Enabling SupportsTransparentBackColor
    ''' lets BackColor carry an alpha below 255.
    ''' </summary>
    Protected Sub New()
        Me.InitializeComponent()
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
    End Sub

    <System.ComponentModel.Category("表示")> _
    <System.ComponentModel.Description("背景が透明なとき背面のコントロールが表示されるどうかを示します。")> _
    <System.ComponentModel.DefaultValue(False)> _
    Public Property AllowTransparency() As Boolean
        Get
            Return Me.mbAllowTransparency
        End Get
        Set(ByVal bValue As Boolean)
            ' An unchanged value returns early and skips the repaint.
            If Me.mbAllowTransparency = bValue Then
                Return
            End If
            Me.mbAllowTransparency = bValue
            Me.Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaintBackground( _
            ByVal pevent As System.Windows.Forms.PaintEventArgs)
        ' An opaque BackColor hides everything behind it anyway, so the costly compositing is done
        ' only when alpha is below 255 and transparency is allowed.
        If Not Me.AllowTransparency OrElse Me.BackColor.A = 255 Then
            MyBase.OnPaintBackground(pevent)
            Return
        End If
        ' Order matters: the parent and the siblings are drawn first, then the translucent colour
        ' and the image blend over them.
        Me.DrawParentWithBackControl(pevent)
        Me.DrawBackground(pevent)
    End Sub

    Private Sub DrawBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
        ' Filling with a translucent BackColor tints the copied background instead of covering it;
        ' for example, alpha 128 blends roughly half and half.
        Using oBrush As New SolidBrush(Me.BackColor)
            pevent.Graphics.FillRectangle(oBrush, Me.ClientRectangle)
        End Using

        If Not Me.BackgroundImage Is Nothing Then
            Me.DrawBackgroundImage( _
                pevent.Graphics, _
                Me.BackgroundImage, _
                Me.BackgroundImageLayout)
        End If
    End Sub

    Private Sub DrawBackgroundImage( _
            ByVal oGraphics As System.Drawing.Graphics, _
            ByVal oImage As System.Drawing.Image, _
            ByVal eLayout As ImageLayout)

        Dim oImageSize As Size = oImage.Size

        Select Case eLayout
            Case ImageLayout.None
                '左上に描画
                oGraphics.DrawImage( _
                    oImage, _
                    0, _
                    0, _
                    oImageSize.Width, _
                    oImageSize.Height)
            Case ImageLayout.Tile
                'タイル状に描画
                Dim nX As Integer
                Dim nY As Integer
                Dim nColumn As Integer

                ' Floating division followed by rounding up lets a partial tile cover the
                ' remaining edge. A client width of 250 with a 100-pixel image gives Ceiling(2.5)
                ' = 3 columns, and the last column is clipped.
                nColumn = _
                    Convert.ToInt32 _
                    (Math.Ceiling _
                        (Me.ClientRectangle.Width / oImageSize.Width))
                Dim nRow As Integer

                nRow = _
                    Convert.ToInt32 _
                    (Math.Ceiling _
                        (Me.ClientRectangle.Height / oImageSize.Height))

                For nY = 0 To (nRow - 1)
                    For nX = 0 To (nColumn - 1)
                        oGraphics.DrawImage( _
                            oImage, _
                            oImageSize.Width * nX, _
                            oImageSize.Height * nY, _
                            oImageSize.Width, _
                            oImageSize.Height)
                    Next nX
                Next nY
            Case ImageLayout.Center
                'コントロールの真ん中に描画
                Dim nLeft As Integer = 0
                Dim nTop As Integer = 0
                ' When the image is larger than the client area, the offset stays 0, so the image
                ' is anchored top-left and clipped rather than centred with negative offsets.
                If Me.ClientRectangle.Width > oImageSize.Width Then
                    nLeft = _
                        (Me.ClientRectangle.Width - oImageSize.Width) \ 2
                End If
                If Me.ClientRectangle.Height > oImageSize.Height Then
                    nTop = _
                        (Me.ClientRectangle.Height - oImageSize.Height) \ 2
                End If
                oGraphics.DrawImage(oImage, nLeft, nTop, _
                    oImageSize.Width, _
                    oImageSize.Height)
            Case ImageLayout.Stretch
                'コントロールのサイズに合わせて描画
                oGraphics.DrawImage( _
                    oImage, _
                    0, _
                    0, _
                    Me.ClientRectangle.Width, _
                    Me.ClientRectangle.Height)
            Case ImageLayout.Zoom
                'アスペクト比率を保ちながら拡大縮小描画
                Dim nRateX As Double = _
                    CDbl(Me.ClientRectangle.Width) / CDbl(oImageSize.Width)
                Dim nRateY As Double = _
                    CDbl(Me.ClientRectangle.Height) / CDbl(oImageSize.Height)
                ' The smaller ratio keeps the whole image inside the client area. A 200x100 area
                ' and a 50x50 image give ratios 4 and 2, so the rate is 2, the drawing is 100x100,
                ' and the offsets are 50 and 0.
                Dim nRate As Double = Math.Min(nRateX, nRateY)

                Dim oDrawSize As Size = _
                    New Size( _
                        Convert.ToInt32(Math.Ceiling(oImageSize.Width * nRate)), _
                        Convert.ToInt32(Math.Ceiling(oImageSize.Height * nRate)))

                Dim nLeft As Integer = 0
                Dim nTop As Integer = 0
                If Me.ClientRectangle.Width > oDrawSize.Width Then
                    nLeft = _
                        (Me.ClientRectangle.Width - oDrawSize.Width) \ 2
                End If
                If Me.ClientRectangle.Height > oDrawSize.Height Then
                    nTop = _
                        (Me.ClientRectangle.Height - oDrawSize.Height) \ 2
                End If

                oGraphics.DrawImage(oImage, _
                    nLeft, _
                    nTop, _
                    oDrawSize.Width, _
                    oDrawSize.Height)
        End Select
    End Sub

    Private Sub DrawParentWithBackControl( _
            ByVal pevent As System.Windows.Forms.PaintEventArgs)
        'Before drawing the parent control, first draw the parents' 
        'background for avoiding overlapped it on this control when 
        'transparency.
        Me.DrawParentControl(Me.Parent, pevent)

        'First filter the control is overlapped or not, for raising 
        'performance.
        Dim nIndex As Integer = Me.Parent.Controls.Count - 1
        ' Parent.Controls is in z-order with index 0 frontmost. Walking down from the last index
        ' therefore visits the controls behind this one from back to front, so nearer siblings are
        ' painted over farther ones. Stopping at this control leaves out the siblings in front of
        ' it.
        While nIndex >= 0
            Dim oBackControl As Control = Me.Parent.Controls(nIndex)

            'for getting the between overlapped control of this 
            'control and the parent control, break roop when 
            'the oBackControl and this control is same
            If oBackControl Is Me Then
                Exit While
            End If

            ' Hidden siblings, and siblings whose bounds in the parent do not overlap this
            ' control, are skipped, which saves a full DrawToBitmap render.
            If Not oBackControl.Visible OrElse Not Me.Bounds.IntersectsWith(oBackControl.Bounds) Then
                GoTo Continue_While
            End If

            Me.DrawBackControl(oBackControl, pevent)

Continue_While:
            nIndex -= 1
        End While
    End Sub

    Private Sub DrawParentControl( _
            ByVal oParentControl As Control, _
            ByVal pevent As System.Windows.Forms.PaintEventArgs)

        ' The parent's background and paint handlers are invoked against an offscreen ARGB bitmap
        ' of the parent's full size. Only the part under this control is copied out below.
        Using oParentPaint As New Bitmap( _
                oParentControl.Width, _
                oParentControl.Height, _
                PixelFormat.Format32bppArgb)

            Using oGraphics As Graphics = Graphics.FromImage(oParentPaint)
                Using oPaintEventArgs As New PaintEventArgs(oGraphics, _
                    oParentControl.ClientRectangle)
                    Me.InvokePaintBackground( _
                        oParentControl, oPaintEventArgs)

                    Me.InvokePaint( _
                        oParentControl, oPaintEventArgs)
                End Using
            End Using

            ' The source origin is this control's position in the parent plus half the border
            ' thickness, which treats the border as equal on both sides. Left 100, an outer width
            ' of 104 and a client width of 100 give a source x of 102.
            Dim nDrawLeft As Integer = _
                Me.Left + ((Me.Bounds.Width - Me.ClientRectangle.Width) \ 2)
            Dim nDrawTop As Integer = _
                Me.Top + ((Me.Bounds.Height - Me.ClientRectangle.Height) \ 2)

            ' Copies a client-sized rectangle from that origin onto this control's client area at
            ' 1:1 pixel scale.
            pevent.Graphics.DrawImage( _
                oParentPaint, Me.ClientRectangle, _
                New Rectangle(nDrawLeft, nDrawTop, _
                    Me.ClientRectangle.Width, _
                    Me.ClientRectangle.Height), _
                GraphicsUnit.Pixel)
        End Using
    End Sub

    Private Sub DrawBackControl( _
            ByVal oBackControl As Control, _
            ByVal pevent As System.Windows.Forms.PaintEventArgs)

        Using oPaint As New Bitmap( _
                oBackControl.Width, _
                oBackControl.Height, _
                PixelFormat.Format32bppArgb)

            ' The sibling renders itself into a bitmap of its own size.
            oBackControl.DrawToBitmap( _
                oPaint, _
                New System.Drawing.Rectangle(0, 0, oBackControl.Width, oBackControl.Height))

            ' Converts the sibling's parent coordinates into this control's client coordinates.
            ' With the sibling at Left 80, this control at Left 100 and a 2-pixel border, the
            ' image is drawn at x = -22, so only the overlapping part lands inside the client
            ' area.
            Dim nDrawLeft As Integer = _
                (oBackControl.Left - Me.Left) - _
                ((Me.Bounds.Width - Me.ClientRectangle.Width) \ 2)

            Dim nDrawTop As Integer = _
                (oBackControl.Top - Me.Top) - _
                ((Me.Bounds.Height - Me.ClientRectangle.Height) \ 2)

            pevent.Graphics.DrawImage( _
                oPaint, _
                nDrawLeft, _
                nDrawTop, _
                oBackControl.Width, _
                oBackControl.Height)
        End Using
    End Sub
End Class
End Namespace
