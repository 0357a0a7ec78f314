' Builds a data settings tab that creates one DataSettingControl per configured channel on load,
' bounds a count spinner by the trace-count parameter and the channel count, and reports how many
' data entries are active through DataCountDelegate. When RegName_TraceCountA is set, the spinner
' value decides how many leading controls are enabled. Otherwise the spinner is hidden, and the
' count is the number of controls whose Panel is enabled. UpdateSetting writes the count and each
' control's settings back into mSetting.Data. Load must run first, because the other methods index
' into mDataControls, which Load fills.
Namespace Trace.Forms
   ''' <summary>
   ''' データ設定 tab
   ''' </summary>
   ''' <remarks></remarks>
   <System.Runtime.InteropServices.ComVisible(False)> _
   Public Class DataSettingTab
      Inherits BaseSettingTab

      Public Delegate Sub DataCountEventHandler(ByVal dataCount As Integer)
      ''' <summary>
      ''' Raised with the number of active data entries so that listeners can disable buttons beyond
      ''' that number.
      ''' </summary>
      Public Event DataCountDelegate As DataCountEventHandler '#### DataSettingControlボタンの有効化監視
      Private mDataControls As New List(Of DataSettingControl)

      Public Sub New()
         MyBase.New()

         ' これは、Windows フォーム デザイナで必要です。
         InitializeComponent()

      End Sub

      ''' <summary>
      ''' Runs whenever any child control raises EnabledChannelDelegate, and recounts the enabled
      ''' panels from scratch before forwarding the total.
      ''' </summary>
      Private Sub EnabledChannelHandler()
         Dim numberOfEnabled As Integer = 0
         For Each mControl As DataSettingControl In mDataControls
            If mControl.Panel.Enabled Then
               numberOfEnabled += 1
            End If
         Next
         RaiseEvent DataCountDelegate(numberOfEnabled) '###有効チャンネルを超えるボタン無効にする
      End Sub

      ''' <summary>
      ''' Update setting contents in tab from controls.
      ''' </summary>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Public Overrides Function UpdateSetting() As Boolean
         ' Cleared first so that an early exit on a failing control leaves the data marked
         ' invalid.
         mSetting.Data.isValid = False   ' データ設定が無効な可能性がある場合。
         Dim numOfData As Integer = 0
         ' In count-register mode the spinner value is the count; otherwise each control with an
         ' enabled Panel adds one.
         If Me.mTraceInfo.SectGeneral.RegName_TraceCountA IsNot Nothing Then
            numOfData = CType(Me.UpDownDataCount.Value, Integer)
         Else
            For Each c As DataSettingControl In Me.mDataControls
               If c.Panel.Enabled Then
                  numOfData += 1
               End If
            Next
         End If
         mSetting.Data.DataCount = numOfData   ' 設定データ数更新。
         Dim result As Boolean = False
         ' Only indices 0 to Maximum-1 are checked, e.g. Maximum 4 checks controls 0–3. The first
         ' control that fails jumps to the label with result still False.
         For ix As Integer = 0 To CInt(UpDownDataCount.Maximum - 1)
            If Not mDataControls.Item(ix).UpdateSetting Then
               result = False
               GoTo __UPDATE_SETTING_
            End If
         Next
         result = True
__UPDATE_SETTING_:
         mSetting.Data.isValid = result
         Return result
      End Function

      ''' <summary>
      ''' mUpDownDataCountが変更された時
      ''' </summary>
      ''' <remarks></remarks>
      Private Sub OnDataCountUpdated()
         Dim numberOfEnabled As Integer = 0
         If Me.mTraceInfo.SectGeneral.RegName_TraceCountA IsNot Nothing Then
            Dim r As Integer = 0
            numberOfEnabled = CType(Me.UpDownDataCount.Value, Integer)
            For Each c As DataSettingControl In mDataControls
               ' Enables the first Value controls in list order, e.g. Value 3 with 5 controls
               ' enables 0–2 and disables 3–4.
               If r < UpDownDataCount.Value Then
                  c.Enabled = True
               Else          'call GUI only.
                  c.Enabled = False
               End If

               r += 1
            Next
         Else
            For Each mControl As DataSettingControl In mDataControls
               If mControl.Panel.Enabled Then
                  numberOfEnabled += 1
               End If
            Next
         End If
         RaiseEvent DataCountDelegate(numberOfEnabled) '###有効チャンネルを超えるボタン無効にする
      End Sub
      ''' <summary>
      ''' initialize
      ''' </summary>
      ''' <param name="sender"></param>
      ''' <param name="e"></param>
      ''' <remarks></remarks>
      Private Sub DataSettingTab_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
         If Me.DesignMode Then
            Return
         End If
         ' Kept disabled until its bounds are set, so the early returns below leave it disabled
         ' with no panels created.
         Me.UpDownDataCount.Enabled = False
         If Not Me.mTraceInfo.SectGeneral.IsValid Then
            Return
         End If
         Dim index As Integer
         Dim maxMinVal As INVInfoClass.ParamInfoTbl = New INVInfoClass.ParamInfoTbl
         Dim minValue As Double
         Dim maxValue As Double
         minValue = 0
         maxValue = 0
         If Me.mTraceInfo.SectGeneral.RegName_TraceCountA IsNot Nothing Then
            If Not Me.mDataAccess.GetParam(mTraceInfo.SectGeneral.RegName_TraceCountA.regname, maxMinVal) Then
               Return
            End If
            minValue = maxMinVal.MinValue
            ' The upper bound is the smaller of the parameter maximum and the channel count, e.g.
            ' maximum 8 with 6 channels gives 6.
            If maxMinVal.MaxValue <= Me.mSetting.Data.Channels.Count Then
               maxValue = maxMinVal.MaxValue
            Else
               maxValue = Me.mSetting.Data.Channels.Count
            End If
            If Me.mSetting.Data.isValid Then
               ' データ設定が有効の場合。
               Me.UpDownDataCount.Value = CDec(Me.mSetting.Data.DataCount)
            Else
               ' 以前に作成されたレコーダ情報向け。 
               Me.UpDownDataCount.Value = CDec(Math.Min(Math.Max(maxMinVal.UserValue, maxMinVal.MinValue), maxValue))
               Me.mSetting.Data.DataCount = CDbl(Me.UpDownDataCount.Value)  ' データ個数を同期化。
            End If
         Else
            Me.UpDownDataCount.Visible = False
            Me.LabelTraceDataNum.Visible = False

            ' Without the count register the spinner is hidden and pinned at the channel count,
            ' with minimum left at 0.
            maxValue = Me.mSetting.Data.Channels.Count
            Me.UpDownDataCount.Value = CDec(maxValue)


         End If
         Me.UpDownDataCount.Minimum = CDec(minValue)
         Me.UpDownDataCount.Maximum = CDec(maxValue)

         Me.UpDownDataCount.Enabled = True

         index = 0
         ' One panel per channel, numbered from 0.
         For i As Integer = 0 To Me.mSetting.Data.Channels.Count - 1
            Dim control As DataSettingControl = New DataSettingControl(index, Me.mDataAccess, Me.mSetting)
            Me.mDataControls.Add(control)
            Me.FlowLayoutPanelData.Controls.Add(control)
            index += 1
            AddHandler control.EnabledChannelDelegate, AddressOf EnabledChannelHandler
         Next
         ' The initial sync happens before ValueChanged is attached, so setting the value during
         ' load does not trigger the handler. Later changes re-run the same routine through the
         ' handler.
         Me.OnDataCountUpdated()
         AddHandler UpDownDataCount.ValueChanged, AddressOf UpDownDataCount_ValueChanged
      End Sub

      ''' <summary>
      ''' カウントが変わった。
      ''' </summary>
      ''' <param name="sender"></param>
      ''' <param name="e"></param>
      ''' <remarks></remarks>
      Private Sub UpDownDataCount_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
         OnDataCountUpdated()  '###再読み込み
      End Sub

   End Class
End Namespace
