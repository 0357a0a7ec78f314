' Logs FDT framework event callbacks, answers COM persistence queries, and loads the inverter
' parameter definitions for the selected device type. initInvInfoCls finds the settings entry that
' matches mDeviceName and InvTypeInfoTypeCode. It copies base data from mReadInvInfo into
' mInvInfoCls, then reads the region, optional software-number, capacity and mode .isf files under
' installPath\Data in that order. From these it derives each parameter's limits and values and
' fixes the region, power and voltage parameters to the selected type. It works on shared fields
' (mSetIniCls, mInvInfoCls, the InvTypeInfo* values, mFilePrefixName, mInvType), which must hold
' values before it runs.
Imports Jigfdt.Fdt100
Imports Jigfdt.COMInterop
Imports System.Runtime.InteropServices
Imports System.IO
Imports Draviria.MotorProgrammingInfo
Imports Draviria.DtmCustomInterface
Imports Draviria.InvSafetyTransaction
Imports Draviria.InvSafetyParameter

Partial Public Class FdtInterfaceImpl
    Implements UCOMIPersistStreamInit
    Implements IDtm
    Implements IDtmApplication
    Implements IDtmActiveXInformation
    Implements IDtmInformation
    Implements IDtmOnlineDiagnosis
    Implements IDtmParameter
    Implements IFdtCommunicationEvents
    Implements IDtmSingleDeviceDataAccess
    Implements IFdtEvents
    Implements IDtmOnlineParameter
    Implements IDtmSingleInstanceDataAccess
    Implements IMotorProgrammingInfo
    Implements IUserTemplate
    ' 2014.12.02 ISF Ver.5.4.3.0 (for SP1-N) changes ↓ -------------------------------------------------------------------
    Implements IInvSafetyTransaction
    ' 2014.12.02 ISF Ver.5.4.3.0 (for SP1-N) changes ↑ -------------------------------------------------------------------

#Region "#Region explanation"
    '
    '   IDtm
    '       IDtmApplication
    '       IDtmSingleDeviceDataAccess
    '       IDtmSingleInstanceDataAccess
    '       IDtmActiveXInformation
    '       IDtmOnlineDiagnosis
    '       IDtmOnlineParameter
    '       IDtmParameter
    '       IDtmInformation
    '       IFdtCommunicationEvents
    '       IFdtEvents
    '
#End Region

#Region "IFdtEvents"
    ''' <summary>
    ''' Only traces the lock notification; no data set state is changed here.
    ''' </summary>
    Sub OnLockDataSet(ByVal systemTag As String, ByVal userName As String) Implements IFdtEvents.OnLockDataSet
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IFdtEvents::OnLockDataSet")
    End Sub

    Sub OnParameterChanged(ByVal systemTag As String, ByVal parameter As String) Implements IFdtEvents.OnParameterChanged
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IFdtEvents::OnParameterChanged")
    End Sub

    ''' <summary>
    ''' Always reports the unlock as accepted; only a trace line is written.
    ''' </summary>
    Public Function OnUnlockDataSet(ByVal systemTag As String, ByVal userName As String) As Boolean Implements IFdtEvents.OnUnlockDataSet
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IFdtEvents::OnUnlockDataSet")
        Return True
    End Function
#End Region

#Region "IPersistStreamInit"

#Region "Temporary Implementation"
    Public Sub GetClassID(ByRef pClassID As Guid) Implements UCOMIPersistStreamInit.GetClassID
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IPersistStreamInit::GetClassID")
        ' The class ID is the GUID attribute of the runtime type, so a subclass reports its own
        ' GUID.
        pClassID = Me.GetType().GUID
    End Sub
    Public Sub GetClassID1(ByRef pClassID As Guid)
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IPersistStreamInit::GetClassID1")
        pClassID = Me.GetType().GUID
    End Sub

    Public Sub GetSizeMax(ByRef pcbSize As Long) Implements UCOMIPersistStreamInit.GetSizeMax
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IPersistStreamInit::GetSizeMax")
        Dim buffer() As Byte    ' The buffer where data is stored.
        Dim mydoc As String = "test"
        buffer = Convert.FromBase64String(mydoc)
        pcbSize = buffer.Length
    End Sub

    Public Sub InitNew1() Implements UCOMIPersistStreamInit.InitNew
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IPersistStreamInit::InitNew1")
    End Sub

    ''' <summary>
    ''' COM convention: S_OK means unsaved changes exist and S_FALSE means none, so the result
    ''' follows mbRequiresSave alone.
    ''' </summary>
    Public Function IsDirty() As Integer Implements UCOMIPersistStreamInit.IsDirty
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IPersistStreamInit::IsDirty")
        If mbRequiresSave Then
            Return Jigfdt.COMInterop.COMResult.S_OK
        Else
            Return Jigfdt.COMInterop.COMResult.S_FALSE
        End If
    End Function

