' Reads an INI-like text file into sections of key/value pairs and turns chosen sections into
' template parameter objects. It also defines a second template model that XML serialization can
' fill. FileAsLikeIni.Open parses the file into Items, where each IniSection key carries its own
' dictionary of IniKey pairs. UserTemplateFile1.Read walks those sections: it fills header strings
' from "ParamTemplate" and adds one TemplateData1 per "Templatedata" section to Parameters, keyed
' by identifier. TemplateData1 keeps raw integers and divides them by a magnifier when read, while
' TemplateData2 and UserTemplateFile2 hold plain values.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Collections.Generic
Imports System.Text
Imports System
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

'Insertion:2016.10.12 Ver.4.0.1.0 Template活用機能　ここから--------------------------

'Start：”File as like INI File" module 2016.06.10
<ComVisible(False)> _
Public Class FileAsLikeIni
    ''' <summary>
    ''' Chooses what Open does: Read parses the file, while Write is accepted but reads and writes
    ''' nothing.
    ''' </summary>
    <ComVisible(False)> _
    Public Enum AccessType
        Read = 0
        Write = 1
    End Enum

    ''' <summary>
    ''' One bracketed section of the file; sectionValues maps each parsed pair to its own key name,
    ''' and is shared by reference between copies of the struct.
    ''' </summary>
    <ComVisible(False)> _
    Public Structure IniSection
        Public sectionName As String
        'Do not use "Finalize" as field name.
        Public sectionValues As IDictionary(Of IniKey, String)
        'for easy display on property dialog
        Public Overrides Function ToString() As String
            Return Me.sectionName
        End Function
    End Structure

    ''' <summary>
    ''' Used as a key in a section's dictionary, so equality compares both fields: two pairs collide
    ''' only when name and value both match.
    ''' </summary>
    <ComVisible(False)> _
    Public Structure IniKey
        Public keyName As String
        Public keyValue As String
        'for easy display on property dialog
        Public Overrides Function ToString() As String
            Return Me.keyName
        End Function
    End Structure

    ''' <summary>
    ''' Every parsed section mapped to its name; filled only by Open in Read mode and exposed
    ''' unchanged through Items.
    ''' </summary>
    Private contents As Dictionary(Of IniSection, String)
    Public ReadOnly Property Items() As IDictionary(Of IniSection, String)
        Get
            Return Me.contents
        End Get
    End Property
    ''' <summary>
    ''' opened blocks a second Open on the same instance until Close resets it.
    ''' </summary>
    Private accessMode As AccessType
    Private opened As Boolean = False

    Public Sub New()
        Me.contents = New Dictionary(Of IniSection, String)
    End Sub

    ''' <summary>
    ''' Each call creates a new key dictionary, so the returned section can take pairs at once and
    ''' shares nothing with other sections.
    ''' </summary>
    Public ReadOnly Property NewSection() As IniSection
        Get
            Dim _section As New IniSection()
            _section.sectionValues = New Dictionary(Of IniKey, String)()
            Return _section
        End Get
    End Property
    ''' <summary>
    ''' Returns a default pair with both name and value Nothing.
    ''' </summary>
    Public ReadOnly Property NewKey() As IniKey
        Get
            Dim _Key As IniKey
            Return _Key
        End Get
    End Property

    ''' <summary>
    ''' In Read mode, parses the whole file and returns True; if the instance is already open, it
    ''' returns False at once and leaves Items untouched. Any I/O error, such as a missing file,
    ''' propagates to the caller.
    ''' </summary>
    Public Function Open(ByVal filename As String, ByVal mode As AccessType) As Boolean

        If Me.opened = True Then
            Return False
        End If
        ' Set before reading, so a read that throws still leaves the instance open until Close is
        ' called.
        Me.opened = True

        Me.accessMode = mode
        Select Case mode
            Case AccessType.Read
                Dim s As IniSection

                Using sr As StreamReader = New StreamReader(filename, Encoding.Default)

                    ' No section is current yet, so key lines before the first bracketed line fail
                    ' the Nothing check below and are dropped.
                    s.sectionValues = Nothing
                    While (sr.EndOfStream = False)
                        ' Trimming first lets indented comments, section headers and pairs be
                        ' recognised just like unindented ones.
                        Dim line As String = sr.ReadLine().Trim()

                        Dim pArray() As String = Nothing

                        If line.StartsWith("!") = True Then    'comment line
                            Continue While
                        ElseIf line.Length <= 0 Then
                            'Empty row continue
                            Continue While
                        ElseIf line.StartsWith("[") = True And _
                        line.EndsWith("]") = True And _
                        line.Length > 2 Then
                            'It is considered to be a section token.
                            s = New IniSection()
                            ' Trim strips every leading and trailing bracket, so '[[Name]]' also
                            ' yields 'Name'; a bare '[]' is too short for this branch and is later
                            ' ignored as a one-part key line.
                            s.sectionName = line.Trim("[]".ToCharArray())
                            s.sectionValues = New Dictionary(Of IniKey, String)()
                            ' The dictionary stores a copy of the struct, but the copy holds the
                            ' same key dictionary reference, so pairs added to s afterwards appear
                            ' under this stored section.
                            contents.Add(s, s.sectionName)
                        Else
                            ' Splitting on every '=' with empty parts kept: 'Value=2500' gives two
                            ' parts and is stored, 'A=B=C' gives three and is dropped, 'Name='
                            ' keeps an empty value, and '=5' is dropped for its empty name.
                            pArray = line.Split("=".ToCharArray, StringSplitOptions.None)

                            If pArray.Length = 2 And _
                            pArray(0).Length > 0 And _
                            s.sectionValues Is Nothing = False Then
                                'It is considered to be a key/value pair.
                                Dim pp As New IniKey()
                                pp.keyName = pArray(0).Trim
                                pp.keyValue = pArray(1).Trim
                                ' An exact repeat of a name/value pair within one section makes
                                ' Add throw; the same name with a different value is stored as a
                                ' separate entry.
                                s.sectionValues.Add(pp, pp.keyName)
                            End If
                        End If
                    End While
                End Using

            ' Write mode only records the mode and marks the instance as open.
            Case AccessType.Write
                'not work
            Case Else
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Must be called before the same instance can Open again; Items keeps what was parsed.
    ''' </summary>
    Public Sub Close()
        Me.opened = False
    End Sub
