' TPQuestion is the abstract base for a session's questions. It holds the question's settings,
' scoring values, standards and its responses keyed by device ID, and it links back to its
' TPSession, whose Key counter gives each question its Key. Subclasses supply per-response
' scoring, AddResponse and results, and the base drives them through Score(), TotalCorrect and
' PercentCorrect, using the bScored flag to avoid repeat scoring. Saving runs SaveAttributes, then
' SaveChildren, then SaveResponses. Loading runs LoadAttribute on each attribute and then
' LoadChild on each child, keeping unrecognized attributes and child elements aside. Each
' participant also stores its response under the question's Key as a string, so Remove and
' ClearResponses must unlink both sides.
Namespace TurningPoint.TPSessionLibrary

#Region "TPQuestion"

    Partial Public MustInherit Class TPQuestion
        ' properties
        Public Const kVALID As String = "01234567890"
#Region "Fields"
        ''' <summary>
        ''' Owning session. The constructor dereferences it at once, so it must not be Nothing.
        ''' Remove, Score and SaveResponses also read its participant list, wager flag and Anonymous
        ''' setting.
        ''' </summary>
        Public Parent As TPSession

#Region "Unique Properties"
        ' unique properties
        Public Key As Integer            ' unique key
        ''' <summary>
        ''' New for every instance. LoadAttribute replaces it with the saved "id", and CopyQuestion
        ''' leaves it alone, so a copy keeps its own identity.
        ''' </summary>
        Public GUID As Guid = System.Guid.NewGuid   ' globally unique id
        ''' <summary>
        ''' Also new for every instance, but the "slideid" attribute and CopyQuestion both overwrite
        ''' it.
        ''' </summary>
        Public SlideID As Guid = System.Guid.NewGuid
#End Region

#Region "Common Properties"
        ' commonly set properties
        Public Text As String            ' question
        Public TextAlias As String       ' optional alias of the question
        Public IncludeNonResponders As Boolean = False
        ''' <summary>
        ''' Set by TotalCorrect and Score(). While it is True, TotalCorrect counts the existing
        ''' states without rescoring, unless it is forced to rescore.
        ''' </summary>
        Friend bScored As Boolean = False
        Friend bAsked As Boolean = False
        Public UseCorrectAnswerIndicator As Boolean = False
#End Region

        ''' <summary>
        ''' Reachable only through ScoringInfo, which cannot swap the object, so callers change its
        ''' members in place.
        ''' </summary>
        Private oScoringInfo As New TPScoringInfo

        'unusual properties
        Private oProperties As SortedList(Of String, String)
        ''' <summary>
        ''' Keyed by each standard's GUID. Adding a GUID that is already present throws, in
        ''' CopyQuestion and in LoadChild alike.
        ''' </summary>
        Public Standards As New SortedList(Of Guid, TPStandard)             ' standards
        Public StartTime As DateTime       ' time the question was activated
        Public EndTime As DateTime         ' time the question was de-activated
        ''' <summary>
        ''' Defaults to the creation time. The saved "date" and "time" children each replace only
        ''' their own half of it.
        ''' </summary>
        Public TimeStamp As Date = Now 'time that this question was added
        Public Team As Boolean = False
        Public Demo As Boolean = False
        Public Anonymous As Boolean = False
        Public Picture As Boolean = False
        Public PriorityRanking As Boolean = False
        Public Order As Integer = 1      ' order the question was asked
        Public ResponseLength As Integer = 1 ' required # of responses for multi-response quest.
        Public ByResponses As Boolean = False
        Public AllowDuplicates As Boolean = False
        Public BulletStyle As eBulletStyle = eBulletStyle.Normal
        Public IsWager As Boolean = False
        Public CaseSensitive As Boolean = False

        ' responses
        Friend oResponses As New SortedList(Of String, TPResponse)

        'unknown xml attributes, usually caused by connecting to a new xml version.
        Public UnknownAttributes As New Dictionary(Of String, String)
        ''' <summary>
        ''' Holds child elements that LoadChild does not recognize, keyed by element name.
        ''' SaveChildren writes them back out before the standards. A second element with the same
        ''' name makes Add throw.
        ''' </summary>
        Public UnknownChildren As New Dictionary(Of String, System.Xml.XmlNode)

        ''' <summary>
        ''' True only while Load2006 runs Load. It makes LoadChild read the responses element in the
        ''' paired 2006 layout.
        ''' </summary>
        Friend bIs2006 As Boolean = False

