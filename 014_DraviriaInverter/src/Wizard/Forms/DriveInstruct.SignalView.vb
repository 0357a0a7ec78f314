' Lets the user assign the five run commands FW, RV, STA, STP and F/R to the seven input
' terminals, and loads the operation tab's parameters A141 to A143. ShowSigView rebuilds
' mnSigEditingList from the command combo boxes, falling back to mnSigOriginalList.
' ShowTerminalMark then turns each terminal's value into a mark through that terminal's parameter
' table, C001 to C007. SetSigInitSelect picks the FW/RV or three-wire radio button from the
' commands present and calls SetSigCtrlEnabled. SetSigCtrlEnabled enables only the matching group
' of combo boxes.
Namespace Wizard.Forms
Partial Public Class DriveInstruct
    Inherits BaseEditControl

#Region "SigEvent"
    ''' <summary>
    ''' Runs for terminals 1 to 7. A combo whose SelectedNo equals the terminal claims it, checked
    ''' in the order FW, RV, STA, STP, FR, so when two combos pick the same terminal the earlier one
    ''' wins. Example: with tcmbSigRV.SelectedNo = 3, terminal 3 becomes RV (1).
    ''' </summary>
    Private Sub ShowSigView()
        Dim bValue As Boolean
        For i = 1 To 7

            ' Every terminal starts valid. Only the branches for a command whose combo has no
            ' selection (-1) clear this flag, and they leave the list entry unchanged.
            bValue = True

            ' Verify the command list and create new set.
            If tcmbSigFW.SelectedNo = i Then
                mnSigEditingList(i) = SigConst.FW
            ElseIf tcmbSigRV.SelectedNo = i Then
                mnSigEditingList(i) = SigConst.RV
            ElseIf tcmbSigSTA.SelectedNo = i Then
                mnSigEditingList(i) = SigConst.STA
            ElseIf tcmbSigSTP.SelectedNo = i Then
                mnSigEditingList(i) = SigConst.STP
            ElseIf tcmbSigFR.SelectedNo = i Then
                mnSigEditingList(i) = SigConst.FR
            ElseIf tcmbSigFW.SelectedNo = -1 And mnSigEditingList(i) = SigConst.FW Then
                bValue = False
            ElseIf tcmbSigRV.SelectedNo = -1 And mnSigEditingList(i) = SigConst.RV Then
                bValue = False
            ElseIf tcmbSigSTA.SelectedNo = -1 And mnSigEditingList(i) = SigConst.STA Then
                bValue = False
            ElseIf tcmbSigSTP.SelectedNo = -1 And mnSigEditingList(i) = SigConst.STP Then
                bValue = False
            ElseIf tcmbSigFR.SelectedNo = -1 And mnSigEditingList(i) = SigConst.FR Then
                bValue = False
            Else
                ' No combo points at this terminal. A command it held originally is cleared to
                ' NotSet (255), while any other original function is restored. Example: terminal 5
                ' was STA and the STA combo now selects 2, so terminal 5 becomes NotSet.
                Select Case mnSigOriginalList(i)
                Case SigConst.FW, SigConst.RV, SigConst.STA, SigConst.STP, SigConst.FR
                    mnSigEditingList(i) = SigConst.NotSet
                Case Else
                    mnSigEditingList(i) = mnSigOriginalList(i)
                End Select
            End If

            ' Redraws the mark and paints the error colour when bValue is False.
            ShowTerminalMark(i, bValue)

        Next i
    End Sub

    ''' <summary>
    ''' Show the terminal mark from the editing list.
    ''' </summary>
    ''' <param name="nTerminalNo">The terminal number (1-7)</param>
    ''' <param name="bValid">the value whether the verification result is ok.</param>
    Private Sub ShowTerminalMark(ByVal nTerminalNo As Integer, ByVal bValid As Boolean)

        ' Delegates to the three-argument overload with the terminal's current value from the
        ' editing list.
        ShowTerminalMark(nTerminalNo, mnSigEditingList(nTerminalNo), bValid)

    End Sub

    ''' <summary>
    ''' Show the terminal mark from the specified value
    ''' </summary>
    ''' <param name="nTerminalNo">The terminal number (1-7)</param>
    ''' <param name="nValue">the value that will be shown</param>
    ''' <param name="bValid">the value whether the verification result is ok.</param>
    Private Sub ShowTerminalMark(ByVal nTerminalNo As Integer, ByVal nValue As Integer, ByVal bValid As Boolean)

        Dim strMark As String = String.Empty

        'Change the value to string that will be shown.
        Dim paramTbl As INVInfoClass.ParamInfoTbl = GetTerminalParam(nTerminalNo)
        ' The mark text comes from the terminal's own parameter table. For example, terminal 3
        ' uses parameter "C003".
        strMark = paramTbl.GetStringMark(nValue)

        'Show the mark of terminal control.
        Dim trmTerminal As Controls.Terminal = GetTerminalControl(nTerminalNo)
        trmTerminal.ValueText = strMark

        'Show the validation result
        If bValid Then
            ' Assigning Nothing gives the control the default colour, which clears any earlier
            ' error highlight.
            trmTerminal.BackColor = Nothing
        Else
            ' Falls back to the default colour when Manager.ErrorColor holds no value.
            trmTerminal.BackColor = If(Manager.ErrorColor, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' The signal panel is disabled when rdbFreqUse is checked, or when rdbFreqOther is checked and
    ''' A002 is not 1. It stays enabled in every other case, including when neither radio button is
    ''' checked.
    ''' </summary>
    Private Sub SetSigEnabled()

        Dim bResult As Boolean = True

        If Me.rdbFreqUse.Checked Then
            bResult = False
        ElseIf Me.rdbFreqOther.Checked And Me.pcmbFreqA002.SelectedValue <> 1 Then
            bResult = False
        End If

        Me.pnlEditSig.Enabled = bResult

    End Sub

    Private Sub SetSigInitSelect()

        ' Each flag records whether any of the seven terminals currently holds that command code.
        Dim bFWValue As Boolean = mnSigEditingList.ContainsValue(SigConst.FW)
        Dim bRVValue As Boolean = mnSigEditingList.ContainsValue(SigConst.RV)
        Dim bSTAValue As Boolean = mnSigEditingList.ContainsValue(SigConst.STA)
        Dim bSTPValue As Boolean = mnSigEditingList.ContainsValue(SigConst.STP)
        Dim bFRValue As Boolean = mnSigEditingList.ContainsValue(SigConst.FR)

        ' Detaching the handlers keeps the programmatic Checked changes below from running the
        ' radio buttons' change handlers. They are reattached once the state is set.
        RemoveHandler rdbSigFwRv.CheckedChanged, AddressOf rdbSigFwRv_CheckedChanged
        RemoveHandler rdbSigThree.CheckedChanged, AddressOf rdbSigThree_CheckedChanged

        Dim bFinish As Boolean = False

        ' Initialize the radio button check status.

        ' When all command value no found
        If Not bFWValue And Not bRVValue And Not bSTAValue And Not bSTPValue And Not bFRValue Then
            rdbSigFwRv.Checked = False
            rdbSigThree.Checked = False
            bFinish = True
        End If

        ' When various group command value found
        If Not bFinish AndAlso ((bFWValue Or bRVValue) And (bSTAValue Or bSTPValue Or bFRValue)) Then
            rdbSigFwRv.Checked = False
            rdbSigThree.Checked = False
            bFinish = True
        End If

        ' When FW/RV command value found
        If Not bFinish AndAlso (bFWValue Or bRVValue) Then
            rdbSigFwRv.Checked = True
            bFinish = True
        End If

        ' When STA/STP/FR command value found
        If Not bFinish AndAlso (bSTAValue Or bSTPValue Or bFRValue) Then
            rdbSigThree.Checked = True
            bFinish = True
        End If

        AddHandler rdbSigFwRv.CheckedChanged, AddressOf rdbSigFwRv_CheckedChanged
        AddHandler rdbSigThree.CheckedChanged, AddressOf rdbSigThree_CheckedChanged

        ' Must run after the radio buttons are set, since it reads their Checked state to decide
        ' which group to enable.
        SetSigCtrlEnabled()

        Dim trmTerminal As Controls.Terminal

        ' In the mixed case every terminal showing a command mark is coloured as an error. This
        ' relies on ValueText already holding the marks written by ShowTerminalMark. The literals
        ' match the SigConst string constants.
        If (bFWValue Or bRVValue) And (bSTAValue Or bSTPValue Or bFRValue) Then

            For i = 1 To 7
                trmTerminal = GetTerminalControl(i)

                If trmTerminal.ValueText.Equals("FW") Or _
                trmTerminal.ValueText.Equals("RV") Or _
                trmTerminal.ValueText.Equals("STA") Or _
                trmTerminal.ValueText.Equals("STP") Or _
                trmTerminal.ValueText.Equals("F/R") Then
                    trmTerminal.BackColor = If(Manager.ErrorColor, Nothing)
                End If
            Next i
        End If

    End Sub

    Private Function GetTerminalParam(ByVal nTerminalNo As Integer) As INVInfoClass.ParamInfoTbl

        Return GetParam(GetTerminalId(nTerminalNo))

    End Function

    ''' <summary>
    ''' Builds "C001" to "C007" by appending the terminal number to "C00".
    ''' </summary>
    Private Function GetTerminalId(ByVal nTerminalNo As Integer) As String

        Return "C00" & nTerminalNo.ToString()

    End Function

    ''' <summary>
    ''' Maps terminal numbers 1 to 7 to their view controls and returns Nothing for any other
    ''' number.
    ''' </summary>
    Private Function GetTerminalControl(ByVal nTerminalNo As Integer) As Controls.Terminal

        Select Case nTerminalNo
            Case 1
                Return trmSigView1
            Case 2
                Return trmSigView2
            Case 3
                Return trmSigView3
            Case 4
                Return trmSigView4
            Case 5
                Return trmSigView5
            Case 6
                Return trmSigView6
            Case 7
                Return trmSigView7
        End Select

        Return Nothing

    End Function

    ''' <summary>
    ''' When both buttons are unchecked, both groups are disabled. Otherwise exactly one group is
    ''' enabled, and if both report checked, the FW/RV branch wins.
    ''' </summary>
    Private Sub SetSigCtrlEnabled()

        Dim bFWRV As Boolean = rdbSigFwRv.Checked
        Dim bThree As Boolean = rdbSigThree.Checked

        If Not bFWRV And Not bThree Then
            SetSigFwRvEnabled(False)
            SetSigThreeEnabled(False)
        ElseIf bFWRV Then
            SetSigFwRvEnabled(True)
            SetSigThreeEnabled(False)
        ElseIf bThree Then
            SetSigFwRvEnabled(False)
            SetSigThreeEnabled(True)
        End If

    End Sub

    Private Sub SetSigFwRvEnabled(ByVal bEnabled As Boolean)

        lblSigFwOn.Enabled = bEnabled
        lblSigRvOn.Enabled = bEnabled
        lblSigFwRvOn.Enabled = bEnabled
        lblSigFWName.Enabled = bEnabled
        tcmbSigFW.Enabled = bEnabled
        lblSigRVName.Enabled = bEnabled
        tcmbSigRV.Enabled = bEnabled

    End Sub

    Private Sub SetSigThreeEnabled(ByVal bEnabled As Boolean)

        lblSigStaOn1.Enabled = bEnabled
        lblSigStaOn2.Enabled = bEnabled
        lblSigStpOn.Enabled = bEnabled
        lblSigSTAName.Enabled = bEnabled
        tcmbSigSTA.Enabled = bEnabled
        lblSigSTPName.Enabled = bEnabled
        tcmbSigSTP.Enabled = bEnabled
        lblSigFRName.Enabled = bEnabled
        tcmbSigFR.Enabled = bEnabled

    End Sub
#End Region

#Region "OpeEvent"
    ''' <summary>
    ''' Initialize the operation tab page
    ''' </summary>
    Private Sub InitOpe()

        ' The control stays hidden while the three operation combos are filled and is shown again
        ' afterwards.
        Visible = False

        ' Initialize items 
        Call ShowA141()

        Call ShowA142()

        Call ShowA143()

        Visible = True

    End Sub

    ''' <summary>
    ''' Show A141
    ''' </summary>
    Private Sub ShowA141(Optional ByVal bInitialize As Boolean = True)

        ' With bInitialize True, the name label is also set and the combo is loaded with
        ' EnumValueKind.UserValue. With False, the label is left as is and None is passed.
        Dim paramInfo As INVInfoClass.ParamInfoTbl = GetParam("A141")
        Dim eEl As EnumValueKind = EnumValueKind.None

        If bInitialize Then
            Me.lblOpeA141Name.Text = paramInfo.GetNameLabel()
            eEl = EnumValueKind.UserValue
        End If

        Me.pcmbOpeA141.SetParam(paramInfo, eEl, Nothing)

    End Sub

    ''' <summary>
    ''' Show A142
    ''' </summary>
    Private Sub ShowA142(Optional ByVal bInitialize As Boolean = True)

        ' Same pattern as ShowA141, applied to parameter A142 and its label and combo.
        Dim paramInfo As INVInfoClass.ParamInfoTbl = GetParam("A142")
        Dim eEl As EnumValueKind = EnumValueKind.None

        If bInitialize Then
            Me.lblOpeA142Name.Text = paramInfo.GetNameLabel()
            eEl = EnumValueKind.UserValue
        End If

        Me.pcmbOpeA142.SetParam(paramInfo, eEl, Nothing)

    End Sub

    ''' <summary>
    ''' Show A143
    ''' </summary>
    Private Sub ShowA143(Optional ByVal bInitialize As Boolean = True)

        ' Same pattern as ShowA141, applied to parameter A143 and its label and combo.
        Dim paramInfo As INVInfoClass.ParamInfoTbl = GetParam("A143")
        Dim eEl As EnumValueKind = EnumValueKind.None

        If bInitialize Then
            Me.lblOpeA143Name.Text = paramInfo.GetNameLabel()
            eEl = EnumValueKind.UserValue
        End If

        Me.pcmbOpeA143.SetParam(paramInfo, eEl, Nothing)

    End Sub

#End Region


#Region "Const"

    ''' <summary>
    ''' These are the command codes stored in mnSigEditingList and mnSigOriginalList. NotSet (255)
    ''' marks a terminal that has no run command assigned.
    ''' </summary>
    Private Class SigConst
        Friend Const FW As Short = 0
        Friend Const RV As Short = 1
        Friend Const STA As Short = 20
        Friend Const STP As Short = 21
        Friend Const FR As Short = 22
        Friend Const NotSet As Short = 255

        ''' <summary>
        ''' The display marks for the command codes. SetSigInitSelect compares terminal ValueText
        ''' against these same strings as literals.
        ''' </summary>
        Friend Const FWStr As String = "FW"
        Friend Const RVStr As String = "RV"
        Friend Const STAStr As String = "STA"
        Friend Const STPStr As String = "STP"
        Friend Const FRStr As String = "F/R"
        Friend Const NotSetStr As String = "no"

    End Class

    ''' <summary>
    ''' Terminal numbers 1 to 7 plus NoTerm (0). RangeMin and RangeMax span 0 to 7, so "no terminal"
    ''' falls inside the range.
    ''' </summary>
    Private Class TermConst
        Friend Const NoTerm As Integer = 0
        Friend Const Num1 As Integer = 1
        Friend Const Num2 As Integer = 2
        Friend Const Num3 As Integer = 3
        Friend Const Num4 As Integer = 4
        Friend Const Num5 As Integer = 5
        Friend Const Num6 As Integer = 6
        Friend Const Num7 As Integer = 7
        Friend Const RangeMin As Integer = 0
        Friend Const RangeMax As Integer = 7
    End Class

    ''' <summary>
    ''' Indices of the frequency, signal and operation tab pages, as 0, 1 and 2.
    ''' </summary>
    Private Enum EnumTabPage As Short
        Freq = 0
        Sig = 1
        Ope = 2
    End Enum

#End Region

End Class
End Namespace
