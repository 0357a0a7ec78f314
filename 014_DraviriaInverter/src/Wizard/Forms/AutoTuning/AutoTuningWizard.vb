' Runs a two-page auto-tuning wizard for an inverter motor, with one page pair for IM motors and
' another for PM motors, chosen by the value read online from parameter C198 when the form loads.
' Load reads every parameter the chosen pages use. Next and Back swap between page 1 and page 2 of
' the same pair. Complete asks the page to apply, then runs a permanent parameter write and a
' state reset on the communication tagged "Main". On close, if the load read succeeded, parameters
' are written back, with a wider set when the wizard was not completed.
Imports Draviria.Inverter.Wizard.Message
Imports Draviria.Inverter.Wizard.UI.Control
Imports Draviria.Inverter.Wizard.UI.Util
Imports Draviria.OOB.FdtDtm
Imports Draviria.MotorProgrammingInfo

Namespace Wizard.Forms.AutoTuning

    <System.Runtime.InteropServices.ComVisible(False)> Partial Public Class AutoTuningWizard
        Inherits BaseWizard

        ''' <summary>
        ''' Pages come in pairs: the 1 value of each motor family is the first page and the 2 value
        ''' the second, and navigation only moves within a pair.
        ''' </summary>
        Private Enum EnumCurrentPage
            IMMotor1
            IMMotor2
            PMMotor1
            PMMotor2
        End Enum

        ''' <summary>
        ''' Set only after ReadOnlineData succeeds in Form_Load; OnFormClosed writes back only when
        ''' it is True, so a failed load never leads to writes.
        ''' </summary>
        Private mbReadOnlineData As Boolean = False
        ''' <summary>
        ''' Chosen once in ReadOnlineData and used by Form_Load and WriteOnlineData to pick the IM
        ''' or PM pages and parameter lists.
        ''' </summary>
        Private mbIMMotor As Boolean
        Private meCurrentPage As EnumCurrentPage
        ''' <summary>
        ''' Becomes True only when Complete has applied the page and both device commands succeeded;
        ''' OnFormClosed passes its negation as isCanceled.
        ''' </summary>
        Private mbApply As Boolean = False

        Public Sub New(ByVal oInterface As FdtInterfaceImpl)
            MyBase.New(oInterface)
            Me.InitializeComponent()
        End Sub

