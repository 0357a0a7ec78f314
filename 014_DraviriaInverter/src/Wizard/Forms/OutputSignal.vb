' Wizard page with three tabs (intelligent, analog and pulse output) that binds parameter tables
' from GetParam to drop-downs and numeric up-downs, and writes user edits back through SetValue.
' Load, or a tab switch, sets meEnumTabPage and runs the matching Init routine. That routine calls
' the ShowCxxx methods with bInitialize True to fill labels and load user values. mbInitialized
' stays False while this runs, so the gated change handlers and ShowAnaGraph do nothing until
' filling ends. Numeric edits are written at once, and drop-down values are written by UpdateParam
' when a tab is left. ParamChanged re-binds the active tab, and UpdateValidity pushes CheckParam's
' result into IsValidated.
Imports Draviria.Inverter.Wizard.Forms.INVInfoClass

Namespace Wizard.Forms
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class OutputSignal
    Inherits BaseEditControl

    ''' <summary>
    ''' GetTerminalId turns these numbers into parameter ids, so each constant names a terminal and
    ''' its parameter at once: 21 gives "C021".
    ''' </summary>
    Private Class TermConst
        Friend Const NoTerm As Integer = 0
        Friend Const Num21 As Integer = 21
        Friend Const Num22 As Integer = 22
        Friend Const Num26 As Integer = 26
    End Class

    ''' <summary>
    ''' Values match the tab indexes 0 to 2 handled in tabOutputSignal_SelectedIndexChanged.
    ''' </summary>
    Private Enum EnumTabPage As Short
        Intelligent = 0
        Analog = 1
        Pulse = 2
    End Enum

    ''' <summary>
    ''' Active tab. It decides which controls UpdateParam, CheckParam and ParamChanged touch. It
    ''' changes only in the constructor and in SelectedIndexChanged.
    ''' </summary>
    Private meEnumTabPage As EnumTabPage

    'Dialog initialize status
    Private mbInitialized As Boolean = False

    ''' <summary>
    ''' The DataAccess goes to the base class. The handlers here reach it as moDataAccess.
    ''' </summary>
    Public Sub New(ByVal oDataAccess As DataAccess)
        MyBase.New(oDataAccess)

        InitializeComponent()

        ' Starts on the intelligent tab, so the first Load fills that tab.
        meEnumTabPage = EnumTabPage.Intelligent
    End Sub

    ''' <summary>
    ''' Reading recomputes validity from the active tab's controls each time, so the getter never
    ''' returns a stored value. The setter only forwards to the base property, which is how
    ''' UpdateValidity publishes the result.
    ''' </summary>
    Public Overrides Property IsValidated() As Boolean
        Get
            ' Called without focus, so reading the property never moves the caret.
            Return CheckParam()
        End Get

        Set(ByVal value As Boolean)

            MyBase.IsValidated = value
        End Set
    End Property

    ''' <summary>
    ''' Form load event
    ''' </summary>
    Private Sub OutputSignal_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Registers this page as the current edit control before any control is filled.
        moDataAccess.EditControl = Me

        ' Layout is suspended while the tab's controls are bound. ResumeLayout(False) then resumes
        ' without forcing an immediate layout pass.
        Me.SuspendLayout()

        If (meEnumTabPage = EnumTabPage.Intelligent) Then
            InitIntelligent()
        ElseIf (meEnumTabPage = EnumTabPage.Analog) Then
            InitAnalog()
        ElseIf meEnumTabPage = EnumTabPage.Pulse Then
            InitPulse()
        End If

        Me.ResumeLayout(False)

        ' Set only after Init finishes. Gated handlers fired by SetParam or SetUpDownControl
        ' during filling therefore returned early, and ShowAnaGraph can now draw.
        mbInitialized = True

        ' Only the analog tab has a graph. The pulse tab needs nothing extra after filling.
        If meEnumTabPage <> EnumTabPage.Intelligent Then

            If meEnumTabPage = EnumTabPage.Analog Then
                ' Show graph
                ShowAnaGraph()
            ElseIf meEnumTabPage = EnumTabPage.Pulse Then
            Else

            End If
        End If

        ' Publishes the freshly bound tab's validity to the base class.
        UpdateValidity()
    End Sub

