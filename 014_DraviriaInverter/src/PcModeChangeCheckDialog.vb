' Confirmation dialog that shows a PC icon and an inverter icon with their current modes, draws a
' left-pointing arrow between them, and closes with Yes, No or Cancel as its DialogResult. The
' constructor stores the title, inverter type and both mode strings before Load reads them. It
' also keeps the parent and the online communication tagged "Main". Load fills the texts and icons
' and centres each label under its picture. Both the form's Paint and the group's Paint redraw the
' arrow, because it is drawn directly rather than kept as a control.
Partial Public Class PcModeChangeCheckDialog
    ''' <summary>
    ''' Set in the constructor to the last entry in the parent's OnlineList whose Tag is "Main", and
    ''' stays Nothing when no entry matches.
    ''' </summary>
    Private mDtmCommunication As DtmCommunication
    Private mTitle As String
    Private mInvType As String
    Private mPcCurrentMode As String
    Private mInvCurrentMode As String

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' OK maps to Yes, so the caller gets three distinct answers: Yes, No and Cancel.
        Me.DialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub

    Private Sub No_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.No
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub PcModeChangeCheckDialog_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
    End Sub

    Private Sub PcModeChangeCheckDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Text = mTitle

        ' The parent's message templates are formatted with the inverter type, so the wording
        ' comes from the parent and not from this form.
        Label1.Text = String.Format(mFdtInterfaceImpl.ModeChangeGuidMessage, mInvType)
        NoMsgLbl.Text = String.Format(mFdtInterfaceImpl.ModeChangeGuidNoMessage, mInvType)

        '--- アイコン読込、表示 --- PC
        Dim ico As New Icon(SharedResource.installPath & "Data\HostPC.ico")
        ' ToBitmap makes a separate bitmap, which is why the icon can be disposed right after it.
        PCPictureBox.Image = ico.ToBitmap()
        ico.Dispose()

        ' Centres the label under the picture: Left 20, Width 64 and label width 40 give 20 + 32 -
        ' 20 = 32, and the Double result is converted to Integer.
        PCLbl.Left = PCPictureBox.Left + (PCPictureBox.Width / 2) - (PCLbl.Width / 2)

        '--- アイコン読込、表示 --- INV
        Dim invIco As New Icon(mFdtInterfaceImpl.Parameter.DeviceTypeInfo.DeviceIcon(0).path)
        ' Only the first icon in the device type's DeviceIcon list is shown.
        InvPictureBox.Image = invIco.ToBitmap()
        invIco.Dispose()
        InvLbl.Text = mInvType
        InvLbl.Left = InvPictureBox.Left + (InvPictureBox.Width / 2) - (InvLbl.Width / 2)

        PCModeLbl.Text = mPcCurrentMode
        PCModeLbl.Left = PCPictureBox.Left + (PCPictureBox.Width / 2) - (PCModeLbl.Width / 2)

        InvModeLbl.Text = mInvCurrentMode
        InvModeLbl.Left = InvPictureBox.Left + (InvPictureBox.Width / 2) - (InvModeLbl.Width / 2)
    End Sub

    Private Sub PcModeChangeCheckDialog_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' Lines drawn through CreateGraphics are not kept, so the arrow must be redrawn on every
        ' repaint.
        Call ArrowDisp()
    End Sub
    Private Sub ArrowDisp()
        '矢印表示
        Dim gr As Graphics
        Dim xx1 As Integer
        Dim xx2 As Integer
        Dim yy As Integer
        Dim xc As Integer

        ' Draws on YesGrp's surface, using the picture boxes' Left and Top values as coordinates.
        gr = Me.YesGrp.CreateGraphics()

        xx1 = PCPictureBox.Left + PCPictureBox.Width     'XXピクチャーダイアグラムの右端
        xx2 = InvPictureBox.Left							'XXピクチャーダイアグラム２の左端
        yy = PCPictureBox.Top + (PCPictureBox.Height / 2)

        ' For xx1 = 84 and xx2 = 164, xc = 124, so the triangle spans x 120 to 128 with its tip at
        ' 120, pointing toward the PC.
        xc = xx1 + ((xx2 - xx1) / 2)		'ラインの中心

        gr.DrawLine(Pens.Black, xx1, yy, xx2, yy)
        gr.DrawLine(Pens.Black, xc + 4, yy - 4, xc + 4, yy + 4)
        gr.DrawLine(Pens.Black, xc + 4, yy - 4, xc - 4, yy + 0)
        gr.DrawLine(Pens.Black, xc + 4, yy + 4, xc - 4, yy + 0)

        gr.Dispose()
    End Sub

    Public Sub New(ByVal parent As FdtInterfaceImpl, ByVal msg As String, ByVal ttl As String, ByVal invtype As String, ByVal pcmd As String, ByVal invmd As String)

        MyBase.New()

        ' The parent must be set before the loop below and before Load, since both read it.
        mFdtInterfaceImpl = parent

        Me.mTitle = ttl
        mInvType = invtype
        mPcCurrentMode = pcmd
        mInvCurrentMode = invmd

        InitializeComponent()

        ' If several entries carry the "Main" tag, each later one overwrites the earlier.
        For Each ent As DtmCommunication In mFdtInterfaceImpl.OnlineList.Values
            If ent.Tag = "Main" Then
                mDtmCommunication = ent
            End If
        Next
    End Sub

    Private Sub YesGrp_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles YesGrp.Paint
        Call ArrowDisp()
    End Sub

    Private Sub PcModeChangeCheckDialog_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Activating the dialog and making it TopMost keeps it in front of other windows once it
        ' first appears.
        Me.Activate()
        Me.TopMost = True
    End Sub

End Class
