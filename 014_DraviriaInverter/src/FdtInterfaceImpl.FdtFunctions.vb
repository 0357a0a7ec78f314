' Implements the lifecycle calls of the IDtm interface for an inverter device: creating a new
' instance from a device-type description, dispatching function requests, and releasing
' communication and the instance. InitNew parses the description, reads the settings and the
' inverter model, then chooses the inverter type in one of three ways: by matching the
' description's order-code variants against the model's type, region, power and voltage
' parameters, through a compatible-entry lookup, or by asking the user in a type-selection dialog.
' Only after the type is chosen does it build the parameter objects and the programming settings.
' The release methods share the connecting, disconnecting and online collections, clearing each
' one under its own lock. They report completion to the container through IDtmEvents when the
' container implements that interface. InitNew and InvokeFunctionRequest catch exceptions, trace
' them and answer False rather than throwing.
Imports System.Windows.Forms
Imports Jigfdt.Fdt100
Imports Jigfdt.COMInterop
Imports Draviria.DeviceSchema
Imports Jigfdt.Helper

Partial Public Class FdtInterfaceImpl
    Implements IDtm

    ''' <summary>
    ''' Returns True only when every step completes. A failed settings read, a failed basic model
    ''' load or a cancelled type dialog each return False early, and any exception is traced and
    ''' turned into False. Fields assigned before a failure keep their new values, since nothing is
    ''' rolled back.
    ''' </summary>
    Public Function InitNew(ByVal deviceType As String) As Boolean Implements IDtm.InitNew
        '**********************************************************************
        '* 処理名称  : InitNew                                                *
        '* 機能概要  : InitNewメソッドの処理                                    *
        '* 戻り値    : true  :成功                                            *
        '*           : false :失敗                                            *
        '**********************************************************************
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtm::InitNew")

        Dim initSchema As DTMInitSchema = Nothing
        Dim ret As Boolean = True
        Dim settingIndex As Integer
        ' Region, power and voltage codes for the device. They are filled either by the variant
        ' match or by the compatible-entry lookup, and are applied only when all four checks pass.
        Dim initRegionCode As Integer
        Dim initPower As Integer
        Dim initVoltage As Integer

        Try
            initSchema = New DTMInitSchema()
            initSchema.Deserialize(deviceType)

            ' Supports only one Device type and one Protocol
            If initSchema.Items.DtmDeviceType.Length >= 1 Then
                ' Only the first device type entry is used. Its first version name becomes the
                ' device name, which then selects the settings entry, the model data and the
                ' programming files below.
                mDeviceType = initSchema.Items.DtmDeviceType(0)
                If initSchema.Items.DtmDeviceType(0).VersionInformation.Length >= 1 Then
                    mDeviceName = initSchema.Items.DtmDeviceType(0).VersionInformation(0).name
                    ' The file prefix looked up here is handed to the programming support object
                    ' near the end of InitNew.
                    mFilePrefixName = mSetIniCls.GetDevFileName(mDeviceName)
                End If
                ' Bus categories from every BusCategories group of this device type are collected
                ' in order, and the first one collected becomes the protocol id traced below.
                For Each categories As Fdt_BusCategories In initSchema.Items.DtmDeviceType(0).BusCategories
                    For Each category As Fdt_BusCategory In categories.BusCategory
                        mProtocolList.Add(category.busCategory)
                    Next
                Next
            End If
            mProtocolId = mProtocolList(0)
            SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "     " & "Device=" & mDeviceName & "/" & "BusCategory=" & mProtocolId)
            ' Settings are read until a read succeeds. A read failure ends InitNew with False
            ' before any model data is built.
            If (SetIniCls Is Nothing) Then
                ' Settings are read only when none are loaded yet, so a later InitNew on the same
                ' object reuses the settings already read.
                SetIniCls = New SettingIniClass(Me)
                If Not (SetIniCls.Read()) Then
                    SetIniCls = Nothing
                    InitNew = False
                    Exit Function
                End If
            End If

            If Not DeviceName Is Nothing Then     '######## 22.02.10 PDM PC Problem No.49 17.01.10.06.Replace 
                ' The trace information is created and read only once per object, and only when
                ' DeviceName is set.
                If mInvTraceInfo Is Nothing Then
                    Dim mdl As String = String.Empty
                    mInvTraceInfo = New Trace.InvTraceInfoClass(Me)
                    mInvTraceInfo.Read()
                End If
            End If

            ' Three separate model objects are created, but only mReadInvInfo is loaded here, from
            ' the device name and language code. A False from InitBasical ends InitNew with False
            ' before values are set and parameter addresses are checked.
            WkInvInfo = New INVInfoClass(Me)
            InvInfoCls = New INVInfoClass(Me)
            mReadInvInfo = New INVInfoClass(Me)
            If mReadInvInfo.InitBasical(mDeviceName, mLanguageCode) = False Then
                InitNew = False
                Exit Function
            End If
            mReadInvInfo.SetValue()
            mReadInvInfo.ParameterAddrCheck()


            'DTM新機能 19.ISO主幹TB対応
            Dim varients As IDictionary(Of String, String) = New Dictionary(Of String, String)
            Dim dtmType As Fdt_DtmDeviceType = initSchema.Items.DtmDeviceType(0)
            If (dtmType.GroupInDtmDeviceType.Length > 0) Then
                ' Only the first group entry is considered, and only when it is a variants group;
                ' TryCast yields Nothing for any other group type, which leaves the variant table
                ' empty.
                Dim variants As Fdt_DeviceTypeVariants = TryCast(dtmType.GroupInDtmDeviceType(0), Fdt_DeviceTypeVariants)
                If Not IsNothing(variants) Then
                    For i As Integer = 0 To variants.DeviceTypeVariant.Length - 1
                        ' The table maps each order code to its variant text. A repeated order
                        ' code makes Dictionary.Add throw, and the outer Catch turns that into a
                        ' False result.
                        varients.Add(variants.DeviceTypeVariant(i).orderCode, variants.DeviceTypeVariant(i).deviceTypeVariant)
                    Next
                End If
            End If

            ' Stays False unless the automatic selection below succeeds; when it does succeed, the
            ' type-selection dialog is skipped.
            Dim invDevTypeMatched As Boolean = False

            ' Automatic selection is tried only when the description carries variants and the
            ' settings hold an entry for this device name. Otherwise control goes straight to the
            ' dialog.
            If varients.Count > 0 AndAlso mSetIniCls.InvertersProperty.Keys.Contains(mDeviceName) Then

                ' Matching works on mInvInfoCls as a copy of the freshly read model. The parameter
                ' indexes used are those of the region, power and voltage entries named in the
                ' settings.
                mInvInfoCls.DataCopy(ReadInvInfo)
                'DTM新機能 19.ISO主幹TB対応
                Dim initProp As SettingIniClass.SetInvInfoTbl = mSetIniCls.InvertersProperty.Item(mDeviceName)
                Dim paramIdxRegionCode As Integer = mInvInfoCls.GetParamInfoIndex(initProp.CdIDRegion)
                Dim paramIdxPower As Integer = mInvInfoCls.GetParamInfoIndex(initProp.CdIDPower)
                Dim paramIdxVoltage As Integer = mInvInfoCls.GetParamInfoIndex(initProp.CdIDVolt)
                ' An upper bound of 3 gives four flags, for type, region, power and voltage in
                ' that order; all four must end True for automatic selection to succeed.
                Dim paramCheck(3) As Boolean
                paramCheck(0) = False
                paramCheck(1) = False
                paramCheck(2) = False
                paramCheck(3) = False
                Dim typeStr As String = initProp.CdIDType
                ' Integer.Parse throws on TypeCode text that is not a decimal number, which ends
                ' InitNew with False through the outer Catch.
                Dim tempTypeID As Integer = Integer.Parse(initProp.TypeCode)
                ' TypeCode is decimal text written as four lowercase hex digits, e.g. "258"
                ' becomes "0102". The variant text is lower-cased before the compare, as in the
                ' checks below.
                Dim typeID As String = tempTypeID.ToString("x4")

                'DTMのTypeIDチェック(Table内にあるか）
                If varients.Keys.Contains(typeStr) AndAlso varients.Item(typeStr).ToLower(System.Globalization.CultureInfo.InvariantCulture) = typeID Then
                    ' The type matched, so each of the region, power and voltage variants is now
                    ' looked up among the allowed values of its parameter. A missing variant key,
                    ' or no matching value, leaves that flag False.
                    paramCheck(0) = True
                    'DTMのRegionCodeチェック
                    Dim regionStr As String = initProp.CdIDRegion
                    Dim regionName As String = String.Empty
                    For valIndex As Integer = 0 To mInvInfoCls.INVInfo.ParamInfo(paramIdxRegionCode).Values.Length - 1
                        ' Each allowed value is formatted as four lowercase hex digits and
                        ' compared with the lower-cased variant text. For example, value 10 gives
                        ' "000a", so a variant "000A" matches. The first match wins and supplies
                        ' both the name and the code.
                        If varients.Keys.Contains(regionStr) AndAlso varients.Item(regionStr).ToLower(System.Globalization.CultureInfo.InvariantCulture) = mInvInfoCls.INVInfo.ParamInfo(paramIdxRegionCode).Values(valIndex).ToString("x4") Then
                            regionName = mInvInfoCls.INVInfo.ParamInfo(paramIdxRegionCode).ValueStrings(valIndex)
                            initRegionCode = mInvInfoCls.INVInfo.ParamInfo(paramIdxRegionCode).Values(valIndex)
                            paramCheck(1) = True
                            Exit For
                        End If
                    Next
                    'DTMのPowerCheck
                    Dim powerStr As String = initProp.CdIDPower
                    Dim powerName As String = String.Empty
                    For valIndex As Integer = 0 To mInvInfoCls.INVInfo.ParamInfo(paramIdxPower).Values.Length - 1
                        If varients.Keys.Contains(powerStr) AndAlso varients.Item(powerStr).ToLower(System.Globalization.CultureInfo.InvariantCulture) = mInvInfoCls.INVInfo.ParamInfo(paramIdxPower).Values(valIndex).ToString("x4") Then
                            powerName = mInvInfoCls.INVInfo.ParamInfo(paramIdxPower).ValueStrings(valIndex)
                            ' PowerList is read at the same index as Values, so the two are
                            ' expected to line up. The second colon-separated part replaces the
                            ' name: an entry "x:y" yields "y". An entry with no colon makes
                            ' wkstr(1) throw, which ends InitNew with False.
                            Dim strPower As String = mInvInfoCls.INVInfo.PowerList(valIndex)
                            Dim sepStr As Char() = New Char(0) {":"c}
                            Dim wkstr As String() = strPower.Split(sepStr)
                            powerName = wkstr(1)
                            initPower = mInvInfoCls.INVInfo.ParamInfo(paramIdxPower).Values(valIndex)
                            paramCheck(2) = True
                            Exit For
                        End If
                    Next
                    'DTMのVoltageCheck
                    Dim voltageStr As String = initProp.CdIDVolt
                    Dim voltageName As String = String.Empty
                    For valIndex As Integer = 0 To mInvInfoCls.INVInfo.ParamInfo(paramIdxVoltage).Values.Length - 1
                        If varients.Keys.Contains(voltageStr) AndAlso varients.Item(voltageStr).ToLower(System.Globalization.CultureInfo.InvariantCulture) = mInvInfoCls.INVInfo.ParamInfo(paramIdxVoltage).Values(valIndex).ToString("x4") Then
                            voltageName = mInvInfoCls.INVInfo.ParamInfo(paramIdxVoltage).ValueStrings(valIndex)
                            ' VoltageList is handled the same way as PowerList above: same index
                            ' as Values, with the second colon-separated part taken as the name.
                            Dim strVoltage As String = mInvInfoCls.INVInfo.VoltageList(valIndex)
                            Dim sepStr As Char() = New Char(0) {":"c}
                            Dim wkstr As String() = strVoltage.Split(sepStr)
                            voltageName = wkstr(1)
                            initVoltage = mInvInfoCls.INVInfo.ParamInfo(paramIdxVoltage).Values(valIndex)
                            paramCheck(3) = True
                            Exit For
                        End If
                    Next
                Else
                    ' When the type ID does not match, the hierarchy is built first and
                    ' CompatibleDeviceEntrySupport is asked for the codes, read from elements 0, 1
                    ' and 2 as region, power and voltage. A Nothing result leaves all four flags
                    ' False, so the dialog is shown.
                    mInvInfoCls.CreateHierarchy()
                    Dim tmpdat As Double() = CompatibleDeviceEntrySupport(initProp, varients)

                    If Not IsNothing(tmpdat) Then
                        paramCheck = New Boolean() {True, True, True, True}
                        initRegionCode = CInt(tmpdat(0))
                        initPower = CInt(tmpdat(1))
                        initVoltage = CInt(tmpdat(2))
                    End If
                End If

                ' And evaluates all four flags, and selection succeeds only when every one is
                ' True.
                If paramCheck(0) And paramCheck(1) And paramCheck(2) And paramCheck(3) Then
                    mInvInfoCls.INVInfo.SoftNoCheckFlag = False
                    ' The model is set up for the chosen region and then the chosen capacity
                    ' before its values are initialised. The chosen codes are afterwards written
                    ' into DefaultValue, DefValue and UserValue of each of the three parameters.
                    mInvInfoCls.InitRegion(mDeviceName, initRegionCode)
                    mInvInfoCls.InitCapacity(mDeviceName, initPower, initVoltage)
                    mInvInfoCls.InitValue()
                    Dim invType As String = mInvInfoCls.GetInvType(initPower, initVoltage)

                    mInvInfoCls.INVInfo.ParamInfo(paramIdxRegionCode).DefaultValue = initRegionCode
                    mInvInfoCls.INVInfo.ParamInfo(paramIdxRegionCode).DefValue = initRegionCode
                    mInvInfoCls.INVInfo.ParamInfo(paramIdxRegionCode).UserValue = initRegionCode
                    mInvInfoCls.INVInfo.ParamInfo(paramIdxPower).DefaultValue = initPower
                    mInvInfoCls.INVInfo.ParamInfo(paramIdxPower).DefValue = initPower
                    mInvInfoCls.INVInfo.ParamInfo(paramIdxPower).UserValue = initPower
                    mInvInfoCls.INVInfo.ParamInfo(paramIdxVoltage).DefaultValue = initVoltage
                    mInvInfoCls.INVInfo.ParamInfo(paramIdxVoltage).DefValue = initVoltage
                    mInvInfoCls.INVInfo.ParamInfo(paramIdxVoltage).UserValue = initVoltage
                    ' The type name is the model's InvClass and the GetInvType result joined by a
                    ' hyphen; "A" and "B" give "A-B".
                    mInvType = mInvInfoCls.INVInfo.InvClass + "-" + invType
                    mInvTypeInfo.TypeCode = initProp.TypeCode
                    mInvTypeInfo.index = initProp.ArrayIndex
                    mEndianFlag = mInvInfoCls.INVInfo.EndianFlag
                    mInvTypeInfo.Name = invType
                    ' CByte throws OverflowException for a code below 0 or above 255, and the
                    ' outer Catch turns that into False.
                    mInvTypeInfo.Power = CByte(initPower)
                    mInvTypeInfo.Voltage = CByte(initVoltage)
                    mInvTypeInfo.RegionCode = CByte(initRegionCode)
                    mInvTypeInfo.SoftNo = 0
                    mStatusCommandFlag = True
                    ' Once the type data is stored, mode setup and a change-value pass run over
                    ' all parameters, the hierarchy is rebuilt, and mTypeSelDlgFlag is cleared.
                    mInvInfoCls.InitMode(mDeviceName)
                    mInvInfoCls.ChangeValueAllParameter(True, False, False)
                    mInvInfoCls.CreateHierarchy()
                    mTypeSelDlgFlag = False

                    invDevTypeMatched = True
                End If
            End If

            ' Fallback path: the settings row whose INVType equals the device name is searched
            ' for. If none matches, settingIndex ends at INVCount after the loop, and it stays 0
            ' when INVCount is 0. The dialog receives that index either way.
            If Not invDevTypeMatched Then           'Moltil RegionCodeの修正 2017.03.08
                If mSetIniCls.INVCount > 0 Then
                    For settingIndex = 0 To mSetIniCls.INVCount - 1
                        If mSetIniCls.SetInvInfo(settingIndex).INVType = mDeviceName Then
                            Exit For
                        End If
                    Next
                End If

                Dim typeDlg As TypeSelDlg = New TypeSelDlg(settingIndex, Me, False)
                Dim typeDlgResult As DialogResult = typeDlg.ShowDialog()

                ' Cancel ends InitNew with False, and any other dialog result continues the
                ' initialisation.
                If typeDlgResult = DialogResult.Cancel Then
                    InitNew = False
                    Exit Function
                End If
            End If


            ' From this point the inverter type is settled, so the online parameter and parameter
            ' objects are built from the prepared model.
            mOnlineParameter = New DtmOnlineParameter(Me)
            mOnlineParameter.Init()
            mParameter = New DtmParameter()
            mParameter.FdtInterface = Me
            ' A MissingMethodException from Init2 shows a notification and is rethrown. The outer
            ' Catch then traces it, and InitNew returns False.
            Try
                mParameter.Init2(InvInfoCls)
            Catch ex As System.MissingMethodException
                MessageBox.Show(My.Resources.Strings.ProDriveNextVerMismatch, My.Resources.Strings.WindowTitleNotification, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Throw
            End Try

            mParameter.SetDeviceType(mDeviceType)

            Dim prop As SettingIniClass.SetInvInfoTbl = mSetIniCls.InvertersProperty.Item(mDeviceName)

            ' Parameter indexes are looked up again from this device's settings entry. Help texts
            ' for the power, voltage and region codes stored in mInvTypeInfo then fill the
            ' device-type information string, together with the device name and mInvType.
            Dim pnPower As Integer = mInvInfoCls.GetParamInfoIndex(prop.CdIDPower)
            Dim pnVolt As Integer = mInvInfoCls.GetParamInfoIndex(prop.CdIDVolt)
            Dim pnRegion As Integer = mInvInfoCls.GetParamInfoIndex(prop.CdIDRegion)

            Dim powerHelp As String = mInvInfoCls.INVInfo.ParamInfo(pnPower).GetValuesHelp(mInvTypeInfo.Power)
            Dim voltageHelp As String = mInvInfoCls.INVInfo.ParamInfo(pnVolt).GetValuesHelp(mInvTypeInfo.Voltage)
            Dim regionHelp As String = mInvInfoCls.INVInfo.ParamInfo(pnRegion).GetValuesHelp(mInvTypeInfo.RegionCode)

            'SENIPC-01934 Help-Information&DTM-Information-System-menu(Does-not-change-according-model)
            mParameter.DeviceTypeInformation = String.Format(My.Resources.Strings.DeviceTypeInformation, mDeviceName, mInvType, voltageHelp, powerHelp, regionHelp)

            mFunction.Init()
            'PDM End

            'ProgrammingCommon
            'PDM Start
            mProgrammingCommon = New Draviria.MotorProgrammingCommon.ProgrammingCommon()
            ' The programming support object receives the install and application-data paths, the
            ' device name and the file prefix before any of its tables are loaded.
            mProgrammingCommon.setPath(SharedResource.installPath, SharedResource.applicationDataPath)
            mProgrammingCommon.DeviceName = mDeviceName
            mProgrammingCommon.FilePrefixName = mFilePrefixName

            ' TaskMax is preset to 0 and Line to 512 ahead of the loaders below.
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.programTask.TaskMax = 0
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.programTask.Line = 512

            ' The five loaders run in order, and AndAlso stops at the first one that returns
            ' False. Only when all of them succeed is TaskMax clamped to 1..5, so 0 becomes 1 and
            ' 8 becomes 5. If any loader fails, TaskMax is left as it is.
            If mProgrammingCommon.getVariableInfo = True AndAlso _
            mProgrammingCommon.getDataInfo = True AndAlso _
            mProgrammingCommon.getFormatInfo = True AndAlso _
            mProgrammingCommon.getProgramItemInfo = True AndAlso _
            mProgrammingCommon.getProgramInfo = True Then
                If mProgrammingCommon.programmingTbl.ProgramSettingTbl.programTask.TaskMax <= 0 Then
                    mProgrammingCommon.programmingTbl.ProgramSettingTbl.programTask.TaskMax = 1
                ElseIf mProgrammingCommon.programmingTbl.ProgramSettingTbl.programTask.TaskMax > 5 Then
                    mProgrammingCommon.programmingTbl.ProgramSettingTbl.programTask.TaskMax = 5
                End If
            End If


            'テキスト[プログラム名]
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.prgName.programFlag = True
            'テキスト[管理番号]
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.monitorNo.programFlag = True
            'テキスト[ソフトウエア名]
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.sftName.programFlag = True
            'テキスト[バージョン]
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.sftVersion.programFlag = True
            '有り[プログラム開始時刻]
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.startDate.programFlag = True
            '有り[プログラム変更日時]
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.changeDate.programFlag = True
            '有り[インバータ機種]
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.typeName.programFlag = True
            '有り[プログラムステップ数]
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.prgSize.programFlag = True
            '有り[プログラム行数]
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.prgLine.programFlag = True
            '有り[データチェックサム]
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.dataSUM.programFlag = True
            '有り[プログラムチェックサム]
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.prgSUM.programFlag = True
            '有り[保存日付時刻]
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.saveDate.programFlag = True

            'CSVファイルアウトプット
            'テキスト[プログラム名]
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.prgName.csvFlag = True
            'テキスト[管理番号]
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.monitorNo.csvFlag = True
            'テキスト[ソフトウエア名]
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.sftName.csvFlag = True
            'テキスト[バージョン]
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.sftVersion.csvFlag = True
            '有り[プログラム開始時刻]
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.startDate.csvFlag = True
            '有り[プログラム変更日時]
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.changeDate.csvFlag = True
            '有り[インバータ機種]
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.typeName.csvFlag = True
            '有り[プログラムステップ数]
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.prgSize.csvFlag = True
            '有り[プログラム行数]
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.prgLine.csvFlag = True
            '有り[データチェックサム]
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.dataSUM.csvFlag = True
            '有り[プログラムチェックサム]
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.prgSUM.csvFlag = True
            '有り[保存日付時刻]
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.saveDate.csvFlag = True

            ' All twelve header items were flagged above for both program output and CSV output.
            ' The table path is set to the install path last.
            mProgrammingCommon.programmingTbl.path = SharedResource.installPath
            ' PDM End

        Catch ex As Exception
            ' Any exception from the steps above is traced with its stack and turns the result
            ' into False, so it does not reach the caller.
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message + ex.StackTrace)
            ret = False
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Only the first function call of the first item is read. Its functionId, together with the
    ''' caller's invokeId, is passed to mFunction.StartFunction, and that result is returned.
    ''' </summary>
    Public Function InvokeFunctionRequest(ByVal invokeId As String, ByVal functionCall As String) As Boolean Implements IDtm.InvokeFunctionRequest
        '**********************************************************************
        '* 処理名称  : InvokeFunctionRequest                                  *
        '* 機能概要  : InvokeFunctionRequestメソッドの処理                      *
        '* 戻り値    : true  :成功                                            *
        '*           : false :失敗                                            *
        '**********************************************************************
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtm::InvokeFunctionRequest")

        Dim functionCallSchema As DTMFunctionCallSchema
        Dim functionId As Integer
        Dim ret As Boolean = False

        Try
            functionCallSchema = New DTMFunctionCallSchema()

            'deserialize input String (function call)
            functionCallSchema.Deserialize(functionCall)

            'get function ID
            If Not functionCallSchema.Items(0).FDTFunctionCall(0).functionIdSpecified Then
                'No function ID.
                Return False
            End If
            ' Any exception is traced and answered with False. Examples are indexing an empty
            ' Items array, or calling StartFunction after PrepareToRelease has set mFunction to
            ' Nothing.
            functionId = functionCallSchema.Items(0).FDTFunctionCall(0).functionId

            'Execute function
            ret = mFunction.StartFunction(invokeId, functionId)

        Catch ex As Exception
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message + ex.StackTrace)
            ret = False
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Nothing is released here, and the method always answers True.
    ''' </summary>
    Public Function PrepareToDelete() As Boolean Implements IDtm.PrepareToDelete
        '**********************************************************************
        '* 処理名称  : PrepareToDelete                                        *
        '* 機能概要  : PrepareToDeleteメソッドの処理                            *
        '* 戻り値    : true  :成功                                            *
        '*           : false :失敗                                            *
        '**********************************************************************
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtm::PrepareToDelete")

        Dim ret As Boolean = False
        ret = True
        Return ret
    End Function

    ''' <summary>
    ''' Disposes the function and online-parameter objects, notifies the container, clears the three
    ''' connection collections and drops the references, always answering True. Afterwards mFunction
    ''' is Nothing, so InvokeFunctionRequest can only answer False until the fields are set again.
    ''' </summary>
    Public Function PrepareToRelease() As Boolean Implements IDtm.PrepareToRelease
        '**********************************************************************
        '* 処理名称  : PrepareToRelease                                       *
        '* 機能概要  : PrepareToReleaseメソッドの処理                           *
        '* 戻り値    : true  :成功                                            *
        '*           : false :失敗                                            *
        '**********************************************************************
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtm::PrepareToRelease")

        mFunction.Dispose()

        If Not IsNothing(mOnlineParameter) Then
            mOnlineParameter.Dispose()
        End If

        Dim iFdtEvents As IDtmEvents

        If TypeOf mIFdtContainer Is IDtmEvents Then
            iFdtEvents = DirectCast(mIFdtContainer, IDtmEvents)

            SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "Call IDtm::OnPreparedToRelease")

            iFdtEvents.OnPreparedToRelease(mSystemTag)
        End If
        ' The tag is cleared only after the notification, so OnPreparedToRelease still receives
        ' the old value.
        mSystemTag = ""

        ' Each collection is cleared under its own lock, matching the locking used in
        ' ReleaseCommunication.
        SyncLock mConnectingList
            mConnectingList.Clear()
        End SyncLock

        SyncLock mDisconnectingList
            mDisconnectingList.Clear()
        End SyncLock

        SyncLock mOnlineList
            mOnlineList.Clear()
        End SyncLock

        mIFdtContainer = Nothing
        mParameter = Nothing
        mOnlineParameter = Nothing
        mFunction = Nothing

        Return True
    End Function

    ''' <summary>
    ''' Refuses with False, without disconnecting anything, while any online communication object
    ''' reports Busy. Otherwise it returns the result of FuncPrepareToReleaseCommunication.
    ''' </summary>
    Public Function PrepareToReleaseCommunication() As Boolean Implements IDtm.PrepareToReleaseCommunication
        '**********************************************************************
        '* 処理名称  : PrepareToReleaseCommunication                          *
        '* 機能概要  : PrepareToReleaseCommunicationメソッドの処理              *
        '* 戻り値    : true  :成功                                            *
        '*           : false :失敗                                            *
        '**********************************************************************
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtm::PrepareToReleaseCommunication")

        For Each com As DtmCommunication In mOnlineList.Values
            If com.Busy Then
                Return False
            End If
        Next
        Return FuncPrepareToReleaseCommunication()
    End Function
    ''' <summary>
    ''' Starts a disconnect for every online communication object and always answers True. This
    ''' method calls the container's OnPreparedToReleaseCommunication only when the online
    ''' collection is empty after the loop.
    ''' </summary>
    Public Function FuncPrepareToReleaseCommunication() As Boolean
        'Get the list of all elements of the online dictionary
        Dim onlinelist(mOnlineList.Count - 1) As DtmCommunication
        mOnlineList.Values.CopyTo(onlinelist, 0)

        'Ask every Dtm-Communication object to disconnect

        For Each DtmObject As DtmCommunication In onlinelist
            'create unique connection id
            Dim connectionGuid As System.Guid = System.Guid.NewGuid()
            ' Each object gets a new GUID string as its key in the disconnecting collection. The
            ' entry is added before Disconnect is called with the same id.
            Dim connectionId As String = connectionGuid.ToString

            'move connection from online to disconnecting list
            SyncLock mDisconnectingList
                mDisconnectingList.Add(connectionId, DtmObject)
            End SyncLock

            'Add message to message list
            EntryForNotify("OnDisconnectResponse", "OnPreparedToReleaseCommunication")
            'send disconnect request
            Dim result As Boolean = DtmObject.Disconnect(connectionId)
        Next

        'Send OnPreparedToRelease notification in case DTM has no connection
        If mOnlineList.Count = 0 Then
            ' With no online objects, the loop above started no disconnect, so the container is
            ' notified directly here.
            If TypeOf mIFdtContainer Is IDtmEvents Then
                Dim containerEvents As IDtmEvents = DirectCast(mIFdtContainer, IDtmEvents)
                containerEvents.OnPreparedToReleaseCommunication(mSystemTag)
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' The enabled flag is neither stored nor used, and the call always answers True.
    ''' </summary>
    Public Function PrivateDialogEnabled(ByVal enabled As Boolean) As Boolean Implements IDtm.PrivateDialogEnabled
        '**********************************************************************
        '* 処理名称  : PrivateDialogEnabled                                   *
        '* 機能概要  : PrivateDialogEnabledメソッドの処理                       *
        '* 戻り値    : true  :成功                                            *
        '*           : false :失敗                                            *
        '**********************************************************************
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtm::PrivateDialogEnabled")

        Return True
    End Function

    ''' <summary>
    ''' Forgets all connecting, disconnecting and online entries without calling Disconnect on them,
    ''' clearing each collection under its own lock, and always answers True.
    ''' </summary>
    Public Function ReleaseCommunication() As Boolean Implements IDtm.ReleaseCommunication
        '**********************************************************************
        '* 処理名称  : ReleaseCommunication                                   *
        '* 機能概要  : ReleaseCommunicationメソッドの処理                       *
        '* 戻り値    : true  :成功                                            *
        '*           : false :失敗                                            *
        '**********************************************************************
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtm::ReleaseCommunication")

        SyncLock mConnectingList
            mConnectingList.Clear()
        End SyncLock

        SyncLock mDisconnectingList
            mDisconnectingList.Clear()
        End SyncLock

        SyncLock mOnlineList
            mOnlineList.Clear()
        End SyncLock
        Return True
    End Function
End Class
