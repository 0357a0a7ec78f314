' Loads inverter model definitions and bus categories from a Setting.ini file through the Win32
' profile-string API. The constructor fixes the file path and calls Clear, and Read must then run
' before any lookup. Read fills the busCategorys list, the Region, Font and INVCount values, the
' SetInvInfo array and the dictionary keyed by inverter type. Each model's keys in the Decision
' section carry a two-digit suffix, and each loaded entry is stored both in the array by position
' and in the dictionary by name. GetInvInfo and GetDevFileName scan the array by INVType.
#Region "Imports Statements"

Imports System.Runtime.InteropServices
Imports System.IO

#End Region

<Serializable(), System.Runtime.InteropServices.ComVisible(False)> _
Partial Public Class SettingIniClass

    ''' <summary>
    ''' Holds one model's settings from the Decision section. Because it is a structure it is copied
    ''' on assignment, so the entries in SetInvInfo and in the dictionary are separate copies.
    ''' </summary>
    <System.Serializable(), System.Runtime.InteropServices.ComVisible(False)> _
    Public Structure SetInvInfoTbl
        Public INVType As String
        Public TypeCode As Byte
        ''' <summary>
        ''' True when the TYPE_CODE value was written with a leading @, which Read strips before
        ''' parsing the number into TypeCode.
        ''' </summary>
        Public TypeCodeCheck As Boolean
        Public CdIDType As String
        Public CdIDVolt As String
        Public CdIDPower As String
        Public CdIDRegion As String
        Public CdIDSoftNo As String
        Public CdIDVariation As String
        Public CdIDVersion As String
        ''' <summary>
        ''' Split on commas without dropping empty entries, so a missing key gives a one-element
        ''' array holding an empty string.
        ''' </summary>
        Public ConvertType() As String
        Public deviceTypeID As String
        Public subDeviceType As String
        Public busCategoryIDs() As String 'This field is load from setting.ini
        Public programBusCategoryIDs() As String 'This field is load from setting.ini
        Public Functions As List(Of String)
        Public Description As String
        ''' <summary>
        ''' Position of this entry in SetInvInfo, which lets a copy taken from the dictionary be
        ''' matched back to the array.
        ''' </summary>
        Public ArrayIndex As Integer
        Public DeviceFileName As String
        ''' <summary>
        ''' Split with empty entries removed, so a missing key gives a zero-length array.
        ''' </summary>
        Public CompatibleDevices() As String
    End Structure
    Public Region As String
    Public Font As String
    ''' <summary>
    ''' Number of models Read tries to load. The lookup methods loop up to this count, so it must
    ''' not exceed the length of SetInvInfo.
    ''' </summary>
    Public INVCount As Integer
    Public SetInvInfo() As SetInvInfoTbl
    Public fpath As String

    <NonSerialized()> _
    Private mInvertersProperty As New Dictionary(Of String, SetInvInfoTbl)
    Public ReadOnly Property InvertersProperty As IDictionary(Of String, SetInvInfoTbl)
        Get
            Return mInvertersProperty
        End Get
    End Property

    Public Sub New(ByVal parent As FdtInterfaceImpl)
        mFdtInterfaceImpl = parent
        ' Setting.ini is taken from the Data folder under the installation path, so installPath
        ' must end with a path separator.
        fpath = SharedResource.installPath & "Data\Setting.ini"
        'Set the INI file Pathway and filename
        Call Clear()
    End Sub

    ''' <summary>
    ''' Resets only the region, the count and the array. Font, busCategorys and the dictionary keep
    ''' their contents until the next Read.
    ''' </summary>
    Public Sub Clear()
        Region = ""
        INVCount = 0
        SetInvInfo = Nothing
    End Sub

    <System.Serializable(), System.Runtime.InteropServices.ComVisible(False)> _
    Public Structure BusCategoryTbl
        Public index As UInt16
        Public Tag As String
        Public Name As String
    End Structure

    Public busCategorys As New List(Of BusCategoryTbl)

    Public Function Read() As Boolean

        Dim tstSections As New System.Text.StringBuilder
        ' This StringBuilder is the receive buffer for every profile read. The nSize passed must
        ' not exceed its capacity, and the API truncates longer values to nSize-1 characters.
        tstSections.Capacity = 256

        ' On Error GoTo L1
        Dim i As Integer, tmp As String, tmp2 As String
        Dim ret As Boolean

        ret = True
        ' A missing file returns False before any field or list is touched.
        If Not IO.File.Exists(fpath) Then
            Return False
        End If

        'read bus Category Info from settings.ini
        Dim ansCount As Integer = GetPrivateProfileString("busCategory", "busCategoryCount", "", tstSections, 64, fpath)
        ' The count must be an integer. If the key is missing, the empty string makes CInt throw,
        ' and zero leaves the list empty.
        Dim maxCount As Integer = CInt(tstSections.ToString())

        busCategorys.Clear()
        For i = 0 To maxCount - 1
            tmp = "busCategory" & (i + 1).ToString()
            ansCount = GetPrivateProfileString("busCategory", tmp, "", tstSections, 128, fpath)

            ' Each entry should hold three comma-separated fields such as "3","TAG","Name", which
            ' give index 3, Tag TAG and Name Name once the quotes are trimmed. An entry with any
            ' other field count is skipped, including one with a comma inside the name.
            Dim subfield As String() = tstSections.ToString().Split(CChar(","))
            If subfield.Length = 3 Then
                Dim cgItem As New BusCategoryTbl
                ' CUShort throws if the first field is not a number from 0 to 65535.
                cgItem.index = CUShort(subfield(0).Trim(CChar("""")))
                cgItem.Tag = subfield(1).Trim(CChar(""""))
                cgItem.Name = subfield(2).Trim(CChar(""""))
                ' Read clears this list before the loop, so each call rebuilds it.
                busCategorys.Add(cgItem)
            End If
        Next




        'The Region Name of INV can purchase
        ansCount = GetPrivateProfileString("Decision", "Region", "", tstSections, 64, fpath)
        tmp = tstSections.ToString()
        Region = tmp

        'Display font for current language
        ansCount = GetPrivateProfileString("Decision", "Font", "", tstSections, 64, fpath)
        tmp = tstSections.ToString()
        Font = tmp

        'INV's Count in LIST
        ansCount = GetPrivateProfileString("Decision", "INVCount", "", tstSections, 64, fpath)
        tmp = tstSections.ToString()
        ' As with the category count, a missing or non-numeric INVCount makes CInt throw.
        INVCount = CInt(tmp)

        ' Exit Function returns the default False here. The array and dictionary from an earlier
        ' Read are left untouched, but INVCount is now below 1, so the lookups find nothing.
        If INVCount < 1 Then Exit Function

        'Read every one
        mInvertersProperty.Clear()
        ReDim SetInvInfo(INVCount - 1)
        For i = 0 To INVCount - 1

            '------------------------------------------------
            'INV Name
            tmp2 = "00" & (i + 1).ToString()
            ' Builds the two-digit suffix. For i = 0 the string 001 gives 01 (INV_01), and for i =
            ' 11 the string 0012 gives 12. Past 99 only the last two digits remain, so 100 gives
            ' 00.
            tmp = "INV_" & tmp2.Substring(tmp2.Length - 2)

            ansCount = GetPrivateProfileString("Decision", tmp, "", tstSections, 64, fpath)
            tmp = tstSections.ToString()
            SetInvInfo(i).INVType = tmp

            ' An empty model name ends the load through L1 with False. Entries before it stay in
            ' the array and dictionary, and later slots keep default values.
            If SetInvInfo(i).INVType = "" Then GoTo L1

            Dim txt As String


            tmp = "CDID_TYPE_" & tmp2.Substring(tmp2.Length - 2)
            ansCount = GetPrivateProfileString("Decision", tmp, "", tstSections, 64, fpath)
            tmp = tstSections.ToString()
            SetInvInfo(i).CdIDType = tmp

            '--------------------------------------------------------------
            tmp = "TYPE_CODE_" & tmp2.Substring(tmp2.Length - 2)
            ansCount = GetPrivateProfileString("Decision", tmp, "", tstSections, 64, fpath)

            ' A value of @5 sets TypeCodeCheck and parses 5, while a plain 5 parses 5 with the
            ' flag off. CByte throws on an empty, non-numeric or above-255 value.
            If tstSections.ToString().StartsWith("@") Then
                txt = tstSections.ToString().Substring(1)
                SetInvInfo(i).TypeCodeCheck = True
            Else
                txt = tstSections.ToString()
                SetInvInfo(i).TypeCodeCheck = False
            End If
            SetInvInfo(i).TypeCode = CByte(txt)


            tmp = "CDID_VOLT_" & tmp2.Substring(tmp2.Length - 2)
            ansCount = GetPrivateProfileString("Decision", tmp, "", tstSections, 64, fpath)
            tmp = tstSections.ToString()
            SetInvInfo(i).CdIDVolt = tmp

            tmp = "CDID_POWER_" & tmp2.Substring(tmp2.Length - 2)
            ansCount = GetPrivateProfileString("Decision", tmp, "", tstSections, 64, fpath)
            tmp = tstSections.ToString()
            SetInvInfo(i).CdIDPower = tmp

            tmp = "CDID_REGION_" & tmp2.Substring(tmp2.Length - 2)
            ansCount = GetPrivateProfileString("Decision", tmp, "", tstSections, 64, fpath)
            tmp = tstSections.ToString()
            SetInvInfo(i).CdIDRegion = tmp

            tmp = "CDID_SOFTNO_" & tmp2.Substring(tmp2.Length - 2)
            ansCount = GetPrivateProfileString("Decision", tmp, "", tstSections, 64, fpath)
            tmp = tstSections.ToString()
            SetInvInfo(i).CdIDSoftNo = tmp

            tmp = "CDID_VARIATION_" & tmp2.Substring(tmp2.Length - 2)
            ansCount = GetPrivateProfileString("Decision", tmp, "", tstSections, 64, fpath)
            tmp = tstSections.ToString()
            SetInvInfo(i).CdIDVariation = tmp

            tmp = "CDID_VERSION_" & tmp2.Substring(tmp2.Length - 2)
            ansCount = GetPrivateProfileString("Decision", tmp, "", tstSections, 64, fpath)
            tmp = tstSections.ToString()
            SetInvInfo(i).CdIDVersion = tmp

            tmp = "ConvertType_" & tmp2.Substring(tmp2.Length - 2)
            ansCount = GetPrivateProfileString("Decision", tmp, "", tstSections, 64, fpath)
            tmp = tstSections.ToString()
            SetInvInfo(i).ConvertType = tstSections.ToString().Split(CChar(","))

            'device type
            tmp = "deviceTypeID_" & tmp2.Substring(tmp2.Length - 2)
            ansCount = GetPrivateProfileString("Decision", tmp, "", tstSections, 64, fpath)
            tmp = tstSections.ToString()
            SetInvInfo(i).deviceTypeID = tmp

            tmp = "subDeviceType_" & tmp2.Substring(tmp2.Length - 2)
            ' Passing Nothing as the default makes the API fall back to an empty string, so this
            ' behaves like the other reads.
            ansCount = GetPrivateProfileString("Decision", tmp, Nothing, tstSections, 64, fpath)
            tmp = tstSections.ToString()
            SetInvInfo(i).subDeviceType = tmp


            'bus category 
            tmp = "busCategory_" & tmp2.Substring(tmp2.Length - 2)
            ansCount = GetPrivateProfileString("Decision", tmp, "", tstSections, 64, fpath)
            tmp = tstSections.ToString()
            SetInvInfo(i).busCategoryIDs = tstSections.ToString().Split(CChar(","))

            'program bus category 
            tmp = "programBusCategory_" & tmp2.Substring(tmp2.Length - 2)
            ansCount = GetPrivateProfileString("Decision", tmp, "", tstSections, 64, fpath)
            tmp = tstSections.ToString()
            SetInvInfo(i).programBusCategoryIDs = tstSections.ToString().Split(CChar(","))

            'Function set

            tstSections.Capacity = 2048
            tmp = "Function_" & tmp2.Substring(tmp2.Length - 2)
            ' The capacity was raised just before this read so that a 2048-character value fits.
            ' It stays at 2048 for the later reads and the following loop passes.
            ansCount = GetPrivateProfileString("Decision", tmp, "", tstSections, 2048, fpath)
            ' Functions receives the list that AnalyzeCsvText builds from the raw comma-separated
            ' value.
            SetInvInfo(i).Functions = AnalyzeCsvText(tstSections.ToString(), True)

            'Description
            tmp = "Description_" & tmp2.Substring(tmp2.Length - 2)
            ansCount = GetPrivateProfileString("Decision", tmp, "", tstSections, 1024, fpath)
            SetInvInfo(i).Description = tstSections.ToString()

            '-------------------------------------------------------------------


            tmp = "DeviceFileName_" & tmp2.Substring(tmp2.Length - 2)
            ansCount = GetPrivateProfileString("Decision", tmp, "", tstSections, 64, fpath)
            tmp = tstSections.ToString()
            SetInvInfo(i).DeviceFileName = tmp

            tmp = "CompatibleDevice_" & tmp2.Substring(tmp2.Length - 2)
            ansCount = GetPrivateProfileString("Decision", tmp, "", tstSections, 64, fpath)
            tmp = tstSections.ToString()
            SetInvInfo(i).CompatibleDevices = tmp.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries)

            ' The index is set before the copy goes into the dictionary, so the stored copy
            ' carries it too.
            SetInvInfo(i).ArrayIndex = i


            'Parse information for new deviceinfo
            mInvertersProperty.Add(SetInvInfo(i).INVType, SetInvInfo(i))

        Next i

        ' ret is never changed after its initial True, so reaching this line after all INVCount
        ' entries means success.
        Return ret
L1:

        Return False
    End Function

    ''' <summary>
    ''' Searches by INVType over the first INVCount entries and returns a copy of the first match.
    ''' When none matches it returns a new default structure with Nothing string fields and TypeCode
    ''' 0.
    ''' </summary>
    Public Function GetInvInfo(ByVal sInvType As String) As SetInvInfoTbl
        Dim iIdx As Integer
        Dim tmpInfo As New SetInvInfoTbl

        Dim TmpINVCount As Integer = Me.INVCount
        For iIdx = 0 To TmpINVCount - 1
            If SetInvInfo(iIdx).INVType = sInvType Then
                Return Me.SetInvInfo(iIdx)
            End If
        Next
        Return tmpInfo
    End Function

    ''' <summary>
    ''' Returns the DeviceFileName of the first matching model, falling back to its INVType when
    ''' that field is empty. Returns Nothing when no model matches.
    ''' </summary>
    Public Function GetDevFileName(ByVal sInvType As String) As String
        Dim iIdx As Integer

        For iIdx = 0 To INVCount - 1
            If SetInvInfo(iIdx).INVType = sInvType Then
                If String.IsNullOrEmpty(SetInvInfo(iIdx).DeviceFileName) Then
                    Return SetInvInfo(iIdx).INVType
                Else
                    Return SetInvInfo(iIdx).DeviceFileName
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Unicode binding of the Win32 reader. It copies the value of the key in the given section
    ''' into the buffer, or the default when the key or file is absent, and returns the number of
    ''' characters copied.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("KERNEL32.DLL", EntryPoint:="GetPrivateProfileStringW", CharSet:=System.Runtime.InteropServices.CharSet.Unicode)> _
    Public Shared Function GetPrivateProfileString( _
            ByVal lpAppName As String, _
            ByVal lpKeyName As String, _
            ByVal lpDefault As String, _
            ByVal lpReturnedString As System.Text.StringBuilder, _
            ByVal nSize As Integer, _
            ByVal lpFileName As String) As Integer
    End Function

    ''' <summary>
    ''' Unicode binding of the Win32 writer, which stores a string under a key in a section of the
    ''' given file.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("KERNEL32.DLL", EntryPoint:="WritePrivateProfileStringW", CharSet:=System.Runtime.InteropServices.CharSet.Unicode)> _
    Public Shared Function WritePrivateProfileString( _
            ByVal lpAppName As String, _
            ByVal lpKeyName As String, _
            ByVal lpString As String, _
            ByVal lpFileName As String) As Integer
    End Function

End Class
