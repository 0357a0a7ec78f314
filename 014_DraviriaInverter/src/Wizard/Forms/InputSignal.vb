' Drives an edit panel for seven intelligent input terminals, whose function selections are
' parameters C001 to C007, and seven paired load-signal-type dropdowns bound to C011 to C017. On
' load, InitIntelligent fills every dropdown from the stored user values and gives each terminal
' dropdown an exclusion list holding the values chosen on the other six terminals, skipping 255.
' Once mbInitialized is set, a selection change on any terminal rebuilds the other six lists from
' the live selections, writes all fourteen values back through UpdateParam and reloads the paired
' C01x dropdown. Each change also refreshes that terminal's mark view and a description label
' built from resource strings. Validity is recomputed through CheckParam after load and on every
' Validated event.
Imports System.Text

Namespace Wizard.Forms

    ''' <summary>
    ''' InputSignal
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Class InputSignal
        Inherits BaseEditControl

        ''' <summary>
        ''' Delete Array
        ''' </summary>
        Private moDeleteArray(6) As Object

        ''' <summary>
        ''' Control Initialize End Flag
        ''' </summary>
        Private mbInitialized As Boolean = False

        ''' <summary>
        ''' Terminal Number Constants
        ''' </summary>
        Private Class TermConst
            ''' <summary>
            ''' Terminal numbers used by every per-terminal helper: 1 to 7 become parameter IDs C001
            ''' to C007 through GetTerminalId and views trmInteView1 to trmInteView7 through
            ''' GetTerminalControl. NoTerm (0) matches no branch of SetExclusionList or
            ''' SetTermDropDown, so the first returns an empty list and the second does nothing.
            ''' </summary>
            Friend Const NoTerm As Integer = 0
            Friend Const Num1 As Integer = 1
            Friend Const Num2 As Integer = 2
            Friend Const Num3 As Integer = 3
            Friend Const Num4 As Integer = 4
            Friend Const Num5 As Integer = 5
            Friend Const Num6 As Integer = 6
            Friend Const Num7 As Integer = 7
        End Class

        ''' <summary>
        ''' Constructor
        ''' </summary>
        ''' <param name="oDataAccess">DataAccess obj</param>
        Public Sub New(ByVal oDataAccess As DataAccess)
            ' Passes the DataAccess object to the base before InitializeComponent creates the
            ' designer controls; nothing is filled here, because all population waits for the Load
            ' event.
            MyBase.New(oDataAccess)

            ' この呼び出しは、Windows フォーム デザイナで必要です。
            InitializeComponent()

        End Sub


        ''' <summary>
        ''' コントロール内パラメータのアップロード状況取得
        ''' </summary>
        ''' <returns>アップロード状況</returns>
        Public Overrides Property IsValidated() As Boolean
            Get
                ' The getter ignores the value stored by the setter and re-runs CheckParam on
                ' every read, so it reflects the fourteen dropdowns as they are now. CheckParam is
                ' called without its focus flag, so reading this property does not move focus.
                Return CheckParam()

            End Get

            Set(ByVal Value As Boolean)
                ' Only the base stores this value. UpdateValidity writes the CheckParam result
                ' here so the base class holds the latest outcome, even though reads in this class
                ' recompute it.
                MyBase.IsValidated = Value
            End Set
        End Property

        ''' <summary>
        ''' Control Load
        ''' </summary>
        ''' <param name="sender">イベントソース</param>
        ''' <param name="e">イベントパラメータ</param>
        Private Sub InputSignal_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
         Handles Me.Load

            ' Registers this control as the DataAccess object's edit control before
            ' InitIntelligent reads or loads any parameter.
            moDataAccess.EditControl = Me

            ' Layout is suspended while InitIntelligent sets seven labels and fills fourteen
            ' dropdowns. It is resumed with False, so no layout pass is forced straight
            ' afterwards.
            Me.SuspendLayout()

            Call InitIntelligent()

            Me.ResumeLayout(False)

            ' Runs after InitIntelligent so that the validity stored in the base reflects the
            ' freshly loaded dropdowns rather than their designer state.
            UpdateValidity()

        End Sub

        ''' <summary>
        ''' Event Procedure of Intelligent Input terminal #1 pcmbInteC001
        ''' </summary>
        ''' <param name="sender">イベントソース</param>
        ''' <param name="e">イベントパラメータ</param>
        Private Sub pcmbInteC001_SelectedIndexChanged(ByVal sender As System.Object, _
                                                      ByVal e As System.EventArgs) _
         Handles pcmbInteC001.SelectedIndexChanged

            'Paramter Change
            Dim dValue As Double = 0
            ' Handles a selection on terminal 1. The mark view and description label are refreshed
            ' in every case, including any change raised while InitIntelligent is still filling
            ' the dropdowns. The change spreads to the other terminals only once mbInitialized is
            ' True.
            Dim strMark As String = ""

            ' SelectedValue is held as a Double and passed through CInt, which rounds to the
            ' nearest integer and to even on a tie, so 2.5 becomes 2. The same integer keys both
            ' the mark lookup and the description.
            dValue = pcmbInteC001.SelectedValue
            ' The dropdown's own validity decides the view colour: a valid selection clears the
            ' background, and an invalid one paints the error colour.
            Call ShowTerminalMark(TermConst.Num1, CInt(dValue), pcmbInteC001.IsValidated)
            strMark = GetParam("C001").GetStringMark(CInt(dValue))
            Call ShowInteDescription(strMark)

            ' Prevents cascading during InitIntelligent. Before initialization finishes, a change
            ' only updates this terminal's display; it does not rebuild the other lists or write
            ' parameters.
            If mbInitialized = False Then
                Exit Sub
            End If

            ' Any exception in the rebuild is caught and discarded. The Finally block restores the
            ' default cursor whether the rebuild succeeds or fails.
            Try
                Me.Cursor = Cursors.WaitCursor

                'Intelligent Input terminal #2, 3, 4, 5, 6, 7 Update
                Dim oExclusionList As New List(Of Integer)

                ' Each neighbour gets a list of the values now selected on the six terminals other
                ' than itself, and that list includes terminal 1's new value. Example: if terminal
                ' 1 now holds 4, terminal 3 holds 9 and the rest hold 255, terminal 2's list is
                ' {4, 9}. SetTermDropDown then reloads terminal 2 with that list while its own
                ' change handler is detached.
                oExclusionList = SetExclusionList(TermConst.Num2, pcmbInteC002)
                Call SetTermDropDown(TermConst.Num2, oExclusionList)

                oExclusionList = SetExclusionList(TermConst.Num3, pcmbInteC003)
                Call SetTermDropDown(TermConst.Num3, oExclusionList)

                oExclusionList = SetExclusionList(TermConst.Num4, pcmbInteC004)
                Call SetTermDropDown(TermConst.Num4, oExclusionList)

                oExclusionList = SetExclusionList(TermConst.Num5, pcmbInteC005)
                Call SetTermDropDown(TermConst.Num5, oExclusionList)

                oExclusionList = SetExclusionList(TermConst.Num6, pcmbInteC006)
                Call SetTermDropDown(TermConst.Num6, oExclusionList)

                oExclusionList = SetExclusionList(TermConst.Num7, pcmbInteC007)
                Call SetTermDropDown(TermConst.Num7, oExclusionList)

                ' Runs only after all six neighbour dropdowns are rebuilt, so the fourteen values
                ' passed to SetValue are the selections left after the rebuild. The paired C011
                ' dropdown is then reloaded with ReadValue, after the write.
                Call UpdateParam()

                'LoadSigType Former Update
                pcmbInteC011.SetParam(GetParam("C011"), EnumValueKind.ReadValue, Nothing)
            Catch eX As Exception
            Finally
                Me.Cursor = Cursors.Default
            End Try

        End Sub


        ''' <summary>
        ''' Event Procedure of Intelligent Input terminal #2 pcmbInteC002
        ''' </summary>
        ''' <param name="sender">イベントソース</param>
        ''' <param name="e">イベントパラメータ</param>
        Private Sub pcmbInteC002_SelectedIndexChanged(ByVal sender As System.Object, _
                                                      ByVal e As System.EventArgs) _
         Handles pcmbInteC002.SelectedIndexChanged

            'Paramter Change
            Dim dValue As Double = 0
            ' Same sequence as the terminal 1 handler, applied to terminal 2. The display updates
            ' first; once initialized, terminals 1 and 3 to 7 are rebuilt, all values are written,
            ' and the paired C012 dropdown is reloaded.
            Dim strMark As String = ""

            dValue = pcmbInteC002.SelectedValue
            Call ShowTerminalMark(TermConst.Num2, CInt(dValue), pcmbInteC002.IsValidated)
            strMark = GetParam("C002").GetStringMark(CInt(dValue))
            Call ShowInteDescription(strMark)

            ' mbInitialized stays False throughout InitIntelligent, so a selection set while
            ' terminal 2 is being loaded stops here.
            If mbInitialized = False Then
                Exit Sub
            End If

            Try
                Me.Cursor = Cursors.WaitCursor

                'Intelligent Input terminal #1, 3, 4, 5, 6, 7 Update
                Dim oExclusionList As New List(Of Integer)

                ' Terminal 1 is rebuilt here too, because its list must now include terminal 2's
                ' new value. Each SetExclusionList call re-reads all seven current selections
                ' rather than reusing the previous list.
                oExclusionList = SetExclusionList(TermConst.Num1, pcmbInteC001)
                Call SetTermDropDown(TermConst.Num1, oExclusionList)

                oExclusionList = SetExclusionList(TermConst.Num3, pcmbInteC003)
                Call SetTermDropDown(TermConst.Num3, oExclusionList)

                oExclusionList = SetExclusionList(TermConst.Num4, pcmbInteC004)
                Call SetTermDropDown(TermConst.Num4, oExclusionList)

                oExclusionList = SetExclusionList(TermConst.Num5, pcmbInteC005)
                Call SetTermDropDown(TermConst.Num5, oExclusionList)

                oExclusionList = SetExclusionList(TermConst.Num6, pcmbInteC006)
                Call SetTermDropDown(TermConst.Num6, oExclusionList)

                oExclusionList = SetExclusionList(TermConst.Num7, pcmbInteC007)
                Call SetTermDropDown(TermConst.Num7, oExclusionList)

                Call UpdateParam()

                'LoadSigType Former Update
                pcmbInteC012.SetParam(GetParam("C012"), EnumValueKind.ReadValue, Nothing)
            Catch eX As Exception
            Finally
                Me.Cursor = Cursors.Default
            End Try

        End Sub


        ''' <summary>
        ''' Event Procedure of Intelligent Input terminal #3 pcmbInteC003
        ''' </summary>
        ''' <param name="sender">イベントソース</param>
        ''' <param name="e">イベントパラメータ</param>
        Private Sub pcmbInteC003_SelectedIndexChanged(ByVal sender As System.Object, _
                                                      ByVal e As System.EventArgs) _
         Handles pcmbInteC003.SelectedIndexChanged

            ' Terminal 3 version of the same handler. It differs only in the terminal number,
            ' parameter C003, the six neighbours rebuilt (1, 2, 4, 5, 6, 7) and the paired C013
            ' dropdown reloaded at the end.
            Dim dValue As Double = 0
            Dim strMark As String = ""

            dValue = pcmbInteC003.SelectedValue
            Call ShowTerminalMark(TermConst.Num3, CInt(dValue), pcmbInteC003.IsValidated)
            ' GetStringMark receives the integer form of the selection. An empty mark leaves the
            ' description showing only the title line, because GetInputSigText returns an empty
            ' string for it.
            strMark = GetParam("C003").GetStringMark(CInt(dValue))
            Call ShowInteDescription(strMark)

            If mbInitialized = False Then
                Exit Sub
            End If

            Try
                Me.Cursor = Cursors.WaitCursor

                'Intelligent Input terminal #1, 2, 4, 5, 6, 7 Update
                Dim oExclusionList As New List(Of Integer)

                oExclusionList = SetExclusionList(TermConst.Num1, pcmbInteC001)
                Call SetTermDropDown(TermConst.Num1, oExclusionList)

                oExclusionList = SetExclusionList(TermConst.Num2, pcmbInteC002)
                Call SetTermDropDown(TermConst.Num2, oExclusionList)

                oExclusionList = SetExclusionList(TermConst.Num4, pcmbInteC004)
                Call SetTermDropDown(TermConst.Num4, oExclusionList)

                oExclusionList = SetExclusionList(TermConst.Num5, pcmbInteC005)
                Call SetTermDropDown(TermConst.Num5, oExclusionList)

                oExclusionList = SetExclusionList(TermConst.Num6, pcmbInteC006)
                Call SetTermDropDown(TermConst.Num6, oExclusionList)

                oExclusionList = SetExclusionList(TermConst.Num7, pcmbInteC007)
                Call SetTermDropDown(TermConst.Num7, oExclusionList)

                ' A change on terminal 3 also rewrites C001 through C017, not just C003, because
                ' UpdateParam always writes all fourteen dropdowns.
                Call UpdateParam()

                'LoadSigType Former Update
                pcmbInteC013.SetParam(GetParam("C013"), EnumValueKind.ReadValue, Nothing)
            Catch eX As Exception
            Finally
                Me.Cursor = Cursors.Default
            End Try

        End Sub


        ''' <summary>
        ''' Event Procedure of Intelligent Input terminal #4 pcmbInteC004
        ''' </summary>
        ''' <param name="sender">イベントソース</param>
        ''' <param name="e">イベントパラメータ</param>
        Private Sub pcmbInteC004_SelectedIndexChanged(ByVal sender As System.Object, _
                                                      ByVal e As System.EventArgs) _
         Handles pcmbInteC004.SelectedIndexChanged

            'Paramter Change
            Dim dValue As Double = 0
            ' Handler for terminal 4, following the same two phases as the others: the display is
            ' always refreshed, and the neighbour rebuild and parameter write run only once
            ' initialized. The reload at the end targets C014.
            Dim strMark As String = ""

            dValue = pcmbInteC004.SelectedValue
            Call ShowTerminalMark(TermConst.Num4, CInt(dValue), pcmbInteC004.IsValidated)
            strMark = GetParam("C004").GetStringMark(CInt(dValue))
            Call ShowInteDescription(strMark)

            If mbInitialized = False Then
                Exit Sub
            End If

            Try
                Me.Cursor = Cursors.WaitCursor

                'Intelligent Input terminal #1, 2, 3, 5, 6, 7 Update
                Dim oExclusionList As New List(Of Integer)

                oExclusionList = SetExclusionList(TermConst.Num1, pcmbInteC001)
                Call SetTermDropDown(TermConst.Num1, oExclusionList)

                oExclusionList = SetExclusionList(TermConst.Num2, pcmbInteC002)
                Call SetTermDropDown(TermConst.Num2, oExclusionList)

                oExclusionList = SetExclusionList(TermConst.Num3, pcmbInteC003)
                Call SetTermDropDown(TermConst.Num3, oExclusionList)

                oExclusionList = SetExclusionList(TermConst.Num5, pcmbInteC005)
                Call SetTermDropDown(TermConst.Num5, oExclusionList)

                oExclusionList = SetExclusionList(TermConst.Num6, pcmbInteC006)
                Call SetTermDropDown(TermConst.Num6, oExclusionList)

                oExclusionList = SetExclusionList(TermConst.Num7, pcmbInteC007)
                Call SetTermDropDown(TermConst.Num7, oExclusionList)

                ' Runs after the six rebuilds, so the values written for terminals 1 to 3 and 5 to
                ' 7 are the ones their reloaded dropdowns now hold.
                Call UpdateParam()

                'LoadSigType Former Update
                pcmbInteC014.SetParam(GetParam("C014"), EnumValueKind.ReadValue, Nothing)
            Catch eX As Exception
            Finally
                Me.Cursor = Cursors.Default
            End Try

        End Sub

        ''' <summary>
        ''' Event Procedure of Intelligent Input terminal #5 pcmbInteC005
        ''' </summary>
        ''' <param name="sender">イベントソース</param>
        ''' <param name="e">イベントパラメータ</param>
        Private Sub pcmbInteC005_SelectedIndexChanged(ByVal sender As System.Object, _
                                                      ByVal e As System.EventArgs) _
         Handles pcmbInteC005.SelectedIndexChanged

            'Paramter Change
            Dim dValue As Double = 0
            ' Terminal 5 handler. Apart from the terminal number and C005, it differs from the
            ' others only in which six neighbours are rebuilt (1 to 4, 6, 7) and in reloading C015
            ' once the values are written.
            Dim strMark As String = ""

            dValue = pcmbInteC005.SelectedValue
            Call ShowTerminalMark(TermConst.Num5, CInt(dValue), pcmbInteC005.IsValidated)
            strMark = GetParam("C005").GetStringMark(CInt(dValue))
            Call ShowInteDescription(strMark)

            ' As in the other handlers, the early exit comes after the display refresh, so the
            ' mark and description are current even while initialization is running.
            If mbInitialized = False Then
                Exit Sub
            End If

            Try
                Me.Cursor = Cursors.WaitCursor

                'Intelligent Input terminal #1, 2, 3, 4, 6, 7 Update
                Dim oExclusionList As New List(Of Integer)

                oExclusionList = SetExclusionList(TermConst.Num1, pcmbInteC001)
                Call SetTermDropDown(TermConst.Num1, oExclusionList)

                oExclusionList = SetExclusionList(TermConst.Num2, pcmbInteC002)
                Call SetTermDropDown(TermConst.Num2, oExclusionList)

                oExclusionList = SetExclusionList(TermConst.Num3, pcmbInteC003)
                Call SetTermDropDown(TermConst.Num3, oExclusionList)

                oExclusionList = SetExclusionList(TermConst.Num4, pcmbInteC004)
                Call SetTermDropDown(TermConst.Num4, oExclusionList)

                oExclusionList = SetExclusionList(TermConst.Num6, pcmbInteC006)
                Call SetTermDropDown(TermConst.Num6, oExclusionList)

                oExclusionList = SetExclusionList(TermConst.Num7, pcmbInteC007)
                Call SetTermDropDown(TermConst.Num7, oExclusionList)

                ' All six rebuilds must finish before this write, because SetValue takes each
                ' dropdown's SelectedValue as it stands at that moment.
                Call UpdateParam()

                'LoadSigType Former Update
                pcmbInteC015.SetParam(GetParam("C015"), EnumValueKind.ReadValue, Nothing)
            Catch eX As Exception
            Finally
                Me.Cursor = Cursors.Default
            End Try

        End Sub

        ''' <summary>
        ''' Event Procedure of Intelligent Input terminal #6 pcmbInteC006
        ''' </summary>
        ''' <param name="sender">イベントソース</param>
        ''' <param name="e">イベントパラメータ</param>
        Private Sub pcmbInteC006_SelectedIndexChanged(ByVal sender As System.Object, _
                                                      ByVal e As System.EventArgs) _
         Handles pcmbInteC006.SelectedIndexChanged

            'Paramter Change
            Dim dValue As Double = 0
            ' Terminal 6 handler: refreshes the display for C006, then, once initialized, rebuilds
            ' terminals 1 to 5 and 7, writes all values and reloads C016.
            Dim strMark As String = ""

            dValue = pcmbInteC006.SelectedValue
            ' bValid comes from the terminal 6 dropdown's IsValidated, read after the selection
            ' has changed.
            Call ShowTerminalMark(TermConst.Num6, CInt(dValue), pcmbInteC006.IsValidated)
            strMark = GetParam("C006").GetStringMark(CInt(dValue))
            Call ShowInteDescription(strMark)

            If mbInitialized = False Then
                Exit Sub
            End If

            ' The wait cursor covers six dropdown reloads and fourteen writes. The Finally block
            ' resets it even when the Catch absorbs an exception.
            Try
                Me.Cursor = Cursors.WaitCursor

                'Intelligent Input terminal #1, 2, 3, 4, 5, 7 Update
                Dim oExclusionList As New List(Of Integer)

                oExclusionList = SetExclusionList(TermConst.Num1, pcmbInteC001)
                Call SetTermDropDown(TermConst.Num1, oExclusionList)

                oExclusionList = SetExclusionList(TermConst.Num2, pcmbInteC002)
                Call SetTermDropDown(TermConst.Num2, oExclusionList)

                oExclusionList = SetExclusionList(TermConst.Num3, pcmbInteC003)
                Call SetTermDropDown(TermConst.Num3, oExclusionList)

                oExclusionList = SetExclusionList(TermConst.Num4, pcmbInteC004)
                Call SetTermDropDown(TermConst.Num4, oExclusionList)

                oExclusionList = SetExclusionList(TermConst.Num5, pcmbInteC005)
                Call SetTermDropDown(TermConst.Num5, oExclusionList)

                oExclusionList = SetExclusionList(TermConst.Num7, pcmbInteC007)
                Call SetTermDropDown(TermConst.Num7, oExclusionList)

                Call UpdateParam()

                'LoadSigType Former Update
                pcmbInteC016.SetParam(GetParam("C016"), EnumValueKind.ReadValue, Nothing)
            Catch eX As Exception
            Finally
                Me.Cursor = Cursors.Default
            End Try

        End Sub

        ''' <summary>
        ''' Event Procedure of Intelligent Input terminal #7 pcmbInteC007
        ''' </summary>
        ''' <param name="sender">イベントソース</param>
        ''' <param name="e">イベントパラメータ</param>
        Private Sub pcmbInteC007_SelectedIndexChanged(ByVal sender As System.Object, _
                                                      ByVal e As System.EventArgs) _
         Handles pcmbInteC007.SelectedIndexChanged

            'Paramter Change
            Dim dValue As Double = 0
            ' Terminal 7 handler, the last of seven near-identical ones. A change to the rebuild
            ' logic has to be made in all seven, and also in InitIntelligent, which builds the
            ' same lists from stored values.
            Dim strMark As String = ""

            dValue = pcmbInteC007.SelectedValue
            Call ShowTerminalMark(TermConst.Num7, CInt(dValue), pcmbInteC007.IsValidated)
            strMark = GetParam("C007").GetStringMark(CInt(dValue))
            Call ShowInteDescription(strMark)

            If mbInitialized = False Then
                Exit Sub
            End If

            Try
                Me.Cursor = Cursors.WaitCursor

                'Intelligent Input terminal #1, 2, 3, 4, 5, 6 Update
                Dim oExclusionList As New List(Of Integer)

                ' Terminal 7 has no neighbour after it, so terminals 1 to 6 are rebuilt in
                ' ascending order.
                oExclusionList = SetExclusionList(TermConst.Num1, pcmbInteC001)
                Call SetTermDropDown(TermConst.Num1, oExclusionList)

                oExclusionList = SetExclusionList(TermConst.Num2, pcmbInteC002)
                Call SetTermDropDown(TermConst.Num2, oExclusionList)

                oExclusionList = SetExclusionList(TermConst.Num3, pcmbInteC003)
                Call SetTermDropDown(TermConst.Num3, oExclusionList)

                oExclusionList = SetExclusionList(TermConst.Num4, pcmbInteC004)
                Call SetTermDropDown(TermConst.Num4, oExclusionList)

                oExclusionList = SetExclusionList(TermConst.Num5, pcmbInteC005)
                Call SetTermDropDown(TermConst.Num5, oExclusionList)

                oExclusionList = SetExclusionList(TermConst.Num6, pcmbInteC006)
                Call SetTermDropDown(TermConst.Num6, oExclusionList)

                ' Writes C011 to C017 and then C001 to C007; the C017 reload follows the write.
                Call UpdateParam()

                'LoadSigType Former Update
                pcmbInteC017.SetParam(GetParam("C017"), EnumValueKind.ReadValue, Nothing)
            Catch eX As Exception
            Finally
                Me.Cursor = Cursors.Default
            End Try

        End Sub

        ''' <summary>
        ''' Event Procedure of Intelligent Input terminal Enter
        ''' </summary>
        ''' <param name="sender">イベントソース</param>
        ''' <param name="e">イベントパラメータ</param>
        Private Sub pcmbInte_Enter(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs) _
         Handles pcmbInteC001.Enter, pcmbInteC002.Enter, pcmbInteC003.Enter, pcmbInteC004.Enter, _
                 pcmbInteC005.Enter, pcmbInteC006.Enter, pcmbInteC007.Enter

            ' Shared by the seven terminal dropdowns, so moving focus into one shows the
            ' description for its current selection, the same text its SelectedIndexChanged
            ' handler shows. DirectCast throws for a sender of another type, so the check below
            ' only stops a Nothing sender.
            Dim pcmbInte As Controls.ParamDropDownList = DirectCast(sender, Controls.ParamDropDownList)
            If IsNothing(pcmbInte) Then
                Exit Sub
            End If

            Dim dValue As Double = pcmbInte.SelectedValue
            Dim strMark As String = ""

            ' The parameter comes from the dropdown itself, so one handler serves all seven
            ' terminals without mapping the sender to an ID.
            strMark = pcmbInte.GetParam().GetStringMark(CInt(dValue))
            Call ShowInteDescription(strMark)
        End Sub

        ''' <summary>
        ''' Event Procedure of Intelligent Input terminal Validated
        ''' </summary>
        ''' <param name="sender">イベントソース</param>
        ''' <param name="e">イベントパラメータ</param>
        Private Sub pcmbInte_Validated(ByVal sender As System.Object, _
                                       ByVal e As System.EventArgs) _
         Handles pcmbInteC001.Validated, pcmbInteC002.Validated, pcmbInteC003.Validated, pcmbInteC004.Validated, _
                 pcmbInteC005.Validated, pcmbInteC006.Validated, pcmbInteC007.Validated, _
                 pcmbInteC011.Validated, pcmbInteC012.Validated, pcmbInteC013.Validated, pcmbInteC014.Validated, _
                 pcmbInteC015.Validated, pcmbInteC016.Validated, pcmbInteC017.Validated

            ' All fourteen dropdowns share this handler, so leaving any one of them re-runs
            ' CheckParam over the whole panel and stores the result through IsValidated.
            UpdateValidity()

        End Sub

        ''' <summary>
        '''  Update Param
        ''' </summary>
        Public Overrides Function UpdateParam() As Boolean

            'Load signal type(former) C011 - C017
            SetValue("C011", pcmbInteC011.SelectedValue)
            ' Copies each dropdown's SelectedValue into its parameter through SetValue,
            ' load-signal types C011 to C017 first and terminal functions C001 to C007 second. The
            ' terminal handlers call it after rebuilding the neighbour lists.
            SetValue("C012", pcmbInteC012.SelectedValue)
            SetValue("C013", pcmbInteC013.SelectedValue)
            SetValue("C014", pcmbInteC014.SelectedValue)
            SetValue("C015", pcmbInteC015.SelectedValue)
            SetValue("C016", pcmbInteC016.SelectedValue)
            SetValue("C017", pcmbInteC017.SelectedValue)

            'Intelligent Input Terminal Function Selection C001 as 1 - 7
            SetValue("C001", pcmbInteC001.SelectedValue)
            SetValue("C002", pcmbInteC002.SelectedValue)
            SetValue("C003", pcmbInteC003.SelectedValue)
            SetValue("C004", pcmbInteC004.SelectedValue)
            SetValue("C005", pcmbInteC005.SelectedValue)
            SetValue("C006", pcmbInteC006.SelectedValue)
            SetValue("C007", pcmbInteC007.SelectedValue)

            ' The return value carries no check result and is True on every call; validity is
            ' tracked separately by CheckParam.
            Return True
        End Function


        ''' <summary> Process parameter having changed on the DataAccess object.</summary>
        ''' <param name="e">The event arguments.</param>
        Public Overrides Sub ParamChanged(ByVal e As ParamChangedEventArgs)
        End Sub


        ''' <summary>
        ''' Init Intelligent Input
        ''' </summary>
        Private Sub InitIntelligent()

            ' The panel is hidden while the dropdowns are filled and made visible again at the
            ' end, so intermediate states are not shown.
            Me.Visible = False

            ' Cleared first, so any SelectedIndexChanged raised by the SetParam calls below stops
            ' after the display update and does not rebuild neighbours or write parameters.
            mbInitialized = False

            'Intelligent Input Terminal Function Selection C001 as 1 - 7
            lblInteC001Name.Text = GetParam("C001").GetNameLabel()
            ' Each terminal's name label is taken from its own parameter's GetNameLabel, so the
            ' label text follows the parameter table rather than the designer.
            lblInteC002Name.Text = GetParam("C002").GetNameLabel()
            lblInteC003Name.Text = GetParam("C003").GetNameLabel()
            lblInteC004Name.Text = GetParam("C004").GetNameLabel()
            lblInteC005Name.Text = GetParam("C005").GetNameLabel()
            lblInteC006Name.Text = GetParam("C006").GetNameLabel()
            lblInteC007Name.Text = GetParam("C007").GetNameLabel()

            'Load signal type(former) C011 - C017
            pcmbInteC011.SetParam(GetParam("C011"), EnumValueKind.UserValue, Nothing)
            ' The C011 to C017 dropdowns are loaded from UserValue with Nothing as the list, so
            ' they receive no exclusion list.
            pcmbInteC012.SetParam(GetParam("C012"), EnumValueKind.UserValue, Nothing)
            pcmbInteC013.SetParam(GetParam("C013"), EnumValueKind.UserValue, Nothing)
            pcmbInteC014.SetParam(GetParam("C014"), EnumValueKind.UserValue, Nothing)
            pcmbInteC015.SetParam(GetParam("C015"), EnumValueKind.UserValue, Nothing)
            pcmbInteC016.SetParam(GetParam("C016"), EnumValueKind.UserValue, Nothing)
            pcmbInteC017.SetParam(GetParam("C017"), EnumValueKind.UserValue, Nothing)

            'Get Intelligent Input Terminal Function Set
            Dim dValue1 As Double = GetParam("C001").UserValue
            ' The initial lists are built from each parameter's stored UserValue, not from the
            ' dropdowns, because the terminal dropdowns have not been filled at this point. Later
            ' rebuilds in SetExclusionList use the live SelectedValue instead.
            Dim dValue2 As Double = GetParam("C002").UserValue
            Dim dValue3 As Double = GetParam("C003").UserValue
            Dim dValue4 As Double = GetParam("C004").UserValue
            Dim dValue5 As Double = GetParam("C005").UserValue
            Dim dValue6 As Double = GetParam("C006").UserValue
            Dim dValue7 As Double = GetParam("C007").UserValue

            'Intelligent Input Terminal Function Selection C001 as 1

            Dim oExclusionList As New List(Of Integer)
            ' One list object is cleared and refilled for each of the seven terminals; for
            ' terminal 1 it receives the values of terminals 2 to 7.
            oExclusionList.Clear()

            ' A value of 255 is not added. Example: stored values 1=2, 2=255, 3=6, 4=6, 5=255,
            ' 6=255, 7=255 give terminal 1 the list {6, 6}; duplicates are kept and 255 entries
            ' are dropped.
            If dValue2 <> 255 Then
                oExclusionList.Add(CInt(dValue2))
            End If

            If dValue3 <> 255 Then
                oExclusionList.Add(CInt(dValue3))
            End If

            If dValue4 <> 255 Then
                oExclusionList.Add(CInt(dValue4))
            End If

            If dValue5 <> 255 Then
                oExclusionList.Add(CInt(dValue5))
            End If

            If dValue6 <> 255 Then
                oExclusionList.Add(CInt(dValue6))
            End If

            If dValue7 <> 255 Then
                oExclusionList.Add(CInt(dValue7))
            End If

            ' Terminal 1 is filled from its UserValue with the list just built. The same pattern
            ' repeats for terminals 2 to 7, and each list leaves out that terminal's own value.
            pcmbInteC001.SetParam(GetParam("C001"), EnumValueKind.UserValue, oExclusionList)

            'Intelligent Input Terminal Function Selection C002 as 2

            oExclusionList.Clear()

            If dValue1 <> 255 Then
                oExclusionList.Add(CInt(dValue1))
            End If

            If dValue3 <> 255 Then
                oExclusionList.Add(CInt(dValue3))
            End If

            If dValue4 <> 255 Then
                oExclusionList.Add(CInt(dValue4))
            End If

            If dValue5 <> 255 Then
                oExclusionList.Add(CInt(dValue5))
            End If

            If dValue6 <> 255 Then
                oExclusionList.Add(CInt(dValue6))
            End If

            If dValue7 <> 255 Then
                oExclusionList.Add(CInt(dValue7))
            End If

            pcmbInteC002.SetParam(GetParam("C002"), EnumValueKind.UserValue, oExclusionList)

            'Intelligent Input Terminal Function Selection C003 as 3

            oExclusionList.Clear()

            If dValue1 <> 255 Then
                oExclusionList.Add(CInt(dValue1))
            End If

            If dValue2 <> 255 Then
                oExclusionList.Add(CInt(dValue2))
            End If

            If dValue4 <> 255 Then
                oExclusionList.Add(CInt(dValue4))
            End If

            If dValue5 <> 255 Then
                oExclusionList.Add(CInt(dValue5))
            End If

            If dValue6 <> 255 Then
                oExclusionList.Add(CInt(dValue6))
            End If

            If dValue7 <> 255 Then
                oExclusionList.Add(CInt(dValue7))
            End If

            pcmbInteC003.SetParam(GetParam("C003"), EnumValueKind.UserValue, oExclusionList)

            'Intelligent Input Terminal Function Selection C004 as 4

            oExclusionList.Clear()

            If dValue1 <> 255 Then
                oExclusionList.Add(CInt(dValue1))
            End If

            If dValue2 <> 255 Then
                oExclusionList.Add(CInt(dValue2))
            End If

            If dValue3 <> 255 Then
                oExclusionList.Add(CInt(dValue3))
            End If

            If dValue5 <> 255 Then
                oExclusionList.Add(CInt(dValue5))
            End If

            If dValue6 <> 255 Then
                oExclusionList.Add(CInt(dValue6))
            End If

            If dValue7 <> 255 Then
                oExclusionList.Add(CInt(dValue7))
            End If

            pcmbInteC004.SetParam(GetParam("C004"), EnumValueKind.UserValue, oExclusionList)


            'Intelligent Input Terminal Function Selection C005 as 5

            oExclusionList.Clear()

            If dValue1 <> 255 Then
                oExclusionList.Add(CInt(dValue1))
            End If

            If dValue2 <> 255 Then
                oExclusionList.Add(CInt(dValue2))
            End If

            If dValue3 <> 255 Then
                oExclusionList.Add(CInt(dValue3))
            End If

            If dValue4 <> 255 Then
                oExclusionList.Add(CInt(dValue4))
            End If

            If dValue6 <> 255 Then
                oExclusionList.Add(CInt(dValue6))
            End If

            If dValue7 <> 255 Then
                oExclusionList.Add(CInt(dValue7))
            End If

            pcmbInteC005.SetParam(GetParam("C005"), EnumValueKind.UserValue, oExclusionList)

            'Intelligent Input Terminal Function Selection C006 as 6

            oExclusionList.Clear()

            If dValue1 <> 255 Then
                oExclusionList.Add(CInt(dValue1))
            End If

            If dValue2 <> 255 Then
                oExclusionList.Add(CInt(dValue2))
            End If

            If dValue3 <> 255 Then
                oExclusionList.Add(CInt(dValue3))
            End If

            If dValue4 <> 255 Then
                oExclusionList.Add(CInt(dValue4))
            End If

            If dValue5 <> 255 Then
                oExclusionList.Add(CInt(dValue5))
            End If

            If dValue7 <> 255 Then
                oExclusionList.Add(CInt(dValue7))
            End If

            pcmbInteC006.SetParam(GetParam("C006"), EnumValueKind.UserValue, oExclusionList)

            'Intelligent Input Terminal Function Selection C007 as 7

            oExclusionList.Clear()

            If dValue1 <> 255 Then
                oExclusionList.Add(CInt(dValue1))
            End If

            If dValue2 <> 255 Then
                oExclusionList.Add(CInt(dValue2))
            End If

            If dValue3 <> 255 Then
                oExclusionList.Add(CInt(dValue3))
            End If

            If dValue4 <> 255 Then
                oExclusionList.Add(CInt(dValue4))
            End If

            If dValue5 <> 255 Then
                oExclusionList.Add(CInt(dValue5))
            End If

            If dValue6 <> 255 Then
                oExclusionList.Add(CInt(dValue6))
            End If

            pcmbInteC007.SetParam(GetParam("C007"), EnumValueKind.UserValue, oExclusionList)

            ' After loading, each terminal whose dropdown reports itself invalid has its view
            ' painted in the error colour, with -1 passed in place of a selection for the mark
            ' lookup. This block does not touch valid terminals.
            If pcmbInteC001.IsValidated = False Then
                Call ShowTerminalMark(TermConst.Num1, -1, pcmbInteC001.IsValidated)
            End If

            If pcmbInteC002.IsValidated = False Then
                Call ShowTerminalMark(TermConst.Num2, -1, pcmbInteC002.IsValidated)
            End If

            If pcmbInteC003.IsValidated = False Then
                Call ShowTerminalMark(TermConst.Num3, -1, pcmbInteC003.IsValidated)
            End If

            If pcmbInteC004.IsValidated = False Then
                Call ShowTerminalMark(TermConst.Num4, -1, pcmbInteC004.IsValidated)
            End If

            If pcmbInteC005.IsValidated = False Then
                Call ShowTerminalMark(TermConst.Num5, -1, pcmbInteC005.IsValidated)
            End If

            If pcmbInteC006.IsValidated = False Then
                Call ShowTerminalMark(TermConst.Num6, -1, pcmbInteC006.IsValidated)
            End If

            If pcmbInteC007.IsValidated = False Then
                Call ShowTerminalMark(TermConst.Num7, -1, pcmbInteC007.IsValidated)
            End If

            ' Set only after every dropdown is filled. From here on, the SelectedIndexChanged
            ' handlers rebuild neighbours and write parameters.
            mbInitialized = True
            Me.Visible = True

            ' Focus starts on terminal 1. If focus is taken, its Enter handler shows terminal 1's
            ' description.
            pcmbInteC001.Focus()
        End Sub

        ''' <summary>
        ''' Update Validity
        ''' </summary>
        Private Sub UpdateValidity()
            ' Stores the current CheckParam result through the IsValidated setter, which hands it
            ' to the base class.
            IsValidated = CheckParam()
        End Sub

        ''' <summary>
        ''' Check Param
        ''' </summary>
        ''' <param name="bFocus">Focus</param>
        ''' <returns>Validity</returns>
        Private Function CheckParam(Optional ByVal bFocus As Boolean = False) As Boolean

            'Intelligent Input Terminal Function Selection C001 as 1

            If Not pcmbInteC001.IsValidated Then
                ' Checks run in a fixed order, terminals 1 to 7 and then C011 to C017, and stop at
                ' the first invalid dropdown. With bFocus True, that dropdown also receives focus.
                ' Example: if terminals 3 and 5 are both invalid, False is returned and only
                ' terminal 3 is focused.
                If bFocus Then
                    pcmbInteC001.Focus()
                End If
                Return False
            End If

            'Intelligent Input Terminal Function Selection C002 as 2

            If Not pcmbInteC002.IsValidated Then
                If bFocus Then
                    pcmbInteC002.Focus()
                End If
                Return False
            End If

            'Intelligent Input Terminal Function Selection C003 as 3

            If Not pcmbInteC003.IsValidated Then
                If bFocus Then
                    pcmbInteC003.Focus()
                End If
                Return False
            End If

            'Intelligent Input Terminal Function Selection C004 as 4

            If Not pcmbInteC004.IsValidated Then
                If bFocus Then
                    pcmbInteC004.Focus()
                End If
                Return False
            End If

            'Intelligent Input Terminal Function Selection C005 as 5

            If Not pcmbInteC005.IsValidated Then
                If bFocus Then
                    pcmbInteC005.Focus()
                End If
                Return False
            End If

            'Intelligent Input Terminal Function Selection C006 as 6

            If Not pcmbInteC006.IsValidated Then
                If bFocus Then
                    pcmbInteC006.Focus()
                End If
                Return False
            End If

            'Intelligent Input Terminal Function Selection C007 as 7

            If Not pcmbInteC007.IsValidated Then
                If bFocus Then
                    pcmbInteC007.Focus()
                End If
                Return False
            End If

            'Load signal type(former) C011
            If Not pcmbInteC011.IsValidated Then
                If bFocus Then
                    pcmbInteC011.Focus()
                End If
                Return False
            End If

            'Load signal type(former) C012
            If Not pcmbInteC012.IsValidated Then
                If bFocus Then
                    pcmbInteC012.Focus()
                End If
                Return False
            End If

            'Load signal type(former) C013
            If Not pcmbInteC013.IsValidated Then
                If bFocus Then
                    pcmbInteC013.Focus()
                End If
                Return False
            End If

            'Load signal type(former) C014
            If Not pcmbInteC014.IsValidated Then
                If bFocus Then
                    pcmbInteC014.Focus()
                End If
                Return False
            End If

            'Load signal type(former) C015
            If Not pcmbInteC015.IsValidated Then
                If bFocus Then
                    pcmbInteC015.Focus()
                End If
                Return False
            End If

            'Load signal type(former) C016
            If Not pcmbInteC016.IsValidated Then
                If bFocus Then
                    pcmbInteC016.Focus()
                End If
                Return False
            End If

            'Load signal type(former) C017
            If Not pcmbInteC017.IsValidated Then
                If bFocus Then
                    pcmbInteC017.Focus()
                End If
                Return False
            End If

            ' Reached only when all fourteen dropdowns report themselves validated.
            Return True

        End Function

        ''' <summary>
        ''' 排他リストセット
        ''' </summary>
        ''' <param name="iTerm">入力端子No</param>
        ''' <param name="oDropDown">パラメータ操作コントロール</param>
        ''' <returns>排他リスト</returns>
        Private Function SetExclusionList(ByVal iTerm As Integer, ByVal oDropDown As Controls.ParamDropDownList) _
                                        As List(Of Integer)
            ' Builds the list for terminal iTerm from the live SelectedValue of the other six
            ' terminal dropdowns, in ascending terminal order and skipping 255. A new list is made
            ' on each call, and a number outside 1 to 7 yields an empty list.
            Dim dValue1 As Double
            Dim dValue2 As Double
            Dim dValue3 As Double
            Dim dValue4 As Double
            Dim dValue5 As Double
            Dim dValue6 As Double
            Dim dValue7 As Double

            Dim oExclusionList As New List(Of Integer)

            ' All seven selections are read although each branch uses six, so the selection of
            ' iTerm itself is read but not added.
            dValue1 = pcmbInteC001.SelectedValue
            dValue2 = pcmbInteC002.SelectedValue
            dValue3 = pcmbInteC003.SelectedValue
            dValue4 = pcmbInteC004.SelectedValue
            dValue5 = pcmbInteC005.SelectedValue
            dValue6 = pcmbInteC006.SelectedValue
            dValue7 = pcmbInteC007.SelectedValue

            ' Example for terminal 4: selections 1=3, 2=255, 3=8, 5=12, 6=255, 7=3 give {3, 8, 12,
            ' 3}. Terminal 4's own selection is left out, the 255 values are skipped, and the
            ' repeated 3 appears twice.
            If iTerm = TermConst.Num1 Then
                'Intelligent Input terminal #1
                If dValue2 <> 255 Then
                    oExclusionList.Add(CInt(dValue2))
                End If

                If dValue3 <> 255 Then
                    oExclusionList.Add(CInt(dValue3))
                End If

                If dValue4 <> 255 Then
                    oExclusionList.Add(CInt(dValue4))
                End If

                If dValue5 <> 255 Then
                    oExclusionList.Add(CInt(dValue5))
                End If

                If dValue6 <> 255 Then
                    oExclusionList.Add(CInt(dValue6))
                End If

                If dValue7 <> 255 Then
                    oExclusionList.Add(CInt(dValue7))
                End If

            ElseIf iTerm = TermConst.Num2 Then
                'Intelligent Input terminal #2
                If dValue1 <> 255 Then
                    oExclusionList.Add(CInt(dValue1))
                End If

                If dValue3 <> 255 Then
                    oExclusionList.Add(CInt(dValue3))
                End If

                If dValue4 <> 255 Then
                    oExclusionList.Add(CInt(dValue4))
                End If

                If dValue5 <> 255 Then
                    oExclusionList.Add(CInt(dValue5))
                End If

                If dValue6 <> 255 Then
                    oExclusionList.Add(CInt(dValue6))
                End If

                If dValue7 <> 255 Then
                    oExclusionList.Add(CInt(dValue7))
                End If

            ElseIf iTerm = TermConst.Num3 Then
                'Intelligent Input terminal #3
                If dValue1 <> 255 Then
                    oExclusionList.Add(CInt(dValue1))
                End If

                If dValue2 <> 255 Then
                    oExclusionList.Add(CInt(dValue2))
                End If

                If dValue4 <> 255 Then
                    oExclusionList.Add(CInt(dValue4))
                End If

                If dValue5 <> 255 Then
                    oExclusionList.Add(CInt(dValue5))
                End If

                If dValue6 <> 255 Then
                    oExclusionList.Add(CInt(dValue6))
                End If

                If dValue7 <> 255 Then
                    oExclusionList.Add(CInt(dValue7))
                End If

            ElseIf iTerm = TermConst.Num4 Then
                'Intelligent Input terminal #4
                If dValue1 <> 255 Then
                    oExclusionList.Add(CInt(dValue1))
                End If

                If dValue2 <> 255 Then
                    oExclusionList.Add(CInt(dValue2))
                End If

                If dValue3 <> 255 Then
                    oExclusionList.Add(CInt(dValue3))
                End If

                If dValue5 <> 255 Then
                    oExclusionList.Add(CInt(dValue5))
                End If

                If dValue6 <> 255 Then
                    oExclusionList.Add(CInt(dValue6))
                End If

                If dValue7 <> 255 Then
                    oExclusionList.Add(CInt(dValue7))
                End If

            ElseIf iTerm = TermConst.Num5 Then
                'Intelligent Input terminal #5
                If dValue1 <> 255 Then
                    oExclusionList.Add(CInt(dValue1))
                End If

                If dValue2 <> 255 Then
                    oExclusionList.Add(CInt(dValue2))
                End If

                If dValue3 <> 255 Then
                    oExclusionList.Add(CInt(dValue3))
                End If

                If dValue4 <> 255 Then
                    oExclusionList.Add(CInt(dValue4))
                End If

                If dValue6 <> 255 Then
                    oExclusionList.Add(CInt(dValue6))
                End If

                If dValue7 <> 255 Then
                    oExclusionList.Add(CInt(dValue7))
                End If

            ElseIf iTerm = TermConst.Num6 Then

                'Intelligent Input terminal #6
                If dValue1 <> 255 Then
                    oExclusionList.Add(CInt(dValue1))
                End If

                If dValue2 <> 255 Then
                    oExclusionList.Add(CInt(dValue2))
                End If

                If dValue3 <> 255 Then
                    oExclusionList.Add(CInt(dValue3))
                End If

                If dValue4 <> 255 Then
                    oExclusionList.Add(CInt(dValue4))
                End If

                If dValue5 <> 255 Then
                    oExclusionList.Add(CInt(dValue5))
                End If

                If dValue7 <> 255 Then
                    oExclusionList.Add(CInt(dValue7))
                End If

            ElseIf iTerm = TermConst.Num7 Then

                'Intelligent Input terminal #7
                If dValue1 <> 255 Then
                    oExclusionList.Add(CInt(dValue1))
                End If

                If dValue2 <> 255 Then
                    oExclusionList.Add(CInt(dValue2))
                End If

                If dValue3 <> 255 Then
                    oExclusionList.Add(CInt(dValue3))
                End If

                If dValue4 <> 255 Then
                    oExclusionList.Add(CInt(dValue4))
                End If

                If dValue5 <> 255 Then
                    oExclusionList.Add(CInt(dValue5))
                End If

                If dValue6 <> 255 Then
                    oExclusionList.Add(CInt(dValue6))
                End If

            End If

            Return oExclusionList

        End Function


        ''' <summary>
        ''' コントロールのテータ再セット
        ''' </summary>
        ''' <param name="iTerm">入力端子No</param>
        ''' <param name="oExclusionList">排他リスト</param>
        Private Sub SetTermDropDown(ByVal iTerm As Integer, ByVal oExclusionList As List(Of Integer))

            ' Reloads one terminal dropdown with a new list. Its SelectedIndexChanged handler is
            ' detached during SetParam and attached again afterwards, so a selection change caused
            ' by the reload does not run that handler. Without this, the handler would rebuild the
            ' other terminals and could call back into this method for the terminal that started
            ' the change.
            If iTerm = TermConst.Num1 Then
                ' RemoveHandler with the same method unhooks the subscription made by the Handles
                ' clause, and AddHandler restores one, leaving exactly one subscription once the
                ' pair has run.
                RemoveHandler pcmbInteC001.SelectedIndexChanged, AddressOf pcmbInteC001_SelectedIndexChanged
                ' Loads with EnumValueKind.None, whereas InitIntelligent loads with UserValue and
                ' the C01x reloads use ReadValue.
                pcmbInteC001.SetParam(GetParam("C001"), EnumValueKind.None, oExclusionList)
                AddHandler pcmbInteC001.SelectedIndexChanged, AddressOf pcmbInteC001_SelectedIndexChanged
            ElseIf iTerm = TermConst.Num2 Then
                RemoveHandler pcmbInteC002.SelectedIndexChanged, AddressOf pcmbInteC002_SelectedIndexChanged
                pcmbInteC002.SetParam(GetParam("C002"), EnumValueKind.None, oExclusionList)
                AddHandler pcmbInteC002.SelectedIndexChanged, AddressOf pcmbInteC002_SelectedIndexChanged
            ElseIf iTerm = TermConst.Num3 Then
                RemoveHandler pcmbInteC003.SelectedIndexChanged, AddressOf pcmbInteC003_SelectedIndexChanged
                pcmbInteC003.SetParam(GetParam("C003"), EnumValueKind.None, oExclusionList)
                AddHandler pcmbInteC003.SelectedIndexChanged, AddressOf pcmbInteC003_SelectedIndexChanged
            ElseIf iTerm = TermConst.Num4 Then
                RemoveHandler pcmbInteC004.SelectedIndexChanged, AddressOf pcmbInteC004_SelectedIndexChanged
                pcmbInteC004.SetParam(GetParam("C004"), EnumValueKind.None, oExclusionList)
                AddHandler pcmbInteC004.SelectedIndexChanged, AddressOf pcmbInteC004_SelectedIndexChanged
            ElseIf iTerm = TermConst.Num5 Then
                RemoveHandler pcmbInteC005.SelectedIndexChanged, AddressOf pcmbInteC005_SelectedIndexChanged
                pcmbInteC005.SetParam(GetParam("C005"), EnumValueKind.None, oExclusionList)
                AddHandler pcmbInteC005.SelectedIndexChanged, AddressOf pcmbInteC005_SelectedIndexChanged
            ElseIf iTerm = TermConst.Num6 Then
                RemoveHandler pcmbInteC006.SelectedIndexChanged, AddressOf pcmbInteC006_SelectedIndexChanged
                pcmbInteC006.SetParam(GetParam("C006"), EnumValueKind.None, oExclusionList)
                AddHandler pcmbInteC006.SelectedIndexChanged, AddressOf pcmbInteC006_SelectedIndexChanged
            ElseIf iTerm = TermConst.Num7 Then
                RemoveHandler pcmbInteC007.SelectedIndexChanged, AddressOf pcmbInteC007_SelectedIndexChanged
                pcmbInteC007.SetParam(GetParam("C007"), EnumValueKind.None, oExclusionList)
                AddHandler pcmbInteC007.SelectedIndexChanged, AddressOf pcmbInteC007_SelectedIndexChanged
            End If

        End Sub

        ''' <summary>
        ''' 端子の設定値(インテリジェンス)を取得する。
        ''' </summary>
        ''' <param name="nTerminalNo">端子No</param>
        Private Function GetTerminalParam(ByVal nTerminalNo As Integer) As INVInfoClass.ParamInfoTbl
            ' Maps a terminal number to its parameter through GetTerminalId; for 5 this is
            ' GetParam("C005").
            Return GetParam(GetTerminalId(nTerminalNo))
        End Function

        ''' <summary>
        ''' 端子の設定値(インテリジェンス)のパラメータIDを取得する。
        ''' </summary>
        ''' <param name="nTerminalNo">端子No</param>
        Private Function GetTerminalId(ByVal nTerminalNo As Integer) As String
            ' Plain concatenation, which gives the four-character IDs used here for single-digit
            ' terminals: 7 gives "C007".
            Return "C00" & nTerminalNo.ToString
        End Function

        ''' <summary>
        '''  Shows the Intelligent Input Terminal Mark at multiple-mode.
        ''' </summary>
        ''' <param name="nTerminalNo">Terminal No(#1 to #7)</param>
        ''' <param name="nValue">value</param>
        ''' <param name="bValid">value valid</param>
        Private Sub ShowTerminalMark(ByVal nTerminalNo As Integer, ByVal nValue As Integer, _
                                     ByVal bValid As Boolean)

            ' Writes the mark for nValue onto the terminal's view and colours the view by bValid.
            ' Both the parameter and the view are found from nTerminalNo, so the number must be 1
            ' to 7, because GetTerminalControl returns Nothing for any other number.
            Dim sMark As String = String.Empty

            Dim param As INVInfoClass.ParamInfoTbl = GetTerminalParam(nTerminalNo)
            ' InitIntelligent passes -1 here for invalid terminals, and whatever GetStringMark
            ' returns for that value is shown as the view text.
            sMark = param.GetStringMark(nValue)

            Dim trm As Controls.Terminal = GetTerminalControl(nTerminalNo)
            trm.ValueText = sMark

            If bValid Then
                ' Assigning Nothing sets Color.Empty, which removes any error colour set by an
                ' earlier call.
                trm.BackColor = Nothing
            Else
                ' If(x, Nothing) returns ErrorColor when it is set and Nothing otherwise. CType
                ' then turns Nothing into Color.Empty, so without a configured error colour an
                ' invalid terminal looks the same as a valid one.
                trm.BackColor = CType(If(Manager.ErrorColor, Nothing), Color)
            End If
        End Sub

        ''' <summary>
        '''  端子座席チェックボックスコントロール取得
        ''' </summary>
        ''' <param name="nTerminalNo">Terminal No(#1 to #7)</param>
        ''' <returns>Controls.Terminal</returns>
        Private Function GetTerminalControl(ByVal nTerminalNo As Integer) As Controls.Terminal
            ' Terminal numbers 1 to 7 map to trmInteView1 to trmInteView7; any other number
            ' returns Nothing.
            Select Case nTerminalNo
                Case 1
                    Return trmInteView1
                Case 2
                    Return trmInteView2
                Case 3
                    Return trmInteView3
                Case 4
                    Return trmInteView4
                Case 5
                    Return trmInteView5
                Case 6
                    Return trmInteView6
                Case 7
                    Return trmInteView7
                Case Else
                    Return Nothing
            End Select

        End Function


        ''' <summary>
        ''' ラベルテキストに入力信号内容をセット
        ''' </summary>
        ''' <param name="sMark">入力信号mark</param>
        Private Sub ShowInteDescription(ByVal sMark As String)

            ' Builds the label from the WizardDescriptionTitle resource, a line break, and the
            ' text for sMark. When the mark has no description, the label still shows the title
            ' followed by an empty line.
            Dim sText As String = GetInputSigText(sMark)

            lblInteDescription.Text = String.Format("{0}{1}{2}", _
                                                    My.Resources.Strings.WizardDescriptionTitle, Environment.NewLine, sText)

        End Sub

        ''' <summary>
        ''' 入力信号mark指定から説明テキスト取得
        ''' </summary>
        ''' <param name="sName">入力信号mark</param>
        ''' <returns>入力信号mark説明</returns>
        Private Function GetInputSigText(ByVal sName As String) As String

            ' An empty or Nothing mark returns an empty string before any resource lookup.
            If String.IsNullOrEmpty(sName) Then
                Return ""
            End If

            Dim asm As System.Reflection.Assembly = _
                      System.Reflection.Assembly.GetExecutingAssembly()
            ' Looks strings up in the resource set with base name "Strings" in the executing
            ' assembly. This is a separate ResourceManager from the My.Resources.Strings accessor
            ' used for the title, and a new one is created on every call.
            Dim oResMan As System.Resources.ResourceManager = _
                        New System.Resources.ResourceManager("Strings", asm)

            ' Marks that share one description are folded to a family key before lookup: "F/R"
            ' becomes "FR_In", "F-TM" becomes "FTM", and numbered marks such as "SF3", "CF2",
            ' "MI7", "CP1", "LOG2" or "MO3" lose their digit. Other marks are used unchanged.
            ' String.Equals is ordinal and case-sensitive, so "sf3" is not folded.
            If sName.Equals("F/R") Then
                sName = "FR_In"

            ElseIf sName.Equals("SF1") Or sName.Equals("SF2") Or sName.Equals("SF3") Or sName.Equals("SF4") _
                    Or sName.Equals("SF5") Or sName.Equals("SF6") Or sName.Equals("SF7") Then
                ' Or in these conditions does not short-circuit, so every Equals is evaluated.
                ' sName is known not to be Nothing here, so none of them can fail.
                sName = "SF"

            ElseIf sName.Equals("CF1") Or sName.Equals("CF2") Or sName.Equals("CF3") Or sName.Equals("CF4") Then
                sName = "CF"

            ElseIf sName.Equals("F-TM") Then
                sName = "FTM"

            ElseIf sName.Equals("MI1") Or sName.Equals("MI2") Or sName.Equals("MI3") Or sName.Equals("MI4") _
                    Or sName.Equals("MI5") Or sName.Equals("MI6") Or sName.Equals("MI7") Then
                sName = "MI"

            ElseIf sName.Equals("CP1") Or sName.Equals("CP2") Or sName.Equals("CP3") Then
                sName = "CP"

            ElseIf sName.Equals("LOG1") Or sName.Equals("LOG2") Or sName.Equals("LOG3") Then
                sName = "LOG"

            ElseIf sName.Equals("MO1") Or sName.Equals("MO2") Or sName.Equals("MO3") Then
                sName = "MO"
            End If

            ' Resource keys carry a Sig_ prefix: "SF3" leads to "Sig_SF", "F/R" to "Sig_FR_In",
            ' and an unfolded mark such as "ABC" to "Sig_ABC".
            Dim sParamId As String = String.Concat("Sig_", sName)

            ' GetString returns Nothing when the key is absent, and the next check turns that into
            ' an empty string. If the "Strings" resource set itself cannot be found, GetString
            ' throws MissingManifestResourceException instead.
            Dim strWork As Object = oResMan.GetString(sParamId)

            If String.IsNullOrEmpty(CStr(strWork)) Then
                Return String.Empty
            End If
            ' In Visual Basic, "\n" is two characters, a backslash and an n, not an escape. Each
            ' such pair stored in the resource text becomes a real line break, and the call is
            ' late-bound because strWork is typed Object.
            Return strWork.Replace("\n", Environment.NewLine)

        End Function

    End Class

End Namespace
