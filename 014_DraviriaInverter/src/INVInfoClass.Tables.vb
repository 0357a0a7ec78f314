''' <summary>
''' The device-definition tables that the INVInfoClass pieces fill and read: the drive's header
''' (INVInfoTbl, from the [Inverter] section of an .isf file) and its helper structures. Written
''' from the readers in the INVInfoClass pieces (Read, UpRead, DataCopy, DataClear).
''' </summary>
Partial Public Class INVInfoClass

    ''' <summary>The DTM this table belongs to (set by New and FdtInterface).</summary>
    <NonSerialized()> Private mFdtInterfaceImpl As FdtInterfaceImpl

    ''' <summary>Header of a drive model: class, lists of types, capacities and voltages, status registers.</summary>
    <Serializable()> _
    Public Structure INVInfoTbl
        Public InvClass As String
        Public InvClassSub As String
        Public InvClassCode As UInt16
        Public InvClassID As String
        Public RegionID As String
        Public ModeSelect() As String
        Public SpecialFlag As Boolean
        Public InvTypeList() As String
        Public InvTypeListName As Dictionary(Of String, String)
        Public PowerList() As String
        Public PowerListCmb() As ListCombinationTbl
        Public VoltageList() As String
        Public VoltageListCmb() As ListCombinationTbl2
        Public TraceCycle As Integer
        Public DisplayArea As Integer
        Public TraceMax As Double
        Public TraceMin As Double
        Public SortCodeList() As String
        Public InputCount As Integer
        Public OutputCount As Integer
        Public ParamInfo() As ParamInfoTbl
        Public ParamAddrMin1 As Integer
        Public ParamAddrMax1 As Integer
        Public ParamAddrMin2 As Integer
        Public ParamAddrMax2 As Integer
        Public ResetAddress As Integer
        Public ResetSize As Integer
        Public ResetData As Long
        Public ResetRegisterNo As Integer
        Public ResetCoilNo As UInt32
        Public AddressPartition As Integer
        Public EndianFlag As Boolean
        Public InputAddress As Integer
        Public InputDataSize As Byte
        Public InputRegisterNo As Integer
        Public InputCoilNo As UInt32
        Public OutputAddress As Integer
        Public OutputDataSize As Byte
        Public OutputRegisterNo As Integer
        Public OutputCoilNo As UInt32
        Public InputTerminalItems() As String
        Public InputTerminals() As String
        Public InputStrings() As String
        Public IValues() As Integer
        Public IStrings() As String
        Public OutputTerminalItems() As String
        Public OutputTerminals() As String
        Public OutputStrings() As String
        Public OValues() As Integer
        Public OStrings() As String
        Public RunAddress As Integer
        Public RunDataSize As Byte
        Public RunFWCode As Byte
        Public RunRVCode As Byte
        Public StopCode As Byte
        Public RunRegisterNo As Integer
        Public RunCoilNo As UInt32
        Public RunZeroSpeed As Byte
        Public AlarmAddress As Integer
        Public AlarmDataSize As Byte
        Public AlarmCode As Byte
        Public AlarmRegisterNo As Integer
        Public AlarmCoilNo As UInt32
        Public SFTAddress As Integer
        Public SFTSize As Byte
        Public SFTTargetID() As String
        Public SFTTargetCode As Double
        Public SoftLockParams() As String
        Public SoftNoCheckFlag As Boolean
        Public TripPointAddress As Integer
        Public TripPointSize As Byte
        Public TripPointID As String
        Public TripID() As String
        Public SetFrequencyName As String
        Public SetFrequencyAddress As Integer
        Public SetFrequencyRegisterNo As Integer
        Public SetFrequencySize As Integer
        Public SetFrequencyDecimalPlaces As Integer
        Public SetFrequencyMinValue As Double
        Public SetFrequencyMaxValue As Double
        Public AdditionalConnectingCondition() As String
        Public ConnectingInhibitMessage() As String
        Public HelpForUse As String
    End Structure

    ''' <summary>The comma-separated terms of one condition line (DefCondition, MinCondition ...).</summary>
    <Serializable()> _
    Public Structure ConditionPartsTbl
        Public parts() As String
    End Structure

    ''' <summary>"id:name" entry of a list (PowerList).</summary>
    <Serializable()> _
    Public Structure ListCombinationTbl
        Public ID As Integer
        Public Name As String
    End Structure

    ''' <summary>"id:name:offset" entry of a list (VoltageList).</summary>
    <Serializable()> _
    Public Structure ListCombinationTbl2
        Public ID As Integer
        Public Name As String
        Public Offset As Integer
    End Structure

    ''' <summary>One "address:value" term of the AdditionalConnectingCondition, as read from the drive.</summary>
    <Serializable()> _
    Public Class AdditionalConditionItem
        Public Address As String
        Public Name As String
        Public Value As String
        Public Sub New(ByVal address As String, ByVal name As String, ByVal value As String)
            Me.Address = address
            Me.Name = name
            Me.Value = value
        End Sub
    End Class

    ''' <summary>
    ''' A parameter's place in the graph of parameters whose range, default, unit or value depend
    ''' on each other (built by CreateHierarchy, written by DebugOutput).
    ''' </summary>
    <Serializable()> _
    Public Class RelationalProperty
        Public MyName As String
        Public MyIndex As Integer
        Public MyLevel As Integer
        Public MyLoopId As Integer
        Public IsLoop As Boolean
        Public UpChecked As Boolean
        Public DownChecked As Boolean
        Public DefRefTo As New List(Of String)
        Public DefRefedFrom As New List(Of String)
        Public LoopMembers As New List(Of String)
        Public UpperMembers As New List(Of String)
        Public LowerMembers As New List(Of String)

        Public Sub New()
        End Sub

        Public Sub New(ByVal param As ParamInfoTbl, ByVal index As Integer)
            MyName = param.Identifier
            MyIndex = index
        End Sub
    End Class

End Class