#Region "Tabpage site"

    ''' <summary>
    ''' TabPage change validate handler
    ''' </summary>
    Private Sub tabOutputSignal_Selecting(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles tabOutputSignal.Selecting

        ' meEnumTabPage still names the tab being left here, so this check and UpdateParam act on
        ' that tab. Any invalid control keeps the user on it.
        Dim bValid As Boolean = CheckParam()
        If Not bValid Then
            e.Cancel = True
            Exit Sub
        End If

        ' Values are written back only after they pass validation. If the write reports failure,
        ' the tab change is cancelled as well.
        Dim bRet As Boolean = UpdateParam()
        If Not bRet Then
            e.Cancel = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Also runs while meEnumTabPage still names the old tab, so the commit happens only when that
    ''' tab's controls are valid.
    ''' </summary>
    Private Sub tabOutputSignal_Deselected(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles tabOutputSignal.Deselected
        If Not CheckParam() Then Exit Sub
        moDataAccess.Commit(True)
    End Sub

    ''' <summary>
    ''' Update TabPage
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub tabOutputSignal_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabOutputSignal.SelectedIndexChanged
        ' Cleared so value-change handlers fired while the new tab is filled return early instead
        ' of writing values or redrawing.
        mbInitialized = False

        ' Any other index leaves meEnumTabPage and the controls unchanged.
        Select Case tabOutputSignal.SelectedIndex
            Case 0 ' Intelligent 
                meEnumTabPage = EnumTabPage.Intelligent
                InitIntelligent()
            Case 1 ' Analog
                meEnumTabPage = EnumTabPage.Analog
                InitAnalog()
            Case 2 ' Pulse
                meEnumTabPage = EnumTabPage.Pulse
                InitPulse()
        End Select

        mbInitialized = True

        ' The graph is drawn after the flag is set again, because ShowAnaGraph exits while it is
        ' False.
        If meEnumTabPage = EnumTabPage.Analog Then
            ShowAnaGraph()
        End If

        UpdateValidity()
    End Sub

#End Region

#Region "TabPage is Intelligent output signal"

    ''' <summary>
    ''' pcmbC021 SelectedIndex changed
    ''' </summary>
    ''' <param name="sender">Sender</param>
    ''' <param name="e">Event parameter</param>
    ''' <remarks></remarks>
    Private Sub pcmbInteC021_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pcmbInteC021.SelectedIndexChanged
        ' Not gated by mbInitialized, so it also runs while SetParam fills the control, keeping
        ' the terminal mark and description in step with the loaded value.
        Dim n As Double = 0
        Dim strDescription As String = ""
        ' SelectedValue is read into a Double and converted with CType to Integer, which rounds,
        ' before the mark lookups.
        n = pcmbInteC021.SelectedValue
        'Show terminal mark
        ShowTerminalMark(TermConst.Num21, CType(n, Integer), pcmbInteC021.IsValidated)
        ' Show description
        strDescription = GetParam("C021").GetStringMark(CType(n, Integer))
        ' The mark string, not the numeric value, keys the description resource lookup in
        ' GetInteOutSigText.
        ShowInteliText(strDescription)

    End Sub

    ''' <summary>
    ''' pcmbC022 SelectedIndex changed
    ''' </summary>
    ''' <param name="sender">Sender</param>
    ''' <param name="e">Event parameter</param>
    ''' <remarks></remarks>
    Private Sub pcmbInteC022_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pcmbInteC022.SelectedIndexChanged
        Dim n As Double = 0
        Dim strDescription As String = ""
        n = pcmbInteC022.SelectedValue
        'Show terminal mark
        ShowTerminalMark(TermConst.Num22, CType(n, Integer), pcmbInteC022.IsValidated)
        'Show description
        strDescription = GetParam("C022").GetStringMark(CType(n, Integer))
        ShowInteliText(strDescription)
    End Sub

    ''' <summary>
    ''' pcmbC026 SelectedIndex changed
    ''' </summary>
    ''' <param name="sender">Sender</param>
    ''' <param name="e">Event parameter</param>
    ''' <remarks></remarks>
    Private Sub pcmbInteC026_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pcmbInteC026.SelectedIndexChanged
        Dim n As Double = 0
        Dim strDescription As String = ""
        n = pcmbInteC026.SelectedValue
        'Show terminal mark
        ShowC026Mark(CType(n, Integer), pcmbInteC026.IsValidated)

        'Show description
        strDescription = GetParam("C026").GetStringMark(CType(n, Integer))
        ShowInteliText(strDescription)
    End Sub

    ''' <summary>
    ''' pcmbInte Enter event
    '''          Update and focus show description
    ''' </summary>
    ''' <param name="sender">Sender</param>
    ''' <param name="e">Event parameter</param>
    ''' <remarks></remarks>
    Private Sub pcmbInte_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pcmbInteC021.Enter, pcmbInteC022.Enter, pcmbInteC026.Enter
        ' Runs when focus enters any of the three combos. The description then follows the focused
        ' control, not only the last one changed.
        Dim n As Double
        Dim pcmb As Controls.ParamDropDownList
        pcmb = sender
        ' sender is assigned without an explicit cast. The guard returns when the assignment
        ' yields Nothing.
        If IsNothing(pcmb) Then Exit Sub

        n = pcmb.SelectedValue
        Dim strDescription As String = ""
        ' The parameter id is chosen by reference comparison. C022 and C026 are tested first, and
        ' any other sender falls back to C021.
        strDescription = GetParam(If(pcmb Is pcmbInteC022, "C022", If(pcmb Is pcmbInteC026, "C026", "C021"))).GetStringMark(CType(n, Integer))
        ShowInteliText(strDescription)
    End Sub


    ''' <summary>
    ''' pcmbInte Validated event
    ''' </summary>
    ''' <param name="sender">Sender</param>
    ''' <param name="e">Event parameter</param>
    ''' <remarks></remarks>
    Private Sub pcmbInte_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles pcmbInteC021.Validated, pcmbInteC022.Validated, pcmbInteC026.Validated, pcmbInteC036.Validated, pcmbInteC031.Validated, pcmbInteC032.Validated
        ' Also wired to C031, C032 and C036, which have no change handler here. Their edits still
        ' refresh validity once focus leaves them.
        UpdateValidity()
    End Sub

#End Region

#Region "TabPage is Analog output signal"

    ''' <summary>
    ''' pcmbC028 SelectedIndexChanged handler
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub pcmbAnaC028_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pcmbAnaC028.SelectedIndexChanged
        ' Ignored during filling. InitAnalog's caller draws the graph once after the flag is set.
        If Not mbInitialized Then Exit Sub

        Dim dC028 As Double
        dC028 = pcmbAnaC028.SelectedValue

        ' C028 parameter changed
        '         Show analog description
        ShowAnalogText(CType(dC028, Integer))
        '         Show graph
        ShowAnaGraph()
    End Sub

    ''' <summary>
    ''' nudC106 ValueChanged handler
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub nudAnaC106_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudAnaC106.ValueChanged

        ' オーバーフロー対策のため、再入を防ぐ
        Static bWorking As Boolean = False
        ' The Static flag survives between calls on this instance. If SetValue, ShowAnaGraph or
        ' UpdateValidity changes the value again, the nested event returns at once.
        If bWorking = True Then
            Exit Sub
        End If

        ' The reentry test comes first, so a nested call never even reaches this check.
        If Not mbInitialized Then Exit Sub

        Try
            bWorking = True

            ' Numeric edits are written immediately. Drop-downs wait for UpdateParam. The Decimal
            ' from the control is converted to Double.
            SetValue("C106", Convert.ToDouble(nudAnaC106.Value))

            ' C106 parameter changed
            '                   Show graph
            ShowAnaGraph()
            UpdateValidity()

        Finally
            ' Cleared in Finally, so an exception inside the handler does not leave later edits
            ' ignored for good.
            bWorking = False
        End Try
    End Sub

    ''' <summary>
    ''' nudC109 ValueChanged handler
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub nudAnaC109_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudAnaC109.ValueChanged

        ' オーバーフロー対策のため、再入を防ぐ
        Static bWorking As Boolean = False
        If bWorking = True Then
            Exit Sub
        End If

        If Not mbInitialized Then Exit Sub

        Try
            bWorking = True
            ' Same pattern as C106. The graph's vertical offset comes from C109.
            SetValue("C109", Convert.ToDouble(nudAnaC109.Value))
            ' C109 parameter changed
            '        Show graph
            ShowAnaGraph()
            UpdateValidity()
        Finally
            bWorking = False
        End Try
    End Sub

    ''' <summary>
    ''' Validated
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub pcmbAnaC028_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles pcmbAnaC028.Validated
        ' Re-evaluates validity once the drop-down's own validation finishes.
        UpdateValidity()
    End Sub

    ''' <summary>
    ''' ValidChanged
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub nudAnaC106_ValidChanged(ByVal sender As System.Object, ByVal e As ValidChangedEventArgs) Handles nudAnaC106.ValidChanged
        ' Fires when the up-down's valid state flips. This lets the wizard's validity follow
        ' typing, not only value commits.
        UpdateValidity()
    End Sub

    ''' <summary>
    ''' ValidChanged
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub nudAnaC109_ValidChanged(ByVal sender As System.Object, ByVal e As ValidChangedEventArgs) Handles nudAnaC109.ValidChanged
        UpdateValidity()
    End Sub

    ''' <summary>
    ''' SelectedIndexChanged with Enter/Return KeyDown event
    ''' </summary>
    ''' <param name="sender">Sender</param>
    ''' <param name="e">Event parameter</param>
    ''' <remarks></remarks>
    Private Sub pcmbAnaC028_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pcmbAnaC028.Enter
        Dim dValue As Double
        Dim pcmb As Controls.ParamDropDownList
        pcmb = sender
        If IsNothing(pcmb) Then Exit Sub

        ' The value is read from pcmbAnaC028 directly. The sender is only checked for Nothing.
        dValue = pcmbAnaC028.SelectedValue
        ShowAnalogText(CType(dValue, Integer))
    End Sub

#End Region


