Namespace My.Resources

    ''' <summary>The rest of the Strings resource class: its ResourceManager over Strings.resx (manifest name
    ''' "Strings", which the wizard pages open by that name too) and the texts the code uses.</summary>
    Partial Friend Class Strings

        Private Shared resourceMan As Global.System.Resources.ResourceManager
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Strings", GetType(Strings).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property ConnectError() As String
            Get
                Return ResourceManager.GetString("ConnectError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConnectErrorInverterOperatorCommGuid() As String
            Get
                Return ResourceManager.GetString("ConnectErrorInverterOperatorCommGuid", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CtrlSettingConfirmEditEraseMessage() As String
            Get
                Return ResourceManager.GetString("CtrlSettingConfirmEditEraseMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CtrlSettingConfirmSetDefaultValueMessage() As String
            Get
                Return ResourceManager.GetString("CtrlSettingConfirmSetDefaultValueMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CtrlSettingConfirmUpdateMessage() As String
            Get
                Return ResourceManager.GetString("CtrlSettingConfirmUpdateMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DataConverterBMessage() As String
            Get
                Return ResourceManager.GetString("DataConverterBMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DataConverterBMessageTitle() As String
            Get
                Return ResourceManager.GetString("DataConverterBMessageTitle", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DataConverterBNotSupported() As String
            Get
                Return ResourceManager.GetString("DataConverterBNotSupported", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DataConverterBOutputCsvTitle1() As String
            Get
                Return ResourceManager.GetString("DataConverterBOutputCsvTitle1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DataConverterBOutputCsvTitle2() As String
            Get
                Return ResourceManager.GetString("DataConverterBOutputCsvTitle2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DataConverterBOutputCsvTitle3() As String
            Get
                Return ResourceManager.GetString("DataConverterBOutputCsvTitle3", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DataConverterBOutputCsvTitle4() As String
            Get
                Return ResourceManager.GetString("DataConverterBOutputCsvTitle4", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DataConverterBTitle() As String
            Get
                Return ResourceManager.GetString("DataConverterBTitle", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DeviceTypeInformation() As String
            Get
                Return ResourceManager.GetString("DeviceTypeInformation", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DownloadBreak() As String
            Get
                Return ResourceManager.GetString("DownloadBreak", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DownloadEnd() As String
            Get
                Return ResourceManager.GetString("DownloadEnd", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DownloadError() As String
            Get
                Return ResourceManager.GetString("DownloadError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DownloadErrorEzSQRun() As String
            Get
                Return ResourceManager.GetString("DownloadErrorEzSQRun", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DownloadErrorInfo() As String
            Get
                Return ResourceManager.GetString("DownloadErrorInfo", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DownloadFailed() As String
            Get
                Return ResourceManager.GetString("DownloadFailed", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DownloadOffline() As String
            Get
                Return ResourceManager.GetString("DownloadOffline", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DownloadStart() As String
            Get
                Return ResourceManager.GetString("DownloadStart", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Downloading() As String
            Get
                Return ResourceManager.GetString("Downloading", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorParamToXML() As String
            Get
                Return ResourceManager.GetString("ErrorParamToXML", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileNotOpened() As String
            Get
                Return ResourceManager.GetString("FileNotOpened", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileNotSupported() As String
            Get
                Return ResourceManager.GetString("FileNotSupported", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileReadUnmatchError() As String
            Get
                Return ResourceManager.GetString("FileReadUnmatchError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileSaveError() As String
            Get
                Return ResourceManager.GetString("FileSaveError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FuncControlSetting() As String
            Get
                Return ResourceManager.GetString("FuncControlSetting", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FuncHelpDataConverter() As String
            Get
                Return ResourceManager.GetString("FuncHelpDataConverter", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FuncHelpDataConverterB() As String
            Get
                Return ResourceManager.GetString("FuncHelpDataConverterB", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FuncHelpInvSave() As String
            Get
                Return ResourceManager.GetString("FuncHelpInvSave", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FuncHelpInvTrace() As String
            Get
                Return ResourceManager.GetString("FuncHelpInvTrace", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FuncHelpModeChange() As String
            Get
                Return ResourceManager.GetString("FuncHelpModeChange", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FuncHelpRatingModeChange() As String
            Get
                Return ResourceManager.GetString("FuncHelpRatingModeChange", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FuncHelpReset() As String
            Get
                Return ResourceManager.GetString("FuncHelpReset", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FuncHelpSafety() As String
            Get
                Return ResourceManager.GetString("FuncHelpSafety", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FuncHelpVersion() As String
            Get
                Return ResourceManager.GetString("FuncHelpVersion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FuncInvTrace() As String
            Get
                Return ResourceManager.GetString("FuncInvTrace", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FuncMenuDataConverter() As String
            Get
                Return ResourceManager.GetString("FuncMenuDataConverter", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FuncMenuHelp() As String
            Get
                Return ResourceManager.GetString("FuncMenuHelp", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FuncMenuInvOption() As String
            Get
                Return ResourceManager.GetString("FuncMenuInvOption", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FuncMenuInvSave() As String
            Get
                Return ResourceManager.GetString("FuncMenuInvSave", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FuncMenuInvTypeSetRating() As String
            Get
                Return ResourceManager.GetString("FuncMenuInvTypeSetRating", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FuncMenuModeChange() As String
            Get
                Return ResourceManager.GetString("FuncMenuModeChange", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FuncMenuReset() As String
            Get
                Return ResourceManager.GetString("FuncMenuReset", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FuncMenuRunOperation() As String
            Get
                Return ResourceManager.GetString("FuncMenuRunOperation", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FuncMenuVersion() As String
            Get
                Return ResourceManager.GetString("FuncMenuVersion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FuncMenuWizardAutoTuning() As String
            Get
                Return ResourceManager.GetString("FuncMenuWizardAutoTuning", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FuncMenuWizardBasic() As String
            Get
                Return ResourceManager.GetString("FuncMenuWizardBasic", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FuncMenuWizardPid() As String
            Get
                Return ResourceManager.GetString("FuncMenuWizardPid", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FuncSafety() As String
            Get
                Return ResourceManager.GetString("FuncSafety", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FunctionNotSupported() As String
            Get
                Return ResourceManager.GetString("FunctionNotSupported", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InputValueMessage() As String
            Get
                Return ResourceManager.GetString("InputValueMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InvMemoryStored() As String
            Get
                Return ResourceManager.GetString("InvMemoryStored", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InvMemoryStoredFailed() As String
            Get
                Return ResourceManager.GetString("InvMemoryStoredFailed", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InvMemoryStoring() As String
            Get
                Return ResourceManager.GetString("InvMemoryStoring", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InvModeChangeSetSameMessage() As String
            Get
                Return ResourceManager.GetString("InvModeChangeSetSameMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InvalidValueMessage() As String
            Get
                Return ResourceManager.GetString("InvalidValueMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NameParameter() As String
            Get
                Return ResourceManager.GetString("NameParameter", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OutOfRangeMessage() As String
            Get
                Return ResourceManager.GetString("OutOfRangeMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ParamHSAccessFailMessage() As String
            Get
                Return ResourceManager.GetString("ParamHSAccessFailMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ParameterNotFound() As String
            Get
                Return ResourceManager.GetString("ParameterNotFound", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ParameterValueAutoChanged() As String
            Get
                Return ResourceManager.GetString("ParameterValueAutoChanged", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ParametorTranslatorOutOfRangeA() As String
            Get
                Return ResourceManager.GetString("ParametorTranslatorOutOfRangeA", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ParametorTranslatorOutOfRangeB() As String
            Get
                Return ResourceManager.GetString("ParametorTranslatorOutOfRangeB", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ParametorTranslatorOutOfRangeC() As String
            Get
                Return ResourceManager.GetString("ParametorTranslatorOutOfRangeC", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ProDriveNextVerMismatch() As String
            Get
                Return ResourceManager.GetString("ProDriveNextVerMismatch", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ProtectedDeviceSuffix() As String
            Get
                Return ResourceManager.GetString("ProtectedDeviceSuffix", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SafetyNotSupported() As String
            Get
                Return ResourceManager.GetString("SafetyNotSupported", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SaveCheck() As String
            Get
                Return ResourceManager.GetString("SaveCheck", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SelectValueMessage() As String
            Get
                Return ResourceManager.GetString("SelectValueMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SetParameterError() As String
            Get
                Return ResourceManager.GetString("SetParameterError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SoftLockWriteCheck() As String
            Get
                Return ResourceManager.GetString("SoftLockWriteCheck", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SolutionLoadError() As String
            Get
                Return ResourceManager.GetString("SolutionLoadError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SolutionLoadTitle() As String
            Get
                Return ResourceManager.GetString("SolutionLoadTitle", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StrBreak() As String
            Get
                Return ResourceManager.GetString("StrBreak", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StrEnd() As String
            Get
                Return ResourceManager.GetString("StrEnd", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TemplateValPidConvertFailed() As String
            Get
                Return ResourceManager.GetString("TemplateValPidConvertFailed", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TitleTraceSetting() As String
            Get
                Return ResourceManager.GetString("TitleTraceSetting", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TitleUserTemplate() As String
            Get
                Return ResourceManager.GetString("TitleUserTemplate", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceCalcParameterError() As String
            Get
                Return ResourceManager.GetString("TraceCalcParameterError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceChannelDisable() As String
            Get
                Return ResourceManager.GetString("TraceChannelDisable", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceChannelEnable() As String
            Get
                Return ResourceManager.GetString("TraceChannelEnable", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceConfigFileReadError() As String
            Get
                Return ResourceManager.GetString("TraceConfigFileReadError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceConfigFileValueError() As String
            Get
                Return ResourceManager.GetString("TraceConfigFileValueError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceData() As String
            Get
                Return ResourceManager.GetString("TraceData", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceDataName() As String
            Get
                Return ResourceManager.GetString("TraceDataName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceDataReadStart() As String
            Get
                Return ResourceManager.GetString("TraceDataReadStart", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceDataReadStop() As String
            Get
                Return ResourceManager.GetString("TraceDataReadStop", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceEnabledChannelWarning() As String
            Get
                Return ResourceManager.GetString("TraceEnabledChannelWarning", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceFileLoadErrorTitle() As String
            Get
                Return ResourceManager.GetString("TraceFileLoadErrorTitle", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceFile_TrcMode() As String
            Get
                Return ResourceManager.GetString("TraceFile_TrcMode", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceFlieLoadWarning() As String
            Get
                Return ResourceManager.GetString("TraceFlieLoadWarning", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceFlieSaveWarning() As String
            Get
                Return ResourceManager.GetString("TraceFlieSaveWarning", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceIOType_Input() As String
            Get
                Return ResourceManager.GetString("TraceIOType_Input", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceInverterDisconnect() As String
            Get
                Return ResourceManager.GetString("TraceInverterDisconnect", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceInverterModeChange() As String
            Get
                Return ResourceManager.GetString("TraceInverterModeChange", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceMode_Auto() As String
            Get
                Return ResourceManager.GetString("TraceMode_Auto", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceMode_Roll() As String
            Get
                Return ResourceManager.GetString("TraceMode_Roll", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceMode_Single() As String
            Get
                Return ResourceManager.GetString("TraceMode_Single", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceParamInvalidOrUnsupport() As String
            Get
                Return ResourceManager.GetString("TraceParamInvalidOrUnsupport", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TracePrintWarning() As String
            Get
                Return ResourceManager.GetString("TracePrintWarning", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceReadChannelCountError() As String
            Get
                Return ResourceManager.GetString("TraceReadChannelCountError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceReadDataCountError() As String
            Get
                Return ResourceManager.GetString("TraceReadDataCountError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceReadDataError() As String
            Get
                Return ResourceManager.GetString("TraceReadDataError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceReadDataInfomation() As String
            Get
                Return ResourceManager.GetString("TraceReadDataInfomation", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceReadDataQuestion() As String
            Get
                Return ResourceManager.GetString("TraceReadDataQuestion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceReadOnlineError() As String
            Get
                Return ResourceManager.GetString("TraceReadOnlineError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceReadSettingDebugMode() As String
            Get
                Return ResourceManager.GetString("TraceReadSettingDebugMode", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceReadSettingDebugModePC() As String
            Get
                Return ResourceManager.GetString("TraceReadSettingDebugModePC", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceReadSettingError() As String
            Get
                Return ResourceManager.GetString("TraceReadSettingError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceReadSettingMatch() As String
            Get
                Return ResourceManager.GetString("TraceReadSettingMatch", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceReadSettingQuestion() As String
            Get
                Return ResourceManager.GetString("TraceReadSettingQuestion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceSetWarning() As String
            Get
                Return ResourceManager.GetString("TraceSetWarning", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceSettingError() As String
            Get
                Return ResourceManager.GetString("TraceSettingError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceSignal() As String
            Get
                Return ResourceManager.GetString("TraceSignal", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceSourceTypeInCorrectText() As String
            Get
                Return ResourceManager.GetString("TraceSourceTypeInCorrectText", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceSourceTypeInCorrectTitle() As String
            Get
                Return ResourceManager.GetString("TraceSourceTypeInCorrectTitle", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceStart() As String
            Get
                Return ResourceManager.GetString("TraceStart", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceStart2nd() As String
            Get
                Return ResourceManager.GetString("TraceStart2nd", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceStartError() As String
            Get
                Return ResourceManager.GetString("TraceStartError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceStartTitle() As String
            Get
                Return ResourceManager.GetString("TraceStartTitle", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceStatusDataReadingName() As String
            Get
                Return ResourceManager.GetString("TraceStatusDataReadingName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceStatusIdleName() As String
            Get
                Return ResourceManager.GetString("TraceStatusIdleName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceStatusTriggerName() As String
            Get
                Return ResourceManager.GetString("TraceStatusTriggerName", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceStop() As String
            Get
                Return ResourceManager.GetString("TraceStop", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceStop2nd() As String
            Get
                Return ResourceManager.GetString("TraceStop2nd", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceStopError() As String
            Get
                Return ResourceManager.GetString("TraceStopError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceSyncNotApplicable() As String
            Get
                Return ResourceManager.GetString("TraceSyncNotApplicable", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceSyncSettingButtonDescription1() As String
            Get
                Return ResourceManager.GetString("TraceSyncSettingButtonDescription1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceSyncSettingButtonDescription2() As String
            Get
                Return ResourceManager.GetString("TraceSyncSettingButtonDescription2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceSyncSettingINVFinish() As String
            Get
                Return ResourceManager.GetString("TraceSyncSettingINVFinish", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceSyncSettingPCFinish() As String
            Get
                Return ResourceManager.GetString("TraceSyncSettingPCFinish", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceSyncSettingQuestion() As String
            Get
                Return ResourceManager.GetString("TraceSyncSettingQuestion", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceTarget_Address() As String
            Get
                Return ResourceManager.GetString("TraceTarget_Address", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceTarget_Parameter() As String
            Get
                Return ResourceManager.GetString("TraceTarget_Parameter", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceTrigger() As String
            Get
                Return ResourceManager.GetString("TraceTrigger", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceTriggerWarning() As String
            Get
                Return ResourceManager.GetString("TraceTriggerWarning", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceType_BYTE() As String
            Get
                Return ResourceManager.GetString("TraceType_BYTE", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceType_CHAR() As String
            Get
                Return ResourceManager.GetString("TraceType_CHAR", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceType_DWORD() As String
            Get
                Return ResourceManager.GetString("TraceType_DWORD", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceType_LONG() As String
            Get
                Return ResourceManager.GetString("TraceType_LONG", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceType_SHORT() As String
            Get
                Return ResourceManager.GetString("TraceType_SHORT", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceType_WORD() As String
            Get
                Return ResourceManager.GetString("TraceType_WORD", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceWriteOnlineError() As String
            Get
                Return ResourceManager.GetString("TraceWriteOnlineError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TraceZoom() As String
            Get
                Return ResourceManager.GetString("TraceZoom", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TranslationExceptFromConvert() As String
            Get
                Return ResourceManager.GetString("TranslationExceptFromConvert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TranslationExceptFromCopy() As String
            Get
                Return ResourceManager.GetString("TranslationExceptFromCopy", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TranslationResultQuery() As String
            Get
                Return ResourceManager.GetString("TranslationResultQuery", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UnmatchedDriveType() As String
            Get
                Return ResourceManager.GetString("UnmatchedDriveType", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UploadError() As String
            Get
                Return ResourceManager.GetString("UploadError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UploadFailed() As String
            Get
                Return ResourceManager.GetString("UploadFailed", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WindowTitleConfirmation() As String
            Get
                Return ResourceManager.GetString("WindowTitleConfirmation", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WindowTitleNotification() As String
            Get
                Return ResourceManager.GetString("WindowTitleNotification", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WizardAnalogOutputTermText() As String
            Get
                Return ResourceManager.GetString("WizardAnalogOutputTermText", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WizardCancelMessage() As String
            Get
                Return ResourceManager.GetString("WizardCancelMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WizardDescriptionTitle() As String
            Get
                Return ResourceManager.GetString("WizardDescriptionTitle", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WizardExceptionMessage() As String
            Get
                Return ResourceManager.GetString("WizardExceptionMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WizardNotAssigned() As String
            Get
                Return ResourceManager.GetString("WizardNotAssigned", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WizardNotRunAutoTuning() As String
            Get
                Return ResourceManager.GetString("WizardNotRunAutoTuning", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WizardReadOnlineError() As String
            Get
                Return ResourceManager.GetString("WizardReadOnlineError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WizardRelayOutputTerminal() As String
            Get
                Return ResourceManager.GetString("WizardRelayOutputTerminal", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WizardTerminal() As String
            Get
                Return ResourceManager.GetString("WizardTerminal", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WizardUseAutoTuningMessage() As String
            Get
                Return ResourceManager.GetString("WizardUseAutoTuningMessage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WizardWriteOnlineError() As String
            Get
                Return ResourceManager.GetString("WizardWriteOnlineError", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InverterResetConfirm() As String
            Get
                Return ResourceManager.GetString("InverterResetConfirm", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InverterNotOnline() As String
            Get
                Return ResourceManager.GetString("InverterNotOnline", resourceCulture)
            End Get
        End Property

    End Class
End Namespace