#End Region


#Region " Public Subs/Functions "

        ''' <summary>
        ''' Increments the session's Key counter before reading it. If the counter starts at 0, the
        ''' first question of the session gets Key 1.
        ''' </summary>
        Sub New(ByVal oParent As TPSession)
            MyBase.New()
            Me.Parent = oParent
            Parent.Key += 1
            Key = CInt(Parent.Key)
        End Sub

        ''' <summary>
        ''' Unlinks the question everywhere: its own responses, each participant's entry under
        ''' CStr(Key), the session's question list and, when it points here, the session's current
        ''' question.
        ''' </summary>
        Public Sub Remove()
            Me.oResponses.Clear()
            For Each Participant As TPParticipant In Parent.ParticipantList.Participants
                Participant.oResponses.Remove(CStr(Key))
            Next
            Parent.oQuestions.Remove(Me)
            If Parent.CurrentQuestion Is Me Then Parent.CurrentQuestion = Nothing
        End Sub
        ''' <summary>
        ''' Calls Score per response only on the first call or when forced, then counts the
        ''' responses whose State is Correct. With no responses it returns 0 but still marks the
        ''' question as scored.
        ''' </summary>
        Public Function TotalCorrect(Optional ByVal bForceRescore As Boolean = False) As Integer
            Dim Response As TPResponse
            Dim iTotal As Integer = 0
            For Each Response In oResponses.Values
                If bForceRescore Or Not bScored Then Score(Response)
                If Response.State = eValueType.Correct Then iTotal += 1
            Next
            bScored = True
            Return iTotal
        End Function

        ''' <summary>
        ''' Returns a fraction, not a percentage: 3 correct out of 4 responses gives 0.75. The count
        ''' check avoids dividing by zero and makes an empty question return 0.
        ''' </summary>
        Public Function PercentCorrect(Optional ByVal bForceRescore As Boolean = False) As Double
            If oResponses.Count > 0 Then
                Return TotalCorrect(bForceRescore) / oResponses.Count
            Else
                Return 0
            End If
        End Function

        ''' <summary>
        ''' Copies settings and scoring values from another question. It does not copy Key, GUID,
        ''' TimeStamp, the start and end times, custom properties, unknown XML or responses.
        ''' Standards are added to the existing list, so a GUID already present here makes Add
        ''' throw.
        ''' </summary>
        Friend Overridable Sub CopyQuestion(ByVal oSource As TPQuestion)
            SlideID = oSource.SlideID
            Text = oSource.Text
            TextAlias = oSource.TextAlias
            IncludeNonResponders = oSource.IncludeNonResponders
            bScored = oSource.bScored
            UseCorrectAnswerIndicator = oSource.UseCorrectAnswerIndicator
            ScoringInfo.Correct = oSource.ScoringInfo.Correct
            ScoringInfo.DefaultScore = oSource.ScoringInfo.DefaultScore
            ScoringInfo.Incorrect = oSource.ScoringInfo.Incorrect
            ScoringInfo.KeywordValue = oSource.ScoringInfo.KeywordValue
            ScoringInfo.KeywordValueType = oSource.ScoringInfo.KeywordValueType
            ScoringInfo.SpeedScoring = oSource.ScoringInfo.SpeedScoring
            For Each Standard As TPStandard In oSource.Standards.Values
                Standards.Add(Standard.GUID, Standard)
            Next
            Team = oSource.Team
            Demo = oSource.Demo
            Anonymous = oSource.Anonymous
            Picture = oSource.Picture
            PriorityRanking = oSource.PriorityRanking
            Order = oSource.Order
            ResponseLength = oSource.ResponseLength
            ByResponses = oSource.ByResponses
            AllowDuplicates = oSource.AllowDuplicates
            BulletStyle = oSource.BulletStyle
            IsWager = oSource.IsWager
            CaseSensitive = oSource.CaseSensitive
        End Sub

        ''' <summary>
        ''' Snapshots the responses first because each TPResponse.Remove deletes the response from
        ''' oResponses and from its participant. Doing that while enumerating oResponses.Values
        ''' directly would break the enumeration.
        ''' </summary>
        Sub ClearResponses()
            Dim oList As New List(Of TPResponse)
            For Each oResponse As TPResponse In oResponses.Values
                oList.Add(oResponse)
            Next
            Do While oList.Count > 0
                oList(0).Remove()
                oList.RemoveAt(0)
            Loop
        End Sub

        ReadOnly Property ResponseCount() As Integer
            Get
                Return oResponses.Count
            End Get
        End Property

        ReadOnly Property Responses() As IEnumerable(Of TPResponse)
            Get
                Return oResponses.Values
            End Get
        End Property
        ''' <summary>
        ''' Index is a position in the list's key order, which is sorted by device ID. An
        ''' out-of-range index returns Nothing instead of throwing.
        ''' </summary>
        ReadOnly Property Responses(ByVal Index As Integer) As TPResponse
            Get
                If (Index >= 0) And (Index < oResponses.Count) Then
                    Return oResponses.Values(Index)
                Else
                    Return Nothing
                End If
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing when that device has not responded.
        ''' </summary>
        ReadOnly Property Responses(ByVal DeviceID As String) As TPResponse
            Get
                If oResponses.ContainsKey(DeviceID) Then
                    Return oResponses(DeviceID)
                End If
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Joins the answer texts with semicolons; answers A, B and C give "A;B;C". The flag adds
        ''' the separator before every answer except the first. It needs a subclass whose Answers is
        ''' not Nothing.
        ''' </summary>
        ReadOnly Property KeywordString() As String
            Get
                Dim sValue As String = ""
                Dim bFirst As Boolean = False
                For Each oAnswer As TPAnswer In Answers
                    If bFirst Then sValue &= ";"
                    sValue &= oAnswer.Text
                    bFirst = True
                Next
                Return sValue
            End Get
        End Property
        ''' <summary>
        ''' Text form of the keyword scoring. Correct and NoValue map to words, Value maps to the
        ''' number, and every other type reads as "incorrect".
        ''' </summary>
        Public Property KeywordValue() As String
            Get
                Select Case ScoringInfo.KeywordValueType
                    Case eValueType.Correct
                        Return "correct"
                    Case eValueType.NoValue
                        Return "no value"
                    Case eValueType.Value
                        Return CStr(ScoringInfo.KeywordValue)
                    Case Else
                        Return "incorrect"
                End Select
            End Get
            Set(ByVal newVal As String)
                Dim sNewVal As String
                ' The two words are matched case-insensitively. "2.5" stores 2.5 with type Value,
                ' and any other text falls back to NoValue.
                sNewVal = LCase(newVal)
                If (sNewVal = "correct") Then
                    ScoringInfo.KeywordValueType = eValueType.Correct
                ElseIf (sNewVal = "no value") Then
                    ScoringInfo.KeywordValueType = eValueType.NoValue
                ElseIf IsNumeric(newVal) Then
                    ScoringInfo.KeywordValue = CDbl(newVal)
                    ScoringInfo.KeywordValueType = eValueType.Value
                Else
                    ScoringInfo.KeywordValueType = eValueType.NoValue
                End If
            End Set
        End Property
        ''' <summary>
        ''' Scores every response, except when the session has an active wager. In that case it
        ''' scores only responses from devices in the participant list, adding the stake for a
        ''' correct answer and subtracting it otherwise.
        ''' </summary>
        Public Overridable Sub Score()
            Dim dVal As Double
            bScored = True
            'we need to score based on the participant's wager
            If Parent.ActiveWager Then
                ''If this is a wagered question, iterate through the participants
                ''and score them now. Due to iPhones, not all keywords have wagers
                ''we handle those that are in the room
                For Each Participant As TPParticipant In Parent.ParticipantList.Participants
                    Dim Response As TPResponse = Responses(Participant.DeviceID)
                    If Response Is Nothing Then Continue For
                    ' The stake is taken before Score(Response), because point changes flow into
                    ' Participant.Score. For example, Score 10 and Wager 3 give a stake of 30.
                    dVal = Participant.Score * Participant.Wager 'we use how much the user just wagered, not what the user had, hence .Score. We score it now to save time later (PercentCorrect) 
                    Score(Response)
                    If Response.State = eValueType.Correct Then
                        ' Going through the Points setter moves the participant's Score by the
                        ' same amount.
                        Response.Points += dVal
                    Else
                        Response.Points -= dVal
                    End If
                Next
                ''this ends the wager transaction, reset us for new wagering
                Parent.ActiveWager = False
            Else
                For Each Response As TPResponse In oResponses.Values
                    Me.Score(Response)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Writes fixed value, multiresponse and zerobased attributes and maps the question type to
        ''' a one-letter code. A type not listed here writes no type attribute. Booleans are written
        ''' as "True" or "False".
        ''' </summary>
        Protected Sub SaveAttributes(ByVal oNode As System.Xml.XmlElement)
            'save question attributes
            oNode.SetAttribute("slideid", Common.ShowGUID(SlideID))
            oNode.SetAttribute("id", Common.ShowGUID(Me.GUID))
            oNode.SetAttribute("order", CStr(Order))
            oNode.SetAttribute("value", "1")
            oNode.SetAttribute("multiresponse", CStr(1))
            Select Case TPQuestionType
                Case eQuestionType.SingleResponse : oNode.SetAttribute("type", "Q")
                Case eQuestionType.MultiChoice : oNode.SetAttribute("type", "Q") 'This must be Q even if the Question is multi4
                Case eQuestionType.FillBlank : oNode.SetAttribute("type", "F")
                Case eQuestionType.M2M : oNode.SetAttribute("type", "M")
                Case eQuestionType.Essay : oNode.SetAttribute("type", "E")
            End Select
            oNode.SetAttribute("cvalue", CStr(Me.ScoringInfo.Correct))
            oNode.SetAttribute("ivalue", CStr(Me.ScoringInfo.Incorrect))
            oNode.SetAttribute("speed", CStr(Me.ScoringInfo.SpeedScoring))
            oNode.SetAttribute("demo", CStr(Me.Demo))
            oNode.SetAttribute("team", CStr(Me.Team))
            oNode.SetAttribute("anonymous", CStr(Me.Anonymous))
            oNode.SetAttribute("picture", CStr(Me.Picture))
            oNode.SetAttribute("priorityranking", CStr(Me.PriorityRanking))
            oNode.SetAttribute("zerobased", CStr(False))
        End Sub

        ''' <summary>
        ''' Reads back one attribute written by SaveAttributes. "type", "value", "multiresponse" and
        ''' "zerobased" are fixed by the question's class; attributes not known here are kept in
        ''' UnknownAttributes.
        ''' </summary>
        Protected Sub LoadAttribute(ByVal oAttribute As System.Xml.XmlNode)
            ' Names are compared lower-cased, so "SlideID" and "slideid" both match.
            Select Case LCase(oAttribute.Name)
                ' New Guid throws FormatException on a malformed value, which aborts the whole
                ' Load.
                Case "slideid" : SlideID = New Guid(oAttribute.Value)
                Case "id" : Me.GUID = New Guid(oAttribute.Value)
                ' Val reads leading digits, so "3rd" gives 3 and non-numeric text gives 0.
                Case "order" : Order = CInt(Val(oAttribute.Value))
                Case "type", "value", "multiresponse", "zerobased"
                Case "cvalue" : Me.ScoringInfo.Correct = CDbl(oAttribute.Value)
                Case "ivalue" : Me.ScoringInfo.Incorrect = CDbl(oAttribute.Value)
                Case "speed" : Me.ScoringInfo.SpeedScoring = Common.ReadBoolean(oAttribute.Value)
                Case "demo" : Me.Demo = Common.ReadBoolean(oAttribute.Value)
                Case "team" : Me.Team = Common.ReadBoolean(oAttribute.Value)
                Case "picture" : Me.Picture = Common.ReadBoolean(oAttribute.Value)
                Case "priorityranking" : Me.PriorityRanking = Common.ReadBoolean(oAttribute.Value)
                Case Else
                    ' Stored under the name as written; a repeated name overwrites the earlier
                    ' value.
                    UnknownAttributes(oAttribute.Name) = oAttribute.Value
            End Select
        End Sub

        ''' <summary>
        ''' Imports unknown children deeply because they belong to the document they were loaded
        ''' from. It then writes the standards with their count, the text, the alias, and the
        ''' timestamp split into culture-formatted date and time parts, which LoadChild recombines.
        ''' </summary>
        Protected Sub SaveChildren(ByVal oNode As System.Xml.XmlElement)
            'save question children
            Dim oStandard As TPStandard
            For Each oChild As Xml.XmlNode In UnknownChildren.Values
                oNode.AppendChild(oNode.OwnerDocument.ImportNode(oChild, True))
            Next

            'save standards
            Dim oStandards As Xml.XmlElement = oNode.OwnerDocument.CreateElement("standards")
            oStandards.SetAttribute("count", CStr(Standards.Count))
            oNode.AppendChild(oStandards)
            For Each oStandard In Standards.Values
                Dim oChild As Xml.XmlElement = oNode.OwnerDocument.CreateElement("standard")
                oChild.SetAttribute("id", Common.ShowGUID(oStandard.GUID))
                oChild.InnerText = oStandard.Text
                oStandards.AppendChild(oChild)
            Next
            'text
            Dim oText As Xml.XmlElement
            oText = oNode.OwnerDocument.CreateElement("text")
            oText.InnerText = Text
            oNode.AppendChild(oText)
            oText = oNode.OwnerDocument.CreateElement("alias")
            oText.InnerText = TextAlias
            oNode.AppendChild(oText)
            oText = oNode.OwnerDocument.CreateElement("date")
            oText.InnerText = Me.TimeStamp.Date.ToShortDateString
            oNode.AppendChild(oText)
            oText = oNode.OwnerDocument.CreateElement("time")
            oText.InnerText = Me.TimeStamp.ToLongTimeString
            oNode.AppendChild(oText)

        End Sub

        ''' <summary>
        ''' Stores the start and end times as tick counts, which LoadChild reads back with
        ''' DateTime.FromBinary. For M2M questions only the responses element carrying those times
        ''' is written.
        ''' </summary>
        Protected Sub SaveResponses(ByVal oNode As System.Xml.XmlElement)
            Dim oChild As Xml.XmlElement
            'save responses
            Dim oResp As Xml.XmlElement = oNode.OwnerDocument.CreateElement("responses")
            'save start time
            oResp.SetAttribute("starttime", CStr(Me.StartTime.Ticks))
            oResp.SetAttribute("endtime", CStr(Me.EndTime.Ticks))
            oNode.AppendChild(oResp)

            If TPQuestionType = eQuestionType.M2M Then Exit Sub
            For Each Response As TPResponse In oResponses.Values
                oChild = oNode.OwnerDocument.CreateElement("response")
                ' In an anonymous session the anonymous name replaces the device ID, and on load
                ' that name becomes the response's key.
                If Parent.Anonymous Then
                    oChild.SetAttribute("id", Response.Participant.AnonymousName)
                Else
                    oChild.SetAttribute("id", Response.Participant.DeviceID)
                End If
                oChild.SetAttribute("time", CStr(Response.Time.Ticks))
                oChild.SetAttribute("points", CStr(Response.Points))
                oChild.InnerText = Response.Response
                oResp.AppendChild(oChild)
            Next
        End Sub
        ''' <summary>
        ''' Writes attributes, then children, then responses onto the same element.
        ''' </summary>
        Public Overridable Sub Save(ByVal oNode As System.Xml.XmlElement)
            SaveAttributes(oNode)
            SaveChildren(oNode)
            SaveResponses(oNode)
        End Sub

        ''' <summary>
        ''' Sets bIs2006 only around Load, so LoadChild uses the older responses format for this
        ''' call alone.
        ''' </summary>
        Friend Sub Load2006(ByVal oNode As Xml.XmlNode)
            bIs2006 = True
            Load(oNode)
            bIs2006 = False
        End Sub

        ''' <summary>
        ''' Reads child nodes in pairs. The fourth comma field of the first node lists response
        ''' texts separated by ";", and the second node's fourth field lists matching binary
        ''' timestamps. Each slot's key is the head's location plus a counter that starts at its
        ''' "start" attribute. For example, location "A", start 5 and "1;-;3" add "A::5" with "1"
        ''' and "A::7" with "3", because "-" slots are skipped but still counted.
        ''' </summary>
        Private Sub Load2006Responses(ByVal oNode As Xml.XmlNode)
            Dim i As Integer
            i = 0

            Do While i < oNode.ChildNodes.Count
                Dim oHead As Xml.XmlNode = oNode.ChildNodes.Item(i)
                Dim oTail As Xml.XmlNode = oNode.ChildNodes.Item(i + 1)
                ' The limit of 4 keeps any further commas inside the fourth field.
                Dim sHead() As String = Split(oHead.InnerText, ",", 4)
                Dim sDevices() As String = Split(sHead(3), ";")
                sHead = Split(oTail.InnerText, ",", 4)
                Dim sResponses() As String = Split(sHead(3), ";")
                Dim dTime As Integer = CInt(oHead.Attributes("start").Value)
                For j As Integer = 0 To sDevices.Length - 1
                    If sDevices(j) <> "-" Then
                        Me.AddResponse(oHead.Attributes("location").Value & "::" & CStr(dTime), sDevices(j), DateTime.FromBinary(CLng(sResponses(j))))
                    End If
                    dTime += 1
                Next
                i += 2
            Loop

        End Sub

        Protected Sub LoadChild(ByVal oChild As Xml.XmlNode)
            Dim oKid As Xml.XmlNode
            Dim oStandard As TPStandard
            Dim oResponse As TPResponse
            Select Case LCase(oChild.Name)
                Case "text"
                    Me.Text = oChild.InnerText
                Case "alias"
                    Me.TextAlias = oChild.InnerText
                Case "date" 'legacy
                    ' Replaces the date part and keeps the current time of day.
                    Me.TimeStamp = CDate(oChild.InnerText) + Me.TimeStamp.TimeOfDay
                Case "time" 'legacy
                    ' A time-only string converts to a Date with no date part, so its ticks equal
                    ' the time of day, and they are added to the current date. Because each case
                    ' keeps the other half, "date" and "time" can come in either order.
                    Me.TimeStamp = DateTime.FromBinary(CDate(oChild.InnerText).Ticks + Me.TimeStamp.Date.Ticks)
                Case "standards"
                    For Each oKid In oChild.ChildNodes
                        Dim sGUID As String = oKid.Attributes("id").Value.ToString.ToUpper
                        Dim StandardID As Guid
                        ' An "NA" id, in any letter case, becomes the empty Guid; two such
                        ' standards would collide in Standards.
                        If sGUID = "NA" Then
                            StandardID = New Guid
                        Else
                            StandardID = New Guid(oKid.Attributes("id").Value)
                        End If
                        oStandard = New TPStandard(StandardID, oKid.InnerText)
                        Standards.Add(oStandard.GUID, oStandard)
                    Next
                Case "responses"
                    Me.StartTime = System.DateTime.FromBinary(CLng(oChild.Attributes("starttime").Value))
                    Me.EndTime = System.DateTime.FromBinary(CLng(oChild.Attributes("endtime").Value))
                    ' Drops existing responses so that a reload does not mix two sets.
                    Me.oResponses.Clear()
                    ' Attempt to parse in the new metadata internally, externally, we're still the same... For now
                    If bIs2006 Then
                        Load2006Responses(oChild)
                    Else
                        For Each oKid In oChild.ChildNodes
                            Dim sDeviceID As String = oKid.Attributes("id").Value
                            oResponse = Me.AddResponse(sDeviceID, oKid.InnerText, DateTime.FromBinary(CLng(oKid.Attributes("time").Value)))
                            ' AddResponse may return Nothing, and empty responses are left
                            ' unscored. Score runs before the saved points are applied because
                            ' scoring can set Points; the saved value then overrides it.
                            If Not oResponse Is Nothing AndAlso oResponse.Response <> "" Then
                                Me.Score(oResponse)
                                oResponse.Points = CDbl(oKid.Attributes("points").Value)
                            End If
                        Next
                    End If
                Case Else
                    ' Dictionary.Add throws if a second unknown element has the same name.
                    UnknownChildren.Add(oChild.Name, oChild)
            End Select
        End Sub

        ''' <summary>
        ''' Attributes load before children, so the cvalue and ivalue scoring values are already set
        ''' when LoadChild scores responses.
        ''' </summary>
        Public Overridable Sub Load(ByVal oNode As Xml.XmlNode)

            'load all of the attributes
            For Each oAttribute As Xml.XmlNode In oNode.Attributes
                LoadAttribute(oAttribute)
            Next

            'load all of the child elements
            For Each oChild As Xml.XmlNode In oNode.ChildNodes
                LoadChild(oChild)
            Next
        End Sub