#Region "TabPage is Pulse output signal"

    ''' <summary>
    ''' pcmbC027 SelectedIndexChanged handler
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub pcmbPulseC027_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pcmbPulseC027.SelectedIndexChanged
        ' Ignored while filling. ShowC027 calls SetPulseParamEnabled itself after binding.
        If Not mbInitialized Then Exit Sub

        Dim dC027 As Double
        dC027 = pcmbPulseC027.SelectedValue

        ' C027 parameter changed
        '         Show pulse description
        ShowPluseText(CType(dC027, Integer))

        ' Enables only the up-down that the new C027 value uses.
        SetPulseParamEnabled()

    End Sub

    ''' <summary>
    ''' nudC105 ValueChanged handler
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub nudPulseC105_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudPulseC105.ValueChanged
        ' オーバーフロー対策のため、再入を防ぐ
        Static bWorking As Boolean = False
        If bWorking = True Then
            Exit Sub
        End If

        If Not mbInitialized Then Exit Sub

        Try
            bWorking = True
            ' Pulse values only refresh validity. This tab has no graph.
            SetValue("C105", Convert.ToDouble(nudPulseC105.Value))

            ' C105 parameter changed
            UpdateValidity()

        Finally
            bWorking = False
        End Try
    End Sub

    ''' <summary>
    ''' nudC030 ValueChanged handler
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub nudPulseC030_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudPulseC030.ValueChanged
        ' オーバーフロー対策のため、再入を防ぐ
        Static bWorking As Boolean = False
        If bWorking = True Then
            Exit Sub
        End If

        If Not mbInitialized Then Exit Sub

        Try
            bWorking = True
            ' Written even while the control is disabled, whenever its value changes after
            ' filling.
            SetValue("C030", Convert.ToDouble(nudPulseC030.Value))

            ' C030 parameter changed
            UpdateValidity()

        Finally
            bWorking = False
        End Try
    End Sub

    ''' <summary>
    ''' nudC047 ValueChanged handler
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub nudPulseC047_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudPulseC047.ValueChanged

        ' オーバーフロー対策のため、再入を防ぐ
        Static bWorking As Boolean = False
        If bWorking = True Then
            Exit Sub
        End If

        If Not mbInitialized Then Exit Sub

        Try
            bWorking = True
            ' Same reentry-guarded write for C047.
            SetValue("C047", Convert.ToDouble(nudPulseC047.Value))

            ' C047 parameter changed
            UpdateValidity()

        Finally
            bWorking = False
        End Try
    End Sub

    ''' <summary>
    ''' Validated
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub pcmbPulseC027_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles pcmbPulseC027.Validated
        ' Refreshes validity once the C027 drop-down finishes validating.
        UpdateValidity()
    End Sub

    ''' <summary>
    ''' ValidChanged
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub nudPulseC105_ValidChanged(ByVal sender As System.Object, ByVal e As ValidChangedEventArgs) Handles nudPulseC105.ValidChanged
        ' Keeps the wizard's validity in step with the C105 up-down's state.
        UpdateValidity()
    End Sub

    ''' <summary>
    ''' ValidChanged
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub nudPulseC030_ValidChanged(ByVal sender As System.Object, ByVal e As ValidChangedEventArgs) Handles nudPulseC030.ValidChanged
        UpdateValidity()
    End Sub

    ''' <summary>
    ''' ValidChanged
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub nudPulseC047_ValidChanged(ByVal sender As System.Object, ByVal e As ValidChangedEventArgs) Handles nudPulseC047.ValidChanged
        UpdateValidity()
    End Sub

    ''' <summary>
    ''' SelectedIndexChanged with Enter KeyDown event
    ''' </summary>
    ''' <param name="sender">Sender</param>
    ''' <param name="e">Event parameter</param>
    ''' <remarks></remarks>
    Private Sub pcmbPulseC027_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pcmbPulseC027.Enter
        Dim dValue As Double
        Dim pcmb As Controls.ParamDropDownList
        pcmb = sender
        If IsNothing(pcmb) Then Exit Sub

        ' The value is read from pcmbPulseC027 directly, as in the analog Enter handler.
        dValue = pcmbPulseC027.SelectedValue
        ShowPluseText(CType(dValue, Integer))
    End Sub

