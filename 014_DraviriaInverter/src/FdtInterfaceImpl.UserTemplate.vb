' Exposes the user-template operations of the IUserTemplate interface on the device object by
' passing each call straight to the mUserTemplate helper and returning its result unchanged. It
' also contains a helper that walks an inverter's list of compatible device codes and returns
' region, capacity and voltage for the first code that matches the registered entries. An
' inverter-type check is delegated to INVInfoClass, and a serializable structure bundles graph
' display settings through a constructor that copies every argument.
Imports Jigfdt.COMInterop
Imports Jigfdt.Fdt100
Imports Draviria.Inverter.Trans
Imports System.Windows.Forms
Imports Draviria.DtmCustomInterface

Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic

Imports Draviria.Inverter.Trans.ParameterFileAccess._360
Imports Draviria.Inverter.Trans.ParameterFileAccess._380
Imports Draviria.Inverter.Trans.ParameterFileAccess.ActiveRecord

Partial Public Class FdtInterfaceImpl
    Implements UCOMIPersistStreamInit
    Implements Jigfdt.Fdt100.IDtm
    Implements Jigfdt.Fdt100.IDtmApplication
    Implements Jigfdt.Fdt100.IDtmActiveXInformation
    Implements Jigfdt.Fdt100.IDtmInformation
    Implements Jigfdt.Fdt100.IDtmOnlineDiagnosis
    Implements Jigfdt.Fdt100.IDtmParameter
    Implements Jigfdt.Fdt100.IFdtCommunicationEvents
    Implements Jigfdt.Fdt100.IDtmSingleDeviceDataAccess
    Implements Jigfdt.Fdt100.IFdtEvents
    Implements Jigfdt.Fdt100.IDtmOnlineParameter
    Implements Jigfdt.Fdt100.IDtmSingleInstanceDataAccess
    Implements Draviria.MotorProgrammingInfo.IMotorProgrammingInfo
    Implements Draviria.DtmCustomInterface.IUserTemplate

    Implements Draviria.InvSafetyTransaction.IInvSafetyTransaction


