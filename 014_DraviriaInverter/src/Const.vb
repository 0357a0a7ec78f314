Imports System
Imports System.Runtime.InteropServices

''' <summary>
''' Not exported to COM. RequestToClose is where unsaved data is resolved, so a host should call
''' it and respect its result rather than closing directly.
''' </summary>
<ComVisible(False)> _
Public Interface IItgApplication

    '********************************************************************************
    ' DTM resource use for unique ITG application ID
    '
    ' Get and Set when DTM launch ITG
    '********************************************************************************
    Property InvokeId() As String

    '********************************************************************************
    ' DTM command ID that was last used to invoke ITG from UI
    '
    ' Get and Set when DTM launch ITG
    '********************************************************************************
    Property FunctionId() As Integer

    ''' <summary>
    ''' If there is data that has not been saved, ask whether user wants to save before close.
    ''' </summary>
    ''' <returns>close result</returns>
    Function RequestToClose() As Boolean
End Interface

''' <summary>
''' Keyed by string. A dictionary holds one entry per key, so a repeated identifier cannot
''' appear twice.
''' </summary>
Public Interface IUserTemplateFile
    ''' <summary>
    ''' Gets User Template File parameters informations
    ''' </summary>
    ReadOnly Property Parameters() As IDictionary(Of String, IUserTemplateFileData)
End Interface

Public Interface IUserTemplateFileData
    ''' <summary>
    ''' Gets or Sets the parameter identifier
    ''' </summary>
    Property Identifier() As String
    ''' <summary>
    ''' Gets or Sets the Unit of the parameter.
    ''' </summary>
    Property Unit() As String
    ''' <summary>
    ''' Gets or Sets the parameter ranges
    ''' </summary>
    Property RangePermission() As Double()
End Interface

''' <summary>
''' Flags enum with one bit per model, so models combine with Or, e.g. WJ200 Or SJ700 = &amp;H3.
''' Bits &amp;H1 to &amp;H800 are used, so the next model would take &amp;H1000. Unspecified is
''' 0, so test it by equality, because And with 0 is always 0.
''' </summary>
<System.FlagsAttribute()> _
Public Enum InvType
    '  WJ200
    WJ200 = &H1
    '  SJ700
    SJ700 = &H2
    'L700
    L700 = &H4
    'SJ700B
    SJ700B = &H8
    'X200
    X200 = &H10
    ' NES1
    NES1 = &H20
    'SJ700D
    SJ700D = &H40
    '  SJH700
    SJH700 = &H80
    'WL200
    WL200 = &H100
    '  SJP1
    SJP1 = &H200
    '  NES1V2
    NES1V2 = &H400
    ' WJC1
    WJC1 = &H800
    'Not specified
    Unspecified = 0
End Enum


''' <summary>
''' User Parameter Definition Information
''' </summary>
<ComVisible(False)> _
Public Structure userparamInfo
    ''' <summary>
    ''' User Parameter ID
    ''' </summary>
    Public userParamID As String
    ''' <summary>
    ''' Group Name
    ''' </summary>
    Public GroupName As String
    ''' <summary>
    ''' Parameter ID
    ''' </summary>
    Public ParamID As String
    ''' <summary>
    ''' Parameter Name
    ''' </summary>
    Public ParamName As String
    ''' <summary>
    ''' Is Enabled. 1:Enable, 0:Disable
    ''' </summary>
    Public flag As Boolean
End Structure