#Region "Privates"

        ''' <summary>
        ''' Reads C198 first; a value other than 3 selects the IM pages, exactly 3 the PM pages. It
        ''' then reads every parameter in USING_PARAMS of both pages of that family, in the order
        ''' returned by SortOrderByPriority, and returns False at the first failed read without
        ''' reading the rest.
        ''' </summary>
        Private Function ReadOnlineData() As Boolean
            Dim motorTypeValue As Double
            If Not Me.ReadOnline("C198", motorTypeValue, EnumValueKind.ReadValue, Nothing) Then
                Return False
            End If

            If motorTypeValue <> 3 Then
                mbIMMotor = True

                Dim listIMMotor As New List(Of String)(IMMotor1.USING_PARAMS)
                listIMMotor.AddRange(IMMotor2.USING_PARAMS)
                Dim orderList As INVInfoClass.ParamInfoTbl() = moDataAccess.moEditingInfo.SortOrderByPriority(listIMMotor)

                For iCounter As Integer = 0 To orderList.Length - 1
                    ' Each read lands in motorTypeValue, which is no longer needed once the branch
                    ' has been chosen.
                    If Not Me.ReadOnline(orderList(iCounter).Identifier, motorTypeValue, EnumValueKind.ReadValue, Nothing) Then
                        Return False
                    End If
                Next
            Else
                mbIMMotor = False

                Dim listPMMotor As New List(Of String)(PMMotor1.USING_PARAMS)
                listPMMotor.AddRange(PMMotor2.USING_PARAMS)
                Dim orderList As INVInfoClass.ParamInfoTbl() = moDataAccess.moEditingInfo.SortOrderByPriority(listPMMotor)

                For iCounter As Integer = 0 To orderList.Length - 1
                    If Not Me.ReadOnline(orderList(iCounter).Identifier, motorTypeValue, EnumValueKind.ReadValue, Nothing) Then
                        Return False
                    End If
                Next
            End If

            Return True
        End Function

        ''' <summary>
        ''' Builds the list from BACK_PARAMS of both pages of the current family, adding
        ''' WRITE_PARAMS when isCanceled is True, sorts it by priority and writes each parameter
        ''' with its ReadValue kind. Returns False after a warning when a parameter still fails,
        ''' True otherwise.
        ''' </summary>
        Private Function WriteOnlineData(ByVal isCanceled As Boolean) As Boolean
            Dim listParams As New List(Of String)
            If mbIMMotor Then
                listParams.AddRange(IMMotor1.BACK_PARAMS)
                listParams.AddRange(IMMotor2.BACK_PARAMS)
                If isCanceled Then
                    listParams.AddRange(IMMotor1.WRITE_PARAMS)
                    listParams.AddRange(IMMotor2.WRITE_PARAMS)
                End If
            Else
                listParams.AddRange(PMMotor1.BACK_PARAMS)
                listParams.AddRange(PMMotor2.BACK_PARAMS)
                If isCanceled Then
                    listParams.AddRange(PMMotor1.WRITE_PARAMS)
                    listParams.AddRange(PMMotor2.WRITE_PARAMS)
                End If
            End If

            Dim orderList As INVInfoClass.ParamInfoTbl() = moDataAccess.moEditingInfo.SortOrderByPriority(listParams)

            ' Keyed by identifier, so each parameter holds at most one pending error message, and
            ' a later success removes an earlier failure for it.
            Dim dic As System.Collections.Generic.IDictionary(Of String, String) = New System.Collections.Generic.Dictionary(Of String, String)
            For i As Integer = 0 To orderList.Length - 1
                Dim ret As String = ""
                Dim pit As INVInfoClass.ParamInfoTbl = orderList(i)
                Dim f As Boolean = WriteOnline(pit.Identifier, EnumValueKind.ReadValue, ret)
                If Not f Then
                    If Not dic.ContainsKey(pit.Identifier) Then
                        dic.Add(pit.Identifier, ret)
                    End If
                Else
                    If dic.ContainsKey(pit.Identifier) Then
                        dic.Remove(pit.Identifier)
                    End If
                End If
            Next

            ' The list is written a second time by the same rules, so only failures in this pass
            ' are reported: failing then succeeding leaves no entry, while succeeding then failing
            ' adds one.
            For i As Integer = 0 To orderList.Length - 1
                Dim ret As String = ""
                Dim pit As INVInfoClass.ParamInfoTbl = orderList(i)
                Dim f As Boolean = WriteOnline(pit.Identifier, EnumValueKind.ReadValue, ret)
                If Not f Then
                    If Not dic.ContainsKey(pit.Identifier) Then
                        dic.Add(pit.Identifier, ret)
                    End If
                Else
                    If dic.ContainsKey(pit.Identifier) Then
                        dic.Remove(pit.Identifier)
                    End If
                End If
            Next

            ' Returns on the first entry, so at most one warning box appears even when several
            ' parameters failed.
            For Each msg As String In dic.Values
                MessageBox.Show(msg, "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            Next
            Return True
        End Function

#End Region

        Private Sub Form_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            ' When the read fails, no page is created and only Cancel stays enabled;
            ' mbReadOnlineData stays False.
            If Not Me.ReadOnlineData Then
                Me.lblTitle.Text = String.Empty
                Me.btnComplete.Enabled = False
                Me.btnBack.Enabled = False
                Me.btnNext.Enabled = False
                Me.btnCancel.Enabled = True
                Return
            End If
            mbReadOnlineData = True

            If mbIMMotor Then
                meCurrentPage = EnumCurrentPage.IMMotor1
                Me.CurrentControl = New IMMotor1(moDataAccess)
            Else
                meCurrentPage = EnumCurrentPage.PMMotor1
                Me.CurrentControl = New PMMotor1(moDataAccess)
            End If

            Dim control As IAutoTuningControl = DirectCast(Me.CurrentControl, IAutoTuningControl)
            ' The designer text of lblTitle serves as the format string, filled with the device
            ' name and the first page's title; this runs only at load, so later pages keep this
            ' title.
            Me.lblTitle.Text = String.Format(Me.lblTitle.Text, moDataAccess.moInterface.DeviceName, control.Title)
            moDataAccess.WindowTitle = MyBase.Text

            Me.btnComplete.Enabled = False
            Me.btnBack.Enabled = False
            ' Next follows the first page's validity at load; later changes arrive through
            ' OnControlValidChanged.
            Me.btnNext.Enabled = CurrentControl.IsValidated
            Me.btnCancel.Enabled = True
        End Sub

        ''' <summary>
        ''' Validity of a first page gates Next, while validity of a second page gates Complete.
        ''' </summary>
        Public Overrides Sub OnControlValidChanged(ByVal sender As Object, ByVal e As ValidChangedEventArgs)
            Select Case meCurrentPage
                Case EnumCurrentPage.IMMotor1, EnumCurrentPage.PMMotor1
                    Me.btnNext.Enabled = e.Valid
                Case EnumCurrentPage.IMMotor2, EnumCurrentPage.PMMotor2
                    Me.btnComplete.Enabled = e.Valid
            End Select
        End Sub

        ''' <summary>
        ''' Lets the page set all four buttons directly from the event's flags.
        ''' </summary>
        Public Overrides Sub OnButtonChanging(ByVal sender As Object, ByVal e As Draviria.Inverter.Wizard.Forms.BaseEditControl.ButtonChangingEventargs)
            Me.btnComplete.Enabled = e.CompleteButton
            Me.btnBack.Enabled = e.BackButton
            Me.btnNext.Enabled = e.NextButton
            Me.btnCancel.Enabled = e.CancelButton
        End Sub

        ''' <summary>
        ''' Any close reaches here; after a successful load, a completed run writes back only
        ''' BACK_PARAMS, and every other close also writes WRITE_PARAMS.
        ''' </summary>
        Protected Overrides Sub OnFormClosed(ByVal e As System.Windows.Forms.FormClosedEventArgs)
            MyBase.OnFormClosed(e)
            If mbReadOnlineData Then
                WriteOnlineData(Not mbApply)
            End If
        End Sub

#Region "Button"

        ''' <summary>
        ''' A page that refuses Apply keeps the wizard open. Otherwise it takes the online
        ''' communication tagged "Main" (the last one if several match) and runs a permanent
        ''' parameter write, then a state reset; any failure keeps the wizard open with mbApply
        ''' False.
        ''' </summary>
        Protected Overrides Sub btnComplete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            Dim control As IAutoTuningControl = DirectCast(Me.CurrentControl, IAutoTuningControl)
            Dim validate As Boolean = control.Apply()
            If Not validate Then
                Me.Cursor = System.Windows.Forms.Cursors.Default
                Return
            End If

            ' Init comm
            Dim dtm As DtmCommunication = Nothing
            For Each comm As DtmCommunication In moDataAccess.moInterface.OnlineList.Values
                If comm.Tag = "Main" Then
                    dtm = comm
                End If
            Next
            If dtm Is Nothing Then
                Me.Cursor = System.Windows.Forms.Cursors.Default
                Return
            End If
            If Not dtm.CommandRun(CommandConst.WRITEPARAMETER_PERMANENT) Then
                Me.Cursor = System.Windows.Forms.Cursors.Default
                Return
            End If
            If Not dtm.CommandRun(CommandConst.STATE_RESET) Then
                Me.Cursor = System.Windows.Forms.Cursors.Default
                Return
            End If

            ' Set before Close so OnFormClosed sees a completed run and leaves out WRITE_PARAMS.
            mbApply = True
            Me.Cursor = System.Windows.Forms.Cursors.Default
            'set DialogResult = OK
            DialogResult = DialogResult.OK
            Me.Close()

        End Sub

        ''' <summary>
        ''' The page may veto leaving. The switch only moves from a second page to its first, and
        ''' the buttons are then reset for a first page with Next enabled whatever that page's
        ''' validity.
        ''' </summary>
        Protected Overrides Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Dim control As IAutoTuningControl = DirectCast(Me.CurrentControl, IAutoTuningControl)
            If Not control.BackPage Then
                Me.Cursor = System.Windows.Forms.Cursors.Default
                Return
            End If

            Select Case meCurrentPage
                Case EnumCurrentPage.IMMotor2
                    meCurrentPage = EnumCurrentPage.IMMotor1
                    Me.CurrentControl = New IMMotor1(moDataAccess)
                Case EnumCurrentPage.PMMotor2
                    meCurrentPage = EnumCurrentPage.PMMotor1
                    Me.CurrentControl = New PMMotor1(moDataAccess)
            End Select

            Me.Cursor = System.Windows.Forms.Cursors.Default
            Me.btnComplete.Enabled = False
            Me.btnBack.Enabled = False
            Me.btnNext.Enabled = True
        End Sub

        ''' <summary>
        ''' Moves from a first page to its second once the page agrees; Complete is not touched here
        ''' and follows the new page's validity events.
        ''' </summary>
        Protected Overrides Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Dim control As IAutoTuningControl = DirectCast(Me.CurrentControl, IAutoTuningControl)
            If Not control.NextPage Then
                Me.Cursor = System.Windows.Forms.Cursors.Default
                Return
            End If

            Select Case meCurrentPage
                Case EnumCurrentPage.IMMotor1
                    meCurrentPage = EnumCurrentPage.IMMotor2
                    Me.CurrentControl = New IMMotor2(moDataAccess)
                Case EnumCurrentPage.PMMotor1
                    meCurrentPage = EnumCurrentPage.PMMotor2
                    Me.CurrentControl = New PMMotor2(moDataAccess)
            End Select

            Me.Cursor = System.Windows.Forms.Cursors.Default
            Me.btnBack.Enabled = True
            Me.btnNext.Enabled = False
        End Sub

        ''' <summary>
        ''' Closing here leaves mbApply False, so OnFormClosed writes back both BACK_PARAMS and
        ''' WRITE_PARAMS after a successful load.
        ''' </summary>
        Protected Overrides Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            Dim control As IAutoTuningControl = DirectCast(Me.CurrentControl, IAutoTuningControl)
            ' The page can veto the close. After a failed read there is no page.
            If control IsNot Nothing AndAlso Not control.Cancel Then
                Return
            End If

            Me.Close()
        End Sub

#End Region


    End Class
End Namespace
