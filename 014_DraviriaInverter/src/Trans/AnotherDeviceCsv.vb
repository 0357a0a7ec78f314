' Converts a parameter CSV exported from another inverter model into this model's parameters.
' ReadAllParameterCsv must run first: it parses the file into mParameters (ID, data and unit per
' row) and returns the device name from the header. InitSourceDevice then loads the source model's
' definition files, overlays the CSV values on the defaults, and writes capacity and voltage codes
' derived from the destination device. It also builds the ParameterTranslatorCsv.
' ParameterReadCsvCompleted or ConvertLoadType rebuilds that translator and converts all
' parameters or a single one. InvModeHelp, TranslatedInvMode and GetParameterTranslator all read
' the translator.
Imports System.Windows.Forms
Namespace Trans
    <System.Runtime.InteropServices.ComVisible(False)> _
    Friend Class AnotherDeviceCsv
        Inherits BaseAnotherDevice

        ' friend 　他機種パラメータ
        Private mParameters As New List(Of mStructParameterCsv)
        ' friend 変換テーブル
        Private mParameterTranslatorCsv As ParameterTranslatorCsv = Nothing

        ''' <summary>
        ''' 他機種のモード選択に関するヘルプ情報取得
        ''' </summary>
        ''' <value>当該モードの説明（ヘルプ情報）</value>
        ''' <remarks></remarks>
        Public ReadOnly Property InvModeHelp() As String
            Get
                ' Empty when the source model has no mode-select parameter. Otherwise the first
                ' mode-select identifier is looked up in the translator's destination parameters,
                ' so InitSourceDevice must have succeeded before this is read.
                Dim s As String = String.Empty
                If Not IsNothing(mInvProperty.INVInfo.ModeSelect) AndAlso mInvProperty.INVInfo.ModeSelect.Length > 0 Then
                    Dim modeCdName As String = mInvProperty.INVInfo.ModeSelect(0)
                    s = mParameterTranslatorCsv.DestinationParameterItem(modeCdName).GetCurrentMenuString
                End If
                Return s
            End Get
        End Property
        Public ReadOnly Property TranslatedInvMode() As Double
            Get
                ' Same lookup as InvModeHelp, but returns the destination item's UserValue, or 0
                ' when there is no mode-select parameter.
                Dim s As Double = 0D
                If Not IsNothing(mInvProperty.INVInfo.ModeSelect) AndAlso mInvProperty.INVInfo.ModeSelect.Length > 0 Then
                    Dim modeCdName As String = mInvProperty.INVInfo.ModeSelect(0)
                    s = mParameterTranslatorCsv.DestinationParameterItem(modeCdName).UserValue
                End If
                Return s
            End Get
        End Property

        Friend Sub New(ByVal main As FdtInterfaceImpl)
            MyBase.New(main)
        End Sub

        ''' <summary>
        ''' Parses the CSV into rows of ID, data and unit. It returns False and sets parameterList
        ''' to Nothing when the path is Nothing, the header is missing or short, a data row is
        ''' short, or anything throws. errorMessage is set only when an exception occurs.
        ''' </summary>
        Private Function ImportParameter(ByVal filePath As String, ByRef parameterList As List(Of mStructParameterCsv), _
                                          ByRef fileVersion As String, ByRef deviceType As String, ByRef deviceName As String, ByRef errorMessage As String) As Boolean
            fileVersion = String.Empty
            deviceType = String.Empty
            deviceName = String.Empty
            Dim re As Boolean
            Dim s As String
            'CSV以外
            Dim parser As Microsoft.VisualBasic.FileIO.TextFieldParser = Nothing
            s = String.Empty

            If filePath Is Nothing Then
                parameterList = Nothing
                Return False
            End If
            Try
                ' Encoding.Default is the system ANSI code page. The separator is the current
                ' culture's list separator, so the file must come from a machine with the same
                ' regional setting.
                parser = New Microsoft.VisualBasic.FileIO.TextFieldParser(filePath, System.Text.Encoding.Default)
                parameterList = New List(Of mStructParameterCsv)
                parameterList.Clear()

                ' The CVS file contains commas within the data.
                parser.TrimWhiteSpace = False
                parser.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
                parser.SetDelimiters(System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator)

                Dim fds As String() = Nothing
                ' １行目 ファイルバージョン
                fds = parser.ReadFields()
                ' ReadFields returns Nothing at end of data, so an empty file fails here.
                If fds Is Nothing Then
                    parameterList = Nothing
                    re = False
                    Exit Try
                End If
                ' The header needs at least three fields: name first, device type second from
                ' last, file version last.
                If fds.Length < 3 Then
                    parameterList = Nothing
                    re = False
                    Exit Try
                End If

                ' Each header field keeps only the text after a fixed-length prefix (8, 5 and 11
                ' characters). A field shorter than its prefix makes Substring throw, which ends
                ' in the Catch with a False result.
                fileVersion = fds(fds.Length - 1).Substring(8)
                deviceType = fds(fds.Length - 2).Substring(5)
                '  Device Name は　2行目以降の　先頭は　DeviceTypeの前まで、つなぐ
                deviceName = fds(0).Substring(11)
                ' A device name that itself held the separator was split across fields 1 to
                ' Length-3, so they are rejoined here with that separator. Example: a 5-field header
                ' appends fields 1 and 2 to the name, field 3 is the type and field 4 the version.
                If fds.Length > 3 Then
                    For i As Integer = 1 To fds.Length - 3
                        deviceName += System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator & fds(i)
                    Next
                End If

                ' Set by a one-field group row so that the column header repeated after each group
                ' is dropped.
                Dim removeHeader As Boolean = False
                Do Until parser.EndOfData
                    fds = parser.ReadFields()
                    If fds Is Nothing Then
                        Exit Do
                    End If

                    ' If two one-field rows come in a row, the flag simply stays set and the next
                    ' multi-field row is skipped.
                    If fds.Length = 1 Then
                        ' グループはスキップ
                        ' グループの時はヘッダーが挿入されるので、　次の行のヘッダーも無視
                        removeHeader = True
                        Continue Do
                    Else
                        If removeHeader Then
                            removeHeader = False
                            Continue Do
                        End If
                    End If

                    ' One short data row discards the whole import, including rows already
                    ' collected.
                    If fds.Length < 7 Then
                        parameterList = Nothing
                        re = False
                        Exit Try
                    End If

                    ' Only columns 0, 2 and 4 are kept. The other columns are required to exist
                    ' but are ignored.
                    Dim mStructParameterCsv As mStructParameterCsv = Nothing
                    mStructParameterCsv.ID = fds(0)
                    mStructParameterCsv.data = fds(2)
                    mStructParameterCsv.unit = fds(4)
                    parameterList.Add(mStructParameterCsv)
                Loop
                ' True even when the file has a header and no data rows.
                re = True
            Catch exp As Exception
                errorMessage = exp.Message
                parameterList = Nothing
                re = False
            Finally
                ' Runs on every path, including the Exit Try branches, so the file handle is
                ' always released.
                If parser IsNot Nothing Then
                    parser.Close()
                    parser = Nothing
                End If
            End Try
            Return re
        End Function

        ''' <summary>
        ''' ソースインバータのデータペアをセットする（過去の　File　Read と似ている）
        ''' </summary>
        ''' <returns>データペアをセットし終わったら　true</returns>
        ''' <remarks></remarks>
        Private Function SetSourceDeviceParameterCsv() As Boolean

            If mInvProperty Is Nothing Then Return False

            '' 　まず、変数をセットする
            Dim indexOrder As INVInfoClass.ParamInfoTbl() = mInvProperty.SortOrderByPriority(mInvProperty.Parameters.Keys),
                ParamListIndex As Integer,
                ParamInfoTbl As INVInfoClass.ParamInfoTbl,
                key As String
            For Each ParamInfoTbl In indexOrder

                key = ParamInfoTbl.Identifier
                ParamListIndex = mInvProperty.GetParamInfoIndex(key)
                ' Inverter-property parameters and parameters without an access type are never
                ' taken from the file.
                If ParamInfoTbl.InverterProperty = True Or IsNothing(ParamInfoTbl.AccessType) Then
                    Continue For
                End If

                ' If an ID appears twice in the CSV, only its first row is used, because of the
                ' Exit For.
                For Each fvd As mStructParameterCsv In mParameters
                    If key = fvd.ID Then
                        ' ファイルから読み出したデータ
                        Dim wSplitData As String() = fvd.data.Split(":"c),
                            dsub As Double = 0

                        'データ先方先頭の　＂：＂が無ければ　CSV　のasciiフォーマットではない
                        If Double.TryParse(wSplitData(0), dsub) = False Then
                            ' Only the text before the first colon is parsed, with current-culture
                            ' number rules. For example, data "12.5:abc" gives 12.5, and data
                            ' without a colon is parsed whole. Non-numeric data leaves the
                            ' parameter unchanged.
                            Exit For
                        End If

                        mInvProperty.INVInfo.ParamInfo(ParamListIndex).ReadValue = dsub
                        mInvProperty.INVInfo.ParamInfo(ParamListIndex).UserValue = dsub
                        Exit For
                    End If
                Next

            Next

            For Each ParamInfoTbl In indexOrder

                key = ParamInfoTbl.Identifier
                ParamListIndex = mInvProperty.GetParamInfoIndex(key)
                If ParamInfoTbl.InverterProperty = True Or IsNothing(ParamInfoTbl.AccessType) Then
                    Continue For
                End If

                For Each fvd As mStructParameterCsv In mParameters
                    If key = fvd.ID Then
                        ' ファイルから読み出したデータ
                        Dim wSplitData As String() = fvd.data.Split(":"c),
                            dsub As Double = 0

                        'データ先方先頭の　＂：＂が無ければ　CSV　のasciiフォーマットではない
                        If Double.TryParse(wSplitData(0), dsub) = False Then
                            Exit For
                        End If

                        ' Name, unit and byte size are passed so that the filter can convert the
                        ' file value back into the stored representation.
                        Dim paramAttr As New ParameterAttribute
                        paramAttr.Name = fvd.ID
                        paramAttr.Unit = fvd.unit
                        paramAttr.ByteLength = mInvProperty.INVInfo.ParamInfo(ParamListIndex).Size

                        Dim result As Object() = mInvProperty.ReverseExchangingDataFilter(paramAttr, dsub, _
                                                                                          mInvProperty.INVInfo.ParamInfo(ParamListIndex).EditValueConvertion)
                        ' The result is used only when it has at least three elements: element 0
                        ' becomes both read and user value, and element 2 becomes the unit.
                        ' Otherwise the raw value from the first pass stays.
                        If Not result Is Nothing AndAlso result.Length > 2 Then
                            mInvProperty.INVInfo.ParamInfo(ParamListIndex).ReadValue = CDbl(result(0))
                            mInvProperty.INVInfo.ParamInfo(ParamListIndex).UserValue = CDbl(result(0))
                            mInvProperty.INVInfo.ParamInfo(ParamListIndex).Unit = CStr(result(2))
                        End If

                        Exit For
                    End If
                Next

            Next

            ' False is returned only when mInvProperty is Nothing.
            Return True

        End Function

        ''' <summary>
        ''' A lookup table that maps a destination capacity code to a source capacity code for one
        ''' destination name with two source names. For example, dstCode 6 gives srcCode 3, and 32
        ''' and 33 both give 23. Any other name or code returns False and leaves srcCode unchanged.
        ''' </summary>
        Private Function GetSrourceDeviceCapacityCode(ByVal srcDeviceName As String, ByVal dstDeviceName As String, ByRef srcCode As Double, ByVal dstCode As Double) As Boolean
            Dim bRet As Boolean = True

            '不具合No.2416
            '--> Start
            Select Case dstDeviceName
                Case "SJ-P1 (SH1) (Ver.2)"
                    Select Case srcDeviceName
                        Case "SJ700D-3", "SJ700-2"
                            Select Case dstCode
                                Case 2 ' 0.2kW
                                    srcCode = 1 '0.2kW
                                Case 3 ' 0.4kW
                                    srcCode = 1 '0.2kW
                                Case 4 ' 0.75kW
                                    srcCode = 2 '0.4kW ???
                                Case 5 ' 0.75kW
                                    srcCode = 2 '0.4kW ???
                                Case 6 ' 1.5kW
                                    srcCode = 3 '0.75kW
                                Case 7 ' 2.2kW
                                    srcCode = 4 '1.1kW
                                Case 8 ' 2.2kW
                                    srcCode = 4 '1.1kW
                                Case 9 ' 4.0kW
                                    srcCode = 5 '1.5kW 2.2
                                Case 10 ' 4.0kW
                                    srcCode = 5 '1.5kW 2.2
                                Case 11 ' 5.5kW
                                    srcCode = 6 '1.5kW 3.0
                                Case 12 ' 7.5kW
                                    srcCode = 7 '3.7kW
                                Case 13 ' 11.0kW
                                    srcCode = 8 '4.0kW
                                Case 14 ' 15.0kW
                                    srcCode = 9 '3.0kW
                                Case 15 ' 15.0kW
                                    srcCode = 10 '3.0kW 5.5
                                Case 16 ' 18.5kW
                                    srcCode = 11 '3.0kW 7.5
                                Case 17 ' 22.0kW
                                    srcCode = 12 '3.7kW
                                Case 18 ' 30.0kW
                                    srcCode = 13 '4.0kW 11.0
                                Case 19 ' 37.0kW
                                    srcCode = 14 '15.0kW
                                Case 20 ' 45.0kW
                                    srcCode = 15 '18.5kW
                                Case 21 '55kW
                                    srcCode = 16 '55kw
                                Case 22 '75kW
                                    srcCode = 17 '75kw
                                Case 23 '90kW
                                    srcCode = 18 '90kw
                                Case 24 'k110
                                    srcCode = 19 'k110
                                Case 25 'k132
                                    srcCode = 19 'k132
                                Case 26 'k160
                                    srcCode = 20 'k160
                                Case 27 'k200
                                    srcCode = 20 'k200
                                Case 28 'k220
                                    srcCode = 21 'k220
                                Case 29 'k280
                                    srcCode = 21 'k280
                                Case 30 'k315
                                    srcCode = 22 'k315
                                Case 31 'k355
                                    srcCode = 23 'k355
                                Case 32 'k400
                                    srcCode = 23 'k355
                                Case 33 'k400
                                    srcCode = 23 'k355
                                Case 34 'k450
                                    srcCode = 24 'k450
                                Case 35 'k500
                                    srcCode = 24 'k500
                                Case 36 'k560
                                    srcCode = 25 'k560
                                Case 37 'k630
                                    srcCode = 26 'k630
                                Case 38 'k710
                                    srcCode = 26 'k710
                                Case 39 'k800
                                    srcCode = 26 'k800
                                Case Else
                                    bRet = False
                            End Select
                        Case Else
                            bRet = False
                    End Select
                Case Else
                    bRet = False
            End Select
            '<-- End

            Return bRet
        End Function

        ''' <summary>
        ''' Passes codes 0 and 1 straight through for one destination name paired with four source
        ''' names. Any other name or code returns False and leaves srcCode unchanged.
        ''' </summary>
        Private Function GetSrourceDevicePowerCode(ByVal srcDeviceName As String, ByVal dstDeviceName As String, ByRef srcCode As Double, ByVal dstCode As Double) As Boolean
            Dim bRet As Boolean = True

            Select Case dstDeviceName
                Case "SJ-P1 (SH1) (Ver.2)"
                    Select Case srcDeviceName
                        Case "SJ700D-3", "SJ700-2", "L700", "SJ700B"
                            Select Case dstCode
                                Case 0 ' ３相
                                    srcCode = 0 '３相
                                Case 1 '１相
                                    srcCode = 1 '１相
                                Case Else
                                    bRet = False
                            End Select
                        Case Else
                            bRet = False
                    End Select
                Case Else
                    bRet = False
            End Select
            Return bRet
        End Function

        ''' <summary>
        ''' 他機種パラメータを全て読み込む
        ''' </summary>
        ''' <param name="filePath">ファイルパス</param>
        ''' <returns>正常にインポートできた場合にはTrueを返す</returns>
        ''' <remarks></remarks>
        Friend Function ReadAllParameterCsv(ByVal filePath As String, ByRef deviceName As String) As Boolean
            ' deviceName comes back from the header. The file version and device type are read but
            ' discarded.
            deviceName = String.Empty
            Dim filePath_ As String = filePath
            Dim fileVersion_ As String = String.Empty
            Dim deviceType_ As String = String.Empty
            ' mParameters is replaced even on failure, and ImportParameter then leaves it as
            ' Nothing.
            mParameters = New List(Of mStructParameterCsv)
            Dim errorMessage As String = String.Empty
            ' 他機種パラメータ読み込み
            If ImportParameter(filePath_, mParameters, fileVersion_, deviceType_, deviceName, errorMessage) = False Then
                ' 他機種パラメータの読み込み失敗
                Dim msgErr As String = String.Format(My.Resources.Strings.FileReadUnmatchError, My.Resources.Strings.NameParameter)
                ' Each failure is reported three ways: a message box, a trace entry with the
                ' exception text, and an error message event to the host.
                MessageBox.Show(msgErr, My.Resources.Strings.DataConverterBTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                SharedResource.trace.TraceEvent(TraceEventType.Error, 0, msgErr & " " & errorMessage)
                mDtmEvents.OnErrorMessage(mFdtInterfaceImpl.SystemTag, My.Resources.Strings.FileNotOpened)
                Return False
            End If
            Return True

        End Function

        ''' <summary>
        ''' ソースインバータの情報をセットする
        ''' </summary>
        ''' <param name="invTypeName">インバータ名</param>
        ''' <returns>セットされた場合、Trueを返す</returns>
        ''' <remarks></remarks>
        Friend Function InitSourceDevice(ByVal invTypeName As String) As Boolean
            ' Stored before the support check, so it changes even when False is returned.
            mInvTypeName = invTypeName
            ' Stops at once when no translation file exists for this destination and source pair.
            If TranslationFile.IsLoadable(mFdtInterfaceImpl.DeviceName, invTypeName) = False Then
                MessageBox.Show(My.Resources.Strings.DataConverterBNotSupported, My.Resources.Strings.DataConverterBTitle, _
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            '' 対応　された
            '' プロパティの構造と初期化
            mInvProperty = New INVInfoClass(mFdtInterfaceImpl)
            mInvProperty.DataClear()
            mInvProperty.DeviceName = invTypeName ' インバーター機種
            Dim devFileName As String = mFdtInterfaceImpl.SetIniCls.GetDevFileName(invTypeName),
                InvStrTbl As SettingIniClass.SetInvInfoTbl,
                strInvInfoTbl As SettingIniClass.SetInvInfoTbl

            Cursor.Current = Cursors.WaitCursor
            ' Read returning False aborts. An exception from SetPath or Read is caught without
            ' action and initialisation goes on. The cursor is reset on every path.
            Try
                ' データセット名 TMLの場合
                mInvProperty.SetPath(SharedResource.installPath & "Data\" & devFileName & ".isf")
                If mInvProperty.Read() = False Then
                    Return False
                End If
            Catch ex As Exception
            Finally
                Cursor.Current = Cursors.Default
            End Try
            ' Region- and language-specific files are then read over the base definition, in that
            ' order.
            mInvProperty.SetUpPath(SharedResource.installPath & "Data\" & devFileName & "_Region" & mFdtInterfaceImpl.InvTypeInfoRegionCode.ToString & ".isf")
            mInvProperty.UpRead()
            mInvProperty.SetUpPath(SharedResource.installPath & "Data\" & devFileName & "_Region_" & _
                mFdtInterfaceImpl.LanguageCode & ".isf")
            mInvProperty.UpRead()
            ' For either of the two channel protocol ids, a further file is read over the others.
            If String.Compare(mChannelProtocol, "59629a40-285f-11db-a98b-0800200c9a66", StringComparison.InvariantCultureIgnoreCase) = 0 Or _
                String.Compare(mChannelProtocol, "5b5d1cb2-a05e-4d7c-9726-dc47a9567ac2", StringComparison.InvariantCultureIgnoreCase) = 0 Then
                mInvProperty.SetUpPath(SharedResource.installPath & "Data\" & devFileName & "_Modbus.isf")
                mInvProperty.UpRead()
            End If
            mInvProperty.CreateHierarchy()
            ' InitValue runs before SetSourceDeviceParameterCsv, so CSV values overwrite the
            ' defaults and not the reverse.
            mInvProperty.InitValue()
            If SetSourceDeviceParameterCsv() = False Then
                ' ISFからのデータ取得に失敗
                Return False
            End If
            ' 変換エンジン　の　初期化
            ' インバータの種類が判明したら 
            ' 地域と容量の変換表ID (SourceDevice)
            InvStrTbl = mFdtInterfaceImpl.SetIniCls.InvertersProperty(invTypeName)

            mInvRegionID = InvStrTbl.CdIDRegion
            mInvCapacityID = InvStrTbl.CdIDPower

            mInvVoltageID = InvStrTbl.CdIDVolt
            ' 変換すべきインバータの地域と容量と電源の取得
            Dim srcCpcd As Double
            Dim srcVtcd As Double
            Dim srcPwcd As Double
            Dim dstCpcd As Double
            Dim bValue As Boolean
            strInvInfoTbl = mFdtInterfaceImpl.SetIniCls.InvertersProperty(mFdtInterfaceImpl.DeviceName)
            ' The destination's current capacity code is read from the live destination device,
            ' not from the CSV.
            bValue = mFdtInterfaceImpl.InvInfoCls.GetIDToUserVal(strInvInfoTbl.CdIDPower, dstCpcd)
            If bValue = False Then
                Return False
            End If

            ' マッピング機能、容量コードを格納する
            Dim param As Integer = CInt(dstCpcd)
            ' srcCpcd has not been set yet, so param2 starts at 0. Whatever the table lookup
            ' leaves in it becomes the source capacity code.
            Dim param2 As Integer = CInt(srcCpcd)

            ' 変換先の機種の容量に対応する変換元の機種の容量コードを特定する
            bValue = AnotherDeviceCapacityConvertTable.getSourceDeviceCapacityCode(invTypeName, mFdtInterfaceImpl.DeviceName, param, param2)
            srcCpcd = param2

            If bValue = False Then
                Return False
            End If
            Dim paramListIndex As Integer = mInvProperty.GetParamInfoIndex(mInvCapacityID)
            ' The source capacity parameter is forced to the mapped code so the translator treats
            ' both models as the same size.
            mInvProperty.INVInfo.ParamInfo(paramListIndex).UserValue = srcCpcd

            ' 変換先の機種の電圧を求めて変換元の電圧コードを'
            bValue = mFdtInterfaceImpl.InvInfoCls.GetIDToUserVal(strInvInfoTbl.CdIDVolt, srcVtcd)
            If bValue = False Then
                Return False
            End If
            bValue = GetSrourceDevicePowerCode(invTypeName, mFdtInterfaceImpl.DeviceName, srcPwcd, srcVtcd)
            If bValue = False Then
                Return False
            End If
            paramListIndex = mInvProperty.GetParamInfoIndex(mInvVoltageID)
            mInvProperty.INVInfo.ParamInfo(paramListIndex).UserValue = srcPwcd

            ' 変換先機種情報を設定する
            mFdtInterfaceImpl.InvInfoCls.DeviceName = mFdtInterfaceImpl.DeviceName
            ' コンバータの生成
            mParameterTranslatorCsv = New ParameterTranslatorCsv(mFdtInterfaceImpl, mInvProperty, mFdtInterfaceImpl.InvInfoCls, Me)
            If mParameterTranslatorCsv.TrunsTable.Valid = False Then
                MessageBox.Show(My.Resources.Strings.DataConverterBNotSupported, My.Resources.Strings.DataConverterBTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            Return True
        End Function


        ''' <summary>
        ''' オフライン時のパラメータ読み込み処理が終了された時の処理
        ''' </summary>
        ''' <param name="flagEnableConvertDutyMode">負荷タイプの変換を行うか</param>
        ''' <returns></returns>
        ''' <remarks>インバーターの機種を特定して最初に呼ぶ必要がある</remarks>
        Friend Function ParameterReadCsvCompleted(ByVal flagEnableConvertDutyMode As Boolean) As Boolean

            ' Needs a successful InitSourceDevice, because mInvProperty is used here without a
            ' check.
            mInvProperty.ChangeValueAllParameter(False, False, False)
            ' パラメータの編集を行った場合は此処へのDataSetは行わない
            mParameterTranslatorCsv = New ParameterTranslatorCsv(mFdtInterfaceImpl, mInvProperty, mFdtInterfaceImpl.InvInfoCls, Me)
            mParameterTranslatorCsv.Init(Me.TranslatedInvRegionID, Me.TranslatedInvCapacityID, Me.TranslatedInvVoltageID)
            mParameterTranslatorCsv.MargedCsv()

            ' コンバートできるパラメータを抽出する
            Dim dictClsByPriorityLv As Dictionary(Of Integer, List(Of INVInfoClass.ParamInfoTbl)) = mParameterTranslatorCsv.DestinationParameter.ClassifyByPriority(mParameterTranslatorCsv.DestinationParameter.Parameters.Keys)
            Dim cnvedParam As New Dictionary(Of String, Integer)
            ' Starts as a copy of every source parameter. Converted ones are removed later, so
            ' what is left is the list of parameters that could not be converted.
            Dim remainedSrcParam As New Dictionary(Of String, Integer)

            For Each srcParam As KeyValuePair(Of String, Integer) In mParameterTranslatorCsv.SourceParameter.Parameters
                remainedSrcParam.Add(srcParam.Key, srcParam.Value)
            Next

            ' 変換済みテーブルをクリアする
            mParameterTranslatorCsv.ClearConvertedParameters()
            ' パラメータ変換ステータスをクリアする
            mParameterTranslatorCsv.ClearConvertStatus()

            ' Priority levels are processed from highest down to 0. For example, a top level of 3
            ' runs levels 3, 2, 1 and 0, and levels with no destination parameters are skipped.
            ' The same cnvedParam dictionary goes to every level, so lower levels see what higher
            ' ones already converted.
            For pri As Integer = mParameterTranslatorCsv.DestinationParameter.TopPriorityLv To 0 Step -1
                If dictClsByPriorityLv.ContainsKey(pri) Then
                    ' コンバート処理、デフォルト値コンバートを行うべきパラメータを抽出する
                    mParameterTranslatorCsv.Convert(dictClsByPriorityLv(pri).ToArray, cnvedParam, flagEnableConvertDutyMode)
                    mParameterTranslatorCsv.SpecialConvert(pri, cnvedParam, flagEnableConvertDutyMode)

                    ' コンバート処理後にパラメータが存在しない場合のデフォルト値コンバートを行う
                    mParameterTranslatorCsv.DefaultConvert(dictClsByPriorityLv(pri).ToArray)

                End If
            Next

            ' 変換後、変換元パラメータ一覧から変換されたパラメータを除く
            For Each cnvdParam As KeyValuePair(Of String, Integer) In cnvedParam
                If remainedSrcParam.ContainsKey(cnvdParam.Key) Then
                    remainedSrcParam.Remove(cnvdParam.Key)
                End If
            Next
            ' 変換できなかったソースパラメータ一覧でリフレッシュする
            mParameterTranslatorCsv.AddRecNonReferdSourceParameters(remainedSrcParam)

            '配下のパラメータの値を再セットする
            For paramListIndex As Integer = 0 To mParameterTranslatorCsv.DestinationParameter.INVInfo.ParamInfo.Length - 1
                ' コンバートするパラメータのRelationIDがNULLでない場合
                Dim relationID As String() = mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(paramListIndex).RelationID
                If IsNothing(relationID) = False Then
                    mFdtInterfaceImpl.InvInfoCls.ChangeValueRelationID(relationID, True, False, False)
                End If
            Next


            ' True in every case; individual conversion failures are not reflected here.
            Return True


        End Function

        ''' <summary>
        ''' Nothing until InitSourceDevice has built a translator.
        ''' </summary>
        Friend Function GetParameterTranslator() As ParameterTranslatorCsv
            Return mParameterTranslatorCsv
        End Function

        ''' <summary>
        ''' 負荷タイプパラメータのコンバート処理
        ''' </summary>
        ''' <param name="stid">変換されるパラメータのSTID</param>
        ''' <returns></returns>
        ''' <remarks>未使用項目へ初期化する場合の読み込みを行う</remarks>
        Friend Function ConvertLoadType(ByVal stid As String) As Boolean


            ' Prepares the translator the same way as ParameterReadCsvCompleted, but converts only
            ' the parameter with this STID.
            mInvProperty.ChangeValueAllParameter(False, False, False)
            ' パラメータの編集を行った場合は此処へのDataSetは行わない
            mParameterTranslatorCsv = New ParameterTranslatorCsv(mFdtInterfaceImpl, mInvProperty, mFdtInterfaceImpl.InvInfoCls, Me)
            mParameterTranslatorCsv.Init(Me.TranslatedInvRegionID, Me.TranslatedInvCapacityID, Me.TranslatedInvVoltageID)
            mParameterTranslatorCsv.MargedCsv()

            ' 変換済みテーブルをクリアする
            mParameterTranslatorCsv.ClearConvertedParameters()
            ' パラメータ変換ステータスをクリアする
            mParameterTranslatorCsv.ClearConvertStatus()

            ' The ordinary conversion runs first, and then the special conversion on the same
            ' parameter.
            Dim transItem As IList(Of TransItem) = Me.mParameterTranslatorCsv.TrunsTable.GetTransMethods(stid)
            mParameterTranslatorCsv.ConvertOneParameterFriend(transItem, False)

            ' 特殊処理がある場合、行う
            Dim specialConvertSJP1 As SpecialConvertSJP1 = New SpecialConvertSJP1(Me.mParameterTranslatorCsv.SourceParameter, Me.mParameterTranslatorCsv.DestinationParameter)
            Dim specialConvertedParam As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)
            ' Only the first raw entry is passed on. An STID with no entry makes the index throw.
            Dim listTransItem As List(Of TransItem) = Me.mParameterTranslatorCsv.TrunsTable.GetTransMethodsRaw(stid)
            ' 特殊コンバート
            Me.mParameterTranslatorCsv.SpecialConvertOneParameter(specialConvertSJP1, listTransItem(0), specialConvertedParam, False)

            Return True

        End Function

        ''' <summary>
        ''' Holds only the three columns used from each CSV data row.
        ''' </summary>
        Private Structure mStructParameterCsv
            Dim ID As String
            Dim data As String
            Dim unit As String
        End Structure

    End Class

End Namespace
