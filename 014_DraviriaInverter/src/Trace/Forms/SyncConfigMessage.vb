' Shows a question dialog about synchronising trace settings, with two choice buttons whose
' captions and descriptions come from semicolon-separated resource strings. The button pressed is
' stored in syncSettingResult for the caller to read once the dialog closes.
Namespace Trace.Forms
Public Class SyncConfigMessage

    ''' <summary>
    ''' Starts as Cancel, so closing the dialog without pressing either button leaves Cancel.
    ''' </summary>
    Public syncSettingResult As EnumSyncSettingResult = EnumSyncSettingResult.Cancel

    Public Sub New()

        ' InitializeComponent 呼び出しの後で初期化を追加します。
        InitializeComponent()
    End Sub

    Private Sub SyncSettingMessage_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Me.picMessageIcon.Image = System.Drawing.SystemIcons.Question.ToBitmap

        ' Each resource string must contain at least one semicolon. Part 0 is the title, and part
        ' 1 is the message, with its literal \n sequences turned into line breaks.
        Dim text As String = My.Resources.Strings.TraceSyncSettingQuestion
        Dim array() As String = text.Split(";"c)
        Dim message As String = array(1).Replace("\n", System.Environment.NewLine)
        Me.Text = array(0)
        Me.lblConfirm.Text = message

        ' YesButtonText;Button Description;
        Dim text1 As String = My.Resources.Strings.TraceSyncSettingButtonDescription1
        ' Part 0 is used both as the group caption and as the button text; part 1 is the
        ' description.
        Dim array1() As String = text1.Split(";"c)
        Me.grpDescription1.Text = array1(0)
        Me.btnApply1.Text = array1(0)
        Me.lblDescription1.Text = array1(1)

        Dim text2 As String = My.Resources.Strings.TraceSyncSettingButtonDescription2
        Dim array2() As String = text2.Split(";"c)
        Me.grpDescription2.Text = array2(0)
        Me.btnApply2.Text = array2(0)
        Me.lblDescription2.Text = array2(1)

    End Sub

    ''' <summary>
    ''' Both buttons close with DialogResult OK, so the caller tells them apart only through
    ''' syncSettingResult; this button sets Cancel.
    ''' </summary>
    Private Sub btnApply1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnApply1.Click
        Me.syncSettingResult = EnumSyncSettingResult.Cancel
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnApply2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnApply2.Click
        Me.syncSettingResult = EnumSyncSettingResult.ApplyInverter
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
End Namespace
