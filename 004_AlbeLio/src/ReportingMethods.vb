''' <summary>
''' Builds a group membership table for reports from a session XML document, filling the caller's
''' GroupsStruct in place. It returns True when the participant header defines any group or any
''' demographic question is found. Groups.GroupIndex holds group names, and Groups.Groups holds the
''' entry at the same index, whose Device array collects participant ids. Header groups and their
''' members are read first. Then each non-anonymous demographic question turns every answer into its
''' own group and adds the devices whose responses chose that answer. DeviceIDList gathers every
''' nonblank participant id and sets the size of the Attended array.
''' </summary>
Public Module ReportingMethods

    Public Function FillDemoInfo(ByRef XMLDoc As System.Xml.XmlDocument, ByRef Groups As AlbeLio.TPReportsOther.GroupsStruct) As Boolean
        FillDemoInfo = False
        Dim GroupFlag As Boolean = False
        Groups.Init()
        Dim anonymous As Boolean
        Dim NewSlideDirection As Boolean
        Dim PIndex As Integer
        Dim GroupIndex As Integer
        Dim CurLabel As String
        Dim iP As Integer
        Dim AttrNodeQ As Xml.XmlElement
        Dim AttrNodeA As Xml.XmlElement
        Dim AttrNodeR As Xml.XmlElement
        Dim ResponseNode As Xml.XmlElement
        ' The participant section is optional; without it the header groups, their members,
        ' DeviceIDList and Attended are all left as Init set them.
        Dim RootNode As Xml.XmlElement = XMLDoc.DocumentElement.SelectSingleNode("participantlist")
        Dim AttrNodeP As Xml.XmlElement
        If Not RootNode Is Nothing Then
            AttrNodeP = RootNode.SelectSingleNode("headeritems")
            If Not AttrNodeP Is Nothing Then
                For Each AttrNodeQ In AttrNodeP.ChildNodes
                    If AttrNodeQ.GetAttribute("type") = "group" Then
                        GroupFlag = True
                        ' Only header items whose type is exactly "group" become groups, named by
                        ' the item text. Groups and GroupIndex are always grown together, so a
                        ' name and its entry share one index.
                        If Groups.Groups Is Nothing Then
                            ReDim Groups.Groups(0)
                            ReDim Groups.GroupIndex(0)
                            Groups.GroupIndex(0) = AttrNodeQ.InnerText
                        Else
                            ReDim Preserve Groups.Groups(UBound(Groups.Groups) + 1)
                            ReDim Preserve Groups.GroupIndex(UBound(Groups.GroupIndex) + 1)
                            Groups.GroupIndex(UBound(Groups.GroupIndex)) = AttrNodeQ.InnerText
                        End If
                    End If
                Next
            End If
            AttrNodeP = RootNode.SelectSingleNode("participants")
            If Not AttrNodeP Is Nothing Then
                For Each AttrNodeQ In AttrNodeP.ChildNodes
                    For Each AttrNodeA In AttrNodeQ.ChildNodes
                        ' A participant joins a group only through a child element named group
                        ' whose text is exactly "True" and whose name attribute matches a header
                        ' group; names not in GroupIndex are ignored.
                        If AttrNodeA.Name = "group" AndAlso AttrNodeA.InnerText = "True" Then
                            GroupIndex = Array.IndexOf(Groups.GroupIndex, AttrNodeA.GetAttribute("name"))
                            If GroupIndex <> -1 Then
                                If Groups.Groups(GroupIndex).Device Is Nothing Then
                                    ReDim Preserve Groups.Groups(GroupIndex).Device(0)
                                    ' Ids pass through TPReportsOther.LTrimZeros here and
                                    ' everywhere below, so group members and DeviceIDList entries
                                    ' are stored in the same form.
                                    Groups.Groups(GroupIndex).Device(0) = TPReportsOther.LTrimZeros(AttrNodeQ.GetAttribute("id"))
                                Else
                                    ReDim Preserve Groups.Groups(GroupIndex).Device(UBound(Groups.Groups(GroupIndex).Device) + 1)
                                    Groups.Groups(GroupIndex).Device(UBound(Groups.Groups(GroupIndex).Device)) = TPReportsOther.LTrimZeros(AttrNodeQ.GetAttribute("id"))
                                End If
                            End If
                        End If
                    Next
                    ' Every participant with a nonblank id is listed, whether or not it belongs to
                    ' any group.
                    If TPReportsOther.LTrimZeros(AttrNodeQ.GetAttribute("id")) <> "" Then _
                    Groups.DeviceIDList.Add(TPReportsOther.LTrimZeros(AttrNodeQ.GetAttribute("id")))
                Next
            End If
            ' Attended gets one slot per listed device; with no devices Count - 1 is -1, which
            ' gives an empty array.
            ReDim Groups.Attended(Groups.DeviceIDList.Count - 1)
        End If
        RootNode = XMLDoc.DocumentElement.SelectSingleNode("questions")
        If Not RootNode Is Nothing Then
            Dim i = 0
            For Each AttrNodeQ In RootNode.ChildNodes
                Try
                    ' A missing or non-Boolean anonymous attribute makes CBool throw, and that
                    ' counts as not anonymous; anonymous questions are skipped entirely.
                    anonymous = CBool(AttrNodeQ.GetAttribute("anonymous"))
                Catch ex As Exception
                    anonymous = False
                End Try
                If anonymous = False Then
                    ' zerobased chooses how answers are numbered against response digits; an
                    ' absent or empty attribute means one-based numbering.
                    If AttrNodeQ.HasAttribute("zerobased") AndAlso AttrNodeQ.GetAttribute("zerobased") <> "" Then
                        NewSlideDirection = CBool(AttrNodeQ.GetAttribute("zerobased"))
                    Else
                        NewSlideDirection = False
                    End If
                    ' A question counts as demographic when its type is "D" or its demo attribute
                    ' is "true" in any letter case, and finding one makes the function return
                    ' True.
                    If AttrNodeQ.GetAttribute("type") = "D" OrElse AttrNodeQ.GetAttribute("demo").ToUpper = "TRUE" Then
                        FillDemoInfo = True
                        PIndex = 0
                        AttrNodeP = AttrNodeQ.SelectSingleNode("answers")
                        For Each AttrNodeA In AttrNodeP
                            CurLabel = AttrNodeA.SelectSingleNode("text").InnerText
                            ' In one-based mode PIndex is raised before matching and wraps at 10,
                            ' so answers get the digits 1 to 9 and the tenth gets 0. In zero-based
                            ' mode it is raised after matching, at the end of the loop, giving 0,
                            ' 1, 2 and so on.
                            If NewSlideDirection = False Then
                                PIndex += 1
                            End If
                            If NewSlideDirection = False AndAlso PIndex = 10 Then
                                PIndex = 0
                            End If
                            ' Each answer becomes a group named by its text; the very first group
                            ' creates both arrays with one slot.
                            If Groups.Groups Is Nothing Then
                                ReDim Groups.Groups(0)
                                ReDim Groups.GroupIndex(0)
                                Groups.GroupIndex(0) = AttrNodeA.SelectSingleNode("text").InnerText
                            Else
                                GroupIndex = Array.IndexOf(Groups.GroupIndex, AttrNodeA.SelectSingleNode("text").InnerText)
                                If GroupIndex = -1 Then
                                    ReDim Preserve Groups.Groups(UBound(Groups.Groups) + 1)
                                    ReDim Preserve Groups.GroupIndex(UBound(Groups.GroupIndex) + 1)
                                    Groups.GroupIndex(UBound(Groups.GroupIndex)) = AttrNodeA.SelectSingleNode("text").InnerText
                                Else
                                    'This may need to be changed if custom demos run into a problem if there is a duplicate group name
                                    iP = i + 1
                                    Do Until GroupIndex = -1
                                        GroupIndex = Array.IndexOf(Groups.GroupIndex, AttrNodeA.SelectSingleNode("text").InnerText & iP)
                                        If GroupIndex <> -1 Then iP += 1
                                    Loop
                                    ReDim Preserve Groups.Groups(UBound(Groups.Groups) + 1)
                                    ReDim Preserve Groups.GroupIndex(UBound(Groups.GroupIndex) + 1)
                                    Groups.GroupIndex(UBound(Groups.GroupIndex)) = AttrNodeA.SelectSingleNode("text").InnerText & CStr(iP)
                                    CurLabel &= CStr(iP)
                                End If
                            End If
                            ' The responses are re-read for each answer, and each digit character
                            ' in a response's text is compared to this answer's PIndex. A response
                            ' "13" therefore adds its device to the answers numbered 1 and 3.
                            ' Because single digits are compared, only PIndex values 0 to 9 can
                            ' match.
                            AttrNodeR = AttrNodeQ.SelectSingleNode("responses")
                            If Not AttrNodeR Is Nothing Then
                                For Each ResponseNode In AttrNodeR.ChildNodes
                                    If ResponseNode.Name = "response" Then
                                        Dim TempStr As String = ResponseNode.InnerText
                                        Dim TempCounter As Integer = 1
                                        For x As Integer = 0 To Len(TempStr) - 1
                                            If IsNumeric(TempStr.Substring(x, 1)) Then
                                                If CDbl(TempStr.Substring(x, 1)) = PIndex Then
                                                    ' The group is looked up by CurLabel, which carries
                                                    ' any suffix added above.
                                                    GroupIndex = Array.IndexOf(Groups.GroupIndex, CurLabel)
                                                    If GroupIndex <> -1 Then
                                                        If Groups.Groups(GroupIndex).Device Is Nothing Then
                                                            ReDim Preserve Groups.Groups(GroupIndex).Device(0)
                                                            Groups.Groups(GroupIndex).Device(0) = TPReportsOther.LTrimZeros(ResponseNode.GetAttribute("id"))
                                                        Else
                                                            ReDim Preserve Groups.Groups(GroupIndex).Device(UBound(Groups.Groups(GroupIndex).Device) + 1)
                                                            Groups.Groups(GroupIndex).Device(UBound(Groups.Groups(GroupIndex).Device)) = TPReportsOther.LTrimZeros(ResponseNode.GetAttribute("id"))
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Next
                                    End If
                                Next
                            End If
                            If NewSlideDirection = True Then
                                PIndex += 1
                            End If
                        Next
                        ' i counts only demographic questions and sets the first suffix tried for
                        ' duplicate answer names.
                        i += 1
                    End If
                End If
            Next
        End If
        ' Header groups alone are enough to return True, even when no demographic question exists.
        If GroupFlag = True Then FillDemoInfo = True
        RootNode = Nothing
        AttrNodeP = Nothing
        AttrNodeQ = Nothing
        AttrNodeA = Nothing
    End Function

End Module
