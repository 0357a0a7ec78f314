' Hosts the output and scale edit pages in a tab control and keeps the shared DataAccess pointed
' at whichever page is active. Leaving a tab first makes that page save its values and blocks the
' switch if saving fails. The data is then committed with no page registered, and the newly
' selected page is registered and shown. Validity and saving requests are passed to the selected
' page.
Namespace Wizard.Forms.PID
<System.Runtime.InteropServices.ComVisible(False)> _
Partial Public Class OutputTab
    Inherits BaseEditControl

    Private moTabPage1 As OutputTab1
    Private moTabPage2 As OutputTab2

    Private Enum EnumTabIndex
        Output
        PidScale
    End Enum

    Public Sub New(ByVal oDataAccess As DataAccess)
        MyBase.New(oDataAccess)
        InitializeComponent()
    End Sub

    Public Overrides Property IsValidated() As Boolean
        Get
            Return GetTabPage(Me.tabOutput.SelectedIndex).IsValidated
        End Get
        Set(ByVal Value As Boolean)
            MyBase.IsValidated = Value
        End Set
    End Property

    Public Overrides Function UpdateParam() As Boolean
        Return GetTabPage(Me.tabOutput.SelectedIndex).UpdateParam()
    End Function

    ''' <summary>
    ''' Index 0 gives the output page and 1 the scale page; any other index, such as -1 when no tab
    ''' is selected, gives Nothing.
    ''' </summary>
    Private Function GetTabPage(ByVal nTabPageIndex As Integer) As BaseEditControl
        Select Case nTabPageIndex
            Case 0
                Return moTabPage1
            Case 1
                Return moTabPage2
            Case Else
                Return Nothing
        End Select
    End Function

    Private Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.moTabPage1 = New OutputTab1(moDataAccess)
        AddHandler moTabPage1.ValidChanged, AddressOf TabPage_ValidChanged
        Me.TabPage1.Controls.Add(Me.moTabPage1)
        ' Only the first page is registered here because it is the tab on show at load; later
        ' switches register pages in tabOutput_Selected.
        Me.moDataAccess.EditControl = Me.moTabPage1

        Me.moTabPage2 = New OutputTab2(moDataAccess)
        AddHandler moTabPage2.ValidChanged, AddressOf TabPage_ValidChanged
        Me.TabPage2.Controls.Add(Me.moTabPage2)
    End Sub

    Private Sub TabPage_ValidChanged(ByVal sender As System.Object, _
                               ByVal e As ValidChangedEventArgs)
        ' Stores the page's state in the base class, though the getter above still reads the
        ' selected page directly.
        Me.IsValidated = e.Valid
    End Sub

    Private Sub tabOutput_Selected(ByVal sender As System.Object, _
                                ByVal e As System.Windows.Forms.TabControlEventArgs) _
                                Handles tabOutput.Selected
        Dim oEditCtrl As BaseEditControl = GetTabPage(e.TabPageIndex)
        Me.moDataAccess.EditControl = oEditCtrl
        If oEditCtrl IsNot Nothing Then oEditCtrl.ShowParam()
    End Sub

    Private Sub tabOutput_Deselecting(ByVal sender As Object, _
                            ByVal e As System.Windows.Forms.TabControlCancelEventArgs) _
                            Handles tabOutput.Deselecting
        Dim oEditCtrl As BaseEditControl = GetTabPage(e.TabPageIndex)
        If oEditCtrl Is Nothing Then Return
        ' A failed save cancels the tab switch, so the invalid input stays on screen and never
        ' reaches the commit in tabOutput_Deselected.
        If Not oEditCtrl.UpdateParam() Then
            e.Cancel = True
        End If
    End Sub

    Private Sub tabOutput_Deselected(ByVal sender As Object, _
                                     ByVal e As System.Windows.Forms.TabControlEventArgs) _
                                     Handles tabOutput.Deselected
        ' Deselected runs only after Deselecting allowed the switch, so the commit follows a
        ' successful save.
        Me.moDataAccess.EditControl = Nothing
        Me.moDataAccess.Commit(True)
    End Sub
End Class
End Namespace
