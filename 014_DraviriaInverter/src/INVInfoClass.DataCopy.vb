' Copies the full inverter description held by another INVInfoClass instance into this one.
' DataCopy first takes the whole INVInfo value from the source. It then goes through the array
' fields it names: the top-level lists, every ParamInfo entry, and the parts arrays nested inside
' that entry's condition-part arrays. Each one is reallocated with ReDim at the source's length
' and refilled element by element, and source arrays that are Nothing are skipped. Afterwards the
' remaining scalar members and DeviceName are copied, MakeDictionary is run on the filled-in
' state, and the relations dictionary is rebuilt together with topPriorityLevel.
Imports Draviria.Inverter.Constants
Imports PdnParser.PdnParser
Imports Jigfdt.FDT

Partial Public Class INVInfoClass

#Region "別インスタンスへの代入"
    ''' <summary>
    ''' Overwrites this instance's description with cpInvInfo's rather than merging the two. Each
    ''' array handled here is replaced by ReDim without Preserve, so its previous contents are
    ''' discarded. cpInvInfo is dereferenced unconditionally on the first assignment, so passing
    ''' Nothing raises a NullReferenceException before any member of this instance has changed.
    ''' </summary>
    Public Sub DataCopy(ByVal cpInvInfo As Draviria.Inverter.INVInfoClass)

        ' Index for the top-level arrays and for the ParamInfo entries. Every top-level For loop
        ' reuses it, which is fine because each For statement resets it to 0 before reading it.
        Dim cnt As Integer
        ' j walks an array held inside one ParamInfo entry, and k walks the parts array held
        ' inside one condition-part element. Together with cnt this gives the three nesting levels
        ' the copy needs.
        Dim j, k As Integer

        ' The whole INVInfo value is taken first, so any member not handled below keeps the
        ' source's value from this assignment. This also covers arrays that are Nothing in the
        ' source. The blocks that follow then replace the listed array fields with newly allocated
        ' arrays.
        INVInfo = cpInvInfo.INVInfo
        INVInfo.InvClassSub = cpInvInfo.INVInfo.InvClassSub

        'パラメータ構成情報（モデルフォルダ内xmlから）
        If Not IsNothing(cpInvInfo.INVInfo.ModeSelect) Then
            ' ReDim's argument is an upper bound, so Length - 1 reproduces the source length. For
            ' example, a 3-element source gives ReDim(2) and indexes 0 to 2. A zero-length source
            ' gives ReDim(-1), which is an empty array, and the loop 0 To -1 then runs no times.
            ReDim INVInfo.ModeSelect(cpInvInfo.INVInfo.ModeSelect.Length - 1)
            For cnt = 0 To INVInfo.ModeSelect.Length - 1
                ' Plain element assignment: value-type elements are copied outright, while
                ' elements of a class type would leave both arrays holding the same object.
                INVInfo.ModeSelect(cnt) = cpInvInfo.INVInfo.ModeSelect(cnt)
            Next
        End If

        ' Same length-preserving reallocation as ModeSelect. When the source's InvTypeList is
        ' Nothing the whole block is skipped, and the field keeps what the whole-value assignment
        ' at the top gave it.
        If Not IsNothing(cpInvInfo.INVInfo.InvTypeList) Then
            ReDim INVInfo.InvTypeList(cpInvInfo.INVInfo.InvTypeList.Length - 1)
            For cnt = 0 To INVInfo.InvTypeList.Length - 1
                INVInfo.InvTypeList(cnt) = cpInvInfo.INVInfo.InvTypeList(cnt)
            Next
        End If

        ' PowerList and PowerListCmb are copied independently, each at its own source length.
        ' Whatever correspondence the source keeps between the two arrays is therefore reproduced
        ' index for index.
        If Not IsNothing(cpInvInfo.INVInfo.PowerList) Then
            ReDim INVInfo.PowerList(cpInvInfo.INVInfo.PowerList.Length - 1)
            For cnt = 0 To INVInfo.PowerList.Length - 1
                INVInfo.PowerList(cnt) = cpInvInfo.INVInfo.PowerList(cnt)
            Next
        End If

        If Not IsNothing(cpInvInfo.INVInfo.PowerListCmb) Then
            ReDim INVInfo.PowerListCmb(cpInvInfo.INVInfo.PowerListCmb.Length - 1)
            For cnt = 0 To INVInfo.PowerListCmb.Length - 1
                INVInfo.PowerListCmb(cnt) = cpInvInfo.INVInfo.PowerListCmb(cnt)
            Next
        End If

        ' VoltageList and VoltageListCmb follow the same independent copy as the power lists, each
        ' sized from its own source array.
        If Not IsNothing(cpInvInfo.INVInfo.VoltageList) Then
            ReDim INVInfo.VoltageList(cpInvInfo.INVInfo.VoltageList.Length - 1)
            For cnt = 0 To INVInfo.VoltageList.Length - 1
                INVInfo.VoltageList(cnt) = cpInvInfo.INVInfo.VoltageList(cnt)
            Next
        End If

        If Not IsNothing(cpInvInfo.INVInfo.VoltageListCmb) Then
            ReDim INVInfo.VoltageListCmb(cpInvInfo.INVInfo.VoltageListCmb.Length - 1)
            For cnt = 0 To INVInfo.VoltageListCmb.Length - 1
                INVInfo.VoltageListCmb(cnt) = cpInvInfo.INVInfo.VoltageListCmb(cnt)
            Next
        End If

        ' SortCodeList is the last flat list before ParamInfo, whose entries need the deeper
        ' per-field copy below.
        If Not IsNothing(cpInvInfo.INVInfo.SortCodeList) Then
            ReDim INVInfo.SortCodeList(cpInvInfo.INVInfo.SortCodeList.Length - 1)
            For cnt = 0 To INVInfo.SortCodeList.Length - 1
                INVInfo.SortCodeList(cnt) = cpInvInfo.INVInfo.SortCodeList(cnt)
            Next
        End If

        ' ParamInfo is copied in two stages per entry. First the whole entry is copied, then each
        ' array field inside it is reallocated and refilled from the matching source entry.
        If Not IsNothing(cpInvInfo.INVInfo.ParamInfo) Then
            ReDim INVInfo.ParamInfo(cpInvInfo.INVInfo.ParamInfo.Length - 1)
            For cnt = 0 To INVInfo.ParamInfo.Length - 1
                ' This entry assignment must come before the inner ReDims. If the whole entry were
                ' assigned afterwards, it would overwrite the new inner arrays and put the source
                ' entry's array references back into this entry.
                INVInfo.ParamInfo(cnt) = cpInvInfo.INVInfo.ParamInfo(cnt)

                If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).TripPointToAddress) Then
                    ' ReDim here resizes the field inside this element, replacing the array
                    ' reference the element received from the entry copy just above.
                    ReDim INVInfo.ParamInfo(cnt).TripPointToAddress(cpInvInfo.INVInfo.ParamInfo(cnt).TripPointToAddress.Length - 1)
                    For j = 0 To INVInfo.ParamInfo(cnt).TripPointToAddress.Length - 1
                        INVInfo.ParamInfo(cnt).TripPointToAddress(j) = cpInvInfo.INVInfo.ParamInfo(cnt).TripPointToAddress(j)
                    Next
                End If

                ' TripPointToRegisterNo is copied separately from TripPointToAddress, each at its
                ' own source length, so entries where the two lengths differ keep that difference.
                If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).TripPointToRegisterNo) Then
                    ReDim INVInfo.ParamInfo(cnt).TripPointToRegisterNo(cpInvInfo.INVInfo.ParamInfo(cnt).TripPointToRegisterNo.Length - 1)
                    For j = 0 To INVInfo.ParamInfo(cnt).TripPointToRegisterNo.Length - 1
                        INVInfo.ParamInfo(cnt).TripPointToRegisterNo(j) = cpInvInfo.INVInfo.ParamInfo(cnt).TripPointToRegisterNo(j)
                    Next
                End If

                ' Each condition array has a matching ...Part array. The Part array is copied one
                ' level deeper, because each of its elements carries its own parts array.
                If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).DecimalPlacesCondition) Then
                    ReDim INVInfo.ParamInfo(cnt).DecimalPlacesCondition(cpInvInfo.INVInfo.ParamInfo(cnt).DecimalPlacesCondition.Length - 1)
                    For j = 0 To INVInfo.ParamInfo(cnt).DecimalPlacesCondition.Length - 1
                        INVInfo.ParamInfo(cnt).DecimalPlacesCondition(j) = cpInvInfo.INVInfo.ParamInfo(cnt).DecimalPlacesCondition(j)
                    Next
                End If
                If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).DecimalPlacesConditionPart) Then
                    ReDim INVInfo.ParamInfo(cnt).DecimalPlacesConditionPart(cpInvInfo.INVInfo.ParamInfo(cnt).DecimalPlacesConditionPart.Length - 1)
                    For j = 0 To INVInfo.ParamInfo(cnt).DecimalPlacesConditionPart.Length - 1
                        ' As with the ParamInfo entry, this element is assigned before its parts
                        ' array is reallocated, so the element copy cannot overwrite the new parts
                        ' array.
                        INVInfo.ParamInfo(cnt).DecimalPlacesConditionPart(j) = cpInvInfo.INVInfo.ParamInfo(cnt).DecimalPlacesConditionPart(j)
                        If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).DecimalPlacesConditionPart(j).parts) Then
                            ' Example: an entry with two DecimalPlacesConditionPart elements whose
                            ' parts hold 4 and 0 items ends up with parts arrays of length 4 and
                            ' 0. An element whose parts is Nothing in the source keeps whatever
                            ' the element assignment gave it.
                            ReDim INVInfo.ParamInfo(cnt).DecimalPlacesConditionPart(j).parts(cpInvInfo.INVInfo.ParamInfo(cnt).DecimalPlacesConditionPart(j).parts.Length - 1)
                            For k = 0 To INVInfo.ParamInfo(cnt).DecimalPlacesConditionPart(j).parts.Length - 1
                                INVInfo.ParamInfo(cnt).DecimalPlacesConditionPart(j).parts(k) = cpInvInfo.INVInfo.ParamInfo(cnt).DecimalPlacesConditionPart(j).parts(k)
                            Next
                        End If
                    Next
                End If
                ' The display decimal-place conditions are a separate pair from
                ' DecimalPlacesCondition and its Part array. They are copied with the same
                ' two-level pattern.
                If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).DisplayDecimalPlacesCondition) Then
                    ReDim INVInfo.ParamInfo(cnt).DisplayDecimalPlacesCondition(cpInvInfo.INVInfo.ParamInfo(cnt).DisplayDecimalPlacesCondition.Length - 1)
                    For j = 0 To INVInfo.ParamInfo(cnt).DisplayDecimalPlacesCondition.Length - 1
                        INVInfo.ParamInfo(cnt).DisplayDecimalPlacesCondition(j) = cpInvInfo.INVInfo.ParamInfo(cnt).DisplayDecimalPlacesCondition(j)
                    Next
                End If
                If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).DisplayDecimalPlacesConditionPart) Then
                    ReDim INVInfo.ParamInfo(cnt).DisplayDecimalPlacesConditionPart(cpInvInfo.INVInfo.ParamInfo(cnt).DisplayDecimalPlacesConditionPart.Length - 1)
                    For j = 0 To INVInfo.ParamInfo(cnt).DisplayDecimalPlacesConditionPart.Length - 1
                        INVInfo.ParamInfo(cnt).DisplayDecimalPlacesConditionPart(j) = cpInvInfo.INVInfo.ParamInfo(cnt).DisplayDecimalPlacesConditionPart(j)
                        If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).DisplayDecimalPlacesConditionPart(j).parts) Then
                            ReDim INVInfo.ParamInfo(cnt).DisplayDecimalPlacesConditionPart(j).parts(cpInvInfo.INVInfo.ParamInfo(cnt).DisplayDecimalPlacesConditionPart(j).parts.Length - 1)
                            For k = 0 To INVInfo.ParamInfo(cnt).DisplayDecimalPlacesConditionPart(j).parts.Length - 1
                                INVInfo.ParamInfo(cnt).DisplayDecimalPlacesConditionPart(j).parts(k) = cpInvInfo.INVInfo.ParamInfo(cnt).DisplayDecimalPlacesConditionPart(j).parts(k)
                            Next
                        End If
                    Next
                End If
                ' ValueStrings, ValueHelp, Values and Strings are four independent flat arrays.
                ' Each is sized from its own source array, with no check that their lengths agree.
                If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).ValueStrings) Then
                    ReDim INVInfo.ParamInfo(cnt).ValueStrings(cpInvInfo.INVInfo.ParamInfo(cnt).ValueStrings.Length - 1)
                    For j = 0 To INVInfo.ParamInfo(cnt).ValueStrings.Length - 1
                        INVInfo.ParamInfo(cnt).ValueStrings(j) = cpInvInfo.INVInfo.ParamInfo(cnt).ValueStrings(j)
                    Next
                End If
                If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).ValueHelp) Then
                    ReDim INVInfo.ParamInfo(cnt).ValueHelp(cpInvInfo.INVInfo.ParamInfo(cnt).ValueHelp.Length - 1)
                    For j = 0 To INVInfo.ParamInfo(cnt).ValueHelp.Length - 1
                        INVInfo.ParamInfo(cnt).ValueHelp(j) = cpInvInfo.INVInfo.ParamInfo(cnt).ValueHelp(j)
                    Next
                End If
                If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).Values) Then
                    ReDim INVInfo.ParamInfo(cnt).Values(cpInvInfo.INVInfo.ParamInfo(cnt).Values.Length - 1)
                    For j = 0 To INVInfo.ParamInfo(cnt).Values.Length - 1
                        INVInfo.ParamInfo(cnt).Values(j) = cpInvInfo.INVInfo.ParamInfo(cnt).Values(j)
                    Next
                End If
                If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).Strings) Then
                    ReDim INVInfo.ParamInfo(cnt).Strings(cpInvInfo.INVInfo.ParamInfo(cnt).Strings.Length - 1)
                    For j = 0 To INVInfo.ParamInfo(cnt).Strings.Length - 1
                        INVInfo.ParamInfo(cnt).Strings(j) = cpInvInfo.INVInfo.ParamInfo(cnt).Strings(j)
                    Next
                End If
                ' ListRelationID here and RelationID further down are per-entry arrays, copied
                ' separately from the relations dictionary that is rebuilt at the end.
                If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).ListRelationID) Then
                    ReDim INVInfo.ParamInfo(cnt).ListRelationID(cpInvInfo.INVInfo.ParamInfo(cnt).ListRelationID.Length - 1)
                    For j = 0 To INVInfo.ParamInfo(cnt).ListRelationID.Length - 1
                        INVInfo.ParamInfo(cnt).ListRelationID(j) = cpInvInfo.INVInfo.ParamInfo(cnt).ListRelationID(j)
                    Next
                End If
                ' The Def, Unit, User, Min, Max, Visible and Monitor conditions all repeat one
                ' shape: a flat condition array, then a Part array whose elements each hold a
                ' nested parts array.
                If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).DefCondition) Then
                    ReDim INVInfo.ParamInfo(cnt).DefCondition(cpInvInfo.INVInfo.ParamInfo(cnt).DefCondition.Length - 1)
                    For j = 0 To INVInfo.ParamInfo(cnt).DefCondition.Length - 1
                        INVInfo.ParamInfo(cnt).DefCondition(j) = cpInvInfo.INVInfo.ParamInfo(cnt).DefCondition(j)
                    Next
                End If
                If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).DefConditionPart) Then
                    ReDim INVInfo.ParamInfo(cnt).DefConditionPart(cpInvInfo.INVInfo.ParamInfo(cnt).DefConditionPart.Length - 1)
                    For j = 0 To INVInfo.ParamInfo(cnt).DefConditionPart.Length - 1
                        INVInfo.ParamInfo(cnt).DefConditionPart(j) = cpInvInfo.INVInfo.ParamInfo(cnt).DefConditionPart(j)
                        If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).DefConditionPart(j).parts) Then
                            ReDim INVInfo.ParamInfo(cnt).DefConditionPart(j).parts(cpInvInfo.INVInfo.ParamInfo(cnt).DefConditionPart(j).parts.Length - 1)
                            For k = 0 To INVInfo.ParamInfo(cnt).DefConditionPart(j).parts.Length - 1
                                INVInfo.ParamInfo(cnt).DefConditionPart(j).parts(k) = cpInvInfo.INVInfo.ParamInfo(cnt).DefConditionPart(j).parts(k)
                            Next
                        End If
                    Next
                End If
                If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).UnitCondition) Then
                    ReDim INVInfo.ParamInfo(cnt).UnitCondition(cpInvInfo.INVInfo.ParamInfo(cnt).UnitCondition.Length - 1)
                    For j = 0 To INVInfo.ParamInfo(cnt).UnitCondition.Length - 1
                        INVInfo.ParamInfo(cnt).UnitCondition(j) = cpInvInfo.INVInfo.ParamInfo(cnt).UnitCondition(j)
                    Next
                End If
                ' Within a Part element, j selects the element and k walks its parts. k is reset
                ' by its For statement for each j.
                If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).UnitConditionPart) Then
                    ReDim INVInfo.ParamInfo(cnt).UnitConditionPart(cpInvInfo.INVInfo.ParamInfo(cnt).UnitConditionPart.Length - 1)
                    For j = 0 To INVInfo.ParamInfo(cnt).UnitConditionPart.Length - 1
                        INVInfo.ParamInfo(cnt).UnitConditionPart(j) = cpInvInfo.INVInfo.ParamInfo(cnt).UnitConditionPart(j)
                        If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).UnitConditionPart(j).parts) Then
                            ReDim INVInfo.ParamInfo(cnt).UnitConditionPart(j).parts(cpInvInfo.INVInfo.ParamInfo(cnt).UnitConditionPart(j).parts.Length - 1)
                            For k = 0 To INVInfo.ParamInfo(cnt).UnitConditionPart(j).parts.Length - 1
                                INVInfo.ParamInfo(cnt).UnitConditionPart(j).parts(k) = cpInvInfo.INVInfo.ParamInfo(cnt).UnitConditionPart(j).parts(k)
                            Next
                        End If
                    Next
                End If
                If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).RelationID) Then
                    ReDim INVInfo.ParamInfo(cnt).RelationID(cpInvInfo.INVInfo.ParamInfo(cnt).RelationID.Length - 1)
                    For j = 0 To INVInfo.ParamInfo(cnt).RelationID.Length - 1
                        INVInfo.ParamInfo(cnt).RelationID(j) = cpInvInfo.INVInfo.ParamInfo(cnt).RelationID(j)
                    Next
                End If
                If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).UserCondition) Then
                    ReDim INVInfo.ParamInfo(cnt).UserCondition(cpInvInfo.INVInfo.ParamInfo(cnt).UserCondition.Length - 1)
                    For j = 0 To INVInfo.ParamInfo(cnt).UserCondition.Length - 1
                        INVInfo.ParamInfo(cnt).UserCondition(j) = cpInvInfo.INVInfo.ParamInfo(cnt).UserCondition(j)
                    Next
                End If
                If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).UserConditionPart) Then
                    ReDim INVInfo.ParamInfo(cnt).UserConditionPart(cpInvInfo.INVInfo.ParamInfo(cnt).UserConditionPart.Length - 1)
                    For j = 0 To INVInfo.ParamInfo(cnt).UserConditionPart.Length - 1
                        INVInfo.ParamInfo(cnt).UserConditionPart(j) = cpInvInfo.INVInfo.ParamInfo(cnt).UserConditionPart(j)
                        If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).UserConditionPart(j).parts) Then
                            ReDim INVInfo.ParamInfo(cnt).UserConditionPart(j).parts(cpInvInfo.INVInfo.ParamInfo(cnt).UserConditionPart(j).parts.Length - 1)
                            For k = 0 To INVInfo.ParamInfo(cnt).UserConditionPart(j).parts.Length - 1
                                INVInfo.ParamInfo(cnt).UserConditionPart(j).parts(k) = cpInvInfo.INVInfo.ParamInfo(cnt).UserConditionPart(j).parts(k)
                            Next
                        End If
                    Next
                End If
                ' MinCondition and MaxCondition, with their Part arrays, are copied independently
                ' of each other, so no ordering between the two is checked or enforced here.
                If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).MinCondition) Then
                    ReDim INVInfo.ParamInfo(cnt).MinCondition(cpInvInfo.INVInfo.ParamInfo(cnt).MinCondition.Length - 1)
                    For j = 0 To INVInfo.ParamInfo(cnt).MinCondition.Length - 1
                        INVInfo.ParamInfo(cnt).MinCondition(j) = cpInvInfo.INVInfo.ParamInfo(cnt).MinCondition(j)
                    Next
                End If
                If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).MinConditionPart) Then
                    ReDim INVInfo.ParamInfo(cnt).MinConditionPart(cpInvInfo.INVInfo.ParamInfo(cnt).MinConditionPart.Length - 1)
                    For j = 0 To INVInfo.ParamInfo(cnt).MinConditionPart.Length - 1
                        INVInfo.ParamInfo(cnt).MinConditionPart(j) = cpInvInfo.INVInfo.ParamInfo(cnt).MinConditionPart(j)
                        If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).MinConditionPart(j).parts) Then
                            ReDim INVInfo.ParamInfo(cnt).MinConditionPart(j).parts(cpInvInfo.INVInfo.ParamInfo(cnt).MinConditionPart(j).parts.Length - 1)
                            For k = 0 To INVInfo.ParamInfo(cnt).MinConditionPart(j).parts.Length - 1
                                INVInfo.ParamInfo(cnt).MinConditionPart(j).parts(k) = cpInvInfo.INVInfo.ParamInfo(cnt).MinConditionPart(j).parts(k)
                            Next
                        End If
                    Next
                End If
                If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).MaxCondition) Then
                    ReDim INVInfo.ParamInfo(cnt).MaxCondition(cpInvInfo.INVInfo.ParamInfo(cnt).MaxCondition.Length - 1)
                    For j = 0 To INVInfo.ParamInfo(cnt).MaxCondition.Length - 1
                        INVInfo.ParamInfo(cnt).MaxCondition(j) = cpInvInfo.INVInfo.ParamInfo(cnt).MaxCondition(j)
                    Next
                End If
                If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).MaxConditionPart) Then
                    ReDim INVInfo.ParamInfo(cnt).MaxConditionPart(cpInvInfo.INVInfo.ParamInfo(cnt).MaxConditionPart.Length - 1)
                    For j = 0 To INVInfo.ParamInfo(cnt).MaxConditionPart.Length - 1
                        INVInfo.ParamInfo(cnt).MaxConditionPart(j) = cpInvInfo.INVInfo.ParamInfo(cnt).MaxConditionPart(j)
                        If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).MaxConditionPart(j).parts) Then
                            ReDim INVInfo.ParamInfo(cnt).MaxConditionPart(j).parts(cpInvInfo.INVInfo.ParamInfo(cnt).MaxConditionPart(j).parts.Length - 1)
                            For k = 0 To INVInfo.ParamInfo(cnt).MaxConditionPart(j).parts.Length - 1
                                INVInfo.ParamInfo(cnt).MaxConditionPart(j).parts(k) = cpInvInfo.INVInfo.ParamInfo(cnt).MaxConditionPart(j).parts(k)
                            Next
                        End If
                    Next
                End If
                ' VisibleCondition and its Part array follow the same reallocation. A zero-length
                ' source again yields an empty array rather than Nothing.
                If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).VisibleCondition) Then
                    ReDim INVInfo.ParamInfo(cnt).VisibleCondition(cpInvInfo.INVInfo.ParamInfo(cnt).VisibleCondition.Length - 1)
                    For j = 0 To INVInfo.ParamInfo(cnt).VisibleCondition.Length - 1
                        INVInfo.ParamInfo(cnt).VisibleCondition(j) = cpInvInfo.INVInfo.ParamInfo(cnt).VisibleCondition(j)
                    Next
                End If
                If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).VisibleConditionPart) Then
                    ReDim INVInfo.ParamInfo(cnt).VisibleConditionPart(cpInvInfo.INVInfo.ParamInfo(cnt).VisibleConditionPart.Length - 1)
                    For j = 0 To INVInfo.ParamInfo(cnt).VisibleConditionPart.Length - 1
                        INVInfo.ParamInfo(cnt).VisibleConditionPart(j) = cpInvInfo.INVInfo.ParamInfo(cnt).VisibleConditionPart(j)
                        If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).VisibleConditionPart(j).parts) Then
                            ReDim INVInfo.ParamInfo(cnt).VisibleConditionPart(j).parts(cpInvInfo.INVInfo.ParamInfo(cnt).VisibleConditionPart(j).parts.Length - 1)
                            For k = 0 To INVInfo.ParamInfo(cnt).VisibleConditionPart(j).parts.Length - 1
                                INVInfo.ParamInfo(cnt).VisibleConditionPart(j).parts(k) = cpInvInfo.INVInfo.ParamInfo(cnt).VisibleConditionPart(j).parts(k)
                            Next
                        End If
                    Next
                End If
                If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).MonitorCondition) Then
                    ReDim INVInfo.ParamInfo(cnt).MonitorCondition(cpInvInfo.INVInfo.ParamInfo(cnt).MonitorCondition.Length - 1)
                    For j = 0 To INVInfo.ParamInfo(cnt).MonitorCondition.Length - 1
                        INVInfo.ParamInfo(cnt).MonitorCondition(j) = cpInvInfo.INVInfo.ParamInfo(cnt).MonitorCondition(j)
                    Next
                End If
                If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).MonitorConditionPart) Then
                    ReDim INVInfo.ParamInfo(cnt).MonitorConditionPart(cpInvInfo.INVInfo.ParamInfo(cnt).MonitorConditionPart.Length - 1)
                    For j = 0 To INVInfo.ParamInfo(cnt).MonitorConditionPart.Length - 1
                        INVInfo.ParamInfo(cnt).MonitorConditionPart(j) = cpInvInfo.INVInfo.ParamInfo(cnt).MonitorConditionPart(j)
                        If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).MonitorConditionPart(j).parts) Then
                            ReDim INVInfo.ParamInfo(cnt).MonitorConditionPart(j).parts(cpInvInfo.INVInfo.ParamInfo(cnt).MonitorConditionPart(j).parts.Length - 1)
                            For k = 0 To INVInfo.ParamInfo(cnt).MonitorConditionPart(j).parts.Length - 1
                                INVInfo.ParamInfo(cnt).MonitorConditionPart(j).parts(k) = cpInvInfo.INVInfo.ParamInfo(cnt).MonitorConditionPart(j).parts(k)
                            Next
                        End If
                    Next
                End If
                ' The remaining per-entry arrays are PermissionValue, LockTarget, LockTargetMulti,
                ' SFTFlag and PermValue. They are flat arrays with no nested parts.
                If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).PermissionValue) Then
                    ReDim INVInfo.ParamInfo(cnt).PermissionValue(cpInvInfo.INVInfo.ParamInfo(cnt).PermissionValue.Length - 1)
                    For j = 0 To INVInfo.ParamInfo(cnt).PermissionValue.Length - 1
                        INVInfo.ParamInfo(cnt).PermissionValue(j) = cpInvInfo.INVInfo.ParamInfo(cnt).PermissionValue(j)
                    Next
                End If
                If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).LockTarget) Then
                    ReDim INVInfo.ParamInfo(cnt).LockTarget(cpInvInfo.INVInfo.ParamInfo(cnt).LockTarget.Length - 1)
                    For j = 0 To INVInfo.ParamInfo(cnt).LockTarget.Length - 1
                        INVInfo.ParamInfo(cnt).LockTarget(j) = cpInvInfo.INVInfo.ParamInfo(cnt).LockTarget(j)
                    Next
                End If
                If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).LockTargetMulti) Then
                    ReDim INVInfo.ParamInfo(cnt).LockTargetMulti(cpInvInfo.INVInfo.ParamInfo(cnt).LockTargetMulti.Length - 1)
                    For j = 0 To INVInfo.ParamInfo(cnt).LockTargetMulti.Length - 1
                        INVInfo.ParamInfo(cnt).LockTargetMulti(j) = cpInvInfo.INVInfo.ParamInfo(cnt).LockTargetMulti(j)
                    Next
                End If
                ' SFTFlag is copied per ParamInfo entry, apart from the top-level SFTTargetID
                ' array handled after the entry loop.
                If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).SFTFlag) Then
                    ReDim INVInfo.ParamInfo(cnt).SFTFlag(cpInvInfo.INVInfo.ParamInfo(cnt).SFTFlag.Length - 1)
                    For j = 0 To INVInfo.ParamInfo(cnt).SFTFlag.Length - 1
                        INVInfo.ParamInfo(cnt).SFTFlag(j) = cpInvInfo.INVInfo.ParamInfo(cnt).SFTFlag(j)
                    Next
                End If
                If Not IsNothing(cpInvInfo.INVInfo.ParamInfo(cnt).PermValue) Then
                    ReDim INVInfo.ParamInfo(cnt).PermValue(cpInvInfo.INVInfo.ParamInfo(cnt).PermValue.Length - 1)
                    For j = 0 To INVInfo.ParamInfo(cnt).PermValue.Length - 1
                        INVInfo.ParamInfo(cnt).PermValue(j) = cpInvInfo.INVInfo.ParamInfo(cnt).PermValue(j)
                    Next
                End If
            Next
        End If

        ' Runs after the ParamInfo loop has finished and reuses cnt, which its For statement
        ' resets to 0.
        If Not IsNothing(cpInvInfo.INVInfo.SFTTargetID) Then
            ReDim INVInfo.SFTTargetID(cpInvInfo.INVInfo.SFTTargetID.Length - 1)
            For cnt = 0 To INVInfo.SFTTargetID.Length - 1
                INVInfo.SFTTargetID(cnt) = cpInvInfo.INVInfo.SFTTargetID(cnt)
            Next
        End If

        ' SoftLockParams and TripID use the same length-preserving copy. A Nothing source again
        ' leaves the value assigned at the top of the method.
        If Not IsNothing(cpInvInfo.INVInfo.SoftLockParams) Then
            ReDim INVInfo.SoftLockParams(cpInvInfo.INVInfo.SoftLockParams.Length - 1)
            For cnt = 0 To INVInfo.SoftLockParams.Length - 1
                INVInfo.SoftLockParams(cnt) = cpInvInfo.INVInfo.SoftLockParams(cnt)
            Next
        End If

        If Not IsNothing(cpInvInfo.INVInfo.TripID) Then
            ReDim INVInfo.TripID(cpInvInfo.INVInfo.TripID.Length - 1)
            For cnt = 0 To INVInfo.TripID.Length - 1
                INVInfo.TripID(cnt) = cpInvInfo.INVInfo.TripID(cnt)
            Next
        End If

        ' These three members get no ReDim step; each is taken as the source holds it.
        INVInfo.AdditionalConnectingCondition = cpInvInfo.INVInfo.AdditionalConnectingCondition
        INVInfo.ConnectingInhibitMessage = cpInvInfo.INVInfo.ConnectingInhibitMessage
        INVInfo.HelpForUse = cpInvInfo.INVInfo.HelpForUse

        ' DeviceName is read through Me rather than through INVInfo. The whole-value assignment at
        ' the top does not carry it, so it is copied separately here.
        INVInfo.InvClassID = cpInvInfo.INVInfo.InvClassID
        Me.DeviceName = cpInvInfo.DeviceName

        ' MakeDictionary runs only after every array, scalar member and DeviceName above has been
        ' copied. Whatever it builds from this instance's state therefore reflects the copied
        ' data, not a partly copied state.
        MakeDictionary()

        If Not IsNothing(cpInvInfo.relations) Then
            ' A new Dictionary is built from the source's entries, so adding or removing keys
            ' later on either instance does not affect the other. No duplicate-key error can
            ' arise, because the source dictionary already has unique keys. If RelationalProperty
            ' is a class, each value is the same object in both dictionaries.
            relations = New Dictionary(Of String, RelationalProperty)(cpInvInfo.relations)
            ' topPriorityLevel is taken only together with relations. When the source's relations
            ' is Nothing, this instance keeps both its earlier relations and its earlier
            ' topPriorityLevel.
            topPriorityLevel = cpInvInfo.topPriorityLevel
        End If

    End Sub
#End Region

End Class