#Region " IUserTemplate の実装 EX-IN/SJ-HRC 用に SF 対応で暫定追加"

    ''' <summary>
    ''' The template state and result codes are owned by mUserTemplate; this method adds no checks
    ''' and keeps no state, so any change in behaviour belongs in that helper.
    ''' </summary>
    Public Function ImportTemplate(ByVal templateId As String, ByVal filename As String) As Draviria.DtmCustomInterface.UserTmplResult Implements Draviria.DtmCustomInterface.IUserTemplate.ImportTemplate
        Return mUserTemplate.ImportTemplate(templateId, filename)
    End Function

    Public Function CloseTemplate(ByVal templateId As String) As Draviria.DtmCustomInterface.UserTmplResult Implements Draviria.DtmCustomInterface.IUserTemplate.CloseTemplate
        Return mUserTemplate.CloseTemplate(templateId)
    End Function

    Public Function GetTemplateInfo(ByVal templateId As String) As Draviria.DtmCustomInterface.TemplateInfo Implements Draviria.DtmCustomInterface.IUserTemplate.GetTemplateInfo
        Return mUserTemplate.GetTemplateInfo(templateId)
    End Function

    Public Function SetTemplateInfo(ByVal templateId As String, ByVal info As Draviria.DtmCustomInterface.TemplateInfo) As Draviria.DtmCustomInterface.UserTmplResult Implements Draviria.DtmCustomInterface.IUserTemplate.SetTemplateInfo
        Return mUserTemplate.SetTemplateInfo(templateId, info)
    End Function

    Public Function GetTemplateItems(ByVal templateId As String) As Draviria.DtmCustomInterface.TemplateParameter() Implements Draviria.DtmCustomInterface.IUserTemplate.GetTemplateItems
        Return mUserTemplate.GetTemplateItems(templateId)
    End Function

    ''' <summary>
    ''' No template id is passed here, so which template receives the value is decided inside
    ''' mUserTemplate.
    ''' </summary>
    Public Function WriteTemplateValue(ByVal parameterId As String, ByVal value As String) As Draviria.DtmCustomInterface.UserTmplResult Implements Draviria.DtmCustomInterface.IUserTemplate.WriteTemplateValue
        Return mUserTemplate.WriteTemplateValue(parameterId, value)
    End Function

    ''' <summary>
    ''' The id array and the undo flag go through as given; an empty or Nothing array is handled, or
    ''' not, by mUserTemplate.
    ''' </summary>
    Public Function AddTemplateItem(ByVal parameterId() As String, ByVal undo As Boolean) As Draviria.DtmCustomInterface.UserTmplResult Implements Draviria.DtmCustomInterface.IUserTemplate.AddTemplateItem
        Return mUserTemplate.AddTemplateItem(parameterId, undo)
    End Function

    Public Function DelTemplateItem(ByVal parameterId() As String) As Draviria.DtmCustomInterface.UserTmplResult Implements Draviria.DtmCustomInterface.IUserTemplate.DelTemplateItem
        Return mUserTemplate.DelTemplateItem(parameterId)
    End Function

    Public Function ExportTemplateFile(ByVal filename As String) As Draviria.DtmCustomInterface.UserTmplResult Implements Draviria.DtmCustomInterface.IUserTemplate.ExportTemplateFile
        Return mUserTemplate.ExportTemplateFile(filename)
    End Function

    ''' <summary>
    ''' ConvertTemplate and ApplyTemplate take no arguments and act on whatever template state
    ''' mUserTemplate holds.
    ''' </summary>
    Public Function ConvertTemplate() As Draviria.DtmCustomInterface.UserTmplResult Implements Draviria.DtmCustomInterface.IUserTemplate.ConvertTemplate
        Return mUserTemplate.ConvertTemplate()
    End Function

    Public Function ApplyTemplate() As Draviria.DtmCustomInterface.UserTmplResult Implements Draviria.DtmCustomInterface.IUserTemplate.ApplyTemplate
        Return mUserTemplate.ApplyTemplate()
    End Function

    ''' <summary>
    ''' This is the only forwarding member whose target has a different name, SaveTemplateToProject.
    ''' </summary>
    Public Function SaveTemplate() As Draviria.DtmCustomInterface.UserTmplResult Implements Draviria.DtmCustomInterface.IUserTemplate.SaveTemplate
        Return mUserTemplate.SaveTemplateToProject()
    End Function

    ''' <summary>
    ''' These flags are read from mUserTemplate on every access and are not cached, so they always
    ''' reflect its current state.
    ''' </summary>
    Public ReadOnly Property IsTemplateWorking() As Boolean Implements Draviria.DtmCustomInterface.IUserTemplate.IsTemplateWorking
        Get
            Return mUserTemplate.IsTemplateWorking
        End Get
    End Property

    Public ReadOnly Property IsTemplateDirty() As Boolean Implements Draviria.DtmCustomInterface.IUserTemplate.IsTemplateDirty
        Get
            Return mUserTemplate.IsTemplateDirty
        End Get
    End Property

    Public ReadOnly Property IsTemplateConvertible() As Boolean Implements Draviria.DtmCustomInterface.IUserTemplate.IsTemplateConvertible
        Get
            Return mUserTemplate.IsTemplateConvertible
        End Get
    End Property

    Public ReadOnly Property IsTemplateConvertRequired() As Boolean Implements Draviria.DtmCustomInterface.IUserTemplate.IsTemplateConvertRequired
        Get
            Return mUserTemplate.IsTemplateConvertRequired
        End Get
    End Property

#End Region '" IUserTemplate の実装 "

#Region "INVERTER提案 FdtProject.CompatibleDeviceEntry()を呼び出した時の機能を実装"

    ''' <summary>
    ''' 互換機種検索の内部処理
    ''' </summary>
    ''' <param name="invsummary">設定した機種コード群からなるinvsummaryを設定</param>
    ''' <param name="entryVar">登録された機種が持つ機種コードの一覧を指定</param>
    ''' <returns>Double型の配列。[0]にINV連番,[1]にINV容量,[2]にINV電圧クラスが入っている</returns>
    Private Function CompatibleDeviceEntrySupport(ByVal invsummary As SettingIniClass.SetInvInfoTbl, ByVal entryVar As System.Collections.Generic.IDictionary(Of String, String)) As Double()
        ' Stays Nothing when no code matches or when CompatibleDevices is empty, so callers must
        ' check for Nothing before indexing.
        Dim retInvInfo() As Double = Nothing

        For Each devicecode As String In invsummary.CompatibleDevices
            ' A fresh AnotherDevice is built for each code, so a failed match leaves nothing
            ' behind for the next iteration.
            Dim checktargetinvinfo As New AnotherDevice(Me)

            ' The first matching code wins and the loop stops there. If codes A and B both match,
            ' the values come from A, so the order of CompatibleDevices decides the result.
            If checktargetinvinfo.IsMatchDeviceCode(devicecode, entryVar) Then
                ' Double(2) gives three elements. Index 0 holds the region, 1 the capacity and 2
                ' the voltage, matching the summary's layout.
                retInvInfo = New Double(2) {}
                retInvInfo(0) = checktargetinvinfo.TranslatedInvRegion
                retInvInfo(1) = checktargetinvinfo.TranslatedInvCapacity
                retInvInfo(2) = checktargetinvinfo.TranslatedInvVoltage
                Exit For
            End If
        Next

        ' The result is either Nothing or a three-element array; no partly filled array is
        ' returned.
        Return retInvInfo
    End Function


#End Region

#Region "  theRecordList へのアクセス "
    ''' <summary>
    ''' The check compares this device's InvClass with the requested type, and the comparison itself
    ''' is done by INVInfoClass.
    ''' </summary>
    Public Function IsSpecifiedType(ByVal type As InvType) As Boolean Implements Draviria.InvSafetyTransaction.IInvSafetyTransaction.IsSpecifiedType
        Return INVInfoClass.IsSpecifiedType(Me.InvClass, type)
    End Function
#End Region

    <Serializable()> _
    <ComVisible(False)> _
    Partial Public Structure ProjectGraphSettings
        ''' <summary>
        ''' Each parameter has the same name as the field it fills, so the Me. qualifier is what
        ''' targets the field. Without it, every line would assign a parameter to itself and leave
        ''' the structure's fields at their defaults.
        ''' </summary>
        Public Sub New(ByVal GraphTitleVisible As Boolean, ByVal MeasureVisible As Boolean, ByVal GraphBackColor As Integer, ByVal HCur1Color As Integer, ByVal HCur2Color As Integer, ByVal VCur1Color As Integer, ByVal VCur2Color As Integer, ByVal TriggerPointColor As Integer)
            Me.GraphTitleVisible = GraphTitleVisible
            Me.MeasureVisible = MeasureVisible
            Me.GraphBackColor = GraphBackColor
            Me.HCur1Color = HCur1Color
            Me.HCur2Color = HCur2Color
            Me.VCur1Color = VCur1Color
            Me.VCur2Color = VCur2Color
            Me.TriggerPointColor = TriggerPointColor
        End Sub
    End Structure

End Class
