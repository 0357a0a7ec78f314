' Fills a drop-down list from a parameter table, showing only entries whose values fall within the
' table's MinValue–MaxValue range and are not excluded. mnIndexList maps each shown item back to
' its position in the table's Values array, and the SelectedValue and SelectedString properties
' both read through that map. A value that has no shown item leaves nothing selected. UpdateDraw
' then switches to owner drawing with the error colour, and OnDrawItem paints the items in that
' mode.
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Namespace Wizard.Controls

    ''' <summary>
    '''     定数値が割り当てられているComboBoxを定義します。
    ''' </summary>
    ''' <remarks></remarks>
    <ComVisible(False)> _
    Public Class ParamDropDownList
        Inherits System.Windows.Forms.ComboBox

        ''' <summary>
        ''' Source of Values, Strings, ValueStrings, the range limits and the user and read values.
        ''' It may be Nothing, in which case the list stays empty.
        ''' </summary>
        Private moParam As INVInfoClass.ParamInfoTbl
        ''' <summary>
        ''' Gold is the default background colour that marks a missing selection.
        ''' </summary>
        Private moErrorColor As Color = Color.Gold

        ''' <summary>
        '''     割り当てられている定数をのインデックスを管理します。
        ''' </summary>
        ''' <remarks></remarks>
        Private mnIndexList As List(Of Integer) = New List(Of Integer)

        ''' <summary>
        '''     ParamDropDownListコントロールのインスタンスを生成します。
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New()

            Me.InitializeComponent()
        End Sub

        ''' <summary>
        '''     選択されている値を取得または設定します。
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Shadows Property SelectedValue() As Integer
            Get
                ' Returns -1 both when nothing is selected and when no parameter table or value
                ' array is present.
                If MyBase.SelectedIndex = -1 Then
                    Return -1
                End If

                If IsNothing(moParam) OrElse IsNothing(moParam.Values) Then
                    Return -1
                End If

                ' Item index 0 does not have to be table index 0, because filtered entries are
                ' skipped. The map translates one into the other.
                Dim nValueIndex As Integer = mnIndexList(MyBase.SelectedIndex)
                Return moParam.Values(nValueIndex)
            End Get
            Set(ByVal value As Integer)
                If IsNothing(moParam) Then
                    Return
                End If

                Dim nValueIndex As Integer = moParam.GetValueIndex(value)
                ' If the value's entry was filtered out or is not in the table, IndexOf yields -1,
                ' which clears the selection and shows the error colour.
                MyBase.SelectedIndex = mnIndexList.IndexOf(nValueIndex)

                UpdateDraw()
            End Set
        End Property

        ''' <summary>
        '''     現在選択されている項目の表示用文字列を取得します。
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public ReadOnly Property SelectedString() As String
            Get
                If MyBase.SelectedIndex = -1 Then
                    Return String.Empty
                End If

                If IsNothing(moParam) OrElse IsNothing(moParam.Strings) Then
                    Return String.Empty
                End If

                Dim nValueIndex As Integer = mnIndexList(MyBase.SelectedIndex)
                Return moParam.Strings(nValueIndex)
            End Get
        End Property

        ''' <summary>
        '''     現在選択されている項目が有効かを示す値を取得します。
        ''' </summary>
        ''' <value>値が有効な場合はTrue。値が無効な場合はFalse。</value>
        ''' <remarks></remarks>
        Public ReadOnly Property IsValidated() As Boolean
            Get
                ' A control is valid only when some item is selected. Which value that is does not
                ' matter.
                Return MyBase.SelectedIndex <> -1
            End Get
        End Property

        ''' <summary>
        '''     現在の選択項目が無効な場合のテキストの背景色を取得または設定します。
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property ErrorColor() As Color
            Get
                Return moErrorColor
            End Get
            Set(ByVal value As Color)
                moErrorColor = value

                ' The new colour is applied at once only while nothing is selected.
                If Me.IsValidated Then
                    Exit Property
                End If

                MyBase.BackColor = moErrorColor
            End Set
        End Property

        ''' <summary>
        '''     定数情報を取得します。
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetParam() As INVInfoClass.ParamInfoTbl

            Return moParam
        End Function

        ''' <summary>
        '''     定数情報を設定します。
        ''' </summary>
        ''' <param name="oParam">定数情報。</param>
        ''' <param name="eValue">選択値の設定方法の種類。</param>
        ''' <param name="nExclusionValues">除外する選択値。</param>
        ''' <remarks></remarks>
        Public Sub SetParam(ByVal oParam As INVInfoClass.ParamInfoTbl, Optional ByVal eValue As EnumValueKind = EnumValueKind.UserValue, Optional ByVal nExclusionValues As List(Of Integer) = Nothing)

            ' The current value is read before the items are cleared, because clearing loses the
            ' selection that EnumValueKind.None restores afterwards.
            Dim nValue As Integer = Me.SelectedValue

            moParam = oParam

            MyBase.Items.Clear()
            mnIndexList.Clear()

            If Not IsNothing(moParam) AndAlso Not IsNothing(moParam.ValueStrings) Then

                Dim nValueCount As Integer = moParam.Values.Length

                For nValueIndex As Integer = 0 To nValueCount - 1

                    Dim nPcValue As Integer = moParam.Values(nValueIndex)

                    ' Entries outside the table's own range, or listed in nExclusionValues, get no
                    ' item. Example: Values [0, 1, 2, 3] with range 1–2 and exclusion [2] produce
                    ' a single item, and mnIndexList becomes [1].
                    If nPcValue < moParam.MinValue Or moParam.MaxValue < nPcValue Then

                        Continue For
                    End If

                    If nExclusionValues IsNot Nothing Then
                        If nExclusionValues.Contains(nPcValue) Then
                            Continue For
                        End If
                    End If

                    MyBase.Items.Add(moParam.ValueStrings(nValueIndex))
                    mnIndexList.Add(nValueIndex)
                Next
            End If

            ' Chooses which value to select after the reload: the previous selection, the table's
            ' UserValue, or its ReadValue.
            Select Case eValue
                Case EnumValueKind.None
                    Me.SelectedValue = nValue

                Case EnumValueKind.UserValue
                    Me.SelectedValue = CInt(oParam.UserValue)

                Case EnumValueKind.ReadValue
                    Me.SelectedValue = CInt(oParam.ReadValue)
            End Select
        End Sub

        ''' <summary>
        '''     コントロールの変数を初期化します。
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub InitializeComponent()

            Me.SuspendLayout()

            MyBase.DropDownStyle = ComboBoxStyle.DropDownList

            MyBase.ResumeLayout(False)
        End Sub

        ''' <summary>
        '''     スタイルを更新します。
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub UpdateDraw()

            ' A valid selection uses normal drawing and the default background.
            If Me.IsValidated Then
                MyBase.DrawMode = DrawMode.Normal
                MyBase.BackColor = Nothing
                Exit Sub
            End If

            'エラー状態なら見て分かるように色づけして描画
            MyBase.DrawMode = DrawMode.OwnerDrawFixed
            ' In owner-draw mode, OnDrawItem paints each item background from the control's
            ' BackColor, which now holds the error colour.
            MyBase.BackColor = moErrorColor
        End Sub

        ''' <summary>
        '''     項目を描画時に発生し、コンボ ボックスを描画するイベントハンドラを定義します。
        ''' </summary>
        ''' <param name="e">イベントデータ。</param>
        ''' <remarks></remarks>
        Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)

            ' An index of -1 has no item text to draw, so nothing is painted.
            If e.Index = -1 Then
                Exit Sub
            End If

            e.DrawBackground()

            Dim sText As String = MyBase.Items(e.Index).ToString

            Using oBrush As New SolidBrush(e.ForeColor)

                e.Graphics.DrawString(sText, e.Font, oBrush, e.Bounds)
            End Using

            e.DrawFocusRectangle()

            MyBase.OnDrawItem(e)
        End Sub

        ''' <summary>
        '''     SelectedIndexChangedイベントの発生時に実行するイベントハンドラを定義します。
        ''' </summary>
        ''' <param name="e">イベントデータ。</param>
        ''' <remarks></remarks>
        Protected Overrides Sub OnSelectedIndexChanged(ByVal e As System.EventArgs)

            ' The style is refreshed on every selection change, so the error colouring follows the
            ' user's choice as well as the code's.
            Me.UpdateDraw()

            MyBase.OnSelectedIndexChanged(e)
        End Sub
    End Class
End Namespace
