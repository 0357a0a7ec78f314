Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>The texts of My Project/Resources.resx, one property a key.</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Draviria.ModbusComm.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property AddingDtmIsLimitted() As String
            Get
                Return ResourceManager.GetString("AddingDtmIsLimitted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ConflictSlaveAddress() As String
            Get
                Return ResourceManager.GetString("ConflictSlaveAddress", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CommunicationEnvironmentError() As String
            Get
                Return ResourceManager.GetString("CommunicationEnvironmentError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ScanNotAvailable() As String
            Get
                Return ResourceManager.GetString("ScanNotAvailable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UnspecifiedIP() As String
            Get
                Return ResourceManager.GetString("UnspecifiedIP", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MessageBoxTitleScanFormat() As String
            Get
                Return ResourceManager.GetString("MessageBoxTitleScanFormat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MessageBoxIPScanOverRange() As String
            Get
                Return ResourceManager.GetString("MessageBoxIPScanOverRange", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MessageBoxIPScanLongTime() As String
            Get
                Return ResourceManager.GetString("MessageBoxIPScanLongTime", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DisableText() As String
            Get
                Return ResourceManager.GetString("DisableText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EnableText() As String
            Get
                Return ResourceManager.GetString("EnableText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Subnetmask() As String
            Get
                Return ResourceManager.GetString("Subnetmask", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Prefix() As String
            Get
                Return ResourceManager.GetString("Prefix", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property VersionTitle() As String
            Get
                Return ResourceManager.GetString("VersionTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionXmlTemplate() As String
            Get
                Return ResourceManager.GetString("FunctionXmlTemplate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MessageBoxTitleOnlineFormat() As String
            Get
                Return ResourceManager.GetString("MessageBoxTitleOnlineFormat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MessageBoxTitleSlSettings() As String
            Get
                Return ResourceManager.GetString("MessageBoxTitleSlSettings", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ParameterSettingOnlineError() As String
            Get
                Return ResourceManager.GetString("ParameterSettingOnlineError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OnlineErrorListFormat() As String
            Get
                Return ResourceManager.GetString("OnlineErrorListFormat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SLParameterErrorListFormat() As String
            Get
                Return ResourceManager.GetString("SLParameterErrorListFormat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SetValueMessage() As String
            Get
                Return ResourceManager.GetString("SetValueMessage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property IntervalRangeErrorMessag() As String
            Get
                Return ResourceManager.GetString("IntervalRangeErrorMessag", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TimeoutRangeErrorMessage() As String
            Get
                Return ResourceManager.GetString("TimeoutRangeErrorMessage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DeviceTypeSLInformation() As String
            Get
                Return ResourceManager.GetString("DeviceTypeSLInformation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MessageBoxTitleErrorFormat() As String
            Get
                Return ResourceManager.GetString("MessageBoxTitleErrorFormat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ParameterSettingError() As String
            Get
                Return ResourceManager.GetString("ParameterSettingError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NoSupportServiceText() As String
            Get
                Return ResourceManager.GetString("NoSupportServiceText", resourceCulture)
            End Get
        End Property

    End Module
End Namespace
