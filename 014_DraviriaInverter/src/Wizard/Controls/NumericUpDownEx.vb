' Extends NumericUpDown with two extra ideas: a valid range of its own, and an optional sorted
' list of permitted values that may lie outside that range. When values are permitted, the base
' Minimum and Maximum are widened to cover them, and OnValueChanged snaps any out-of-range value
' to the nearest permitted value or range bound in the direction of travel. When AutoCorrection is
' off, invalid text stays in the box and is painted with ErrorColor, and ValidChanged fires on
' each transition. The first valid edit turns AutoCorrection back on. SetValue and SetRange are
' the entry points that switch between these modes.
Imports System.Windows.Forms

Namespace Wizard.Controls

    ''' <summary>
    '''     値の入力を受け付けるためのボックスに、1 つの数値を表示します。
    ''' </summary>
    ''' <remarks></remarks>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Class NumericUpDownEx
        Inherits System.Windows.Forms.NumericUpDown

        ''' <summary>
        ''' When True, the base class handles typed text as usual. When False, the raw text is kept
        ''' and checked with TryParse on every change.
        ''' </summary>
        Private mbAutoCorrection As Boolean = True
        ''' <summary>
        ''' mnMinimum and mnMaximum form the control's own valid range. The base range can be wider,
        ''' because it is stretched to reach permitted values.
        ''' </summary>
        Private mnMinimum As Decimal
        Private mnMaximum As Decimal
        ''' <summary>
        ''' Stays sorted ascending once assigned through PermissionValues, which both the index-0
        ''' and last-index lookups and the snapping loops rely on.
        ''' </summary>
        Private mnPermissionValues As List(Of Double) = Nothing
        ''' <summary>
        ''' Last value that OnValueChanged accepted. Comparing it with the new value tells whether
        ''' the user was stepping up or down.
        ''' </summary>
        Private mnBeforeValue As Decimal
        ''' <summary>
        ''' Until ErrorColor is set, this holds the default empty Color.
        ''' </summary>
        Private moErrorColor As Color

        ''' <summary>
        '''     NumericUpDownExコントロールのインスタンスを生成します。
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New()

            ' Turning the IME off keeps composition input out of a box meant for numbers.
            MyBase.ImeMode = System.Windows.Forms.ImeMode.Disable
        End Sub


        ''' <summary>
        '''     値の自動修正を行うかを取得または設定します。
        ''' </summary>
        ''' <value>自動修正を行う場合はTrue。行わない場合はFalse。</value>
        ''' <remarks></remarks>
        <System.ComponentModel.DefaultValue(True)> _
        Public Property AutoCorrection() As Boolean
            Get
                Return mbAutoCorrection
            End Get
            Set(ByVal value As Boolean)
                mbAutoCorrection = value
            End Set
        End Property

        ''' <summary>
        '''     現在の入力値が有効かを示す値を取得します。
        ''' </summary>
        ''' <value>値が有効な場合はTrue。値が無効な場合はFalse。</value>
        ''' <remarks></remarks>
        Public ReadOnly Property IsValidated() As Boolean
            Get
                ' The text is parsed again on every read, so the result follows whatever is
                ' currently typed, not Value.
                Dim nValue As Decimal = Nothing
                Return Me.TryParse(nValue)
            End Get
        End Property

        ''' <summary>
        '''     現在の入力値が無効な場合のテキストの背景色を取得または設定します。
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property ErrorColor() As Color
            Get
                Return moErrorColor
            End Get
            Set(ByVal value As Color)
                moErrorColor = value

                ' The new colour is applied at once only if the current text is invalid. Otherwise
                ' it waits for the next invalid edit.
                If Me.IsValidated Then
                    Exit Property
                End If

                MyBase.BackColor = moErrorColor
            End Set
        End Property

        ''' <summary>
        '''     TextBoxに表示されているテキストを取得または設定します。
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property ValueText() As String
            Get
                ' Reads and writes the raw text box contents, bypassing Value and its range
                ' clamping, so out-of-range text can be shown.
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                MyBase.Text = value
            End Set
        End Property

        ''' <summary>
        '''     コントロールがサポートする最小値を取得または設定します。
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Overloads Property Minimum() As Decimal
            Get
                ' With a permission list (even an empty one), the control's own minimum is
                ' reported rather than the possibly widened base minimum.
                If mnPermissionValues IsNot Nothing Then
                    Return mnMinimum
                End If

                Return MyBase.Minimum
            End Get
            Set(ByVal value As Decimal)
                Dim nPermisson As Decimal = Nothing

                mnMinimum = value

                ' Raising mnMaximum keeps the pair ordered. Only the fields change here, not the
                ' base Maximum.
                If mnMinimum > mnMaximum Then
                    mnMaximum = mnMinimum
                End If

                ' When a permitted value lies below the new minimum, the base minimum stays at it
                ' so the spinner can still reach it.
                If TryGetMinimumPermission(nPermisson) Then
                    If nPermisson < mnMinimum Then
                        MyBase.Minimum = nPermisson
                        Exit Property
                    End If
                End If

                MyBase.Minimum = mnMinimum
            End Set
        End Property

        ''' <summary>
        '''     コントロールがサポートする最大値を取得または設定します。
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Overloads Property Maximum() As Decimal
            Get
                If mnPermissionValues IsNot Nothing Then
                    Return mnMaximum
                End If

                Return MyBase.Maximum
            End Get
            Set(ByVal value As Decimal)
                Dim nPermisson As Decimal = Nothing

                mnMaximum = value

                If mnMinimum > mnMaximum Then
                    mnMinimum = mnMaximum
                End If

                ' Mirrors the Minimum setter. Example: with permitted values [0, 50, 100] and
                ' Maximum set to 20, mnMaximum is 20 but the base Maximum becomes 100, so the up
                ' button can reach 100.
                If TryGetMaximumPermission(nPermisson) Then
                    If nPermisson > mnMaximum Then
                        MyBase.Maximum = nPermisson
                        Exit Property
                    End If
                End If

                MyBase.Maximum = mnMaximum
            End Set
        End Property

        ''' <summary>
        '''     特定の値のセットのみが有効な値がある場合にTrueを返します。
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public ReadOnly Property HasPermissionValues() As Boolean
            Get
                ' A list that is present but empty counts as having no permitted values.
                If mnPermissionValues Is Nothing Then
                    Return False
                End If

                Return mnPermissionValues.Count > 0
            End Get
        End Property

        ''' <summary>
        '''     特定の値のセットのみが有効な値を取得または設定します。
        ''' </summary>
        ''' <value></value>
        ''' <remarks></remarks>
        Public Property PermissionValues() As List(Of Double)
            Get
                Return mnPermissionValues
            End Get
            Set(ByVal value As List(Of Double))
                ' The caller's list object is stored and sorted in place, so the caller sees the
                ' new order and any later change to that list affects this control.
                mnPermissionValues = value

                ' A list cleared or emptied narrows the base range back to the set range. Crossed
                ' bounds leave it alone, as SetRange does.
                If Not Me.HasPermissionValues And mnMinimum <= mnMaximum Then
                    MyBase.Minimum = mnMinimum
                    MyBase.Maximum = mnMaximum
                End If

                If mnPermissionValues Is Nothing Then
                    Exit Property
                End If

                mnPermissionValues.Sort()

                If mnPermissionValues.Count = 0 Then
                    Exit Property
                End If

                ' Widens the base range to cover both the set range and the permitted values.
                ' Example: range 10–20 with values [5, 30] gives base range 5–30.
                MyBase.Minimum = CDec(Math.Min(CDbl(mnMinimum), mnPermissionValues(0)))
                MyBase.Maximum = CDec(Math.Max(CDbl(mnMaximum), mnPermissionValues(mnPermissionValues.Count - 1)))
            End Set
        End Property

        ''' <summary>
        '''     コントロールがサポートする最大値と最小値を設定します。
        ''' </summary>
        ''' <param name="nMinimum">最小値。</param>
        ''' <param name="nMaximum">最大値。</param>
        ''' <remarks></remarks>
        Public Sub SetRange(ByVal nMinimum As Double, ByVal nMaximum As Double)

            ' Properly ordered bounds go through the Minimum and Maximum setters, which also
            ' adjust the base range. Crossed bounds are stored as given, and the base range is
            ' left as it was.
            If nMinimum <= nMaximum Then
                Me.Minimum = CDec(nMinimum)
                Me.Maximum = CDec(nMaximum)
            Else
                mnMinimum = CDec(nMinimum)
                mnMaximum = CDec(nMaximum)
            End If

            Dim nValue As Decimal = Nothing
            Dim oColor As Color = Nothing

            ' Text needs checking again only when AutoCorrection is off, because only then can
            ' invalid text be showing.
            If mbAutoCorrection Then
                Exit Sub
            End If

            ' If the text is valid under the new range, AutoCorrection is switched back on and the
            ' error colour is cleared. ValidChanged(True) is raised only when the colour actually
            ' changed.
            If Me.TryParse(nValue) Then

                mbAutoCorrection = True

                If MyBase.BackColor = oColor Then
                    Exit Sub
                End If

                MyBase.BackColor = oColor

                RaiseEvent ValidChanged(Me, New ValidChangedEventArgs(True))
                Exit Sub
            End If

            ' Text that is still invalid gets the error colour. ValidChanged(False) is raised only
            ' on the first change into that state.
            If MyBase.BackColor = moErrorColor Then
                Exit Sub
            End If

            MyBase.BackColor = moErrorColor

            RaiseEvent ValidChanged(Me, New ValidChangedEventArgs(False))
        End Sub

        ''' <summary>
        '''     表示する数値を設定します。
        ''' </summary>
        ''' <param name="nValue">数値。</param>
        ''' <remarks></remarks>
        Public Sub SetValue(ByVal nValue As Double)

            ' A valid value is assigned through Value, which requires it to lie within the base
            ' Minimum and Maximum. An invalid value is shown as raw text with AutoCorrection off,
            ' so the text-change handling keeps it and marks it with ErrorColor.
            If Me.ValidateValue(nValue) Then

                Me.AutoCorrection = True
                Me.Value = CDec(nValue)

            Else

                Me.AutoCorrection = False
                Me.ValueText = nValue.ToString
            End If
        End Sub

        ''' <summary>
        '''     指定した値が有効かを検証します。
        ''' </summary>
        ''' <param name="nValue">検査する数値。</param>
        ''' <returns>有効な場合はTrue。無効な場合はFalse。</returns>
        ''' <remarks></remarks>
        Public Function ValidateValue(ByVal nValue As Double) As Boolean

            ' Accepts a value inside the control's own range, or one that exactly equals a
            ' permitted value. Example: range 10–20 with values [0, 50] accepts 15 and 50 but
            ' rejects 30.
            If CDbl(mnMinimum) <= nValue And nValue <= CDbl(mnMaximum) Then
                Return True
            End If

            Return Me.HasPermissionValues AndAlso mnPermissionValues.Contains(nValue)
        End Function

        ''' <summary>
        '''     テキスト ボックスの入力値を有効な数値に変換し、その値が有効かを検証します。
        ''' </summary>
        ''' <param name="nValue"></param>
        ''' <returns>入力値が有効な場合はTrue。無効な場合はFalse。</returns>
        ''' <remarks></remarks>
        Private Function TryParse(ByRef nValue As Decimal) As Boolean

            ' Text that fails to parse leaves nValue at zero and returns False. Parsing uses the
            ' current culture's number format.
            nValue = Nothing

            Try
                Dim sText As String = MyBase.Text

                If Not Decimal.TryParse(sText, nValue) Then
                    Return False
                End If

                ' Only the control's own range counts here. A value that is merely inside the
                ' widened base range is still invalid unless it is in the permission list.
                If mnMinimum <= nValue And nValue <= mnMaximum Then
                    Return True
                End If

                If Not Me.HasPermissionValues Then
                    Return False
                End If

                Return mnPermissionValues.Contains(CDbl(nValue))

            Catch
                Return False
            End Try
        End Function

        ''' <summary>
        '''     指定した最小値を取得します。
        ''' </summary>
        ''' <param name="nValue">最小値。</param>
        ''' <returns>最小値を取得できた場合はTrue。取得できない場合はFalse。</returns>
        ''' <remarks></remarks>
        Private Function TryGetMinimumPermission(ByRef nValue As Decimal) As Boolean

            If Not Me.HasPermissionValues Then
                Return False
            End If

            ' Index 0 is the smallest value only because the PermissionValues setter sorted the
            ' list.
            nValue = CDec(mnPermissionValues(0))
            Return True
        End Function

        ''' <summary>
        '''     指定した最大値を取得します。
        ''' </summary>
        ''' <param name="nValue">最大値。</param>
        ''' <returns>最大値を取得できた場合はTrue。取得できない場合はFalse。</returns>
        ''' <remarks></remarks>
        Private Function TryGetMaximumPermission(ByRef nValue As Decimal) As Boolean

            If Not Me.HasPermissionValues Then
                Return False
            End If

            ' The last element is the largest value, which likewise depends on the sort done in
            ' PermissionValues.
            nValue = CDec(mnPermissionValues(mnPermissionValues.Count - 1))
            Return True
        End Function

        ''' <summary>
        '''     現在の入力値が有効から無効に、無効から有効に変わったときに発生するイベントを定義します。
        ''' </summary>
        ''' <param name="sender">現在の入力値の有効、無効が切り替わったオブジェクト。</param>
        ''' <param name="e">現在の入力値が有効であるかを示す値。 </param>
        ''' <remarks></remarks>
        Public Event ValidChanged(ByVal sender As Object, ByVal e As ValidChangedEventArgs)

        ''' <summary>
        '''     ボタンをクリックしたときに、入力値を増やします。
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub UpButton()

            Dim nValue As Decimal = Nothing
            ' With AutoCorrection off, valid typed text is first committed to Value so that the
            ' step starts from what the user typed. Invalid text leaves Value unchanged.
            If Not mbAutoCorrection Then
                If Me.TryParse(nValue) Then
                    Me.Value = nValue
                End If
            End If

            MyBase.UpButton()
        End Sub

        ''' <summary>
        '''     ボタンをクリックしたときに、入力値を減らします。
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub DownButton()

            Dim nValue As Decimal = Nothing

            If Not mbAutoCorrection Then
                If Me.TryParse(nValue) Then
                    Me.Value = nValue
                End If
            End If

            MyBase.DownButton()
        End Sub

        ''' <summary>
        '''     Enterイベントの発生時に実行するイベントハンドラを定義します。
        ''' </summary>
        ''' <param name="e">イベントデータ。</param>
        ''' <remarks></remarks>
        Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)

            Try
                Dim sNumber As String = MyBase.Text

                ' Selecting the whole text on focus means the first keystroke replaces the old
                ' number.
                MyBase.Select(0, sNumber.Length)

                MyBase.OnEnter(e)
            Catch

            End Try
        End Sub

        ''' <summary>
        '''     Leaveイベントの発生時に実行するイベントハンドラを定義します。
        ''' </summary>
        ''' <param name="e">イベントデータ。</param>
        ''' <remarks></remarks>
        Protected Overrides Sub OnLeave(ByVal e As System.EventArgs)

            If mbAutoCorrection Then
                Dim sText As String = MyBase.Text

                ' An emptied box is refilled with Minimum, which is the control's own minimum when
                ' a permission list is set.
                If sText.Length = 0 Then
                    MyBase.Text = Me.Minimum.ToString
                End If
            Else

                Dim nValue As Decimal = Nothing
                ' Valid typed text is committed to Value on leaving. Invalid text is left in place
                ' with its error colour.
                If Me.TryParse(nValue) Then
                    Me.Value = nValue
                End If

            End If

            MyBase.OnLeave(e)
        End Sub

        ''' <summary>
        '''     TextChangedイベントの発生時に実行するイベントハンドラを定義します。
        ''' </summary>
        ''' <param name="source">イベントを発生させたオブジェクト。</param>
        ''' <param name="e">イベントデータ。</param>
        ''' <remarks></remarks>
        Protected Overrides Sub OnTextBoxTextChanged(ByVal source As Object, ByVal e As EventArgs)

            If mbAutoCorrection Then

                ' Assigning the empty Color returns the background to its default while the base
                ' class handles the edit.
                MyBase.BackColor = Nothing

                MyBase.OnTextBoxTextChanged(source, e)
                Exit Sub
            End If

            Dim nValue As Decimal = Nothing

            If Me.TryParse(nValue) Then

                ' The first valid edit restores normal behaviour. The back colour is reset, and
                ' ValidChanged(True) and ValueChanged fire only when an error colour was showing.
                mbAutoCorrection = True

                Dim oColor As Color = Nothing

                If MyBase.BackColor <> oColor Then

                    MyBase.BackColor = oColor

                    RaiseEvent ValidChanged(Me, New ValidChangedEventArgs(True))

                    MyBase.OnValueChanged(e)
                End If

            Else

                ' The error colour check stops ValidChanged(False) from firing again on every
                ' keystroke while the text stays invalid.
                If MyBase.BackColor = moErrorColor Then
                    Exit Sub
                End If

                MyBase.BackColor = moErrorColor

                RaiseEvent ValidChanged(Me, New ValidChangedEventArgs(False))
            End If
        End Sub

        ''' <summary>
        '''     ValueChangedイベントの発生時に実行するイベントハンドラを定義します。
        ''' </summary>
        ''' <param name="e">イベントデータ。</param>
        ''' <remarks></remarks>
        Protected Overrides Sub OnValueChanged(ByVal e As System.EventArgs)
            ' A VB Static local in an instance method is kept per instance. It blocks re-entry
            ' when the MyBase.Value assignments below raise OnValueChanged again. Those nested
            ' calls exit at once, so subscribers get ValueChanged for the unsnapped value and no
            ' further event for the snapped one.
            Static bRunning As Boolean = False

            If bRunning Then
                Exit Sub
            End If

            bRunning = True

            MyBase.OnValueChanged(e)

            Try
                If Me.HasPermissionValues = False Then
                    Exit Sub
                End If

                Dim nValue As Decimal = MyBase.Value

                ' Values inside the control's own range are accepted as they are and recorded as
                ' the new reference point.
                If mnMinimum <= nValue And nValue <= mnMaximum Then

                    mnBeforeValue = nValue
                    Exit Sub
                End If

                Dim bIncrease As Boolean = (mnBeforeValue < nValue)

                ' Going up, the value snaps to the first permitted value at or above it, or to
                ' mnMinimum if that lies between. Example: range 10–20 with values [0, 5, 30].
                ' Stepping up from 0 gives 1, which snaps to 5. Stepping up from 5 gives 6, and
                ' since 10 lies before 30 it snaps to 10.
                If bIncrease Then

                    For nIndex As Integer = 0 To mnPermissionValues.Count - 1

                        ' Permitted values are converted to Integer before they are compared and
                        ' assigned.
                        Dim nPermission As Integer = CInt(mnPermissionValues(nIndex))

                        If nValue <= nPermission Then

                            If nValue < mnMinimum And mnMinimum <= nPermission Then
                                mnBeforeValue = mnMinimum
                                MyBase.Value = mnMinimum
                            Else
                                mnBeforeValue = nPermission
                                MyBase.Value = nPermission
                            End If

                            Exit Sub
                        End If
                    Next

                    ' No permitted value lies above, so a value below the range is pulled up to
                    ' mnMinimum, or to mnMaximum if the bounds are crossed.
                    If nValue < mnMinimum Then

                        If mnMinimum <= mnMaximum Then
                            mnBeforeValue = mnMinimum
                            MyBase.Value = mnMinimum
                        Else
                            mnBeforeValue = mnMaximum
                            MyBase.Value = mnMaximum
                        End If

                        Exit Sub
                    End If

                    Exit Sub
                End If

                ' Going down, the list is scanned from the top for the first permitted value at or
                ' below the current value, and mnMaximum wins if it lies between. Example: range
                ' 10–20 with values [0, 5, 30]. Stepping down from 30 gives 29, and since 20 lies
                ' above 5 it snaps to 20.
                For nIndex As Integer = mnPermissionValues.Count - 1 To 0 Step -1

                    Dim nPermission As Integer = CInt(mnPermissionValues(nIndex))

                    If nPermission <= nValue Then

                        If mnMaximum < nValue And nPermission <= mnMaximum Then
                            mnBeforeValue = mnMaximum
                            MyBase.Value = mnMaximum
                        Else
                            mnBeforeValue = nPermission
                            MyBase.Value = nPermission
                        End If

                        Exit Sub
                    End If
                Next

                ' No permitted value lies below, so a value above the range is pulled down to
                ' mnMaximum, or to mnMinimum if the bounds are crossed.
                If mnMaximum < nValue Then

                    If mnMinimum <= mnMaximum Then
                        mnBeforeValue = mnMaximum
                        MyBase.Value = mnMaximum
                    Else
                        mnBeforeValue = mnMinimum
                        MyBase.Value = mnMinimum
                    End If

                    Exit Sub
                End If

            Finally
                bRunning = False
            End Try
        End Sub
    End Class
End Namespace
