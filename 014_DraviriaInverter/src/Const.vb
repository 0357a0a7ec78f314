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
    ' The file header that UserTemplate reads from either file format.
    ReadOnly Property DeviceUid() As String
    ReadOnly Property Version() As String
    ReadOnly Property Name() As String
    ReadOnly Property Description() As String
    ReadOnly Property Model() As String
    ReadOnly Property ModelCode() As String
    ReadOnly Property AppliedTime1() As String
    ReadOnly Property Region() As String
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
    ' The value and the range text of the parameter.
    Property Value() As Double
    ReadOnly Property RangeDescription() As String
End Interface

' InvType (the drive models, one bit each) is declared in Draviria.InvSafetyTransaction (part 025), whose interface names it.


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
