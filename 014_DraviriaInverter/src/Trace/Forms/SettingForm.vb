' Runs a modal settings dialog whose six tabs all edit one working Setting built from the passed
' setting and the data access object. Each tab commits its edits when the user leaves it, and a
' failed commit keeps the user on that tab. OK commits only the tab on screen and then closes with
' an OK result. The caller then reads the edited object back through GetSetting. Two counters, fed
' by callbacks from the data and signal tabs, keep OK disabled while both counts are zero.
Namespace Trace.Forms
''' <summary>
''' 設定ダイアログクラス
''' </summary>
Public Class SettingForm
    ''' <summary>
    ''' Passed to every tab in the constructor.
    ''' </summary>
    Private mDataAccess As DataAccess
    Private mInvTraceInfo As InvTraceInfoClass

#Region " Specific Section for Setting Form "
    ''' <summary>
    ''' Working copy shared by all six tabs and returned by GetSetting.
    ''' </summary>
    Private mSetting As Draviria.Inverter.Trace.Data.Setting
    ''' <summary>
    ''' Latest data count reported by the data tab; used with the signal counter to decide whether
    ''' OK is enabled.
    ''' </summary>
    Private mEditingDataCounter As Integer
    Private mEditingSignalCounter As Integer

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub

    Public Sub New(ByVal dataAccess As DataAccess, ByVal setting As Draviria.Inverter.Trace.Data.Setting)
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.mDataAccess = dataAccess
        Me.mInvTraceInfo = dataAccess.mInvTraceInfo
        ' Tabs edit this new object rather than the caller's, so Cancel leaves the passed setting
        ' as it was.
        mSetting = New Draviria.Inverter.Trace.Data.Setting(Me.mDataAccess, setting)

        Me.ModeSettingTab.AttachData(Me.mDataAccess, Me.mSetting)
        Me.DataSettingTab.AttachData(Me.mDataAccess, Me.mSetting)
        Me.SignalSettingTab.AttachData(Me.mDataAccess, Me.mSetting)
        Me.SamplingSettingTab.AttachData(Me.mDataAccess, Me.mSetting)
        Me.TriggerSettingTab.AttachData(Me.mDataAccess, Me.mSetting)
        Me.GraphSettingTab.AttachData(Me.mDataAccess, Me.mSetting)

        'set the editing counter and call back handler
        AddHandler Me.DataSettingTab.DataCountDelegate, AddressOf DataCounterHandler
        AddHandler Me.SignalSettingTab.SignalCountDelegate, AddressOf SignalCounterHandler
        ' Counters start from the caller's setting and are then overwritten by each tab callback.
        Me.mEditingDataCounter = CInt(setting.Data.DataCount)
        mEditingSignalCounter = CInt(setting.Signal.SignalCount)

    End Sub

    Private Sub DataCounterHandler(ByVal dataCount As Integer)
        'update the data number in OK button
        Me.mEditingDataCounter = dataCount
        SetOKButtonEnable()
    End Sub

    Private Sub SignalCounterHandler(ByVal signalNumber As Integer)

        Me.mEditingSignalCounter = signalNumber
        SetOKButtonEnable()
    End Sub

    ''' <summary>
    ''' Call after the dialog returns OK; holds every committed tab edit.
    ''' </summary>
    Public Function GetSetting() As Draviria.Inverter.Trace.Data.Setting
        Return Me.mSetting
    End Function

    ''' <summary>
    ''' Index order must match the tab page order in tabSetting; any index outside 0 to 5 gives
    ''' Nothing.
    ''' </summary>
    Private Function GetTab(ByVal index As Object) As BaseSettingTab
        Select Case index
            Case 0
                Return Me.ModeSettingTab
            Case 1
                Return Me.DataSettingTab
            Case 2
                Return Me.SignalSettingTab
            Case 3
                Return Me.SamplingSettingTab
            Case 4
                Return Me.TriggerSettingTab
            Case 5
                Return Me.GraphSettingTab
            Case Else
                Return Nothing
        End Select
    End Function

    Private Sub SetOKButtonEnable()

        ' OK is disabled only when both counts are zero, e.g. data 0 and signal 3 enables OK, data
        ' 0 and signal 0 disables it.
        If Me.mEditingDataCounter = 0 And Me.mEditingSignalCounter = 0 Then
            Me.ButtonOK.Enabled = False
        Else
            Me.ButtonOK.Enabled = True
        End If

    End Sub

#End Region

#Region " Control Event Handlers "

    Private Sub TraceSettingForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Same rule as SetOKButtonEnable, read from the working copy because no callback has fired
        ' yet.
        If Me.mSetting.Data.DataCount = 0 And Me.mSetting.Signal.SignalCount = 0 Then
            Me.ButtonOK.Enabled = False
        Else
            Me.ButtonOK.Enabled = True
        End If

    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOK.Click

        ' Only the visible tab needs committing here, since every other tab was committed when it
        ' was deselected.
        Dim tab As BaseSettingTab = Me.GetTab(Me.tabSetting.SelectedIndex)
        ' A failed commit leaves the dialog open so the user can correct the tab.
        If tab.UpdateSetting Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If

    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonCancel.Click

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub tabSetting_Deselecting(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles tabSetting.Deselecting

        Dim tabPage As BaseSettingTab = Me.GetTab(e.TabPageIndex)
        ' Cancelling the switch keeps invalid input on its own tab instead of dropping it
        ' silently.
        If tabPage.UpdateSetting = False Then
            e.Cancel = True
        End If

    End Sub

#End Region

End Class
End Namespace
