''' <summary>
''' Shared helpers for parsing text and for moving integers between values and byte arrays. Each
''' parser reports success through its Boolean result and hands the value back through a ByRef
''' argument. The splitters cut comma-separated text into string arrays, byte arrays or
''' dictionaries, and can skip commas that sit inside double quotes. The byte readers put bytes in
''' the chosen order and pass them to BitConverter, while the writers format the value as
''' zero-padded hex and cut it into two-digit bytes. Overloads taking chngPnt encode the value on
''' write and decode it on read: at or above the threshold it is stored at a tenth of its size,
''' below it the value is stored negated.
''' </summary>
Friend Module GlobalModule

    ''' <summary>
    ''' モニタ管理構造体
    ''' </summary>
    ''' <remarks></remarks>
    <Runtime.InteropServices.ComVisible(False)> Public Structure MonitorTbl
        ''' <summary>
        ''' モニタカウント
        ''' </summary>
        ''' <remarks></remarks>
        Public MonitorCount As Integer
        ''' <summary>
        ''' モニタID
        ''' </summary>
        ''' <remarks></remarks>
        Public MonitorID() As String
        ''' <summary>
        ''' モニタ名称
        ''' </summary>
        ''' <remarks></remarks>
        Public MonitorName() As String
        ''' <summary>
        ''' モニタアドレス
        ''' </summary>
        ''' <remarks></remarks>
        Public MonitorAddr() As UInt16
        ''' <summary>
        ''' モニタサイズ
        ''' </summary>
        ''' <remarks></remarks>
        Public MonitorSize() As Byte
        ''' <summary>
        ''' モニタ小数点
        ''' </summary>
        ''' <remarks></remarks>
        Public MonitorDec() As Integer
        ''' <summary>
        ''' モニタ換算値
        ''' </summary>
        ''' <remarks></remarks>
        Public MonitorCnvsnVal() As Double
        ''' <summary>
        ''' モニタ値
        ''' </summary>
        ''' <remarks></remarks>
        Public MonitorValue() As Double
        ''' <summary>
        ''' トレースフラグ
        ''' </summary>
        ''' <remarks></remarks>
        Public TraceFlag() As Boolean
        ''' <summary>
        ''' トレース倍率
        ''' </summary>
        ''' <remarks></remarks>
        Public Ratio() As Integer

        ''' <summary>
        ''' ビットレシオ最大
        ''' </summary>
        ''' <remarks></remarks>
        Public TraceMaxValue As Integer
        ''' <summary>
        ''' ビットレシオ小計
        ''' </summary>
        ''' <remarks></remarks>
        Public TraceMinValue As Integer
        ''' <summary>
        ''' トレース間隔
        ''' </summary>
        ''' <remarks></remarks>
        Public TraceCycle As Integer
        ''' <summary>
        ''' トレース表示領域
        ''' </summary>
        ''' <remarks></remarks>
        Public DisplayArea As Integer
    End Structure
    ''' <summary>
    ''' トレース管理構造体
    ''' </summary>
    ''' <remarks></remarks>
    <Runtime.InteropServices.ComVisible(False)> Public Structure TraceHistoryTbl
        ''' <summary>
        ''' TickCount型のトレース開始時間
        ''' </summary>
        ''' <remarks></remarks>
        Public stime As Int64
        ''' <summary>
        ''' トレース開始からの経過時間
        ''' </summary>
        ''' <remarks></remarks>
        Public time As Int64
        ''' <summary>
        ''' データ間隔時間
        ''' </summary>
        ''' <remarks></remarks>
        Public dt As Double
    End Structure
    ''' <summary>
    ''' トレースデータ管理構造体
    ''' </summary>
    ''' <remarks></remarks>
    <Runtime.InteropServices.ComVisible(False)> Public Structure traceDataTbl
        ''' <summary>
        ''' トレースデータ
        ''' </summary>
        ''' <remarks></remarks>
        Public data() As Double
    End Structure

#Region "変換関数"

    ''' <summary>
    ''' バイト変換
    ''' </summary>
    ''' <param name="str"></param>
    ''' <param name="out"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function StrToByte(ByVal str As String, ByRef out As Byte) As Boolean
        ' Any conversion error jumps to ErrLabel, so the function returns False instead of
        ' throwing, and out keeps whatever value it had before.
        On Error GoTo ErrLabel
        Dim blret As Boolean = False

        ' CByte turns a Nothing string into 0, so without this check a missing value would look
        ' like a successful parse of zero.
        If IsNothing(str) Then
            GoTo ErrLabel
        End If

        ' CByte also accepts text such as "&H1F" and rounds fractional text to a whole byte, while
        ' anything outside 0 to 255 fails; the Byte overload of GetValueToList relies on this for
        ' each item.
        out = CByte(str)
        blret = True

        Return blret
ErrLabel:
        Return False
    End Function
    ''' <summary>
    ''' 16進数変換(10進数で出力する)
    ''' </summary>
    ''' <param name="str"></param>
    ''' <param name="oi"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function StrHexToInt(ByVal str As String, ByRef oi As Integer) As Boolean
        On Error GoTo ErrLabel
        Dim ret As Boolean = False

        ' CInt("&H" & Nothing) would fail anyway, but this check routes Nothing straight to the
        ' False exit.
        If IsNothing(str) Then
            GoTo ErrLabel
        End If

        ' The "&H" prefix makes CInt read the text as hexadecimal, so "1F" gives 31 and "ff" gives
        ' 255; an empty string leaves just "&H", which fails.
        oi = CInt("&H" & str)

        ret = True

        Return ret
ErrLabel:
        Return False
    End Function

    ''' <summary>
    ''' 整数変換
    ''' </summary>
    ''' <param name="str"></param>
    ''' <param name="oi"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function StrToInt(ByVal str As String, ByRef oi As Integer) As Boolean
        On Error GoTo ErrLabel

        Dim Ret As Boolean = False

        ' CInt treats Nothing as 0, so this check keeps a missing value from being reported as a
        ' successful zero.
        If IsNothing(str) Then
            GoTo ErrLabel
        End If

        ' CInt reads the text in the current culture and rounds any fractional part to an Integer;
        ' text with an "&H" prefix is read as hex.
        oi = CInt(str)

        Ret = True

        Return Ret
ErrLabel:
        Return False
    End Function

    ''' <summary>
    ''' 大数可変換（パラメータ設定で0000～9999を許容するために必要）
    ''' </summary>
    ''' <param name="str">変換対象文字列</param>
    ''' <param name="out">変換後文字列</param>
    ''' <returns>成否</returns>
    ''' <remarks></remarks>
    Public Function StrToLong(ByVal str As String, ByRef out As Long) As Boolean
        On Error GoTo ErrLabel

        Dim Ret As Boolean = False

        ' Without this check CLng would turn Nothing into 0 and report success.
        If IsNothing(str) Then
            GoTo ErrLabel
        End If

        ' Leading zeros are accepted, so "0099" gives 99, and values past the Integer range still
        ' fit in a Long.
        out = CLng(str)

        Ret = True

        Return Ret
