' Finds which of three fixed bus categories the parent node supports. It asks the container
' topology for the parent list and takes the first parent tag. It then loads each of that parent's
' channels' supported-protocols XML against the FDT schemas and scans the bus category attributes.
' The parent is released before the matching ID, or an empty string, is returned.
Option Strict On
Option Explicit On
Option Compare Binary

Imports Jigfdt.Fdt100
Imports Draviria.DeviceSchema


Partial Public Class FdtInterfaceImpl

#Region "Common function"


    ''' <summary>
    ''' Acquire the protocol of parent DTM by father Topology.
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GetParentDtmProtocol() As String

        Dim protocol As String = String.Empty
        Dim channelList As IFdtChannelCollection

        Dim parentDtmSystemTag As String
        Dim parentList As String
        Dim parentListSchema As New DTMSystemTagListSchema

        ' Acquire Parent DTM.
        parentList = CType(mIFdtContainer, IFdtTopology).GetParentNodes(mSystemTag)

        parentListSchema.Deserialize(parentList)
        ' Assumes at least one parent: the first group, first list and first tag are taken, so an
        ' empty list fails here.
        parentDtmSystemTag = _
                CType(CType(parentListSchema.Items.GroupInDTMSystemTagListSchemaFDT, Object())(0), DTMSystemTagListSchemaDtmParentList) _
                .DtmSystemTagList(0).DtmSystemTag(0).systemTag

        ' Acquire Channel Name and the protocol when parent DTM is same.
        Dim pdtm As IDtm = CType(mIFdtContainer, IFdtTopology).GetDtmForSystemTag(parentDtmSystemTag)
        channelList = (CType(pdtm, IDtmChannel)).GetChannels()

        ' Exit For leaves only the inner loop, so a match on a later channel replaces an earlier
        ' one and the last matching channel wins.
        For Each cc As IFdtCommunication In channelList
            Dim supportedProtocols As String
            Dim Convert As XdrXmlDocument
            Dim b As Boolean
            Dim schemaPath(,) As String

            ' Acquire Protocol Name.
            supportedProtocols = cc.GetSupportedProtocols()

            ' initialize 
            schemaPath = New String(,) {{"fdt", "FDTDataTypesSchema.xml"}, {"", "DTMProtocolsSchema.xml"}}
            Convert = New XdrXmlDocument(schemaPath, mSchemaPath)
            b = Convert.LoadXmlDoc(supportedProtocols)
            ' A channel whose XML does not load is skipped.
            If b = False Then
                ' Not to operate when error occurs
            Else

                Dim busCategorySystemTag() As String = Convert.GetAttributesValue("//fdt:BusCategory/@busCategory")

                ' It compares with protocol id1, 2 and 3 and uses it if agreeable. 
                For Each targetProtocol As String In busCategorySystemTag
                    ' The comparison ignores case, so upper- and lower-case hex forms of an ID
                    ' both match.
                    If String.Compare(targetProtocol, _
                       "45680831-E2ED-4f7e-AC84-67C093307127", _
                       StringComparison.InvariantCultureIgnoreCase) = 0 _
                       Or String.Compare(targetProtocol, _
                                         "59629a40-285f-11db-a98b-0800200c9a66", _
                                         StringComparison.InvariantCultureIgnoreCase) = 0 _
                       Or String.Compare(targetProtocol, _
                                         "5b5d1cb2-a05e-4d7c-9726-dc47a9567ac2", _
                                         StringComparison.InvariantCultureIgnoreCase) = 0 Then

                        protocol = targetProtocol
                        Exit For
                    End If
                Next
            End If
        Next

        ' When Parent DTM is earth, it releases. 
        CType(mIFdtContainer, IFdtTopology).ReleaseDtmForSystemTag(parentDtmSystemTag)
        ' String.Empty when no channel offered any of the three IDs.
        Return protocol
    End Function

#End Region

End Class
