' A user control that shows one trace channel's settings: an enable check box captioned with the
' channel number, a colour swatch, the legend and the formatted maximum and minimum values. It
' reports to its host through three events: the check box being toggled, a left click on any child
' control, and a new colour picked by double-clicking the swatch. IsSelected only recolours the
' panel and is set from outside.
Namespace Trace.Forms
Public Class DataControl
    Private mNumber As Integer
    ''' <summary>
    ''' data visible就変わった時
    ''' </summary>
    ''' <remarks></remarks>
    Public Event DataVisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' user control が選ばれたとき
    ''' </summary>
    ''' <remarks></remarks>
    Public Event DataSelected(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' 色が変わった時
    ''' </summary>
    ''' <remarks></remarks>
    Public Event ChangeColor(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Sub New()

        ' The Me.InitializeComponent call is required for Windows Forms designer support.
        Me.InitializeComponent()

    End Sub

    Public Sub New(ByVal number As Integer, ByVal setting As Draviria.Inverter.Trace.Data.DataSettingChannel)

        ' The Me.InitializeComponent call is required for Windows Forms designer support.
        Me.InitializeComponent()

        Me.mNumber = number
        Me.CheckBoxEnable.Text = String.Format(My.Resources.Strings.TraceData, number)
        Me.PictureBoxColor.BackColor = setting.LineColor
        Me.LabelName.Text = setting.Legend

        ' The format string is built at run time, so DecimalPlaces 2, MaxValue 1.5 and Unit "V"
        ' give "{0:f2}{1}" and the text "1.50V".
        Me.LabelDataMaxY.Text = String.Format("{0:f" + setting.DecimalPlaces.ToString + "}{1}", setting.MaxValue, setting.Unit)
        Me.LabelDataMinY.Text = String.Format("{0:f" + setting.DecimalPlaces.ToString + "}{1}", setting.MinValue, setting.Unit)
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Const WM_PARENTNOTIFY As Integer = &H210
        Const WM_LBUTTONDOWN As Integer = &H201
        ' Windows sends WM_PARENTNOTIFY carrying WM_LBUTTONDOWN in WParam when a child control
        ' gets a left click, so clicking the label or check box still selects this control.
        If m.Msg = WM_PARENTNOTIFY And m.WParam.ToInt32() = WM_LBUTTONDOWN Then
            'Select in here 
            RaiseEvent DataSelected(Me, New System.EventArgs)
        End If

        ' The base handler still runs, so the child control's own click handling is unaffected.
        MyBase.WndProc(m)
    End Sub

    Public Property DataVisible As Boolean
        Get
            Return Me.CheckBoxEnable.Checked
        End Get
        Set(ByVal value As Boolean)
            Me.CheckBoxEnable.Checked = value
        End Set
    End Property

    Dim mIsSelected As Boolean = False
    Public Property IsSelected As Boolean
        Get
            Return mIsSelected
        End Get
        Set(ByVal value As Boolean)
            mIsSelected = value
            ' Selected controls are highlighted; deselecting restores the default system
            ' background.
            If mIsSelected = True Then
                Me.Panel.BackColor = Color.GreenYellow
            Else
                Me.Panel.BackColor = SystemColors.Control
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is the check box caption, which the channel constructor sets to the numbered channel
    ''' title.
    ''' </summary>
    Public ReadOnly Property Title As String
        Get
            Return Me.CheckBoxEnable.Text
        End Get
    End Property

    ''' <summary>
    ''' This follows the swatch, so it includes colours chosen in the dialog or set through
    ''' SetPictureColor.
    ''' </summary>
    Public ReadOnly Property LineColor As Color
        Get
            Return Me.PictureBoxColor.BackColor
        End Get
    End Property

    Private Sub CheckBoxEnable_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxEnable.CheckedChanged
        ' This also fires when DataVisible is set in code. Exceptions from subscribers are
        ' passed on, and the wait cursor is always reset.
        Cursor.Current = Cursors.WaitCursor
        Try
            RaiseEvent DataVisibleChanged(Me, New System.EventArgs)
        Catch ex As Exception
            Throw
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub PictureBoxColor_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBoxColor.DoubleClick
        ' The dialog opens at the current colour, and cancelling leaves the colour unchanged and
        ' raises no event.
        Using dlg As New ColorDialog()
            dlg.Color = Me.PictureBoxColor.BackColor
            If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                Me.PictureBoxColor.BackColor = dlg.Color
                RaiseEvent ChangeColor(Me, New System.EventArgs)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Unlike the double-click path, this changes the swatch without raising ChangeColor.
    ''' </summary>
    Public Sub SetPictureColor(ByVal picColor As Color)

        PictureBoxColor.BackColor = picColor
    End Sub

End Class
End Namespace
