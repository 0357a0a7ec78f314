' Shows the PID input settings screen as a tab control whose five tab pages each host a child edit
' control, all sharing one DataAccess. Validation state and parameter updates are passed to the
' child on the selected tab. Leaving a tab first requires that child's UpdateParam to succeed.
' Once the tab is left, the DataAccess edit control is cleared and the data is committed. The
' newly selected child is then set as the edit control and redisplays its parameters.
Namespace Wizard.Forms.PID
''' <summary>
''' PIDの入力設定画面。
''' </summary>
''' <remarks>
''' </remarks>
<System.Runtime.InteropServices.ComVisible(False)> _
Partial Public Class InputTab
    Inherits BaseEditControl
    Private moTabPage1 As InputTab1     'ﾀﾌﾞｺﾝﾄﾛｰﾙ－ﾀﾌﾞｵﾌﾞｼﾞｪｸﾄ：設定用①
    Private moTabPage2 As InputTab2     'ﾀﾌﾞｺﾝﾄﾛｰﾙ－ﾀﾌﾞｵﾌﾞｼﾞｪｸﾄ：設定用②
    Private moTabPage3 As InputTab3     'ﾀﾌﾞｺﾝﾄﾛｰﾙ－ﾀﾌﾞｵﾌﾞｼﾞｪｸﾄ：設定用③
    Private moTabPage4 As InputTab4     'ﾀﾌﾞｺﾝﾄﾛｰﾙ－ﾀﾌﾞｵﾌﾞｼﾞｪｸﾄ：表示用①
    Private moTabPage5 As InputTab5     'ﾀﾌﾞｺﾝﾄﾛｰﾙ－ﾀﾌﾞｵﾌﾞｼﾞｪｸﾄ：表示用②
    ''' <summary>
    ''' PIDの入力設定画面を構成する初期化処理。
    ''' </summary>
    ''' <param name="oDataAccess"></param>
    ''' <remarks>
    ''' </remarks>
    Public Sub New(ByVal oDataAccess As DataAccess)
        MyBase.New(oDataAccess)
        InitializeComponent()
    End Sub

	Public Overrides Property IsValidated() As Boolean
		Get
			' Reads the flag from the selected tab's child, so it depends on Load having created
			' the children. Before Load, GetTabPage returns Nothing.
			Return Me.GetTabPage(Me.tabInput.SelectedIndex).IsValidated
		End Get
		Set(ByVal value As Boolean)
			' Stores the value in the base class only, so a later read still comes from the
			' selected child.
			MyBase.IsValidated = value
		End Set
	End Property
    ''' <summary>
    ''' 入力設定データ更新処理。
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Overrides Function UpdateParam() As Boolean
		' Only the selected tab's child is updated here; the other tabs are left unchanged.
		Return Me.GetTabPage(Me.tabInput.SelectedIndex).UpdateParam
    End Function
    ''' <summary>
    ''' 指定された値に応じたタブページを返します。
    ''' </summary>
    ''' <param name="nTabPageIndex"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetTabPage(ByVal nTabPageIndex As Integer) As BaseEditControl
        ' Maps a tab index to its child control. For example, index 2 (AnaCurrent) gives
        ' moTabPage3. Any index outside 0 to 4, such as -1, gives Nothing.
        Dim oTab As BaseEditControl
        Select Case nTabPageIndex
            Case EnumTabIndex.Input
                oTab = moTabPage1
            Case EnumTabIndex.AnaVolt
                oTab = moTabPage2
            Case EnumTabIndex.AnaCurrent
                oTab = moTabPage3
            Case EnumTabIndex.Ope
                oTab = moTabPage4
            Case EnumTabIndex.Calc
                oTab = moTabPage5
            Case Else
                oTab = Nothing
        End Select

        Return oTab
    End Function
    ''' <summary>
    ''' 入力設定画面を構成する初期化処理。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' </remarks>
    Private Sub Control_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'コントロールの生成
        moTabPage1 = New InputTab1(moDataAccess)
        AddHandler moTabPage1.ValidChanged, AddressOf TabPage_ValidChanged
        Me.TabPage1.Controls.Add(moTabPage1)
        ' The first tab is set here because tabInput.Selected is not raised for the tab that is
        ' shown first.
        Me.moDataAccess.EditControl = moTabPage1    'DataAccessにCurrentControlWrapperタブを設定する。

        moTabPage2 = New InputTab2(moDataAccess)
        AddHandler moTabPage2.ValidChanged, AddressOf TabPage_ValidChanged
        Me.TabPage2.Controls.Add(moTabPage2)

        moTabPage3 = New InputTab3(moDataAccess)
        AddHandler moTabPage3.ValidChanged, AddressOf TabPage_ValidChanged
        Me.TabPage3.Controls.Add(moTabPage3)

        moTabPage4 = New InputTab4(moDataAccess)
        AddHandler moTabPage4.ValidChanged, AddressOf TabPage_ValidChanged
        Me.TabPage4.Controls.Add(moTabPage4)

        moTabPage5 = New InputTab5(moDataAccess)
        AddHandler moTabPage5.ValidChanged, AddressOf TabPage_ValidChanged
        Me.TabPage5.Controls.Add(moTabPage5)
	End Sub

    ''' <summary>
    ''' A change from any child, selected or not, is copied into the base flag through the
    ''' IsValidated setter.
    ''' </summary>
    Private Sub TabPage_ValidChanged(ByVal sender As System.Object, ByVal e As ValidChangedEventArgs)
        'IsValidatedプロパティを更新
        IsValidated = e.Valid
    End Sub

    Private Sub tabInput_Selected(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles tabInput.Selected
        'EditControlを変更する
        Dim oTempTab As BaseEditControl = GetTabPage(e.TabPageIndex)
        ' Runs after Deselected has set the edit control to Nothing, so it switches straight to
        ' the new child.
        moDataAccess.EditControl = oTempTab   'DataAccessにCurrentControlWrapperタブを設定する。

        '表示データ更新
        If Not (oTempTab Is Nothing) Then
            oTempTab.ShowParam()
        End If
    End Sub
    ''' <summary>
    ''' e.TabPageIndex is the tab being left. If its UpdateParam returns False, the switch is
    ''' cancelled and the user stays on that tab.
    ''' </summary>
    Private Sub tabInput_Deselecting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles tabInput.Deselecting
        Dim oTempTab As BaseEditControl = GetTabPage(e.TabPageIndex)
        If oTempTab Is Nothing Then Exit Sub

        If Not oTempTab.UpdateParam() Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Runs only when Deselecting was not cancelled. The edit control is cleared before
    ''' Commit(True) is called.
    ''' </summary>
    Private Sub tabInput_Deselected(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles tabInput.Deselected
        'EditControlをNULLにする
        moDataAccess.EditControl = Nothing

        'メモリデータ読込
        moDataAccess.Commit(True)
    End Sub
    ''' <summary>
    ''' These values must match the order of the tab pages in tabInput, because GetTabPage compares
    ''' them with SelectedIndex and TabPageIndex.
    ''' </summary>
    Private Enum EnumTabIndex As Integer
        Input = 0       '入力設定
        AnaVolt = 1     'アナログ電圧入力調整
        AnaCurrent = 2  'アナログ電流入力調整
        Ope = 3         '運転結果
        Calc = 4        '指令値入力/PID演算結果
    End Enum

End Class
End Namespace