#End Region


#Region "Overridables"
        ' required overrides
        Public MustOverride Function GetResults() As TPResults
        Public MustOverride Function GetResults(ByVal oList As ICollection(Of TPParticipant)) As TPResults
        ''' <summary>
        ''' LoadChild treats a Nothing return as a skipped response.
        ''' </summary>
        Public MustOverride Function AddResponse(ByVal DeviceID As String, ByVal Response As String, ByVal TimeStamp As DateTime) As TPResponse
        ''' <summary>
        ''' Per-response scoring called by Score(), TotalCorrect and LoadChild. TotalCorrect counts
        ''' Response.State after this call.
        ''' </summary>
        Public MustOverride Function Score(ByVal Response As TPResponse) As Double
        Public ReadOnly Property ScoringInfo() As TPScoringInfo
            Get
                Return Me.oScoringInfo
            End Get
        End Property
        ' optional overrides
        Overridable ReadOnly Property MaxPoints() As Double
            Get
                Return 0
            End Get
        End Property
        ''' <summary>
        ''' Defaults to the unfiltered GetResults.
        ''' </summary>
        Public Overridable Function GetReportResults() As TPResults
            Return Me.GetResults()
        End Function
#End Region

        Public MustOverride ReadOnly Property TPQuestionType() As eQuestionType

        Public Property Asked() As Boolean
            Get
                Return bAsked
            End Get
            Set(ByVal Value As Boolean)
                Me.bAsked = Value
            End Set
        End Property

        ''' <summary>
        ''' Custom string properties. Keys are upper-cased, so lookups ignore case. The list is
        ''' created on the first set, and a get before any set returns Nothing.
        ''' </summary>
        Default Public Property Item(ByVal Key As String) As String
            Get
                Key = UCase(Key)
                If oProperties Is Nothing Then Return Nothing
                If oProperties.ContainsKey(Key) Then Return oProperties(Key)
                Return Nothing
            End Get
            Set(ByVal Value As String)
                Key = UCase(Key)
                If oProperties Is Nothing Then
                    oProperties = New SortedList(Of String, String)
                    oProperties.Add(Key, Value)
                Else
                    If oProperties.ContainsKey(Key) Then
                        oProperties(Key) = Value
                    Else
                        oProperties.Add(Key, Value)
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Returns the valid answer keys taken from kVALID. With 4 answers, the Zero bullet style
        ''' gives "0123" and any other style gives "1234". Substring throws if AnswerCount exceeds
        ''' the characters left: 11 from position 0, 10 from position 1.
        ''' </summary>
        Overridable ReadOnly Property Valid() As String
            Get
                If Me.BulletStyle = eBulletStyle.Zero Then
                    Return kVALID.Substring(0, AnswerCount)
                Else
                    Return kVALID.Substring(1, AnswerCount)
                End If
            End Get
        End Property

        ''' <summary>
        ''' These base defaults return Nothing, do nothing or return 0; question types that have
        ''' answers override them.
        ''' </summary>
        Overridable ReadOnly Property Answers() As IEnumerable(Of TPAnswer)
            Get
                Return Nothing
            End Get
        End Property

        Public Overridable Function AnswerLookup(ByVal Response As Integer) As TPAnswer
            Return Nothing
        End Function

        Overridable ReadOnly Property Answers(ByVal Index As Integer) As TPAnswer
            Get
                Return Nothing
            End Get
        End Property

        Public Overridable Sub SetAnswers(ByVal Answers() As String)
        End Sub
        Public Overridable Sub RemoveAnswer(ByVal Index As Integer)
        End Sub
        Public Overridable Sub ClearAnswers()
        End Sub
        Public Overridable Sub MoveAnswer(ByVal OldIndex As Integer, ByVal NewIndex As Integer)
        End Sub
        Public Overridable Sub AddAnswer(ByVal Text As String, Optional ByVal valueType As eValueType = eValueType.NoValue, Optional ByVal Points As Double = 0)
        End Sub

        Overridable ReadOnly Property AnswerCount() As Integer
            Get
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' False unless a subclass overrides it.
        ''' </summary>
        Public Overridable ReadOnly Property IsGraded() As Boolean
            Get
                Return False
            End Get
        End Property


    End Class

#End Region

End Namespace
