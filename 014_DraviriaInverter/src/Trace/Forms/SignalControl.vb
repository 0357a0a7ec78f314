' Shows one trace signal channel as a row with a visibility check box, a colour swatch and a
' legend label. The host learns of changes through three events. Clicking anywhere on the row asks
' to select it, toggling the check box reports a visibility change, and picking a new colour
' reports a colour change. The host marks the selected row through IsSelected, which highlights
' the panel. Colour and visibility are kept in the child controls, not in fields.
Namespace Trace.Forms
Public Class SignalControl

#Region " Variables "

    ''' <summary>
    ''' Channel number; set by the numbered constructor and used in the title text.
    ''' </summary>
    Private mNumber As Integer
    Private mIsSelected As Boolean = False

#End Region

#Region " Events Handler declare "

    Public Event DataVisibleChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event DataSelected(ByVal sender As Object, ByVal e As EventArgs)
    Public Event ChangeColor(ByVal sender As Object, ByVal e As EventArgs)

#End Region

#Region " Message Handler "

    ''' <summary>
    ''' Watches for clicks on child controls, which the row itself would not otherwise see, so a
    ''' click on any part of the row can raise DataSelected.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        Const WM_PARENTNOTIFY As Integer = &H210
        Const WM_LBUTTONDOWN As Integer = &H201
        '// User has clicked the button on the panel or child controls
        If (m.Msg = WM_PARENTNOTIFY And m.WParam.ToInt32 = WM_LBUTTONDOWN) Then
            RaiseEvent DataSelected(Me, New EventArgs)
        End If
        MyBase.WndProc(m)
    End Sub

#End Region

#Region " Constructor "

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub

    Public Sub New(ByVal number As Integer, ByVal setting As Draviria.Inverter.Trace.Data.SignalSettingChannel)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        Me.mNumber = number
        ' The channel number is inserted into a resource format string, so Title reflects it.
        CheckBoxEnable.Text = System.String.Format(My.Resources.Strings.TraceSignal, number)
        Me.PictureBoxColor.BackColor = setting.LineColor
        Me.LabelName.Text = setting.Legend
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub

#End Region

#Region " Properties "

    Public Property DataVisible() As Boolean
        Get
            Return Me.CheckBoxEnable.Checked
        End Get
        Set(ByVal value As Boolean)
            ' Setting a different value fires CheckedChanged, which raises DataVisibleChanged just
            ' as a user click does.
            Me.CheckBoxEnable.Checked = value
        End Set
    End Property

    Public Property IsSelected() As Boolean
        Get
            Return Me.mIsSelected
        End Get
        Set(ByVal value As Boolean)

            ' The highlight changes only the panel background; it raises no event.
            Me.mIsSelected = value
            If mIsSelected Then
                Me.Panel.BackColor = Color.GreenYellow
            Else
                Me.Panel.BackColor = SystemColors.Control
            End If

        End Set
    End Property

    Public ReadOnly Property Title() As String
        Get
            Return Me.CheckBoxEnable.Text
        End Get
    End Property

    ''' <summary>
    ''' Reads the swatch, so it returns any colour chosen in the dialog or set through
    ''' SetPictureColor.
    ''' </summary>
    Public ReadOnly Property LineColor() As Color
        Get
            Return Me.PictureBoxColor.BackColor
        End Get
    End Property

#End Region

#Region " Controls Event Handlers "

    Private Sub CheckBoxEnable_CheckedChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles CheckBoxEnable.CheckedChanged

        RaiseEvent DataVisibleChanged(Me, New System.EventArgs)

    End Sub

    Private Sub PictureBoxColor_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBoxColor.DoubleClick

        Using colorDialog As New ColorDialog

            ' Seeds the dialog with the current colour; ChangeColor is raised only if the user
            ' confirms with OK.
            colorDialog.Color = Me.PictureBoxColor.BackColor
            If colorDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                Me.PictureBoxColor.BackColor = colorDialog.Color
                RaiseEvent ChangeColor(Me, New EventArgs)
            End If

        End Using

    End Sub

    ''' <summary>
    ''' Changes the swatch without raising ChangeColor, unlike the double-click path.
    ''' </summary>
    Public Sub SetPictureColor(ByVal picColor As System.Drawing.Color)

        Me.PictureBoxColor.BackColor = picColor

    End Sub

#End Region

End Class
End Namespace
