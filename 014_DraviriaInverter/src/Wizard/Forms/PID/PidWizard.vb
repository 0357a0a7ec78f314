'===============================================================================
'
'   File Name           :   PIDWizard.vb
'
'   File Description    :   PID setting wizard
'
'-------------------------------------------------------------------------------

#Region ".Reference."

#End Region

Namespace Wizard.Forms.PID
''' <summary>
''' Runs a four-page wizard in the order of EnumCurrentPage: SelPIDType, InputTab, FunctionTab, then
''' OutputTab. Each page control is built from moDataAccess, and meCurrentPage, CurrentControl, the
''' stepItem flags and the Back, Next and Complete buttons are kept in step on every page change.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class PidWizard : Inherits BaseWizard

#Region ".Constructor."

	''' <summary>
	''' MyBase.New must come first in a VB constructor, so the interface reaches BaseWizard before
	''' the designer controls are created.
	''' </summary>
	Public Sub New(ByVal oInterface As FdtInterfaceImpl)

		MyBase.New(oInterface)

		InitializeComponent()

	End Sub

#End Region

#Region ".Enumerations."

    ''' <summary>
    ''' btnNext_Click and btnBack_Click move exactly one step along these values, and Output is the
    ''' last page, where Next stays disabled.
    ''' </summary>
    Private Enum EnumCurrentPage
        SelectPidType = 0
        Input = 1
        SelectFunction = 2
        Output = 3
    End Enum

#End Region

#Region ".Declaration."

    ''' <summary>
    ''' Must change together with CurrentControl and the stepItem flags, since the button handlers
    ''' choose the next page from it.
    ''' </summary>
    Private meCurrentPage As EnumCurrentPage
    ''' <summary>
    ''' Cleared only just before a successful Complete closes the form, so that close skips the
    ''' cancel prompt.
    ''' </summary>
    Private mbConfirmFormClosing As Boolean = True

#End Region