#End Region

    ''' <summary>
    ''' Update Screen value to Object.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Function UpdateParam() As Boolean

        ' Only the active tab is written. Other tabs were written when they were left, or by their
        ' ValueChanged handlers.
        If meEnumTabPage = EnumTabPage.Intelligent Then
            SetValue("C021", pcmbInteC021.SelectedValue)
            SetValue("C022", pcmbInteC022.SelectedValue)
            SetValue("C026", pcmbInteC026.SelectedValue)
            SetValue("C031", pcmbInteC031.SelectedValue)
            SetValue("C032", pcmbInteC032.SelectedValue)
            SetValue("C036", pcmbInteC036.SelectedValue)
        ElseIf meEnumTabPage = EnumTabPage.Analog Then
            SetValue("C028", pcmbAnaC028.SelectedValue)
            ' Up-down values are Decimal and are converted to Double before storing. Drop-down
            ' SelectedValue is passed as it is.
            SetValue("C106", Convert.ToDouble(nudAnaC106.Value))

            SetValue("C109", Convert.ToDouble(nudAnaC109.Value))
        ElseIf meEnumTabPage = EnumTabPage.Pulse Then
            SetValue("C027", pcmbPulseC027.SelectedValue)
            SetValue("C105", Convert.ToDouble(nudPulseC105.Value))
            SetValue("C030", Convert.ToDouble(nudPulseC030.Value))
            ' C047 is written only when its parameter is visible, matching ShowC047, which hides
            ' the control otherwise.
            If GetParam("C047").Visible Then
                SetValue("C047", Convert.ToDouble(nudPulseC047.Value))
            End If
        End If

        ' Always reports success, so tab changes are cancelled only by CheckParam.
        Return True
    End Function

    ''' <summary>
    ''' Raise ParamChanged event
    ''' </summary>
    ''' <param name="e">Event parameter</param>
    ''' <remarks></remarks>
    Public Overrides Sub ParamChanged(ByVal e As ParamChangedEventArgs)
        'Ignore event if this window hasn't been initialised yet.
        If Not mbInitialized Then Exit Sub

        ' Only the active tab is refreshed, because other tabs are rebuilt by their Init routine
        ' when selected. Passing False binds with EnumValueKind.None and leaves the name labels
        ' alone.
        If meEnumTabPage = EnumTabPage.Intelligent Then
            ' Same order as InitIntelligent: C031, C032 and C036 before the terminal parameters.
            If e.Contains("C031") Then ShowC031(False)
            If e.Contains("C032") Then ShowC032(False)
            If e.Contains("C036") Then ShowC036(False)

            If e.Contains("C021") Then ShowC021(False)
            If e.Contains("C022") Then ShowC022(False)
            If e.Contains("C026") Then ShowC026(False)
        ElseIf meEnumTabPage = EnumTabPage.Analog Then
            If e.Contains("C028") Then ShowC028(False)
            If e.Contains("C106") Then ShowC106(False)
            If e.Contains("C109") Then ShowC109(False)

        ElseIf meEnumTabPage = EnumTabPage.Pulse Then
            If e.Contains("C027") Then ShowC027(False)
            If e.Contains("C105") Then ShowC105(False)
            If e.Contains("C030") Then ShowC030(False)
            If e.Contains("C047") Then ShowC047(False)
        End If

        ' A changed parameter can change a control's validity, so the result is published again.
        UpdateValidity()
    End Sub

    ''' <summary>
    ''' Assigning the property calls the overridden setter, which stores the value in the base
    ''' class. Focus is never moved here.
    ''' </summary>
    Private Sub UpdateValidity()
        IsValidated = CheckParam(False)
    End Sub

    ''' <summary>
    ''' Controls are checked in a fixed order, and the first invalid one returns False. With bFocus
    ''' it also receives focus. On the pulse tab, for example, a valid C027 and an invalid C105
    ''' return False before C030 is checked. A tab value that matches no branch returns True.
    ''' </summary>
    Private Function CheckParam(Optional ByVal bFocus As Boolean = False) As Boolean
        If meEnumTabPage = EnumTabPage.Intelligent Then
            If (Not pcmbInteC021.IsValidated) Then
                If (bFocus) Then
                    pcmbInteC021.Focus()
                End If
                Return False
            End If
            If (Not pcmbInteC022.IsValidated) Then
                If (bFocus) Then
                    pcmbInteC022.Focus()
                End If
                Return False
            End If
            If (Not pcmbInteC026.IsValidated) Then
                If (bFocus) Then
                    pcmbInteC026.Focus()
                End If
                Return False
            End If
            If (Not pcmbInteC031.IsValidated) Then
                If (bFocus) Then
                    pcmbInteC031.Focus()
                End If
                Return False
            End If
            If (Not pcmbInteC032.IsValidated) Then
                If (bFocus) Then
                    pcmbInteC032.Focus()
                End If
                Return False
            End If
            If (Not pcmbInteC036.IsValidated) Then
                If (bFocus) Then
                    pcmbInteC036.Focus()
                End If
                Return False
            End If
        ElseIf meEnumTabPage = EnumTabPage.Analog Then
            If (Not pcmbAnaC028.IsValidated) Then
                If (bFocus) Then
                    pcmbAnaC028.Focus()
                End If
                Return False
            End If
            If (Not nudAnaC106.IsValidated) Then
                If (bFocus) Then
                    nudAnaC106.Focus()
                End If
                Return False
            End If

            If (Not nudAnaC109.IsValidated) Then
                If (bFocus) Then
                    nudAnaC109.Focus()
                End If
                Return False
            End If
        ElseIf meEnumTabPage = EnumTabPage.Pulse Then
            If (Not pcmbPulseC027.IsValidated) Then
                If (bFocus) Then
                    pcmbPulseC027.Focus()
                End If
                Return False
            End If

            If (Not nudPulseC105.IsValidated) Then
                If (bFocus) Then
                    nudPulseC105.Focus()
                End If
                Return False
            End If

            If (Not nudPulseC030.IsValidated) Then
                If (bFocus) Then
                    nudPulseC030.Focus()
                End If
                Return False
            End If

            If (Not nudPulseC047.IsValidated) Then
                If (bFocus) Then
                    nudPulseC047.Focus()
                End If
                Return False
            End If
        End If

        Return True
    End Function

#Region "Initialized Form"

#Region "Intelligent Output Signal"

    ''' <summary>
    ''' Show dialog
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitIntelligent()
        ' The whole page is hidden while six controls are bound, so intermediate states are not
        ' drawn. It becomes visible again before Focus is called.
        Me.Visible = False
        ' C031 Parameter initilize
        ShowC031()
        ' C032 Parameter initilize
        ShowC032()
        ' C036 Parameter initilize
        ShowC036()

        ' C021 Parameter initilize
        ShowC021()
        ' C022 Parameter initilize
        ShowC022()
        ' C026 Parameter initilize
        ShowC026()

        Dim nC021 As Double = GetParam("C021").UserValue
        Dim nC022 As Double = GetParam("C022").UserValue

        Dim nC026 As Double = GetParam("C026").UserValue

        ' Terminal21 initilize
        If (Not pcmbInteC021.IsValidated) Then
            ' Valid selections already updated their marks through the ungated
            ' SelectedIndexChanged handler. Only an invalid one is forced here, to the mark for -1
            ' with the error colour.
            ShowTerminalMark(TermConst.Num21, -1, False)
        End If
        ' Terminal22 initilize
        If (Not pcmbInteC022.IsValidated) Then
            ShowTerminalMark(TermConst.Num22, -1, False)
        End If
        ' Terminal26 initilize
        If (Not pcmbInteC026.IsValidated) Then
            ' Same fallback for C026's label.
            ShowC026Mark(-1, False)
        End If

        Me.Visible = True
        ' Focus starts on the first terminal combo, which also raises its Enter handler and shows
        ' its description.
        pcmbInteC021.Focus()
    End Sub

    ''' <summary>
    ''' Show C031 parameter
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowC031(Optional ByVal bInitialize As Boolean = True)
        ' With bInitialize True the control loads the user value. With False (from ParamChanged)
        ' it is re-bound with EnumValueKind.None. No items are excluded.
        Dim oInfoTbl As INVInfoClass.ParamInfoTbl
        oInfoTbl = GetParam("C031")

        Dim eValueKind As EnumValueKind = EnumValueKind.None
        If bInitialize Then
            ' Focus value changed params
            eValueKind = EnumValueKind.UserValue
        End If

        ' Nothing is passed as the exclusion list, so every item of the table is offered.
        pcmbInteC031.SetParam(oInfoTbl, eValueKind, Nothing)
    End Sub

    ''' <summary>
    ''' Show C032 parameter
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowC032(Optional ByVal bInitialize As Boolean = True)
        Dim oInfoTbl As INVInfoClass.ParamInfoTbl
        oInfoTbl = GetParam("C032")

        Dim eValueKind As EnumValueKind = EnumValueKind.None
        If bInitialize Then
            ' Focus value changed params
            eValueKind = EnumValueKind.UserValue
        End If

        ' Bound like C031, with no name label to fill.
        pcmbInteC032.SetParam(oInfoTbl, eValueKind, Nothing)
    End Sub

    ''' <summary>
    ''' Show C036 parameter
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowC036(Optional ByVal bInitialize As Boolean = True)
        Dim oInfoTbl As INVInfoClass.ParamInfoTbl
        oInfoTbl = GetParam("C036")

        Dim eValueKind As EnumValueKind = EnumValueKind.None
        If bInitialize Then
            ' Focus value changed params
            eValueKind = EnumValueKind.UserValue
        End If

        ' Bound like C031, with no name label to fill.
        pcmbInteC036.SetParam(oInfoTbl, eValueKind, Nothing)
    End Sub

    ''' <summary>
    ''' Show C021 parameter
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowC021(Optional ByVal bInitialize As Boolean = True)
        Dim oInfoTbl As INVInfoClass.ParamInfoTbl
        oInfoTbl = GetParam("C021")

        Dim eValueKind As EnumValueKind = EnumValueKind.None
        If bInitialize Then
            ' Name labels are set only on full initialization. Refreshes from ParamChanged keep
            ' them.
            lblInteC021Name.Text = oInfoTbl.GetNameLabel()
            ' Focus value changed params
            eValueKind = EnumValueKind.UserValue

        End If
        ' SetParam may change the selection, which runs pcmbInteC021_SelectedIndexChanged even
        ' during filling.
        pcmbInteC021.SetParam(oInfoTbl, eValueKind, Nothing)


    End Sub

    ''' <summary>
    ''' Show C022 parameter
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowC022(Optional ByVal bInitialize As Boolean = True)
        Dim oInfoTbl As INVInfoClass.ParamInfoTbl
        oInfoTbl = GetParam("C022")

        Dim eValueKind As EnumValueKind = EnumValueKind.None
        If bInitialize Then
            lblInteC022Name.Text = oInfoTbl.GetNameLabel()

            ' Focus value changed params
            eValueKind = EnumValueKind.UserValue

        End If

        ' Binding C022 may likewise run its ungated change handler.
        pcmbInteC022.SetParam(oInfoTbl, eValueKind, Nothing)

    End Sub

    ''' <summary>
    ''' Show C026 parameter
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowC026(Optional ByVal bInitialize As Boolean = True)
        Dim oInfoTbl As INVInfoClass.ParamInfoTbl
        oInfoTbl = GetParam("C026")

        Dim eValueKind As EnumValueKind = EnumValueKind.None
        If bInitialize Then
            lblInteC026Name.Text = oInfoTbl.GetNameLabel()

            ' Focus value changed params
            eValueKind = EnumValueKind.UserValue

        End If

        ' Binding C026 may likewise run its ungated change handler.
        pcmbInteC026.SetParam(oInfoTbl, eValueKind, Nothing)


    End Sub

