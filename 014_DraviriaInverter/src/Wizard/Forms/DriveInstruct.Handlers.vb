' Drives a three-page tab screen that edits inverter parameters: frequency source (A001/A002),
' terminal functions (C001–C007) and operation settings (A141–A143). meEnumTabPage names the
' active page, and CheckParam, UpdateParam and ParamChanged each branch on it, so the page's
' controls are filled from parameters on Load and on every tab change. Leaving a tab runs
' CheckParam then UpdateParam, which can cancel the switch, and a valid page is committed when it
' is deselected. miBeforeValue lets ShowFreqViewColor grey the previous frequency path before
' colouring the new one. mbInitialized and mbSigInitialized stay False while controls are being
' filled, so the handlers that react to those programmatic changes do nothing.
Imports System.ComponentModel.Design.Serialization
Imports Draviria.Inverter.Wizard
Imports Draviria.Inverter.Wizard.Common
Imports Draviria.Inverter.Wizard.Controls

Namespace Wizard.Forms
    Partial Public Class DriveInstruct
        Inherits BaseEditControl

        ''' <summary>
        ''' The data-access object goes to the base class, which exposes it as moDataAccess; Load
        ''' later uses it to register this control and the tab handlers use it to commit.
        ''' </summary>
        Public Sub New(ByVal oDataAccess As DataAccess)
            MyBase.New(oDataAccess)

            ' この呼び出しはデザイナーで必要です。
            Me.InitializeComponent()

            ' The screen always opens on the frequency page, so the first Load runs InitFreq and
            ' CheckParam validates that page until another tab is chosen.
            meEnumTabPage = EnumTabPage.Freq
            ' InitializeComponent() 呼び出しの後で初期化を追加します。
        End Sub

        ' バリデーション状態 Set も行う
        Public Overrides Property IsValidated() As Boolean
            Get
                ' Validity is recomputed from the current page's controls on every read rather
                ' than stored; the setter only forwards the value to the base class, which
                ' UpdateValidity relies on to publish the result.
                Return Me.CheckParam()
            End Get
            Set(ByVal value As Boolean)
                ' Composite Control は満たない。
                MyBase.IsValidated = value
            End Set
        End Property

        ' コントロール初期化 ---------------------->>>>>
        Private Sub DriveInstruct_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' Registers this control as the data-access object's current editor before any
            ' parameter is read.
            moDataAccess.EditControl = Me
            ' Layout is suspended while the page's controls are repopulated, and
            ' ResumeLayout(False) below ends the suspension without forcing an immediate layout
            ' pass.
            Me.SuspendLayout()

            ' Only the page named by meEnumTabPage is filled; the other pages are filled later,
            ' when SelectedIndexChanged switches to them.
            If meEnumTabPage = EnumTabPage.Freq Then
                Me.InitFreq()
            ElseIf meEnumTabPage = EnumTabPage.Sig Then
                Me.InitSig()
            ElseIf meEnumTabPage = EnumTabPage.Ope Then
                Me.InitOpe()
            End If

            Me.ResumeLayout(False)
            ' Set only after the page is filled, so ParamChanged ignores notifications raised
            ' while the controls are still being loaded.
            mbInitialized = True

            ' バリデーション状態 初期化
            Me.UpdateValidity()
        End Sub

        ' タブ選択変更
        Private Sub tabDriveInstruct_Selecting(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) _
         Handles tabDriveInstruct.Selecting
            ' While Selecting runs, meEnumTabPage still names the page being left, so this check
            ' and UpdateParam apply to the old page; cancelling keeps the user on it until its
            ' controls are valid.
            Dim bValid As Boolean = CheckParam()
            If bValid = False Then
                e.Cancel = True
                Return
            End If

            ' Writes the old page's control values into the parameters before the switch;
            ' UpdateParam returns True on every path, so in practice only CheckParam can cancel
            ' here.
            If UpdateParam() = False Then
                e.Cancel = True
                Return
            End If
        End Sub

        ''' <summary>
        ''' A page that fails CheckParam is not committed; a valid one has its edits committed
        ''' through the data-access object.
        ''' </summary>
        Private Sub tabDriveInstruct_Deselected(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlEventArgs) _
         Handles tabDriveInstruct.Deselected
            If Not CheckParam() Then Return
            ' The True argument is passed to Commit as is.
            Me.moDataAccess.Commit(True)
        End Sub

        Private Sub tabDriveInstruct_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
         Handles tabDriveInstruct.SelectedIndexChanged
            ' Cleared while the new page is filled so that ParamChanged skips the notifications
            ' this causes; it is set again once the page is ready.
            mbInitialized = False

            ' Tab indexes 0, 1 and 2 map to the frequency, signal and operation pages; any other
            ' index leaves meEnumTabPage unchanged but still re-runs the validity update.
            Select Case tabDriveInstruct.SelectedIndex()
                Case 0
                    meEnumTabPage = EnumTabPage.Freq
                    Me.InitFreq()
                Case 1
                    meEnumTabPage = EnumTabPage.Sig
                    Me.InitSig()
                    ' SetSigEnabled and SetSigInitSelect also run at the end of InitSig, so on
                    ' this path they run a second time after mbSigInitialized is already True.
                    Me.SetSigEnabled()
                    Me.SetSigInitSelect()
                Case 2
                    meEnumTabPage = EnumTabPage.Ope
                    Me.InitOpe()
            End Select

            ' From here on, ParamChanged refreshes the page and the signal handlers react to user
            ' changes.
            mbInitialized = True

            ' バリデーション状態 初期化
            Me.UpdateValidity()
        End Sub

        ' コントロール初期化 <<<<<----------------------

        ' 周波数設定

        Private miBeforeValue As Integer = -1
        ''' <summary>
        ''' Keyed by terminal number 1 to 7, holding each terminal parameter's UserValue as it was
        ''' when InitSig last ran; capacity 7 matches that range.
        ''' </summary>
        Private mnSigOriginalList As New System.Collections.Generic.Dictionary(Of Integer, Integer)(7)
        ''' <summary>
        ''' Filled with the same values as the original list in InitSig, one entry per terminal 1 to
        ''' 7; in this code it is only written there.
        ''' </summary>
        Private mnSigEditingList As New System.Collections.Generic.Dictionary(Of Integer, Integer)(7)
        ''' <summary>
        ''' False while InitSig sets up the five terminal dropdowns, so the CheckedChanged and
        ''' Selected handlers exit instead of clearing or de-duplicating the values being loaded.
        ''' </summary>
        Private mbSigInitialized As Boolean = False
        ''' <summary>
        ''' These six colours are the two states used by ShowFreqViewColor: Ena for the highlighted
        ''' frequency path, Dis for greyed paths, for both lines and label back colours and borders.
        ''' </summary>
        Private mEnaLineColor As Color = Color.Orange
        Private mDisLineColor As Color = Color.DarkGray
        Private mEnalblBackColor As Color = Color.NavajoWhite
        Private mEnalblBorderColor As Color = Color.Orange
        Private mDislblBackColor As Color = Color.Lavender
        Private mDislblBorderColor As Color = Color.RoyalBlue

        Private Sub pcmbFreqA001_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
         Handles pcmbFreqA001.SelectedIndexChanged
            ' The previous value must still be in miBeforeValue while ShowFreqViewColor runs,
            ' because that method greys the old path from it; the field is updated only
            ' afterwards.
            ShowFreqViewColor(Me.pcmbFreqA001.SelectedValue, Me.miBeforeValue)
            Me.miBeforeValue = Me.pcmbFreqA001.SelectedValue
        End Sub
        Private Sub pcmbFreqA002_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
         Handles pcmbFreqA002.SelectedIndexChanged
            ' Mirrors the A002 combo text into the diagram label as the selection changes.
            Me.lblFreqView2.Text = Me.pcmbFreqA002.Text
        End Sub

        Private Sub pcmbFreq_Validated(ByVal sender As Object, ByVal e As System.EventArgs) _
         Handles pcmbFreqA001.Validated, pcmbFreqA002.Validated
            ' Re-evaluates page validity each time a frequency combo finishes validation, so the
            ' base IsValidated state follows edits.
            UpdateValidity()
        End Sub

        Private Sub rdbFreqUse_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
         Handles rdbFreqUse.CheckedChanged
            ' This option fixes A001 to Parameter and A002 to Selected in UpdateParam, so the
            ' combos are disabled and the diagram shows fixed text and the fixed path value 2.
            If Me.rdbFreqUse.Checked = True Then
                ' The label shows the second entry of A002's value strings, which ValueStrings(1)
                ' selects.
                lblFreqView2.Text = Me.GetParam("A002").ValueStrings(1)
                ' The literal 2 is passed as the value to highlight and then stored in
                ' miBeforeValue, so the next recolouring greys that path.
                Me.ShowFreqViewColor(2, Me.miBeforeValue)
                Me.miBeforeValue = 2

                ' Exactly one of the three option labels is enabled, matching whichever radio
                ' button is checked.
                Me.lblFreqUse.Enabled = True
                Me.lblFreqFWRV.Enabled = False
                Me.lblFreqOther.Enabled = False
                Me.lblFreqA001Name.Enabled = False
                Me.lblFreqA002Name.Enabled = False
                Me.pcmbFreqA001.Enabled = False
                Me.pcmbFreqA002.Enabled = False
            End If
        End Sub

        Private Sub rdbFreqFWRV_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
         Handles rdbFreqFWRV.CheckedChanged
            ' Same pattern as the option above but with the first A002 value string; UpdateParam
            ' pairs it with A001 Parameter and A002 Terminal.
            If Me.rdbFreqFWRV.Checked = True Then
                lblFreqView2.Text = Me.GetParam("A002").ValueStrings(0)
                Me.ShowFreqViewColor(2, Me.miBeforeValue)
                Me.miBeforeValue = 2

                Me.lblFreqUse.Enabled = False
                Me.lblFreqFWRV.Enabled = True
                Me.lblFreqOther.Enabled = False
                Me.lblFreqA001Name.Enabled = False
                Me.lblFreqA002Name.Enabled = False
                Me.pcmbFreqA001.Enabled = False
                Me.pcmbFreqA002.Enabled = False
            End If
        End Sub

        Private Sub rdbFreqOther_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
         Handles rdbFreqOther.CheckedChanged
            ' The only option that leaves the combos editable; UpdateParam takes A001 and A002
            ' straight from their selected values.
            If Me.rdbFreqOther.Checked = True Then
                lblFreqView2.Text = Me.pcmbFreqA002.Text
                ' Highlights whatever the A001 combo currently holds, so switching back to this
                ' option restores the path the user had chosen.
                Me.ShowFreqViewColor(Me.pcmbFreqA001.SelectedValue, Me.miBeforeValue)
                Me.miBeforeValue = Me.pcmbFreqA001.SelectedValue

                Me.lblFreqUse.Enabled = False
                Me.lblFreqFWRV.Enabled = False
                Me.lblFreqOther.Enabled = True
                Me.lblFreqA001Name.Enabled = True
                Me.lblFreqA002Name.Enabled = True
                Me.pcmbFreqA001.Enabled = True
                Me.pcmbFreqA002.Enabled = True
            End If
        End Sub

        ' Forward / Reverseボタン 外部端子を使用ボタン クリック時の有効制御
        Private Sub rdbSigFwRv_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
         Handles rdbSigFwRv.CheckedChanged
            ' Ignored while InitSig is loading the dropdowns, so the loaded values are not reset
            ' to 0.
            If Me.mbSigInitialized = False Then
                Exit Sub
            End If

            ' Updates which signal controls are enabled for the new option before the unused
            ' dropdowns are cleared.
            Me.SetSigCtrlEnabled()

            ' A dropdown group whose option is not checked is reset to 0 (none), so stale terminal
            ' numbers from that group are not kept; if neither option is checked, all five
            ' dropdowns become 0.
            If Me.rdbSigFwRv.Checked = False Then
                ' Set the C001 value
                tcmbSigFW.SelectedNo = 0
                ' Set the C002 value
                tcmbSigRV.SelectedNo = 0
            End If
            ' The STA, STP and F/R dropdowns belong to the rdbSigThree option and are cleared
            ' whenever it is unchecked.
            If Me.rdbSigThree.Checked = False Then
                ' Set the C003 value
                tcmbSigSTA.SelectedNo = 0
                ' Set the C004 value
                tcmbSigSTP.SelectedNo = 0
                ' Set the C005 value
                tcmbSigFR.SelectedNo = 0
            End If

            Me.UpdateValidity()
        End Sub

        ' Start/Stop Sense/Directionボタン クリック時の有効制御
        Private Sub rdbSigThree_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
         Handles rdbSigThree.CheckedChanged
            If Me.mbSigInitialized = False Then
                Exit Sub
            End If

            ' Same body as the rdbSigFwRv handler, so the result is the same whichever of the two
            ' buttons raised the change.
            Me.SetSigCtrlEnabled()

            If Me.rdbSigFwRv.Checked = False Then
                ' Set the C001 value
                tcmbSigFW.SelectedNo = 0
                ' Set the C002 value
                tcmbSigRV.SelectedNo = 0
            End If
            If Me.rdbSigThree.Checked = False Then
                ' Set the C003 value
                tcmbSigSTA.SelectedNo = 0
                ' Set the C004 value
                tcmbSigSTP.SelectedNo = 0
                ' Set the C005 value
                tcmbSigFR.SelectedNo = 0
            End If

            Me.UpdateValidity()
        End Sub

        ' FW端子番号ドロップダウン 選択時の処理
        Private Sub tcmbSigFW_Selected(ByVal sender As Object, ByVal e As Controls.TerminalDropDownList.SelectedEventargs) _
         Handles tcmbSigFW.Selected
            If Me.mbSigInitialized = False Then
                Exit Sub
            End If

            ' 一意設定制御
            If 0 < e.AfterNo Then
                ' Keeps terminal numbers unique across the five dropdowns: when a positive number
                ' is chosen, the first other dropdown already holding it is set to 0. For example,
                ' with STA on 3, choosing 3 here leaves STA at 0. Value 0 is skipped, so any
                ' number of dropdowns may hold none.
                If Me.tcmbSigRV.SelectedNo = e.AfterNo Then
                    ' 変更値と同値の項目はNoneにする
                    Me.tcmbSigRV.SelectedNo = 0
                ElseIf Me.tcmbSigSTA.SelectedNo = e.AfterNo Then
                    ' 変更値と同値の項目はNoneにする
                    Me.tcmbSigSTA.SelectedNo = 0
                ElseIf Me.tcmbSigSTP.SelectedNo = e.AfterNo Then
                    ' 変更値と同値の項目はNoneにする
                    Me.tcmbSigSTP.SelectedNo = 0
                ElseIf Me.tcmbSigFR.SelectedNo = e.AfterNo Then
                    ' 変更値と同値の項目はNoneにする
                    Me.tcmbSigFR.SelectedNo = 0
                End If
            End If

            ' 端子配置表示更新
            Me.ShowSigView()
        End Sub

        ' RV端子番号ドロップダウン 選択時の処理
        Private Sub tcmbSigRV_Selected(ByVal sender As Object, ByVal e As Controls.TerminalDropDownList.SelectedEventargs) _
         Handles tcmbSigRV.Selected
            If Me.mbSigInitialized = False Then
                Exit Sub
            End If

            ' 一意設定制御
            If 0 < e.AfterNo Then
                ' Same uniqueness rule as the FW handler, checking FW, STA, STP and F/R in that
                ' order.
                If Me.tcmbSigFW.SelectedNo = e.AfterNo Then
                    ' 変更値と同値の項目はNoneにする
                    Me.tcmbSigFW.SelectedNo = 0
                ElseIf Me.tcmbSigSTA.SelectedNo = e.AfterNo Then
                    ' 変更値と同値の項目はNoneにする
                    Me.tcmbSigSTA.SelectedNo = 0
                ElseIf Me.tcmbSigSTP.SelectedNo = e.AfterNo Then
                    ' 変更値と同値の項目はNoneにする
                    Me.tcmbSigSTP.SelectedNo = 0
                ElseIf Me.tcmbSigFR.SelectedNo = e.AfterNo Then
                    ' 変更値と同値の項目はNoneにする
                    Me.tcmbSigFR.SelectedNo = 0
                End If
            End If

            ' 端子配置表示更新
            Me.ShowSigView()
        End Sub

        ' STA端子番号ドロップダウン 選択時の処理
        Private Sub tcmbSigSTA_Selected(ByVal sender As Object, ByVal e As Controls.TerminalDropDownList.SelectedEventargs) _
         Handles tcmbSigSTA.Selected
            If Me.mbSigInitialized = False Then
                Exit Sub
            End If

            ' 一意設定制御
            If 0 < e.AfterNo Then
                ' Same uniqueness rule, checking FW, RV, STP and F/R in that order.
                If Me.tcmbSigFW.SelectedNo = e.AfterNo Then
                    ' 変更値と同値の項目はNoneにする
                    Me.tcmbSigFW.SelectedNo = 0
                ElseIf Me.tcmbSigRV.SelectedNo = e.AfterNo Then
                    ' 変更値と同値の項目はNoneにする
                    Me.tcmbSigRV.SelectedNo = 0
                ElseIf Me.tcmbSigSTP.SelectedNo = e.AfterNo Then
                    ' 変更値と同値の項目はNoneにする
                    Me.tcmbSigSTP.SelectedNo = 0
                ElseIf Me.tcmbSigFR.SelectedNo = e.AfterNo Then
                    ' 変更値と同値の項目はNoneにする
                    Me.tcmbSigFR.SelectedNo = 0
                End If
            End If

            ' 端子配置表示更新
            Me.ShowSigView()
        End Sub

        ' STP端子番号ドロップダウン 選択時の処理
        Private Sub tcmbSigSTP_Selected(ByVal sender As Object, ByVal e As Controls.TerminalDropDownList.SelectedEventargs) _
         Handles tcmbSigSTP.Selected
            If Me.mbSigInitialized = False Then
                Exit Sub
            End If

            ' 一意設定制御
            If 0 < e.AfterNo Then
                ' Same uniqueness rule, checking FW, RV, STA and F/R in that order.
                If Me.tcmbSigFW.SelectedNo = e.AfterNo Then
                    ' 変更値と同値の項目はNoneにする
                    Me.tcmbSigFW.SelectedNo = 0
                ElseIf Me.tcmbSigRV.SelectedNo = e.AfterNo Then
                    ' 変更値と同値の項目はNoneにする
                    Me.tcmbSigRV.SelectedNo = 0
                ElseIf Me.tcmbSigSTA.SelectedNo = e.AfterNo Then
                    ' 変更値と同値の項目はNoneにする
                    Me.tcmbSigSTA.SelectedNo = 0
                ElseIf Me.tcmbSigFR.SelectedNo = e.AfterNo Then
                    ' 変更値と同値の項目はNoneにする
                    Me.tcmbSigFR.SelectedNo = 0
                End If
            End If

            ' 端子配置表示更新
            Me.ShowSigView()
        End Sub

        ' F/R端子番号ドロップダウン 選択時の処理
        Private Sub tcmbSigFR_Selected(ByVal sender As Object, ByVal e As Controls.TerminalDropDownList.SelectedEventargs) _
         Handles tcmbSigFR.Selected
            If Me.mbSigInitialized = False Then
                Exit Sub
            End If

            ' 一意設定制御
            If 0 < e.AfterNo Then
                ' Same uniqueness rule, checking FW, RV, STA and STP in that order.
                If Me.tcmbSigFW.SelectedNo = e.AfterNo Then
                    ' 変更値と同値の項目はNoneにする
                    Me.tcmbSigFW.SelectedNo = 0
                ElseIf Me.tcmbSigRV.SelectedNo = e.AfterNo Then
                    ' 変更値と同値の項目はNoneにする
                    Me.tcmbSigRV.SelectedNo = 0
                ElseIf Me.tcmbSigSTA.SelectedNo = e.AfterNo Then
                    ' 変更値と同値の項目はNoneにする
                    Me.tcmbSigSTA.SelectedNo = 0
                ElseIf Me.tcmbSigSTP.SelectedNo = e.AfterNo Then
                    ' 変更値と同値の項目はNoneにする
                    Me.tcmbSigSTP.SelectedNo = 0
                End If
            End If

            ' 端子配置表示更新
            Me.ShowSigView()
        End Sub

        ' 端子台 バリデート時の処理
        Private Sub tcmbSig_Validated(ByVal sender As Object, ByVal e As System.EventArgs) _
         Handles tcmbSigFR.Validated, tcmbSigSTP.Validated, tcmbSigSTA.Validated, tcmbSigRV.Validated, tcmbSigFW.Validated
            ' Shared by all five terminal dropdowns; re-evaluates the signal page's validity after
            ' any of them validates.
            Me.UpdateValidity()
        End Sub

        ' 運転方法選択時の処理
        Private Sub pcmbOpeA141_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
         Handles pcmbOpeA141.SelectedIndexChanged
            ' Copies the chosen A141 text into its diagram label.
            Me.lblexOpeViewA141.Text = Me.pcmbOpeA141.SelectedString
        End Sub

        ' 運転方法選択時の処理
        Private Sub pcmbOpeA142_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
         Handles pcmbOpeA142.SelectedIndexChanged
            Me.lblexOpeViewA142.Text = Me.pcmbOpeA142.SelectedString
        End Sub

        ' 運転方法選択時の処理
        Private Sub pcmbOpeA143_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
         Handles pcmbOpeA143.SelectedIndexChanged
            ' 演算内容表示
            Select Case Me.pcmbOpeA143.SelectedValue
                ' A143's selected value picks the operator drawn in the calculation circle: 0
                ' gives "+", 1 gives "-" and 2 gives "*".
                Case 0  ' +
                    Me.circleOpeCalc.LabelText = "+"
                Case 1  ' -
                    Me.circleOpeCalc.LabelText = "-"
                Case 2  ' *
                    Me.circleOpeCalc.LabelText = "*"
                ' Any other value, including no selection, leaves the circle without a label.
                Case Else
                    Me.circleOpeCalc.LabelText = ""
            End Select
        End Sub

        ' 運転方法パラメダー選択時の処理
        Private Sub pcmbOpe_Validated(ByVal sender As Object, ByVal e As System.EventArgs) _
         Handles pcmbOpeA143.Validated, pcmbOpeA142.Validated, pcmbOpeA141.Validated
            ' Re-evaluates the operation page's validity after any of its three combos validates.
            Me.UpdateValidity()
        End Sub

        ' 更新処理 override
        Public Overrides Function UpdateParam() As Boolean
            ' Writes only the page named by meEnumTabPage; when called from tab Selecting, that is
            ' the page being left.
            If Me.meEnumTabPage = EnumTabPage.Freq Then
                ' The radio buttons map to A001/A002 pairs that InitFreq maps back the other way:
                ' Use gives Parameter and Selected, FW/RV gives Parameter and Terminal, and Other
                ' takes both combo values.
                If rdbFreqUse.Checked = True Then
                    Me.SetValue("A001", CType(EnumA001.Parameter, Integer))
                    Me.SetValue("A002", CType(EnumA002.Selected, Integer))
                ElseIf rdbFreqFWRV.Checked = True Then
                    Me.SetValue("A001", CType(EnumA001.Parameter, Integer))
                    Me.SetValue("A002", CType(EnumA002.Terminal, Integer))
                Else
                    ' The combos' SelectedValue is passed to SetValue as is.
                    Me.SetValue("A001", Me.pcmbFreqA001.SelectedValue)
                    Me.SetValue("A002", Me.pcmbFreqA002.SelectedValue)
                End If
            ElseIf Me.meEnumTabPage = EnumTabPage.Sig Then
                ' Each of the seven terminals starts from its current UserValue, and the value is
                ' replaced only when the terminal's label text is one of FW, RV, STA, STP, F/R or
                ' no; any other text writes back the existing value.
                Dim nValue As Double = Me.GetParam("C001").UserValue
                ' The labels are matched by exact, case-sensitive String.Equals, so "fw" would not
                ' match.
                If Me.trmSigView1.ValueText.Equals("FW") Then
                    nValue = CType(EnumC001.FW, Double)
                ElseIf Me.trmSigView1.ValueText.Equals("RV") Then
                    nValue = CType(EnumC001.RV, Double)
                ElseIf Me.trmSigView1.ValueText.Equals("STA") Then
                    nValue = CType(EnumC001.STA, Double)
                ElseIf Me.trmSigView1.ValueText.Equals("STP") Then
                    nValue = CType(EnumC001.STP, Double)
                ElseIf Me.trmSigView1.ValueText.Equals("F/R") Then
                    nValue = CType(EnumC001.FR, Double)
                ElseIf Me.trmSigView1.ValueText.Equals("no") Then
                    nValue = CType(EnumC001.no, Double)
                End If
                ' Each terminal uses its own enum (EnumC001 to EnumC007) to turn the label into
                ' the value written.
                Me.SetValue("C001", nValue)

                nValue = Me.GetParam("C002").UserValue
                If Me.trmSigView2.ValueText.Equals("FW") Then
                    nValue = CType(EnumC002.FW, Double)
                ElseIf Me.trmSigView2.ValueText.Equals("RV") Then
                    nValue = CType(EnumC002.RV, Double)
                ElseIf Me.trmSigView2.ValueText.Equals("STA") Then
                    nValue = CType(EnumC002.STA, Double)
                ElseIf Me.trmSigView2.ValueText.Equals("STP") Then
                    nValue = CType(EnumC002.STP, Double)
                ElseIf Me.trmSigView2.ValueText.Equals("F/R") Then
                    nValue = CType(EnumC002.FR, Double)
                ElseIf Me.trmSigView2.ValueText.Equals("no") Then
                    nValue = CType(EnumC002.no, Double)
                End If
                Me.SetValue("C002", nValue)

                nValue = Me.GetParam("C003").UserValue
                If Me.trmSigView3.ValueText.Equals("FW") Then
                    nValue = CType(EnumC003.FW, Double)
                ElseIf Me.trmSigView3.ValueText.Equals("RV") Then
                    nValue = CType(EnumC003.RV, Double)
                ElseIf Me.trmSigView3.ValueText.Equals("STA") Then
                    nValue = CType(EnumC003.STA, Double)
                ElseIf Me.trmSigView3.ValueText.Equals("STP") Then
                    nValue = CType(EnumC003.STP, Double)
                ElseIf Me.trmSigView3.ValueText.Equals("F/R") Then
                    nValue = CType(EnumC003.FR, Double)
                ElseIf Me.trmSigView3.ValueText.Equals("no") Then
                    nValue = CType(EnumC003.no, Double)
                End If
                Me.SetValue("C003", nValue)

                nValue = Me.GetParam("C004").UserValue
                If Me.trmSigView4.ValueText.Equals("FW") Then
                    nValue = CType(EnumC004.FW, Double)
                ElseIf Me.trmSigView4.ValueText.Equals("RV") Then
                    nValue = CType(EnumC004.RV, Double)
                ElseIf Me.trmSigView4.ValueText.Equals("STA") Then
                    nValue = CType(EnumC004.STA, Double)
                ElseIf Me.trmSigView4.ValueText.Equals("STP") Then
                    nValue = CType(EnumC004.STP, Double)
                ElseIf Me.trmSigView4.ValueText.Equals("F/R") Then
                    nValue = CType(EnumC004.FR, Double)
                ElseIf Me.trmSigView4.ValueText.Equals("no") Then
                    nValue = CType(EnumC004.no, Double)
                End If
                Me.SetValue("C004", nValue)

                nValue = Me.GetParam("C005").UserValue
                If Me.trmSigView5.ValueText.Equals("FW") Then
                    nValue = CType(EnumC005.FW, Double)
                ElseIf Me.trmSigView5.ValueText.Equals("RV") Then
                    nValue = CType(EnumC005.RV, Double)
                ElseIf Me.trmSigView5.ValueText.Equals("STA") Then
                    nValue = CType(EnumC005.STA, Double)
                ElseIf Me.trmSigView5.ValueText.Equals("STP") Then
                    nValue = CType(EnumC005.STP, Double)
                ElseIf Me.trmSigView5.ValueText.Equals("F/R") Then
                    nValue = CType(EnumC005.FR, Double)
                ElseIf Me.trmSigView5.ValueText.Equals("no") Then
                    nValue = CType(EnumC005.no, Double)
                End If
                Me.SetValue("C005", nValue)

                nValue = Me.GetParam("C006").UserValue
                If Me.trmSigView6.ValueText.Equals("FW") Then
                    nValue = CType(EnumC006.FW, Double)
                ElseIf Me.trmSigView6.ValueText.Equals("RV") Then
                    nValue = CType(EnumC006.RV, Double)
                ElseIf Me.trmSigView6.ValueText.Equals("STA") Then
                    nValue = CType(EnumC006.STA, Double)
                ElseIf Me.trmSigView6.ValueText.Equals("STP") Then
                    nValue = CType(EnumC006.STP, Double)
                ElseIf Me.trmSigView6.ValueText.Equals("F/R") Then
                    nValue = CType(EnumC006.FR, Double)
                ElseIf Me.trmSigView6.ValueText.Equals("no") Then
                    nValue = CType(EnumC006.no, Double)
                End If
                Me.SetValue("C006", nValue)

                nValue = Me.GetParam("C007").UserValue
                If Me.trmSigView7.ValueText.Equals("FW") Then
                    nValue = CType(EnumC007.FW, Double)
                ElseIf Me.trmSigView7.ValueText.Equals("RV") Then
                    nValue = CType(EnumC007.RV, Double)
                ElseIf Me.trmSigView7.ValueText.Equals("STA") Then
                    nValue = CType(EnumC007.STA, Double)
                ElseIf Me.trmSigView7.ValueText.Equals("STP") Then
                    nValue = CType(EnumC007.STP, Double)
                ElseIf Me.trmSigView7.ValueText.Equals("F/R") Then
                    nValue = CType(EnumC007.FR, Double)
                ElseIf Me.trmSigView7.ValueText.Equals("no") Then
                    nValue = CType(EnumC007.no, Double)
                End If
                Me.SetValue("C007", nValue)
            ElseIf Me.meEnumTabPage = EnumTabPage.Ope Then
                ' The three operation combos are written as Double values in the order A141, A142,
                ' A143.
                Dim nValue As Double = Me.pcmbOpeA141.SelectedValue
                Me.SetValue("A141", nValue)
                nValue = Me.pcmbOpeA142.SelectedValue
                Me.SetValue("A142", nValue)
                nValue = Me.pcmbOpeA143.SelectedValue
                Me.SetValue("A143", nValue)
            End If

            ' Success is reported unconditionally; validity is checked separately through
            ' CheckParam.
            Return True
        End Function

        ' パラメータ変更通知 override
        Public Overrides Sub ParamChanged(ByVal e As ParamChangedEventArgs)
            ' Notifications that arrive while a page is being filled are dropped; Load and
            ' SelectedIndexChanged call UpdateValidity themselves once filling ends.
            If Me.mbInitialized = False Then
                Exit Sub
            End If

            ' 周波数設定

            If Me.meEnumTabPage = EnumTabPage.Freq Then
                ' Passing False refreshes only the combo's parameter binding and leaves its name
                ' label alone.
                If e.Contains("A001") Then
                    Me.ShowA001(False)
                End If
                If e.Contains("A002") Then
                    Me.ShowA002(False)
                End If
            ElseIf Me.meEnumTabPage = EnumTabPage.Sig Then
            ElseIf Me.meEnumTabPage = EnumTabPage.Ope Then
                ' The signal branch above has no refresh; only the frequency and operation pages
                ' rebuild combos from changed parameters.
                If e.Contains("A141") Then
                    Me.ShowA141(False)
                End If

                If e.Contains("A142") Then
                    Me.ShowA142(False)
                End If

                If e.Contains("A143") Then
                    Me.ShowA143(False)
                End If
            End If

            ' Validity is re-evaluated after every handled notification, including on the signal
            ' page, which does no refresh.
            Me.UpdateValidity()
        End Sub

        Private Sub UpdateValidity()
            ' Pushes the freshly computed result through the IsValidated setter into the base
            ' class.
            Me.IsValidated = Me.CheckParam()
        End Sub

        ' パラメータチェック
        Private Function CheckParam(Optional ByVal bFocus As Boolean = False) As Boolean
            ' Checks the active page's controls in a fixed order and returns False at the first
            ' invalid one, focusing it only when bFocus is True; passing the checks returns True.
            If Me.meEnumTabPage = EnumTabPage.Freq Then

                ' A001 is checked before A002, so if both are invalid, A001 gets the focus.
                If Me.pcmbFreqA001.IsValidated = False Then
                    If bFocus = True Then
                        Me.pcmbFreqA001.Focus()
                    End If
                    Return False
                End If

                If Me.pcmbFreqA002.IsValidated = False Then
                    If bFocus = True Then
                        Me.pcmbFreqA002.Focus()
                    End If
                    Return False
                End If

            ElseIf Me.meEnumTabPage = EnumTabPage.Sig Then
                ' The signal checks are skipped when the frequency page's state does not involve
                ' terminals: Use is checked, or Other is checked with an A002 combo value other
                ' than Terminal. For example, Other with A002 set to Selected returns True at
                ' once.
                If Me.rdbFreqUse.Checked = True Then
                    Return True
                End If
                ' And is not short-circuiting, so the A002 value is read even when Other is not
                ' checked.
                If Me.rdbFreqOther.Checked And (Me.pcmbFreqA002.SelectedValue <> CType(EnumA002.Terminal, Integer)) Then
                    Return True
                End If

                ' The five terminal dropdowns are then checked in FW, RV, STA, STP, F/R order.
                If Me.tcmbSigFW.IsValidated = False Then
                    If bFocus = True Then
                        Me.tcmbSigFW.Focus()
                    End If
                    Return False
                End If
                If Me.tcmbSigRV.IsValidated = False Then
                    If bFocus = True Then
                        Me.tcmbSigRV.Focus()
                    End If
                    Return False
                End If
                If Me.tcmbSigSTA.IsValidated = False Then
                    If bFocus = True Then
                        Me.tcmbSigSTA.Focus()
                    End If
                    Return False
                End If
                If Me.tcmbSigSTP.IsValidated = False Then
                    If bFocus = True Then
                        Me.tcmbSigSTP.Focus()
                    End If
                    Return False
                End If
                If Me.tcmbSigFR.IsValidated = False Then
                    If bFocus = True Then
                        Me.tcmbSigFR.Focus()
                    End If
                    Return False
                End If

                ' Validate Error Terminal
                For Index As Integer = 1 To 7
                    ' Even after every dropdown passes, a terminal drawn in the error colour makes
                    ' the page invalid; all seven terminals are scanned.
                    Dim term As Terminal = GetTerminalControl(Index)
                    ' The comparison is by Color value against Manager.ErrorColor converted to
                    ' Color.
                    If term.BackColor = CType(Manager.ErrorColor, Color) Then
                        Return False
                    End If
                Next
            ElseIf Me.meEnumTabPage = EnumTabPage.Ope Then
                ' Operation page: A141, then A142, then A143, with the same focus-on-first-failure
                ' rule.
                If Me.pcmbOpeA141.IsValidated = False Then
                    If bFocus = True Then
                        Me.pcmbOpeA141.Focus()
                    End If
                    Return False
                End If

                If Me.pcmbOpeA142.IsValidated = False Then
                    If bFocus = True Then
                        Me.pcmbOpeA142.Focus()
                    End If
                    Return False
                End If

                If Me.pcmbOpeA143.IsValidated = False Then
                    If bFocus = True Then
                        Me.pcmbOpeA143.Focus()
                    End If
                    Return False
                End If
            End If

            ' Reached when the active page passes every check, and also for any meEnumTabPage
            ' value outside the three pages.
            Return True
        End Function

        ' 周波数項目初期化
        Private Sub InitFreq()
            ' Hiding the control while it is rebuilt keeps the radio and combo changes below from
            ' showing one by one.
            Me.Visible = False
            Me.ShowA001()
            Me.ShowA002()
            ' The stored values decide which radio button to check, reversing the mapping in
            ' UpdateParam. For example, A001 Parameter with A002 Terminal checks FW/RV, while any
            ' pair not matching the first two cases checks Other.
            Dim nA001 As Integer = CType(Me.GetParam("A001").UserValue, Integer)
            Dim nA002 As Integer = CType(Me.GetParam("A002").UserValue, Integer)
            ' And evaluates both comparisons here as well; the result is the same as AndAlso.
            If nA001 = CType(EnumA001.Parameter, Integer) _
            And nA002 = CType(EnumA002.Selected, Integer) Then
                Me.rdbFreqUse.Checked = True
            ElseIf nA001 = CType(EnumA001.Parameter, Integer) _
            And nA002 = CType(EnumA002.Terminal, Integer) Then
                Me.rdbFreqFWRV.Checked = True
            Else
                ' Checking a radio button raises its CheckedChanged handler, which sets the
                ' diagram colours, the A002 label and the enabled state of the combos.
                Me.rdbFreqOther.Checked = True
            End If

            ' Pulse画面が存在しない機種に対しては選択候補にて表示を消去する
            Dim param As INVInfoClass.ParamInfoTbl = Me.GetParam("A001")
            ' The pulse part of the diagram is shown only when A001's value list offers Pulse.
            Dim values As IList(Of Integer) = param.Values
            If values.Contains(CType(EnumA001.Pulse, Integer)) = False Then
                Me.lblexFreqViewPulse.Visible = False
                Me.lblFreqViewNumPulse.Visible = False
                Me.lineFreqPulse.Visible = False
                ' The pulse line is disposed as well as hidden.
                Me.lineFreqPulse.Dispose()

            End If

            Me.Visible = True
        End Sub

        ' 周波数指令Aパラメータコンボボックス設定処理
        Private Sub ShowA001(Optional ByVal bInitialize As Boolean = True)
            ' With the default bInitialize True, the name label is reloaded and the combo is bound
            ' with UserValue; ParamChanged passes False, which keeps the label and binds with
            ' EnumValueKind.None.
            Dim param As INVInfoClass.ParamInfoTbl = Me.GetParam("A001")
            Dim nValueKind As EnumValueKind = EnumValueKind.None
            If bInitialize = True Then
                Me.lblFreqA001Name.Text = param.GetNameLabel()
                nValueKind = EnumValueKind.UserValue
            End If
            ' The third SetParam argument is passed as Nothing.
            Me.pcmbFreqA001.SetParam(param, nValueKind, Nothing)
        End Sub

        ' 周波数設定Bパラメータコンボボックス設定処理
        Private Sub ShowA002(Optional ByVal bInitialize As Boolean = True)
            ' Same pattern as ShowA001, for A002 and its name label.
            Dim param As INVInfoClass.ParamInfoTbl = Me.GetParam("A002")
            Dim nValueKind As EnumValueKind = EnumValueKind.None
            If bInitialize = True Then
                Me.lblFreqA002Name.Text = param.GetNameLabel()
                nValueKind = EnumValueKind.UserValue
            End If
            Me.pcmbFreqA002.SetParam(param, nValueKind, Nothing)
        End Sub

        Private Sub ShowFreqViewColor(ByVal iEnableValue As Integer, ByVal iDisableValue As Integer)
            ' Works in two passes: the path for miBeforeValue is greyed first, then the path for
            ' iEnableValue is coloured. Because of this order, parts shared by two paths end up
            ' highlighted when the new path uses them. For example, going from Volume to
            ' Analog_Input greys lineFreqVolume1 and then colours it again.
            Select Case Me.miBeforeValue
                Case CType(EnumA001.Volume, Integer)
                    Me.lineFreqVolume1.LineColor = Me.mDisLineColor
                    Me.lineFreqVolume2.LineColor = Me.mDisLineColor
                    Me.lblexFreqViewVolume.BackColor = Me.mDislblBackColor
                    Me.lblexFreqViewVolume.BorderColor = Me.mDislblBorderColor
                    ' --- Ver1.5.1.0追加 Start : F001 VR指令（ボリューム）指令時の数値のアナログ指定
                Case CType(EnumA001.Analog_Input, Integer)
                    ' Analog_Input covers the voltage, current, control and volume-to-analog lines
                    ' plus the Volume label and lineFreqVolume1, so it overlaps the Volume path.
                    Me.lineFreqVolume1.LineColor = Me.mDisLineColor
                    Me.lineFreqVolumeToAna1.LineColor = Me.mDisLineColor
                    Me.lineFreqVolumeToAna2.LineColor = Me.mDisLineColor
                    Me.lineFreqVoltage.LineColor = Me.mDisLineColor
                    Me.lineFreqCurrent.LineColor = Me.mDisLineColor
                    Me.lineFreqControl.LineColor = Me.mDisLineColor
                    Me.lineFreqVolumeToAna1.LineColor = Me.mDisLineColor
                    Me.lineFreqVolumeToAna2.LineColor = Me.mDisLineColor
                    Me.lblexFreqViewVoltage.BackColor = Me.mDislblBackColor
                    Me.lblexFreqViewVoltage.BorderColor = Me.mDislblBorderColor
                    Me.lblexFreqViewCurrent.BackColor = Me.mDislblBackColor
                    Me.lblexFreqViewCurrent.BorderColor = Me.mDislblBorderColor
                    Me.lblexFreqViewVolume.BackColor = Me.mDislblBackColor
                    Me.lblexFreqViewVolume.BorderColor = Me.mDislblBorderColor
                    ' --- Ver1.5.1.0追加 End : F001 VR指令（ボリューム）指令時の数値のアナログ指定
                Case CType(EnumA001.Operator, Integer)
                    Me.lineFreqOperator.LineColor = Me.mDisLineColor
                    Me.lblexFreqViewOperator.BackColor = Me.mDislblBackColor
                    Me.lblexFreqViewOperator.BorderColor = Me.mDislblBorderColor
                Case CType(EnumA001.Modbus, Integer)
                    Me.lineFreqModbus.LineColor = Me.mDisLineColor
                    Me.lblexFreqViewModbus.BackColor = Me.mDislblBackColor
                    Me.lblexFreqViewModbus.BorderColor = Me.mDislblBorderColor
                Case CType(EnumA001.Option, Integer)
                    Me.lineFreqOption.LineColor = Me.mDisLineColor
                    Me.lblexFreqViewOption.BackColor = Me.mDislblBackColor
                    Me.lblexFreqViewOption.BorderColor = Me.mDislblBorderColor
                Case CType(EnumA001.Pulse, Integer)
                    Me.lineFreqPulse.LineColor = Me.mDisLineColor
                    Me.lblexFreqViewPulse.BackColor = Me.mDislblBackColor
                    Me.lblexFreqViewPulse.BorderColor = Me.mDislblBorderColor
                    ' --- Ver1.2.1.0 Append : 結線図追加対応
                Case CType(EnumA001.EX_SQ, Integer)
                    Me.lineFreqExSQ.LineColor = Me.mDisLineColor
                    Me.lblexFreqViewExSQ.BackColor = Me.mDislblBackColor
                    Me.lblexFreqViewExSQ.BorderColor = Me.mDislblBorderColor
                    ' --- Ver1.2.1.0 Append : ここまで
                Case CType(EnumA001.Calculated, Integer)
                    Me.lineFreqCalc.LineColor = Me.mDisLineColor
                    Me.lblexFreqViewCalc.BackColor = Me.mDislblBackColor
                    Me.lblexFreqViewCalc.BorderColor = Me.mDislblBorderColor
            End Select

            ' A value matching no case colours nothing, so after the first pass no source path
            ' stays highlighted.
            Select Case iEnableValue
                Case CType(EnumA001.Volume, Integer)
                    Me.lineFreqVolume1.LineColor = Me.mEnaLineColor
                    Me.lineFreqVolume2.LineColor = Me.mEnaLineColor
                    Me.lblexFreqViewVolume.BackColor = Me.mEnalblBackColor
                    Me.lblexFreqViewVolume.BorderColor = Me.mEnalblBorderColor
                    ' --- Ver1.5.1.0追加 Start : F001 VR指令（ボリューム）指令時の数値のアナログ指定
                Case CType(EnumA001.Analog_Input, Integer)
                    ' Same set of parts as the greying case for Analog_Input, coloured with the
                    ' enabled colours.
                    Me.lineFreqVolume1.LineColor = Me.mEnaLineColor
                    Me.lineFreqVolumeToAna1.LineColor = Me.mEnaLineColor
                    Me.lineFreqVolumeToAna2.LineColor = Me.mEnaLineColor
                    Me.lineFreqVoltage.LineColor = Me.mEnaLineColor
                    Me.lineFreqCurrent.LineColor = Me.mEnaLineColor
                    Me.lineFreqControl.LineColor = Me.mEnaLineColor
                    Me.lineFreqVolumeToAna1.LineColor = Me.mEnaLineColor
                    Me.lineFreqVolumeToAna2.LineColor = Me.mEnaLineColor
                    Me.lblexFreqViewVoltage.BackColor = Me.mEnalblBackColor
                    Me.lblexFreqViewVoltage.BorderColor = Me.mEnalblBorderColor
                    Me.lblexFreqViewCurrent.BackColor = Me.mEnalblBackColor
                    Me.lblexFreqViewCurrent.BorderColor = Me.mEnalblBorderColor
                    Me.lblexFreqViewVolume.BackColor = Me.mEnalblBackColor
                    Me.lblexFreqViewVolume.BorderColor = Me.mEnalblBorderColor
                    ' --- Ver1.5.1.0追加 End : F001 VR指令（ボリューム）指令時の数値のアナログ指定
                Case CType(EnumA001.Operator, Integer)
                    Me.lineFreqOperator.LineColor = Me.mEnaLineColor
                    Me.lblexFreqViewOperator.BackColor = Me.mEnalblBackColor
                    Me.lblexFreqViewOperator.BorderColor = Me.mEnalblBorderColor
                Case CType(EnumA001.Modbus, Integer)
                    Me.lineFreqModbus.LineColor = Me.mEnaLineColor
                    Me.lblexFreqViewModbus.BackColor = Me.mEnalblBackColor
                    Me.lblexFreqViewModbus.BorderColor = Me.mEnalblBorderColor
                Case CType(EnumA001.Option, Integer)
                    Me.lineFreqOption.LineColor = Me.mEnaLineColor
                    Me.lblexFreqViewOption.BackColor = Me.mEnalblBackColor
                    Me.lblexFreqViewOption.BorderColor = Me.mEnalblBorderColor
                Case CType(EnumA001.Pulse, Integer)
                    Me.lineFreqPulse.LineColor = Me.mEnaLineColor
                    Me.lblexFreqViewPulse.BackColor = Me.mEnalblBackColor
                    Me.lblexFreqViewPulse.BorderColor = Me.mEnalblBorderColor
                    ' --- Ver1.2.1.0 Append : 結線図追加対応
                Case CType(EnumA001.EX_SQ, Integer)
                    Me.lineFreqExSQ.LineColor = Me.mEnaLineColor
                    Me.lblexFreqViewExSQ.BackColor = Me.mEnalblBackColor
                    Me.lblexFreqViewExSQ.BorderColor = Me.mEnalblBorderColor
                    ' --- Ver1.2.1.0 Append : ここまで
                Case CType(EnumA001.Calculated, Integer)
                    Me.lineFreqCalc.LineColor = Me.mEnaLineColor
                    Me.lblexFreqViewCalc.BackColor = Me.mEnalblBackColor
                    Me.lblexFreqViewCalc.BorderColor = Me.mEnalblBorderColor
            End Select

            ' The output line is set from the A001 combo alone: highlighted whenever that combo
            ' has any selection, grey when its SelectedIndex is -1, whatever iEnableValue is.
            If Me.pcmbFreqA001.SelectedIndex <> -1 Then
                Me.lineFreqOut.LineColor = Me.mEnaLineColor
            Else
                Me.lineFreqOut.LineColor = Me.mDisLineColor
            End If

            ' Repaints the frequency circle so it is redrawn together with the new colours.
            Me.circleFrec.Invalidate()

        End Sub

        ' 信号設定項目初期化
        Private Sub InitSig()
            ' Hidden during the rebuild, as in InitFreq, and shown again at the end.
            Me.Visible = False

            ' Cleared first so that every Selected and CheckedChanged handler triggered while the
            ' dropdowns are set below exits early.
            mbSigInitialized = False

            Dim FwList As New List(Of Integer)(7)
            Dim RvList As New List(Of Integer)(7)
            Dim StaList As New List(Of Integer)(7)
            Dim StpList As New List(Of Integer)(7)
            Dim FrList As New List(Of Integer)(7)
            ' For each terminal 1 to 7, this loop stores its value in both dictionaries, adds its
            ' number to the list for its function, and sets the terminal label.
            For index As Integer = 1 To 7
                ' GetTerminalParam and GetTerminalControl use the same index, so terminal 3's
                ' parameter drives terminal 3's label.
                Dim param As INVInfoClass.ParamInfoTbl = Me.GetTerminalParam(index)
                ' Original Value
                mnSigOriginalList(index) = CType(param.UserValue, Integer)
                ' Copy for Editing
                mnSigEditingList(index) = CType(param.UserValue, Integer)
                ' Set the List
                Select Case param.UserValue
                    ' Every terminal's value is sorted into lists using EnumC001 members, whereas
                    ' UpdateParam converts back with each terminal's own enum.
                    Case CType(EnumC001.FW, Double)
                        FwList.Add(index)
                    Case CType(EnumC001.RV, Double)
                        RvList.Add(index)
                    Case CType(EnumC001.STA, Double)
                        StaList.Add(index)
                    Case CType(EnumC001.STP, Double)
                        StpList.Add(index)
                    Case CType(EnumC001.FR, Double)
                        FrList.Add(index)
                End Select

                ' Terminal Control
                Dim val As String = String.Empty
                ' A terminal set to no gets an empty label; any other value shows its mark string
                ' from GetStringMark.
                If param.UserValue <> CType(EnumC001.no, Double) Then
                    val = param.GetStringMark(CType(param.UserValue, Integer))
                End If
                ' UpdateParam later turns this label text back into the parameter value.
                GetTerminalControl(index).ValueText = val
            Next

            ' Zero区切りリスト
            Dim liZero As New List(Of Integer)(8)
            ' Builds the list 0 to 7, where 0 is the none entry and 1 to 7 are the terminal
            ' numbers; all five dropdowns share this one list instance.
            Dim iCnt As Integer = 0
            While iCnt <= 7
                liZero.Add(iCnt)
                iCnt = iCnt + 1
            End While
            ' FW Stateがなし以外は、なしを入れない。

            tcmbSigFW.NoList = liZero
            ' A function assigned to no terminal shows 0, one assigned to exactly one terminal
            ' shows that terminal's number, and one assigned to several shows no selection. For
            ' example, if terminals 2 and 5 both hold FW, FwList is {2, 5} and the FW dropdown is
            ' left blank.
            If FwList.Count = 0 Then
                tcmbSigFW.SelectedNo = 0
            ElseIf FwList.Count = 1 Then
                tcmbSigFW.SelectedNo = FwList(0)
            Else
                ' SelectedIndex -1 leaves the dropdown with no selection rather than choosing one
                ' of the terminals.
                tcmbSigFW.SelectedIndex = -1
            End If
            tcmbSigRV.NoList = liZero
            If RvList.Count = 0 Then
                tcmbSigRV.SelectedNo = 0
            ElseIf RvList.Count = 1 Then
                tcmbSigRV.SelectedNo = RvList(0)
            Else
                tcmbSigRV.SelectedIndex = -1
            End If
            tcmbSigSTA.NoList = liZero
            If StaList.Count = 0 Then
                tcmbSigSTA.SelectedNo = 0
            ElseIf StaList.Count = 1 Then
                tcmbSigSTA.SelectedNo = StaList(0)
            Else
                tcmbSigSTA.SelectedIndex = -1
            End If
            tcmbSigSTP.NoList = liZero
            If StpList.Count = 0 Then
                tcmbSigSTP.SelectedNo = 0
            ElseIf StpList.Count = 1 Then
                tcmbSigSTP.SelectedNo = StpList(0)
            Else
                tcmbSigSTP.SelectedIndex = -1
            End If
            tcmbSigFR.NoList = liZero
            If FrList.Count = 0 Then
                tcmbSigFR.SelectedNo = 0
            ElseIf FrList.Count = 1 Then
                tcmbSigFR.SelectedNo = FrList(0)
            Else
                tcmbSigFR.SelectedIndex = -1
            End If

            ' 端子結線図 表示更新
            Me.ShowSigView()

            ' These run while mbSigInitialized is still False, so any handlers they trigger do not
            ' clear or de-duplicate the loaded values.
            Me.SetSigEnabled()
            Me.SetSigInitSelect()

            ' 初期化完了
            mbSigInitialized = True
            ' The flag is set before the control is shown again, so the user's first change goes
            ' through the uniqueness and reset rules.
            Me.Visible = True
        End Sub

    End Class

End Namespace
