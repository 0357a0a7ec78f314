' Edits seven terminal parameters, C001 to C007, and lets the user place value 23 on at most one
' terminal through cmbPID and value 24 on at most one through cmbPIDC, each gated by a checkbox.
' ShowParam loads every terminal into an original and an editing dictionary, sets up both combos,
' then calls ShowView. ShowView rebuilds the editing values from the combo selections and repaints
' each terminal. The two Selected handlers stop both combos from naming the same terminal and
' share a reentrancy flag. UpdateParam validates and then writes all seven editing values back.
Imports Draviria.Inverter.Wizard.Controls

Namespace Wizard.Forms.PID
Public Class FunctionTab3
    Inherits BaseEditControl

#Region " Private Fields "
    ''' <summary>
    ''' Stays False until ShowParam has filled both dictionaries, so ShowView cannot read missing
    ''' keys before then.
    ''' </summary>
    Private mbInitialized As Boolean = False

    ''' <summary>
    ''' Keys 1 to 7 are terminal numbers, and values are as loaded. ShowView uses them to restore a
    ''' terminal that neither combo claims.
    ''' </summary>
    Private mnOriginalList As Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)(7)

    Private mnEditingList As Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)(7)

    ''' <summary>
    ''' Set while a Selected handler runs. Clearing the other combo inside a handler could raise
    ''' that combo's Selected event, and this flag makes that nested call return at once.
    ''' </summary>
    Private mbSelectProcessed As Boolean = False

    #End Region

    #Region " Public Methods "
    Public Sub New(ByVal oDataAccess As DataAccess)

        MyBase.New(oDataAccess)

        InitializeComponent()

    End Sub

    Public Overrides Property IsValidated() As Boolean
        Get
            ' Recomputed on every read from the current checkbox and combo state, not taken from
            ' the stored base value.
            Return CheckParam()
        End Get
        Set(ByVal value As Boolean)
            MyBase.IsValidated = value
        End Set
    End Property


    Public Overrides Sub ShowParam()

        Dim liSN As New List(Of Integer)(7)
        Dim liL As New List(Of Integer)(7)

        For nTerminalNo As Integer = 1 To 7
            Dim oParamInfo As INVInfoClass.ParamInfoTbl = GetTerminalParam(nTerminalNo)

            mnOriginalList(nTerminalNo) = CInt(oParamInfo.UserValue)
            mnEditingList(nTerminalNo) = CInt(oParamInfo.UserValue)

            ' Collects which terminals already hold 23 or 24, so the combos can show the existing
            ' assignment.
            Select Case oParamInfo.UserValue

                Case 23
                    liSN.Add(nTerminalNo)

                Case 24
                    liL.Add(nTerminalNo)

            End Select

            GetTerminalControl(nTerminalNo).ValueText = oParamInfo.GetStringMark(CInt(oParamInfo.UserValue))
        Next

        chkPID.Checked = Me.mnEditingList.ContainsValue(23)
        Me.pnlPID.Enabled = Me.chkPID.Checked

        chkPIDC.Checked = Me.mnEditingList.ContainsValue(24)
        Me.pnlPIDC.Enabled = chkPIDC.Checked

        Dim noList As New List(Of Integer)(8)
        For iNo As Integer = 0 To 7
            noList.Add(iNo)
        Next
        Me.cmbPID.NoList = noList

        ' With no holder the combo is set to 0, with one holder it selects that terminal, and with
        ' several it is left unselected. In that last case CheckParam fails while its checkbox is
        ' ticked.
        If liSN.Count = 0 Then
            Me.cmbPID.SelectedNo = 0
        ElseIf liSN.Count = 1 Then
            Me.cmbPID.SelectedNo = liSN.Item(0)
        Else
            Me.cmbPID.SelectedIndex = -1
        End If

        Me.cmbPIDC.NoList = noList
        If liL.Count = 0 Then
            Me.cmbPIDC.SelectedNo = 0
        ElseIf liL.Count = 1 Then
            Me.cmbPIDC.SelectedNo = liL.Item(0)
        Else
            Me.cmbPIDC.SelectedIndex = -1
        End If

        UpdateValidity()

        ' Set before ShowView, which exits early while this flag is False.
        mbInitialized = True

        ShowView()

    End Sub

    Public Overrides Function UpdateParam() As Boolean


        ' Passing True moves focus to the first combo that fails, so nothing is written while a
        ' selection is invalid.
        If Not CheckParam(True) Then
            Return False
        End If

        For nTerminalNo As Integer = 1 To 7
            Me.SetValue(GetTerminalId(nTerminalNo), Me.mnEditingList.Item(nTerminalNo))
        Next

        Return True

    End Function

    Private Function CheckParam(Optional ByVal bFocus As Boolean = False) As Boolean

        If chkPID.Checked AndAlso Not Me.cmbPID.IsValidated Then
            If bFocus Then Me.cmbPID.Focus()
            Return False
        End If

        If chkPIDC.Checked AndAlso Not cmbPIDC.IsValidated Then
            If bFocus Then Me.cmbPIDC.Focus()
            Return False
        End If

        Return True
    End Function


    Private Sub UpdateValidity()

        Me.IsValidated = CheckParam()

    End Sub

    #End Region

    #Region " Private Methods "

    Private Function GetTerminalId(ByVal nTerminalNo As Integer) As String
        ' Builds the parameter ID from the terminal number, so 3 becomes "C003". This only works
        ' for numbers 1 to 9.
        Return "C00" & nTerminalNo.ToString
    End Function

    Private Function GetTerminalParam(ByVal nTerminalNo As Integer) As INVInfoClass.ParamInfoTbl

        Return Me.GetParam(Me.GetTerminalId(nTerminalNo))

    End Function

    Private Function GetTerminalControl(ByVal nTerminalNo As Integer) As Controls.Terminal

        Select Case nTerminalNo
            Case 1 : Return ctlTerminal1
            Case 2 : Return ctlTerminal2
            Case 3 : Return ctlTerminal3
            Case 4 : Return ctlTerminal4
            Case 5 : Return ctlTerminal5
            Case 6 : Return ctlTerminal6
            Case 7 : Return ctlTerminal7
            Case Else : Return Nothing
        End Select

    End Function


    Private Sub ShowTerminalMark(ByVal nTerminalNo As Integer, ByVal bValid As Boolean)
        Me.ShowTerminalMark(nTerminalNo, Me.mnEditingList.Item(nTerminalNo), bValid)
    End Sub

    Private Sub ShowTerminalMark(ByVal nTerminalNo As Integer, ByVal nValue As Integer, ByVal bValid As Boolean)

        Dim oTerminalCtrl As Controls.Terminal = GetTerminalControl(nTerminalNo)
        oTerminalCtrl.ValueText = GetTerminalParam(nTerminalNo).GetStringMark(nValue)
        If bValid Then
            oTerminalCtrl.BackColor = Color.Empty
        Else
            ' The value is still shown, but the terminal is painted with the error colour.
            oTerminalCtrl.BackColor = CType(Manager.ErrorColor, Color)
        End If

    End Sub

    Private Sub ShowView()

        If mbInitialized = False Then Exit Sub


        Dim bValid As Boolean

        For nTerminalNo As Integer = 1 To 7

            bValid = True

            ' cmbPID is tested first, so if both combos named the same number, that terminal would
            ' get 23.
            If Me.cmbPID.SelectedNo = nTerminalNo Then
                Me.mnEditingList.Item(nTerminalNo) = 23
            ElseIf Me.cmbPIDC.SelectedNo = nTerminalNo Then
                Me.mnEditingList.Item(nTerminalNo) = 24
            ElseIf Me.cmbPID.SelectedNo = -1 And (Me.mnEditingList.Item(nTerminalNo) = 23) Then
                bValid = False
            ElseIf Me.cmbPIDC.SelectedNo = -1 And (Me.mnEditingList.Item(nTerminalNo) = 24) Then
                bValid = False
            Else
                ' An unclaimed terminal gets back its loaded value, except that a loaded 23 or 24
                ' becomes 255. For example, if C003 was loaded as 23 and the user picks terminal 5
                ' in cmbPID, terminal 5 becomes 23 and terminal 3 becomes 255.
                Select Case mnOriginalList.Item(nTerminalNo)
                    Case 23, 24
                        Me.mnEditingList.Item(nTerminalNo) = 255
                    Case Else
                        Me.mnEditingList.Item(nTerminalNo) = Me.mnOriginalList.Item(nTerminalNo)
                End Select

            End If

            Me.ShowTerminalMark(nTerminalNo, bValid)

        Next

    End Sub

    #End Region

    #Region " Event Handlers "
    Private Sub chkPID_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkPID.CheckedChanged

        Me.pnlPID.Enabled = Me.chkPID.Checked

        ' Unticking resets the combo to 0, which releases its terminal.
        If Not chkPID.Checked Then
            Me.cmbPID.SelectedNo = 0
        End If

        UpdateValidity()

    End Sub

    Private Sub chkPIDC_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkPIDC.CheckedChanged

        Me.pnlPIDC.Enabled = Me.chkPIDC.Checked

        If Not chkPIDC.Checked Then
            Me.cmbPIDC.SelectedNo = 0
        End If

        UpdateValidity()

    End Sub

    Private Sub cmbPID_Selected(ByVal sender As Object, ByVal e As TerminalDropDownList.SelectedEventargs) Handles cmbPID.Selected

        If mbSelectProcessed Then Exit Sub

        mbSelectProcessed = True

        ' Picking 0 never clears the other combo. Picking a terminal the other combo already holds
        ' resets that other combo to 0, so one terminal cannot be both.
        If e.AfterNo > 0 And cmbPIDC.SelectedNo = e.AfterNo Then
            cmbPIDC.SelectedNo = 0
        End If

        ShowView()

        UpdateValidity()

        mbSelectProcessed = False

    End Sub

    Private Sub cmbPIDC_Selected(ByVal sender As Object, ByVal e As TerminalDropDownList.SelectedEventargs) Handles cmbPIDC.Selected

        If mbSelectProcessed Then Exit Sub

        mbSelectProcessed = True

        ' Mirrors cmbPID_Selected, with the roles of the two combos swapped.
        If e.AfterNo > 0 And cmbPID.SelectedNo = e.AfterNo Then
            cmbPID.SelectedNo = 0
        End If

        ShowView()

        UpdateValidity()

        mbSelectProcessed = False

    End Sub

#End Region

End Class
End Namespace