#End Region

#Region "Analog Output Signal"

    ''' <summary>
    ''' Show dialog
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitAnalog()
        ' Only the C028 combo is hidden during filling, not the whole page as on the intelligent
        ' tab.
        pcmbAnaC028.Visible = False

        ' C028 Parameter initilize
        ShowC028()

        ' C106 Parameter initilize
        ShowC106()
        ' C109 Parameter initilize
        ShowC109()

        pcmbAnaC028.Visible = True
        ' Focus lands on C028 once it is visible again.
        pcmbAnaC028.Focus()
    End Sub

    ''' <summary>
    ''' Show C028 parameter
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowC028(Optional ByVal bInitialize As Boolean = True)
        Dim oInfoTbl As INVInfoClass.ParamInfoTbl
        oInfoTbl = GetParam("C028")

        Dim eValueKind As EnumValueKind = EnumValueKind.None
        If bInitialize Then
            lblAnaC028Name.Text = oInfoTbl.GetNameLabel()
            ' Focus value changed params
            eValueKind = EnumValueKind.UserValue

        End If

        ' Items listed here are left out of the drop-down. The list stays empty unless C091's user
        ' value, converted to Integer, is 0, in which case item 17 is excluded. C091 = 1, for
        ' example, offers every item.
        Dim itemNotin As New List(Of Integer)
        Dim condition As Integer = CType(GetParam("C091").UserValue, Integer)
        If condition = 0 Then
            itemNotin.Add(17)
        End If

        pcmbAnaC028.SetParam(oInfoTbl, eValueKind, itemNotin)

    End Sub

    ''' <summary>
    ''' Show C106 parameter
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowC106(Optional ByVal bInitialize As Boolean = True)
        Dim oInfoTbl As INVInfoClass.ParamInfoTbl
        oInfoTbl = GetParam("C106")

        Dim eValueKind As EnumValueKind = EnumValueKind.None
        If bInitialize Then
            lblAnaC106Name.Text = oInfoTbl.GetNameLabel()
            ' Focus value changed params
            eValueKind = EnumValueKind.UserValue

        End If

        ' The up-down is bound to the table with the same value kind rule as the drop-downs.
        Manager.SetUpDownControl(nudAnaC106, oInfoTbl, eValueKind, True)

        ' The unit and range text next to the control comes from the table, with 1 and "%" passed
        ' through to GetUnitRangeString.
        lblAnaC106Unit.Text = oInfoTbl.GetUnitRangeString(1, "%", False)
    End Sub

    ''' <summary>
    ''' Show C109 parameter
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowC109(Optional ByVal bInitialize As Boolean = True)
        Dim oInfoTbl As INVInfoClass.ParamInfoTbl
        oInfoTbl = GetParam("C109")

        Dim eValueKind As EnumValueKind = EnumValueKind.None
        If bInitialize Then
            lblAnaC109Name.Text = oInfoTbl.GetNameLabel()
            ' Focus value changed params
            eValueKind = EnumValueKind.UserValue
        End If

        ' Bound the same way as C106.
        Manager.SetUpDownControl(nudAnaC109, oInfoTbl, eValueKind, True)

        ' Built the same way as the C106 unit label.
        lblAnaC109Unit.Text = oInfoTbl.GetUnitRangeString(1, "%", False)
    End Sub

#End Region

#Region "Pulse Output Signal"

    ''' <summary>
    ''' Show dialog
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitPulse()
        ' As on the analog tab, only the selector combo is hidden while the tab fills.
        pcmbPulseC027.Visible = False
        ' C027 Parameter initilize
        ShowC027()

        ' C105 Parameter initilize
        ShowC105()
        ' C030 Parameter initilize
        ShowC030()

        ' C047 Parameter initilize
        ShowC047()

        pcmbPulseC027.Visible = True
        ' Focus lands on C027 once the tab is filled.
        pcmbPulseC027.Focus()
    End Sub

    ''' <summary>
    ''' Show C027 parameter
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowC027(Optional ByVal bInitialize As Boolean = True)
        Dim oInfoTbl As INVInfoClass.ParamInfoTbl
        oInfoTbl = GetParam("C027")

        Dim eValueKind As EnumValueKind = EnumValueKind.None
        If bInitialize Then
            lblPulseC027Name.Text = oInfoTbl.GetNameLabel()
            ' Focus value changed params
            eValueKind = EnumValueKind.UserValue
        End If

        ' Same C091 rule as for C028: item 17 is hidden only when C091 is 0.
        Dim itemNotin As New List(Of Integer)
        Dim condition As Integer = CType(GetParam("C091").UserValue, Integer)
        If condition = 0 Then
            itemNotin.Add(17)
        End If

        pcmbPulseC027.SetParam(oInfoTbl, eValueKind, itemNotin)

        ' Called here because the gated SelectedIndexChanged handler skips this during filling.
        SetPulseParamEnabled()
    End Sub

    ''' <summary>
    ''' C030 is enabled only for C027 value 8, and C047 only for value 15, so at most one of them is
    ''' enabled. Value 8, for example, enables C030 and disables C047.
    ''' </summary>
    Private Sub SetPulseParamEnabled()
        Dim dC027 As Double = pcmbPulseC027.SelectedValue
        If dC027 = 8 Then
            nudPulseC030.Enabled = True
        Else
            nudPulseC030.Enabled = False
        End If

        If dC027 = 15 Then
            nudPulseC047.Enabled = True
        Else
            nudPulseC047.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Show C105 parameter
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowC105(Optional ByVal bInitialize As Boolean = True)
        Dim oInfoTbl As INVInfoClass.ParamInfoTbl
        oInfoTbl = GetParam("C105")

        Dim eValueKind As EnumValueKind = EnumValueKind.None
        If bInitialize Then
            lblPulseC105Name.Text = oInfoTbl.GetNameLabel()
            ' Focus value changed params
            eValueKind = EnumValueKind.UserValue
        End If

        ' Bound the same way as the analog up-downs.
        Manager.SetUpDownControl(nudPulseC105, oInfoTbl, eValueKind, True)

        lblPulseC105Unit.Text = oInfoTbl.GetUnitRangeString(1, "%", False)

    End Sub

    ''' <summary>
    ''' Show C030 parameter
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowC030(Optional ByVal bInitialize As Boolean = True)
        Dim oInfoTbl As INVInfoClass.ParamInfoTbl
        oInfoTbl = GetParam("C030")

        Dim eValueKind As EnumValueKind = EnumValueKind.None
        If bInitialize Then
            lblPulseC030Name.Text = oInfoTbl.GetNameLabel()
            ' Focus value changed params
            eValueKind = EnumValueKind.UserValue
        End If

        ' Bound even when disabled, so it still shows the current value.
        Manager.SetUpDownControl(nudPulseC030, oInfoTbl, eValueKind, True)

        lblPulseC030Unit.Text = oInfoTbl.GetUnitRangeString(1, "%", False)

    End Sub

    ''' <summary>
    ''' Show C047 parameter
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowC047(Optional ByVal bInitialize As Boolean = True)
        Dim oInfoTbl As INVInfoClass.ParamInfoTbl
        oInfoTbl = GetParam("C047")

        ' When the parameter is not visible, its label, unit, up-down and the related text are
        ' hidden and nothing is bound.
        If (Not oInfoTbl.Visible) Then
            lblPulseC047Name.Visible = False
            lblPulseC047Unit.Visible = False
            nudPulseC047.Visible = False
            lblPulseText4.Visible = False
            Return
        End If

        Dim eValueKind As EnumValueKind = EnumValueKind.None
        If bInitialize Then
            lblPulseC047Name.Text = oInfoTbl.GetNameLabel()
            ' Focus value changed params
            eValueKind = EnumValueKind.UserValue
        End If

        Manager.SetUpDownControl(nudPulseC047, oInfoTbl, eValueKind, True)

        ' Built the same way as the other unit labels.
        lblPulseC047Unit.Text = oInfoTbl.GetUnitRangeString(1, "%", False)
    End Sub

