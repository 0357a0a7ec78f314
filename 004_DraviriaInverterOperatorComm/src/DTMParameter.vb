' Holds a DTM's parameter document as an object tree deserialized from XML, and exposes its
' variables by name for reading, writing, attribute editing and re-serialization. Init builds the
' tree from the embedded InverterOpeParameters.xml resource or from given XML text. MakeList then
' flattens the nested variable groups into two name-keyed dictionaries: one for every variable,
' and one for those whose value is a variant. GetValue, SetValue and the attribute methods all
' work through these dictionaries, so Init must run before any of them. SetParameter loads
' incoming XML into a second instance, narrows it to the subtree the xpath selects, checks each
' changed value against this instance and writes the values that pass. Failures and changes go to
' the container held through FdtInterface, by way of IDtmEvents.
Imports System.Xml
Imports System.Xml.Serialization
Imports Draviria.DeviceSchema
Imports System.Threading
Imports Jigfdt.Fdt100
Imports System.Reflection
Imports System.Runtime.InteropServices
<Serializable(), ComVisible(False)> _
Public Class DtmParameter
    ''' <summary>
    ''' Root of the deserialized parameter document. It stays Nothing until one of the Init
    ''' overloads runs, so DeviceTypeInformation, SetDeviceType, NotifyChanged and GetXmlDocument
    ''' all need Init first.
    ''' </summary>
    Private mParameter As DTMParameterSchema

    ''' <summary>
    ''' Marked NonSerialized, so a serialized copy of this object comes back without the container
    ''' link. FdtInterface must be set again before NotifyChanged or a failing SetParameter is
    ''' called.
    ''' </summary>
    <NonSerialized()> _
    Private mFdtInterfaceImpl As CommMainImpl

    ''' <summary>
    ''' Keyed by variable name across all nesting levels of the document, so a name may appear only
    ''' once anywhere in the tree, because Dictionary.Add in MakeList throws on a duplicate key.
    ''' </summary>
    Private mVariableList As IDictionary(Of String, Fdt_DtmVariable)
    ''' <summary>
    ''' Holds only the variables whose Value contains a Fdt_Variant, under the same name they have
    ''' in mVariableList. GetValue and SetValue accept only names present here.
    ''' </summary>
    Private mVariantList As IDictionary(Of String, Fdt_Variant)
    Private mSupportOnlineCompare As Boolean = True

    <NonSerialized()> _
    Private mCancelRequest As Boolean = False
    <NonSerialized()> _
    Private Shared mResetEvent As New AutoResetEvent(False)

    ' プロパティ
    Public WriteOnly Property FdtInterface() As CommMainImpl
        Set(ByVal value As CommMainImpl)
            mFdtInterfaceImpl = value
        End Set
    End Property

    Public ReadOnly Property VariableList() As IDictionary(Of String, Fdt_DtmVariable)
        Get
            Return mVariableList
        End Get
    End Property
    Public ReadOnly Property VariantList() As IDictionary(Of String, Fdt_Variant)
        Get
            Return mVariantList
        End Get
    End Property
    Public Property SupportOnlineCompare() As Boolean
        Get
            Return mSupportOnlineCompare
        End Get
        Set(ByVal value As Boolean)
            mSupportOnlineCompare = value
        End Set
    End Property

    Public WriteOnly Property CancelRequest() As Boolean
        Set(ByVal value As Boolean)
            mCancelRequest = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes through CurrentDeviceType, so it needs Init to have run and a current
    ''' device type to be present. SetDeviceType replaces the object this property refers to.
    ''' </summary>
    Public Property DeviceTypeInformation() As String
        Get
            Return mParameter.CurrentDeviceType.deviceTypeInformation
        End Get
        Set(ByVal value As String)
            mParameter.CurrentDeviceType.deviceTypeInformation = value
        End Set
    End Property


    ' public ctor
    Public Sub New()
    End Sub

    ' デバイスタイプ情報を設定する。
    Friend Sub SetDeviceType(ByVal devType As Fdt_DtmDeviceType)
        ' 0 番目のコレクションアイテムは常に Fdt_DtmProfileInfo 型
        If (mParameter.Items.Length >= 1 AndAlso _
         (TypeOf (mParameter.Items(0)) Is DTMParameterSchemaFDT)) Then

            ' The device type is stored only when the first schema item is the FDT block;
            ' otherwise neither that item nor CurrentDeviceType changes. Both are written so that
            ' the serialized item and the CurrentDeviceType read by DeviceTypeInformation stay in
            ' agreement.
            Dim ptiFDT As DTMParameterSchemaFDT = CType(mParameter.Items(0), DTMParameterSchemaFDT)
            ptiFDT.DtmDeviceType = devType

            mParameter.CurrentDeviceType = devType
        End If
    End Sub

    ''' <summary>
    ''' Walks an array of schema items depth first. Each Fdt_DtmVariable goes into vabList, and also
    ''' into vatList if its value is a variant. Each Fdt_DtmVariables group is recursed into, so the
    ''' result is flat however deep the grouping goes. Items of any other type, and Nothing entries,
    ''' are ignored.
    ''' </summary>
    Private Sub MakeList(ByVal dtmVariables() As Object, ByVal vabList As IDictionary(Of String, Fdt_DtmVariable), ByVal vatList As IDictionary(Of String, Fdt_Variant))
        For Each obj In dtmVariables
            If (TypeOf (obj) Is Fdt_DtmVariable) Then
                Dim vab As Fdt_DtmVariable = obj
                vabList.Add(vab.name, vab)
                If (vab.Value IsNot Nothing AndAlso TypeOf (vab.Value.GroupInValue) Is Fdt_Variant) Then
                    Dim vat As Fdt_Variant = CType(vab.Value.GroupInValue, Fdt_Variant)
                    vatList.Add(vab.name, vat)
                End If
            End If
            If (TypeOf (obj) Is Fdt_DtmVariables) Then
                Dim dtmvariable As Fdt_DtmVariables = obj
                MakeList(dtmvariable.GroupInDtmVariables, vabList, vatList)
            End If
        Next
    End Sub

    Private Function MakeSpecifiedList(ByVal xpath As String, ByVal dtmVariables() As Object) As IDictionary(Of String, Fdt_Variant)
        Dim vabList As Dictionary(Of String, Fdt_DtmVariable) = Nothing
        Dim namedObject() As Object
        Dim vatList As Dictionary(Of String, Fdt_Variant) = Nothing
        Dim nameList As IList(Of String) = New List(Of String)

        'XPath からの名前リスト作成

        For Each parameterPath As String In xpath.Split(New Char() {"/"c})
            'GroupInXxx の処理、<fdt:GroupInVariables name='GRP_Variables_Name1'> 等
            'familyElement にこの条件を設定
            If parameterPath.Contains("fdt:DtmVariables[@name=") = True Then

                'fdt:GroupInVariables[@name='GRP_Variables_Name1'] の時、GRP_Variables_Name1 を切り出す
                Dim start As Integer = parameterPath.IndexOf("'") + 1
                ' The name runs from just after the first quote to the last quote. In
                ' "fdt:DtmVariable[@name='VarA']" the first quote is at 22, so start is 23 and
                ' last is 27, giving Substring(23, 4) = "VarA". A segment with no quote gives
                ' start 0 and last -1, and is skipped.
                Dim last As Integer = parameterPath.LastIndexOf("'")
                If start >= 0 And last >= 0 And start < last Then
                    nameList.Add(parameterPath.Substring(start, last - start))
                End If

            End If
            'GroupInItems の処理、<fdt:DtmVariable name='VarA'> 等
            'familyElement にこの条件を設定
            If parameterPath.Contains("fdt:DtmVariable[@name=") = True Then

                'fdt:DtmVariable[@name='VarA'] の時、VarA を切り出す
                Dim start As Integer = parameterPath.IndexOf("'") + 1
                ' This test cannot match a group segment, because there "DtmVariable" is followed
                ' by "s". Each segment therefore adds at most one name.
                Dim last As Integer = parameterPath.LastIndexOf("'")
                If start >= 0 And last >= 0 And start < last Then
                    nameList.Add(parameterPath.Substring(start, last - start))
                End If

            End If
        Next

        Dim result As Boolean = True

        namedObject = dtmVariables

        ' Each name is searched for only among the direct children of the previous match. The
        ' names must therefore follow the tree's nesting in order, and a level left out of the
        ' path makes the lookup fail.
        For Each name As String In nameList
            namedObject = GetNamedObject(name, namedObject)
            If (namedObject Is Nothing) Then
                'パラメータ取り出し失敗
                result = False
                Exit For
            End If
        Next

        If (result) Then
            vabList = New Dictionary(Of String, Fdt_DtmVariable)
            vatList = New Dictionary(Of String, Fdt_Variant)

            ' variableList, variantList の作成
            MakeList(namedObject, vabList, vatList)
        End If
        Return vatList

    End Function

    ''' <summary>
    ''' Searches only the direct items of the given array, and the first match wins. A matching
    ''' group returns its children. A matching variable returns a two-slot array holding that
    ''' variable and Nothing, which MakeList can consume as an ordinary item array. The result is
    ''' Nothing when nothing matches.
    ''' </summary>
    Private Function GetNamedObject(ByVal name As String, ByVal dtmVariables As Object) As Object()

        Dim results As Object() = Nothing

        For Each obj In CType(dtmVariables, IEnumerable)
            If (TypeOf (obj) Is Fdt_DtmVariables) Then
                Dim fDtmVariables As Fdt_DtmVariables = obj
                If (fDtmVariables.name = name) Then
                    results = fDtmVariables.GroupInDtmVariables
                    Exit For
                End If
            End If
            If (TypeOf (obj) Is Fdt_DtmVariable) Then
                Dim fDtmVariable As Fdt_DtmVariable = obj
                If (fDtmVariable.name = name) Then
                    ' The Nothing slot is harmless downstream, since MakeList and a later
                    ' GetNamedObject pass both skip entries that match neither type.
                    Dim tempvariables As Object() = {obj, Nothing}
                    results = tempvariables
                    Exit For
                End If
            End If
        Next
        Return results

    End Function

    Public Sub Init()
        'リソースの読み込み
        Dim parameterText As String = DocTemplate.ReadXmlTextFile("InverterOpeParameters.xml")

        'バージョン、開発者、コメント情報設定
        Dim assem As Assembly = Assembly.GetExecutingAssembly()
        Dim company As AssemblyCompanyAttribute = TryCast(Attribute.GetCustomAttribute(assem, GetType(AssemblyCompanyAttribute)), AssemblyCompanyAttribute)
        parameterText = parameterText.Replace("@version@", System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString)

        'オブジェクト生成
        Me.mParameter = New DTMParameterSchema()
        Me.mParameter.Deserialize(parameterText)

        'variableList, variantList の作成
        mVariableList = New Dictionary(Of String, Fdt_DtmVariable)
        mVariantList = New Dictionary(Of String, Fdt_Variant)
        MakeList(mParameter.Variables.GroupInDtmVariables, mVariableList, mVariantList)


    End Sub

    ''' <summary>
    ''' Works like the parameterless Init but takes the document as XML text; SetParameter uses it
    ''' to parse incoming data into a separate instance. Any existing dictionaries are replaced, not
    ''' merged.
    ''' </summary>
    Public Sub Init(ByVal xmlText As String)
        ' Xml Documentを元にオブジェクト生成
        Me.mParameter = New DTMParameterSchema()
        Me.mParameter.Deserialize(xmlText)
        mVariableList = New Dictionary(Of String, Fdt_DtmVariable)
        mVariantList = New Dictionary(Of String, Fdt_Variant)

        'variableList, variantList の作成
        MakeList(mParameter.Variables.GroupInDtmVariables, mVariableList, mVariantList)
    End Sub

    Public Sub NotifyChanged()

        ' The whole document is serialized and sent only when the container implements IDtmEvents;
        ' other containers get no notification. mFdtInterfaceImpl must have been set through
        ' FdtInterface beforehand.
        If (TypeOf (mFdtInterfaceImpl.FdtContainer) Is IDtmEvents) Then
            Dim xmlText As String

            ' Xml Document 生成
            xmlText = mParameter.SerializeXdr

            ' events
            Dim fdtevent As IDtmEvents = CType(mFdtInterfaceImpl.FdtContainer, IDtmEvents)
            fdtevent.OnParameterChanged(mFdtInterfaceImpl.SystemTag, xmlText)
        End If
    End Sub


    ''' <summary>
    ''' The dictionary indexer throws KeyNotFoundException for a name that is not a variant; it does
    ''' not return Nothing.
    ''' </summary>
    Public Function GetValue(ByVal name As String) As Object
        Dim ret As Object
        Dim [variant] As Fdt_Variant = Me.mVariantList(name)
        Dim value As Object = [variant].ToValue()
        ret = value

        Return ret
    End Function

    ''' <summary>
    ''' Unknown names throw, as in GetValue. A value the variant rejects returns False after a modal
    ''' warning box, which blocks the calling thread until it is dismissed.
    ''' </summary>
    Public Function SetValue(ByVal name As String, ByVal value As Object) As Boolean
        Dim ret As Boolean
        Dim [variant] As Fdt_Variant = Me.mVariantList(name)
        ret = [variant].SetValue(value)
        If Not (ret) Then
            MsgBox(name & " パラメータ設定に失敗しました。", MsgBoxStyle.Exclamation, "開発者の方へ")
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Collects a variable's metadata into a new ParameterAttribute: name, descriptor, status,
    ''' numeric range bounds, the current unit and all selectable units, and access rights. For
    ''' variants it also collects the data type, byte length, display format and enumerated values.
    ''' </summary>
    Public Function GetParameterAttribute(ByVal name As String) As ParameterAttribute

        Dim ret As ParameterAttribute
        Dim variable As Fdt_DtmVariable = mVariableList(name)

        If variable Is Nothing Then
            Return Nothing
        End If
        ret = New ParameterAttribute()
        ret.Name = variable.name
        ret.Descriptor = variable.descriptor
        ret.Status = variable.statusFlag
        ' Only Fdt_NumberData entries count as bounds. When several ranges carry one, the last one
        ' read wins.
        For Each rangesItem As Fdt_Ranges In variable.Ranges
            For Each rangeItem As Fdt_Range In rangesItem.Range
                For Each obj In rangeItem.LowerRange.GroupInLowerRange
                    If (TypeOf (obj) Is Fdt_NumberData) Then
                        Dim numdata As Fdt_NumberData = obj
                        ret.LowerRange = numdata.number

                    End If
                Next
                For Each obj In rangeItem.UpperRange.GroupInUpperRange
                    If (TypeOf (obj) Is Fdt_NumberData) Then
                        Dim numdata As Fdt_NumberData = obj
                        ret.UpperRange = numdata.number
                    End If
                Next

            Next
        Next
        ' The unit is held as an enumerator. Unit gets the name of the selected entry, and
        ' UnitList maps every entry name to its index.
        For Each unit As Fdt_Unit In variable.Unit
            For Each OBJ In unit.GroupInUnit
                If (TypeOf (OBJ) Is Fdt_EnumeratorVariable) Then
                    Dim enumvariable As Fdt_EnumeratorVariable = OBJ
                    ret.Unit = enumvariable.Variable.EnumeratorEntry.name
                    For Each EnumeratorEntries As Fdt_EnumeratorEntries In enumvariable.EnumeratorEntries
                        For Each EnumeratorEntry As Fdt_EnumeratorEntry In EnumeratorEntries.EnumeratorEntry
                            ret.UnitList.Add(EnumeratorEntry.name, EnumeratorEntry.index)
                        Next
                    Next
                End If
            Next
        Next

        ' Access rights and variant details are filled in only when the variable has a Value.
        ' Otherwise Read, Write and the variant fields keep whatever the ParameterAttribute
        ' constructor gave them.
        If (variable.Value Is Nothing = False) Then
            ret.Read = variable.Value.readAccess
            ret.Write = variable.Value.writeAccess
            If Me.mVariantList.ContainsKey(name) Then
                Dim [variant] As Fdt_Variant = Me.mVariantList(name)
                ret.IsVariant = True
                ret.ValueType = [variant].dataType
                ret.ByteLength = CInt([variant].byteLength)
                ret.DisplayFormat = [variant].displayFormat

                If (TypeOf ([variant].GroupInVariant) Is Fdt_EnumeratorVariable) Then
                    Dim enumerator As Fdt_EnumeratorVariable = CType([variant].GroupInVariant(), Fdt_EnumeratorVariable)
                    For Each EnumeratorEntries As Fdt_EnumeratorEntries In enumerator.EnumeratorEntries
                        For Each EnumeratorEntry As Fdt_EnumeratorEntry In EnumeratorEntries.EnumeratorEntry
                            ret.ValueList.Add(EnumeratorEntry.name, EnumeratorEntry.index)
                        Next
                    Next
                End If
            End If
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Writes a ParameterAttribute back into the variable, in the same structure
    ''' GetParameterAttribute reads from. The variable's name is never changed.
    ''' </summary>
    Public Function SetParameterAttribute(ByVal name As String, ByVal attr As ParameterAttribute) As Boolean

        Dim variable As Fdt_DtmVariable = mVariableList(name)

        If variable Is Nothing Then
            Return False
        End If
        variable.descriptor = attr.Descriptor
        variable.statusFlag = attr.Status
        For Each rangesItem As Fdt_Ranges In variable.Ranges
            For Each rangeItem As Fdt_Range In rangesItem.Range
                For Each obj In rangeItem.LowerRange.GroupInLowerRange
                    ' A bound left as Nothing in attr keeps the stored number.
                    If (TypeOf (obj) Is Fdt_NumberData And (Not IsNothing(attr.LowerRange))) Then
                        Dim numdata As Fdt_NumberData = obj
                        numdata.number = attr.LowerRange
                    End If

                Next
                For Each obj In rangeItem.UpperRange.GroupInUpperRange
                    If (TypeOf (obj) Is Fdt_NumberData And (Not IsNothing(attr.UpperRange))) Then
                        Dim numdata As Fdt_NumberData = obj
                        numdata.number = attr.UpperRange
                    End If

                Next
            Next
        Next

        For Each unit As Fdt_Unit In variable.Unit
            For Each OBJ In unit.GroupInUnit
                If (TypeOf (OBJ) Is Fdt_EnumeratorVariable) Then
                    Dim enumvariable As Fdt_EnumeratorVariable = OBJ
                    enumvariable.Variable.EnumeratorEntry.name = attr.Unit
                    ' The unit name is always written, but its index only when UnitList contains
                    ' that name. A name outside the list therefore leaves the old index in place.
                    If (attr.UnitList.ContainsKey(attr.Unit) = True) Then
                        enumvariable.Variable.EnumeratorEntry.index = attr.UnitList(attr.Unit)
                    End If
                End If
            Next
        Next


        If (variable.Value Is Nothing = False) Then
            variable.Value.readAccess = attr.Read
            variable.Value.writeAccess = attr.Write

            If Me.mVariantList.ContainsKey(name) Then
                Dim [variant] As Fdt_Variant = Me.mVariantList(name)
                [variant].dataType = attr.ValueType
                ' CUInt throws OverflowException if ByteLength is negative.
                [variant].byteLength = CUInt(attr.ByteLength)
                [variant].displayFormat = attr.DisplayFormat
            End If
        End If
        Return True
    End Function

    '完全なXmlDocumentを返す
    Public Function GetXmlDocument() As String
        Dim xmlText As String
        ' Serializes the entire tree, not only a selected part, with the same SerializeXdr call
        ' that NotifyChanged uses.
        xmlText = mParameter.SerializeXdr
        Return xmlText
    End Function


    '設定を試みて失敗したときはFalse
    Public Function SetParameter(ByVal xpath As String, ByVal xmlText As String) As Boolean
        ' Returns True only when every selected value was applied. Values that pass their checks
        ' are written even when others fail, so a False result can leave a partial update.
        Dim result As Boolean = True
        SharedResource.trace.TraceEvent(TraceEventType.Verbose, 0, xmlText)

        Dim errors As IDictionary(Of String, String)
        ' The incoming XML is parsed into a separate instance, so its variants can be compared
        ' with this one's before anything is written here.
        Dim newParameters As New DtmParameter
        newParameters.FdtInterface = Me.mFdtInterfaceImpl
        newParameters.Init(xmlText)
        Dim newSpecificList As IDictionary(Of String, Fdt_Variant) = MakeSpecifiedList(xpath, newParameters.mParameter.Variables.GroupInDtmVariables)

        errors = New Dictionary(Of String, String)
        ' An xpath naming a group or variable that does not exist is reported under the xpath
        ' itself. The empty list then makes the loop below skip every key.
        If (newSpecificList Is Nothing) Then
            result = False
            errors.Add(xpath, "Incorrect name")
            newSpecificList = New Dictionary(Of String, Fdt_Variant)
        End If
        For Each key In newParameters.mVariantList.Keys
            Dim temp As Object
            Dim attr As ParameterAttribute
            Dim ret As Boolean

            If (newSpecificList.ContainsKey(key) = False) Then
                '不要なパラメータの設定は行わない
                Continue For
            End If

            ' A variant in the incoming document that this instance lacks is reported as an error;
            ' it is not silently ignored.
            If mVariantList.ContainsKey(key) = False Then
                'パラメータが存在しない
                result = False
                errors.Add(key, "Incorrect name")
                Continue For
            End If

            attr = Me.GetParameterAttribute(key)

            ' Read-only variables (Write = 0) are skipped and do not count as an error.
            If (attr Is Nothing) Or attr.Write = 0 Then
                'パラメータのアトリビュートが存在しない、またはWrite不可の場合'=ReadOnly、Show'
                Continue For
            End If
            temp = newParameters.mVariantList(key).ToValue
            ' The new value must have exactly the same runtime type as the current one. An Int32
            ' sent for a Double variant, for example, is rejected, not converted.
            If temp Is Nothing OrElse Not temp.GetType().Equals(Me.mVariantList(key).ToValue().GetType) Then
                ' パラメータの型が一致しない場合
                result = False
                errors.Add(key, "Value type miss match")
                Continue For

            End If

            ' Unchanged values are skipped, so they neither go through range checks nor cause a
            ' write.
            If mVariantList(key).ValueEquals(temp) Then
                '基となったXMLテンプレートの値とDTMParameterの値が一緒の場合処理するまでもないので
                Continue For
            End If
            If attr.ValueType = "byte" Or _
             attr.ValueType = "float" Or _
             attr.ValueType = "double" Or _
             attr.ValueType = "int" Or _
             attr.ValueType = "unsigned" Then
                ' Range checks apply only to the numeric data types listed, and a bound of 0 means
                ' no limit. With LowerRange 10, a value of 5 gives 10.CompareTo(5) = 1 and is
                ' rejected. With LowerRange 0, any value passes, so 0 cannot act as a real bound.
                If (Not (attr.LowerRange = 0) And attr.LowerRange.CompareTo(CType(temp, Decimal)) > 0) Then
                    result = False
                    errors.Add(key, "Under the limit value")
                    Continue For
                End If
                ' The upper bound follows the same rule. With UpperRange 100, a value of 150 gives
                ' a negative comparison and is rejected.
                If (Not (attr.UpperRange = 0) And attr.UpperRange.CompareTo(CType(temp, Decimal)) < 0) Then

                    result = False
                    errors.Add(key, "Over the limit value")

                    Continue For
                End If
            End If
            ' Only values that passed every earlier check reach this write; a rejection by the
            ' variant itself is still recorded as an error.
            ret = mVariantList(key).SetValue(temp)
            If (ret = False) Then

                result = False
                errors.Add(key, "Failed when value is written. ")
            End If
        Next
        ' The collected errors are joined into one message: a header, then one "key : reason" line
        ' each. The message goes to the container only if it implements IDtmEvents, and it is
        ' always traced as a warning along with the incoming XML.
        If Not (result) Then
            Dim errMessage As String = "Parameter setting is failed." & vbCr & vbCr
            For Each key In errors.Keys
                errMessage = errMessage & key & " : " & errors(key) & vbCr
            Next
            Dim fdtevent As IDtmEvents = TryCast(mFdtInterfaceImpl.FdtContainer, IDtmEvents)
            If (fdtevent IsNot Nothing) Then
                fdtevent.OnErrorMessage(mFdtInterfaceImpl.SystemTag, errMessage)
            End If
            'For debug
            SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, errMessage)
            SharedResource.trace.TraceEvent(TraceEventType.Verbose, 0, xmlText)
        End If

        Return result
    End Function

    Public Sub Upload(ByVal invokeId As String, ByVal xpath As Object)

    End Sub

    Public Sub Download(ByVal invokeId As String, ByVal xpath As Object)


    End Sub

End Class