ErrLabel:
        Return False
    End Function

    ''' <summary>
    ''' bool変換
    ''' </summary>
    ''' <param name="str"></param>
    ''' <param name="out"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function StrToBool(ByVal str As String, ByRef out As Boolean) As Boolean
        On Error GoTo ErrLabel

        Dim Ret As Boolean = False

        If IsNothing(str) Then
            GoTo ErrLabel
        End If

        '先頭が"true"に合致する（TrueやTRUEも可）
        If str.Trim.StartsWith(Boolean.TrueString, StringComparison.CurrentCultureIgnoreCase) Then
            out = True
            'False のケース
        ElseIf str.Trim.StartsWith(Boolean.FalseString, StringComparison.CurrentCultureIgnoreCase) Then
            out = False
        Else
            ' Any other text, such as "", "1" or "yes", fails and leaves out unchanged.
            GoTo ErrLabel
        End If

        Ret = True
        Return Ret
ErrLabel:
        Return False
    End Function

#End Region

#Region "データ分割"

    ''' <summary>
    ''' ”,”区切りデータをリストに変換
    ''' </summary>
    ''' <param name="valStr">区切り文字列</param>
    ''' <param name="oList">リスト変換後文字配列</param>
    ''' <returns>成否</returns>
    ''' <remarks></remarks>
    Public Function GetValueToList(ByVal valStr As String, ByRef oList() As String) As Boolean
        Dim blret As Boolean = False
        Dim rest As String
        Dim idx As Integer
        Dim cnt As Integer
        Dim bEnd As Boolean
        Dim startIdx As Integer
        Dim qIdx As Integer
        Dim qEnd As Integer
        Dim okey As String

        If IsNothing(valStr) Then
            'NOP
            GoTo ErrLabel
        End If

        ' The scan looks for the next comma from startIdx and moves startIdx past any quoted
        ' section found before that comma, so the comma inside `a, "b,c" ,d` is skipped and the
        ' result is "a", "b,c", "d".
        rest = valStr
        cnt = 0
        bEnd = False
        startIdx = 0

        Do

            ' The array grows by one slot on each item. Passes that only move startIdx resize it
            ' to the same length, so those passes change nothing.
            ReDim Preserve oList(cnt)

            ' The search starts at startIdx, which is 0 for a new item or just past a quote when
            ' the previous pass skipped a quoted section.
            idx = rest.IndexOf(",", startIdx)

            If idx >= 0 Then
                'ダブルコーテーション内の区切りは読み飛ばす
                qIdx = rest.IndexOf("""", startIdx, idx - startIdx)
                ' A quote between the search start and the comma means the comma may be inside
                ' quotes, so the method looks for the closing quote.
                If 0 <= qIdx Then
                    ' The closing quote is searched for only up to the comma. If it is found, the
                    ' quoted part ends before the comma, and the next pass searches again from
                    ' just after it.
                    qEnd = rest.IndexOf("""", qIdx + 1, idx - (qIdx + 1))
                    If 0 <= qEnd Then
                        startIdx = qEnd + 1
                        Continue Do
                    End If
                    ' The quote opened before the comma but did not close before it, so the comma
                    ' is quoted; the scan resumes after the next quote at or past the comma. For `
                    ' "b,c" ,d` the comma is at 3 and the closing quote at 5, so the search
                    ' restarts at 6.
                    startIdx = rest.IndexOf("""", idx) + 1
                    ' IndexOf returned -1, so startIdx is 0: the quote never closes, and the comma
                    ' is used as a separator after all.
                    If 0 < startIdx Then
                        Continue Do
                    End If
                End If
            End If

            ' Reset because rest is about to be cut down to the text after this comma, so old
            ' positions no longer apply.
            startIdx = 0

            If idx >= 0 Then
                ' TrimString strips a wrapping pair of quotes only when the item starts and ends
                ' with one. Replace then removes every remaining quote, so no item can contain a
                ' double quote.
                okey = TrimString(Left(rest, idx))
                okey = okey.Replace("""", "")

                oList.SetValue(okey, cnt)

                ' Drops the item and its comma, e.g. rest "a,b" becomes "b".
                rest = Right(rest, rest.Length - idx - 1)

                cnt = cnt + 1
            Else
                ' No comma is left, so the rest is the last item. An empty input still yields one
                ' empty element and True, while only Nothing returns False.
                okey = TrimString(rest)
                okey = okey.Replace("""", "")
                oList.SetValue(okey, cnt)
                blret = True
                bEnd = True
            End If
        Loop Until bEnd

ErrLabel:
        Return blret

    End Function

    ''' <summary>
    ''' ”,”区切りデータをディクショナリーに変換
    ''' </summary>
    ''' <param name="sTarget">区切り文字列</param>
    ''' <param name="oDict">リスト変換後ディクショナリー</param>
    ''' <returns>成否</returns>
    ''' <remarks></remarks>
    Public Function GetValueToDict(ByVal sTarget As String, ByRef oDict As Dictionary(Of String, String)) As Boolean
        Dim ret As Boolean
        Dim rest As String
        Dim idx As Integer
        Dim startIdx As Integer
        Dim qIdx As Integer
        Dim qEnd As Integer
        Dim okey As String
        Dim buf As String()

        If IsNothing(sTarget) Then
            'NOP
            GoTo ErrLabel
        End If

        rest = sTarget
        ' The caller's dictionary is replaced by a new, empty one, so earlier entries are not
        ' kept. When sTarget is Nothing, the method returns False before this line and oDict is
        ' left as it was.
        oDict = New Dictionary(Of String, String)
        startIdx = 0
        ret = False

        Do
            ' Same quote-aware comma scan as the String overload of GetValueToList, so a comma
            ' inside "..." stays part of the entry.
            idx = rest.IndexOf(",", startIdx)

            If idx >= 0 Then
                'ダブルコーテーション内の区切りは読み飛ばす
                qIdx = rest.IndexOf("""", startIdx, idx - startIdx)
                If 0 <= qIdx Then
                    qEnd = rest.IndexOf("""", qIdx + 1, idx - (qIdx + 1))
                    If 0 <= qEnd Then
                        startIdx = qEnd + 1
                        Continue Do
                    End If
                    startIdx = rest.IndexOf("""", idx) + 1
                    If 0 < startIdx Then
                        Continue Do
                    End If
                End If
            End If

            startIdx = 0

            If idx >= 0 Then
                okey = TrimString(Left(rest, idx))
                okey = okey.Replace("""", "")
                ' Each entry needs a ':' so that buf(1) exists. Text after a second colon is
                ' dropped, so "a:b:c" stores key "a" with value "b".
                buf = okey.Split(":"c)
                ' Dictionary.Add throws on a repeated key, so each key may appear only once in the
                ' input.
                oDict.Add(buf(0), buf(1))

                rest = Right(rest, rest.Length - idx - 1)
            Else
                okey = TrimString(rest)
                okey = okey.Replace("""", "")
                buf = okey.Split(":"c)
                oDict.Add(buf(0), buf(1))
                ret = True
                Exit Do
            End If
        Loop

        ' Returned on the normal path so that the ErrLabel line below runs only for Nothing input.
        Return ret

ErrLabel:
        Return False
    End Function

    ''' <summary>
    ''' ”,”区切りデータをバイトリストに変換
    ''' </summary>
    ''' <param name="valStr">区切り文字列</param>
    ''' <param name="oList">リスト変換後文字配列</param>
    ''' <returns>成否</returns>
    ''' <remarks></remarks>
    Public Function GetValueToList(ByVal valStr As String, ByRef oList() As Byte) As Boolean
        Dim blret As Boolean = False
        Dim rest As String
        Dim idx As Integer
        Dim cnt As Integer
        Dim bEnd As Boolean
        Dim okey As Byte

        ' Both Nothing and "" return False before oList is resized, so the caller's array is left
        ' as it was.
        If IsNothing(valStr) Or valStr = "" Then
            'NOP
            GoTo ErrLabel
        End If

        rest = valStr
        cnt = 0
        bEnd = False

        Do

            ReDim Preserve oList(cnt)

            ' This overload does no quote handling and always searches from the start of rest, so
            ' every comma splits.
            idx = rest.IndexOf(",")

            If idx >= 0 Then
                ' A comma at position 0 means an empty item, as in "1,,2", or a leading comma. It
                ' is dropped without storing anything, so "1,,2" gives {1, 2}.
                If idx > 0 Then
                    ' Items are trimmed and parsed with StrToByte. The first bad item, such as
                    ' "256" or "x", stops the loop with False, and oList keeps the values stored
                    ' before it.
                    If StrToByte(TrimString(Left(rest, idx)), okey) = False Then
                        blret = False
                        Exit Do
                    End If

                    oList.SetValue(okey, cnt)
                    rest = Right(rest, rest.Length - idx - 1)
                    cnt = cnt + 1
                Else
                    rest = Right(rest, rest.Length - 1)
                End If

            Else
                ' A trailing empty rest stores nothing at this step but still counts as success.
                If rest <> "" Then
                    If StrToByte(TrimString(rest), okey) = False Then
                        blret = False
                        Exit Do
                    End If

                    oList.SetValue(okey, cnt)
                End If

                blret = True
                bEnd = True
            End If

        Loop Until bEnd

        Return blret

ErrLabel:

        Return blret

    End Function

#End Region

    ''' <summary>
    ''' キーと値の分割 =で分割 先頭の空白と文字列終端の空白はカット
    ''' </summary>
    ''' <param name="baseStr">=区切り文字列</param>
    ''' <param name="okey">キー</param>
    ''' <param name="oval">値</param>
    ''' <returns>成否</returns>
    ''' <remarks></remarks>
    Public Function GetKeyAndValue(ByVal baseStr As String, ByRef okey As String, ByRef oval As String) As Boolean
        okey = ""
        oval = ""
        Dim blRet As Boolean = False
        Dim sIntermediate As String
        Dim nIdx As Integer

        If IsNothing(baseStr) Then
            'NOP
            blRet = False
        Else
            nIdx = baseStr.IndexOf("=")
            ' The index must be greater than 0, so a line that starts with '=' counts as having no
            ' key and fails. Only the first '=' splits, so "a = b=c" gives key "a" and value
            ' "b=c".
            If nIdx > 0 Then
                ' Both parts are trimmed of half-width and full-width spaces only; tabs stay. On
                ' failure okey and oval stay "" because they were cleared at the start.
                sIntermediate = Left(baseStr, nIdx)
                '名称部分の礼最後尾の空白列はカットしておく
                okey = sIntermediate.Trim(" "c, "　"c)
                ' Takes everything after the first '='; an empty value such as "key=" still counts
                ' as success.
                sIntermediate = Right(baseStr, baseStr.Length - nIdx - 1)
                '代入部分の先頭及び末尾の空白はカットしておく
                oval = sIntermediate.Trim(" "c, "　"c)
                blRet = True
            Else
                '区切りが見つからなかった場合
                blRet = False
            End If
        End If
        Return blRet
    End Function

    ''' <summary>
    ''' 文字列から"および先頭の空白,タブ,改行を削除
    ''' </summary>
    ''' <param name="baseStr"></param>
    ''' <returns>文字整形後の文字列</returns>
    ''' <remarks></remarks>
    Public Function TrimString(ByVal baseStr As String) As String
        Dim buf1 As String
        Dim buf2 As String

        If IsNothing(baseStr) = False Then
            ' The length check stops a lone `"` from counting as a wrapping pair. The pair is
            ' stripped before trimming, so ` "x" ` keeps its quotes: Trim leaves `"x"`.
            If baseStr.StartsWith("""") And baseStr.EndsWith("""") And baseStr.Length > 1 Then
                buf1 = Left(baseStr, baseStr.Length - 1)
                buf2 = Right(buf1, buf1.Length - 1)
            Else
                buf2 = baseStr
            End If
            ' VB Trim removes the leading and trailing spaces left after any quotes are stripped.
            buf2 = Trim(buf2)
        Else
            buf2 = ""
        End If

        Return buf2

    End Function

#Region "デバイスバイナリ関連共通関数"

#Region "符号なし"
#Region "Int16"

    ''' <summary>
    ''' Int16([B:0x00])⇒Int16変換
    ''' </summary>
    ''' <param name="ibt">バイト配列</param>
    ''' <param name="offset">配列開始位置</param>
    ''' <returns>変換値</returns>
    ''' <remarks></remarks>
    Private Function ByteToUInt16(ByVal ibt As Byte(), _
                                   ByVal offset As Integer) As UInt64

        ' Little-endian shortcut; the UInt16 result is widened to the UInt64 return type.
        Return ByteToUInt16(ibt, offset, True)

    End Function
    ''' <summary>
    ''' Int16([B:0x00])⇒Int32変換
    ''' </summary>
    ''' <param name="ibt">バイト配列</param>
    ''' <param name="offset">配列開始位置</param>
    ''' <param name="eFlg">エンディアンフラグ(True:リトルエンディアン,False:ビッグエンディアン</param>
    ''' <returns>変換値</returns>
    ''' <remarks></remarks>
    Public Function ByteToUInt16(ByVal ibt As Byte(), _
                                    ByVal offset As Integer, _
                                    ByVal eFlg As Boolean, _
                                    ByVal chngPnt As Int64) As Int64

        ' Decodes a value written by UInt16ToByte with the same chngPnt: a raw value whose tenfold
        ' is at least chngPnt is multiplied by ten. With chngPnt 1000, raw 150 reads as 1500 and
        ' raw 50 stays 50.
        Dim dt As Int64 = ByteToUInt16(ibt, offset, eFlg)
        If chngPnt <> 0 Then
            If chngPnt <= dt * 10 Then
                dt = dt * 10
            ElseIf chngPnt * -1 < dt And dt <= -1 Then
                dt = dt * -1
            End If
        End If

        Return dt

    End Function

    ''' <summary>
    ''' Int16([B:0x00])⇒UInt16変換
    ''' </summary>
    ''' <param name="ibt">バイト配列</param>
    ''' <param name="offset">配列開始位置</param>
    ''' <param name="eFlg">エンディアンフラグ(True:リトルエンディアン,False:ビッグエンディアン</param>
    ''' <returns>変換値</returns>
    ''' <remarks></remarks>
    Private Function ByteToUInt16(ByVal ibt As Byte(), _
                                   ByVal offset As Integer, _
                                   ByVal eFlg As Boolean) As UInt16

        Dim buf(1) As Byte
        Dim ret As UInt16

        If IsNothing(ibt) = False Then
            ' Too few bytes after offset, or a Nothing array, yields 0, which looks the same as a
            ' real zero.
            If offset + 2 <= ibt.Length Then
                ' True copies the bytes in order and BitConverter reads them in machine order,
                ' little-endian on x86 and x64. For bytes 34 12, True gives &H1234 (4660) and
                ' False gives &H3412.
                If eFlg Then
                    buf(0) = ibt(offset)
                    buf(1) = ibt(offset + 1)
                Else
                    buf(1) = ibt(offset)
                    buf(0) = ibt(offset + 1)
                End If
                ret = BitConverter.ToUInt16(buf, 0)
            Else
                ret = 0
            End If
        Else
            ret = 0
        End If

        Return ret

    End Function

#End Region

#Region "Int8"

    ''' <summary>
    ''' Int8([B:0x00])⇒UInt16変換
    ''' </summary>
    ''' <param name="ibt">バイト配列</param>
    ''' <param name="offset">配列開始位置</param>
    ''' <returns>変換値</returns>
    ''' <remarks></remarks>
    Public Function ByteToUInt8(ByVal ibt As Byte(), _
                               ByVal offset As Integer) As UInt16

        Dim ret As UInt16

        ' Reads one byte with no Nothing or range check, so a bad offset throws instead of
        ' returning 0 as the multi-byte readers do.
        ret = ibt(offset)

        Return ret

    End Function

#End Region

#End Region

#Region "符号あり"

#Region "Int8"

    ''' <summary>
    ''' Int8([B:0x00])⇒Int16変換
    ''' </summary>
    ''' <param name="ibt">バイト配列</param>
    ''' <param name="offset">配列開始位置</param>
    ''' <returns>変換値</returns>
    ''' <remarks>
    ''' DEFに合わせるため、基本的に4桁表記で処理する
    ''' </remarks>
    Public Function ByteToInt8(ByVal ibt As Byte(), _
                              ByVal offset As Integer) As Int16

        Dim buf(1) As Byte
        Dim ret As Int16

        ' When the high bit is set, the byte is sign-extended by pairing it with a leading FF byte
        ' and reading the pair big-endian. For example, FE becomes FF FE, which is -2.
        If (ibt(offset) And &H80) = &H80 Then
            '符号フラグが立っていた場合
            buf(0) = &HFF
            buf(1) = ibt(offset)
            ret = ByteToInt16(buf, 0, False)
        Else
            ' High bit clear: the byte is already 0 to 127 and is used as it is.
            ret = CType(ibt(offset), Int16)
        End If

        Return ret

    End Function

#End Region

#Region "Int16"

    ''' <summary>
    ''' Int16([B:0x00])⇒Int32変換
    ''' </summary>
    ''' <param name="ibt">バイト配列</param>
    ''' <param name="offset">配列開始位置</param>
    ''' <returns>変換値</returns>
    ''' <remarks></remarks>
    Public Function ByteToInt16(ByVal ibt As Byte(), _
                               ByVal offset As Integer) As Int16

        ' Two-argument form defaults to little-endian.
        Return ByteToInt16(ibt, offset, True)

    End Function

    ''' <summary>
    ''' Int16([B:0x00])⇒Int32変換
    ''' </summary>
    ''' <param name="ibt">バイト配列</param>
    ''' <param name="offset">配列開始位置</param>
    ''' <param name="eFlg">エンディアンフラグ(True:リトルエンディアン,False:ビッグエンディアン</param>
    ''' <returns>変換値</returns>
    ''' <remarks></remarks>
    Public Function ByteToInt16(ByVal ibt As Byte(), _
                                    ByVal offset As Integer, _
                                    ByVal eFlg As Boolean, _
                                    ByVal chngPnt As Int64) As Int64

        Dim ret As Int64 = ByteToInt16(ibt, offset, eFlg)

        ' Inverse of the chngPnt branch of Int16ToByte. With chngPnt 1000, raw 150 becomes 1500
        ' because 1500 ≥ 1000, and raw -50 becomes 50 because -1000 < -50 ≤ -1; raw -1500 fails
        ' both tests and is returned unchanged.
        If chngPnt <> 0 Then
            If chngPnt <= ret * 10 Then
                ret = ret * 10
            ElseIf chngPnt * -1 < ret And ret <= -1 Then
                ret = ret * -1
            End If
        End If

        Return ret

    End Function

    ''' <summary>
    ''' Int16([B:0x00])⇒Int16変換
    ''' </summary>
    ''' <param name="ibt">バイト配列</param>
    ''' <param name="offset">配列開始位置</param>
    ''' <param name="eFlg">エンディアンフラグ(True:リトルエンディアン,False:ビッグエンディアン</param>
    ''' <returns>変換値</returns>
    ''' <remarks></remarks>
    Public Function ByteToInt16(ByVal ibt As Byte(), _
                                ByVal offset As Integer, _
                                ByVal eFlg As Boolean) As Int16

        Dim buf(1) As Byte
        Dim ret As Int16

        If IsNothing(ibt) = False Then
            ' Needs two bytes from offset; otherwise, or for Nothing, the result is 0.
            If offset + 2 <= ibt.Length Then
                If eFlg Then
                    buf(0) = ibt(offset)
                    buf(1) = ibt(offset + 1)
                Else
                    buf(1) = ibt(offset)
                    buf(0) = ibt(offset + 1)
                End If
                ' ToInt16 reads the top bit as a sign, so FF FF gives -1 here where the UInt16
                ' reader gives 65535.
                ret = BitConverter.ToInt16(buf, 0)
            Else
                ret = 0
            End If
        Else
            ret = 0
        End If

        Return ret

    End Function

#End Region

#Region "Int32"

    ''' <summary>
    ''' Int32([B:0x00])⇒Int64変換
    ''' </summary>
    ''' <param name="ibt">バイト配列</param>
    ''' <param name="offset">配列開始位置</param>
    ''' <param name="eFlg">エンディアンフラグ(True:リトルエンディアン,False:ビッグエンディアン</param>
    ''' <returns>変換値</returns>
    ''' <remarks></remarks>
    Public Function ByteToUInt32(ByVal ibt As Byte(), _
                                    ByVal offset As Integer, _
                                    ByVal eFlg As Boolean, _
                                    ByVal chngPnt As Int64) As Int64

        ' Same chngPnt decoding as the 16-bit readers. Because the UInt32 value is never negative,
        ' only the tenfold branch can apply.
        Dim dt As Int64 = ByteToUInt32(ibt, offset, eFlg)
        If chngPnt <> 0 Then
            If chngPnt <= dt * 10 Then
                dt = dt * 10
            ElseIf chngPnt * -1 < dt And dt <= -1 Then
                dt = dt * -1
            End If
        End If

        Return dt

    End Function

    ''' <summary>
    ''' Int32([B:0x00-0x03])⇒UInt32変換
    ''' </summary>
    ''' <param name="ibt">バイト配列</param>
    ''' <param name="offset">配列開始位置</param>
    ''' <param name="eFlg">エンディアンフラグ(True:リトルエンディアン,False:ビッグエンディアン</param>
    ''' <returns>変換値</returns>
    ''' <remarks>
    ''' </remarks>
    Public Function ByteToUInt32(ByVal ibt As Byte(), _
                                  ByVal offset As Integer, _
                                  ByVal eFlg As Boolean) As UInt32

        Dim buf(3) As Byte
        Dim i As Integer
        Dim ret As UInt32

        If IsNothing(ibt) = False Then
            ' Four bytes are needed from offset; a short or Nothing array gives 0.
            If offset + 4 <= ibt.Length Then
                If eFlg Then
                    For i = 0 To 3
                        buf(i) = ibt(offset + i)
                    Next
                Else
                    ' Big-endian input is reversed into buf, so input 12 34 56 78 with False
                    ' becomes &H12345678.
                    For i = 0 To 3
                        buf(3 - i) = ibt(offset + i)
                    Next
                End If
                ret = BitConverter.ToUInt32(buf, 0)
            Else
                ret = 0
            End If
        Else
            ret = 0
        End If

        Return ret

    End Function

    ''' <summary>
    ''' Int32([B:0x00-0x03])⇒Int32変換
    ''' </summary>
    ''' <param name="ibt">バイト配列</param>
    ''' <param name="offset">配列開始位置</param>
    ''' <param name="eFlg">エンディアンフラグ(True:リトルエンディアン,False:ビッグエンディアン</param>
    ''' <returns>変換値</returns>
    ''' <remarks></remarks>
    Public Function ByteToInt32(ByVal ibt As Byte(), _
                                    ByVal offset As Integer, _
                                    ByVal eFlg As Boolean, _
                                    ByVal chngPnt As Int64) As Int64

        ' Same threshold decoding as ByteToInt16: raw -50 with chngPnt 1000 comes back as 50, and
        ' raw 150 as 1500.
        Dim dt As Int64 = ByteToInt32(ibt, offset, eFlg)
        If chngPnt <> 0 Then
            If chngPnt <= dt * 10 Then
                dt = dt * 10
            ElseIf chngPnt * -1 < dt And dt <= -1 Then
                dt = dt * -1
            End If
        End If

        Return dt

    End Function

    ''' <summary>
    ''' Int32([B:0x00-0x03])⇒Int32変換
    ''' </summary>
    ''' <param name="ibt">バイト配列</param>
    ''' <param name="offset">配列開始位置</param>
    ''' <param name="eFlg">エンディアンフラグ(True:リトルエンディアン,False:ビッグエンディアン</param>
    ''' <returns>変換値</returns>
    ''' <remarks></remarks>
    Public Function ByteToInt32(ByVal ibt As Byte(), _
                                ByVal offset As Integer, _
                                ByVal eFlg As Boolean) As Int32

        Dim buf(3) As Byte
        Dim i As Integer
        Dim ret As Int32

        If IsNothing(ibt) = False Then
            If offset + 4 <= ibt.Length Then
                If eFlg Then
                    For i = 0 To 3
                        buf(i) = ibt(offset + i)
                    Next
                Else
                    For i = 0 To 3
                        buf(3 - i) = ibt(offset + i)
                    Next
                End If
                ' Four bytes with the top bit set come back as a negative Int32, which can then
                ' reach the negation branch of the caller.
                ret = BitConverter.ToInt32(buf, 0)
            Else
                ret = 0
            End If
        Else
            ret = 0
        End If

        Return ret

    End Function

#End Region

#Region "Int64"

    ''' <summary>
    ''' Int64([B:0x00-0x07])⇒UInt64変換
    ''' </summary>
    ''' <param name="ibt">バイト配列</param>
    ''' <param name="offset">配列開始位置</param>
    ''' <param name="eFlg">エンディアンフラグ(True:リトルエンディアン,False:ビッグエンディアン</param>
    ''' <returns>変換値</returns>
    ''' <remarks>
    ''' </remarks>
    Public Function ByteToUInt64(ByVal ibt As Byte(), _
                                    ByVal offset As Integer, _
                                    ByVal eFlg As Boolean, _
                                    ByVal chngPnt As Int64) As Int64

        ' Reads through the signed ByteToInt64. Eight bytes with the top bit set therefore come
        ' back negative and go through the same threshold tests as signed data.
        Dim dt As Int64 = ByteToInt64(ibt, offset, eFlg)
        If chngPnt <> 0 Then
            If chngPnt <= dt * 10 Then
                dt = dt * 10
            ElseIf chngPnt * -1 < dt And dt <= -1 Then
                dt = dt * -1
            End If
        End If

        Return dt

    End Function

    ''' <summary>
    ''' Int64([B:0x00-0x07])⇒Int64変換
    ''' </summary>
    ''' <param name="ibt">バイト配列</param>
    ''' <param name="offset">配列開始位置</param>
    ''' <param name="eFlg">エンディアンフラグ(True:リトルエンディアン,False:ビッグエンディアン</param>
    ''' <returns>変換値</returns>
    ''' <remarks>
    ''' </remarks>
    Public Function ByteToInt64(ByVal ibt As Byte(), _
                                    ByVal offset As Integer, _
                                    ByVal eFlg As Boolean, _
                                    ByVal chngPnt As Int64) As Int64

        ' Same threshold decoding as the smaller readers, applied to all eight bytes.
        Dim dt As Int64 = ByteToInt64(ibt, offset, eFlg)
        If chngPnt <> 0 Then
            If chngPnt <= dt * 10 Then
                dt = dt * 10
            ElseIf chngPnt * -1 < dt And dt <= -1 Then
                dt = dt * -1
            End If
        End If

        Return dt

    End Function

    ''' <summary>
    ''' Int64([B:0x00-0x07])⇒Int64変換
    ''' </summary>
    ''' <param name="ibt">バイト配列</param>
    ''' <param name="offset">配列開始位置</param>
    ''' <param name="eFlg">エンディアンフラグ(True:リトルエンディアン,False:ビッグエンディアン</param>
    ''' <returns>変換値</returns>
    ''' <remarks></remarks>
    Public Function ByteToInt64(ByVal ibt As Byte(), _
                                ByVal offset As Integer, _
                                ByVal eFlg As Boolean) As Int64

        Dim buf(7) As Byte
        Dim i As Integer
        Dim ret As Int64

        If IsNothing(ibt) = False Then
            ' Eight bytes are needed from offset; otherwise, or for Nothing, the result is 0.
            If offset + 8 <= ibt.Length Then
                If eFlg Then
                    For i = 0 To 7
                        buf(i) = ibt(offset + i)
                    Next
                Else
                    ' False reverses all eight bytes, so the first input byte becomes the most
                    ' significant one.
                    For i = 0 To 7
                        buf(7 - i) = ibt(offset + i)
                    Next
                End If
                ret = BitConverter.ToInt64(buf, 0)
            Else
                ret = 0
            End If
        Else
            ret = 0
        End If

        Return ret
    End Function

#End Region

#End Region

#End Region

#Region "データ->バイト変換"
#Region "符号なし"
#Region "UInt16"
    ''' <summary>
    ''' UInt16(Short)⇒Byte配列変換
    ''' </summary>
    ''' <param name="idt">変換値</param>
    ''' <param name="obt">変換結果バイト配列</param>
    ''' <remarks>
    ''' </remarks>
    Public Sub Int16ToByte(ByVal idt As UInt16, _
                                     ByRef obt As Byte())


        ' Two-argument form writes little-endian.
        Int16ToByte(idt, obt, True)

        Return

    End Sub
    ''' <summary>
    ''' UInt16(Short)⇒Byte配列変換
    ''' </summary>
    ''' <param name="idt">変換値</param>
    ''' <param name="obt">変換結果バイト配列</param>
    ''' <remarks>
    ''' </remarks>
    Public Sub Int16ToByte(ByVal idt As Int64, _
                            ByRef obt As Byte(), _
                            ByVal eflg As Boolean, _
                            ByVal chngPnt As Int64)

        Dim tmpVal As Short
        ' Encoding that ByteToInt16 with the same chngPnt decodes. With chngPnt 1000, 1500 is
        ' written as 150 and 50 as -50; both read back as 1500 and 50.
        If chngPnt <> 0 Then
            ' Division gives a Double, and CShort rounds it to the nearest value with ties to
            ' even. So 1005 is written as 100 and reads back as 1000, losing the last digit.
            If chngPnt <= idt Then
                tmpVal = CShort(idt / 10)
            ElseIf idt < chngPnt Then
                tmpVal = CShort(idt * -1)
            Else
                tmpVal = CShort(idt)
            End If
        Else
            tmpVal = CShort(idt)
        End If

        ' tmpVal is a Short, so this call goes to the Int16 overload, whose hex form keeps the
        ' two's-complement bytes of a negative value.
        Int16ToByte(tmpVal, obt, eflg)

        Return

    End Sub
    ''' <summary>
    ''' UInt16(Short)⇒Byte配列変換
    ''' </summary>
    ''' <param name="idt">変換値</param>
    ''' <param name="obt">変換結果バイト配列</param>
    ''' <param name="eflg">エンディアンフラグ</param>
    ''' <remarks>
    ''' </remarks>
    Public Sub Int16ToByte(ByVal idt As UInt16, _
                           ByRef obt As Byte(), _
                           ByVal eflg As Boolean)

        Dim buf As String
        Dim tmp As String
        '0-fill16 Bit(Hex)
        ReDim obt(1)

        tmp = Hex(idt)
        ' Left-pads the hex text to four digits, e.g. &H1A gives "1A" and then "001A", so the two
        ' Substring calls below always get two digits each.
        tmp = "0000".Substring(tmp.Length) & tmp

        ' True puts the low pair in obt(0), so &H1A becomes {1A, 00}; False gives {00, 1A}. ReDim
        ' above always hands back a new two-byte array.
        If eflg Then
            buf = tmp.Substring(0, 2)
            obt(1) = CType("&H" & buf, Byte)
            buf = tmp.Substring(2)
            obt(0) = CType("&H" & buf, Byte)
        Else
            buf = tmp.Substring(0, 2)
            obt(0) = CType("&H" & buf, Byte)
            buf = tmp.Substring(2)
            obt(1) = CType("&H" & buf, Byte)
        End If

        Return
    End Sub

    ''' <summary>
    ''' UInt16(Short)⇒Byte配列変換
    ''' </summary>
    ''' <param name="idt">変換値</param>
    ''' <param name="obt">変換結果バイト配列</param>
    ''' <param name="eflg">エンディアンフラグ</param>
    ''' <remarks>
    ''' </remarks>
    Public Sub Int16ToByte(ByVal idt As Int16, _
                           ByRef obt As Byte(), _
                           ByVal eflg As Boolean)

        Dim buf As String
        Dim tmp As String
        '0-fill16 Bit(Hex)
        ReDim obt(1)

        ' Hex of a negative Short gives its 16-bit two's complement, e.g. -2 gives "FFFE", so the
        ' padding adds nothing and the bytes are FE FF in little-endian order.
        tmp = Hex(idt)
        tmp = "0000".Substring(tmp.Length) & tmp

        If eflg Then
            buf = tmp.Substring(0, 2)
            obt(1) = CType("&H" & buf, Byte)
            buf = tmp.Substring(2)
            obt(0) = CType("&H" & buf, Byte)
        Else
            buf = tmp.Substring(0, 2)
            obt(0) = CType("&H" & buf, Byte)
            buf = tmp.Substring(2)
            obt(1) = CType("&H" & buf, Byte)
        End If

        Return
    End Sub

    ''' <summary>
    ''' UInt16(Short)⇒Byte配列変換
    ''' </summary>
    ''' <param name="idt">変換値</param>
    ''' <param name="obt">変換結果バイト配列</param>
    ''' <remarks>
    ''' </remarks>
    Public Sub UInt16ToByte(ByVal idt As Int64, _
                            ByRef obt As Byte(), _
                            ByVal eflg As Boolean, _
                            ByVal chngPnt As Int64)

        Dim tmpVal As UInt16
        If chngPnt <> 0 Then
            ' Same threshold encoding as Int16ToByte but kept unsigned. With chngPnt 1000, 1500 is
            ' written as 150, which ByteToUInt16 reads back as 1500.
            If chngPnt <= idt Then
                tmpVal = CUShort(idt / 10)
            ElseIf idt < chngPnt Then
                tmpVal = CUShort(idt * -1)
            Else
                tmpVal = CUShort(idt)
            End If
        Else
            tmpVal = CUShort(idt)
        End If

        ' tmpVal is a UInt16, so this resolves to the UInt16 overload of Int16ToByte.
        Int16ToByte(tmpVal, obt, eflg)

        Return

    End Sub
#End Region
#End Region

#Region "符号あり"

#Region "Int32"

    ''' <summary>
    ''' Int32(Int)⇒Byte配列変換(UInt8)
    ''' </summary>
    ''' <param name="idt">変換値</param>
    ''' <param name="obt">変換結果バイト配列</param>
    ''' <remarks></remarks>
    Public Sub Int32ToByte(ByVal idt As Int32, _
                           ByRef obt As Byte())

        ' Two-argument form writes little-endian.
        Int32ToByte(idt, obt, True)

        Return
    End Sub

    ''' <summary>
    ''' Int32(Int)⇒Byte配列変換(UInt8)
    ''' </summary>
    ''' <param name="idt">変換値</param>
    ''' <param name="obt">変換結果バイト配列</param>
    ''' <remarks></remarks>
    Public Sub Int32ToByte(ByVal idt As Int64, _
                           ByRef obt As Byte(), _
                           ByVal eflg As Boolean, _
                           ByVal chngPnt As Int64)

        Dim tmpVal As Int32
        If chngPnt <> 0 Then
            ' Same encoding as the 16-bit writers: at or above chngPnt the value is divided by ten
            ' with CInt rounding; below it the value is negated.
            If chngPnt <= idt Then
                tmpVal = CInt(idt / 10)
            ElseIf idt < chngPnt Then
                tmpVal = CInt(idt * -1)
            Else
                tmpVal = CInt(idt)
            End If
        Else
            tmpVal = CInt(idt)
        End If

        ' tmpVal is an Int32, so this calls the three-argument overload below.
        Int32ToByte(tmpVal, obt, eflg)

        Return
    End Sub

    ''' <summary>
    ''' Int32(Int)⇒Byte配列変換(UInt8)
    ''' </summary>
    ''' <param name="idt">変換値</param>
    ''' <param name="obt">変換結果バイト配列</param>
    ''' <param name="eflg">エンディアンフラグ</param>
    ''' <remarks></remarks>
    Public Sub Int32ToByte(ByVal idt As Int32, _
                           ByRef obt As Byte(), _
                           ByVal eflg As Boolean)

        Dim buf As String
        Dim tmp As String
        ' obt is always replaced by a new four-byte array, whatever the caller passed in.
        ReDim obt(3)

        '0-fill16 Bit(Hex)

        tmp = Hex(idt)
        ' Pads to eight hex digits. Negative values already come back as eight digits, e.g. -1
        ' gives "FFFFFFFF".
        tmp = "00000000".Substring(tmp.Length) & tmp

        ' True writes the most significant pair last, so &H12345678 becomes {78, 56, 34, 12};
        ' False keeps {12, 34, 56, 78}.
        If eflg Then
            For i As Integer = 0 To 3
                buf = tmp.Substring(i * 2, 2)
                obt(3 - i) = CType("&H" & buf, Byte)
            Next
        Else
            For i As Integer = 0 To 3
                buf = tmp.Substring(i * 2, 2)
                obt(i) = CType("&H" & buf, Byte)
            Next
        End If

    End Sub

    ''' <summary>
    ''' UInt32(UInt)⇒Byte配列変換(UInt16)
    ''' </summary>
    ''' <param name="idt">変換値</param>
    ''' <param name="obt">変換結果バイト配列</param>
    ''' <remarks></remarks>
    Public Sub UInt32ToByte(ByVal idt As Int64, _
                                      ByRef obt As Byte(), _
                                      ByVal eflg As Boolean, _
                                      ByVal chngPnt As Int64)

        Dim tmpVal As UInt32
        If chngPnt <> 0 Then
            If chngPnt <= idt Then
                tmpVal = CUInt(idt / 10)
            ElseIf idt < chngPnt Then
                tmpVal = CUInt(idt * -1)
            Else
                tmpVal = CUInt(idt)
            End If
        Else
            tmpVal = CUInt(idt)
        End If

        ' The UInt32 bits are reread as an Int32, so values above Int32.MaxValue pass through
        ' unchanged. For example, 4294967295 goes through as -1, whose hex FFFFFFFF yields the
        ' same four bytes.
        Int32ToByte(BitConverter.ToInt32(BitConverter.GetBytes(tmpVal), 0), obt, eflg)

        Return

    End Sub

#End Region

#Region "Int64"
    ''' <summary>
    ''' Int64(Long)⇒Byte配列変換(Int64)
    ''' </summary>
    ''' <param name="idt">変換値</param>
    ''' <param name="obt">変換結果バイト配列</param>
    ''' <remarks></remarks>
    Public Sub Int64ToByte(ByVal idt As Int64, _
                           ByRef obt As Byte())

        ' Two-argument form writes little-endian.
        Int64ToByte(idt, obt, True)

        Return

    End Sub

    ''' <summary>
    ''' Int64(Long)⇒Byte配列変換
    ''' </summary>
    ''' <param name="idt">変換値</param>
    ''' <param name="obt">変換結果バイト配列</param>
    ''' <remarks>
    ''' </remarks>
    Public Sub Int64ToByte(ByVal idt As Int64, _
                            ByRef obt As Byte(), _
                            ByVal eflg As Boolean, _
                            ByVal chngPnt As Int64)

        Dim tmpVal As Int64
        If chngPnt <> 0 Then
            If chngPnt <= idt Then
                ' The value is divided as a Double and rounded by CLng, so 15 with chngPnt 10 is
                ' written as 2, because 1.5 rounds to even.
                tmpVal = CLng(idt / 10)
            ElseIf idt < chngPnt Then
                tmpVal = idt * -1
            Else
                tmpVal = idt
            End If
        Else
            tmpVal = idt
        End If
        Int64ToByte(tmpVal, obt, eflg)

        Return

    End Sub

    ''' <summary>
    ''' Int64(Long)⇒Byte配列変換
    ''' </summary>
    ''' <param name="idt">変換値</param>
    ''' <param name="obt">変換結果バイト配列</param>
    ''' <param name="eflg">エンディアンフラグ</param>
    ''' <remarks>
    ''' </remarks>
    Public Sub Int64ToByte(ByVal idt As Int64, _
                            ByRef obt As Byte(), _
                            ByVal eflg As Boolean)

        Dim buf As String
        Dim tmp As String
        ReDim obt(7)

        '0-fill16 Bit(Hex)

        tmp = Hex(idt)
        ' Pads to sixteen hex digits, so a small value such as 255 becomes "00000000000000FF".
        tmp = "0000000000000000".Substring(tmp.Length) & tmp

        ' True reverses the digit pairs into obt, giving a little-endian eight-byte array, while
        ' False keeps them in big-endian order.
        If eflg Then
            For i As Integer = 0 To 7
                buf = tmp.Substring(i * 2, 2)
                obt(7 - i) = CType("&H" & buf, Byte)
            Next
        Else
            For i As Integer = 0 To 7
                buf = tmp.Substring(i * 2, 2)
                obt(i) = CType("&H" & buf, Byte)
            Next
        End If

        Return

    End Sub

    ''' <summary>
    ''' UInt64(ULong)⇒Byte配列変換(Int64)
    ''' </summary>
    ''' <param name="idt">変換値</param>
    ''' <param name="obt">変換結果バイト配列</param>
    ''' <remarks></remarks>
    Public Sub UInt64ToByte(ByVal idt As Int64, _
                                      ByRef obt As Byte(), _
                                        ByVal eflg As Boolean, _
                                        ByVal chngPnt As Int64)

        Dim tmpVal As UInt64
        If chngPnt <> 0 Then
            If chngPnt <= idt Then
                tmpVal = CULng(idt / 10)
            ElseIf idt < chngPnt Then
                tmpVal = CULng(idt * -1)
            Else
                tmpVal = CULng(idt)
            End If
        Else
            tmpVal = CULng(idt)
        End If

        ' The threshold-encoded UInt64 is narrowed to a Long so that the signed eight-byte writer
        ' can format it.
        Int64ToByte(CLng(tmpVal), obt, eflg)

        Return

    End Sub

#End Region

#End Region
#End Region

#Region "データチェック"

    ''' <summary>
    ''' データチェック
    ''' </summary>
    ''' <param name="dbl">チェックしたい値（換算値）</param>
    ''' <param name="sz">データサイズ</param>
    ''' <param name="chp">入力幅</param>
    ''' <returns>成否</returns>
    ''' <remarks></remarks>
    Public Function CheckData(ByVal dbl As Double, ByVal sz As Integer, ByVal chp As Int64) As Boolean

        ' Each size accepts the union of its signed and unsigned ranges, so one check serves
        ' either type. Size 1 allows -128 to 255. A nonzero chp widens the bounds tenfold, e.g.
        ' size 2 then accepts -327680 to 655350. Sizes other than 1, 2, 4 and 8 always fail.
        Dim blr As Boolean = True
        Dim offset As Integer

        ' Only zero versus nonzero matters here; the size of chp has no effect on the bounds.
        If chp = 0 Then
            offset = 1
        Else
            offset = 10
        End If

        Select Case sz
            Case 1
                If -128 * offset > dbl Or 255 * offset < dbl Then
                    blr = False
                End If
            Case 2
                If -32768 * offset > dbl Or 65535 * offset < dbl Then
                    blr = False
                End If
            Case 4
                If -2147483648L * offset > dbl Or 4294967295L * offset < dbl Then
                    blr = False
                End If
            Case 8
                ' The lower bound is Long.MinValue and the upper bound is UInt64.MaxValue, each
                ' times offset, and dbl is compared against both as a Double.
                If CDbl(Long.MinValue) * offset > dbl Or UInt64.MaxValue * offset < dbl Then
                    blr = False
                End If
            Case Else
                blr = False
        End Select

        Return blr

    End Function

#End Region

    ''' <summary>
    ''' 小数点であるかを渡される記号とcultureにより判定
    ''' </summary>
    ''' <param name="val">判定したい値</param>
    ''' <returns>成否</returns>
    ''' <remarks>cultureは渡す環境によって変わるので要注意</remarks>
    Public Function isNumberInvariant(ByVal val As String) As Boolean
        Dim dret As Double
        Dim result As Boolean

        ' The invariant culture makes '.' the only decimal separator and ',' a thousands
        ' separator, whatever the machine culture is. So "1,234.5" and " -3 " pass, but "1e3"
        ' fails because exponents are not allowed.
        result = Double.TryParse(val, System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture, dret)

        Return result

    End Function

    ''' <summary>
    ''' 16進数であるかを渡される記号とcultureにより判定
    ''' </summary>
    ''' <param name="val">判定したい値</param>
    ''' <returns>成否</returns>
    ''' <remarks>cultureは渡す環境によって変わるので要注意</remarks>
    Public Function isHexInvariant(ByVal val As String) As Boolean
        Dim lngRet As Long
        Dim result As Boolean = False

        ' The prefix check is case-sensitive, so "&h1F" and plain "1F" both fail.
        If val.StartsWith("&H") Then
            ' Everything after "&H" must fit in a Long as hex, so one to sixteen digits pass and a
            ' bare "&H" fails.
            result = Long.TryParse(val.Substring(2), System.Globalization.NumberStyles.HexNumber, System.Globalization.CultureInfo.InvariantCulture, lngRet)
        End If

        Return result

    End Function

    ''' <summary>
    ''' 文字列のカウントを行う
    ''' </summary>
    ''' <param name="sTarget">文字列</param>
    ''' <param name="sFind">探したい文字列</param>
    ''' <returns>文字列数</returns>
    ''' <remarks></remarks>
    Public Function CountString(ByVal sTarget As String, ByVal sFind As String) As Integer

        ' If either string is empty, the count is 0; this also avoids dividing by zero below.
        If sTarget.Length = 0 Or sFind.Length = 0 Then
            Return 0
        End If

        ' Counts non-overlapping matches by how many characters removing them takes away. For
        ' example, "aaaa" with "aa" loses 4 characters, and 4 / 2 = 2.
        Return CInt((sTarget.Length - sTarget.Replace(sFind, "").Length) / sFind.Length)

    End Function

    ''' <summary>
    ''' csv１行のテキストから, データ単位で分解し, 配列に格納する.
    ''' </summary>
    ''' <param name="sCsvText">解析対象の文字列</param>
    ''' <param name="bCorrectDouble">もしダブルコーテーションのカウントが奇数ならTrueにきり替える</param>
    ''' <returns>csvデータの分解結果配列</returns>
    ''' <remarks>
    ''' csv１行を言う仮定において, １行中に改行があって, それがダブルコーテーションで囲われていない場合,
    ''' その場所で残りの文字列が無視されるため, 正しくない解釈となる. ただ, それは想定外でよいと思う.
    ''' </remarks>
    Public Function AnalyzeCsvText(ByVal sCsvText As String, Optional ByVal bCorrectDouble As Boolean = True) As List(Of String)
        Dim lstCsvData As New List(Of String)
        Dim bDoubleQuateCounter As Boolean = False
        Dim sCsvItem As String = String.Empty
        ' If the number of quotes is odd, the scan starts in the "inside quotes" state. So
        ' `a,"b,c` gives "a,b" and "c", because the first comma is treated as quoted.
        If bCorrectDouble Then
            Dim nDCount As Integer = CountString(sCsvText, """")
            If nDCount Mod 2 = 1 Then bDoubleQuateCounter = True
        End If
        If Not sCsvText Is Nothing Then
            ' Walks the text one character at a time. Commas split only outside quotes, and spaces
            ' around items are kept.
            For Each c As Char In sCsvText
                If c = ","c Then
                    If bDoubleQuateCounter Then
                        sCsvItem = sCsvItem & c
                    Else
                        lstCsvData.Add(sCsvItem)
                        sCsvItem = String.Empty
                    End If
                ElseIf c = """"c Then
                    ' A quote only flips the inside-quotes state and is never copied, so `"x""y"`
                    ' becomes xy and `1,"2,3",4` gives "1", "2,3", "4".
                    bDoubleQuateCounter = bDoubleQuateCounter.Equals(False)
                Else
                    sCsvItem = sCsvItem & c
                End If
            Next
            ' The last item is always added, so empty text gives a list with one empty string.
            lstCsvData.Add(sCsvItem)
        End If

        Return lstCsvData
    End Function

    ''' <summary>
    ''' 四捨五入
    ''' </summary>
    ''' <param name="nValue"></param>
    ''' <param name="nDigit"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Round(ByVal nValue As Double, ByVal nDigit As Integer) As Double
        Dim nBase As Double
        ' nDigit may be negative, e.g. -1 rounds to tens, so 125 gives 130.
        nBase = 10 ^ nDigit
        ' Rounds halves away from zero: 1.25 with one digit gives Floor(13) / 10 = 1.3.
        If nValue > 0 Then
            Return Math.Floor(nValue * nBase + 0.5) / nBase
        Else
            ' Zero and negatives use Ceiling, so -1.25 gives Ceiling(-13) / 10 = -1.3 and 0 stays
            ' 0.
            Return Math.Ceiling(nValue * nBase - 0.5) / nBase
        End If
    End Function

    ''' <summary>
    ''' Joins two uppercase hex digits per byte with no separator, so {&amp;H0A, &amp;HFF} gives
    ''' "0AFF" and an empty array gives "".
    ''' </summary>
    Public Function ByteToHexStr(ByVal ibt() As Byte) As String
        Dim buf As String = String.Empty
        For i As Integer = 0 To ibt.Length - 1
            buf = buf & (ibt(i)).ToString("X2", System.Globalization.CultureInfo.InvariantCulture)
        Next

        Return buf
    End Function

End Module