#End Region

#End Region

#Region "Initial Information"

    ''' <summary>
    ''' Linear search returning the position of the first entry whose Identifier equals smb; -1 when
    ''' the list is Nothing, empty, or has no match.
    ''' </summary>
    Public Function getParaminfoListIndex(ByVal smb As String) As Integer
        Dim iRtn As Integer = -1
        If IsNothing(mParamInfoList) = False Then
            If 0 < mParamInfoList.Count Then
                For i As Integer = 0 To mParamInfoList.Count - 1
                    If mParamInfoList(i).Identifier = smb Then
                        iRtn = i
                        Exit For
                    End If
                Next
            End If
        End If
        Return iRtn
    End Function

    ''' <summary>
    ''' Returns True once a matching settings entry has been loaded, and False when INVCount is zero
    ''' or no entry matches both the device name and the type code.
    ''' </summary>
    Public Function initInvInfoCls() As Boolean

        Dim iRtn As Boolean = False

        ' Clearing first ensures that no data from a previously loaded type remains if no entry
        ' matches.
        mInvInfoCls.DataClear()
        If 0 < mSetIniCls.INVCount Then
            Dim i As Integer
            Dim strPath As String
            Dim strChk As String
            Dim strInvType As String
            For i = 0 To mSetIniCls.INVCount - 1
                ' Both the device name and the type code must match; the first such entry wins
                ' because the loop exits after loading it.
                If mDeviceName = mSetIniCls.SetInvInfo(i).INVType And _
                     InvTypeInfoTypeCode = mSetIniCls.SetInvInfo(i).TypeCode Then
                    InvTypeInfoTypeCode = mSetIniCls.SetInvInfo(i).TypeCode
                    mInvInfoCls.DataCopy(mReadInvInfo)
                    ' Region-specific file, e.g. prefix "X" with region code 3 gives installPath &
                    ' "Data\X_Region3.isf".
                    strPath = SharedResource.installPath & "Data\" & mFilePrefixName & "_Region" & InvTypeInfoRegionCode & ".isf"
                    mInvInfoCls.SetUpPath(strPath)
                    mInvInfoCls.UpRead()

                    'SOFTNOチェック無インバータの場合
                    If mInvInfoCls.INVInfo.SoftNoCheckFlag = True Then
                        ' A software-number file is read only for inverters whose loaded info sets
                        ' SoftNoCheckFlag.
                        strPath = SharedResource.installPath & "Data\" & mFilePrefixName & "_SoftNo" & InvTypeInfoSoftNo & ".isf"
                        mInvInfoCls.SetUpPath(strPath)
                        mInvInfoCls.UpRead()
                    End If

                    '-----------------------------------------------------------------
                    '   2014.03.26 Ver.2.2.5.2 changes ↓
                    '   reading the infinity data file.

                    Dim strFiles() As String = System.IO.Directory.GetFiles(SharedResource.installPath & "Data", mFilePrefixName & "_Capacity*.isf", System.IO.SearchOption.TopDirectoryOnly)
                    ' Picks the capacity file with the largest number not above InvTypeInfoPower;
                    ' with Capacity15, Capacity22 and Capacity37 and a power of 30, Capacity22 is
                    ' chosen.
                    If Not IsNothing(strFiles) Then
                        Dim iTemp2 As Integer
                        Dim iFlg As Integer = -1
                        Dim iPat As Integer = -1
                        Dim iPower As Integer = InvTypeInfoPower
                        Dim iVoltage As Integer = InvTypeInfoVoltage
                        For j As Integer = 0 To strFiles.Length - 1
                            strChk = strFiles(j)
                            ' Splits the full path on backslashes; the last element is the bare
                            ' file name.
                            Dim starray() As String = strChk.Split(Chr(92)) ' \ = Backslash
                            If Not IsNothing(starray) Then
                                strChk = mFilePrefixName & "_Capacity"
                                If starray(starray.Length - 1).StartsWith(strChk) AndAlso
                                    starray(starray.Length - 1).EndsWith(".isf") Then
                                    ' Takes the text between "<prefix>_Capacity" and ".isf" and
                                    ' converts it implicitly to Integer, so that text must be
                                    ' numeric.
                                    iTemp2 = starray(starray.Length - 1).Substring(strChk.Length,
                                                starray(starray.Length - 1).Length - strChk.Length - 4)
                                End If
                            End If
                            ' iFlg holds the best capacity found so far and iPat its file index;
                            ' -1 in both means no candidate yet.
                            If iTemp2 <= iPower Then
                                If iFlg = -1 Then
                                    iFlg = iTemp2
                                    iPat = j
                                Else
                                    If iFlg < iTemp2 Then
                                        iFlg = iTemp2
                                        iPat = j
                                    End If
                                End If
                            End If
                        Next

                        ' iPat stays -1 when every capacity exceeds the power, and then no
                        ' capacity file is read.
                        If 0 <= iPat And iPat < strFiles.Length Then
                            mInvInfoCls.SetUpPath(strFiles(iPat))
                            mInvInfoCls.UpRead()
                        End If
                    End If
                    '   2014.03.26 Ver.2.2.5.2 changes ↑
                    '-----------------------------------------------------------------

                    InvTypeInfoIndex = i
                    ' Drops the class prefix and one separator character; for an InvClass of "AB"
                    ' and an mInvType of "AB-XYZ" the name becomes "XYZ".
                    strInvType = mInvType.Substring(mInvInfoCls.INVInfo.InvClass.Length + 1)

                    mInvInfoCls.SetValue()

                    '2013.09.04 Ver.2.2.2.3 changes ↓
                    For iBack As Integer = 0 To mInvInfoCls.INVInfo.ParamInfo.Length - 1
                        ' For each parameter, recomputes decimal places, the default, the user
                        ' value, the limits and the unit from the loaded data. Min and max are
                        ' computed from the newly set default.
                        mInvInfoCls.INVInfo.ParamInfo(iBack).DecimalPlaces = mInvInfoCls.GetDecimalPlacesValue(iBack)
                        mInvInfoCls.INVInfo.ParamInfo(iBack).DisplayDecimalPlaces = mInvInfoCls.GetDisplayDecimalPlacesValue(iBack)
                        mInvInfoCls.INVInfo.ParamInfo(iBack).DefaultValue = mInvInfoCls.GetDefValue(iBack, mInvInfoCls.INVInfo.ParamInfo(iBack).DefaultValue)
                        ' Parameters without UserFlag take the default as their user value;
                        ' flagged ones get a value computed with the default passed in.
                        If mInvInfoCls.INVInfo.ParamInfo(iBack).UserFlag = False Then
                            mInvInfoCls.INVInfo.ParamInfo(iBack).UserValue = mInvInfoCls.INVInfo.ParamInfo(iBack).DefaultValue
                        Else
                            mInvInfoCls.INVInfo.ParamInfo(iBack).UserValue = mInvInfoCls.GetUserValue(iBack, mInvInfoCls.INVInfo.ParamInfo(iBack).DefaultValue)
                        End If
                        mInvInfoCls.INVInfo.ParamInfo(iBack).MaxValue = mInvInfoCls.GetMaxValue(iBack, mInvInfoCls.INVInfo.ParamInfo(iBack).DefaultValue)
                        mInvInfoCls.INVInfo.ParamInfo(iBack).MinValue = mInvInfoCls.GetMinValue(iBack, mInvInfoCls.INVInfo.ParamInfo(iBack).DefaultValue)
                        mInvInfoCls.INVInfo.ParamInfo(iBack).Unit = mInvInfoCls.GetUnitValue(iBack)
                    Next

                    mInvInfoCls.ParameterAddrCheck()

                    'ChangeValueAllParameterメソッド使ってパラメータの値を設定した場合にはtrue、falseは関係ない。
                    mInvInfoCls.ChangeValueAllParameter(True, False, False)

                    '2013.09.04 Ver.2.2.2.3 changes ↑

                    '20131220 チェック処理追加 呼び出しAPIの変更 ↓
                    mEndianFlag = mInvInfoCls.INVInfo.EndianFlag
                    '20131220 チェック処理追加 呼び出しAPIの変更 ↑

                    Dim iRegionIndex As Integer = mInvInfoCls.GetParamInfoIndex(mSetIniCls.SetInvInfo(i).CdIDRegion)
                    ' The region code is written to DefaultValue, DefValue and UserValue together
                    ' so all three agree; a missing parameter (-1) is skipped.
                    If 0 <= iRegionIndex Then
                        mInvInfoCls.INVInfo.ParamInfo(iRegionIndex).DefaultValue = InvTypeInfoRegionCode
                        mInvInfoCls.INVInfo.ParamInfo(iRegionIndex).DefValue = InvTypeInfoRegionCode
                        mInvInfoCls.INVInfo.ParamInfo(iRegionIndex).UserValue = InvTypeInfoRegionCode
                    End If

                    InvTypeInfoName = strInvType
                    Dim idx As Integer
                    'ModeSelectにレーティングがある場合があり、その場合定格用データの取得で同じレーティングのデータを読み込むようにする。
                    idx = mInvInfoCls.GetParamInfoIndex(mSetIniCls.SetInvInfo(i).CdIDPower)
                    ' Power is fixed to the selected rating so that, when ModeSelect depends on
                    ' rating, data of the same rating is read.
                    If 0 <= idx Then
                        mInvInfoCls.INVInfo.ParamInfo(idx).DefValue = InvTypeInfoPower
                        mInvInfoCls.INVInfo.ParamInfo(idx).DefaultValue = InvTypeInfoPower
                        mInvInfoCls.INVInfo.ParamInfo(idx).UserValue = InvTypeInfoPower

                    End If

                    idx = mInvInfoCls.GetParamInfoIndex(mSetIniCls.SetInvInfo(i).CdIDVolt)
                    ' Voltage parameter is set the same way as power, from InvTypeInfoVoltage.
                    If 0 <= idx Then
                        mInvInfoCls.INVInfo.ParamInfo(idx).DefValue = InvTypeInfoVoltage
                        mInvInfoCls.INVInfo.ParamInfo(idx).DefaultValue = InvTypeInfoVoltage
                        mInvInfoCls.INVInfo.ParamInfo(idx).UserValue = InvTypeInfoVoltage
                    End If


                    '20130615 j.update Sampling・Status情報の追加(仕様書:3.03.5) ↓
                    If IsNothing(mInvInfoCls.INVInfo.ModeSelect) = False AndAlso mInvInfoCls.INVInfo.ModeSelect.Length > 0 Then
                        Dim strID As String = mInvInfoCls.INVInfo.ModeSelect(0)
                        Dim idxMd As Integer = mInvInfoCls.GetParamInfoIndex(strID)
                        ' The mode file number is the current user value of the first ModeSelect
                        ' parameter; a user value of 2 gives "<prefix>_Mode2.isf".
                        Dim strMd As String = SharedResource.installPath & "Data\" & mFilePrefixName & "_Mode" & CStr(CInt(mInvInfoCls.INVInfo.ParamInfo(idxMd).UserValue)) & ".isf"

                        mInvInfoCls.SetUpPath(strMd)
                        mInvInfoCls.UpRead()
                    End If
                    '20130615 j.update Sampling・Status情報の追加(仕様書:3.03.5) ↑
                    mInvInfoCls.ChangeValueAllParameter(True, False, False)
                    iRtn = True
                    Exit For
                End If
            Next
        End If

        Return iRtn

    End Function

#End Region

End Class
