' Holds the identifying settings (region, capacity and supply voltage) of an inverter, along with
' a second "translated" set that the constructor reads from the connected device's parameter
' table. The constructor looks up the device's settings entry by DeviceName to get three parameter
' IDs. It resolves each ID to an index with GetParamInfoIndex and reads that entry's UserValue.
' The protected mInv* value and ID fields and mInvProperty are not assigned here, and the
' constructor is Protected, so a derived class must set them before the Help properties are read.
' mThisState and mCancelRequest carry read progress for that derived class.
Namespace Trans
<System.Runtime.InteropServices.ComVisible(False)> _
Friend Class BaseAnotherDevice
    Protected mDtmEvents As Jigfdt.Fdt100.IDtmEvents
    Protected mFdtInterfaceImpl As FdtInterfaceImpl

    Protected mChannelProtocol As String

    ''' <summary>
    ''' Stages of a read. mThisState is declared as Integer rather than ThisState, so it accepts any
    ''' integer, not only these three values.
    ''' </summary>
    Public Enum ThisState As Integer
        Standby = 0
        Reading = 1          'Read
        ReadCompleted = 2    'read complete
    End Enum
    Protected mThisState As Integer = ThisState.Standby
    Protected mCancelRequest As Boolean = False
    Protected mInvTypeName As String

    ''' <summary>
    ''' Used only by the Help properties, which look up the description of a current value through
    ''' this object.
    ''' </summary>
    Protected mInvProperty As INVInfoClass   '本体機種プロパティ

    'inverter names
    Protected mInvMode As Double                'mode
    Protected mInvRegion As Double              'region
    Protected mInvCapacity As Double            '容量
    Protected mInvVoltage As Double             '電源電圧

    'inverter ParameterID
    Protected mInvRegionID As String
    Protected mInvCapacityID As String
    Protected mInvVoltageID As String

    'Readonly Settings
    Public ReadOnly Property InvMode() As Double
        Get
            Return mInvMode
        End Get
    End Property
    Public ReadOnly Property InvRegion() As Double
        Get
            Return mInvRegion
        End Get
    End Property
    Public ReadOnly Property InvCapacity() As Double
        Get
            Return mInvCapacity
        End Get
    End Property
    Public ReadOnly Property InvVoltage() As Double
        Get
            Return mInvVoltage
        End Get
    End Property
    Public ReadOnly Property InvRegionID() As String
        Get
            Return mInvRegionID
        End Get
    End Property
    Public ReadOnly Property InvCapacityID() As String
        Get
            Return mInvCapacityID
        End Get
    End Property
    Public ReadOnly Property InvVoltageID() As String
        Get
            Return mInvVoltageID
        End Get
    End Property

    Public ReadOnly Property InvRegionHelp() As String
        Get
            ' The index from GetParamInfoIndex goes straight into ParamInfo. CInt rounds the
            ' Double to the nearest integer, with halves going to the even one, so a region of 2.5
            ' looks up the help for 2.
            Dim iPi As Integer = mInvProperty.GetParamInfoIndex(mInvRegionID)
            Return mInvProperty.INVInfo.ParamInfo(iPi).GetValuesHelp(CInt(mInvRegion))
        End Get
    End Property
    Public ReadOnly Property InvCapacityHelp() As String
        Get
            Dim iPi As Integer = mInvProperty.GetParamInfoIndex(mInvCapacityID)
            Return mInvProperty.INVInfo.ParamInfo(iPi).GetValuesHelp(CInt(mInvCapacity))
        End Get
    End Property
    Public ReadOnly Property InvVoltageHelp() As String
        Get
            Dim iPi As Integer = mInvProperty.GetParamInfoIndex(mInvVoltageID)
            Return mInvProperty.INVInfo.ParamInfo(iPi).GetValuesHelp(CInt(mInvVoltage))
        End Get
    End Property

    ''' <summary>
    ''' These are Private and set only in the constructor, so they keep the values read at
    ''' construction for the object's lifetime.
    ''' </summary>
    Private mTranslatedInvRegion As Double      'region
    Private mTranslatedInvCapacity As Double    '容量
    Private mTranslatedInvVoltage As Double     '電源電圧
    Private mTranslatedInvRegionID As String
    Private mTranslatedInvCapacityID As String
    Private mTranslatedInvVoltageID As String
    Public ReadOnly Property TranslatedInvRegion() As Double
        Get
            Return mTranslatedInvRegion
        End Get
    End Property
    Public ReadOnly Property TranslatedInvCapacity() As Double
        Get
            Return mTranslatedInvCapacity
        End Get
    End Property
    Public ReadOnly Property TranslatedInvVoltage() As Double
        Get
            Return mTranslatedInvVoltage
        End Get
    End Property
    Public ReadOnly Property TranslatedInvRegionID() As String
        Get
            Return mTranslatedInvRegionID
        End Get
    End Property
    Public ReadOnly Property TranslatedInvCapacityID() As String
        Get
            Return mTranslatedInvCapacityID
        End Get
    End Property
    Public ReadOnly Property TranslatedInvVoltageID() As String
        Get
            Return mTranslatedInvVoltageID
        End Get
    End Property

    '~~~~~ コンストラクター
    Protected Sub New(ByVal main As FdtInterfaceImpl)
        mFdtInterfaceImpl = main
        ' The container doubles as the DTM event sink, and the protocol ID is cached here for
        ' derived classes.
        mDtmEvents = mFdtInterfaceImpl.FdtContainer
        mChannelProtocol = mFdtInterfaceImpl.ProtocolId
        Dim lPIdx As Integer = 0
        ' The settings entry for the current device name supplies the parameter IDs: CdIDRegion
        ' for region, CdIDPower for capacity and CdIDVolt for voltage.
        Dim sInverter As SettingIniClass.SetInvInfoTbl = mFdtInterfaceImpl.SetIniCls.InvertersProperty.Item(mFdtInterfaceImpl.DeviceName)
        mTranslatedInvRegionID = sInverter.CdIDRegion
        mTranslatedInvCapacityID = sInverter.CdIDPower
        mTranslatedInvVoltageID = sInverter.CdIDVolt
        ' Each ID is turned into an index into ParamInfo and that entry's UserValue is copied.
        ' lPIdx is reused for all three lookups.
        lPIdx = mFdtInterfaceImpl.InvInfoCls.GetParamInfoIndex(mTranslatedInvRegionID)
        mTranslatedInvRegion = mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(lPIdx).UserValue
        lPIdx = mFdtInterfaceImpl.InvInfoCls.GetParamInfoIndex(mTranslatedInvCapacityID)
        mTranslatedInvCapacity = mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(lPIdx).UserValue
        lPIdx = mFdtInterfaceImpl.InvInfoCls.GetParamInfoIndex(mTranslatedInvVoltageID)
        mTranslatedInvVoltage = mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(lPIdx).UserValue
    End Sub

End Class
End Namespace
