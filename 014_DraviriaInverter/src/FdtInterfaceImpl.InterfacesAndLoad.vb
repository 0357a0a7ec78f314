Imports PdnParser
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Windows.Forms
Imports System.Configuration.Install

Partial Public Class FdtInterfaceImpl
    Implements Jigfdt.COMInterop.UCOMIPersistStreamInit
    Implements Jigfdt.Fdt100.IDtm
    Implements Jigfdt.Fdt100.IDtmApplication
    Implements Jigfdt.Fdt100.IDtmActiveXInformation
    Implements Jigfdt.Fdt100.IDtmInformation
    Implements Jigfdt.Fdt100.IDtmOnlineDiagnosis
    Implements Jigfdt.Fdt100.IDtmParameter 'ProDrive version.2.0.0
    Implements Jigfdt.Fdt100.IFdtCommunicationEvents
    Implements Jigfdt.Fdt100.IDtmSingleDeviceDataAccess
    Implements Jigfdt.Fdt100.IFdtEvents
    Implements Jigfdt.Fdt100.IDtmOnlineParameter
    Implements Jigfdt.Fdt100.IDtmSingleInstanceDataAccess
    Implements Draviria.MotorProgrammingInfo.IMotorProgrammingInfo
    Implements Draviria.DtmCustomInterface.IUserTemplate
    Implements Draviria.InvSafetyTransaction.IInvSafetyTransaction                           '2013-12-19, for Safety function.

    Public Overloads Sub Load(ByVal pStm As System.Runtime.InteropServices.UCOMIStream) Implements Jigfdt.COMInterop.UCOMIPersistStreamInit.Load
        Dim readBytes As IntPtr
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IPersistStreamInit::Load")
        '2010/04/05
        If pStm Is Nothing Then Return
        Dim dataBuffer() As Byte
        Dim copyBytes As Integer
        Dim mParamInfoListFlag As Boolean = False
        Dim mParameterFlag As Boolean = False
        Dim mSetIniClsFlag As Boolean = False
        Dim mReadInvInfoFlag As Boolean = False
        Dim mInvInfoClsFlag As Boolean = False
        Dim mInvClassFlag As Boolean = False
        Dim mInvTypeInfoFlag As Boolean = False
        Dim currentVersion As String = Assembly.GetExecutingAssembly.GetName.Version.ToString
        Dim beforeBasedVersion As String = ""
        Dim isf As System.Runtime.InteropServices.STATSTG
        Dim uDefSch As Object = Nothing 'ProDrive version.2.0.0
        Dim uDefSchTCP As Object = Nothing 'ProDrive version.2.0.1
        pStm.Stat(isf, 0)
        copyBytes = CInt(isf.cbSize)
        ReDim dataBuffer(copyBytes)
        pStm.Read(dataBuffer, copyBytes, readBytes)
        Dim _stream As System.IO.Stream = New System.IO.MemoryStream
        Dim dataInfoFileNameStr As String = ""

        Try
            _stream.Write(dataBuffer, 0, copyBytes)
            _stream.Seek(0, SeekOrigin.Begin)

            mParamInfoList.Clear()
            mInvClass = Nothing
            mInvClassSub = Nothing
            Dim b As BinaryFormatter = New BinaryFormatter
            b.Binder = New DtmDeserializationBinder
            Dim ht As Hashtable = CType(b.Deserialize(_stream), Hashtable)
            For Each item As String In ht.Keys
                Select Case item
                    Case "mVersion"
                        beforeBasedVersion = DirectCast(ht(item), String)
                    Case "mDeviceName"
                        mDeviceName = DirectCast(ht(item), String)
                    Case "mDeviceType"
                        mDeviceType = CType(ht(item), DeviceSchema.Fdt_DtmDeviceType)
                    Case "mProtocolList"
                        mProtocolList = CType(ht(item), Generic.IList(Of String))
                    Case "mProtocolId"
                        mProtocolId = DirectCast(ht(item), String)
                        mProtocolIdFixed = True
                    Case "mParameter"
                        mParameterFlag = True
                        ' 別保存先からの構成要素読込み廃止(ProjectLoadedメソッドから)
                    Case "mInvType"
                        mInvType = DirectCast(ht(item), String)
                        TypeSelDlgFlag = False
                    Case "mSetIniCls"
                        ' 別保存先からの構成要素読込み廃止(ProjectLoadedメソッドから)
                        mSetIniClsFlag = True
                    Case "mReadInvInfo"
                        mReadInvInfoFlag = True
                        mReadInvInfo = CType(ht(item), INVInfoClass)
                    Case "mInvInfoCls"
                        mInvInfoClsFlag = True
                        ' 別保存先からの構成要素読込み廃止(ProjectLoadedメソッドから)
                    Case "mEndianFlag"
                        mEndianFlag = DirectCast(ht(item), Boolean)
                    Case "mOnlineParameter"
                        mOnlineParameter = CType(ht(item), DtmOnlineParameter)
                        mOnlineParameter.FdtInterface = Me
                    Case "InvTypeInfoIndex"
                        InvTypeInfoIndex = DirectCast(ht(item), Integer)
                    Case "mProgrammingCommon" 'ProDrive version.1.4.1
                        mProgrammingCommon = CType(ht(item), MotorProgrammingCommon.ProgrammingCommon)
                        mProgrammingCommon.correctionProgramInfo()
                        mProgrammingCommon.setPath(SharedResource.installPath, SharedResource.applicationDataPath) 'ProDrive version2.0.0
                        mProgrammingCommon.DeviceName = mDeviceName 'ProDrive version.2.2.7
                    Case "mParamInfoList"
                        mParamInfoListFlag = True
                        mParamInfoList = CType(ht(item), Generic.List(Of ParamInfoTbl))
                    Case "mInvClass"
                        mInvClassFlag = True
                        mInvClass = DirectCast(ht(item), String)
                    Case "mInvClassSub"
                        mInvClassSub = DirectCast(ht(item), String)
                    Case "mInvTypeInfo"
                        mInvTypeInfoFlag = True
                        mInvTypeInfo = CType(ht(item), INVTypeInfoTbl)
                    Case "UserDefinedBus" 'ProDrive version.2.0.0
                        uDefSch = CType(ht(item), Object)       'ProDrive version.2.0.0
                    Case "UserDefinedBusTCP" 'ProDrive version.2.0.1
                        uDefSchTCP = CType(ht(item), Object)    'ProDrive version.2.0.1
                    Case "UserTemplateData"
                        mUserTemplate.Load(CType(ht(item), Object))
                    Case "mParamFastAccessEnable"
                        mParamFastAccessEnable = DirectCast(ht(item), Boolean)
                    Case "mCommentList"
                        mCommentList = CType(ht(item), Generic.IList(Of CommentTbl))
                    Case "mProjectGraphSettings" 'ProDrive version.2.2.5
                        GraphSettings = CType(ht(item), ProjectGraphSettings)
                    Case Else
                End Select
            Next item

            StatusCommandFlag = True
            '- Comparing parameter
            Dim changedInvInfoIdList As New Generic.List(Of String)
            If mParamInfoListFlag = True And mInvClassFlag = True And mInvTypeInfoFlag = True Then ' ProDrive version.2.0.2
                '- Create Instance SettingIniClass
                SetIniCls = New SettingIniClass(Me)
                Dim ret As Boolean = SetIniCls.Read()
                '2011-4-13,Set.ini read is once.
                If SetIniCls.Read() = False Then
                    Throw New ApplicationException("SetIniCls Read error.")
                End If
                mFilePrefixName = mSetIniCls.GetDevFileName(mDeviceName)
                If Not IsNothing(mProgrammingCommon) Then      'ProDrive version.1.4.1
                    mProgrammingCommon.FilePrefixName = mFilePrefixName
                End If

                Dim invClassName As String = ""
                invClassName = mInvClass
                If 0 < SetIniCls.SetInvInfo.Length Then
                    For i1 As Integer = 0 To SetIniCls.SetInvInfo.Length - 1
                        If "999" = mDeviceType.manufacturerId And SetIniCls.SetInvInfo(i1).deviceTypeID = mDeviceType.deviceTypeId And SetIniCls.SetInvInfo(i1).subDeviceType = mDeviceType.subDeviceType Then
                            '- Save to setINI File's InvInfo temporary
                            InvTypeInfoIndex = i1
                            mDeviceName = SetIniCls.SetInvInfo(i1).INVType
                            mFilePrefixName = mSetIniCls.GetDevFileName(mDeviceName)
                            '- Pick up Inverter Type FROM Info.INI File
                            If mInvType.StartsWith(invClassName) Then
                                mInvType = invClassName & mInvType.Substring(invClassName.Length)
                            End If
                            Exit For
                        End If
                    Next
                End If

                '- Create Instance INVInfoClass
                mReadInvInfo = New INVInfoClass(Me)
                If Not (mReadInvInfo.InitBasical(mDeviceName, mLanguageCode)) Then
                    Throw New ApplicationException("UCOMIPersistStreamInit.Load(): isf Read error.")
                End If

                mReadInvInfo.InitModbus(mDeviceName)
                mReadInvInfo.SetValue()

                mReadInvInfo.ParameterAddrCheck()

                '- Create Instance INVInfoClass mInvInfoCls
                mInvInfoCls = New INVInfoClass(Me)
                initInvInfoCls()

                For ii As Integer = 0 To 1
                    For i1 As Integer = 0 To mInvInfoCls.INVInfo.ParamInfo.Length - 1
                        Dim idx1 As Integer = getParaminfoListIndex(mInvInfoCls.INVInfo.ParamInfo(i1).Identifier)
                        If (idx1 <> -1) Then
                            mInvInfoCls.INVInfo.ParamInfo(i1).UserDisp = mParamInfoList.Item(idx1).SetDisp
                            mInvInfoCls.INVInfo.ParamInfo(i1).UserFlag = mParamInfoList.Item(idx1).SetFlag
                            If (mInvInfoCls.INVInfo.ParamInfo(i1).UserValue <> mParamInfoList.Item(idx1).SetValue) Then 'uservalueの違い,'ProDrivePlus 2.1.8
                                changedInvInfoIdList.Add(mInvInfoCls.INVInfo.ParamInfo(i1).Identifier)
                                'UserValue可変パラメータ(760のモード設定)よるUserValueのデフォルト復帰判定
                                If SetIniCls.SetInvInfo(InvTypeInfoIndex).CdIDVersion = mInvInfoCls.INVInfo.ParamInfo(i1).Identifier Then
                                    mInvInfoCls.INVInfo.ParamInfo(i1).UserValue = mInvInfoCls.INVInfo.ParamInfo(i1).DefaultValue
                                Else
                                    'UserValueの置き換え
                                    mInvInfoCls.INVInfo.ParamInfo(i1).UserValue = mParamInfoList.Item(idx1).SetValue
                                End If
                                If ii = 0 Then
                                    Dim relationIDs As String() = mInvInfoCls.INVInfo.ParamInfo(i1).RelationID
                                    If Not IsNothing(relationIDs) Then
                                        changedInvInfoIdList.AddRange(relationIDs)
                                        mInvInfoCls.ChangeValueRelationID(relationIDs)
                                    End If
                                End If
                            End If
                        End If
                    Next
                Next

                '' 2012/04/05
                ' Change to transaction class.
                mInvInfoCls.FdtInterface = Me
                mWkInvInfo = New INVInfoClass(Me)

                mUserTemplate.LoadComplement(Me)
            ElseIf mParameterFlag = True And mSetIniClsFlag = True And mReadInvInfoFlag = True And mInvInfoClsFlag = True Then

                '- Create Instance SettingIniClass
                SetIniCls = New SettingIniClass(Me)

                Dim ret As Boolean = SetIniCls.Read()

                '2011-4-13,Set.ini read is once.
                If SetIniCls.Read() = False Then
                    Throw New ApplicationException("SetIniCls Read error.")
                End If
                mFilePrefixName = mSetIniCls.GetDevFileName(mDeviceName)
                If Not IsNothing(mProgrammingCommon) Then      'ProDrive version.1.4.1
                    mProgrammingCommon.FilePrefixName = mFilePrefixName
                End If

                Dim invClassName As String = ""
                invClassName = mReadInvInfo.INVInfo.InvClass
                If 0 < SetIniCls.SetInvInfo.Length Then
                    For i1 As Integer = 0 To SetIniCls.SetInvInfo.Length - 1
                        If "999" = mDeviceType.manufacturerId And SetIniCls.SetInvInfo(i1).deviceTypeID = mDeviceType.deviceTypeId And SetIniCls.SetInvInfo(i1).subDeviceType = mDeviceType.subDeviceType Then
                            '- Save to setINI File's InvInfo temporary
                            InvTypeInfoIndex = i1
                            mDeviceName = SetIniCls.SetInvInfo(i1).INVType
                            mFilePrefixName = mSetIniCls.GetDevFileName(mDeviceName)

                            '- Pick up Inverter Type FROM Info.INI File
                            If mInvType.StartsWith(invClassName) Then
                                mInvType = invClassName & mInvType.Substring(invClassName.Length)
                            End If
                            Exit For
                        End If
                    Next
                End If

                '- Create Instance INVInfoClass
                mReadInvInfo = New INVInfoClass(Me)

                If Not (mReadInvInfo.InitBasical(mDeviceName, mLanguageCode)) Then
                    Throw New ApplicationException("UCOMIPersistStreamInit.Load(): isf Read error.")
                End If

                '2011-06-24
                mReadInvInfo.InitModbus(mDeviceName)

                mReadInvInfo.ParameterAddrCheck()

                ' Create the Work-INVINFO class. 2011-05-21
                mWkInvInfo = CType(ht("mInvInfoCls"), INVInfoClass)
                mWkInvInfo.MakeDictionary()
                ' Create Instance INVInfoClass mInvInfoCls
                mInvInfoCls = New INVInfoClass(Me)
                mInvInfoCls.DataCopy(mReadInvInfo)

                Dim index3 As Integer = mWkInvInfo.GetParamInfoIndex(mSetIniCls.SetInvInfo(Me.InvTypeInfoIndex).CdIDRegion)
                If 0 <= index3 Then
                    Me.InvTypeInfoRegionCode = CByte(mWkInvInfo.INVInfo.ParamInfo(index3).UserValue)
                    mInvInfoCls.InitRegion(mDeviceName, mInvTypeInfo.RegionCode)
                End If

                mInvInfoCls.InitModbus(mDeviceName)

                '-- Torque Mode
                If Not IsNothing(mInvInfoCls.INVInfo.ModeSelect) Then
                    If 0 < mInvInfoCls.INVInfo.ModeSelect.Length Then
                        Dim idx1 As Integer
                        Dim idx2 As Integer
                        Dim id2 As String = mInvInfoCls.INVInfo.ModeSelect(0)
                        idx1 = mInvInfoCls.GetParamInfoIndex(id2)
                        idx2 = mWkInvInfo.GetParamInfoIndex(id2)
                        If 0 <= idx1 AndAlso 0 <= idx2 Then
                            mInvInfoCls.INVInfo.ParamInfo(idx1).UserValue = mWkInvInfo.INVInfo.ParamInfo(idx2).UserValue
                        End If
                        mInvInfoCls.InitMode(mDeviceName)

                    End If
                End If

                mInvInfoCls.SetValue()

                '2010-12-22
                'Initialize DecimalPlaces etc
                For i2 As Integer = 0 To mInvInfoCls.INVInfo.ParamInfo.Length - 1
                    mInvInfoCls.INVInfo.ParamInfo(i2).DecimalPlaces = CInt(mInvInfoCls.GetDecimalPlacesValue(i2)) '20110216
                    mInvInfoCls.INVInfo.ParamInfo(i2).DisplayDecimalPlaces = CInt(mInvInfoCls.GetDisplayDecimalPlacesValue(i2))
                    mInvInfoCls.INVInfo.ParamInfo(i2).DefaultValue = mInvInfoCls.GetDefValue(i2, mInvInfoCls.INVInfo.ParamInfo(i2).DefaultValue)

                    If Not mInvInfoCls.INVInfo.ParamInfo(i2).UserFlag Then
                        mInvInfoCls.INVInfo.ParamInfo(i2).UserValue = mInvInfoCls.INVInfo.ParamInfo(i2).DefaultValue
                    Else
                        mInvInfoCls.INVInfo.ParamInfo(i2).UserValue = mInvInfoCls.GetUserValue(i2, mInvInfoCls.INVInfo.ParamInfo(i2).DefaultValue)
                    End If

                    mInvInfoCls.INVInfo.ParamInfo(i2).MaxValue = mInvInfoCls.GetMaxValue(i2, mInvInfoCls.INVInfo.ParamInfo(i2).DefaultValue)
                    mInvInfoCls.INVInfo.ParamInfo(i2).MinValue = mInvInfoCls.GetMinValue(i2, mInvInfoCls.INVInfo.ParamInfo(i2).DefaultValue)

                    '20110216
                    mInvInfoCls.INVInfo.ParamInfo(i2).Unit = mInvInfoCls.GetUnitValue(i2)

                Next
                ' 2011-6-6 Don't return the modbus address for online parameters.
                mInvInfoCls.ParameterAddrCheck()
                mInvInfoCls.ChangeValueAllParameter(True, False, False)

                For ii As Integer = 0 To 1
                    For i1 As Integer = 0 To mInvInfoCls.INVInfo.ParamInfo.Length - 1
                        Dim index As Integer = mWkInvInfo.GetParamInfoIndex(mInvInfoCls.INVInfo.ParamInfo(i1).Identifier)
                        If (index <> -1) Then
                            mInvInfoCls.INVInfo.ParamInfo(i1).ReadDisp = mWkInvInfo.INVInfo.ParamInfo(index).ReadDisp
                            mInvInfoCls.INVInfo.ParamInfo(i1).ReadFlag = mWkInvInfo.INVInfo.ParamInfo(index).ReadFlag
                            mInvInfoCls.INVInfo.ParamInfo(i1).ReadValue = mWkInvInfo.INVInfo.ParamInfo(index).ReadValue
                            mInvInfoCls.INVInfo.ParamInfo(i1).UserDisp = mWkInvInfo.INVInfo.ParamInfo(index).UserDisp
                            mInvInfoCls.INVInfo.ParamInfo(i1).UserFlag = mWkInvInfo.INVInfo.ParamInfo(index).UserFlag
                            If (mInvInfoCls.INVInfo.ParamInfo(i1).UserValue <> mWkInvInfo.INVInfo.ParamInfo(index).UserValue) Then
                                changedInvInfoIdList.Add(mInvInfoCls.INVInfo.ParamInfo(i1).Identifier)
                                mInvInfoCls.INVInfo.ParamInfo(i1).UserValue = mWkInvInfo.INVInfo.ParamInfo(index).UserValue
                                If ii = 0 Then
                                    Dim relationIDs As String() = mInvInfoCls.INVInfo.ParamInfo(i1).RelationID
                                    If Not IsNothing(relationIDs) Then
                                        changedInvInfoIdList.AddRange(relationIDs)
                                        mInvInfoCls.ChangeValueRelationID(relationIDs)
                                    End If
                                End If
                            End If
                        End If
                    Next
                Next

                '' 2011-5-10
                index3 = mWkInvInfo.GetParamInfoIndex(mSetIniCls.SetInvInfo(Me.InvTypeInfoIndex).CdIDPower)
                If 0 <= index3 Then
                    Me.InvTypeInfoPower = CByte(mWkInvInfo.INVInfo.ParamInfo(index3).UserValue)
                End If

                index3 = mWkInvInfo.GetParamInfoIndex(mSetIniCls.SetInvInfo(Me.InvTypeInfoIndex).CdIDVolt)
                If 0 <= index3 Then
                    Me.InvTypeInfoVoltage = CByte(mWkInvInfo.INVInfo.ParamInfo(index3).UserValue)
                End If

                mInvTypeInfo.index = Me.InvTypeInfoIndex
                mInvTypeInfo.Power = Me.InvTypeInfoPower
                mInvTypeInfo.Voltage = Me.InvTypeInfoVoltage
                mInvTypeInfo.RegionCode = Me.InvTypeInfoRegionCode
                mInvTypeInfo.TypeCode = mReadInvInfo.INVInfo.InvClassCode
                mInvTypeInfo.SoftNo = Me.InvTypeInfoSoftNo
                mInvTypeInfo.SoftNoCheckFlag = mReadInvInfo.INVInfo.SoftNoCheckFlag '(20110328 add code)
                mInvTypeInfo.Name = mInvInfoCls.GetInvType(Me.InvTypeInfoPower, Me.InvTypeInfoVoltage)

                '' 2012/04/05
                ' Change to transaction class.
                mInvInfoCls.FdtInterface = Me
                mWkInvInfo = New INVInfoClass(Me)
            Else
                ' Cause the exception.
                Throw New ApplicationException("Load error.")
            End If
            '2014年2月24日 エアコン用ドライブのセーフティ機能変更確認ダイヤログ +++++ Add Start
            If ConfirmNES1ParameterForm.IsConfirmAtProject(beforeBasedVersion, mDeviceName) Then
                Dim dlg As ConfirmNES1ParameterForm = New ConfirmNES1ParameterForm(mInvInfoCls, Nothing, True)
                Dim rc As DialogResult = dlg.ShowDialog()
                dlg.Dispose()
            End If

            If ConfirmWJ200ParameterForm.IsConfirmAtProject(beforeBasedVersion, mDeviceName, mInvInfoCls) Then
                Dim dlg As ConfirmWJ200ParameterForm = New ConfirmWJ200ParameterForm(mInvInfoCls, Nothing, True)
                Dim rc As DialogResult = dlg.ShowDialog()
                dlg.Dispose()
            End If
            '2014年2月24日 エアコン用ドライブのセーフティ機能変更確認ダイヤログ +++++ Add End

            'Parameter instance create           's0004
            mParameter = New DtmParameter()
            mParameter.FdtInterface = Me
            mParameter.ParamFastAccessEnable = mParamFastAccessEnable

            Try
                mParameter.Init2(InvInfoCls)
            Catch ex As MissingMethodException
                MessageBox.Show(My.Resources.Strings.ProDriveNextVerMismatch, My.Resources.Strings.WindowTitleNotification, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Throw
            End Try

            Dim setInf As SettingIniClass.SetInvInfoTbl

            mParameter.SetDeviceType(Me.mDeviceType)

            '20110915
            setInf = mSetIniCls.SetInvInfo(InvTypeInfoIndex)
            Dim powerIndex As Integer = mInvInfoCls.GetParamInfoIndex(setInf.CdIDPower)
            Dim volIndex As Integer = mInvInfoCls.GetParamInfoIndex(setInf.CdIDVolt)
            Dim regionIndex As Integer = mInvInfoCls.GetParamInfoIndex(setInf.CdIDRegion)
            Dim powString As String = mInvInfoCls.INVInfo.ParamInfo(powerIndex).GetValuesHelp(mInvTypeInfo.Power)
            Dim volString As String = mInvInfoCls.INVInfo.ParamInfo(volIndex).GetValuesHelp(mInvTypeInfo.Voltage)
            Dim regString As String = mInvInfoCls.INVInfo.ParamInfo(regionIndex).GetValuesHelp(mInvTypeInfo.RegionCode)
            mParameter.DeviceTypeInformation = String.Format(My.Resources.Strings.DeviceTypeInformation, mDeviceName, mInvType, volString, powString, regString)

            'Set User Defined Bus

            If Not (uDefSch Is Nothing) Then
                mParameter.UserDefinedBus = DirectCast(uDefSch, DeviceSchema.HITModbusAddressSchemaModbusUSB) 'ProDrive version.2.0.0
            End If
            If Not (uDefSchTCP Is Nothing) Then
                mParameter.UserDefinedBusTCP = DirectCast(uDefSchTCP, DeviceSchema.HITModbusAddressSchemaModbusTCP) 'ProDrive version.2.0.1
            End If

            ' プロジェクトファイル読み込み時にも機能を実行するようにする
            If (changedInvInfoIdList.Count > 0) Then
                changedInvInfoIdList.Sort()
                Dim oldId As String = String.Empty
                For Each id As String In changedInvInfoIdList
                    If (oldId <> id) Then
                        oldId = id
                        mInvInfoCls.ReComputeValueWithCondition(id)
                        mParameter.UpdateUIParameterValueAndAttribute(id)
                    End If
                Next
            End If
            '2011-4-20
            For cc As Integer = 0 To mCommentList.Count - 1
                mParameter.VariableList(mCommentList(cc).Identifier).label = mCommentList(cc).Comment
            Next
            mInvInfoCls.CreateHierarchy()

            mOnlineParameter.Init() ' DtmOnlineParameterの初期化処理.

            mProgrammingCommon = New MotorProgrammingCommon.ProgrammingCommon()
            mProgrammingCommon.setPath(SharedResource.installPath, SharedResource.applicationDataPath)
            mProgrammingCommon.DeviceName = mDeviceName
            mProgrammingCommon.FilePrefixName = mFilePrefixName
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.programTask.TaskMax = 0 'ProDrive version.1.4.3
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.programTask.Line = 512 'ProDrive version.1.4.3
            If mProgrammingCommon.getVariableInfo() AndAlso mProgrammingCommon.getDataInfo() AndAlso mProgrammingCommon.getFormatInfo() AndAlso mProgrammingCommon.getProgramItemInfo() AndAlso mProgrammingCommon.getProgramInfo() Then
                ' OK
                If mProgrammingCommon.programmingTbl.ProgramSettingTbl.programTask.TaskMax <= 0 Then
                    mProgrammingCommon.programmingTbl.ProgramSettingTbl.programTask.TaskMax = 1
                ElseIf 5 < mProgrammingCommon.programmingTbl.ProgramSettingTbl.programTask.TaskMax Then
                    mProgrammingCommon.programmingTbl.ProgramSettingTbl.programTask.TaskMax = 5
                End If

            End If

            ' setup csv
            'ProDrive version.2.0.0 start
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.prgName.programFlag = True
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.monitorNo.programFlag = True
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.sftName.programFlag = True
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.sftVersion.programFlag = True
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.startDate.programFlag = True
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.changeDate.programFlag = True
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.typeName.programFlag = True
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.prgSize.programFlag = True
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.prgLine.programFlag = True
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.dataSUM.programFlag = True
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.prgSUM.programFlag = True
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.saveDate.programFlag = True

            mProgrammingCommon.programmingTbl.ProgramSettingTbl.prgName.csvFlag = True
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.monitorNo.csvFlag = True
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.sftName.csvFlag = True
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.sftVersion.csvFlag = True
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.startDate.csvFlag = True
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.changeDate.csvFlag = True
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.typeName.csvFlag = True
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.prgSize.csvFlag = True
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.prgLine.csvFlag = True
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.dataSUM.csvFlag = True
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.prgSUM.csvFlag = True
            mProgrammingCommon.programmingTbl.ProgramSettingTbl.saveDate.csvFlag = True
            mProgrammingCommon.programmingTbl.path = SharedResource.installPath
            'ProDrive version.2.0.0 end

        Catch ex As Exception
            MsgBox(My.Resources.Strings.SolutionLoadError, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, My.Resources.Strings.SolutionLoadTitle)
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & vbLf & ex.StackTrace)
            Throw
        Finally
            _stream.Close()
        End Try
        mbRequiresSave = False
    End Sub

End Class
