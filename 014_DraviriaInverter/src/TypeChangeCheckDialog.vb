' Confirmation dialog that shows the caller's message between a host PC picture and the device's
' icon and returns OK or Cancel. The constructor stores the message and type text and picks the
' "Main" entry from the parent's online list. Load fills in the title, text, icons and centred
' captions, and each Paint redraws the arrow between the two pictures.
Imports System.Windows.Forms

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class TypeChangeCheckDialog

    Private mFdtInterfaceImpl As FdtInterfaceImpl
    Private mDtmCommunication As DtmCommunication
    Private mMessage As String
    Private mInvType As String
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Setting DialogResult before Close is what hands OK back to the ShowDialog caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub TypeChangeCheckDialog_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed

    End Sub

    Private Sub TypeChangeCheckDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = mFdtInterfaceImpl.DeviceTypeCheckTitle
        Label1.Text = mMessage

        LogoPictureBox.Visible = False

        Dim hostIcon As System.Drawing.Icon
        hostIcon = New System.Drawing.Icon(SharedResource.installPath & "Data\HostPC.ico")
        PCPictureBox.Image = hostIcon.ToBitmap
        hostIcon.Dispose()
        ' Centres the caption under the picture: with Left 20 and Width 64 the centre is 52, so a
        ' 40-wide label gets Left 32.
        PCLbl.Left = PCPictureBox.Left + (PCPictureBox.Width / 2) - (PCLbl.Width / 2)

        Dim invIcon As System.Drawing.Icon
        ' Only the first icon entry is used, so at least one must exist.
        invIcon = New System.Drawing.Icon(mFdtInterfaceImpl.Parameter.DeviceTypeInfo.DeviceIcon(0).path)
        InvPictureBox.Image = invIcon.ToBitmap
        invIcon.Dispose()
        InvLbl.Text = mInvType
        InvLbl.Left = InvPictureBox.Left + (InvPictureBox.Width / 2) - (InvLbl.Width / 2)

    End Sub

    Private Sub TypeChangeCheckDialog_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ArrowDisp()
    End Sub

    Private Sub ArrowDisp()
        ' Draws on a new Graphics from CreateGraphics rather than the Paint event's own, and
        ' disposes it after drawing.
        Dim g As Graphics = Me.CreateGraphics()
        Dim x1 As Integer = PCPictureBox.Left + PCPictureBox.Width
        Dim x2 As Integer = InvPictureBox.Left
        Dim y As Integer = PCPictureBox.Top + (PCPictureBox.Height / 2)
        ' Midpoint of the gap, e.g. x1 100 and x2 200 give 150.
        Dim xc As Integer = x1 + (x2 - x1) / 2

        g.DrawLine(Pens.Black, x1, y, x2, y)
        ' These three lines form a small triangle whose tip at xc-4 points left, toward the host
        ' PC picture.
        g.DrawLine(Pens.Black, xc + 4, y - 4, xc + 4, y + 4)
        g.DrawLine(Pens.Black, xc + 4, y - 4, xc - 4, y + 0)
        g.DrawLine(Pens.Black, xc + 4, y + 4, xc - 4, y + 0)

        g.Dispose()

    End Sub

    Public Sub New(ByVal parent As FdtInterfaceImpl, ByVal msg As String, ByVal invtype As String)
        mFdtInterfaceImpl = parent
        mMessage = msg
        mInvType = invtype

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        For Each dtm As DtmCommunication In mFdtInterfaceImpl.OnlineList.Values
            ' If several entries are tagged "Main", the last one enumerated wins. If none is
            ' tagged, the field stays Nothing.
            If dtm.Tag = "Main" Then
                mDtmCommunication = dtm
            End If
        Next

    End Sub

    Private Sub TypeChangeCheckDialog_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown

        Me.Activate()
        ' TopMost is set after Activate so the dialog stays above other windows.
        Me.TopMost = True

    End Sub
End Class
