' Hosts three parameter edit pages, one in each tab page of tabFunction, and routes the control's
' validation and parameter update to whichever page is currently selected. The pages share one
' DataAccess object, whose EditControl is pointed at the active page. Leaving a tab first requires
' that page's UpdateParam to succeed. After a tab is left, EditControl is cleared and the edits
' are committed. The next selected page then becomes the EditControl and shows its parameters.
Option Strict On
Option Explicit On
Imports System.Resources
Imports Jigfdt.fdtTypes

Namespace Wizard.Forms.PID
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class FunctionTab

    Public Sub New(ByVal oParam As DataAccess)
        MyBase.New(oParam)

        ' Windows フォーム デザイナでは、この呼び出しが必要です。
        InitializeComponent()

    End Sub

    Private moTabPage1 As FunctionTab1
    Private moTabPage2 As FunctionTab2
    Private moTabPage3 As FunctionTab3

    ''' <summary>
    ''' These values must match the order of the pages in tabFunction, because GetTabPage maps a tab
    ''' index to a page through them.
    ''' </summary>
    Private Enum EnumTabIndex
        Frequency = 0
        Sleep = 1
        Input = 2
    End Enum

    ''' <summary>
    ''' The getter asks the selected page directly, while the setter only stores into the base
    ''' property.
    ''' </summary>
    Public Overrides Property IsValidated() As Boolean
        Get
            Return GetTabPage(tabFunction.SelectedIndex).IsValidated
        End Get
        Set(ByVal value As Boolean)
            MyBase.IsValidated = value
        End Set
    End Property

    Public Overrides Function UpdateParam() As Boolean
        Return GetTabPage(tabFunction.SelectedIndex).UpdateParam
    End Function

    Private Function GetTabPage(ByVal nTabPageIndex As Integer) As BaseEditControl
        Select Case nTabPageIndex
            Case EnumTabIndex.Frequency
                Return moTabPage1
            Case EnumTabIndex.Sleep
                Return moTabPage2
            Case EnumTabIndex.Input
                Return moTabPage3
            Case Else
                Return Nothing
        End Select
    End Function

    Private Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        moTabPage1 = New FunctionTab1(moDataAccess)
        AddHandler moTabPage1.ValidChanged, AddressOf TabPage_ValidChanged
        TabPage1.Controls.Add(moTabPage1)
        ' The first page becomes the edit control at load, so one is set before any tab change
        ' happens.
        moDataAccess.EditControl = moTabPage1

        moTabPage2 = New FunctionTab2(moDataAccess)
        AddHandler moTabPage2.ValidChanged, AddressOf TabPage_ValidChanged
        TabPage2.Controls.Add(moTabPage2)

        moTabPage3 = New FunctionTab3(moDataAccess)
        AddHandler moTabPage3.ValidChanged, AddressOf TabPage_ValidChanged
        TabPage3.Controls.Add(moTabPage3)

    End Sub

    ''' <summary>
    ''' Any page raising ValidChanged overwrites the stored value, whether or not that page is the
    ''' selected one.
    ''' </summary>
    Private Sub TabPage_ValidChanged(ByVal sender As Object, ByVal e As ValidChangedEventArgs)
        IsValidated = e.Valid
    End Sub

    Private Sub tabFunction_Selected(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles tabFunction.Selected
        Dim oTab As BaseEditControl = GetTabPage(e.TabPageIndex)
        moDataAccess.EditControl = oTab
        If Not (oTab Is Nothing) Then
            oTab.ShowParam()
        End If
    End Sub

    Private Sub tabFunction_Deselecting(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles tabFunction.Deselecting
        Dim oTab As BaseEditControl = GetTabPage(e.TabPageIndex)
        If oTab Is Nothing Then Return

        ' If UpdateParam returns False, the tab change is cancelled, so the user stays on the page
        ' and neither Deselected nor Selected runs.
        If Not oTab.UpdateParam() Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Deselected runs after a successful Deselecting, and Selected later assigns the new page.
    ''' </summary>
    Private Sub tabFunction_Deselected(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles tabFunction.Deselected
        'set nothing when tab is deselected.
        moDataAccess.EditControl = Nothing

        'commit editing of hosted control.
        moDataAccess.Commit(True)
    End Sub

End Class
End Namespace