End Class
'End：”File as like INI File” module 2016.06.10
<ComVisible(False)> _
Public Class TemplateData1
    Implements IUserTemplateFileData
    ''' <summary>
    ''' Raw values filled by UserTemplateFile1.LoadTemplatedata; the Double properties below divide
    ''' the integers by tMagnifier.
    ''' </summary>
    Friend tIdentifier As String
    Friend tValue As Int64
    Friend tMagnifier As Int64
    Friend tValUnit As String
    Friend tRangeHi As Int64
    Friend tRangeLo As Int64
    ''' <summary>
    ''' -1 means zero is allowed in addition to the Lo..Hi range, and any other number means it is
    ''' not; RangeWithZero, RangePermission and RangeDescription all test this.
    ''' </summary>
    Friend tRangeLowWithZero As Int64
    Friend tImplicitAdded As Int64
    Public Property Identifier() As String Implements IUserTemplateFileData.Identifier
        Get
            Return Me.tIdentifier
        End Get
        Set
            Me.tIdentifier = Value
        End Set
    End Property
    Public Property Unit() As String Implements IUserTemplateFileData.Unit
        Get
            Return Me.tValUnit
        End Get
        Set
            Me.tValUnit = Value
        End Set
    End Property
    Public ReadOnly Property RangeWithZero() As Boolean
        Get
            Dim rangeZero As Boolean = False
            If Me.tRangeLowWithZero = -1 Then rangeZero = True
            Return rangeZero
        End Get
    End Property
    ''' <summary>
    ''' Returns {0} when zero is allowed and an empty array otherwise; the setter discards its
    ''' input, so the result is always derived from tRangeLowWithZero.
    ''' </summary>
    Public Property RangePermission() As Double() Implements IUserTemplateFileData.RangePermission
        Get
            Dim dem As Double() = New Double(-1) {}
            If Me.tRangeLowWithZero = -1 Then
                Array.Resize(dem, 1)
                dem(0) = 0R
            End If
            Return dem
        End Get
        Set
        End Set
    End Property

    ''' <summary>
    ''' Builds the range text from the scaled limits. For example, RangeLo=100, RangeHi=6000 and
    ''' Magnifier=100 give '1...60', or '0,1...60' with RangeLowWithZero=-1. A zero magnifier leaves
    ''' both limits at 0, giving '0...0'. Numbers are formatted with the current culture.
    ''' </summary>
    Public ReadOnly Property RangeDescription() As String Implements IUserTemplateFileData.RangeDescription
        Get
            Dim rdName As String = ""
            Dim ofst As Double = 0
            Dim coef As Double = 0
            If Me.tMagnifier <> 0 Then
                ' The '/' operator on two Int64 values yields a Double, so fractions survive: 2550
                ' divided by 100 gives 25.5.
                ofst = CDbl(Me.tRangeLo / Me.tMagnifier)
                coef = CDbl(Me.tRangeHi / Me.tMagnifier)
            End If
            If Me.tRangeLowWithZero = -1 Then
                rdName = "0," & ofst.ToString & "..." & coef.ToString
            Else
                rdName = ofst.ToString & "..." & coef.ToString
            End If
            Return rdName
        End Get
    End Property
    ''' <summary>
    ''' Scaled upper limit, or 0 when tMagnifier is 0; writes are discarded.
    ''' </summary>
    Public Property RangeMax() As Double
        Get
            Dim coef As Double = 0
            If Me.tMagnifier <> 0 Then
                coef = CDbl(Me.tRangeHi / Me.tMagnifier)
            End If
            Return coef
        End Get
        Set
        End Set
    End Property
    ''' <summary>
    ''' Scaled lower limit, or 0 when tMagnifier is 0; writes are discarded.
    ''' </summary>
    Public Property RangeMin() As Double
        Get
            Dim ofst As Double = 0
            If Me.tMagnifier <> 0 Then
                ofst = CDbl(Me.tRangeLo / Me.tMagnifier)
            End If
            Return ofst
        End Get
        Set
        End Set
    End Property
    ''' <summary>
    ''' Value=2500 with Magnifier=100 reads as 25. The setter discards writes, so the value comes
    ''' only from the parsed file.
    ''' </summary>
    Public Property Value() As Double Implements IUserTemplateFileData.Value
        Get
            Dim dss As Double = 0
            If Me.tMagnifier <> 0 Then
                dss = CDbl(Me.tValue / Me.tMagnifier)
            End If
            Return dss
        End Get
        Set
        End Set
    End Property

End Class

''' <summary>
''' Template loaded from the INI-like file: header strings come from the ParamTemplate section and
''' each Templatedata section becomes a TemplateData1. Every setter discards its value, so the data
''' can only change through Read.
''' </summary>
<ComVisible(False)> _
Public Class UserTemplateFile1
    Implements IUserTemplateFile
    Private tFileVersion As String
    Private tTName As String
    Private tTOrgFName As String
    Private tDescription As String = String.Empty
    Private tInvClass As String
    Private tInvLabel As String
    Private tAppliedTime1 As String
    Private tAppliedTime2 As String
    Private tInvRegion As String

    ''' <summary>
    ''' Always empty for this file type, whatever is assigned.
    ''' </summary>
    Friend Property DeviceUid() As String Implements IUserTemplateFile.DeviceUid
        Get
            Return String.Empty
        End Get
        Set
        End Set
    End Property

    Friend Property Version() As String Implements IUserTemplateFile.Version
        Get
            Return Me.tFileVersion
        End Get
        Set
        End Set
    End Property
    Friend Property Name() As String Implements IUserTemplateFile.Name
        Get
            Return Me.tTName
        End Get
        Set
        End Set
    End Property
    Friend Property FilePath() As String
        Get
            Return Me.tTOrgFName
        End Get
        Set
        End Set
    End Property
    Friend Property Description() As String Implements IUserTemplateFile.Description
        Get
            Return Me.tDescription
        End Get
        Set
        End Set
    End Property
    Friend Property Model() As String Implements IUserTemplateFile.Model
        Get
            Return Me.tInvClass
        End Get
        Set
        End Set
    End Property
    Friend Property ModelCode() As String Implements IUserTemplateFile.ModelCode
        Get
            Return Me.tInvLabel
        End Get
        Set
        End Set
    End Property
    Friend Property AppliedTime1() As String Implements IUserTemplateFile.AppliedTime1
        Get
            Return Me.tAppliedTime1
        End Get
        Set
        End Set
    End Property
    Friend Property AppliedTime2() As String
        Get
            Return Me.tAppliedTime2
        End Get
        Set
        End Set
    End Property
    Friend Property Region() As String Implements IUserTemplateFile.Region
        Get
            Return Me.tInvRegion
        End Get
        Set
        End Set
    End Property
    ''' <summary>
    ''' Keyed by each parameter's Identifier and filled only by LoadTemplatedata; when an identifier
    ''' repeats, the first entry is kept.
    ''' </summary>
    Private tTemplateDatas As IDictionary(Of String, IUserTemplateFileData) = New Dictionary(Of String, IUserTemplateFileData)()

    Public ReadOnly Property Parameters() As IDictionary(Of String, IUserTemplateFileData) Implements IUserTemplateFile.Parameters
        Get
            Return Me.tTemplateDatas
        End Get
    End Property

    ''' <summary>
    ''' Copies the dictionary values into a new array on each call, so editing the array does not
    ''' change Parameters, and the setter ignores input. The copy works while every value is a
    ''' TemplateData1, which is all Read adds.
    ''' </summary>
    Public Property TemplateDatas() As TemplateData1()
        Get
            'For Xml serializer
            Dim tempdat As TemplateData1() = New TemplateData1(-1) {}
            Array.Resize(tempdat, Me.tTemplateDatas.Count)
            Me.tTemplateDatas.Values.CopyTo(tempdat, 0)
            Return tempdat
        End Get
        Set(ByVal value As TemplateData1())
        End Set
    End Property

    ''' <summary>
    ''' Loads only sections named ParamTemplate and Templatedata; ParamTemplateProps and any other
    ''' section are skipped. Any exception is shown in an error message box and turns the result to
    ''' False, and the parser is closed either way. A second Read on the same object overwrites
    ''' header fields, appends to Description and adds parameters with new identifiers.
    ''' </summary>
    Public Function Read(ByVal filepath As String) As Boolean
        Dim ret As Boolean = True
        ' A fresh parser on each call means Open never finds the instance already open.
        Dim iniFile As New FileAsLikeIni
        Try
            iniFile.Open(filepath, FileAsLikeIni.AccessType.Read)
            For Each section As FileAsLikeIni.IniSection In iniFile.Items.Keys
                Select Case section.sectionName
                    Case "ParamTemplate"
                        Me.LoadParamTemplate(section.sectionValues)
                    Case "ParamTemplateProps"
                    Case "Templatedata"
                        Me.LoadTemplatedata(section.sectionValues)
                End Select
            Next
        Catch ex As Exception
            ret = False
            System.Windows.Forms.MessageBox.Show(ex.Message, "Template File", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            iniFile.Close()
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Serializes this object as UTF-8 XML, overwriting any existing file. Unlike Read, it shows no
    ''' message: any error is reported only by returning False.
    ''' </summary>
    Public Function Write(ByVal filepath As String) As Boolean
        Dim ret As Boolean = True
        Try
            Dim serializer As New XmlSerializer(GetType(UserTemplateFile1))
            ' False as the second argument replaces the file instead of appending to it.
            Using spath As New StreamWriter(filepath, False, Encoding.UTF8)
                serializer.Serialize(spath, Me)
            End Using
        Catch ex As Exception
            ret = False
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Copies recognised header keys into fields; InvLabelNum and InvIDFfile are matched but
    ''' ignored, and unknown keys are skipped. When a key repeats, the value enumerated last wins,
    ''' except for Description.
    ''' </summary>
    Private Sub LoadParamTemplate(ByVal values As IDictionary(Of FileAsLikeIni.IniKey, String))
        For Each pl As FileAsLikeIni.IniKey In values.Keys
            Select Case pl.keyName
                Case "FileVersion"
                    Me.tFileVersion = pl.keyValue
                Case "InvClass"
                    Me.tInvClass = pl.keyValue
                Case "InvRegion"
                    Me.tInvRegion = pl.keyValue
                Case "InvLabel"
                    Me.tInvLabel = pl.keyValue
                Case "InvLabelNum"
                Case "InvIDFfile"
                Case "TName"
                    Me.tTName = pl.keyValue
                Case "TOrgFName"
                    Me.tTOrgFName = pl.keyValue
                Case "AppliedTime1"
                    Me.tAppliedTime1 = pl.keyValue
                Case "AppliedTime2"
                    Me.tAppliedTime2 = pl.keyValue
                Case "Description"
                    ' Description values are joined with no separator: 'Description=abc' and
                    ' 'Description=def' in one section both end up in the text, end to end.
                    Me.tDescription += pl.keyValue
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Builds one TemplateData1 from one Templatedata section. A number that fails to parse leaves
    ''' its field at 0; for Magnifier, that makes every scaled value 0.
    ''' </summary>
    Private Sub LoadTemplatedata(ByVal values As IDictionary(Of FileAsLikeIni.IniKey, String))
        Dim p1t As New TemplateData1
        For Each pl As FileAsLikeIni.IniKey In values.Keys
            Select Case pl.keyName
                Case "Identifier"
                    p1t.tIdentifier = pl.keyValue
                Case "Value"
                    Int64.TryParse(pl.keyValue, p1t.tValue)
                Case "Magnifier"
                    Int64.TryParse(pl.keyValue, p1t.tMagnifier)
                Case "ValUnit"
                    p1t.tValUnit = pl.keyValue
                Case "RangeHi"
                    Int64.TryParse(pl.keyValue, p1t.tRangeHi)
                Case "RangeLo"
                    Int64.TryParse(pl.keyValue, p1t.tRangeLo)
                Case "RangeLowWithZero"
                    Int64.TryParse(pl.keyValue, p1t.tRangeLowWithZero)
                Case "ImplicitAdded"
                    Int64.TryParse(pl.keyValue, p1t.tImplicitAdded)
            End Select
        Next

        ' An identifier already present keeps its first section. A section without an Identifier
        ' key leaves the key Nothing, which the dictionary rejects, so Read ends with its error
        ' message.
        If Me.tTemplateDatas.ContainsKey(p1t.tIdentifier) = False Then
            Me.tTemplateDatas.Add(p1t.tIdentifier, p1t)
        End If
    End Sub
End Class

'Insertion:2016.10.12 Ver.4.0.1.0 Template活用機能　ここまで------------------------------
<ComVisible(False)> _
Public Class TemplateData2
    Implements IUserTemplateFileData
    ''' <summary>
    ''' Plain stored values, unlike TemplateData1's raw integers: whatever is set is read back with
    ''' no scaling.
    ''' </summary>
    Private tIdentifier As String
    Private tValue As Double
    Private tValUnit As String
    Private tRangeMax As Double
    Private tRangeMin As Double
    Private tRangePermission As Double()

    Public Property Identifier() As String Implements IUserTemplateFileData.Identifier
        Get
            Return Me.tIdentifier
        End Get
        Set
            Me.tIdentifier = Value
        End Set
    End Property
    Public Property Value() As Double Implements IUserTemplateFileData.Value
        Get
            Return Me.tValue
        End Get
        Set
            Me.tValue = Value
        End Set
    End Property
    Public Property Unit() As String Implements IUserTemplateFileData.Unit
        Get
            Return Me.tValUnit
        End Get
        Set
            Me.tValUnit = Value
        End Set
    End Property
    Public Property RangeMax() As Double
        Get
            Return Me.tRangeMax
        End Get
        Set
            Me.tRangeMax = Value
        End Set
    End Property
    Public Property RangeMin() As Double
        Get
            Return Me.tRangeMin
        End Get
        Set
            Me.tRangeMin = Value
        End Set
    End Property
    ''' <summary>
    ''' Always False here; extra allowed values are listed in RangePermission instead.
    ''' </summary>
    Public ReadOnly Property RangeWithZero() As Boolean
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Returns the stored array itself, so a caller that changes its elements changes this object
    ''' too.
    ''' </summary>
    Public Property RangePermission() As Double() Implements IUserTemplateFileData.RangePermission
        Get
            Return Me.tRangePermission
        End Get
        Set
            Me.tRangePermission = Value
        End Set
    End Property
    ''' <summary>
    ''' Lists each extra allowed value, then the min...max range: {0} with RangeMin 1 and RangeMax
    ''' 60 gives '0,1...60', and an empty array gives '1...60'. When RangePermission is Nothing, the
    ''' result is empty even though a range is set.
    ''' </summary>
    Friend ReadOnly Property RangeDescription() As String Implements IUserTemplateFileData.RangeDescription
        Get
            Dim ret As String = ""
            If Me.tRangePermission IsNot Nothing Then
                For Each pr As Double In Me.tRangePermission
                    ret = ret & pr.ToString & ","
                Next
                ret = ret & Me.tRangeMin.ToString & "..." & Me.tRangeMax.ToString
            End If
            Return ret
        End Get
    End Property
End Class

''' <summary>
''' Editable template model: every header property stores what it is given, and TemplateDatas
''' carries the parameters to and from XmlSerializer as an array.
''' </summary>
<ComVisible(False)> _
Public Class UserTemplateFile2
    Implements IUserTemplateFile

    Friend Const FILE_VERSION As String = "2.1.10.2"
    Private tDeviceUid As String
    Private tFileVersion As String
    Private tTName As String
    Private tTOrgFName As String
    Private tDescription As String = String.Empty
    Private tInvClass As String
    Private tInvLabel As String
    Private tAppliedTime1 As String
    Private tAppliedTime2 As String
    Private tInvRegion As String
    ''' <summary>
    ''' Keyed by Identifier; replaced as a whole whenever TemplateDatas is set.
    ''' </summary>
    Private tTemplateDatas As IDictionary(Of String, IUserTemplateFileData) = New Dictionary(Of String, IUserTemplateFileData)()

    Public Property DeviceUid() As String Implements IUserTemplateFile.DeviceUid
        Get
            Return Me.tDeviceUid
        End Get
        Set
            Me.tDeviceUid = Value
        End Set
    End Property

    Public Property Version() As String Implements IUserTemplateFile.Version
        Get
            Return Me.tFileVersion
        End Get
        Set
            Me.tFileVersion = Value
        End Set
    End Property
    '構成ファイルの名称
    Public Property Name() As String Implements IUserTemplateFile.Name
        Get
            Return Me.tTName
        End Get
        Set
            Me.tTName = Value
        End Set
    End Property
    '読み込み時に生成されたテンプレートファイルのパス
    Public Property FilePath() As String
        Get
            Return Me.tTOrgFName
        End Get
        Set
            Me.tTOrgFName = Value
        End Set
    End Property
    'ファイルの説明
    Public Property Description() As String Implements IUserTemplateFile.Description
        Get
            Return Me.tDescription
        End Get
        Set
            Me.tDescription = Value
        End Set
    End Property
    'インバータのタイプ
    Public Property Model() As String Implements IUserTemplateFile.Model
        Get
            Return Me.tInvClass
        End Get
        Set
            Me.tInvClass = Value
        End Set
    End Property
    'インバータの型式
    Public Property ModelCode() As String Implements IUserTemplateFile.ModelCode
        Get
            Return Me.tInvLabel
        End Get
        Set
            Me.tInvLabel = Value
        End Set
    End Property
    '適用時間帯1
    Public Property AppliedTime1() As String Implements IUserTemplateFile.AppliedTime1
        Get
            Return Me.tAppliedTime1
        End Get
        Set
            Me.tAppliedTime1 = Value
        End Set
    End Property
    '適用時間帯2
    Public Property AppliedTime2() As String
        Get
            Return Me.tAppliedTime2
        End Get
        Set
            Me.tAppliedTime2 = Value
        End Set
    End Property
    'インバータ向地
    Public Property Region() As String Implements IUserTemplateFile.Region
        Get
            Return Me.tInvRegion
        End Get
        Set
            Me.tInvRegion = Value
        End Set
    End Property
    Public ReadOnly Property Parameters() As IDictionary(Of String, IUserTemplateFileData) Implements IUserTemplateFile.Parameters
        Get
            Return Me.tTemplateDatas
        End Get
    End Property

    ''' <summary>
    ''' The getter returns a new array in the dictionary's enumeration order, which works only while
    ''' every value is a TemplateData2. The setter empties the dictionary and re-adds each item
    ''' under its Identifier, so a repeated or Nothing identifier makes Add throw.
    ''' </summary>
    Public Property TemplateDatas() As TemplateData2()
        Get
            'For Xml serializer
            Dim retData As TemplateData2() = New TemplateData2(-1) {}
            Array.Resize(retData, Me.tTemplateDatas.Count)
            '同じ並びでコピー
            Me.tTemplateDatas.Values.CopyTo(retData, 0)
            Return retData
        End Get
        Set(ByVal values As TemplateData2())
            Me.tTemplateDatas.Clear()
            For Each pData As TemplateData2 In values
                Me.tTemplateDatas.Add(pData.Identifier, pData)
            Next
        End Set
    End Property

End Class
