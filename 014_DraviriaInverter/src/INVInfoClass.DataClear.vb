' Resets the inverter information in INVInfo, the DeviceName member, four lookup collections and
' topPriorityLevel to Nothing, zero or False, so that nothing from an earlier load remains.
Option Strict Off
Option Explicit On


Imports System.Collections.Generic

Partial Public Class INVInfoClass
#Region "変数定義"

#End Region
    ''' <summary>
    ''' List and string members are set to Nothing rather than to empty instances, so any code that
    ''' reads INVInfo after this call must check for Nothing before it enumerates or indexes them.
    ''' </summary>
    Public Sub DataClear()
        With INVInfo
            .InvClass = Nothing
            .InvClassSub = Nothing
            .InvClassCode = 0
            .RegionID = Nothing
            .ModeSelect = Nothing
            .SpecialFlag = False
            .InvTypeList = Nothing
            .PowerList = Nothing
            .PowerListCmb = Nothing
            .VoltageList = Nothing
            .VoltageListCmb = Nothing

            .TraceCycle = 0
            .DisplayArea = 0
            .TraceMax = 0
            .TraceMin = 0

            .SortCodeList = Nothing
            .InputCount = 0
            .OutputCount = 0
            .ParamInfo = Nothing
            ' The reset, input, output, run, alarm and trip address groups become 0 instead of
            ' Nothing, so after clearing, a zero address or size cannot be told apart from a real
            ' value of 0.
            .ResetAddress = 0
            .ResetSize = 0
            .ResetData = 0
            .ResetRegisterNo = 0
            .ResetCoilNo = 0
            .AddressPartition = 0
            .EndianFlag = False
            .ParamAddrMin1 = 0
            .ParamAddrMax1 = 0
            .ParamAddrMin2 = 0
            .ParamAddrMax2 = 0
            .InputAddress = 0
            .InputDataSize = 0
            .InputRegisterNo = 0
            .InputCoilNo = 0
            .OutputAddress = 0
            .OutputDataSize = 0
            .OutputRegisterNo = 0
            .OutputCoilNo = 0
            .InputTerminalItems = Nothing
            .InputTerminals = Nothing
            .InputStrings = Nothing
            .IValues = Nothing
            .IStrings = Nothing
            .OutputTerminalItems = Nothing
            .OutputTerminals = Nothing
            .OutputStrings = Nothing
            .OValues = Nothing
            .OStrings = Nothing
            .RunAddress = 0
            .RunDataSize = 0
            .RunFWCode = 0
            .RunRVCode = 0
            .StopCode = 0
            .RunRegisterNo = 0
            .RunCoilNo = 0
            .AlarmAddress = 0
            .AlarmDataSize = 0
            .AlarmCode = 0
            .AlarmRegisterNo = 0
            .AlarmCoilNo = 0
            .SFTAddress = 0
            .SFTSize = 0
            .SFTTargetID = Nothing
            .SFTTargetCode = 0
            .SoftLockParams = Nothing
            .TripPointAddress = 0
            .TripPointSize = 0
            .TripPointID = Nothing
            .TripID = Nothing
            .SetFrequencyName = Nothing
            .SetFrequencyAddress = 0
            .SetFrequencyRegisterNo = 0
            .SetFrequencySize = 0
            .SetFrequencyDecimalPlaces = 0
            .SetFrequencyMinValue = 0
            .SetFrequencyMaxValue = 0
            .AdditionalConnectingCondition = Nothing
            .ConnectingInhibitMessage = Nothing

            .HelpForUse = Nothing

            .InvClassID = Nothing
            ' DeviceName has no leading dot, so it is resolved outside the With target and is not
            ' a member of INVInfo.
            DeviceName = Nothing
        End With
        ' These collections are emptied in place instead of being replaced, so other references to
        ' the same instances also see them empty. The IsNothing guard skips any collection that
        ' was never created.
        If Not IsNothing(mInvTypeNameOnPxV) Then
            mInvTypeNameOnPxV.Clear()
        End If
        If Not IsNothing(mPowerNameOnValue) Then
            mPowerNameOnValue.Clear()
        End If
        If Not IsNothing(mInvTypeNameOnConv) Then
            mInvTypeNameOnConv.Clear()
        End If
        If Not IsNothing(relations) Then
            relations.Clear()
        End If
        ' topPriorityLevel is set to 0 after the collections are emptied, leaving the object in
        ' the same state that the field resets above produce.
        topPriorityLevel = 0
    End Sub
End Class
