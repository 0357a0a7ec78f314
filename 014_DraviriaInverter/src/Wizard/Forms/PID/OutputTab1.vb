' Lets the user assign the two functions labelled FBV and OD to one of three output terminals
' (terminal 11, terminal 12 or the relay), and edit their companion parameters C052/C053 and C044.
' Load fills both combo boxes and calls ShowParam, which copies each terminal's code (C021, C022,
' C026) into an original and an editing dictionary and sets the checkboxes and combo selections
' from them. Every later checkbox, combo or up-down change rebuilds the editing dictionary in
' ShowView and refreshes validity. UpdateParam writes the edited codes, and the companion values
' of checked groups, back through SetValue.
#Region " "

Option Strict On
Option Explicit On

#End Region

Namespace Wizard.Forms.PID
Partial Public Class OutputTab1
    Inherits Draviria.Inverter.Wizard.Forms.BaseEditControl

    ''' <summary>
    ''' Both dictionaries are created before InitializeComponent, so they exist before Load runs
    ''' ShowParam.
    ''' </summary>
    Public Sub New(ByVal oDataAccess As DataAccess)
        MyBase.New(oDataAccess)

        '有効なValueを保持するDictionary
        Me.mnOriginalList = New Dictionary(Of EnumTerminalIndex, Integer)(2)

        '現在値(編集中な値も含めて)を保持するDictionary
        Me.mnEditingList = New Dictionary(Of EnumTerminalIndex, Integer)(2)

        Me.InitializeComponent()
    End Sub

#Region " Codeblock "

    ''' <summary>
    ''' Terminal codes exactly as read in ShowParam; ShowView falls back to these when neither combo
    ''' claims a terminal.
    ''' </summary>
    Private mnOriginalList As Dictionary(Of EnumTerminalIndex, Integer)
    ''' <summary>
    ''' Working terminal codes shown on screen and written by UpdateParam.
    ''' </summary>
    Private mnEditingList As Dictionary(Of EnumTerminalIndex, Integer)
    ''' <summary>
    ''' Re-entrancy guard: each combo handler may set the other combo, which raises that combo's
    ''' handler; this flag makes the nested call return at once.
    ''' </summary>
    Private mbSelectProcessed As Boolean = False

#End Region

#Region " Base Implement "

    ''' <summary>
    ''' Stays False until ShowParam has filled every control, so handlers and ShowView ignore events
    ''' raised during setup.
    ''' </summary>
    Private mbInitialized As Boolean = False

    ''' <summary>
    ''' The getter always recomputes from the current controls; only the setter goes to the base.
    ''' </summary>
    Public Overrides Property IsValidated() As Boolean
        Get
            Return Me.CheckParam()
        End Get
        Set(ByVal value As Boolean)
            MyBase.IsValidated = value
        End Set
    End Property

    Public Overrides Sub ShowParam()
        ' Terminals whose code is 31 (FBV) or 4 (OD), in loop order; only the first of each is
        ' used for the combo selection.
        Dim oFbvList As New List(Of EnumTerminalIndex)(3)
        Dim oOdList As New List(Of EnumTerminalIndex)(3)

        Dim nParam As INVInfoClass.ParamInfoTbl

        'パラメータを名前テーブルに展開
        For nTerminalIndex As EnumTerminalIndex = EnumTerminalIndex.Terminal11 To EnumTerminalIndex.Relay
            nParam = Me.GetTerminalParam(nTerminalIndex)
            Me.mnOriginalList(nTerminalIndex) = CInt(nParam.UserValue)
            Me.mnEditingList(nTerminalIndex) = CInt(nParam.UserValue)

            Select Case nParam.UserValue
                Case 31
                    oFbvList.Add(nTerminalIndex)
                Case 4
                    oOdList.Add(nTerminalIndex)
            End Select

            Me.ShowTerminalMark(nTerminalIndex, nParam.GetStringMark(CInt(nParam.UserValue)))
        Next

        '初期状態でFBV/ODがスケールにセットされていればそれを採用。複数入っていても無視。
        '復数入っている場合は次のタブで編集するので問題ない。
        Me.chkFBV.Checked = Me.mnEditingList.ContainsValue(31)
        Me.pnlFBV.Enabled = Me.chkFBV.Checked
        Me.chkOD.Checked = Me.mnEditingList.ContainsValue(4)
        Me.pnlOD.Enabled = Me.chkOD.Checked

        ' Example: if only C022 holds 31, oFbvList is {Terminal12} and cmbFBV gets index 2, the
        ' terminal 12 item. The index change raises the handler, which returns because
        ' mbInitialized is still False.
        If oFbvList.Count = 0 Then
            Me.cmbFBV.SelectedIndex = 0
        Else
            Me.cmbFBV.SelectedIndex = CInt(oFbvList(0))
        End If

        If oOdList.Count = 0 Then
            Me.cmbOD.SelectedIndex = 0
        Else
            Me.cmbOD.SelectedIndex = CInt(oOdList(0))
        End If

        ' True fills the name labels and passes UserValue, so each up-down starts from the stored
        ' value.
        Me.ShowC052(True)
        Me.ShowC053(True)
        Me.ShowC044(True)
        Me.UpdateValidity()

        Me.mbInitialized = True
        ' Runs after mbInitialized is set, because ShowView returns early before that; it turns
        ' the combo selections into editing codes.
        Me.ShowView()
    End Sub

    ''' <summary>
    ''' CheckParam(True) focuses the first invalid up-down and aborts before anything is written.
    ''' All three terminal codes are written whatever the checkboxes say.
    ''' </summary>
    Public Overrides Function UpdateParam() As Boolean
        If Me.CheckParam(True) = False Then
            Return False
        End If

        For nTerminalIndex As EnumTerminalIndex = EnumTerminalIndex.Terminal11 To EnumTerminalIndex.Relay
            Me.SetValue(Me.GetTerminalId(nTerminalIndex), Me.mnEditingList(nTerminalIndex))
        Next

        If Me.chkFBV.Checked Then
            Me.SetValue("C052", Convert.ToDouble(Me.nudC052.Value))
            Me.SetValue("C053", Convert.ToDouble(Me.nudC053.Value))
        End If

        If Me.chkOD.Checked Then
            Me.SetValue("C044", Convert.ToDouble(Me.nudC044.Value))
        End If

        Return True
    End Function

    ''' <summary>
    ''' Ignores changes until initialized; for each companion parameter that changed, it refreshes
    ''' its up-down in non-initialize mode, then validity.
    ''' </summary>
    Public Overrides Sub ParamChanged(ByVal e As ParamChangedEventArgs)
        If Me.mbInitialized = False Then
            Return
        End If

        If e.Contains("C052") Then
            Me.ShowC052(False)
        End If

        If e.Contains("C053") Then
            Me.ShowC053(False)
        End If

        If e.Contains("C044") Then
            Me.ShowC044(False)
        End If

        Me.UpdateValidity()
    End Sub

    ''' <summary>
    ''' With bInitialize False the name label is left as is and SetUpDownControl gets
    ''' EnumValueKind.None instead of UserValue; the unit/range label is rebuilt in both modes.
    ''' </summary>
    Private Sub ShowC052(Optional ByVal bInitialize As Boolean = True)
        Dim nParam As INVInfoClass.ParamInfoTbl = Me.GetParam("C052")
        Dim eSettingType As EnumValueKind = EnumValueKind.None

        If bInitialize Then
            Me.lblC052Name.Text = nParam.GetNameLabel()
            eSettingType = EnumValueKind.UserValue
        End If

        Manager.SetUpDownControl(Me.nudC052, nParam, eSettingType, True)
        Me.lblC052Unit.Text = nParam.GetUnitRangeString(1, Nothing, True)
    End Sub

    Private Sub ShowC053(Optional ByVal bInitialize As Boolean = True)
        Dim nParam As INVInfoClass.ParamInfoTbl = Me.GetParam("C053")
        Dim eSettingType As EnumValueKind = EnumValueKind.None

        If bInitialize Then
            Me.lblC053Name.Text = nParam.GetNameLabel()
            eSettingType = EnumValueKind.UserValue
        End If

        Manager.SetUpDownControl(Me.nudC053, nParam, eSettingType, True)
        Me.lblC053Unit.Text = nParam.GetUnitRangeString(1, Nothing, True)
    End Sub

    Private Sub ShowC044(Optional ByVal bInitialize As Boolean = True)
        Dim nParam As INVInfoClass.ParamInfoTbl = Me.GetParam("C044")
        Dim eSettingType As EnumValueKind = EnumValueKind.None

        If bInitialize Then
            Me.lblC044Name.Text = nParam.GetNameLabel()
            eSettingType = EnumValueKind.UserValue
        End If

        Manager.SetUpDownControl(Me.nudC044, nParam, eSettingType, True)
        Me.lblC044Unit.Text = nParam.GetUnitRangeString(1, Nothing, True)
    End Sub

    ''' <summary>
    ''' Only groups whose checkbox is checked are checked, in the order C052, C053, C044; the first
    ''' invalid one stops the check, and an unchecked group always passes.
    ''' </summary>
    Private Function CheckParam(Optional ByVal bFocus As Boolean = False) As Boolean
        If Me.chkFBV.Checked Then
            If Me.nudC052.IsValidated = False Then
                If bFocus Then
                    Me.nudC052.Focus()
                End If

                Return False
            End If

            If Me.nudC053.IsValidated = False Then
                If bFocus Then
                    Me.nudC053.Focus()
                End If

                Return False
            End If
        End If

        If Me.chkOD.Checked Then
            If Me.nudC044.IsValidated = False Then
                If bFocus Then
                    Me.nudC044.Focus()
                End If

                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Feeds the result into the IsValidated setter, which stores it in the base.
    ''' </summary>
    Private Sub UpdateValidity()
        Me.IsValidated = Me.CheckParam()
    End Sub

#End Region

#Region " User Define "

    ''' <summary>
    ''' Maps a terminal to its parameter ID; None, or any other value, gives an empty string.
    ''' </summary>
    Private Function GetTerminalId(ByVal nTerminalIndex As EnumTerminalIndex) As String
        Select Case nTerminalIndex
            Case EnumTerminalIndex.Terminal11
                Return "C021"
            Case EnumTerminalIndex.Terminal12
                Return "C022"
            Case EnumTerminalIndex.Relay
                Return "C026"
            Case Else
                Return String.Empty
        End Select
    End Function

    Private Function GetTerminalParam(ByVal nTerminalIndex As EnumTerminalIndex) As INVInfoClass.ParamInfoTbl
        Return Me.GetParam(Me.GetTerminalId(nTerminalIndex))
    End Function

    ''' <summary>
    ''' Takes the mark from the editing value, not UserValue, so the display shows unsaved edits.
    ''' </summary>
    Private Sub ShowTerminalMark(ByVal nTerminalIndex As EnumTerminalIndex)
        Me.ShowTerminalMark(nTerminalIndex, Me.GetTerminalParam(nTerminalIndex).GetStringMark(Me.mnEditingList(nTerminalIndex)))
    End Sub

    Private Sub ShowTerminalMark(ByVal nTerminalIndex As EnumTerminalIndex, ByVal sMark As String)
        Select Case nTerminalIndex
            Case EnumTerminalIndex.Terminal11
                Me.ctlTerminal11.ValueText = sMark
            Case EnumTerminalIndex.Terminal12
                Me.ctlTerminal12.ValueText = sMark
            Case EnumTerminalIndex.Relay
                Me.lblViewAL.Text = sMark
        End Select
    End Sub

    ''' <summary>
    ''' Each terminal takes the first branch that matches: chosen by the FBV combo gives 31, by the
    ''' OD combo gives 4, originally 31 or 4 with that combo unassigned gives 255, otherwise its
    ''' original code. Example: cmbFBV 0, cmbOD 2, originals T11=31, T12=7, Relay=4 give T11=255,
    ''' T12=4 and Relay=4, because the relay is not cleared while OD is assigned elsewhere.
    ''' </summary>
    Private Sub ShowView()
        If Me.mbInitialized = False Then
            Return
        End If

        For nTerminalIndex As EnumTerminalIndex = EnumTerminalIndex.Terminal11 To EnumTerminalIndex.Relay
            ' The Integer combo index is compared with the enum value directly; this works only
            ' while both use the numbering 0 to 3.
            If Me.cmbFBV.SelectedIndex = nTerminalIndex Then
                Me.mnEditingList(nTerminalIndex) = 31
            ElseIf Me.cmbOD.SelectedIndex = nTerminalIndex Then
                Me.mnEditingList(nTerminalIndex) = 4
            ElseIf Me.cmbFBV.SelectedIndex = 0 And Me.mnOriginalList(nTerminalIndex) = 31 Then
                Me.mnEditingList(nTerminalIndex) = 255
            ElseIf Me.cmbOD.SelectedIndex = 0 And Me.mnOriginalList(nTerminalIndex) = 4 Then
                Me.mnEditingList(nTerminalIndex) = 255
            Else
                Me.mnEditingList(nTerminalIndex) = Me.mnOriginalList(nTerminalIndex)
            End If

            Me.ShowTerminalMark(nTerminalIndex)
        Next
    End Sub

    '指定されたインデックス以外で、指定された値を持つ最初のインデックスを返す
    Private Function GetFirstIndex(ByVal eExclusionIndex As EnumTerminalIndex, ByVal nValue As Integer) As EnumTerminalIndex
        ' Scans the editing codes for another terminal holding nValue.
        For Each oEntry As KeyValuePair(Of EnumTerminalIndex, Integer) In Me.mnEditingList
            If oEntry.Key <> eExclusionIndex AndAlso oEntry.Value = nValue Then
                Return oEntry.Key
            End If
        Next

        ' None is 0, which as a combo index selects the unassigned item.
        Return EnumTerminalIndex.None
    End Function

#End Region

    ''' <summary>
    ''' Values 0 to 3 match the combo items: None is the unassigned entry, then terminal 11,
    ''' terminal 12, relay.
    ''' </summary>
    Private Enum EnumTerminalIndex
        None
        Terminal11
        Terminal12
        Relay
    End Enum

    Private Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Items are added in enum order, so a combo index can be cast to EnumTerminalIndex and
        ' back.
        Me.cmbFBV.Items.Clear()
        Me.cmbOD.Items.Clear()


        Dim str As String
        '未指定
        str = My.Resources.Strings.WizardNotAssigned
        Me.cmbFBV.Items.Add(str)
        Me.cmbOD.Items.Add(str)

        '端子
        str = String.Format(My.Resources.Strings.WizardTerminal, 11)
        Me.cmbFBV.Items.Add(str)
        Me.cmbOD.Items.Add(str)
        str = String.Format(My.Resources.Strings.WizardTerminal, 12)
        Me.cmbFBV.Items.Add(str)
        Me.cmbOD.Items.Add(str)

        'リレー出力
        str = My.Resources.Strings.WizardRelayOutputTerminal
        Me.cmbFBV.Items.Add(str)
        Me.cmbOD.Items.Add(str)


        ' The control stays hidden while ShowParam sets controls and is shown again once they are
        ' filled.
        Me.Visible = False

        Me.ShowParam()

        Me.Visible = True
    End Sub

    ''' <summary>
    ''' Unchecking resets the combo to 0; once initialized, that raises cmbFBV_SelectedIndexChanged,
    ''' whose ShowView turns originally-31 terminals into 255.
    ''' </summary>
    Private Sub chkFBV_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFBV.CheckedChanged
        Me.pnlFBV.Enabled = Me.chkFBV.Checked
        If Not Me.chkFBV.Checked Then
            Me.cmbFBV.SelectedIndex = 0
        End If

        Me.UpdateValidity()
    End Sub

    Private Sub chkOD_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkOD.CheckedChanged
        Me.pnlOD.Enabled = Me.chkOD.Checked
        If Not Me.chkOD.Checked Then
            Me.cmbOD.SelectedIndex = 0
        End If

        Me.UpdateValidity()
    End Sub

    ''' <summary>
    ''' If FBV takes the terminal OD had, OD moves to another terminal whose editing code is 4, or
    ''' to unassigned if there is none. Example: cmbOD is 1 and the user picks 1 for FBV;
    ''' GetFirstIndex(Terminal11, 4) finds no other 4, so cmbOD becomes 0, and its handler returns
    ''' because mbSelectProcessed is set.
    ''' </summary>
    Private Sub cmbFBV_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFBV.SelectedIndexChanged
        If Me.mbInitialized = False Then
            Return
        End If

        If Me.mbSelectProcessed Then
            Return
        End If

        Me.mbSelectProcessed = True

        If Me.cmbFBV.SelectedIndex <> 0 And Me.cmbFBV.SelectedIndex = Me.cmbOD.SelectedIndex Then
            Me.cmbOD.SelectedIndex = CInt(Me.GetFirstIndex(CType(Me.cmbFBV.SelectedIndex, EnumTerminalIndex), 4))
        End If

        Me.ShowView()
        Me.UpdateValidity()

        Me.mbSelectProcessed = False
    End Sub

    ''' <summary>
    ''' Mirror of the FBV handler: on a clash, FBV moves to another terminal holding 31, or to
    ''' unassigned.
    ''' </summary>
    Private Sub cmbOD_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbOD.SelectedIndexChanged
        If Me.mbInitialized = False Then
            Return
        End If

        If Me.mbSelectProcessed Then
            Return
        End If

        Me.mbSelectProcessed = True

        '設定されていないを選択したときに同値となるわけがない
        If Me.cmbOD.SelectedIndex <> 0 And Me.cmbOD.SelectedIndex = Me.cmbFBV.SelectedIndex Then
            Me.cmbFBV.SelectedIndex = CInt(Me.GetFirstIndex(CType(Me.cmbOD.SelectedIndex, EnumTerminalIndex), 31))
        End If


        Me.ShowView()
        Me.UpdateValidity()

        Me.mbSelectProcessed = False
    End Sub

    ''' <summary>
    ''' The Static flag keeps ValueChanged, raised again during SetValue or the refresh, from
    ''' recursing; Finally clears it even if SetValue throws. Unlike terminal codes, the companion
    ''' value is stored at once, not only in UpdateParam.
    ''' </summary>
    Private Sub nudC052_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudC052.ValueChanged
        Static bProcessing As Boolean = False

        If bProcessing Then
            Return
        End If

        If Me.mbInitialized = False Then
            Return
        End If

        Try
            bProcessing = True

            Me.SetValue("C052", Convert.ToDouble(Me.nudC052.Value))
            Me.ShowView()
            Me.UpdateValidity()
        Finally
            bProcessing = False
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the C052 handler, for C053.
    ''' </summary>
    Private Sub nudC053_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudC053.ValueChanged
        Static bProcessing As Boolean = False

        If bProcessing Then
            Return
        End If

        If Me.mbInitialized = False Then
            Return
        End If

        Try
            bProcessing = True

            Me.SetValue("C053", Convert.ToDouble(Me.nudC053.Value))
            Me.ShowView()
            Me.UpdateValidity()
        Finally
            bProcessing = False
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the C052 handler, for C044.
    ''' </summary>
    Private Sub nudC044_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudC044.ValueChanged
        Static bProcessing As Boolean = False

        If bProcessing Then
            Return
        End If

        If Me.mbInitialized = False Then
            Return
        End If

        Try
            bProcessing = True

            Me.SetValue("C044", Convert.ToDouble(Me.nudC044.Value))
            Me.ShowView()
            Me.UpdateValidity()
        Finally
            bProcessing = False
        End Try
    End Sub
End Class
End Namespace