#Region ".Method"

    ' ************************************************************************************************
    ' Summary         Initial Form_Load
    ' ************************************************************************************************
    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' BeginTrans runs once here, ahead of the Commit calls in Next and Complete and the
        ' Rollback call in Back.
        Me.BeginTrans()
        meCurrentPage = EnumCurrentPage.SelectPidType
        ' The wizard always opens on the PID type page, and nothing comes before it, so Back is
        ' disabled.
        CurrentControl = New SelPIDType(moDataAccess)
        btnBack.Enabled = False
        stepItem1.IsActive = True
    End Sub


    ''' <summary>
    ''' Handle event When form is closing
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)

        ' A completed wizard closes without asking.
        If Not (mbConfirmFormClosing) Then Exit Sub

        ' The resource text holds line breaks as a literal backslash-n, which is turned into real
        ' newlines for the message box.
        Dim msg As String = My.Resources.Strings.WizardCancelMessage.Replace("\n", Environment.NewLine)

        ' Cancel keeps the form open. OK marks the result as Cancel, so the caller sees a cancel
        ' even when the window's close box was used.
        If (MessageBox.Show(msg, Me.Text, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Cancel) Then
            e.Cancel = True
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
    End Sub

    Public Overrides Sub OnControlValidChanged(ByVal sender As Object, ByVal e As ValidChangedEventArgs)

        ' Complete follows page validity on every page, but Next is updated only before the last
        ' page, so it stays disabled on Output.
        btnComplete.Enabled = e.Valid
        If meCurrentPage <> EnumCurrentPage.Output Then
            btnNext.Enabled = e.Valid
        End If

    End Sub

    ''' <summary>
    ''' Handler event when user clicks OK button to confirm changes
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub btnComplete_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' If the page rejects its values, nothing is committed and the wizard stays open on the
        ' same page.
        If Not (Me.CurrentControl.UpdateParam()) Then Exit Sub

        Me.Commit(True)

        ' These parameter addresses are passed with moEditingInfo to Manager.ShowResult, and a
        ' False result stops before the final UpdateParam, leaving the form open.
        Dim tmpAddr As String() = New String() {"A071", "A001", "A076", _
                                                "A079", "A077", "A013", _
                                                "A014", "A011", "A012", _
                                                "A015", "A016", "A103", _
                                                "A104", "A101", "A102", _
                                                "A105", "A163", "A164", _
                                                "A161", "A162", "A165", _
                                                "A141", "A142", "A143", _
                                                "A061", "A062", "A078", _
                                                "A156", "A157", "b091", _
                                                "C001", "C002", "C003", _
                                                "C004", "C005", "C006", _
                                                "C007", "C021", "C022", _
                                                "C026", "C052", "C053", _
                                                "C044", "A075"}

        If Not Manager.ShowResult(moDataAccess.moEditingInfo, tmpAddr) Then
            Exit Sub
        End If

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.UpdateParam()
        Me.Cursor = System.Windows.Forms.Cursors.Default

        ' Cleared before Close so OnFormClosing does not show the cancel prompt over the OK
        ' result.
        mbConfirmFormClosing = False
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    ''' <summary>
    ''' Handler event When user clicks Back button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub btnBack_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Rollback runs before the previous page is built, whether or not the current page's
        ' values are valid.
        Me.Rollback(True)

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' Each case builds a new control from moDataAccess instead of reusing the old one.
        ' SelectPidType has no case because Back is disabled there.
        Select Case meCurrentPage
            Case EnumCurrentPage.Input
                meCurrentPage = EnumCurrentPage.SelectPidType
                CurrentControl = New SelPIDType(moDataAccess)
                stepItem1.IsActive = True
                stepItem2.IsActive = False

            Case EnumCurrentPage.SelectFunction
                meCurrentPage = EnumCurrentPage.Input
                CurrentControl = New InputTab(moDataAccess)
                stepItem2.IsActive = True
                stepItem3.IsActive = False

            Case EnumCurrentPage.Output
                meCurrentPage = EnumCurrentPage.SelectFunction
                CurrentControl = New FunctionTab(moDataAccess)
                stepItem3.IsActive = True
                stepItem4.IsActive = False

        End Select


        ' Buttons are recomputed from the new page. For example, going back from Output to
        ' SelectFunction enables Next and Complete only if the new FunctionTab reports
        ' IsValidated.
        btnComplete.Enabled = Me.CurrentControl.IsValidated

        If meCurrentPage = EnumCurrentPage.SelectPidType Then
            btnBack.Enabled = False
        Else
            btnBack.Enabled = True
        End If

        If meCurrentPage = EnumCurrentPage.Output Then
            btnNext.Enabled = False
        Else
            btnNext.Enabled = Me.CurrentControl.IsValidated
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Handler event when user clicks Next button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub btnNext_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Like Complete, moving forward requires the page's UpdateParam to succeed and then
        ' commits before switching pages.
        If Not (Me.CurrentControl.UpdateParam()) Then Exit Sub

        Me.Commit(True)

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' Output has no case because Next is disabled there, so the method is not expected to run
        ' on the last page.
        Select Case meCurrentPage
            Case EnumCurrentPage.SelectPidType
                meCurrentPage = EnumCurrentPage.Input
                CurrentControl = New InputTab(moDataAccess)
                stepItem1.IsActive = False
                stepItem2.IsActive = True

            Case EnumCurrentPage.Input
                meCurrentPage = EnumCurrentPage.SelectFunction
                CurrentControl = New FunctionTab(moDataAccess)
                stepItem2.IsActive = False
                stepItem3.IsActive = True

            Case EnumCurrentPage.SelectFunction
                meCurrentPage = EnumCurrentPage.Output
                CurrentControl = New OutputTab(moDataAccess)
                stepItem3.IsActive = False
                stepItem4.IsActive = True

        End Select

        btnComplete.Enabled = Me.CurrentControl.IsValidated

        ' After a forward step the page is never SelectPidType, so in practice Back always ends up
        ' enabled here.
        If meCurrentPage = EnumCurrentPage.SelectPidType Then
            btnBack.Enabled = False
        Else
            btnBack.Enabled = True
        End If

        If meCurrentPage = EnumCurrentPage.Output Then
            btnNext.Enabled = False
        Else
            btnNext.Enabled = Me.CurrentControl.IsValidated
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    Protected Overrides Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Close goes through OnFormClosing, where the confirmation prompt decides whether the form
        ' really closes.
        Me.Close()
    End Sub

#End Region

End Class
End Namespace
