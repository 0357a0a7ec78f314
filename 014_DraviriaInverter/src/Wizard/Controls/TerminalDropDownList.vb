' A combo box that lists terminal numbers, shows number 0 as a not-assigned entry, and paints
' itself in an error colour while nothing is selected. NoList builds the items in the same order
' as the number list, so SelectedIndex also serves as an index into that list for SelectedNo. Each
' selection change repaints through UpdateDraw, then raises Selected with the previous and new
' numbers. The previous number is remembered in mnBeforeNo.
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace Wizard.Controls
<System.Runtime.InteropServices.ComVisible(False)> _
Public Partial Class TerminalDropDownList
    Inherits ComboBox

    '<summary>
    '端子NO.リスト
    '</summary>
    Private mnNoList As Collections.Generic.List(Of Integer)

    '<summary>
    '変更前の端子NO.
    '</summary>
    Private mnBeforeNo As Integer = -1

    '<summary>
    '選択されていない時の背景色
    '</summary>
    Private moErrorColor As Color = Color.Gold

    '<summary>
    '新規オブジェクトの初期化
    '</summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    '<summary>
    '端子No.を取得または設定します。
    '</summary>
    Public Property NoList() As Collections.Generic.List(Of Integer)
        Get
            Return mnNoList
        End Get
        Set(ByVal value As Collections.Generic.List(Of Integer))
            ' The list is kept by reference and the items are rebuilt from it, so entry i of Items
            ' describes mnNoList(i). For example, {0, 3, 5} gives the not-assigned text followed
            ' by two terminal entries.
            mnNoList = value

            Items.Clear()
            If Not IsNothing(mnNoList) Then
                For Each nNo As Integer In mnNoList
                    If nNo = 0 Then
                        Items.Add(My.Resources.Strings.WizardNotAssigned)
                    Else
                        Items.Add(String.Format(My.Resources.Strings.WizardTerminal, nNo))
                    End If
                Next nNo
            End If
            ' Nothing is selected after the rebuild, so UpdateDraw applies the error colour.
            UpdateDraw()
        End Set
    End Property

    '<summary>
    '選択されている端子No.を取得または設定します。
    '</summary>
    Public Property SelectedNo() As Integer
        Get
            Try
                ' With no selection, SelectedIndex is -1, which makes the list indexer throw. The
                ' empty Catch turns that into the -1 result below, and a missing list gives -1 as
                ' well.
                If Not IsNothing(mnNoList) Then Return mnNoList(SelectedIndex)
            Catch ex As Exception
            End Try
            Return -1
        End Get
        Set(ByVal value As Integer)
            ' IndexOf gives -1 for a number that is not in the list, which clears the selection
            ' instead of failing.
            If Not IsNothing(mnNoList) Then SelectedIndex = mnNoList.IndexOf(value)
            UpdateDraw()
        End Set
    End Property

    '<summary>
    '追加条件設定されているオプションボードの端子No.変更時にエラー背景色にならないように
    '</summary>
    Public ReadOnly Property IsValidated() As Boolean
        Get
            ' Any selected entry counts as valid, including the not-assigned entry for number 0.
            Return SelectedIndex <> -1
        End Get
    End Property

    '<summary>
    'バリデート状態の時の色を取得または設定します。
    '</summary>
    Public Property ErrorColor() As Color
        Get
            Return moErrorColor
        End Get
        Set(ByVal value As Color)
            moErrorColor = value
            ' Only an unselected control shows the new colour at once; a valid one keeps its
            ' normal background.
            If IsValidated = False Then Me.BackColor = moErrorColor
        End Set
    End Property

    '<summary>
    'コントロールの表示を通常、または、エラー表示に更新します。
    '</summary>
    Private Sub UpdateDraw()
        Dim eColor As Color

        If IsValidated = True Then
            Me.DrawMode = DrawMode.Normal
            ' eColor is never assigned, so this sets Color.Empty, which makes the control fall
            ' back to its default background.
            MyBase.BackColor = eColor
        Else
            ' Owner drawing is switched on only in the error state, so OnDrawItem paints the items
            ' over the error background.
            Me.DrawMode = DrawMode.OwnerDrawFixed
            MyBase.BackColor = moErrorColor
        End If
    End Sub

    '<summary>
    '端子No.が変わった時に発生します。
    '</summary>
    Public Event Selected(ByVal sender As Object, ByVal e As TerminalDropDownList.SelectedEventargs)

    '<summary>
    'アイテムを表示します。
    '</summary>
    Protected Overloads Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
        ' Index -1 arrives when there is no item to draw, such as the edit area with nothing
        ' selected.
        If e.Index = -1 Then Exit Sub

        e.DrawBackground()

        Dim sName As String = Items(e.Index).ToString()

        Using brush As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(e.ForeColor)
            e.Graphics.DrawString(sName, e.Font, brush, e.Bounds)
        End Using
        e.DrawFocusRectangle()

        MyBase.OnDrawItem(e)
    End Sub

    '<summary>
    '選択されているアイテムのインデックスが変化した時に発生します。
    '</summary>
    Protected Overloads Overrides Sub OnSelectedIndexChanged(ByVal e As System.EventArgs)
        ' UpdateDraw runs first, so the colour already matches the new selection before any
        ' handler sees it.
        UpdateDraw()

        MyBase.OnSelectedIndexChanged(e)

        ' The value is read after the base call, and an index of -1 gives -1. Example: with list
        ' {0, 3, 5}, picking the third entry first raises BeforeNo -1 and AfterNo 5.
        Dim nNO = Me.SelectedNo
        RaiseEvent Selected(Me, New SelectedEventargs(mnBeforeNo, nNO))
        ' Remembered so that the next event reports this number as its BeforeNo.
        mnBeforeNo = nNO
    End Sub


    '<summary>
    '端子No.がクリックされた時、または、キーを押した時に変更される値を格納します。
    '</summary>
    <System.Runtime.InteropServices.ComVisible(False)>
    Public Class SelectedEventargs
        Inherits EventArgs

        Private mnBeforeNo As Integer
        Private mnAfterNo As Integer

        '<summary>
        '端子No.がクリックされた時、または、キーを押した時に変更される値を格納します。
        '</summary>
        '<param name="nBeforeNo">変更前の端子No.</param>
        '<param name="nAfterNo">変更後の端子No.</param>
        Public Sub New(ByVal nBeforeNo As Integer, ByVal nAfterNo As Integer)
            Me.mnBeforeNo = nBeforeNo
            Me.mnAfterNo = nAfterNo
        End Sub

        '<summary>
        '変更前の端子No.を取得します。
        '</summary>
        Public ReadOnly Property BeforeNo() As Integer
            Get
                Return Me.mnBeforeNo
            End Get
        End Property

        '<summary>
        '変更後の端子No.を取得します。
        '</summary>
        Public ReadOnly Property AfterNo() As Integer
            Get
                Return Me.mnAfterNo
            End Get
        End Property
    End Class

End Class
End Namespace
