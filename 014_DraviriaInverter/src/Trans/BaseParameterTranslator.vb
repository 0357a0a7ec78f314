' Carries parameter values from a source inverter's parameter set to a destination set, using a
' translation table chosen by the two device names. The constructor makes its own destination
' INVInfoClass, filled from the caller's through DataCopy, and all later writes go to it. Init
' sets three ids that both conversion passes skip. Convert runs the table rules and handles each
' first rule's destination loop members first; DefaultConvert gives default values to parameters
' that have no rules. Finished ids and per-id quality persist until the Clear methods reset them.
Imports Draviria.MotorProgrammingInfo

Namespace Trans

<System.Runtime.InteropServices.ComVisible(False)> _
Partial Friend Class BaseParameterTranslator

    ''' <summary>
    ''' Source Device parameters.
    ''' </summary>
    Protected mSrcParameter As INVInfoClass

    ''' <summary>
    ''' Destination Device parameters.
    ''' </summary>
    Protected mDstParameter As INVInfoClass

    ''' <summary>
    ''' Paramtor converting info.
    ''' </summary>
    Protected mTransTable As TranslationFile

    ''' <summary>
    ''' Converted and not converted flag list.
    ''' </summary>
    Protected mConvertStatus As IDictionary(Of String, TransItem.QualityLevel) = New Dictionary(Of String, TransItem.QualityLevel)

    ''' <summary>
    ''' Source and Destination Parameter id merged list.
    ''' </summary>
    Protected mMergedParameterList As New List(Of String)

    ''' <summary>
    ''' translated inverter region capacity and volatage id.
    ''' </summary>
    Protected mTranslatedInvRegionID As String
    ''' <summary>
    ''' Together with mTranslatedInvRegionID, these ids are skipped by Convert and DefaultConvert.
    ''' They stay Nothing until Init assigns them.
    ''' </summary>
    Protected mTranslatedInvCapacityID As String
    Protected mTranslatedInvVoltageID As String

    ''' <summary>
    ''' ConvertOneParameter sends out-of-range messages through this only when both it and
    ''' mFdtInterfaceImpl are set.
    ''' </summary>
    Protected mDtmEvents As Jigfdt.Fdt100.IDtmEvents

    ''' <summary>
    ''' Maps each finished destination id to its destination ParamInfo index. Convert skips loop
    ''' members found here, and DefaultConvert adds the ids it sets. Entries persist across calls
    ''' until ClearConvertedParameters.
    ''' </summary>
    Protected mConvertedParameters As New Dictionary(Of String, Integer)


    ''' <summary>
    ''' tablecount goes straight to TranslationFile, together with the source and destination device
    ''' names.
    ''' </summary>
    Protected Sub New(ByVal fdtInterface As FdtInterfaceImpl, _
                      ByVal source As INVInfoClass, _
                      ByVal destination As INVInfoClass, _
                      ByVal tablecount As Integer)
        mFdtInterfaceImpl = fdtInterface

        If mFdtInterfaceImpl Is Nothing Then
            mDtmEvents = Nothing
        End If

        mSrcParameter = source
        ' The destination is a new INVInfoClass filled by DataCopy, so conversions write into this
        ' object, which callers read back through DestinationParameter.
        mDstParameter = New INVInfoClass(fdtInterface)
        mDstParameter.DataCopy(destination)

        ' When the table is not valid, the constructor ends here, and Convert and DefaultConvert
        ' later return False at once.
        mTransTable = New TranslationFile(mSrcParameter.DeviceName, mDstParameter.DeviceName, tablecount)
        If mTransTable.Valid = False Then
            Exit Sub
        End If

    End Sub

    Friend ReadOnly Property SourceParameter() As Draviria.Inverter.INVInfoClass
        Get
            Return mSrcParameter
        End Get
    End Property

    ''' <summary>
    ''' This is the default property, so translator(id) reads a source entry. An unknown id yields a
    ''' newly created ParamInfoTbl instead of an exception.
    ''' </summary>
    Default Friend ReadOnly Property SourceParameterItem(ByVal id As String) As INVInfoClass.ParamInfoTbl
        Get
            Dim srcIndex As Integer

            SourceParameterItem = New INVInfoClass.ParamInfoTbl

            srcIndex = mSrcParameter.GetParamInfoIndex(id)
            If srcIndex >= 0 Then
                SourceParameterItem = mSrcParameter.INVInfo.ParamInfo(srcIndex)
            End If

        End Get
    End Property

    Friend ReadOnly Property DestinationParameter() As Draviria.Inverter.INVInfoClass
        Get
            Return mDstParameter
        End Get
    End Property

    ''' <summary>
    ''' Performs the same lookup against the destination copy and returns a new empty ParamInfoTbl
    ''' when the id is absent.
    ''' </summary>
    Friend ReadOnly Property DestinationParameterItem(ByVal id As String) As INVInfoClass.ParamInfoTbl
        Get
            Dim m As Integer

            DestinationParameterItem = New INVInfoClass.ParamInfoTbl

            m = mDstParameter.GetParamInfoIndex(id)
            If m >= 0 Then
                DestinationParameterItem = mDstParameter.INVInfo.ParamInfo(m)
            End If

        End Get
    End Property

    ''' <summary>
    ''' Returns the live dictionary, so a reference kept by the caller also reflects later
    ''' conversions and ClearConvertStatus.
    ''' </summary>
    Friend ReadOnly Property Quality() As IDictionary(Of String, TransItem.QualityLevel)
        Get
            Return mConvertStatus
        End Get
    End Property

    ''' <summary>
    ''' Returns the current list object. Marged assigns a new list, so a reference taken before
    ''' Marged keeps the old contents.
    ''' </summary>
    Friend ReadOnly Property MergedParameterList() As IList(Of String)
        Get
            Return mMergedParameterList
        End Get
    End Property

    Public ReadOnly Property TrunsTable() As TranslationFile
        Get
            Return mTransTable
        End Get
    End Property

    ''' <summary>
    ''' Convert and DefaultConvert compare every parameter identifier against these three values and
    ''' skip any match.
    ''' </summary>
    Friend Sub Init(ByVal sTranslatedInvRegionID As String, ByVal sTranslatedInvCapacityID As String, ByVal sTranslatedInvVoltageID As String)
        mTranslatedInvRegionID = sTranslatedInvRegionID
        mTranslatedInvCapacityID = sTranslatedInvCapacityID
        mTranslatedInvVoltageID = sTranslatedInvVoltageID
    End Sub

    ''' <summary>
    ''' Builds one id list from the source ids in their key order. Each destination id that is not
    ''' already present is inserted right after the last shared or inserted id met so far in
    ''' destination order. Example: source [A, C] and destination [A, B, C, D] give [A, B, C, D].
    ''' </summary>
    Friend Sub Marged()

        Dim id As String
        ' The anchor starts at 0, so a destination-only id met before any shared id goes in after
        ' the first source id. For example, source [B] with destination [A, B] gives [B, A].
        Dim lastindex As Integer = 0
        Dim i As Integer

        ' Starts from the source keys in the dictionary's enumeration order.
        mMergedParameterList = New List(Of String)(mSrcParameter.Parameters.Keys)

        For Each id In mDstParameter.Parameters.Keys

            If mMergedParameterList.Contains(id) Then
                ' A shared id moves the anchor to its position in the merged list, so the
                ' destination-only ids that follow it are placed after it.
                lastindex = mMergedParameterList.IndexOf(id)
            Else

                For i = lastindex + 1 To mMergedParameterList.Count - 1
                    If String.Compare(id, mMergedParameterList(i), False, System.Globalization.CultureInfo.InvariantCulture) <= 0 AndAlso _
                       (i + 1 >= mMergedParameterList.Count OrElse String.Compare(id, mMergedParameterList(i + 1), False, System.Globalization.CultureInfo.InvariantCulture) <= 0) AndAlso _
                       (i + 2 >= mMergedParameterList.Count OrElse String.Compare(id, mMergedParameterList(i + 2), False, System.Globalization.CultureInfo.InvariantCulture) <= 0) AndAlso _
                       (i + 3 >= mMergedParameterList.Count OrElse String.Compare(id, mMergedParameterList(i + 3), False, System.Globalization.CultureInfo.InvariantCulture) <= 0) AndAlso _
                       (i + 4 >= mMergedParameterList.Count OrElse String.Compare(id, mMergedParameterList(i + 4), False, System.Globalization.CultureInfo.InvariantCulture) <= 0) AndAlso _
                       (i + 5 >= mMergedParameterList.Count OrElse String.Compare(id, mMergedParameterList(i + 5), False, System.Globalization.CultureInfo.InvariantCulture) <= 0) Then
                        Exit For
                    End If
                Next
                ' Inserting after the anchor and then advancing it keeps a run of destination-only
                ' ids in destination order. For example, source [A, C] with destination [A, X, Y]
                ' gives [A, X, C] and then [A, X, Y, C].
                mMergedParameterList.Insert(lastindex + 1, id)
                lastindex = lastindex + 1
            End If

        Next
    End Sub

    ''' <summary>
    ''' Walks sortedParams in the given order. It returns False only when the table is invalid and
    ''' otherwise returns True, even if nothing changed. When referdSrcParams is not Nothing, it
    ''' collects the source ids that fed a recorded conversion. When flagEnableConvertDutyMode is
    ''' False, the destination's first ModeSelect id is left alone.
    ''' </summary>
    Friend Function Convert(ByVal sortedParams() As INVInfoClass.ParamInfoTbl, ByRef referdSrcParams As Dictionary(Of String, Integer), ByVal flagEnableConvertDutyMode As Boolean) As Boolean

        Dim availableDstParamIds As List(Of String)
        Dim convertMethods As IList(Of TransItem)
        Dim p As INVInfoClass.ParamInfoTbl
        Dim id As String
        Dim dstIndex As Integer
        Dim methods As IList(Of TransItem)

        If mTransTable.Valid = False Then
            Return False
        End If

        For Each p In sortedParams
            ' Or evaluates all three comparisons. In VB, Nothing compares equal to an empty
            ' string, so before Init an empty identifier would also be skipped here.
            If p.Identifier = mTranslatedInvRegionID Or p.Identifier = mTranslatedInvCapacityID Or p.Identifier = mTranslatedInvVoltageID Then
                Continue For
            End If

            ' The ModeSelect checks use AndAlso, so an absent or empty ModeSelect array is never
            ' indexed.
            If flagEnableConvertDutyMode = False AndAlso IsNothing(mDstParameter.INVInfo.ModeSelect) = False AndAlso mDstParameter.INVInfo.ModeSelect.Length > 0 AndAlso p.Identifier = mDstParameter.INVInfo.ModeSelect(0) Then
                Continue For
            End If

            convertMethods = mTransTable.GetTransMethods(p.Identifier)
            ' An id with no rules is left untouched by Convert; DefaultConvert handles such ids.
            If convertMethods Is Nothing OrElse convertMethods.Count = 0 Then

            Else
                ' Destination ids grouped with the first rule's ParID1 are processed before the
                ' rule itself. Each is handled with forceToNoLimitFlag True, so an out-of-range
                ' value stays as written and no message is raised. Ids already in
                ' mConvertedParameters are skipped, and this loop does not add the members it
                ' handles.
                availableDstParamIds = mDstParameter.GetLoopMembers(convertMethods.Item(0).ParID1)
                For Each id In availableDstParamIds
                    If Not mConvertedParameters.ContainsKey(id) Then
                        methods = mTransTable.GetTransMethods(id)
                        If methods Is Nothing OrElse methods.Count = 0 Then
                            dstIndex = mDstParameter.GetParamInfoIndex(id)
                            If dstIndex >= 0 Then
                                ' A loop member without rules gets its default only when it is
                                ' both visible and writable in the destination.
                                If mDstParameter.GetVisible(dstIndex) = False Or mDstParameter.INVInfo.ParamInfo(dstIndex).Write = False Then
                                    ' ignore
                                Else
                                    DefaultConvertOneParameter(id, True)
                                End If
                            End If
                        Else
                            ConvertOneParameter(methods, True)
                        End If
                    End If
                Next

                ' The first rule's ParID1 is recorded, with its destination index, only when at
                ' least one rule wrote a value. Later calls and loops then skip it.
                If ConvertOneParameter(convertMethods, False) AndAlso Not mConvertedParameters.ContainsKey(convertMethods.Item(0).ParID1) Then
                    mConvertedParameters.Add(String.Copy(convertMethods.Item(0).ParID1), mDstParameter.GetParamInfoIndex(convertMethods.Item(0).ParID1))

                    ' The first rule's ParID2 is recorded once, with its value from the source
                    ' Parameters dictionary, and only if the source has that id.
                    If Not referdSrcParams Is Nothing AndAlso (Not referdSrcParams.ContainsKey(convertMethods.Item(0).ParID2) And mSrcParameter.Parameters.ContainsKey(convertMethods.Item(0).ParID2)) Then
                        referdSrcParams.Add(convertMethods.Item(0).ParID2, mSrcParameter.Parameters.Item(convertMethods.Item(0).ParID2))
                    End If
                End If
            End If

        Next

        Return True

    End Function

    ''' <summary>
    ''' Covers ids that have no table rules. Each one present in the destination, visible there and
    ''' writable according to p itself gets the destination default and is recorded in
    ''' mConvertedParameters. Ids with rules are left for Convert. Unlike Convert, this always skips
    ''' the first ModeSelect id.
    ''' </summary>
    Friend Function DefaultConvert(ByVal sortedParams() As INVInfoClass.ParamInfoTbl) As Boolean
        Dim methods As IList(Of TransItem)
        Dim p As INVInfoClass.ParamInfoTbl
        Dim dstIndex As Integer

        If mTransTable.Valid = False Then
            Return False
        End If

        For Each p In sortedParams
            If p.Identifier = mTranslatedInvRegionID Or p.Identifier = mTranslatedInvCapacityID Or p.Identifier = mTranslatedInvVoltageID Then
                Continue For
            End If

            If IsNothing(mDstParameter.INVInfo.ModeSelect) = False AndAlso mDstParameter.INVInfo.ModeSelect.Length > 0 AndAlso p.Identifier = mDstParameter.INVInfo.ModeSelect(0) Then
                Continue For
            End If

            dstIndex = mDstParameter.GetParamInfoIndex(p.Identifier)
            If dstIndex >= 0 Then
                If mDstParameter.GetVisible(dstIndex) = False Or p.Write = False Then
                    ' ignore
                Else
                    methods = mTransTable.GetTransMethods(p.Identifier)
                    If methods Is Nothing OrElse methods.Count <= 0 Then

                        DefaultConvertOneParameter(p.Identifier, False)
                        If Not mConvertedParameters.ContainsKey(p.Identifier) Then
                            mConvertedParameters.Add(String.Copy(p.Identifier), mDstParameter.GetParamInfoIndex(p.Identifier))
                        End If
                    End If
                End If

            End If

        Next
        Return True
    End Function

    ''' <summary>
    ''' Each value is an index into the source ParamInfo array. Ids are processed in List.Sort
    ''' order, and a Nothing dictionary does nothing.
    ''' </summary>
    Friend Sub AddRecNonReferdSourceParameters(ByVal nonReferdSrcParams As Dictionary(Of String, Integer))

        Dim sortedNonReferdSrcParams As List(Of String)
        Dim id As String
        Dim otherTransItem As TransItem

        If Not nonReferdSrcParams Is Nothing Then
            sortedNonReferdSrcParams = New List(Of String)(nonReferdSrcParams.Keys)
            sortedNonReferdSrcParams.Sort()
            For Each id In sortedNonReferdSrcParams
                ' Indices outside 0 to Length-1 are skipped; with 5 source entries, for example,
                ' index 5 is ignored. The ElseIf reads ParamInfo only after this range test has
                ' passed.
                If nonReferdSrcParams.Item(id) < 0 Or mSrcParameter.INVInfo.ParamInfo.Length <= nonReferdSrcParams.Item(id) Then
                    ' ignore
                ElseIf mSrcParameter.GetVisible(nonReferdSrcParams.Item(id)) = False Or mSrcParameter.INVInfo.ParamInfo(nonReferdSrcParams.Item(id)).Write = False Then
                    ' ignore
                Else
                    ' The new item carries only the source id, as ParID2, with ParID1 and FixVal2
                    ' empty, and is passed to mTransTable.AddTransItem.
                    otherTransItem = New TransItem
                    otherTransItem.ParID1 = ""
                    otherTransItem.ParID2 = id
                    otherTransItem.FixVal2 = ""
                    mTransTable.AddTransItem(otherTransItem)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Call this before a fresh conversion run. Otherwise ids left here are skipped as loop members
    ''' and are not recorded again.
    ''' </summary>
    Friend Sub ClearConvertedParameters()
        mConvertedParameters.Clear()
    End Sub

    ''' <summary>
    ''' Empties the dictionary exposed by Quality while keeping the same object.
    ''' </summary>
    Friend Sub ClearConvertStatus()
        mConvertStatus.Clear()
    End Sub

#Region "Algolism"
    ''' <summary>
    ''' These Friend wrappers let other code in the assembly run the Protected single-parameter
    ''' routines.
    ''' </summary>
    Friend Function ConvertOneParameterFriend(ByVal methods As IList(Of TransItem), ByVal forceToNoLimitFlag As Boolean) As Boolean
        Return ConvertOneParameter(methods, forceToNoLimitFlag)
    End Function

    Friend Function DefaultConvertOneParameterFriend(ByVal id As String, ByVal forceToNoLimitFlag As Boolean) As Boolean
        Return DefaultConvertOneParameter(id, forceToNoLimitFlag)
    End Function


    ''' <summary>
    ''' Applies every rule in methods to the destination copy. It returns True when at least one
    ''' rule wrote a value and recorded its quality. A rule is skipped when its source id is unknown
    ''' (logged through SharedResource.trace) or when Valid is False. Only NoConvert and Fix rules
    ''' write a value; the other method types are passed over.
    ''' </summary>
    Protected Function ConvertOneParameter(ByVal methods As IList(Of TransItem), ByVal forceToNoLimitFlag As Boolean) As Boolean
        Dim copyFlag As Boolean

        copyFlag = False

        For classindex As Integer = 0 To methods.Count - 1
            Dim parameterIndex1 As Integer = mDstParameter.GetParamInfoIndex(methods(classindex).ParID1)
            Dim parameterIndex2 As Integer = mSrcParameter.GetParamInfoIndex(methods(classindex).ParID2)
            Dim messagestr As String = String.Empty

            ' Getting index of dst param and src param..
            If parameterIndex2 < 0 Then
                SharedResource.trace.TraceEvent(TraceEventType.[Error], 0, "File error(method) in ParameterTranslator.Convert() at " & methods(classindex).ParID2)
                Continue For
            End If

            ' Check valid flag
            ' If false, not convert this parameter.
            If methods(classindex).Valid = False Then
                Continue For
            End If
            
            ' Execute convert actions
            ' NoConvert, Fix, Linear, Special, Script.
            Select Case methods(classindex).Method
                Case TransItem.MethodType.NoConvert
                    mDstParameter.INVInfo.ParamInfo(parameterIndex1).UserValue = mSrcParameter.INVInfo.ParamInfo(parameterIndex2).UserValue
                Case TransItem.MethodType.Fix
                    ' Fix rules act as a lookup table. A rule applies only when its FixVal2,
                    ' parsed with the invariant culture, equals the source value, and it then
                    ' writes FixVal1. For example, with rules (FixVal2 "0", FixVal1 "1") and ("1",
                    ' "3"), a source value of 1 gives 3. A FixVal2 of "*" skips the rule.
                    If methods(classindex).FixVal2 = "*" Then Continue For
                    If Double.Parse(methods(classindex).FixVal2, System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture) _
                        <> mSrcParameter.INVInfo.ParamInfo(parameterIndex2).UserValue Then Continue For
                    mDstParameter.INVInfo.ParamInfo(parameterIndex1).UserValue = Double.Parse(methods(classindex).FixVal1, System.Globalization.CultureInfo.InvariantCulture)
                Case TransItem.MethodType.Linear
                    Continue For
                Case TransItem.MethodType.Special
                    Dim f As String = ""
                    Dim a As String = ""
                    If methods(classindex).Func = "*" Then Continue For
                    f = methods(classindex).Func

                    If methods(classindex).FuncArg = "*" Then Continue For
                    a = methods(classindex).FuncArg

                    Continue For
                Case TransItem.MethodType.Script
                    Continue For
                Case Else
                    Continue For
            End Select

            'do not complete ＰNumber rounding processing now
            Dim thisQuality As TransItem.QualityLevel = methods(classindex).Quality
            Dim cvtvalueSave As Double
            cvtvalueSave = mDstParameter.INVInfo.ParamInfo(parameterIndex1).UserValue

            Dim defval As Double = mDstParameter.GetDefValue_EX(parameterIndex1, mDstParameter.INVInfo.ParamInfo(parameterIndex1).DefValue)
            Dim minval As Double = mDstParameter.GetMinValue_EX(parameterIndex1, mDstParameter.INVInfo.ParamInfo(parameterIndex1).DefValue)
            Dim maxval As Double = mDstParameter.GetMaxValue_EX(parameterIndex1, mDstParameter.INVInfo.ParamInfo(parameterIndex1).DefValue)

            ' Validate converted values.
            If mDstParameter.INVInfo.ParamInfo(parameterIndex1).ValidateValue(cvtvalueSave) = False Then
                Dim applyLimitType As TransItem.LimitType
                ' forceToNoLimitFlag overrides the rule's Limit, so loop members from Convert keep
                ' their out-of-range value and produce no message.
                If forceToNoLimitFlag Then
                    applyLimitType = TransItem.LimitType.NoLimit
                Else
                    applyLimitType = methods(classindex).Limit
                End If
                ' output error message.
                Select Case applyLimitType
                    Case TransItem.LimitType.NoLimit
                        thisQuality = DirectCast(Math.Max(DirectCast(thisQuality, Integer), DirectCast(TransItem.QualityLevel.UnSupported, Integer)), TransItem.QualityLevel)
                        If forceToNoLimitFlag Then Exit Select
                        messagestr = String.Format(My.Resources.Strings.ParametorTranslatorOutOfRangeA, methods(classindex).ParID2, methods(classindex).ParID1)
                    Case TransItem.LimitType.Limit
                        ' Limit clamps to the destination MinValue or MaxValue, depending on which
                        ' side was crossed. For example, 120 with a range of 0 to 100 becomes 100.
                        If cvtvalueSave < mDstParameter.INVInfo.ParamInfo(parameterIndex1).MinValue Then
                            mDstParameter.INVInfo.ParamInfo(parameterIndex1).UserValue = mDstParameter.INVInfo.ParamInfo(parameterIndex1).MinValue
                        ElseIf cvtvalueSave > mDstParameter.INVInfo.ParamInfo(parameterIndex1).MaxValue Then
                            mDstParameter.INVInfo.ParamInfo(parameterIndex1).UserValue = mDstParameter.INVInfo.ParamInfo(parameterIndex1).MaxValue
                        End If
                        thisQuality = DirectCast(Math.Max(DirectCast(thisQuality, Integer), DirectCast(TransItem.QualityLevel.Warning, Integer)), TransItem.QualityLevel)
                        messagestr = String.Format(My.Resources.Strings.ParametorTranslatorOutOfRangeB, methods(classindex).ParID2, methods(classindex).ParID1)
                    Case TransItem.LimitType.SetDefault
                        ' SetDefault replaces the value with the destination DefaultValue.
                        mDstParameter.INVInfo.ParamInfo(parameterIndex1).UserValue = mDstParameter.INVInfo.ParamInfo(parameterIndex1).DefaultValue
                        thisQuality = DirectCast(Math.Max(DirectCast(thisQuality, Integer), DirectCast(TransItem.QualityLevel.Warning, Integer)), TransItem.QualityLevel)
                        messagestr = String.Format(My.Resources.Strings.ParametorTranslatorOutOfRangeC, methods(classindex).ParID2, methods(classindex).ParID1)
                    Case Else
                        thisQuality = DirectCast(Math.Max(DirectCast(thisQuality, Integer), DirectCast(TransItem.QualityLevel.UnSupported, Integer)), TransItem.QualityLevel)
                        messagestr = String.Format(My.Resources.Strings.ParametorTranslatorOutOfRangeA, methods(classindex).ParID2, methods(classindex).ParID1)
                        ' For any other limit type, the rule ends here: no message is sent, no
                        ' quality is recorded and it does not count as a write.
                        Continue For
                End Select
          
            Else
                messagestr = String.Empty
            End If

            ' Output dialog massages.
            If messagestr <> String.Empty AndAlso mFdtInterfaceImpl IsNot Nothing AndAlso mDtmEvents IsNot Nothing Then
                mDtmEvents.OnErrorMessage(mFdtInterfaceImpl.SystemTag, messagestr)
            End If
            ' Register Quality.
            If mConvertStatus.ContainsKey(methods(classindex).ParID1) Then
                mConvertStatus(methods(classindex).ParID1) = thisQuality
            Else
                mConvertStatus.Add(methods(classindex).ParID1, thisQuality)
            End If

            mDstParameter.ChangeValueRelationID(mDstParameter.INVInfo.ParamInfo(parameterIndex1).RelationID)

            copyFlag = True
        Next

        Return copyFlag

    End Function

    ''' <summary>
    ''' Returns False only when the id is absent from the destination. Otherwise it writes the value
    ''' from GetDefValue_EX and passes the parameter's RelationID to ChangeValueRelationID, as
    ''' ConvertOneParameter does after a write. No quality entry is recorded for these ids.
    ''' </summary>
    Protected Function DefaultConvertOneParameter(ByVal id As String, ByVal forceToNoLimitFlag As Boolean) As Boolean

        Dim dstIndex As Integer = mDstParameter.GetParamInfoIndex(id)
        If dstIndex < 0 Then
            Return False
        End If

        mDstParameter.INVInfo.ParamInfo(dstIndex).UserValue = mDstParameter.GetDefValue_EX(dstIndex, mDstParameter.INVInfo.ParamInfo(dstIndex).DefValue)
        mDstParameter.GetMinValue_EX(dstIndex, mDstParameter.INVInfo.ParamInfo(dstIndex).DefValue)
        mDstParameter.GetMaxValue_EX(dstIndex, mDstParameter.INVInfo.ParamInfo(dstIndex).DefValue)
        mDstParameter.ChangeValueRelationID(mDstParameter.INVInfo.ParamInfo(dstIndex).RelationID)

        Return True

    End Function

#End Region

End Class

End Namespace