#End Region

#End Region


    ''' <summary>
    ''' Returns the values selected on the other two intelligent terminals, skipping any equal to
    ''' 255. For terminal 21 with C022 = 3 and C026 = 255, the result is {3}. An unknown terminal
    ''' number gives an empty list.
    ''' </summary>
    Private Function SetExclusionList(ByVal iTerm As Integer, ByVal oDropDown As Controls.ParamDropDownList) As List(Of Integer)
        Dim c021 As Double
        Dim c022 As Double
        Dim c026 As Double

        Dim listExclusionValue As New List(Of Integer)
        c021 = pcmbInteC021.SelectedValue
        c022 = pcmbInteC022.SelectedValue
        c026 = pcmbInteC026.SelectedValue
        If iTerm = TermConst.Num21 Then
            If c022 <> 255 Then
                ' The Double selection is converted implicitly to Integer when added.
                listExclusionValue.Add(c022)
            End If
            If c026 <> 255 Then
                listExclusionValue.Add(c026)
            End If
        ElseIf iTerm = TermConst.Num22 Then
            If c021 <> 255 Then
                listExclusionValue.Add(c021)
            End If
            If c026 <> 255 Then
                listExclusionValue.Add(c026)
            End If
        ElseIf iTerm = TermConst.Num26 Then
            If c021 <> 255 Then
                listExclusionValue.Add(c021)
            End If
            If c022 <> 255 Then
                listExclusionValue.Add(c022)
            End If
        End If

        Return listExclusionValue
    End Function

#Region "Terminal"

    ''' <summary>
    ''' Terminal numbers map straight to parameter ids through GetTerminalId.
    ''' </summary>
    Private Function GetTerminalParam(ByVal nTerminalNo As Integer) As INVInfoClass.ParamInfoTbl
        Return GetParam(GetTerminalId(nTerminalNo))
    End Function

    Private Function GetTerminalId(ByVal nTerminalNo As Integer) As String
        ' Plain concatenation: 22 gives "C022". The "C0" prefix yields these ids only for
        ' two-digit numbers.
        Return "C0" & nTerminalNo.ToString
    End Function

    Private Sub ShowTerminalMark(ByVal nTerminalNo As Integer, ByVal nValue As Integer, ByVal bValid As Boolean)
        Dim strText As String = String.Empty
        Dim infoTbl As INVInfoClass.ParamInfoTbl
        infoTbl = GetTerminalParam(nTerminalNo)
        ' The mark text is looked up in the terminal's own table for the given value. -1 is used
        ' when the selection is invalid.
        strText = infoTbl.GetStringMark(nValue)

        Dim oTrm As Controls.Terminal = GetTerminalControl(nTerminalNo)
        oTrm.ValueText = strText
        If bValid Then
            ' Nothing resets the background to the default colour.
            oTrm.BackColor = Nothing
        Else
            ' Falls back to the default colour when Manager.ErrorColor is Nothing.
            oTrm.BackColor = If(Manager.ErrorColor, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Only terminals 21 and 22 have Terminal controls. Terminal 26 is shown through ShowC026Mark's
    ''' label instead.
    ''' </summary>
    Private Function GetTerminalControl(ByVal nTerminalNo As Integer) As Controls.Terminal
        Select Case nTerminalNo
            Case 21
                Return trmInteView21
            Case 22
                Return trmInteView22
            Case Else
                Return Nothing
        End Select
    End Function

#End Region

#Region "C026 Label"

    ''' <summary>
    ''' Show C026 option
    ''' </summary>
    ''' <param name="nValue">Changed value of condition</param>
    ''' <param name="bValid">Flag validation of condition</param>
    ''' <remarks></remarks>
    Private Sub ShowC026Mark(ByVal nValue As Integer, ByVal bValid As Boolean)
        Dim strText As String = String.Empty

        Dim infoTbl As INVInfoClass.ParamInfoTbl
        infoTbl = GetTerminalParam(TermConst.Num26)
        ' The mark comes from the C026 table through the same terminal lookup as the other
        ' terminals.
        strText = infoTbl.GetStringMark(nValue)

        lblInteView26.Text = strText
        If bValid Then
            lblInteView26.BackColor = Nothing
        Else
            ' Same error-colour fallback as ShowTerminalMark.
            lblInteView26.BackColor = If(Manager.ErrorColor, Nothing)
        End If

    End Sub

#End Region

#Region "Get Intelligent description text from resource file"

    ''' <summary>
    ''' Show intelligent output description
    ''' </summary>
    ''' <param name="sMark">Current value</param>
    ''' <remarks></remarks>
    Private Sub ShowInteliText(ByVal sMark As String)
        Dim strText As String = GetInteOutSigText(sMark)
        ' The description is the shared title resource, a line break, then the text looked up for
        ' the mark.
        lblInteDescription.Text = String.Format("{0}{1}{2}", My.Resources.Strings.WizardDescriptionTitle, Environment.NewLine, strText)
    End Sub

    ''' <summary>
    ''' Get Intelligent output description text from the resources file
    ''' </summary>
    ''' <param name="sName">Type of Intelligent input</param>
    ''' <remarks></remarks>
    Private Function GetInteOutSigText(ByVal sName As String) As String
        ' An empty or missing mark gives an empty description before any resource lookup.
        If String.IsNullOrEmpty(sName) Then
            Return ""
        End If

        Dim resourceAssembly As System.Reflection.Assembly _
            = System.Reflection.Assembly.GetExecutingAssembly()

        ' Looks up the resource set named "Strings" in this assembly at run time.
        Dim resource As New System.Resources.ResourceManager("Strings", resourceAssembly)
        ' Marks that share a description are collapsed to one key. "SF3" becomes "SF", which reads
        ' resource "Sig_SF", and "F-TM" becomes "FTM". Any other mark is used as it is.
        If sName.Equals("FR") Then
            sName = "FR_Out"
        ElseIf sName.Equals("SF1") Or sName.Equals("SF2") Or sName.Equals("SF3") Or sName.Equals("SF4") Or sName.Equals("SF5") Or sName.Equals("SF6") Or sName.Equals("SF7") Then
            sName = "SF"
        ElseIf sName.Equals("CF1") Or sName.Equals("CF2") Or sName.Equals("CF3") Or sName.Equals("CF4") Then
            sName = "CF"
        ElseIf sName.Equals("F-TM") Then
            sName = "FTM"
        ElseIf sName.Equals("MI1") Or sName.Equals("MI2") Or sName.Equals("MI3") Or sName.Equals("MI4") Or sName.Equals("MI5") Or sName.Equals("MI6") Or sName.Equals("MI7") Then
            sName = "MI"
        ElseIf sName.Equals("CP1") Or sName.Equals("CP2") Or sName.Equals("CP3") Then
            sName = "CP"
        ElseIf sName.Equals("LOG1") Or sName.Equals("LOG2") Or sName.Equals("LOG3") Then
            sName = "LOG"
        ElseIf sName.Equals("MO1") Or sName.Equals("MO2") Or sName.Equals("MO3") Then
            sName = "MO"
        End If

        Dim sResourceName As String = "Sig_" & sName
        Dim objTemp As Object
        ' GetString returns Nothing for a missing key, which the next check turns into an empty
        ' string.
        objTemp = resource.GetString(sResourceName)

        If String.IsNullOrEmpty(objTemp) Then
            Return String.Empty
        Else
            ' A literal backslash-n stored in the resource text is expanded into a real line
            ' break.
            Return objTemp.Replace("\n", Environment.NewLine)
        End If
    End Function

#End Region

    ''' <summary>
    ''' Show graph
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowAnaGraph()
        ' Does nothing until the tab is filled. The graph is then cleared, so an unsupported C028
        ' value leaves it empty.
        If Not mbInitialized Then Exit Sub
        ' Clear Graph
        nigAnalogGraph.ClearData()

        ' A004
        ' C028
        ' C106
        ' C109
        Dim oObjA004 As Object
        Dim oObjC028 As Object
        Dim oObjC106 As Object
        Dim oObjC109 As Object

        Dim nFrq1HzValue As Double
        Dim nFrq0HzValue As Double
        Dim nVol100Value As Double
        Dim nValue As Integer
        Dim sAnaOutText As Object

        Dim stP As New NationalInstruments.ComplexDouble

        ' Values are held as Object and compared late-bound, so numeric comparisons below work on
        ' the underlying Decimal and Double values.
        oObjC106 = nudAnaC106.Value
        oObjC109 = nudAnaC109.Value
        Dim infoTbl As INVInfoClass.ParamInfoTbl
        infoTbl = GetParam("A004")
        oObjA004 = infoTbl.UserValue
        oObjC028 = pcmbAnaC028.SelectedValue

        ' nValue is the full-scale x value where the line ends. The x axis extends past it by one
        ' step as margin.
        nValue = 0
        ' Default step, kept when A004 is 100 or less. A004 = 300 gives step 40 and an axis from 0
        ' to 340. A004 = 50 gives step 20 and an axis from 0 to 70.
        Dim nFrqMax_Step As Integer = 20
        ' The caption format takes the x-axis unit as its argument.
        sAnaOutText = My.Resources.Strings.WizardAnalogOutputTermText
        If (oObjC028 = 0 Or oObjC028 = 7) Then
            If oObjA004 > 400 Then
                nFrqMax_Step = 100
            ElseIf oObjA004 > 240 Then
                nFrqMax_Step = 40
            ElseIf oObjA004 > 100 Then
                nFrqMax_Step = 20
            End If

            nValue = oObjA004
            ' Set Graph x Axis.
            nigAnaXAxis.Range = New NationalInstruments.UI.Range(0, oObjA004 + (nFrqMax_Step))
            nigAnaXAxis.MajorDivisions.Interval = nFrqMax_Step
            ' Set Motor Graph Caption
            lblMotorGraphXCaption.Text = String.Format(sAnaOutText, "Hz")

        ElseIf (oObjC028 = 1 Or oObjC028 = 2 _
            Or oObjC028 = 5 _
            Or oObjC028 = 11) Then
            ' C028 values 1, 2, 5 and 11 share a 0–200 "%" scale, with the axis drawn to 210.
            nValue = 200
            ' Set Graph x Axis.
            nigAnaXAxis.Range = New NationalInstruments.UI.Range(0, 210)
            nigAnaXAxis.MajorDivisions.Interval = 10
            ' Set Motor Graph Caption
            lblMotorGraphXCaption.Text = String.Format(sAnaOutText, "%")

        ElseIf (oObjC028 = 4) Then
            ' C028 value 4 ends at 133, with the axis drawn to 143.
            nValue = 133
            ' Set Graph x Axis.
            nigAnaXAxis.Range = New NationalInstruments.UI.Range(0, 143)
            nigAnaXAxis.MajorDivisions.Interval = 10
            ' Set Motor Graph Caption
            lblMotorGraphXCaption.Text = String.Format(sAnaOutText, "%")

        ElseIf (oObjC028 = 6 Or oObjC028 = 13) Then
            ' C028 values 6 and 13 end at 100.
            nValue = 100
            ' Set Graph x Axis.
            nigAnaXAxis.Range = New NationalInstruments.UI.Range(0, 110)
            nigAnaXAxis.MajorDivisions.Interval = 10
            ' Set Motor Graph Caption
            lblMotorGraphXCaption.Text = String.Format(sAnaOutText, "%")
        ElseIf (oObjC028 = 10) Then
            ' Same 200 scale as above, captioned with "C" as the unit.
            nValue = 200
            ' Set Graph x Axis.
            nigAnaXAxis.Range = New NationalInstruments.UI.Range(0, 210)
            nigAnaXAxis.MajorDivisions.Interval = 10
            ' Set Motor Graph Caption
            lblMotorGraphXCaption.Text = String.Format(sAnaOutText, "C")
        Else
            ' Any other C028 value leaves the axes as they were and plots nothing.
            Exit Sub
        End If

        ' Set Graph y Axis.
        nigAnaYAxis.Range = New NationalInstruments.UI.Range(0, 11)
        nigAnaYAxis.MajorDivisions.Interval = 1

        ' The getter recomputes CheckParam. With invalid input the axes are set but no points are
        ' plotted.
        If Not IsValidated Then
            ' Don't show analog graph
            Exit Sub
        End If

        Dim nY15 As Double = 0 'Y of the first point
        Dim nX15 As Double = 0 'X of the second point
        Dim nY15LinePoint As Double = 0 'X of the first point
        Dim nY16 As Double = 0 'Y of the third point
        Dim nX16 As Double = 0 'X of the third point
        Dim nY16LinePoint As Double = 0 'Y of the second point

        nFrq1HzValue = 0
        nFrq0HzValue = 0
        nVol100Value = 0

        ' The real part of each point is x and the imaginary part is y. The line starts at x = 0
        ' with y = 10 × C109 / 100, so C109 = 20 starts at y = 2.
        stP.Real() = 0
        stP.Imaginary() = 10 * oObjC109 / 100

        nigAnaPlot.PlotComplexAppend(stP)

        nY15LinePoint = stP.Real()
        nY15 = stP.Imaginary()

        ' When C106 is 100 or more, the line reaches y = 10 early, at x = nValue / C106 × 100 × (1
        ' − C109/100). With nValue 200, C106 200 and C109 20, that is x = 80.
        If oObjC106 >= 100 Then
            nFrq1HzValue = 1 - (oObjC109 / 100)
            stP.Real() = nValue / oObjC106 * 100 * nFrq1HzValue
            stP.Imaginary() = 10
        Else ' oObjC106 <100
            nFrq1HzValue = 10 * (oObjC109 / 100)
            ' nVol100Value is the y the line would reach at full scale. C106 = 50 and C109 = 20
            ' give 5 + 2 = 7.
            nVol100Value = 10 * (oObjC106 / 100) + nFrq1HzValue

            ' Below 10 the second point is (nValue, 7) in that example. Otherwise the line is
            ' clipped where it meets y = 10. C106 = 90 with C109 = 20 gives x ≈ 177.8.
            If ((nVol100Value < 10)) Then
                stP.Real() = nValue
                stP.Imaginary() = 10 * ((oObjC106 / 100)) + nFrq1HzValue
            Else
                nFrq1HzValue = 1 - (oObjC109 / 100)
                stP.Real() = nValue / oObjC106 * 100 * nFrq1HzValue
                stP.Imaginary() = 10
            End If
        End If

        nigAnaPlot.PlotComplexAppend(stP)

        nX15 = stP.Real()
        nY16LinePoint = stP.Imaginary()

        ' A second point clipped at 10 gets a flat run to (nValue, 10). Otherwise the third point
        ' simply repeats the second.
        If (stP.Imaginary() = 10) Then
            stP.Real() = nValue
            stP.Imaginary() = 10
        End If

        nigAnaPlot.PlotComplexAppend(stP)

        nX16 = stP.Real()
        nY16 = stP.Imaginary()

        ' Only C028 = 11 adds the second plot, which starts at the same first point.
        If (oObjC028 = 11) Then
            stP.Real() = nY15LinePoint
            stP.Imaginary() = nY15
            nigAnaPlotMinus.PlotComplexAppend(stP)

            ' Mirrors the rise of the main line downward from the first point. First y = 2 and
            ' second y = 7 give 2 − 5 = −3.
            nFrq0HzValue = nY15 - ((nY16LinePoint) - (nY15))
            If nFrq0HzValue >= 0 Then
                stP.Real() = nX15
                stP.Imaginary() = nFrq0HzValue

            Else
                ' A negative result is replaced by the point where the falling line crosses y = 0.
                ' In the example x = nX15 × 2/5, so nX15 = 200 gives x = 80.
                nFrq1HzValue = nY15 / ((nY16LinePoint) - (nY15))
                stP.Real() = nX15 * nFrq1HzValue
                stP.Imaginary() = 0
            End If
            nigAnaPlotMinus.PlotComplexAppend(stP)


            stP.Real() = nValue
            ' The expression reduces to the previous nFrq0HzValue. The last point sits at x =
            ' nValue with that y, raised to 0 when negative.
            nFrq0HzValue = nY16 - ((nY16) - (nFrq0HzValue))
            If nFrq0HzValue >= 0 Then
                stP.Imaginary() = nFrq0HzValue
            Else
                stP.Imaginary() = 0
            End If

            nigAnaPlotMinus.PlotComplexAppend(stP)

        End If


    End Sub

    ''' <summary>
    ''' Show analog description
    ''' </summary>
    ''' <param name="iValue">C028's value</param>
    ''' <remarks></remarks>
    Private Sub ShowAnalogText(ByVal iValue As Integer)
        Dim sAnaText As String = GetAnalogOutSigText(iValue)
        ' Same title-plus-text layout as the intelligent description.
        lblAnaDescription.Text = String.Format("{0}{1}{2}", My.Resources.Strings.WizardDescriptionTitle, Environment.NewLine, sAnaText)
    End Sub


    ''' <summary>
    ''' Get analog text
    ''' </summary>
    ''' <param name="iValue">C028's value</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetAnalogOutSigText(ByVal iValue As Integer) As String
        Dim resourceAssembly As System.Reflection.Assembly _
            = System.Reflection.Assembly.GetExecutingAssembly()
        Dim resource As New System.Resources.ResourceManager("Strings", resourceAssembly)
        ' The resource key is the prefix followed by the value: C028 = 4 reads "SigAnalogOut4". A
        ' missing key gives an empty text.
        Dim strResourceName As String = String.Format("{0}{1}", "SigAnalogOut", iValue)
        Dim objTemp As Object
        objTemp = resource.GetString(strResourceName)

        If String.IsNullOrEmpty(objTemp) Then
            Return String.Empty
        Else
            ' Literal "\n" sequences in the resource are expanded to line breaks.
            Return objTemp.Replace("\n", Environment.NewLine)
        End If
    End Function

    ''' <summary>
    ''' Show pulse description
    ''' </summary>
    ''' <param name="iValue">C027's value</param>
    ''' <remarks></remarks>
    Private Sub ShowPluseText(ByVal iValue As Integer)
        Dim sPulseText As String = GetPulseOutSigText(iValue)
        ' Same title-plus-text layout as the other descriptions.
        lblPulseDescription.Text = String.Format("{0}{1}{2}", My.Resources.Strings.WizardDescriptionTitle, Environment.NewLine, sPulseText)
    End Sub

    ''' <summary>
    ''' Get pulse text
    ''' </summary>
    ''' <param name="iValue">C027's value</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetPulseOutSigText(ByVal iValue As Integer) As String
        Dim resourceAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim resource As New System.Resources.ResourceManager("Strings", resourceAssembly)
        ' C027 = 8 reads "SigPulseOut8". A missing key gives an empty text, as in the analog
        ' lookup.
        Dim strResourceName As String = String.Format("{0}{1}", "SigPulseOut", iValue)
        Dim objTemp As Object
        objTemp = resource.GetString(strResourceName)

        If String.IsNullOrEmpty(objTemp) Then
            Return String.Empty
        Else
            Return objTemp.Replace("\n", Environment.NewLine)
        End If
    End Function
End Class
End Namespace
