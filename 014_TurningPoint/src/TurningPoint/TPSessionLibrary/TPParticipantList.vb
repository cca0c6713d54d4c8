' Keeps a session's roster of participants: an ordered list, a lookup by device ID, a count of how
' often each ID was claimed, and the ordered column headers. Participants enter through
' AddParticipant, InternalAddParticipant or CheckAddParticipant, each of which passes the ID
' through LTrimZeros and keeps the three collections in step. MergeParticipantList, MakeAutoList
' and MakeAnonymousList reshape the roster and switch the owning session between anonymous and
' named modes. Load reads either the older layout, which is then remapped by Fix2006, or the newer
' one, and Save writes the newer layout. oSession must be set before the merge, mode-switch or
' CheckAddParticipant paths run, since they read or write it.
Imports System
Imports System.Collections.Generic
Imports System.Xml
Namespace TurningPoint.TPSessionLibrary
    Public Class TPParticipantList
        ''' <summary>
        ''' Keyed by the ID after LTrimZeros and holds at most one participant per key, so
        ''' duplicates added with AllowInvalid are reachable only through oParticipants.
        ''' </summary>
        Friend oParticipantLookup As New Dictionary(Of String, TPParticipant)
        ''' <summary>
        ''' Roster order used by the indexed Participants property and by Save.
        ''' </summary>
        Friend oParticipants As New List(Of TPParticipant)
        Public Demographics As New List(Of Dictionary(Of String, TPParticipant))
        Friend oHeaders As New List(Of TPParticipantHeader)
        Friend oSession As TPSession = Nothing
        ''' <summary>
        ''' Keyed by the raw device ID; MakeAutoList replays every entry through ProcessUserData.
        ''' </summary>
        Private oUserData As New SortedList(Of String, TPUserData)
        Public Name As String
        Public Version As Integer = 2008
        Friend NextAnonymousIndex As Integer = 1
        ''' <summary>
        ''' Counts how many participants claimed each ID; Valid turns False once any count passes 1.
        ''' </summary>
        Friend oExistingDeviceIDCounts As New Dictionary(Of String, Integer)
        ''' <summary>
        ''' CheckAddParticipant takes from the front of this queue when a new ID arrives in
        ''' anonymous mode.
        ''' </summary>
        Friend oUnassignedAnonymous As New List(Of TPParticipant)
        ''' <summary>
        ''' True on construction; Load, MergeParticipantList and MakeAnonymousList clear it, and
        ''' MakeAutoList sets it.
        ''' </summary>
        Private bAutoList As Boolean = True
        Private Sub ProcessUserData(ByVal oData As TPUserData)
        End Sub
        ''' <summary>
        ''' A repeated DeviceID overwrites the fields on the same TPUserData object instead of
        ''' adding a second entry.
        ''' </summary>
        Public Sub AddUserData(ByVal DeviceID As String, ByVal FirstName As String, ByVal LastName As String, ByVal UserInfo As String)
            Dim oUser As TPUserData
            If oUserData.ContainsKey(DeviceID) = True Then
                oUser = oUserData(DeviceID)
            Else
                oUser = New TPUserData
                oUserData.Add(DeviceID, oUser)
            End If
            oUser.DeviceID = DeviceID
            oUser.FirstName = FirstName
            oUser.LastName = LastName
            oUser.UserInfo = UserInfo
            ProcessUserData(oUser)
        End Sub
        ''' <summary>
        ''' Adopts another list's headers and name while keeping only current participants that
        ''' already have responses. Each incoming participant either lends its header values to the
        ''' existing participant with the same ID, or is appended and reparented. Incoming
        ''' participants with an empty ID are always appended and never enter the lookup. Afterwards
        ''' the list is not an auto list and the session is non-anonymous.
        ''' </summary>
        Public Sub MergeParticipantList(ByVal PList As TPParticipantList)
            Dim i As Integer
            Dim oOld As TPParticipant
            Dim oNew As TPParticipant
            ' Assigns the other list's header collection itself, so later header edits on either
            ' list show in both.
            oHeaders = PList.oHeaders
            i = 0
            ' Both maps are rebuilt from the pruned roster so they describe exactly the
            ' participants kept.
            oParticipantLookup.Clear()
            oExistingDeviceIDCounts.Clear()
            ' i advances only when an item is kept, because RemoveAt shifts the next item into
            ' slot i; e.g. if the first of three has no responses, i stays 0 and then checks the
            ' former second item. Dictionary.Add raises an exception if two kept participants
            ' share an ID.
            While i < oParticipants.Count
                oNew = oParticipants(i)
                If oNew.oResponses.Count = 0 Then
                    oParticipants.RemoveAt(i)
                Else
                    oParticipantLookup.Add(LTrimZeros(oNew.DeviceID), oNew)
                    oExistingDeviceIDCounts.Add(LTrimZeros(oNew.DeviceID), 1)
                    i += 1
                End If
            End While
            For Each oNew In PList.oParticipants
                If oNew.DeviceID = "" Then
                    oParticipants.Add(oNew)
                    oNew.Parent = Me
                Else
                    If oParticipantLookup.ContainsKey(LTrimZeros(oNew.DeviceID)) = True Then
                        oOld = oParticipantLookup(LTrimZeros(oNew.DeviceID))
                        ' The existing participant keeps its responses and takes the incoming
                        ' header values.
                        oOld.oHeaders = oNew.oHeaders
                    Else
                        oParticipantLookup.Add(LTrimZeros(oNew.DeviceID), oNew)
                        oParticipants.Add(oNew)
                        oExistingDeviceIDCounts.Add(LTrimZeros(oNew.DeviceID), 1)
                        oNew.Parent = Me
                    End If
                End If
            Next
            Name = PList.Name
            bAutoList = False
            oSession.Anonymous = False
        End Sub
        Public ReadOnly Property Headers() As IEnumerable(Of TPParticipantHeader)
            Get
                Return oHeaders
            End Get
        End Property
        ''' <summary>
        ''' An out-of-range index returns Nothing instead of raising.
        ''' </summary>
        Public ReadOnly Property Headers(ByVal Index As Integer) As TPParticipantHeader
            Get
                If Index >= 0 AndAlso Index < oHeaders.Count Then
                    Return oHeaders(Index)
                Else
                    Return Nothing
                End If
            End Get
        End Property
        Public ReadOnly Property HeaderCount() As Integer
            Get
                Return oHeaders.Count
            End Get
        End Property
        Public ReadOnly Property Participants() As IEnumerable(Of TPParticipant)
            Get
                Return oParticipants
            End Get
        End Property
        ''' <summary>
        ''' An out-of-range index returns Nothing instead of raising.
        ''' </summary>
        Public ReadOnly Property Participants(ByVal Index As Integer) As TPParticipant
            Get
                If Index >= 0 AndAlso Index < oParticipants.Count Then
                    Return oParticipants(Index)
                Else
                    Return Nothing
                End If
            End Get
        End Property
        ''' <summary>
        ''' IDs that are unknown or normalize to Nothing give Nothing; an ID added twice through
        ''' AllowInvalid is no longer in the lookup, so it also gives Nothing.
        ''' </summary>
        Public ReadOnly Property Participants(ByVal DeviceID As String) As TPParticipant
            Get
                DeviceID = LTrimZeros(DeviceID)
                If DeviceID Is Nothing Then Return Nothing
                If oParticipantLookup.ContainsKey(DeviceID) Then
                    Return oParticipantLookup.Item(DeviceID)
                Else
                    Return Nothing
                End If
            End Get
        End Property
        ReadOnly Property Count() As Integer
            Get
                Return oParticipants.Count
            End Get
        End Property
        ''' <summary>
        ''' Linear scan returning the first matching index or -1; the Add methods rely on it to keep
        ''' header names unique.
        ''' </summary>
        Private Function FindHeader(ByVal Name As String) As Integer
            For i As Integer = 0 To oHeaders.Count - 1
                If oHeaders(i).Name = Name Then Return i
            Next
            Return -1
        End Function
        ''' <summary>
        ''' Copies each participant's value from the old name to the new one so data follows the
        ''' renamed column; an unknown OldName does nothing.
        ''' </summary>
        Public Sub RenameHeader(ByVal OldName As String, ByVal NewName As String)
            Dim i As Integer = FindHeader(OldName)
            If i > -1 Then
                oHeaders(i).Name = NewName
                Dim oPart As TPParticipant
                For Each oPart In Participants
                    oPart.Header(NewName) = oPart.Header(OldName)
                Next
            End If
        End Sub
        Public ReadOnly Property HeaderExists(ByVal Key As String) As Boolean
            Get
                Return (FindHeader(Key) <> -1)
            End Get
        End Property
        ''' <summary>
        ''' Repeated calls with the same name add nothing.
        ''' </summary>
        Public Sub AddHeader(ByVal Name As String)
            If FindHeader(Name) = -1 Then
                Dim oHeader As New TPParticipantHeader(Name, False, False)
                oHeaders.Add(oHeader)
            End If
        End Sub
        ''' <summary>
        ''' If any header, field or group, already uses the name, nothing is added and that header's
        ''' Checked state is kept.
        ''' </summary>
        Public Sub AddGroupHeader(ByVal Name As String, Optional ByVal [Checked] As Boolean = False)
            If FindHeader(Name) = -1 Then
                Dim oHeader As New TPParticipantHeader(Name, True, [Checked])
                oHeaders.Add(oHeader)
            End If
        End Sub
        ''' <summary>
        ''' Only the header definition is removed; participants' values are not touched here.
        ''' </summary>
        Public Sub RemoveHeader(ByVal Name As String)
            Dim i As Integer = FindHeader(Name)
            If i > -1 Then
                oHeaders.RemoveAt(i)
            End If
        End Sub
        ''' <summary>
        ''' OldIndex must be valid, since the list indexer raises otherwise. NewIndex is read after
        ''' the removal, and an out-of-range target appends: moving 0 to 2 in A,B,C leaves B,C, then
        ''' 2 is not below Count 2, so A is appended to give B,C,A.
        ''' </summary>
        Public Sub MoveHeader(ByVal OldIndex As Integer, ByVal NewIndex As Integer)
            Dim x As TPParticipantHeader = oHeaders(OldIndex)
            If x Is Nothing Then Exit Sub
            oHeaders.RemoveAt(OldIndex)
            If NewIndex >= 0 AndAlso NewIndex < oHeaders.Count Then
                oHeaders.Insert(NewIndex, x)
            Else
                oHeaders.Add(x)
            End If
        End Sub
        ''' <summary>
        ''' Resolves an ID seen during polling. A known ID returns its participant. Otherwise, in
        ''' anonymous mode the first waiting anonymous participant is re-keyed to this ID, or a new
        ''' one is made if none waits; outside anonymous mode a new participant is made only when
        ''' the session accepts new devices, else Nothing is returned.
        ''' </summary>
        Friend Function CheckAddParticipant(ByVal DeviceID As String) As TPParticipant
            DeviceID = LTrimZeros(DeviceID)
            If oParticipantLookup.ContainsKey(DeviceID) = True Then
                Return oParticipantLookup(DeviceID)
            Else
                If oSession.Anonymous Then
                    If oUnassignedAnonymous.Count > 0 Then
                        CheckAddParticipant = oUnassignedAnonymous(0)
                        oUnassignedAnonymous.RemoveAt(0)
                        ' The reused participant's old key is dropped from both maps before
                        ' re-keying, so it is found only under the new ID.
                        oParticipantLookup.Remove(CheckAddParticipant.DeviceID)
                        oExistingDeviceIDCounts.Remove(CheckAddParticipant.DeviceID)
                        CheckAddParticipant.sDeviceID = DeviceID
                        oParticipantLookup.Add(DeviceID, CheckAddParticipant)
                        oExistingDeviceIDCounts.Add(DeviceID, 1)
                        Return CheckAddParticipant
                    Else
                        CheckAddParticipant = New TPParticipant(Me, DeviceID)
                        oParticipants.Add(CheckAddParticipant)
                        oParticipantLookup.Add(LTrimZeros(DeviceID), CheckAddParticipant)
                        oExistingDeviceIDCounts.Add(DeviceID, 1)
                        Return CheckAddParticipant
                    End If
                Else
                    If oSession.AcceptNewDevices = True Then
                        CheckAddParticipant = New TPParticipant(Me, DeviceID)
                        oParticipants.Add(CheckAddParticipant)
                        oParticipantLookup.Add(LTrimZeros(DeviceID), CheckAddParticipant)
                        oExistingDeviceIDCounts.Add(DeviceID, 1)
                        Return CheckAddParticipant
                    Else
                        Return Nothing
                    End If
                End If
            End If
        End Function
        ''' <summary>
        ''' Returns the participant already registered under the normalized ID or registers a new
        ''' one, so counts stay at 1.
        ''' </summary>
        Friend Function InternalAddParticipant(ByVal DeviceID As String) As TPParticipant
            DeviceID = LTrimZeros(DeviceID)
            If oParticipantLookup.ContainsKey(DeviceID) = True Then
                Return oParticipantLookup(DeviceID)
            Else
                InternalAddParticipant = New TPParticipant(Me, DeviceID)
                oParticipants.Add(InternalAddParticipant)
                oParticipantLookup.Add(LTrimZeros(DeviceID), InternalAddParticipant)
                oExistingDeviceIDCounts.Add(DeviceID, 1)
                Return InternalAddParticipant
            End If
        End Function
        ''' <summary>
        ''' An empty list counts as valid.
        ''' </summary>
        Public ReadOnly Property Valid() As Boolean
            Get
                For Each i As Integer In oExistingDeviceIDCounts.Values
                    If i > 1 Then Return False
                Next
                Return True
            End Get
        End Property
        ''' <summary>
        ''' With AllowInvalid False this is InternalAddParticipant. With True, a repeated ID still
        ''' creates a participant: for IDs 5, 5, 5 the first registers with count 1; the second
        ''' marks itself and the first invalid, removes key 5 and sets count 2; the third finds no
        ''' lookup entry, marks only itself invalid and sets count 3.
        ''' </summary>
        Public Function AddParticipant(ByVal DeviceID As String, Optional ByVal AllowInvalid As Boolean = False) As TPParticipant
            DeviceID = LTrimZeros(DeviceID)
            If AllowInvalid = False Then
                Return InternalAddParticipant(DeviceID)
            Else
                If oExistingDeviceIDCounts.ContainsKey(DeviceID) = True Then
                    Dim oParticipant As New TPParticipant(Me, DeviceID)
                    oParticipants.Add(oParticipant)
                    oParticipant.bValid = False
                    oExistingDeviceIDCounts(DeviceID) += 1
                    If oParticipantLookup.ContainsKey(DeviceID) Then
                        oParticipantLookup(DeviceID).bValid = False
                        oParticipantLookup.Remove(DeviceID)
                    End If

                    Return oParticipant
                Else
                    Dim oParticipant As New TPParticipant(Me, DeviceID)
                    oParticipants.Add(oParticipant)
                    oParticipantLookup.Add(LTrimZeros(DeviceID), oParticipant)
                    oExistingDeviceIDCounts.Add(DeviceID, 1)
                    Return oParticipant
                End If
            End If
        End Function
        Public Sub New()
        End Sub
        Public ReadOnly Property IsAutoList() As Boolean
            Get
                Return bAutoList
            End Get
        End Property
        ''' <summary>
        ''' Clears every participant's header values, drops those without responses from the roster
        ''' and both maps, sets the session non-anonymous and replays stored user data.
        ''' </summary>
        Public Sub MakeAutoList()
            Dim i As Integer = 0
            While i < oParticipants.Count
                Dim oPart As TPParticipant = oParticipants(i)
                oPart.oHeaders.Clear()
                If oPart.oResponses.Count = 0 Then
                    oParticipants.RemoveAt(i)
                    oParticipantLookup.Remove(oPart.DeviceID)
                    oExistingDeviceIDCounts.Remove(oPart.DeviceID)
                Else
                    i += 1
                End If
            End While
            oSession.Anonymous = False
            bAutoList = True
            For Each oData As TPUserData In oUserData.Values
                ProcessUserData(oData)
            Next
        End Sub
        ''' <summary>
        ''' Clears participant header values and drops participants without responses, then empties
        ''' all ID counts, so Valid reads True until new IDs are counted, and marks the session
        ''' anonymous.
        ''' </summary>
        Public Sub MakeAnonymousList()
            Dim i As Integer = 0
            While i < oParticipants.Count
                Dim oPart As TPParticipant = oParticipants(i)
                oPart.oHeaders.Clear()
                If oPart.oResponses.Count = 0 Then
                    oParticipants.RemoveAt(i)
                    oParticipantLookup.Remove(oPart.DeviceID)
                Else
                    i += 1
                End If
            End While
            oExistingDeviceIDCounts.Clear()
            bAutoList = False
            oSession.Anonymous = True
        End Sub
        ''' <summary>
        ''' Name, mode flags and stored user data are left unchanged.
        ''' </summary>
        Public Sub Clear()
            oParticipants.Clear()
            oParticipantLookup.Clear()
            oExistingDeviceIDCounts.Clear()
            oUnassignedAnonymous.Clear()
            oHeaders.Clear()
            Demographics.Clear()
        End Sub
        ''' <summary>
        ''' Matches item elements at any depth; each needs a type attribute. field adds a plain
        ''' header, group adds a group header checked only when the checked attribute reads TRUE in
        ''' any letter case, and other types are ignored.
        ''' </summary>
        Private Sub LoadHeaders(ByVal oHeaderNodes As XmlElement)
            For Each oNode As XmlElement In oHeaderNodes.GetElementsByTagName("item")
                Select Case LCase(oNode.Attributes("type").Value)
                    Case "field"
                        AddHeader(oNode.InnerText)
                    Case "group"
                        If oNode.HasAttribute("checked") AndAlso oNode.Attributes("checked").Value.ToUpper = "TRUE" Then
                            AddGroupHeader(oNode.InnerText, CBool(oNode.Attributes("checked").Value))
                        Else
                            AddGroupHeader(oNode.InnerText, False)
                        End If
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Converts a roster read from the older layout: drops three headers and re-keys each
        ''' participant to the ID stored under $$$REALID$$$, mirroring the change in both maps and
        ''' in each answered question's response table.
        ''' </summary>
        Friend Sub Fix2006()
            'We need to strip out the headers we don't use anymore
            RemoveHeader("Location")
            RemoveHeader("Device #")
            RemoveHeader("Device ID")

            Dim i As Integer = 1
            For Each oPart As TPParticipant In Participants
                Dim sNewID As String = oPart.Header("$$$REALID$$$")
                If sNewID = "" Then
                    ' An empty stored ID takes the next unused number: if key 1 is taken, two such
                    ' participants get 2 and 3, since i skips taken numbers and advances after
                    ' each use.
                    While oParticipantLookup.ContainsKey(CStr(i))
                        i += 1
                    End While
                    sNewID = CStr(i)
                    i += 1
                End If
                Dim sOldID As String = oPart.sDeviceID
                oPart.sDeviceID = sNewID
                oParticipantLookup.Remove(sOldID)
                oExistingDeviceIDCounts.Remove(sOldID)
                ' Two participants with the same stored ID make Dictionary.Add raise here.
                oParticipantLookup.Add(sNewID, oPart)
                oExistingDeviceIDCounts.Add(sNewID, 1)
                ' Question response tables are keyed by device ID, so each response moves to the
                ' new key.
                For Each oResponse As TPResponse In oPart.Responses
                    oResponse.Question.oResponses.Remove(sOldID)
                    oResponse.Question.oResponses.Add(sNewID, oResponse)
                Next
            Next
        End Sub

        ''' <summary>
        ''' Participants are keyed by location and unitid joined with "::" until Fix2006 applies the
        ''' id kept under $$$REALID$$$. Returns True or raises on a missing element or attribute.
        ''' </summary>
        Friend Function Load2006(ByVal oDoc As XmlDocument) As Boolean
            Dim oPartList As XmlElement = CType(oDoc.GetElementsByTagName("participantlist").Item(0), XmlElement)
            For Each oNode As XmlNode In oPartList.ChildNodes
                Select Case oNode.Name
                    Case "headeritems"
                        LoadHeaders(oNode)
                    Case "participants"
                        Dim sDeviceID As String
                        For Each oPartNode As XmlNode In oNode.ChildNodes
                            sDeviceID = oPartNode.Attributes("location").Value & "::" & oPartNode.Attributes("unitid").Value
                            Dim oPart As TPParticipant = AddParticipant(sDeviceID)
                            oPart.Header("$$$REALID$$$") = oPartNode.Attributes("id").Value
                            oPart.Load(oPartNode)
                        Next
                End Select
            Next
            Return True
        End Function
        ''' <summary>
        ''' Name is the text after the last slash of the base URI with its last extension removed,
        ''' e.g. .../lists/Class A.xml gives Class A; with no dot Remove raises and Name becomes
        ''' empty. Existing contents are not cleared first.
        ''' </summary>
        Public Function Load(ByVal oDoc As XmlDocument) As Boolean
            bAutoList = False
            Try
                Name = oDoc.BaseURI
                Name = Name.Substring(Name.LastIndexOf("/") + 1)
                Name = Name.Remove(Name.LastIndexOf("."))
            Catch ex As Exception
                Name = ""
            End Try
            Dim oPartList As XmlElement = CType(oDoc.GetElementsByTagName("participantlist").Item(0), XmlElement)
            ' No plistversion value marks the older layout, which is loaded and then remapped.
            If GetAttrValue(oPartList.Attributes("plistversion")) Is Nothing Then
                Dim bLoaded As Boolean = Load2006(oDoc)
                If bLoaded Then Fix2006()
                Return bLoaded
            End If
            For Each oNode As XmlNode In oPartList.ChildNodes
                Select Case oNode.Name
                    Case "headeritems"
                        LoadHeaders(oNode)
                    Case "participants"
                        For Each oPartNode As XmlNode In oNode.ChildNodes
                            ' Repeated IDs are kept as separate participants marked invalid rather
                            ' than merged.
                            Dim oPart As TPParticipant = AddParticipant(LTrimZeros(oPartNode.Attributes("id").Value), True)
                            oPart.Load(oPartNode)
                        Next
                End Select
            Next
            Return True
        End Function
        ''' <summary>
        ''' Builds a fresh document with a participantlist root and fills it through the element
        ''' overload.
        ''' </summary>
        Public Function Save() As XmlDocument
            Dim oDoc As New XmlDocument
            Dim oRoot As XmlElement = oDoc.CreateElement("participantlist")
            oDoc.AppendChild(oRoot)
            Save(oRoot)
            Return oDoc
        End Function
        ''' <summary>
        ''' Writes the version, name, header items and each participant in roster order.
        ''' </summary>
        Public Function Save(ByVal oPartList As XmlElement) As Boolean
            oPartList.SetAttribute("plistversion", "2008")
            oPartList.SetAttribute("name", Name)
            Dim oHeaderItems As XmlElement = oPartList.OwnerDocument.CreateElement("headeritems")
            oHeaderItems.SetAttribute("count", CStr(oHeaders.Count))
            oPartList.AppendChild(oHeaderItems)
            ' Adds a Device ID field header to the live list if absent, so it remains after Save
            ' returns.
            AddHeader("Device ID")
            For Each oHeader As TPParticipantHeader In oHeaders
                Dim oHeaderNode As XmlElement = oPartList.OwnerDocument.CreateElement("item")
                oHeaderItems.AppendChild(oHeaderNode)
                ' Standard and plain headers both save as field; only groups carry checked,
                ' written as True or False, which LoadHeaders compares regardless of case.
                If oHeader.bStandard Then
                    oHeaderNode.SetAttribute("type", "field")
                    oHeaderNode.InnerText = oHeader.Name
                ElseIf oHeader.bGroup Then
                    oHeaderNode.SetAttribute("type", "group")
                    oHeaderNode.SetAttribute("checked", CStr(oHeader.Checked))
                    oHeaderNode.InnerText = oHeader.Name
                Else
                    oHeaderNode.SetAttribute("type", "field")
                    oHeaderNode.InnerText = oHeader.Name
                End If
            Next
            oHeaderItems = oPartList.OwnerDocument.CreateElement("participants")
            oHeaderItems.SetAttribute("count", CStr(oParticipants.Count))
            oPartList.AppendChild(oHeaderItems)
            For Each oPart As TPParticipant In oParticipants
                Dim oNode As XmlElement = oPartList.OwnerDocument.CreateElement("participant")
                oPart.Save(oNode)
                oHeaderItems.AppendChild(oNode)
            Next
        End Function
    End Class

End Namespace
