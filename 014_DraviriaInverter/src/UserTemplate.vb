' Keeps a project-level store of user templates (named sets of inverter parameter values) and lets
' one working template at a time be opened, imported from a file, edited, exported, applied to the
' driver and saved back. OpenTemplate and ImportTemplate build the working template together with
' two INVInfoClass instances: originalInvParameter, built from the driver's data, and
' workingInvParameter, built from the original, which every template write goes through.
' WriteTemplateValue converts between template units and driver form, checks ranges and refreshes
' related parameters, while ApplyTemplate pushes the template numbers into
' mFdtInterfaceImpl.InvInfoCls. SaveTemplateToProject copies the working template into the store;
' Load, LoadComplement and Save move the store to and from XML text. Item edits, export and apply
' need an open or imported template, and CloseTemplate discards all working state.
Imports System.Runtime.InteropServices
Imports Draviria.DtmCustomInterface
Imports Draviria.DeviceSchema
Imports Jigfdt.Fdt100
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports System.Xml.Serialization


#Region "UserTemplate class"
<ComVisible(False)> Partial Public Class UserTemplate
  ''' <summary>
  ''' Device settings keyed by device name, taken from SetIniCls each time a template is opened or
  ''' imported.
  ''' </summary>
  Private mAllDevice As IDictionary(Of String, SettingIniClass.SetInvInfoTbl)
  ''' <summary>
  ''' Settings entry of the current device; ExportTemplateFile builds the file's DeviceUid from it,
  ''' so an open or import must have run before an export.
  ''' </summary>
  Private mThisDevice As SettingIniClass.SetInvInfoTbl

  ''' <summary>
  ''' Saved templates keyed by template ID; entries change only through delete, info edits, save,
  ''' load and LoadComplement, separately from the working template.
  ''' </summary>
  Private templates As IDictionary(Of String, UserTemplateData) = _
    New Dictionary(Of String, UserTemplateData)

  ''' <summary>
  ''' The one template open for editing; Nothing means none is open, and OpenTemplate refuses to
  ''' open a second one while it is set.
  ''' </summary>
  Private workingTemplate As UserTemplateData = Nothing
  ''' <summary>
  ''' Set by every value write, item change or import; cleared by open, close, a successful export
  ''' and SaveTemplateToProject.
  ''' </summary>
  Private workingModified As Boolean = False
  ''' <summary>
  ''' While True, AddTemplateItem refuses to add items and IsTemplateDirty reports False; open,
  ''' import and close set it to False.
  ''' </summary>
  Private workingConvertRequired As Boolean = False
  Private workingConvertible As Boolean = False
  ''' <summary>
  ''' Parameter copy that WriteTemplateValue changes; range checks, relation updates and export
  ''' values are read from it rather than from the driver.
  ''' </summary>
  Private workingInvParameter As INVInfoClass
  ''' <summary>
  ''' Parameter data built from the driver when a template is opened or imported; new items and
  ''' upper-tier parameters take their attributes and values from it.
  ''' </summary>
  Private originalInvParameter As INVInfoClass
  ''' <summary>
  ''' Region, power and voltage codes decoded from an imported file; New and CloseTemplate reset all
  ''' three to 0.
  ''' </summary>
  Private fileRegion As Integer
  Private filePower As Byte
  Private fileVoltage As Byte

  Public ReadOnly Property TemplateItemNameList() As String()
    Get
      ' Starts as an empty array so callers get an empty list, not Nothing, when the store holds
      ' no templates.
      Dim res As String() = New String() {}

      If templates.Count > 0 Then
        Array.Resize(res, templates.Count)
        ' Copies the keys in the store's enumeration order; the array is a snapshot and is not
        ' updated by later changes.
        templates.Keys.CopyTo(res, 0)
      End If

      Return res
    End Get
  End Property

  Public Sub New(ByVal parent As FdtInterfaceImpl)
    ' The parent interface is kept for every later driver, container and save-flag access.
    mFdtInterfaceImpl = parent
    fileRegion = 0
    filePower = 0
    fileVoltage = 0
  End Sub

  ''' <summary>Initialize key property of template file</summary>
  ''' <param name="tfile"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function InitFileProperty(ByVal tfile As IUserTemplateFile) As Boolean
    Dim tcode As String = String.Empty
    Dim rd As Boolean

    ' Strips the "<InvClass>-" prefix from the file's model code to get the type code; if the code
    ' lacks that prefix, tcode stays empty and is still passed on for decoding.
    If tfile.ModelCode.StartsWith(originalInvParameter.INVInfo.InvClass & "-") Then
      ' For "X-A-X-B" with class "X", the Substring path keeps "A-X-B", while the Replace path
      ' removes every "X-" and yields "A-B".
      If (Me.mFdtInterfaceImpl.IsSpecifiedType(InvType.SJP1) = True) Then
        Dim lenCode As Int32 = (originalInvParameter.INVInfo.InvClass & "-").Length
        Dim lenCutStr As Int32 = tfile.ModelCode.Length - lenCode
        tcode = tfile.ModelCode.Substring(lenCode, lenCutStr)
      Else
        tcode = tfile.ModelCode.Replace(originalInvParameter.INVInfo.InvClass & "-", "")
      End If
    End If

    ' originalInvParameter must already be set up for the file's region; a False result from the
    ' decode makes the whole check fail.
    rd = originalInvParameter.TypeCodeToPwVlCode(tcode, fileRegion, filePower, fileVoltage)
    If rd = False Then
      Return False
    End If

    Return True
  End Function

  Public Function DeleteTemplate(ByVal templateId As String) As UserTmplResult
    ' Only the stored entry is removed; a working template with the same ID stays open, and the
    ' save flag is raised only when something was removed.
    DeleteTemplate = UserTmplResult.NO_EFFECTIVE_DATA

    If templates.ContainsKey(templateId) = True Then
      templates.Remove(templateId)
      mFdtInterfaceImpl.RequiresSave = True
      DeleteTemplate = UserTmplResult.OK
    End If
  End Function

  Public Function OpenTemplate(ByVal templateId As String) As UserTmplResult
    OpenTemplate = UserTmplResult.OK

    ' Only one template may be open; the caller must close the current one first.
    If IsNothing(workingTemplate) = False Then
      Return UserTmplResult.ALREADY_OPENED
    End If

    mAllDevice = mFdtInterfaceImpl.SetIniCls.InvertersProperty
    mThisDevice = mAllDevice.Item(mFdtInterfaceImpl.DeviceName)

    ' The original is built from the driver's data and the working copy from the original, so
    ' template writes made while opening go to the working copy.
    originalInvParameter = New INVInfoClass(mFdtInterfaceImpl)
    originalInvParameter.DataCopy(mFdtInterfaceImpl.InvInfoCls)
    workingInvParameter = New INVInfoClass(mFdtInterfaceImpl)
    workingInvParameter.DataCopy(originalInvParameter)

    Dim msg As String = String.Empty

    ' An existing template is cloned so edits stay out of the stored entry until
    ' SaveTemplateToProject runs.
    If templates.ContainsKey(templateId) = True Then
      'already exist template xxx.tm2 in template folder
      workingTemplate = templates.Item(templateId).Clone

      ' Maps each parameter ID to its position in Items; a repeated ID would make Dictionary.Add
      ' throw.
      Dim orid As IDictionary(Of String, Integer) = New Dictionary(Of String, Integer)
      For i As Integer = 0 To workingTemplate.Items.Length - 1
        orid.Add(workingTemplate.Items(i).ID, i)
      Next i

      'Search parameter information that are in template file
      Dim p As INVInfoClass.ParamInfoTbl()
      ' Parameters are processed in the order SortOrderByPriority returns, not in the order stored
      ' in the template.
      p = originalInvParameter.SortOrderByPriority(orid.Keys)

      For Each pi As INVInfoClass.ParamInfoTbl In p
        Dim i As Integer = orid.Item(pi.Identifier)
        ' tmpt comes from the stored entry, not the clone, so it still holds the stored value and
        ' unit after the clone is updated below.
        Dim tmpt As TemplateParameter = templates.Item(templateId).Items(i)

        Dim idx As Int32 = originalInvParameter.GetParamInfoIndex(tmpt.ID)
        If 0 <= idx Then
          'Get value from driver and convert for display
          Dim uv As String = originalInvParameter.INVInfo.ParamInfo(idx).GetUserValueStringCulture

          'Set valid value and quality, unit to template data
          Dim pa As New ParameterAttribute
          pa.Name = pi.Identifier
          pa.Unit = pi.Unit
          pa.ByteLength = pi.Size

          Dim ret As Object() = originalInvParameter.ExchangingDataFilter(pa, pi.UserValue, pi.EditValueConvertion)
          ' When the filter returns more than two items and the second is a parameter table, that
          ' table supplies the display string instead.
          If ret.Length > 2 Then
            If TypeOf ret(1) Is INVInfoClass.ParamInfoTbl Then
              pi = ret(1)
              uv = pi.GetUserValueStringCulture
            End If
          End If

          workingTemplate.SetUserSettingValue(tmpt.ID, uv)

          'Compare unit of parameter information in the template and the driver
          If tmpt.Unit <> workingTemplate.Items(i).Unit Then
            OpenTemplate = UserTmplResult.CONVERT_FAILED

            msg = originalInvParameter.ParameterPid(workingInvParameter.INVInfo.ParamInfo(idx).EditValueConvertion)
            If String.IsNullOrEmpty(msg) = False Then
              Dim origidx As Int32 = workingInvParameter.GetParamInfoIndex(msg)
              Dim origValue As Double = workingInvParameter.ParameterPidInverse(msg)
              workingTemplate.ReplaceParameter(tmpt.ID, tmpt)
              ' The stored parameter is put back into the clone and its stored value written
              ' through the normal conversion path.
              Dim uret As UserTmplResult = WriteTemplateValue(tmpt.ID, tmpt.TemplateValue)
            End If
          Else
            ' Units match, so the stored value is written directly; on failure the result is kept,
            ' and a later success does not reset it.
            Dim uret As UserTmplResult = WriteTemplateValue(tmpt.ID, tmpt.TemplateValue)
            If uret <> UserTmplResult.OK Then
              OpenTemplate = uret

              msg = originalInvParameter.ParameterPid(workingInvParameter.INVInfo.ParamInfo(idx).EditValueConvertion)
              If String.IsNullOrEmpty(msg) = False Then
                Dim origidx As Int32 = workingInvParameter.GetParamInfoIndex(msg)
                Dim origValue As Double = workingInvParameter.ParameterPidInverse(msg)
                ' Restores the stored parameter and the driver value, then writes the stored value
                ' again.
                workingTemplate.ReplaceParameter(tmpt.ID, tmpt)
                workingTemplate.SetUserSettingValue(tmpt.ID, uv)
                uret = WriteTemplateValue(tmpt.ID, tmpt.TemplateValue)
              End If
            End If
          End If
        End If
      Next pi

    Else
      'to create template new
      workingTemplate = New UserTemplateData(templateId)
      ' A new template takes its model, region and model code from the current device.
      Dim info As TemplateInfo = workingTemplate.Info
      With info
        .Model = mFdtInterfaceImpl.DeviceName
        .Region = mFdtInterfaceImpl.InvTypeInfoRegionCode
        .ModelCode = mFdtInterfaceImpl.InvType
        .Version = "2.1.10.2"
      End With
      ' Info is changed on a local copy and assigned back; the same pattern is used wherever Info
      ' is edited.
      workingTemplate.Info = info
    End If

    ' Only the ID of the last failing parameter reaches the message.
    If OpenTemplate = UserTmplResult.CONVERT_FAILED Then
      msg = String.Format(My.Resources.Strings.TemplateValPidConvertFailed, msg)
      MessageBox.Show(msg, My.Resources.Strings.TitleUserTemplate, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End If

    ' Writes made while opening do not make the template dirty; only later edits do.
    workingModified = False
    workingConvertRequired = False

    Return OpenTemplate
  End Function

  Public Function ImportTemplate(ByVal templateId As String, _
                                 ByVal filename As String) As UserTmplResult
    ' Unlike OpenTemplate, this replaces any working template without checking whether one is
    ' open.
    ImportTemplate = UserTmplResult.OK

    mAllDevice = mFdtInterfaceImpl.SetIniCls.InvertersProperty
    mThisDevice = mAllDevice.Item(mFdtInterfaceImpl.DeviceName)
    ' The "<deviceTypeID>-<subDeviceType>" form matches what ExportTemplateFile writes as
    ' DeviceUid, so exported files import back on the same device type.
    Dim sInvType As String = mThisDevice.deviceTypeID & "-" & mThisDevice.subDeviceType
    originalInvParameter = Nothing
    workingInvParameter = Nothing
    workingTemplate = New UserTemplateData(templateId)
    Dim tfile As IUserTemplateFile = Nothing
    Dim ext As String = Path.GetExtension(filename)
    ' ".ptm" files are read by UserTemplateFile1.Read and ".pnt" files are deserialized as
    ' UserTemplateFile2 XML; any other extension is rejected.
    If (ext = ".ptm") Then
      tfile = ImportTemplateFileType1(templateId, filename)
    ElseIf (ext = ".pnt") Then
      tfile = ImportTemplateFileType2(templateId, filename)
    Else
      MessageBox.Show(My.Resources.Strings.FileNotSupported, "Template File", MessageBoxButtons.OK, MessageBoxIcon.Information)
      Return UserTmplResult.INVALID_FILE
    End If

    ' Nothing means the read or deserialize failed; for ".pnt" files the error text has already
    ' been shown.
    If (tfile Is Nothing) Then
      Return UserTmplResult.CONVERT_FAILED
    End If
    If tfile.DeviceUid = sInvType Then
      ' A region-specific instance is built only to check the file's model code against the file's
      ' region.
      originalInvParameter = New INVInfoClass(mFdtInterfaceImpl)
      Dim devname As String = mFdtInterfaceImpl.DeviceName
      originalInvParameter.InitBasical(devname, mFdtInterfaceImpl.LanguageCode)
      ' The file region must parse as an integer; otherwise the import ends with INVALID_FILE.
      If Int32.TryParse(tfile.Region, fileRegion) = False Then
        Return UserTmplResult.INVALID_FILE
      End If
      originalInvParameter.InitRegion(devname, fileRegion)
      ' posible change from ='A' to ='B'
      If InitFileProperty(tfile) = False Then
        Return UserTmplResult.INVALID_FILE
      End If

      ' After the check, the original is rebuilt from the driver's current data, so the
      ' region-specific instance is no longer used.
      originalInvParameter = New INVInfoClass(mFdtInterfaceImpl)
      originalInvParameter.DataCopy(mFdtInterfaceImpl.InvInfoCls)
      workingConvertRequired = False
      workingConvertible = False
    Else
      Dim message As String
      message = My.Resources.Strings.FileNotSupported & vbCr & String.Format(My.Resources.Strings.UnmatchedDriveType, tfile.Model)
      MessageBox.Show(message, "Template File", MessageBoxButtons.OK, MessageBoxIcon.Information)
      Return UserTmplResult.INVALID_FILE
    End If

    ' The working copy gets its hierarchy built before old-format values are translated against
    ' it.
    If originalInvParameter Is Nothing = False Then
      workingInvParameter = New INVInfoClass(mFdtInterfaceImpl)
      workingInvParameter.DataCopy(originalInvParameter)
      workingInvParameter.CreateHierarchy()
    End If
    TranslateFileVersion214To219(tfile, workingInvParameter)

    Dim info As TemplateInfo = workingTemplate.Info
    With info
      .Name = tfile.Name
      .Description = tfile.Description
      .Version = tfile.Version
      .Model = tfile.Model
      ' Uses the parsed integer region rather than the file's text.
      .Region = fileRegion
      .ModelCode = tfile.ModelCode
      .FileName = Path.GetFileName(filename)
    End With

    ' Convert AppliedTime
    Dim b_datetime As Boolean = False
    Dim appliedTime1 As String = tfile.AppliedTime1
    Dim listFormat As List(Of String) = New List(Of String)
    ' Format old version
    listFormat.Add("yyyy/M/d HH:mm:ss")
    ' Format USA version 218
    listFormat.Add("HH:mm:ss d/M/yyyy")
    ' Convert to DateTime
    b_datetime = DateTime.TryParseExact(appliedTime1, listFormat.ToArray(), DateTimeFormatInfo.InvariantInfo, DateTimeStyles.None, info.AppliedTime)
    If (Not b_datetime) Then
      info.AppliedTime = DateTime.MinValue
    End If
    workingTemplate.Info = info

    Dim pid As String = String.Empty
    ' Each file entry is added as a numeric item with write disabled and quality NOT_CONFIRMED,
    ' without any driver check.
    If (workingInvParameter Is Nothing) Then
      'Given pure template file and it is not work
      Dim pl As IDictionary(Of String, IUserTemplateFileData) = tfile.Parameters
      For Each key As String In tfile.Parameters.Keys
        Dim tmpt As TemplateParameter = Nothing
        tmpt.ID = pl(key).Identifier
        tmpt.Name = ""
        tmpt.Unit = pl(key).Unit
        tmpt.Range = pl(key).RangeDescription
        tmpt.TemplateValue = pl(key).Value.ToString()
        tmpt.TemplateValueNumber = pl(key).Value
        tmpt.Quality = TemplateParameterValueQuality.NOT_CONFIRMED
        tmpt.DataType = TemplateParameterDataType.NUMERICAL
        tmpt.WriteEnable = False
        workingTemplate.AddParameter(key, tmpt)
      Next key

    Else
      Dim pl As IDictionary(Of String, IUserTemplateFileData) = tfile.Parameters
      ' File parameters are handled in driver priority order; file entries the driver does not
      ' know are reported and skipped.
      Dim p() As INVInfoClass.ParamInfoTbl = originalInvParameter.SortOrderByPriority(pl.Keys)

      For Each pi As INVInfoClass.ParamInfoTbl In p
        Dim msgID As String = pi.Identifier
        Dim idx As Int32 = workingInvParameter.GetParamInfoIndex(msgID)
        If idx < 0 Then
          Dim events As IDtmEvents = CType(mFdtInterfaceImpl.FdtContainer, IDtmEvents)
          events.OnErrorMessage(mFdtInterfaceImpl.SystemTag, String.Format(My.Resources.Strings.ParameterNotFound, msgID))
          Continue For
        Else
          Dim tp As INVInfoClass.ParamInfoTbl = workingInvParameter.INVInfo.ParamInfo(idx)
          ' The item is added from the working copy, then its unit is replaced with the file's
          ' unit so WriteTemplateValue converts the file value from that unit.
          workingTemplate.AddVariable(msgID, tp, workingInvParameter, Not workingConvertRequired)
          Dim tmpt As TemplateParameter = workingTemplate(msgID)
          tmpt.Unit = tfile.Parameters(msgID).Unit
          workingTemplate.ReplaceParameter(msgID, tmpt)
          Dim uret As UserTmplResult = WriteTemplateValue(msgID, pl(msgID).Value)
          ' The first failure sets the import result; pid keeps the related parameter ID for the
          ' closing message, and the value is written a second time when a related ID exists.
          If uret <> UserTmplResult.OK Then
            ImportTemplate = uret

            pid = originalInvParameter.ParameterPid(workingInvParameter.INVInfo.ParamInfo(idx).EditValueConvertion)
            If String.IsNullOrEmpty(pid) = False Then
              Dim origidx As Int32 = workingInvParameter.GetParamInfoIndex(pid)
              Dim origValue As Double = workingInvParameter.ParameterPidInverse(pid)
              uret = WriteTemplateValue(msgID, pl(msgID).Value)
            End If
          End If
        End If
      Next pi
      ' Confirm N-Verter tempate
      If ConfirmNES1ParameterForm.IsConfirmAtTemplate(tfile.Version, tfile.Model, pl.Keys) Then
        Dim formConfirm As ConfirmNES1ParameterForm = New ConfirmNES1ParameterForm(Me.workingInvParameter, pl.Keys, False)
        Dim resultDiaLog As DialogResult = formConfirm.ShowDialog()
      End If
      ' WJ200 Confirm
      If ConfirmWJ200ParameterForm.IsConfirmAtTemplate(tfile.Version, tfile.Model, pl.Keys, Me.workingInvParameter) Then
        Dim formConfirm As ConfirmWJ200ParameterForm = New ConfirmWJ200ParameterForm(Me.workingInvParameter, pl.Keys, False)
        Dim resultDiaLog As DialogResult = formConfirm.ShowDialog()
      End If
    End If


    If ImportTemplate = UserTmplResult.CONVERT_FAILED Then
      Dim msg As String = String.Format(My.Resources.Strings.TemplateValPidConvertFailed, pid)
      MessageBox.Show(msg, My.Resources.Strings.TitleUserTemplate, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End If
    ' An imported template exists only in memory, so it is marked dirty even when every value
    ' converted.
    workingModified = True
    Return ImportTemplate
  End Function

  Private Function ImportTemplateFileType1(ByVal templateId As String, _
                                           ByVal filename As String) As IUserTemplateFile
    ' Returns Nothing when Read reports failure, which ImportTemplate turns into CONVERT_FAILED.
    Dim tfile As UserTemplateFile1 = New UserTemplateFile1
    If tfile.Read(filename) = False Then
      tfile = Nothing
    End If
    Return tfile
  End Function

  Private Function ImportTemplateFileType2(ByVal templateId As String, _
                                           ByVal filename As String) As IUserTemplateFile
    Dim tfile As IUserTemplateFile = Nothing
    Try
      ' Any read or XML error is shown to the user and turned into a Nothing result.
      Dim csvser As XmlSerializer = New XmlSerializer(GetType(UserTemplateFile2))
      Using sr As StreamReader = New StreamReader(filename, Encoding.UTF8)
        tfile = CType(csvser.Deserialize(sr), IUserTemplateFile)
      End Using

    Catch ex As Exception
      MessageBox.Show(ex.Message, "Template File", _
                      MessageBoxButtons.OK, MessageBoxIcon.Error)
      tfile = Nothing
    End Try

    Return tfile
  End Function

  Public Function CloseTemplate(ByVal templateId As String) As UserTmplResult
    'not existed close target, do noting
    CloseTemplate = UserTmplResult.NO_EFFECTIVE_DATA

    If IsNothing(workingTemplate) = False Then
      ' Only the template with the matching ID is closed; any other ID leaves all state as it is.
      If workingTemplate.Info.ID = templateId Then
        ' All working state, including both parameter copies and the file codes, is discarded;
        ' unsaved edits are lost unless SaveTemplateToProject ran first.
        originalInvParameter = Nothing
        workingInvParameter = Nothing
        workingTemplate = Nothing
        workingModified = False
        workingConvertRequired = False
        workingConvertible = False
        fileRegion = 0
        filePower = 0
        fileVoltage = 0
        CloseTemplate = UserTmplResult.OK
      End If
    End If
  End Function

  Public Function GetTemplateInfo(ByVal templateId As String) As TemplateInfo
    'not existed target template, return value is 0
    GetTemplateInfo = New TemplateInfo

    ' The working template takes precedence, so callers see unsaved edits; an unknown ID yields a
    ' default TemplateInfo.
    If IsNothing(workingTemplate) = False Then
      If workingTemplate.Info.ID = templateId Then
        Return workingTemplate.Info
      End If
    End If

    If templates.ContainsKey(templateId) = True Then
      Return templates.Item(templateId).Info
    End If
  End Function

  Public Function SetTemplateInfo(ByVal templateId As String, _
                                  ByVal info As TemplateInfo) As Object
    SetTemplateInfo = UserTmplResult.NO_EFFECTIVE_DATA
    ' Changes only the stored entry, not a working template with the same ID.
    If templates.ContainsKey(templateId) = True Then
      Dim tmpi As TemplateInfo = templates.Item(templateId).Info
      ' Only a name or description change marks the template modified; a suffix-number change
      ' alone does not raise the save flag.
      If tmpi.Name <> info.Name OrElse tmpi.Description <> info.Description Then
        workingModified = True
      End If

      tmpi.Name = info.Name
      tmpi.Description = info.Description
      tmpi.SuffixNumber = info.SuffixNumber
      templates.Item(templateId).Info = tmpi
      ' Because workingModified may already be True from earlier edits, the save flag can be
      ' raised here even when nothing changed.
      If workingModified = True Then
        mFdtInterfaceImpl.RequiresSave = True
      End If
      SetTemplateInfo = UserTmplResult.OK
    End If
  End Function

  Public Function GetTemplateItems(ByVal templateId As String) As TemplateParameter()
    'not existed target template, return value is Nothing
    GetTemplateItems = Nothing

    If IsNothing(workingTemplate) = False Then
      If workingTemplate.Info.ID = templateId Then
        ' Before returning, each item's attributes are refreshed from the working copy so ranges
        ' and related values match the latest writes.
        If IsNothing(workingInvParameter) = False Then
          For Each tp As TemplateParameter In workingTemplate.Items
            Dim idx As Int32 = workingInvParameter.GetParamInfoIndex(tp.ID)
            If 0 <= idx Then
              workingTemplate.SetAttribute(tp.ID, workingInvParameter.INVInfo.ParamInfo(idx), workingInvParameter)
            End If
          Next
        End If
        Return workingTemplate.Items
      End If
    End If

    ' For a template that is not open, stored items are returned unchanged; an unknown ID returns
    ' Nothing.
    If templates.ContainsKey(templateId) = True Then
      Return templates.Item(templateId).Items
    End If
  End Function

  Public Function WriteTemplateValue(ByVal parameterId As String, ByVal value As String) As UserTmplResult
    'not existed target template, return value is NO_EFFECTIVE_DATA
    WriteTemplateValue = UserTmplResult.NO_EFFECTIVE_DATA

    ' An empty or Nothing value is rejected before any lookup.
    If String.IsNullOrEmpty(value) = True Then
      WriteTemplateValue = UserTmplResult.INVALID_FILE
      Exit Function
    End If

    'target template is not working, do nothing to result NO_EFFECTIVE_DATA
    If workingTemplate.ContainsParam(parameterId) = True Then
      If workingTemplate(parameterId).WriteEnable = False Then
        Exit Function
      End If

      Dim idx As Int32
      Dim quality As TemplateParameterValueQuality = TemplateParameterValueQuality.OK
      Dim inp As Double, ival As Double

      idx = workingInvParameter.GetParamInfoIndex(parameterId)
      If 0 <= idx Then
        Dim tp As INVInfoClass.ParamInfoTbl
        tp = workingInvParameter.INVInfo.ParamInfo(idx)

        Dim tmpt As TemplateParameter = workingTemplate(parameterId)
        Dim attribute As New ParameterAttribute
        attribute.Name = tp.Identifier
        attribute.Unit = tmpt.Unit
        attribute.ByteLength = tp.Size
        ' Converts the text from the template's unit to driver form; Nothing means it could not be
        ' converted, so the old value is kept and marked INVALID_DATA.
        Dim ret As Object() = workingInvParameter.ReverseExchangingDataFilter(attribute, value, tp.EditValueConvertion)
        If ret Is Nothing Then
          quality = TemplateParameterValueQuality.INVALID_DATA
          workingTemplate.SetValue(parameterId, tmpt.TemplateValue, tmpt.TemplateValueNumber, tmpt.Unit, quality)
          workingModified = True
          WriteTemplateValue = UserTmplResult.CONVERT_FAILED
          Exit Function
        End If

        value = ret(0).ToString()
        ' The converted value is stored in the working copy, which later range checks and exports
        ' read.
        workingInvParameter.INVInfo.ParamInfo(idx).SetUserValueCulture(value, inp)

        ' After the change, related parameters are recalculated in the working copy and their
        ' template entries refreshed from it.
        Dim arrels As String() = tp.RelationID
        If (Not IsNothing(arrels)) Then
          ' Propagate Initial value
          workingInvParameter.ChangeValueRelationID(arrels)
          ' Update initial values for tp user itself
          ' Update relation value in workingTemplate
          For Each s As String In arrels
            Dim index As Int32 = workingInvParameter.GetParamInfoIndex(s)
            If 0 <= index Then
              workingTemplate.SetAttribute(s, workingInvParameter.INVInfo.ParamInfo(index), workingInvParameter)
            End If
          Next
        End If

        ' Re-read after propagation so the range check uses the value now held by the working
        ' copy.
        tp = workingInvParameter.INVInfo.ParamInfo(idx)
        ival = tp.UserValue
        ' An out-of-range value is still stored and the result is still OK; only the quality flag
        ' shows the problem.
        If tp.ValidateValue(ival) = False Then
          quality = TemplateParameterValueQuality.OUT_OF_RANGE
        End If

        Dim tv As String = tp.GetUserValueStringCulture

        attribute.Unit = tp.Unit
        ' Converts the driver value back to the display unit; a replacement table from the filter
        ' supplies the display text and unit.
        ret = workingInvParameter.ExchangingDataFilter(attribute, ival, tp.EditValueConvertion)
        ival = CDbl(ret(0))
        If ret.Length > 2 Then
          If TypeOf ret(1) Is INVInfoClass.ParamInfoTbl Then
            tp = CType(ret(1), INVInfoClass.ParamInfoTbl)
            tv = tp.GetUserValueStringCulture
          End If
        End If

        'Set Template Value to workingTemplate
        workingTemplate.SetValue(parameterId, tv, ival, tp.Unit, quality)
        workingModified = True
        WriteTemplateValue = UserTmplResult.OK

      Else
        'not existed target parameter in driver data, the value is saved without confmation.
        quality = TemplateParameterValueQuality.NO_EFFECTIVE_DATA
        ' Parameters unknown to the driver keep the raw text with number 0 and no unit.
        workingTemplate.SetValue(parameterId, value, 0, "", quality)
        workingModified = True
        WriteTemplateValue = UserTmplResult.NO_EFFECTIVE_DATA
      End If
    End If

  End Function

  Public Function AddTemplateItem(ByVal parameterIds() As String, _
                                  ByVal undo As Boolean) As UserTmplResult
    'not existed target template, return value is NO_EFFECTIVE_DATA
    AddTemplateItem = UserTmplResult.NO_EFFECTIVE_DATA

    ' Items cannot be added while a conversion is required.
    If workingConvertRequired = True Then
      Return UserTmplResult.REQUIRES_CONVERSION
    End If

    ' IDs already in the template are skipped; the result becomes OK only when at least one new ID
    ' is found in the driver data.
    For Each p As String In parameterIds
      If workingTemplate.ContainsParam(p) = False Then
        Dim idx As Int32

        idx = originalInvParameter.GetParamInfoIndex(p)
        If idx < 0 Then
          Dim events As IDtmEvents = CType(mFdtInterfaceImpl.FdtContainer, IDtmEvents)
          events.OnErrorMessage(mFdtInterfaceImpl.SystemTag, _
                                String.Format(My.Resources.Strings.ParameterNotFound, p))
          Continue For
        Else
          ' New items take their attributes and values from the original driver data, not from the
          ' working copy.
          workingTemplate.AddVariable(p, originalInvParameter.INVInfo.ParamInfo(idx), originalInvParameter, True)

          '  if undo = true then previous value of upper tier parameter already write out.
          '  otherwise add/update template data of upper tier parameters in workingTemplate and 
          '  update driver by value of template data
          If undo = False Then
            ' Upper-tier parameters are added as well, except ones that are not writable or not
            ' visible; when the working copy differs from the driver value, the driver value is
            ' written back through WriteTemplateValue.
            Dim ud As String() = originalInvParameter.UpperTier(p)
            For Each sid As String In ud
              If workingTemplate.ContainsParam(sid) = False Then
                Dim jdx As Int32
                jdx = originalInvParameter.GetParamInfoIndex(sid)
                If 0 <= jdx Then
                  Dim pupper As INVInfoClass.ParamInfoTbl
                  pupper = originalInvParameter.INVInfo.ParamInfo(jdx)
                  If pupper.Write = False Or pupper.Visible = False Then
                    Continue For
                  End If

                  workingTemplate.AddVariable(sid, pupper, originalInvParameter, True)
                  If pupper.UserValue <> workingInvParameter.INVInfo.ParamInfo(jdx).UserValue Then
                    WriteTemplateValue(sid, CType(pupper.UserValue, String))
                  End If
                End If
              End If
            Next
          End If
          ' Brings the working copy back to the driver value for the new item so the template
          ' starts from the device's current setting.
          If originalInvParameter.INVInfo.ParamInfo(idx).UserValue <> workingInvParameter.INVInfo.ParamInfo(idx).UserValue Then
            WriteTemplateValue(p, CType(originalInvParameter.INVInfo.ParamInfo(idx).UserValue, String))
          End If

          workingModified = True
        End If

        AddTemplateItem = UserTmplResult.OK

      End If
    Next
  End Function

  Public Function DelTemplateItem(ByVal parameterIds() As String) As UserTmplResult
    'not existed target template, return value is NO_EFFECTIVE_DATA
    DelTemplateItem = UserTmplResult.NO_EFFECTIVE_DATA
    ' The result becomes OK when at least one ID is removed; unknown IDs are reported and skipped.
    For Each p As String In parameterIds
      If workingTemplate.ContainsParam(p) = False Then
        Dim events As IDtmEvents = CType(mFdtInterfaceImpl.FdtContainer, IDtmEvents)
        events.OnErrorMessage(mFdtInterfaceImpl.SystemTag, String.Format(My.Resources.Strings.ParameterNotFound, p))
        Continue For
      Else
        ' Only the item is removed; upper-tier parameters added with it and working-copy values
        ' stay as they are.
        workingTemplate.RemoveParam(p)
        workingModified = True

        DelTemplateItem = UserTmplResult.OK
      End If
    Next
  End Function

  Public Function ExportTemplateFile(ByVal filename As String) As UserTmplResult
    ExportTemplateFile = UserTmplResult.OK

    Dim tfile2 As UserTemplateFile2 = New UserTemplateFile2
    ' Needs mThisDevice and both working objects, so a template must have been opened or imported
    ' first.
    tfile2.DeviceUid = mThisDevice.deviceTypeID & "-" & mThisDevice.subDeviceType
    tfile2.Version = "2.1.10.2"
    ' An unnamed template takes the file name without its extension.
    If String.IsNullOrEmpty(workingTemplate.Info.Name) = True Then
      tfile2.Name = Path.GetFileNameWithoutExtension(filename)
    Else
      tfile2.Name = workingTemplate.Info.Name
    End If

    tfile2.Description = workingTemplate.Info.Description
    tfile2.AppliedTime1 = CType(workingTemplate.Info.AppliedTime, String)
    tfile2.AppliedTime2 = ""
    tfile2.FilePath = filename
    tfile2.Model = workingTemplate.Info.Model
    tfile2.ModelCode = workingTemplate.Info.ModelCode
    tfile2.Region = CType(workingTemplate.Info.Region, String)

    ' Values, ranges and units come from the working copy, not from the template's stored text;
    ' items unknown to the driver are reported and left out of the file.
    For Each tp As TemplateParameter In workingTemplate.Items
      Dim idx As Int32
      idx = workingInvParameter.GetParamInfoIndex(tp.ID)
      If idx < 0 Then
        Dim events As IDtmEvents = CType(mFdtInterfaceImpl.FdtContainer, IDtmEvents)
        events.OnErrorMessage(mFdtInterfaceImpl.SystemTag, String.Format(My.Resources.Strings.ParameterNotFound, tp.ID))
        Continue For
      End If
      Dim ptbl As INVInfoClass.ParamInfoTbl = workingInvParameter.INVInfo.ParamInfo(idx)
      Dim pr As New ParameterAttribute
      pr.Name = ptbl.Identifier
      pr.Unit = ptbl.Unit
      pr.ByteLength = ptbl.Size
      ' When the filter returns a replacement table, its range, unit and value are written instead
      ' of the original table's.
      Dim ret As Object() = workingInvParameter.ExchangingDataFilter(pr, ptbl.UserValue, ptbl.EditValueConvertion)
      Dim val As Double = CDbl(ret(0))
      If ret.Length > 2 Then
        If TypeOf ret(1) Is INVInfoClass.ParamInfoTbl Then
          ptbl = CType(ret(1), INVInfoClass.ParamInfoTbl)
        End If
      End If

      Dim tfiledata As TemplateData2 = New TemplateData2
      tfiledata.Identifier = tp.ID
      tfiledata.RangeMax = ptbl.MaxValue
      tfiledata.RangeMin = ptbl.MinValue
      tfiledata.RangePermission = ptbl.PermissionValue
      tfiledata.Unit = ptbl.Unit
      tfiledata.Value = ptbl.UserValue
      Dim data As IUserTemplateFileData = tfiledata
      tfile2.Parameters.Add(tfiledata.Identifier, data)
    Next

    Try
      Dim csvser As XmlSerializer = New XmlSerializer(GetType(UserTemplateFile2))
      ' Overwrites an existing file, written as UTF-8 XML in the same format
      ' ImportTemplateFileType2 reads.
      Using sw As StreamWriter = New StreamWriter(filename, False, Encoding.UTF8)
        csvser.Serialize(sw, tfile2)
      End Using

      ' Dirty state is cleared only when the file was written.
      workingModified = False

    Catch ex As Exception
      MessageBox.Show(ex.Message, "Template File", _
                      MessageBoxButtons.OK, MessageBoxIcon.Error)
      ExportTemplateFile = UserTmplResult.CONVERT_FAILED
    End Try

    Return ExportTemplateFile
  End Function

  Public Function ConvertTemplate() As UserTmplResult
    'target template is not in READ_ONLY_CONVERTIBLE, return value is NO_EFFECTIVE_DATA
    ConvertTemplate = UserTmplResult.NO_EFFECTIVE_DATA


    Return ConvertTemplate
  End Function

  Public Function ApplyTemplate() As UserTmplResult
    ApplyTemplate = UserTmplResult.OK

    ' Without an open template nothing is applied and INVALID_FILE is returned.
    If IsNothing(workingTemplate) = True Then
      ApplyTemplate = UserTmplResult.INVALID_FILE
      Return ApplyTemplate
    End If

    Dim info As TemplateInfo = workingTemplate.Info
    With info
      ' The applied time is set on the working template only; the stored entry gets it after
      ' SaveTemplateToProject.
      .AppliedTime = Date.Now
    End With
    workingTemplate.Info = info

    Dim tpl As IDictionary(Of String, TemplateParameter) = New Dictionary(Of String, TemplateParameter)
    For i As Integer = 0 To workingTemplate.Items.Length - 1
      tpl.Add(workingTemplate.Items(i).ID, workingTemplate.Items(i))
    Next i

    Dim p() As INVInfoClass.ParamInfoTbl
    ' Applies values in priority order of the working copy, matching each ID against the driver's
    ' own data.
    p = workingInvParameter.SortOrderByPriority(tpl.Keys)

    Dim pid As String = String.Empty
    For Each pi As INVInfoClass.ParamInfoTbl In p
      Dim msgID As String = pi.Identifier
      Dim idx As Int32 = mFdtInterfaceImpl.InvInfoCls.GetParamInfoIndex(msgID)
      If idx < 0 Then
        Dim events As IDtmEvents = CType(mFdtInterfaceImpl.FdtContainer, IDtmEvents)
        events.OnErrorMessage(mFdtInterfaceImpl.SystemTag, _
                              String.Format(My.Resources.Strings.ParameterNotFound, msgID))
        Continue For
      Else
        ' Uses the stored number in the template's unit; when conversion fails, that driver value
        ' is left unchanged and the parameter's related ID is recorded for the message.
        Dim pval As Double = tpl(msgID).TemplateValueNumber
        Dim attribute As New ParameterAttribute
        attribute.Name = pi.Identifier
        attribute.Unit = tpl(msgID).Unit
        attribute.ByteLength = pi.Size
        Dim ret As Object() = mFdtInterfaceImpl.InvInfoCls.ReverseExchangingDataFilter(attribute, pval, pi.EditValueConvertion)
        If ret Is Nothing Then
          ApplyTemplate = UserTmplResult.CONVERT_FAILED
          pid = originalInvParameter.ParameterPid(pi.EditValueConvertion)
        Else
          mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(idx).UserValue = CDbl(ret(0))
        End If
      End If
    Next pi

    If ApplyTemplate = UserTmplResult.CONVERT_FAILED Then
      Dim msg As String = String.Format(My.Resources.Strings.TemplateValPidConvertFailed, pid)
      MessageBox.Show(msg, My.Resources.Strings.TitleUserTemplate, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End If

    ' Runs after all values are written, even when some conversions failed.
    mFdtInterfaceImpl.InvInfoCls.ChangeValueAllParameter(False, False, False)

    Try
      ' A MissingMethodException is reported as a version mismatch and rethrown, so the driver XML
      ' is not rebuilt and the save flag stays as it was.
      mFdtInterfaceImpl.Parameter.VariableReNew()
    Catch ex As MissingMethodException
      MessageBox.Show(My.Resources.Strings.ProDriveNextVerMismatch, My.Resources.Strings.WindowTitleNotification, MessageBoxButtons.OK, MessageBoxIcon.Information)
      Throw
    End Try
    ' The driver's XML document is pushed back to the FDT parameter store before listeners are
    ' notified.
    mFdtInterfaceImpl.Parameter.SetParameter("FDT", mFdtInterfaceImpl.Parameter.GetXmlDocument())
    mFdtInterfaceImpl.Parameter.NotifyChanged()
    mFdtInterfaceImpl.RequiresSave = True

    Return ApplyTemplate
  End Function

  Public Function SaveTemplateToProject() As UserTmplResult
    'target template is not working, do nothing to result INVALID_FILE
    SaveTemplateToProject = UserTmplResult.INVALID_FILE

    If IsNothing(workingTemplate) = True Then
      Return SaveTemplateToProject
    End If

    ' The store is keyed by the template's own ID, so saving replaces an entry with the same ID or
    ' adds a new one.
    If templates.ContainsKey(workingTemplate.Info.ID) = True Then
      ' The stored entry is a copy of the open template, so later edits to the open template do
      ' not change the project entry until it is saved again.
      templates.Item(workingTemplate.Info.ID) = workingTemplate.Clone
    Else
      templates.Add(workingTemplate.Info.ID, workingTemplate.Clone)
    End If

    ' Saving clears the template's dirty state and marks the project as needing a save.
    workingModified = False
    mFdtInterfaceImpl.RequiresSave = True

    SaveTemplateToProject = UserTmplResult.OK
  End Function

#Region "Interface of UserTemplate(not IUserTemplate)"

  Public ReadOnly Property IsTemplateWorking() As Boolean
    Get
      Return IsNothing(workingTemplate) = False
    End Get
  End Property

  Public ReadOnly Property IsTemplateDirty() As Boolean
    Get
      ' A template that needs conversion never reports itself as dirty.
      Return workingModified = True And workingConvertRequired = False
    End Get
  End Property

  Public ReadOnly Property IsTemplateConvertible() As Boolean
    Get
      Return workingConvertible
    End Get
  End Property

  Public ReadOnly Property IsTemplateConvertRequired() As Boolean
    Get
      Return workingConvertRequired
    End Get
  End Property

  Public Function Load(ByVal data As Object) As Boolean
    Dim tmpd As UserTemplateData()

    ' Nothing or an empty string leaves the store unchanged.
    If String.IsNullOrEmpty(CType(data, String)) = True Then
      Exit Function
    End If

    Try
      Dim myxser As XmlSerializer = New XmlSerializer(GetType(UserTemplateData()))
      Dim sb As StringBuilder = New StringBuilder()
      Using sr As StringReader = New StringReader(CType(data, String))
        tmpd = CType(myxser.Deserialize(sr), UserTemplateData())
      End Using

      ' Dictionary.Add throws on an ID already in the store; the error is shown and templates
      ' added before it stay loaded.
      For i As Integer = 0 To tmpd.Length - 1
        templates.Add(tmpd(i).Info.ID, tmpd(i))
      Next i

    Catch ex As Exception
      MessageBox.Show(ex.Message, "Template Saved Data", _
                      MessageBoxButtons.OK, MessageBoxIcon.Error)

    End Try
  End Function

  ''' <summary>Add other information of userTemplateData to include INVINfoClass for 2.1.9Ioq 
  ''' or add some information of user modifing from 2.1.4</summary>
  ''' <param name="parent"></param>
  ''' <remarks></remarks>
  Public Sub LoadComplement(ByVal parent As FdtInterfaceImpl)
    ' Rebuilds every stored template against the current driver data, keeping stored numbers,
    ' units and qualities; items the driver does not know are dropped.
    Dim deviceParamInfo As INVInfoClass
    Dim processingTemplate As UserTemplateData
    Dim templateName As String
    Dim templateTarget As UserTemplateData
    Dim devIdx As Int32
    Dim valueUser As String
    Dim indexEnum As Int32
    Dim templateTargetData As TemplateParameter

    mFdtInterfaceImpl = parent

    Dim templateList As String() = New String() {}
    ' Keys are copied first because the loop replaces entries in the store, and changing a
    ' dictionary while enumerating its keys would throw.
    If templates.Keys.Count > 0 Then
      ReDim templateList(templates.Keys.Count - 1)
      templates.Keys.CopyTo(templateList, 0)
    End If

    For Each templateName In templateList
      templateTarget = templates.Item(templateName)

      processingTemplate = New UserTemplateData(templateName)
      processingTemplate.Info = templateTarget.Info
      deviceParamInfo = New INVInfoClass(Me.mFdtInterfaceImpl)
      ' Each template gets its own fresh driver copy so translating one template does not affect
      ' the next.
      deviceParamInfo.DataCopy(Me.mFdtInterfaceImpl.InvInfoCls)
      ' Translate for data type from 2.1.4 to 2.1.9Ioq
      TranslateProjectVersion214To219(templateTarget, deviceParamInfo)

      For Each templateTargetData In templateTarget.Items
        devIdx = deviceParamInfo.GetParamInfoIndex(templateTargetData.ID)
        If 0 <= devIdx Then
          ' Add variables to add information
          ' System will add valid value by changevalue function
          ' Pay attention of worktemplate contains current data of templateTarget.
          processingTemplate.AddVariable(templateTargetData.ID, deviceParamInfo.INVInfo.ParamInfo(devIdx), deviceParamInfo, True)
          ' CInt rounds to the nearest integer with ties to even, so 2.5 is looked up as 2 and 3.5
          ' as 4.
          indexEnum = deviceParamInfo.INVInfo.ParamInfo(devIdx).GetValueIndex(CInt(templateTargetData.TemplateValueNumber))
          ' The number is shown as text unless it matches a menu index and passes ValidateValue, in
          ' which case the menu label is used.
          If indexEnum < 0 OrElse Not deviceParamInfo.INVInfo.ParamInfo(devIdx).ValidateValue(templateTargetData.TemplateValueNumber) Then
            valueUser = templateTargetData.TemplateValueNumber.ToString()
          Else
            valueUser = deviceParamInfo.INVInfo.ParamInfo(devIdx).MenuLabel(indexEnum)
          End If
          processingTemplate.SetValue(templateTargetData.ID, valueUser, templateTargetData.TemplateValueNumber, templateTargetData.Unit, templateTargetData.Quality)
        End If
      Next

      ' The rebuilt template replaces the stored one under the same key.
      templates.Item(templateName) = processingTemplate
    Next templateName
  End Sub

  Public Function Save() As Object
    Dim data As String = String.Empty
    Dim tmpd As UserTemplateData() = Nothing

    ' An empty store gives an empty string; the working template is included only if it was saved
    ' to the store.
    If (Not IsNothing(templates)) AndAlso templates.Count > 0 Then
      ReDim tmpd(templates.Count - 1)
      templates.Values.CopyTo(tmpd, 0)

      Try
        Dim myxser As XmlSerializer = New XmlSerializer(GetType(UserTemplateData()))
        Dim sb As StringBuilder = New StringBuilder()
        Using sw As StringWriter = New StringWriter(sb)
          myxser.Serialize(sw, tmpd)
        End Using
        data = sb.ToString()

      Catch ex As Exception
        ' On a serialization error the message is shown and an empty string is returned.
        MessageBox.Show(ex.Message, "Template Saved Data", _
                        MessageBoxButtons.OK, MessageBoxIcon.Error)

      End Try
    End If

    Return data
  End Function

  ''' <summary>Help to translate file version from<=2.1.4.x to >=2.1.9Ioq.</summary>
  ''' <param name="tfile"></param>
  ''' <param name="invinfo"></param>
  ''' <remarks></remarks>
  Public Sub TranslateFileVersion214To219(ByVal tfile As IUserTemplateFile, _
                                          ByVal invinfo As INVInfoClass)
    Dim p As INVInfoClass.ParamInfoTbl()
    Dim labelID As String
    Dim obj As INVInfoClass
    Dim msgID As String
    Dim idx As Int32
    Dim pi As INVInfoClass.ParamInfoTbl
    Dim pr As ParameterAttribute
    Dim ret As Object()
    Dim fval As Double

    If tfile Is Nothing Then
      Exit Sub
    End If

    If invinfo Is Nothing Then
      Exit Sub
    End If

    If tfile.Version = "2.1.4.0" Then
      labelID = "A071"
      If tfile.Parameters.ContainsKey(labelID) = True Then
        If tfile.Parameters(labelID).Value = 0 Then
          Exit Sub
        End If

        ' A separate copy with its hierarchy is used so the file's values can be loaded into it
        ' without changing the caller's parameter data.
        obj = New INVInfoClass(Me.mFdtInterfaceImpl)
        obj.DataCopy(invinfo)
        obj.CreateHierarchy()
        Dim pl As IDictionary(Of String, IUserTemplateFileData) = tfile.Parameters

        p = obj.SortOrderByPriority(pl.Keys)
        For Each pi In p
          msgID = pi.Identifier
          idx = obj.GetParamInfoIndex(msgID)
          ' Every file value is loaded into the copy in priority order so later filter calls see
          ' the file's settings.
          obj.INVInfo.ParamInfo(idx).UserValue = tfile.Parameters(msgID).Value

          ' Only parameters whose unit text is exactly "Hz" are converted; their file value and
          ' unit are overwritten in place, which ImportTemplate then reads.
          If tfile.Parameters(msgID).Unit = "Hz" Then
            fval = tfile.Parameters(msgID).Value
            pr = New ParameterAttribute
            pr.Name = pi.Identifier
            pr.Unit = tfile.Parameters(msgID).Unit
            pr.ByteLength = pi.Size
            ret = obj.ExchangingDataFilter(pr, fval, pi.EditValueConvertion)
            fval = CDbl(ret(0))
            If ret.Length > 2 Then
              If TypeOf ret(1) Is INVInfoClass.ParamInfoTbl Then
                pi = CType(ret(1), INVInfoClass.ParamInfoTbl)
              End If
            End If

            tfile.Parameters(msgID).Value = fval
            tfile.Parameters(msgID).Unit = pi.Unit
          End If
        Next

        obj = Nothing
      End If
    End If
  End Sub

  ''' <summary>Translate project data version below 2.1.4.0 to 2.1.9Ioq </summary>
  ''' <param name="tmpl"></param>
  ''' <param name="invinfoobj"></param>
  ''' <remarks></remarks>
  Public Sub TranslateProjectVersion214To219(ByVal tmpl As UserTemplateData, _
                                             ByVal invinfoobj As INVInfoClass)
    Dim tmplIndex As IDictionary(Of String, Integer) _
    = New Dictionary(Of String, Integer)

    Dim p() As INVInfoClass.ParamInfoTbl
    Dim labelID As String

    If tmpl Is Nothing OrElse invinfoobj Is Nothing Then
      Exit Sub
    End If

    If tmpl.Info.Version = "2.1.4.0" Then
      Dim idx As Int32
      Dim tempPara As TemplateParameter
      Dim fval As Double
      Dim pr As ParameterAttribute
      Dim ret As Object()
      For i As Integer = 0 To tmpl.Items.Length - 1
        tempPara = tmpl.Items(i)
        labelID = tempPara.ID
        idx = invinfoobj.GetParamInfoIndex(labelID)
        ' Fills in a missing unit from the driver; every item is written back, whether or not its
        ' unit changed.
        If 0 <= idx AndAlso String.IsNullOrEmpty(tempPara.Unit) = True Then
          tempPara.Unit = invinfoobj.INVInfo.ParamInfo(idx).Unit
        End If

        tmpl.ReplaceParameter(labelID, tempPara)
      Next i

      ' index template data by parameter ID
      For i As Integer = 0 To tmpl.Items.Length - 1
        ' Indexes items after the unit fill so later lookups by ID find the updated entries.
        tmplIndex.Add(tmpl.Items(i).ID, i)
      Next i

      labelID = "A071"
      If tmplIndex.ContainsKey(labelID) = True Then
        ' A zero or missing "A071" entry means no value conversion is done.
        If tmpl.Items(tmplIndex.Item(labelID)).TemplateValueNumber = 0 Then
          Exit Sub
        End If

        Dim obj As INVInfoClass = New INVInfoClass(Me.mFdtInterfaceImpl)
        obj.DataCopy(invinfoobj)
        obj.CreateHierarchy()
        p = obj.SortOrderByPriority(tmplIndex.Keys)
        Dim msgID As String
        Dim devIdx As Int32
        Dim tempData As TemplateParameter
        For Each pi As INVInfoClass.ParamInfoTbl In p
          msgID = pi.Identifier
          devIdx = obj.GetParamInfoIndex(msgID)
          tempData = tmpl.Items(tmplIndex.Item(msgID))
          ' Every template number is loaded into the copy in priority order before any filter
          ' call, so conversions see the template's own settings.
          obj.INVInfo.ParamInfo(devIdx).UserValue = tempData.TemplateValueNumber

          ' Only parameters with unit "Hz" are converted; the converted number and resulting unit
          ' replace the stored entry.
          If tempData.Unit = "Hz" Then
            fval = tempData.TemplateValueNumber
            pr = New ParameterAttribute
            pr.Name = pi.Identifier
            pr.Unit = tempData.Unit
            pr.ByteLength = pi.Size
            ret = obj.ExchangingDataFilter(pr, fval, pi.EditValueConvertion)
            fval = CDbl(ret(0))
            If ret.Length > 2 Then
              If TypeOf ret(1) Is INVInfoClass.ParamInfoTbl Then
                pi = CType(ret(1), INVInfoClass.ParamInfoTbl)
              End If
            End If

            tempData.TemplateValueNumber = fval
            tempData.Unit = pi.Unit

            ' Replace templata value after exchange value
            tmpl.ReplaceParameter(msgID, tempData)
          End If
        Next
        obj = Nothing
      End If
    End If

  End Sub


#End Region
End Class
#End Region
