' Keeps the in-memory state of a polling session and mirrors it into an XML session document,
' which most writers save to TPSession.xml in the current-session folder right after changing it.
' Nested structures hold the participant list (device IDs kept in step with per-participant field
' arrays), question and session details, team groups and ranking results, and Data owns one
' instance of each. CreateSessionDocument has to run before the writers, because WriteQuestion,
' WriteFeedback, WriteComparativeLink, WriteRankingData, the standards methods and the
' participant-list methods all reach into m_oXMLDoc and the children of its root. Participant
' lists come from files, are converted when they lack a plistversion attribute, and are loaded
' into m_oCurrentParticipantList. UpdateParticipantList then merges them with live device data.
Namespace TurningPoint
Public Class Data

    ''' <summary>
    ''' One participant row: an ID plus an array of field strings whose positions follow
    ''' ParticipantList.HeaderIndex, so field 0 lines up with the first header. As a Structure it is
    ''' copied on every read from a List, but the copy still points at the same _UserFields array.
    ''' SetUserField on a copy therefore changes the shared array, while SetUserFields, a growing
    ''' UserFields setter and Clear change only the copy's reference, which is why callers write the
    ''' copy back into the list.
    ''' </summary>
    Public Structure ParticipantInfo
        Private _ID As String
        Private _UserFields As String()

        Public Sub New(ByVal ID As String, ByVal UserFieldsValues As String())
            _ID = ID
            ' The array allocated by ReDim is replaced at once by the assignment, so _UserFields
            ' ends up as the caller's own array rather than a copy, and later edits through either
            ' reference are seen by both. A Nothing argument throws on .Length before anything is
            ' stored.
            ReDim _UserFields(UserFieldsValues.Length - 1)
            _UserFields = UserFieldsValues
        End Sub

        Public Sub SetUserFields(ByVal Values As String())
            ReDim _UserFields(Values.Length - 1)
            _UserFields = Values
        End Sub

        ''' <summary>
        ''' Writes in place only when Index is below the current length; an index at or past the end
        ''' is ignored rather than growing the array, unlike the UserFields setter. A negative Index
        ''' passes the check and throws, as does an instance whose array is Nothing.
        ''' </summary>
        Public Sub SetUserField(ByVal Index As Integer, ByVal Value As String)
            If Index < _UserFields.Length Then
                _UserFields(Index) = Value
            End If
        End Sub

        Public ReadOnly Property ID() As String
            Get
                Return _ID
            End Get
        End Property

        Public Sub SetID(ByVal Data As String)
            _ID = Data
        End Sub

        ''' <summary>
        ''' Reads the array length directly, so it throws for a default-constructed instance or
        ''' after Clear, when _UserFields is Nothing.
        ''' </summary>
        Public ReadOnly Property UserFieldsLength() As Integer
            Get
                Return _UserFields.Length
            End Get
        End Property

        ''' <summary>
        ''' Returns a resized array of iSize + 1 elements without touching _UserFields, because
        ''' ReDim Preserve allocates a new array and copies into it. With three stored fields and
        ''' iSize 4 the result has five elements, the last two Nothing; a smaller iSize truncates.
        ''' When _UserFields is Nothing the result is a fresh array of Nothing values.
        ''' UpdateParticipantList calls it with HeaderIndex.Count - 1 to get one slot per header.
        ''' </summary>
        Default Public ReadOnly Property RawUserFields(ByVal iSize As Integer) As String()
            Get
                Dim newval As String() = _UserFields
                ReDim Preserve newval(iSize)

                Return newval
            End Get
        End Property

        ''' <summary>
        ''' Reads are forgiving: any index outside 0..UBound returns "" instead of throwing. Writes
        ''' past the end grow the array with ReDim Preserve: with two fields, setting index 4 yields
        ''' five slots, and slots 2 and 3 are left Nothing. Both accessors call UBound, so they
        ''' throw when the array is Nothing.
        ''' </summary>
        Public Property UserFields(ByVal index As Integer) As String
            Get
                If index >= 0 AndAlso index <= UBound(_UserFields) Then
                    Return _UserFields(index)
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                If index >= 0 AndAlso index <= UBound(_UserFields) Then
                    _UserFields(index) = value
                Else
                    ReDim Preserve _UserFields(index)
                    _UserFields(index) = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Drops the field array entirely rather than emptying its entries. Afterwards
        ''' UserFieldsLength and UserFields throw until SetUserFields or the constructor supplies a
        ''' new array, while RawUserFields still returns an array of Nothing values.
        ''' </summary>
        Public Sub Clear()
            _UserFields = Nothing
        End Sub
    End Structure

    ''' <summary>
    ''' Participant list for the session. DeviceIDs and ParticipantInfoList are parallel: position i
    ''' in DeviceIDs holds the ID of ParticipantInfoList(i). Each method here that adds a row adds
    ''' to both, and rows are found through DeviceIDs.IndexOf. Rows arriving with an empty device ID
    ''' go to UnknownParticipantInfoList instead. All collections are Nothing until Initialize runs,
    ''' which the Data constructor does.
    ''' </summary>
    Public Structure ParticipantList
        Public DeviceIDs As LookupList
        Public ParticipantInfoList As List(Of ParticipantInfo)
        Public UnknownParticipantInfoList As List(Of ParticipantInfo)
        ''' <summary>
        ''' HeaderIndex lists column header names in file order. HeaderNameHash maps each header
        ''' name to its position in HeaderIndex, which is also the slot that header uses in each
        ''' participant's field array. HeaderDefinitions maps lower-case XML element names to
        ''' display text.
        ''' </summary>
        Public HeaderIndex As List(Of String)
        Public HeaderNameHash As Hashtable
        Public HeaderDefinitions As Hashtable
        Private SearchDeviceID As String
        Private _Initialized As Boolean
        Private _HasParticipants As Boolean
        Private _HasDuplicates As Boolean

        ''' <summary>
        ''' Device IDs recorded by MarkOriginal as rows of a loaded participant-list file, each
        ''' stored once.
        ''' </summary>
        Public OriginalParticipantList As List(Of String)

        Public ReadOnly Property ParticipantCount() As Integer
            Get
                Return Me.ParticipantInfoList.Count
            End Get
        End Property

        Public ReadOnly Property UnknownParticipantCount() As Integer
            Get
                Return Me.UnknownParticipantInfoList.Count
            End Get
        End Property

        Public ReadOnly Property Initialized() As Boolean
            Get
                Return Me._Initialized
            End Get
        End Property

        Public Property HasParticipants() As Boolean
            Get
                Return Me._HasParticipants
            End Get
            Set(ByVal value As Boolean)
                Me._HasParticipants = value
            End Set
        End Property

        Public ReadOnly Property HasDuplicates() As Boolean
            Get
                Return Me._HasDuplicates
            End Get
        End Property

        ''' <summary>
        ''' The first call creates every collection and fills HeaderDefinitions. Later calls empty
        ''' the same collection objects in place instead of replacing them, and leave
        ''' HeaderDefinitions as it is because its content is fixed. Either way the flags end at
        ''' HasParticipants False, HasDuplicates False and Initialized True. RemoveParticipantList
        ''' relies on this to reset the list before a new file is loaded.
        ''' </summary>
        Public Sub Initialize()
            If Me.DeviceIDs Is Nothing Then
                Me.DeviceIDs = New LookupList
                Me.ParticipantInfoList = New List(Of ParticipantInfo)
                Me.UnknownParticipantInfoList = New List(Of ParticipantInfo)
                Me.HeaderIndex = New List(Of String)
                Me.HeaderNameHash = New Hashtable
                Me.OriginalParticipantList = New List(Of String)

                'define a set reference used for if c# is calling into the dll
                Me.HeaderDefinitions = New Hashtable
                ' Keys are the element names used inside participant nodes of a list file.
                ' LoadExistingList turns an element name into its header title by looking up this
                ' value and passing it to GetKeyFromValueShared. Hashtable.Add throws on a
                ' repeated key, so each name can appear only once here.
                Me.HeaderDefinitions.Add("location", DISPLAYTEXT("FieldLoc"))
                Me.HeaderDefinitions.Add("unitid", DISPLAYTEXT("FieldDevNum"))
                Me.HeaderDefinitions.Add("firstname", DISPLAYTEXT("FieldFName"))
                Me.HeaderDefinitions.Add("lastname", DISPLAYTEXT("FieldLName"))
                Me.HeaderDefinitions.Add("id", DISPLAYTEXT("FieldDevID"))
                Me.HeaderDefinitions.Add("weight", DISPLAYTEXT("FieldVote"))
                Me.HeaderDefinitions.Add("company", DISPLAYTEXT("FieldCompany"))
                Me.HeaderDefinitions.Add("title", DISPLAYTEXT("FieldTitle"))
                Me.HeaderDefinitions.Add("address1", DISPLAYTEXT("FieldAdd1"))
                Me.HeaderDefinitions.Add("address2", DISPLAYTEXT("FieldAdd2"))
                Me.HeaderDefinitions.Add("city", DISPLAYTEXT("FieldCity"))
                Me.HeaderDefinitions.Add("stateprovince", DISPLAYTEXT("FieldState"))
                Me.HeaderDefinitions.Add("zippostalcode", DISPLAYTEXT("FieldPostal"))
                Me.HeaderDefinitions.Add("country", DISPLAYTEXT("FieldCountry"))
                Me.HeaderDefinitions.Add("phone1", DISPLAYTEXT("FieldPhone"))
                Me.HeaderDefinitions.Add("mobile", DISPLAYTEXT("FieldMobile"))
                Me.HeaderDefinitions.Add("fax", DISPLAYTEXT("FieldFax"))
                Me.HeaderDefinitions.Add("email", DISPLAYTEXT("FieldEmail"))
                Me.HeaderDefinitions.Add("department", DISPLAYTEXT("FieldDept"))
                Me.HeaderDefinitions.Add("studentid", DISPLAYTEXT("FieldStudID"))
                Me.HeaderDefinitions.Add("userdata", DISPLAYTEXT("FieldUserData"))
                Me.HeaderDefinitions.Add("initialpoints", DISPLAYTEXT("FieldInitPts"))

            Else
                Me.DeviceIDs.Clear()
                Me.ParticipantInfoList.Clear()
                Me.UnknownParticipantInfoList.Clear()
                Me.HeaderIndex.Clear()
                Me.HeaderNameHash.Clear()
                Me.OriginalParticipantList.Clear()
            End If
            Me._HasParticipants = False
            Me._Initialized = True
            Me._HasDuplicates = False
        End Sub

        ''' <summary>
        ''' Looks the ID up in DeviceIDs and returns the row at the same position in
        ''' ParticipantInfoList. An unknown ID yields a default structure whose ID and field array
        ''' are both Nothing, so UserFieldsLength throws on it, while RawUserFields still works and
        ''' returns Nothing-filled slots.
        ''' </summary>
        Public Function GetParticipantInfo(ByVal DeviceID As String) As ParticipantInfo
            If Me.DeviceIDs.Contains(DeviceID) Then
                Return ParticipantInfoList(Me.DeviceIDs.IndexOf(DeviceID))
            Else
                Return New ParticipantInfo
            End If
        End Function

        ''' <summary>
        ''' Returns a default structure when Index is at or past the end; a negative Index passes
        ''' the check and throws from the list indexer.
        ''' </summary>
        Public Function GetParticipantInfo(ByVal Index As Integer) As ParticipantInfo
            If Me.ParticipantInfoList.Count > Index Then
                Return Me.ParticipantInfoList(Index)
            Else
                Return New ParticipantInfo
            End If
        End Function

        ''' <summary>
        ''' Ignores an empty ID and any ID already recorded, so repeated loads of the same row add
        ''' it once.
        ''' </summary>
        Public Sub MarkOriginal(ByVal DeviceID As String)
            If DeviceID <> "" Then
                If Not Me.OriginalParticipantList.Contains(DeviceID) Then
                    Me.OriginalParticipantList.Add(DeviceID)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Adds a new row for an unseen ID, or replaces the field array of the existing row. Unlike
        ''' SetParticipantInfo it does not mark duplicates, so UpdateParticipantList can call it for
        ''' the same device on every pass. An empty ID goes to the unknown list and leaves
        ''' HasParticipants unchanged.
        ''' </summary>
        Public Sub UpdateParticipantInfo(ByVal DeviceID As String, ByVal UserFieldsValues As String())
            If DeviceID <> "" Then
                If Not Me.DeviceIDs.Contains(DeviceID) Then
                    Me.DeviceIDs.Add(DeviceID)
                    Me.ParticipantInfoList.Add(New ParticipantInfo(DeviceID, UserFieldsValues))
                Else
                    ' The row is a Structure, so the list returns a copy; changing it and
                    ' assigning it back to the same index is what actually stores the new field
                    ' array.
                    Dim iIndex As Integer = DeviceIDs.IndexOf(DeviceID)
                    Dim tempinfo As Data.ParticipantInfo
                    tempinfo = Me.ParticipantInfoList(iIndex)
                    tempinfo.SetUserFields(UserFieldsValues)
                    ParticipantInfoList(iIndex) = tempinfo
                End If
                Me._HasParticipants = True
            Else
                Me.UnknownParticipantInfoList.Add(New ParticipantInfo(DeviceID, UserFieldsValues))
            End If
        End Sub

        ''' <summary>
        ''' Adds a row only when the ID is new. An existing row keeps its current fields, and the
        ''' passed values are discarded for it. Empty IDs go to the unknown list as elsewhere.
        ''' </summary>
        Public Sub ClearParticipantInfo_IfBlank(ByVal DeviceID As String, ByVal UserFieldsValues As String())
            If DeviceID <> "" Then
                If Not Me.DeviceIDs.Contains(DeviceID) Then
                    Me.DeviceIDs.Add(DeviceID)
                    Me.ParticipantInfoList.Add(New ParticipantInfo(DeviceID, UserFieldsValues))
                End If
                Me._HasParticipants = True
            Else
                Me.UnknownParticipantInfoList.Add(New ParticipantInfo(DeviceID, UserFieldsValues))
            End If
        End Sub

        ''' <summary>
        ''' Same add-or-replace as UpdateParticipantInfo, but a second call for an ID already
        ''' present also sets HasDuplicates. LoadExistingList uses it for each file row, so an ID
        ''' repeated within one file raises the flag and the later row's fields win.
        ''' </summary>
        Public Sub SetParticipantInfo(ByVal DeviceID As String, ByVal UserFieldsValues As String())
            If DeviceID <> "" Then
                If Not Me.DeviceIDs.Contains(DeviceID) Then
                    Me.DeviceIDs.Add(DeviceID)
                    Me.ParticipantInfoList.Add(New ParticipantInfo(DeviceID, UserFieldsValues))
                Else
                    Dim iIndex As Integer = DeviceIDs.IndexOf(DeviceID)
                    Dim tempinfo As Data.ParticipantInfo
                    tempinfo = Me.ParticipantInfoList(iIndex)
                    tempinfo.SetUserFields(UserFieldsValues)
                    ParticipantInfoList(iIndex) = tempinfo
                    Me._HasDuplicates = True
                End If
                Me._HasParticipants = True
            Else
                Me.UnknownParticipantInfoList.Add(New ParticipantInfo(DeviceID, UserFieldsValues))
            End If
        End Sub

        ''' <summary>
        ''' Empties each row's field array but keeps its ID and position, so DeviceIDs stays aligned
        ''' with ParticipantInfoList. Each row is copied out, cleared and written back because the
        ''' list hands out copies of the structure.
        ''' </summary>
        Public Sub ResetParticipants()
            Dim X As ParticipantInfo
            Dim nIndex As Integer
            For nIndex = 0 To Me.ParticipantInfoList.Count - 1
                X = Me.ParticipantInfoList(nIndex)
                X.Clear()
                Me.ParticipantInfoList(nIndex) = X
            Next
        End Sub
    End Structure

    ''' <summary>
    ''' Holds the session's anonymous flag and its list of question records. Init creates a fresh
    ''' list; Clear empties the existing list, if any, and sets Initialized back to False without
    ''' dropping the list object.
    ''' </summary>
    Public Structure SessionInfo
        Private _AnonymousSession As Boolean
        Private _Initialized As Boolean
        Public m_oQuestionData As List(Of QuestionInfo)

        Public Property AnonymousSession() As Boolean
            Get
                Return Me._AnonymousSession
            End Get
            Set(ByVal value As Boolean)
                Me._AnonymousSession = value
            End Set
        End Property

        Public ReadOnly Property Initialized() As Boolean
            Get
                Return Me._Initialized
            End Get
        End Property

        Public Sub Init()
            Me.m_oQuestionData = New List(Of QuestionInfo)
            Me._Initialized = True
        End Sub

        Public Sub Clear()
            If Not m_oQuestionData Is Nothing Then
                m_oQuestionData.Clear()
            End If
            Me._AnonymousSession = False
            Me._Initialized = False
        End Sub
    End Structure

    ''' <summary>
    ''' Record of one asked question: the settings passed to a constructor, optional
    ''' numeric-response data, answer lists and per-response lists. Every constructor calls
    ''' InitializeLists. A default parameterless value, or a value after Clear, has all lists
    ''' Nothing, and then AddParticipantInfo and AddAnswerToList throw.
    ''' </summary>
    Public Structure QuestionInfo
        Private _QuestionType As String
        Private _PriorityRanking As String
        Private _QuestionText As String
        Private _QuestionAlias As String
        Private _RangeMin As String
        Private _RangeMax As String
        Private _NRCorrectAnswer As String
        Private _NRAnswerValue As String
        Private _DefaultCorrect As Double
        Private _DefaultIncorrect As Double
        Private _Demo As Boolean
        Private _Team As Boolean
        Private _Speed As Boolean
        Private _ZeroBased As Boolean
        Private _Gradeable As Boolean
        Private _Anonymous As Boolean
        Private _IsNumericResponse As Boolean
        Private _AnswersCount As Integer
        Private _QuestionNumber As Integer
        ''' <summary>
        ''' These four answer lists are parallel, one entry per AddAnswerToList call, so index i
        ''' across them describes the same answer.
        ''' </summary>
        Private _AnswersValuesList As List(Of String)
        Private _AnswersList As List(Of String)
        Private _AnswersAliasList As List(Of String)
        Private _AnswersTextList As List(Of String)
        ''' <summary>
        ''' _DevicesResponded, _Responses, _ParticipantPoints and _ParticipantTimes are parallel,
        ''' one entry per AddParticipantInfo call, so index i across them describes the same
        ''' response.
        ''' </summary>
        Private _DevicesResponded As List(Of String)
        Private _Responses As List(Of String)
        Private _ResponsesStartTime As Long
        Private _ResponsesEndTime As Long
        Private _ParticipantPoints As List(Of Double)
        Private _ParticipantTimes As List(Of Long)


        Public Property NRAnswerValue() As String
            Get
                Return Me._NRAnswerValue
            End Get
            Set(ByVal value As String)
                Me._NRAnswerValue = value
            End Set
        End Property

        Public ReadOnly Property Anonymous() As Boolean
            Get
                Return Me._Anonymous
            End Get
        End Property

        Public ReadOnly Property NRCorrectAnswer() As String
            Get
                Return Me._NRCorrectAnswer
            End Get
        End Property

        Public ReadOnly Property RangeMax() As String
            Get
                Return Me._RangeMax
            End Get
        End Property

        Public ReadOnly Property RangeMin() As String
            Get
                Return Me._RangeMin
            End Get
        End Property

        Public ReadOnly Property IsNumericResponse() As Boolean
            Get
                Return Me._IsNumericResponse
            End Get
        End Property

        Public ReadOnly Property Type() As String
            Get
                Return Me._QuestionType
            End Get
        End Property

        Public ReadOnly Property PriorityRanking() As String
            Get
                Return Me._PriorityRanking
            End Get
        End Property

        Public ReadOnly Property QuestionText() As String
            Get
                Return Me._QuestionText
            End Get
        End Property

        Public ReadOnly Property QuestionAlias() As String
            Get
                Return Me._QuestionAlias
            End Get
        End Property

        Public ReadOnly Property DefaultCorrect() As Double
            Get
                Return Me._DefaultCorrect
            End Get
        End Property

        Public ReadOnly Property DefaultIncorrect() As Double
            Get
                Return Me._DefaultIncorrect
            End Get
        End Property

        Public ReadOnly Property Demo() As Boolean
            Get
                Return Me._Demo
            End Get
        End Property

        Public ReadOnly Property Team() As Boolean
            Get
                Return Me._Team
            End Get
        End Property

        Public ReadOnly Property ZeroBased() As Boolean
            Get
                Return Me._ZeroBased
            End Get
        End Property

        Public ReadOnly Property Speed() As Boolean
            Get
                Return Me._Speed
            End Get
        End Property

        Public ReadOnly Property AnswersCount() As Integer
            Get
                Return Me._AnswersCount
            End Get
        End Property

        Public Property Gradeable() As Boolean
            Get
                Return Me._Gradeable
            End Get
            Set(ByVal value As Boolean)
                Me._Gradeable = value
            End Set
        End Property

        Public Property QuestionNumber() As Integer
            Get
                Return Me._QuestionNumber
            End Get
            Set(ByVal value As Integer)
                Me._QuestionNumber = value
            End Set
        End Property

        Public ReadOnly Property ResponsesStartTime() As Long
            Get
                Return Me._ResponsesStartTime
            End Get
        End Property

        Public ReadOnly Property ResponsesEndTime() As Long
            Get
                Return Me._ResponsesEndTime
            End Get
        End Property

        Public ReadOnly Property AnswersValuesList() As List(Of String)
            Get
                Return Me._AnswersValuesList
            End Get
        End Property

        Public ReadOnly Property AnswersList() As List(Of String)
            Get
                Return Me._AnswersList
            End Get
        End Property

        Public ReadOnly Property DevicesResponded() As List(Of String)
            Get
                Return Me._DevicesResponded
            End Get
        End Property

        Public ReadOnly Property AnswersAliasList() As List(Of String)
            Get
                Return Me._AnswersAliasList
            End Get
        End Property

        Public ReadOnly Property AnswersTextList() As List(Of String)
            Get
                Return Me._AnswersTextList
            End Get
        End Property

        Public ReadOnly Property ParticipantPoints() As List(Of Double)
            Get
                Return Me._ParticipantPoints
            End Get
        End Property

        Public ReadOnly Property ParticipantTimes() As List(Of Long)
            Get
                Return Me._ParticipantTimes
            End Get
        End Property

        Public ReadOnly Property Responses() As List(Of String)
            Get
                Return Me._Responses
            End Get
        End Property

        ''' <summary>
        ''' Creates all eight lists empty; each constructor calls it last, so the lists exist before
        ''' any Add method runs.
        ''' </summary>
        Private Sub InitializeLists()
            Me._AnswersValuesList = New List(Of String)
            Me._AnswersTextList = New List(Of String)
            Me._AnswersList = New List(Of String)
            Me._AnswersAliasList = New List(Of String)
            Me._DevicesResponded = New List(Of String)
            Me._ParticipantPoints = New List(Of Double)
            Me._ParticipantTimes = New List(Of Long)
            Me._Responses = New List(Of String)
        End Sub

        ''' <summary>
        ''' Resets settings to empty strings, zeros and False and drops every list to Nothing;
        ''' _Anonymous keeps its value.
        ''' </summary>
        Public Sub Clear()
            Me._RangeMin = ""
            Me._RangeMax = ""
            Me._NRCorrectAnswer = ""
            Me._NRAnswerValue = ""
            Me._QuestionType = ""
            Me._PriorityRanking = ""
            Me._QuestionText = ""
            Me._QuestionAlias = ""
            Me._DefaultCorrect = 0
            Me._DefaultIncorrect = 0
            Me._ZeroBased = False
            Me._Demo = False
            Me._Team = False
            Me._IsNumericResponse = False
            Me._Speed = False
            Me._Gradeable = False
            Me._AnswersCount = 0
            Me._QuestionNumber = 0
            Me._DevicesResponded = Nothing
            Me._ParticipantPoints = Nothing
            Me._ParticipantTimes = Nothing
            Me._Responses = Nothing
            Me._AnswersValuesList = Nothing
            Me._AnswersTextList = Nothing
            Me._AnswersList = Nothing
            Me._AnswersAliasList = Nothing
            ' Assigning Nothing to a Long stores 0, so both times read back as 0.
            Me._ResponsesStartTime = Nothing
            Me._ResponsesEndTime = Nothing
        End Sub

        ''' <summary>
        ''' Each overload stores only the values it takes. Fields it does not take stay at their
        ''' type defaults: Nothing for strings, 0 for numbers and False for flags.
        ''' </summary>
        Public Sub New(ByVal Type As String, ByVal QText As String)
            Me._QuestionType = Type
            Me._QuestionText = QText
            Me.InitializeLists()
        End Sub

        Public Sub New(ByVal Type As String, ByVal QText As String, ByVal DefaultCorrect As Double, ByVal DefaultIncorrect As Double, ByVal Anon As Boolean)
            Me._QuestionType = Type
            Me._QuestionText = QText
            Me._DefaultCorrect = DefaultCorrect
            Me._DefaultIncorrect = DefaultIncorrect
            Me._Anonymous = Anon
            Me.InitializeLists()
        End Sub

        Public Sub New(ByVal Type As String, ByVal QText As String, ByVal DefaultCorrect As Double, ByVal DefaultIncorrect As Double, ByVal ZeroBase As Boolean, ByVal Anon As Boolean)
            Me._QuestionType = Type
            Me._QuestionText = QText
            Me._DefaultCorrect = DefaultCorrect
            Me._DefaultIncorrect = DefaultIncorrect
            Me._ZeroBased = ZeroBase
            Me._Anonymous = Anon
            Me.InitializeLists()
        End Sub

        Public Sub New(ByVal Type As String, ByVal PriorityRank As String, ByVal QText As String, ByVal QAlias As String, ByVal DefaultCorrect As Double, ByVal DefaultIncorrect As Double, ByVal Demo As Boolean, ByVal Team As Boolean, ByVal Speed As Boolean, ByVal ZeroBase As Boolean, ByVal StartTime As Long, ByVal EndTime As Long, ByVal Anon As Boolean)
            Me._QuestionType = Type
            Me._PriorityRanking = PriorityRank
            Me._QuestionText = QText
            Me._QuestionAlias = QAlias
            Me._DefaultCorrect = DefaultCorrect
            Me._DefaultIncorrect = DefaultIncorrect
            Me._Demo = Demo
            Me._Team = Team
            Me._Speed = Speed
            Me._ZeroBased = ZeroBase
            Me._ResponsesStartTime = StartTime
            Me._ResponsesEndTime = EndTime
            Me._Anonymous = Anon
            Me.InitializeLists()
        End Sub

        ''' <summary>
        ''' The array length picks the layout. One value is a single correct answer, two values are
        ''' a range, and three values are the correct answer followed by the range. {"7"} sets
        ''' correct "7" and clears the range; {"1","10"} clears the correct answer and sets the
        ''' range 1 to 10; {"7","1","10"} sets all three. Any other length leaves the three fields
        ''' as they were but still marks the question as numeric.
        ''' </summary>
        Public Sub SetNumericResponseData(ByVal Values As String())
            Select Case Values.Length
                Case 1
                    Me._NRCorrectAnswer = Values(0)
                    Me._RangeMin = ""
                    Me._RangeMax = ""
                Case 2
                    Me._NRCorrectAnswer = ""
                    Me._RangeMin = Values(0)
                    Me._RangeMax = Values(1)
                Case 3
                    Me._NRCorrectAnswer = Values(0)
                    Me._RangeMin = Values(1)
                    Me._RangeMax = Values(2)
            End Select

            Me._IsNumericResponse = True
        End Sub

        ''' <summary>
        ''' Appends one entry to each of the four response lists so they stay the same length. There
        ''' is no check for a device already present, so a second call for the same device adds a
        ''' second entry.
        ''' </summary>
        Public Sub AddParticipantInfo(ByVal DeviceID As String, ByVal Points As Double, ByVal Time As Long, ByVal Response As String)
            Me._DevicesResponded.Add(DeviceID)
            Me._ParticipantPoints.Add(Points)
            Me._ParticipantTimes.Add(Time)
            Me._Responses.Add(Response)
        End Sub

        ''' <summary>
        ''' Appends one entry to each answer list and recomputes AnswersCount from the list rather
        ''' than incrementing it, so the count matches the number of entries.
        ''' </summary>
        Public Sub AddAnswerToList(ByVal Answer As String, ByVal AnswerText As String, ByVal AnswerAlias As String, ByVal AnswerValue As String)
            Me._AnswersList.Add(Answer)
            Me._AnswersTextList.Add(AnswerText)
            Me._AnswersAliasList.Add(AnswerAlias)
            Me._AnswersValuesList.Add(AnswerValue)
            Me._AnswersCount = Me._AnswersList.Count
        End Sub
    End Structure

    ''' <summary>
    ''' Team/group data held as parallel arrays indexed by group position. GroupIndex(i) is the name
    ''' of group i, Groups(i) holds its member IDs, and the other arrays hold that group's flags and
    ''' totals. iCount is both the number of groups and the next free position.
    ''' ParticipantTotalPoints(i) and ParticipantTotalTime(i) run parallel to Groups(i):
    ''' LoadExistingList adds a 0.0 and a 0 beside each member ID.
    ''' </summary>
    Public Structure GroupInfo
        Public Groups() As Collections.ArrayList
        Public ParticipantTotalPoints() As System.Collections.Generic.List(Of Double)
        Public ParticipantTotalTime() As System.Collections.Generic.List(Of Long)
        Public GroupIndex() As String
        Public GroupChecked() As Boolean 'if tallying by team is checked then True is stored in that index of the array
        Public GroupIncludeAccumulated() As Double 'index corresponds to the index in GroupIndex() above
        Public GroupNonIncludeAccumulated() As Double
        Public GroupIncludeNonAccumulated() As Double
        Public GroupNonIncludeNonAccumulated() As Double
        Public GroupHasResponders() As Boolean 'used for checking if the team has anyone that responded at all
        Public GroupAccumulatedTime() As Long
        Public iCount As Integer
        ''' <summary>
        ''' TeamsCount counts groups that received at least one member in LoadExistingList;
        ''' HasGroups becomes True once AddGroup runs.
        ''' </summary>
        Public TeamsCount As Integer
        Public HasGroups As Boolean

        ''' <summary>
        ''' Drops every array and zeroes the counters, so the next AddGroup starts again at position
        ''' 0.
        ''' </summary>
        Public Sub Clear()
            Me.Groups = Nothing
            Me.ParticipantTotalPoints = Nothing
            Me.ParticipantTotalTime = Nothing
            Me.GroupIndex = Nothing
            Me.GroupChecked = Nothing
            Me.GroupAccumulatedTime = Nothing
            Me.GroupIncludeAccumulated = Nothing
            Me.GroupNonIncludeAccumulated = Nothing
            Me.GroupIncludeNonAccumulated = Nothing
            Me.GroupNonIncludeNonAccumulated = Nothing
            Me.GroupHasResponders = Nothing
            Me.iCount = 0
            Me.HasGroups = False
            Me.TeamsCount = 0
        End Sub

        ''' <summary>
        ''' Array.IndexOf compares with String.Equals, so the match on the group name is exact and
        ''' case-sensitive; with no groups it returns False.
        ''' </summary>
        Public Function Contains(ByVal GroupName As String) As Boolean
            Dim bReturn As Boolean = False

            If Not Me.GroupIndex Is Nothing Then
                If Array.IndexOf(Me.GroupIndex, GroupName) <> -1 Then
                    bReturn = True
                End If
            End If

            Return bReturn
        End Function

        ''' <summary>
        ''' Grows every array by one using iCount as the new upper bound. With iCount 0 each array
        ''' gets one slot, index 0; with iCount 2 they go to three slots. All eleven arrays must
        ''' grow together here, or code indexing them by group position would run past the end of
        ''' one of them. There is no duplicate check, so callers test Contains first.
        ''' </summary>
        Public Sub AddGroup(ByVal GroupName As String, ByVal Checked As Boolean)
            ReDim Preserve Me.Groups(Me.iCount)
            ReDim Preserve Me.ParticipantTotalPoints(Me.iCount)
            ReDim Preserve Me.ParticipantTotalTime(Me.iCount)
            ReDim Preserve Me.GroupIndex(Me.iCount)
            ReDim Preserve Me.GroupChecked(Me.iCount)
            ReDim Preserve Me.GroupIncludeAccumulated(Me.iCount)
            ReDim Preserve Me.GroupNonIncludeAccumulated(Me.iCount)
            ReDim Preserve Me.GroupIncludeNonAccumulated(Me.iCount)
            ReDim Preserve Me.GroupNonIncludeNonAccumulated(Me.iCount)
            ReDim Preserve Me.GroupAccumulatedTime(Me.iCount)
            ReDim Preserve Me.GroupHasResponders(Me.iCount)

            Me.GroupIndex(Me.iCount) = GroupName

            ' The slot just added starts as Nothing, so this creates the member list and its two
            ' parallel total lists for the new group.
            If Me.Groups(Me.iCount) Is Nothing Then
                Me.Groups(Me.iCount) = New Collections.ArrayList
                Me.ParticipantTotalPoints(Me.iCount) = New System.Collections.Generic.List(Of Double)
                Me.ParticipantTotalTime(Me.iCount) = New System.Collections.Generic.List(Of Long)
            End If

            Me.GroupChecked(Me.iCount) = Checked

            Me.iCount += 1
            Me.HasGroups = True
        End Sub
    End Structure

    ''' <summary>
    ''' One ranking chart: axis titles, a scale, and an array of items indexed by the item index
    ''' passed to AddRankingItem. Clear sets Scale to 10, while a freshly grown default value has
    ''' Scale 0.
    ''' </summary>
    Public Structure RankingInfo
        Public ID As String
        Public XTitle As String
        Public YTitle As String
        Public ZTitle As String
        Public Scale As Integer
        Public Item() As RankingItem
        Public Written As Boolean

        Public Sub Clear()
            Me.Item = Nothing
            Me.ID = ""
            Me.Written = False
            Me.XTitle = ""
            Me.YTitle = ""
            Me.ZTitle = ""
            Me.Scale = 10
        End Sub

    End Structure

    ''' <summary>
    ''' Ranking charts keyed by ID. Group(i) and GroupIndex(i) are parallel, and Cnt is the next
    ''' free position that AddGroup fills.
    ''' </summary>
    Public Structure RankingGroups
        Public Group() As RankingInfo
        Public GroupIndex() As String
        Public Cnt As Integer

        Public Sub Clear()
            Me.Group = Nothing
            Me.GroupIndex = Nothing
        End Sub

        Public Sub AddGroup(ByVal ID As String)
            ReDim Preserve Me.Group(Me.Cnt)
            ReDim Preserve Me.GroupIndex(Me.Cnt)

            ' The new slot is a default RankingInfo, so only its ID is set here; Item stays
            ' Nothing until AddRankingItem grows it.
            Me.Group(Me.Cnt).ID = ID
            Me.GroupIndex(Cnt) = ID
            Me.Cnt += 1
        End Sub

    End Structure

    Public Structure RankingItem
        Public X As Double
        Public Y As Double
        Public Z As Double
        Public Name As String
    End Structure

    ''' <summary>
    ''' Session-wide state: the current participant list, the session info, the group and ranking
    ''' data, and the XML session document that the writers below append to.
    ''' </summary>
    Public m_oCurrentParticipantList As ParticipantList
    Public m_oSessionData As SessionInfo
    Private _JustSaved As Boolean = False
    Public m_oGroupInfo As GroupInfo
    Public m_oRanking As RankingGroups
    Private m_oXMLDoc As Xml.XmlDocument
    ''' <summary>
    ''' Slide GUIDs of the questions written in this session, in the order written; HasSessionData
    ''' treats a non-empty list as a session with data.
    ''' </summary>
    Public m_aQuestions As New ArrayList

    ''' <summary>
    ''' Initializes the participant list so its collections exist before any list file or device
    ''' data is loaded into it.
    ''' </summary>
    Public Sub New()
        Me.m_oCurrentParticipantList.Initialize()
    End Sub

    ''' <summary>
    ''' True as soon as one question GUID has been recorded, either by WriteQuestion or by reloading
    ''' a session.
    ''' </summary>
    Public Function HasSessionData() As Boolean
        Return IIf(Me.m_aQuestions.Count() > 0, True, False)
    End Function

    Public Property JustSaved() As Boolean
        Get
            Return Me._JustSaved
        End Get
        Set(ByVal value As Boolean)
            Me._JustSaved = value
        End Set
    End Property

    Public Property CurrentSession() As System.Xml.XmlDocument
        Get
            Return Me.m_oXMLDoc
        End Get
        Set(ByVal value As System.Xml.XmlDocument)
            Me.m_oXMLDoc = value
        End Set
    End Property

    ''' <summary>
    ''' Builds the session document that all writers use. With bContinue, the saved TPSession.xml is
    ''' reloaded and each question's slideid is appended to m_aQuestions, so questions already asked
    ''' stay counted. Otherwise a new document with an empty skeleton is created and written to
    ''' disk, and m_aQuestions is cleared.
    ''' </summary>
    Public Sub CreateSessionDocument(Optional ByVal bContinue As Boolean = False)

        Dim oQuestion As Xml.XmlElement
        Dim oNode As Xml.XmlElement

        If Me.m_oXMLDoc IsNot Nothing Then
            Me.m_oXMLDoc = Nothing
        End If

        Me.m_oXMLDoc = New System.Xml.XmlDocument
        If bContinue Then
            'Allow re-arrangement of questions when reloading a session
            m_oXMLDoc.Load(m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession) & "\TPSession.xml")
            ' Follows the question order of the reloaded file; the slideid attribute holds the
            ' same GUID that WriteQuestion stores.
            For Each oQuestion In Me.m_oXMLDoc.DocumentElement.SelectSingleNode("questions").ChildNodes
                Me.m_aQuestions.Add(oQuestion.GetAttribute("slideid"))
            Next
            oQuestion = Nothing

        Else
            m_oXMLDoc.PreserveWhitespace = False
            Dim sId As String
            Dim bIsSimulated As Boolean
            Dim sTPVersion As String = Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString
            'first create the session node with attributes
            oNode = Me.m_oXMLDoc.CreateElement("session")
            sId = System.Guid.NewGuid.ToString
            ' A new GUID with its hyphens removed and upper-cased gives a 32-character hex session
            ' id.
            oNode.SetAttribute("id", sId.Replace("-", "").ToUpper)
            oNode.SetAttribute("name", "")
            oNode.SetAttribute("application", "TurningPoint")
            oNode.SetAttribute("tpversion", sTPVersion)
            oNode.SetAttribute("xmlversion", "2008")
            bIsSimulated = False
            ' Any input source other than index 1 is treated as simulated, matching
            ' AddResponseNode, which reads polling times from m_oKeySim in that case. CStr writes
            ' the flag as "True" or "False".
            If ControlModule.m_oToolBarMenus.InputSourceIndex <> 1 Then
                bIsSimulated = True
            End If
            oNode.SetAttribute("simulated", CStr(bIsSimulated))
            m_oXMLDoc.AppendChild(oNode)

            'add questions node
            oNode = Me.m_oXMLDoc.CreateElement("questions")
            ' The count attributes start at "0", and each writer adds one with Val(count) + 1 when
            ' it appends a child.
            oNode.SetAttribute("count", "0")
            m_oXMLDoc.DocumentElement.AppendChild(oNode)

            'add ranking node
            oNode = Me.m_oXMLDoc.CreateElement("ranking")
            m_oXMLDoc.DocumentElement.AppendChild(oNode)

            'add userfeedback node
            oNode = Me.m_oXMLDoc.CreateElement("userfeedback")
            oNode.SetAttribute("count", "0")
            m_oXMLDoc.DocumentElement.AppendChild(oNode)

            'add comparative link node
            oNode = Me.m_oXMLDoc.CreateElement("comparativelinks")
            oNode.SetAttribute("count", "0")
            m_oXMLDoc.DocumentElement.AppendChild(oNode)

            'write session to the proper folder for temporary saving
            m_oXMLDoc.Save(m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession) & "\TPSession.xml")
            'remove questions from arraylist since this is a new session
            Me.m_aQuestions.Clear()

            oNode = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Appends a question element built from the current slide's tags, with presentation settings
    ''' filling any empty tag, followed by its answers and the collected responses. The node goes
    ''' under questions and bumps its count. The file is then saved, unless the slide assigns teams;
    ''' in that case UpdateParticipantList runs instead. The participant monitor is then notified,
    ''' and the presentation is tagged as carrying session data.
    ''' </summary>
    Public Sub WriteQuestion()
        Dim oFragment As Xml.XmlDocumentFragment
        Dim oQuestionNode As Xml.XmlElement
        Dim oCountAttribute As Xml.XmlAttribute
        Dim oNode As Xml.XmlElement
        Dim oQuestions As Xml.XmlElement
        Dim iCount As Integer
        Dim sTemp() As String
        Dim oTempElement As Xml.XmlElement

        Dim bTeamAssignment As Boolean = False
        Dim iIndex As Integer

        'set _JustSaved to false for the blank slide function
        _JustSaved = False

        'Create the fragment
        oFragment = Me.m_oXMLDoc.CreateDocumentFragment
        oQuestionNode = m_oXMLDoc.CreateElement("question")

        oQuestionNode.SetAttribute("slideid", m_oCurrentShowSlide.Tags("SlideGUID"))
        ' Recording the GUID makes HasSessionData return True for the rest of the session.
        Me.m_aQuestions.Add(m_oCurrentShowSlide.Tags("SlideGUID"))
        oQuestionNode.SetAttribute("id", m_oCurrentShowSlide.Tags("SlideID"))
        oQuestionNode.SetAttribute("order", m_oCurrentShowSlide.Tags("SlideOrder"))
        oQuestionNode.SetAttribute("value", "1")
        oQuestionNode.SetAttribute("type", m_oCurrentShowSlide.Tags("SlideType"))
        oQuestionNode.SetAttribute("numericresponse", m_oCurrentShowSlide.Tags("NumericResponse"))
        oQuestionNode.SetAttribute("demo", m_oCurrentShowSlide.Tags("Demographic"))

        ' The tag is a string converted implicitly to Boolean. An empty or non-Boolean tag throws
        ' here, and catching it leaves bTeamAssignment False.
        Try
            bTeamAssignment = m_oCurrentShowSlide.Tags("TeamAssign")
        Catch ex As Exception

        End Try
        oQuestionNode.SetAttribute("team", m_oCurrentShowSlide.Tags("TeamAssign"))
        oQuestionNode.SetAttribute("speed", m_oCurrentShowSlide.Tags("SpeedScoring"))
        ' The question is written as anonymous when either the permanent or the temporary
        ' anonymous tag is "True"; AddResponseNode applies the same test when it decides whether
        ' to shuffle responses.
        If m_oCurrentShowSlide.Tags("Anonymous") = "True" OrElse _
        m_oCurrentShowSlide.Tags("AnonymousTemp") = "True" Then
            oQuestionNode.SetAttribute("anonymous", "True")
        Else
            oQuestionNode.SetAttribute("anonymous", "False")
        End If
        ' The stored tag uses DEL1 as its separator; the XML attribute gets semicolons instead.
        oQuestionNode.SetAttribute("comparativelinks", m_oCurrentShowSlide.Tags("ComparativeLinks").Replace(ControlModule.m_oSettings.DEL1, ";"))
        If m_oCurrentShowSlide.Tags("PictureSlide") <> "" Then
            oQuestionNode.SetAttribute("picture", m_oCurrentShowSlide.Tags("PictureSlide"))
        Else
            oQuestionNode.SetAttribute("picture", "False")
        End If
        ' A slide-level point value wins when set, and an empty tag falls back to the
        ' presentation-wide default. The same pattern follows for multiresponse and
        ' allowduplicates.
        If m_oCurrentShowSlide.Tags("CorrectPointValue") <> "" Then
            oQuestionNode.SetAttribute("cvalue", m_oCurrentShowSlide.Tags("CorrectPointValue"))
        Else
            oQuestionNode.SetAttribute("cvalue", ControlModule.m_oSettings.PresentationSettings.CorrectPointValue)
        End If
        If m_oCurrentShowSlide.Tags("IncorrectPointValue") <> "" Then
            oQuestionNode.SetAttribute("ivalue", m_oCurrentShowSlide.Tags("IncorrectPointValue"))
        Else
            oQuestionNode.SetAttribute("ivalue", ControlModule.m_oSettings.PresentationSettings.IncorrectPointValue)
        End If
        'This number determines whether the unformatted question number starts at zero or one
        If m_oCurrentShowSlide.Tags("ZeroBased") = "" Then
            oQuestionNode.SetAttribute("zerobased", "False")
        Else
            oQuestionNode.SetAttribute("zerobased", m_oCurrentShowSlide.Tags("ZeroBased"))
        End If


        oQuestionNode.SetAttribute("priorityranking", m_oCurrentShowSlide.Tags("PriorityRanking"))

        ' Weights are written only for priority-ranking slides. Without a slide tag, the ten
        ' presentation settings are joined with commas in order, giving a value shaped like
        ' w1,w2,...,w10.
        With ControlModule.m_oSettings.PresentationSettings
            If m_oCurrentShowSlide.Tags("PriorityRanking").ToUpper = "TRUE" Then
                If m_oCurrentShowSlide.Tags("ResponseWeight") <> "" Then
                    oQuestionNode.SetAttribute("priorityweights", m_oCurrentShowSlide.Tags("ResponseWeight"))
                Else
                    oQuestionNode.SetAttribute("priorityweights", .PRResponse1 & "," & .PRResponse2 & "," & .PRResponse3 & "," & .PRResponse4 & "," & .PRResponse5 & "," & .PRResponse6 & "," & .PRResponse7 & "," & .PRResponse8 & "," & .PRResponse9 & "," & .PRResponse10)
                End If
            End If
        End With
        If m_oCurrentShowSlide.Tags("NumResponses") <> "" Then
            oQuestionNode.SetAttribute("multiresponse", m_oCurrentShowSlide.Tags("NumResponses"))
        Else
            oQuestionNode.SetAttribute("multiresponse", CStr(ControlModule.m_oSettings.PresentationSettings.NumResponses))
        End If
        If m_oCurrentShowSlide.Tags("AllowDuplicates") <> "" Then
            oQuestionNode.SetAttribute("allowduplicates", m_oCurrentShowSlide.Tags("AllowDuplicates"))
        Else
            oQuestionNode.SetAttribute("allowduplicates", CStr(ControlModule.m_oSettings.PresentationSettings.AllowDuplicates))
        End If

        'Insert GUID here for the topic that is being used for this question
        oNode = Me.m_oXMLDoc.CreateElement("topic")
        oQuestionNode.AppendChild(oNode)
        oNode.SetAttribute("id", m_oCurrentShowSlide.Tags("TopicID"))
        oNode.InnerText = m_oCurrentShowSlide.Tags("Topic")

        'Insert GUID here for the presentation
        oNode = Me.m_oXMLDoc.CreateElement("ppt")
        oQuestionNode.AppendChild(oNode)
        oNode.SetAttribute("id", PPApp.ActivePresentation.Tags("PresGUID"))
        oNode.InnerText = PPApp.ActivePresentation.Name

        'write the concatenated values here
        oNode = Me.m_oXMLDoc.CreateElement("keywords")
        oQuestionNode.AppendChild(oNode)
        ' The value attribute holds the raw Values tag, the same string AddAnswerNode splits into
        ' per-answer values.
        oNode.SetAttribute("value", m_oCurrentShowSlide.Tags("Values"))

        'add below for numeric response slides
        If m_oCurrentShowSlide.Tags("NumericResponse") = "True" Then
            ' For numeric-response slides the keyword text holds the correct answer, the range, or
            ' both, separated by semicolons. With Keywords "42", RangeMin "40" and RangeMax "45"
            ' it becomes "42;40;45". With Keywords "42" and no RangeMax it stays "42". With no
            ' Keywords it becomes "40;45", or just ";" when neither range value is set.
            If (Not m_oCurrentShowSlide.Tags("Keywords") = "") Then
                oNode.InnerText = m_oCurrentShowSlide.Tags("Keywords")
                If ControlModule.m_oCurShowSlideInfo.RangeMax <> "" Then
                    oNode.InnerText &= ";" & ControlModule.m_oCurShowSlideInfo.RangeMin & ";" & ControlModule.m_oCurShowSlideInfo.RangeMax
                End If
            Else
                oNode.InnerText = ControlModule.m_oCurShowSlideInfo.RangeMin & ";" & ControlModule.m_oCurShowSlideInfo.RangeMax
            End If
        Else
            oNode.InnerText = m_oCurrentShowSlide.Tags("Keywords")

        End If

        oNode = Me.m_oXMLDoc.CreateElement("text")
        oQuestionNode.AppendChild(oNode)
        Try
            ' Chr(13) & Chr(10) pairs are removed and Chr(11) becomes a space, so the text is
            ' written on one line. A slide without a TPQuestion shape throws here and gets "NA".
            oNode.InnerText = m_oCurrentShowSlide.Shapes("TPQuestion").TextFrame.TextRange.Text.Replace(Chr(13) & Chr(10), "").Replace(Chr(11), " ")
        Catch ex As Exception
            oNode.InnerText = "NA"
        End Try

        oNode = Me.m_oXMLDoc.CreateElement("alias")
        oNode.InnerText = m_oCurrentShowSlide.Tags("QuestionAlias").Replace(Chr(13) & Chr(10), "")
        oQuestionNode.AppendChild(oNode)

        oNode = Me.m_oXMLDoc.CreateElement("date")
        oQuestionNode.AppendChild(oNode)
        ' Date and time use the current culture's short date and long time formats, so their text
        ' depends on the machine's regional settings.
        oNode.InnerText = Now.Date.ToShortDateString

        oNode = Me.m_oXMLDoc.CreateElement("time")
        oQuestionNode.AppendChild(oNode)
        oNode.InnerText = Now.ToLongTimeString

        oNode = Me.m_oXMLDoc.CreateElement("answers")
        oQuestionNode.AppendChild(oNode)
        Try
            ' The answer count is the paragraph count of the TPAnswers shape. A slide without that
            ' shape throws here and gets "0", and AddAnswerNode then writes no answers because it
            ' fails at the same shape.
            oNode.SetAttribute("count", m_oCurrentShowSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count)
        Catch ex As Exception
            oNode.SetAttribute("count", "0")
        End Try

        ' Both helpers catch their own exceptions, so a failure inside one leaves a partly filled
        ' node and question writing continues.
        Me.AddAnswerNode(oNode)

        oNode = Me.m_oXMLDoc.CreateElement("responses")
        oQuestionNode.AppendChild(oNode)
        Me.AddResponseNode(oNode)

        'add PowerTeaching Standards, if any
        If Not m_oCurrentShowSlide.Tags("TPStandards").Equals("") Then
            oNode = Me.m_oXMLDoc.CreateElement("standards")
            oQuestionNode.AppendChild(oNode)

            ' Standards are DEL1-separated, and each may carry DEL3 followed by an id. For a tag
            ' of the form "A" DEL3 "17" DEL1 DEL1 "B", the empty middle entry is skipped, giving
            ' two standard elements, the first with id "17", and a count of "2".
            sTemp = Split(m_oCurrentShowSlide.Tags("TPStandards"), m_oSettings.DEL1)
            iCount = 0
            For iIndex = 0 To UBound(sTemp)
                If sTemp(iIndex) <> "" Then
                    oTempElement = Me.m_oXMLDoc.CreateElement("standard")
                    If sTemp(iIndex).Contains(m_oSettings.DEL3) Then
                        Dim splitStd() As String = Split(sTemp(iIndex), m_oSettings.DEL3)
                        oTempElement.InnerText = splitStd(0)
                        oTempElement.SetAttribute("id", splitStd(1))
                    Else
                        oTempElement.InnerText = sTemp(iIndex)
                    End If
                    oNode.AppendChild(oTempElement)
                    iCount = iCount + 1
                End If
            Next
            oNode.SetAttribute("count", iCount.ToString)
        End If

        'now append the question node to the tpquestions node
        oFragment.AppendChild(oQuestionNode)

        ' The count is recomputed from its current text, so "3" becomes 4. When the questions node
        ' is missing the question is not attached, but the steps below still run.
        oQuestions = m_oXMLDoc.DocumentElement.SelectSingleNode("questions")

        If oQuestions IsNot Nothing Then
            oCountAttribute = oQuestions.GetAttributeNode("count")
            'add one to the element attribute for questions
            oQuestions.SetAttribute("count", Val(oCountAttribute.Value) + 1)
            oQuestions.AppendChild(oFragment)
        End If
        ' UpdateParticipantList saves the session file itself, and only when at least one device
        ' passed its participant-list filter.
        If bTeamAssignment Then
            Me.UpdateParticipantList()
        Else
            'don't save yet if teams are assigned.  in this case, the
            'session has to be saved after all the children have
            'responses
            m_oXMLDoc.Save(m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession) & "\TPSession.xml")
        End If

        Try
            ' Failures while updating the participant monitor are swallowed so they cannot stop
            ' question writing; the flag passed is True only when the participants index is 1.
            If m_oToolBarMenus.ParticipantsIndex = 1 Then
                ControlModule.m_oPartMon.AddQuestionNode(oQuestionNode, True)
            Else
                ControlModule.m_oPartMon.AddQuestionNode(oQuestionNode, False)
            End If
        Catch ex As Exception

        End Try

        ' Adding the tag once marks the presentation as carrying session data; later calls see
        ' "True" and skip.
        If Not (PPApp.ActivePresentation.Tags("IncludeSession") = "True") Then
            ' and new tag with new value
            PPApp.ActivePresentation.Tags.Add("IncludeSession", "True")
        End If

        oTempElement = Nothing
        oQuestions = Nothing
        oQuestionNode = Nothing
        oFragment = Nothing
        oNode = Nothing
        oCountAttribute = Nothing


    End Sub

    ''' <summary>
    ''' Writes one answer element per paragraph of the TPAnswers shape. Each gets a value from the
    ''' Values tag, the paragraph text, and an alias from the AnswersAlias tag. Any exception is
    ''' written to the console and leaves the answers node holding whatever was appended before it.
    ''' </summary>
    Private Sub AddAnswerNode(ByRef CurNode As Xml.XmlElement)
        Dim oAnswerNode As Xml.XmlElement
        Dim oTextNode As Xml.XmlElement
        Dim oAliasNode As Xml.XmlElement
        Dim oAnswerText As Microsoft.Office.Interop.PowerPoint.TextRange
        Dim iIndex As Integer
        Dim sAlias As String()
        Dim sValue As String()
        Try
            oAnswerText = m_oCurrentShowSlide.Shapes("TPAnswers").TextFrame.TextRange
            sAlias = Split(m_oCurrentShowSlide.Tags("AnswersAlias"), m_oSettings.DEL1)
            ' The alias and value arrays are padded or cut to the paragraph count so that indexing
            ' by paragraph stays in range. With four paragraphs and an alias tag holding two
            ' entries, sAlias grows to four. Slots 2 and 3 are then Nothing, which compares equal
            ' to "", so their alias elements stay empty.
            If UBound(sAlias) <> oAnswerText.Paragraphs(-1, -1).Count - 1 Then
                ReDim Preserve sAlias((oAnswerText.Paragraphs(-1, -1).Count - 1))
            End If
            sValue = Split(m_oCurrentShowSlide.Tags("Values"), m_oSettings.DEL1)
            If UBound(sValue) <> UBound(sAlias) Then
                ReDim Preserve sValue(UBound(sAlias))
            End If
            ' The two loops differ only in cleanup. The branch for host versions above 11 removes
            ' each Chr(13) on its own, while the other removes Chr(13) & Chr(10) pairs; both turn
            ' Chr(11) into a space.
            If Val(PPApp.Version) > 11 Then
                For iIndex = 1 To oAnswerText.Paragraphs(-1, -1).Count
                    oAnswerNode = Me.m_oXMLDoc.CreateElement("answer")
                    CurNode.AppendChild(oAnswerNode)
                    oAnswerNode.SetAttribute("value", sValue(iIndex - 1))
                    oTextNode = Me.m_oXMLDoc.CreateElement("text")
                    oAnswerNode.AppendChild(oTextNode)
                    oTextNode.InnerText = oAnswerText.Paragraphs(iIndex, -1).Text.Replace(Chr(13), "").Replace(Chr(11), " ")
                    oAliasNode = Me.m_oXMLDoc.CreateElement("alias")
                    oAnswerNode.AppendChild(oAliasNode)
                    If sAlias(iIndex - 1) <> "" Then
                        oAliasNode.InnerText = sAlias(iIndex - 1).Replace(Chr(13), "")
                    End If
                Next
            Else
                For iIndex = 1 To oAnswerText.Paragraphs(-1, -1).Count
                    oAnswerNode = Me.m_oXMLDoc.CreateElement("answer")
                    CurNode.AppendChild(oAnswerNode)
                    oAnswerNode.SetAttribute("value", sValue(iIndex - 1))
                    oTextNode = Me.m_oXMLDoc.CreateElement("text")
                    oAnswerNode.AppendChild(oTextNode)
                    oTextNode.InnerText = oAnswerText.Paragraphs(iIndex, -1).Text.Replace(Chr(13) & Chr(10), "").Replace(Chr(11), " ")
                    oAliasNode = Me.m_oXMLDoc.CreateElement("alias")
                    oAnswerNode.AppendChild(oAliasNode)
                    If sAlias(iIndex - 1) <> "" Then
                        oAliasNode.InnerText = sAlias(iIndex - 1).Replace(Chr(13) & Chr(10), "")

                    End If
                Next

            End If
        Catch ex As Exception
            System.Console.WriteLine(ex.ToString)
        End Try

        oAnswerText = Nothing
        oAnswerNode = Nothing
        oTextNode = Nothing
        oAliasNode = Nothing
    End Sub

    ''' <summary>
    ''' Fills the responses node: first the start and end polling times, then either m2m data for
    ''' slide type "M" or one response element per device in DeviceData, in device order. Anonymous
    ''' slides replace device IDs by position numbers and hand out the pooled responses at random.
    ''' Devices with no response and a zero time are left out.
    ''' </summary>
    Private Sub AddResponseNode(ByRef CurNode As Xml.XmlElement)
        Dim oResponseNode As Xml.XmlElement
        Dim oM2MNode As Xml.XmlElement

        Dim bShowName As Boolean
        Dim bShowParticipants As Boolean
        Dim lCount As Integer

        Dim bValid As Boolean
        Dim iInputSource As Integer
        Dim bAnonSession As Boolean
        Try
            iInputSource = ControlModule.m_oToolBarMenus.InputSourceIndex
            ' IIf evaluates both of its arguments, so both m_oResponseDevices and m_oKeySim are
            ' read here whichever source is active; only the chosen value is written.
            CurNode.SetAttribute("starttime", CStr(IIf(iInputSource = 1, m_oResponseDevices.PollingStartTime.ToString, m_oKeySim.PollingStartTime.ToString)))
            CurNode.SetAttribute("endtime", CStr(IIf(iInputSource = 1, m_oResponseDevices.PollingEndTime.ToString, m_oKeySim.PollingEndTime.ToString)))

            Select Case m_oCurrentShowSlide.Tags("SlideType")

                Case "M"
                    oM2MNode = Me.m_oXMLDoc.CreateElement("m2mdata")
                    CurNode.AppendChild(oM2MNode)
                    oM2MNode.SetAttribute("counter", m_oM2MInfo.Counter.ToString)
                    oM2MNode.SetAttribute("denominator", m_oM2MInfo.Denominator.ToString)
                    oM2MNode.InnerText = m_oM2MInfo.Responses
                Case Else
                    bAnonSession = m_oCurrentShowSlide.Tags("Anonymous") = "True" OrElse m_oCurrentShowSlide.Tags("AnonymousTemp") = "True"
                    ' Device IDs are hidden when the slide is anonymous or the participants index
                    ' is 1; in that case the third device is written with id "3" (lCount + 1).
                    bShowName = CBool(IIf(bAnonSession, True, False))
                    bShowParticipants = CBool(IIf(ControlModule.m_oToolBarMenus.ParticipantsIndex = 1, True, False))
                    ' For anonymous slides the responses of all written devices are pooled here and handed out
                    ' at random below, so the written order no longer links a response to its
                    ' device.
                    Dim sAnonymousAnswers As New List(Of String)
                    If bShowName Then
                        ' A device enters the pool under the same condition that makes it valid in
                        ' the loop below: either a non-empty response, or an empty one with a
                        ' non-zero time, which adds "". The pool therefore holds exactly one entry
                        ' per valid device, so each draw below finds at least one entry.
                        For lCount = 0 To ControlModule.m_oResponseDevices.DeviceData.DeviceIDs.Count - 1
                            If Not ControlModule.m_oResponseDevices.DeviceData.DeviceInfoList(lCount).LastResponse Is Nothing AndAlso ControlModule.m_oResponseDevices.DeviceData.DeviceInfoList(lCount).LastResponse <> "" Then
                                sAnonymousAnswers.Add(ControlModule.m_oResponseDevices.DeviceData.DeviceInfoList(lCount).LastResponse)
                            ElseIf ControlModule.m_oResponseDevices.DeviceData.DeviceInfoList(lCount).Time <> 0 Then
                                sAnonymousAnswers.Add("")
                            End If
                        Next
                    End If
                    Randomize()
                    Dim iRandomIndex As Integer
                    For lCount = 0 To ControlModule.m_oResponseDevices.DeviceData.DeviceIDs.Count - 1
                        bValid = True
                        oResponseNode = m_oXMLDoc.CreateElement("response")

                        With ControlModule.m_oResponseDevices.DeviceData.DeviceInfoList(lCount)
                            ' When IDs are hidden the position number replaces the device ID, so
                            ' the written id no longer identifies a device.
                            oResponseNode.SetAttribute("id", CStr(IIf(bShowParticipants Or bShowName, CStr(lCount + 1), .ID)))
                            oResponseNode.SetAttribute("time", CStr(.Time))
                            'calculate decimal places here for the response node
                            oResponseNode.SetAttribute("points", CStr(Math.Round(.Points, 2)))
                            If Not bShowName Then
                                If .LastResponse Is Nothing OrElse .LastResponse = "" Then
                                    If .Time = 0 OrElse .Time = 0 Then
                                        bValid = False
                                    End If
                                End If
                                oResponseNode.InnerText = .LastResponse
                            Else    'anonymous responses are written in random order
                                If .LastResponse Is Nothing OrElse .LastResponse = "" Then
                                    If .Time = 0 OrElse .Time = 0 Then
                                        bValid = False
                                    End If
                                End If
                                If bValid Then
                                    ' Rnd returns a value from 0 up to but not including 1, so
                                    ' Int(count * Rnd()) is an index from 0 to count - 1. With
                                    ' three entries left and Rnd returning 0.7, it picks Int(2.1)
                                    ' = 2. Removing the used entry stops a pooled response from
                                    ' being written twice.
                                    iRandomIndex = Int((sAnonymousAnswers.Count * Rnd()))
                                    oResponseNode.InnerText = sAnonymousAnswers(iRandomIndex)
                                    sAnonymousAnswers.RemoveAt(iRandomIndex)
                                End If
                            End If 'remove the response from the array after it is used
                        End With
                        ' Devices with no response text and a zero time are skipped.
                        If bValid Then
                            CurNode.AppendChild(oResponseNode)
                        End If
                    Next
            End Select

        Catch ex As Exception
            ' Errors go to the console; responses appended before the failure stay in the node.
            System.Console.WriteLine(ex.ToString)

        End Try

        oResponseNode = Nothing


    End Sub

    ''' <summary>
    ''' Appends a comparativelink element pairing two slide GUIDs, increments the count and saves.
    ''' The file is saved and the presentation tagged even when the comparativelinks node is missing
    ''' and the link was not added.
    ''' </summary>
    Public Sub WriteComparativeLink(ByVal sSlideGUID As String, ByVal sLinkToSlideGUID As String)
        Dim oFragment As Xml.XmlDocumentFragment
        Dim oCmpLinksNode As Xml.XmlElement
        Dim oLinkNode As Xml.XmlElement
        Dim oAttribute As Xml.XmlAttribute

        'create the fragment
        oFragment = Me.m_oXMLDoc.CreateDocumentFragment

        'create the link node for this slide
        oLinkNode = m_oXMLDoc.CreateElement("comparativelink")

        'create the slideid attribute
        oLinkNode.SetAttribute("slideid", sSlideGUID)

        'create the linktoslideid attribute
        oLinkNode.SetAttribute("linktoslideid", sLinkToSlideGUID)

        oFragment.AppendChild(oLinkNode)
        oCmpLinksNode = m_oXMLDoc.DocumentElement.SelectSingleNode("comparativelinks")

        If oCmpLinksNode IsNot Nothing Then
            oAttribute = oCmpLinksNode.GetAttributeNode("count")
            'add one to the link count
            oCmpLinksNode.SetAttribute("count", Val(oAttribute.Value) + 1)
            'insert the link node into the xml
            oCmpLinksNode.AppendChild(oFragment)
        End If

        m_oXMLDoc.Save(m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession) & "\TPSession.xml")
        If Not (PPApp.ActivePresentation.Tags("IncludeSession") = "True") Then
            ' and new tag with new value
            PPApp.ActivePresentation.Tags.Add("IncludeSession", "True")
        End If

        oFragment = Nothing
        oCmpLinksNode = Nothing
        oLinkNode = Nothing
        oAttribute = Nothing
    End Sub

    ''' <summary>
    ''' Appends a feedback element holding the device ID and the time exactly as passed, increments
    ''' the count, saves and tags the presentation, in the same way as WriteComparativeLink.
    ''' </summary>
    Public Sub WriteFeedback(ByVal DeviceID As String, ByVal CurrentTime As String, ByVal Feedback As String)
        Dim oFragment As Xml.XmlDocumentFragment
        Dim oUserFBNode As Xml.XmlElement
        Dim oFBNode As Xml.XmlElement
        Dim oAttribute As Xml.XmlAttribute

        'create the userfeedback fragment
        oFragment = Me.m_oXMLDoc.CreateDocumentFragment

        'create the feedback node for this poll
        oFBNode = m_oXMLDoc.CreateElement("feedback")

        'create the id attribute
        oFBNode.SetAttribute("id", DeviceID)

        'create the time attribute
        oFBNode.SetAttribute("time", CurrentTime)

        oFBNode.InnerText = Feedback

        oFragment.AppendChild(oFBNode)
        oUserFBNode = m_oXMLDoc.DocumentElement.SelectSingleNode("userfeedback")

        If oUserFBNode IsNot Nothing Then
            oAttribute = oUserFBNode.GetAttributeNode("count")
            'add one to the feedback count
            oUserFBNode.SetAttribute("count", Val(oAttribute.Value) + 1)
            'insert the feedback node into the xml
            oUserFBNode.AppendChild(oFragment)
        End If

        m_oXMLDoc.Save(m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession) & "\TPSession.xml")
        If Not (PPApp.ActivePresentation.Tags("IncludeSession") = "True") Then
            ' and new tag with new value
            PPApp.ActivePresentation.Tags.Add("IncludeSession", "True")
        End If

        oFragment = Nothing
        oUserFBNode = Nothing
        oFBNode = Nothing
        oAttribute = Nothing

    End Sub

    ''' <summary>
    ''' Removes the participantlist node from the session document and resets the in-memory list
    ''' with Initialize. The file on disk is not saved here, and the group data in m_oGroupInfo is
    ''' left as it is.
    ''' </summary>
    Public Function RemoveParticipantList() As Boolean

        ' Called by the RemoveParticipant Button on toolbar p/list menu.
        ' Create a blank p/list easily instead of having to re-add non-
        ' removed items.
        If m_oXMLDoc.DocumentElement.SelectSingleNode("participantlist") IsNot Nothing Then
            m_oXMLDoc.DocumentElement.RemoveChild(m_oXMLDoc.DocumentElement.SelectSingleNode("participantlist"))
        End If
        m_oCurrentParticipantList.Initialize()

    End Function

    ''' <summary>
    ''' Removes the first participant whose userdata child matches sUserID, ignoring case, lowers
    ''' the participants count by one without going below 0, and returns True. It returns False when
    ''' there is no document, no participantlist node or no match. The change is not saved to disk
    ''' here.
    ''' </summary>
    Public Function RemoveParticipantWithUserID(ByVal sUserID As String) As Boolean
        Dim oSession As Xml.XmlElement = Nothing
        Dim oParticipantList As Xml.XmlElement = Nothing
        Dim oParticipant As Xml.XmlElement = Nothing
        Dim oTempElement As Xml.XmlElement = Nothing

        sUserID = sUserID.ToUpper
        If Not Me.m_oXMLDoc Is Nothing Then
            oSession = m_oXMLDoc.DocumentElement.SelectSingleNode("participantlist")

            If oSession IsNot Nothing Then
                oParticipantList = oSession.SelectSingleNode("participants")
                For Each oParticipant In oParticipantList.ChildNodes
                    For Each oTempElement In oParticipant.ChildNodes
                        If oTempElement.Name.ToUpper = "USERDATA" AndAlso oTempElement.InnerText.ToUpper = sUserID Then
                            oParticipantList.RemoveChild(oParticipant)
                            ' Val reads the count text, so "5" becomes 4, while "0" stays 0.
                            Dim iParticipantCount As Integer = Val(oParticipantList.Attributes("count").Value)
                            If iParticipantCount > 0 Then
                                iParticipantCount = iParticipantCount - 1
                                oParticipantList.Attributes("count").Value = iParticipantCount
                            End If
                            ' Returning straight after RemoveChild keeps both For Each loops from
                            ' continuing over a child list that has just changed.
                            Return True
                        End If
                    Next
                Next

            End If
        End If

        Return False

    End Function

    ''' <summary>
    ''' Rewrites, in place, a participant list that has no plistversion attribute into the current
    ''' layout. Location and Device # header items are removed. If there is a Device ID header,
    ''' participant nodes just lose their location and unitid attributes. Otherwise participants are
    ''' renumbered 1, 2, 3 and so on, and a Device ID header is inserted first. It returns whether
    ''' the Device ID column was present, and the caller offers the editor when it was not.
    ''' </summary>
    Private Function ConvertPListTo2008Format(ByRef oDoc As Xml.XmlDocument) As Boolean
        Dim bDeviceIDExists As Boolean
        Dim iHeaders As Integer
        Dim oTempElement As Xml.XmlElement
        Dim oRemoveElements As New List(Of Xml.XmlElement)
        Dim sColumnNames As New List(Of String)

        ' The selection is relative to the document, so the root element of the file must be
        ' participantlist.
        Dim oPList As Xml.XmlElement = DirectCast(oDoc.SelectSingleNode("participantlist"), Xml.XmlElement)
        'Check if Device ID Column exists
        For Each oTempElement In oPList.SelectSingleNode("headeritems")
            ' Every header item except Location and Device # is counted. Headers Location, Device
            ' #, First Name and Last Name give iHeaders 2; with no Device ID among them, the else
            ' branch below inserts one and raises the count to 3.
            If oTempElement.InnerText.ToUpper = "DEVICE ID" Then
                iHeaders = iHeaders + 1
                bDeviceIDExists = True
            ElseIf oTempElement.InnerText.ToUpper = "LOCATION" Or oTempElement.InnerText.ToUpper = "DEVICE #" Then
                'store the element names to be removed for the header items and participant nodes
                oRemoveElements.Add(oTempElement)
            Else
                iHeaders = iHeaders + 1
            End If
        Next

        'remove the unwanted elements (location and unitid)
        For iIndex As Integer = 0 To oRemoveElements.Count - 1
            ' Removal happens after the loop because removing children while For Each walks them
            ' would disturb the enumeration.
            oPList.SelectSingleNode("headeritems").RemoveChild(oRemoveElements(iIndex))
        Next
        oPList.SelectSingleNode("headeritems").Attributes("count").Value = iHeaders

        If bDeviceIDExists Then
            'the pollslide files this format convert to has DevID as the participant ID.
            'so for participant nodes with the 2006 TPL format, remove the attribute unitid and
            'the attribute location.
            Try
                Dim oPartInfo As Xml.XmlElement
                For Each oPartInfo In oPList.SelectSingleNode("participants")
                    Try
                        oPartInfo.RemoveAttribute("location")
                    Catch ex As System.Exception

                    End Try

                    Try
                        oPartInfo.RemoveAttribute("unitid")
                    Catch ex As System.Exception

                    End Try

                Next
            Catch ex As System.Exception
                'do nothing.
            End Try
        Else
            'files that are in the 2006 format do not have the deviceID in the col header or the participant
            'nodes.  so need to reassign number ids.
            Dim iNewID As Integer = 1
            Dim oPartInfo As Xml.XmlElement
            For Each oPartInfo In oPList.SelectSingleNode("participants")
                ' IDs are assigned in document order, so the first participant becomes "1". The
                ' header inserted below puts the Device ID column at position 0, which
                ' LoadExistingList fills from this id.
                oPartInfo.SetAttribute("id", CStr(iNewID))
                oPartInfo.RemoveAttribute("location")
                oPartInfo.RemoveAttribute("unitid")
                iNewID += 1
            Next

            'Create the new DeviceID Column data in the header for older
            'files that are upgraded to a 2008 PList
            Dim oPListItemNode As Xml.XmlElement = oDoc.CreateElement("item")
            oPListItemNode.SetAttribute("type", "field")
            oPListItemNode.InnerText = "Device ID"

            oPList.SelectSingleNode("headeritems").Attributes("count").Value = (CInt(oPList.SelectSingleNode("headeritems").Attributes("count").Value) + 1)
            If oPList.SelectSingleNode("headeritems").HasChildNodes Then
                oPList.SelectSingleNode("headeritems").InsertBefore(oPListItemNode, oPList.SelectSingleNode("headeritems").FirstChild)    'MUST be inserted first
            Else
                oPList.SelectSingleNode("headeritems").AppendChild(oPListItemNode)    'MUST be inserted first
            End If
        End If

        ' Setting plistversion marks the document as converted, so a later load does not convert
        ' it again.
        oPList.SetAttribute("plistversion", "2008")

        oTempElement = Nothing
        oPList = Nothing

        ControlModule.TPMessageBox(ControlModule.DISPLAYTEXT("Data-PListConvMsgText").ToString, ControlModule.DISPLAYTEXT("Data-PListConvMsgTitle").ToString, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

        Return bDeviceIDExists

    End Function

    ''' <summary>
    ''' Replaces the session's participant list with the one in file Name. It clears the current
    ''' list, stops the file watcher, loads the file, and converts it when it has no plistversion,
    ''' keeping a backup copy and rewriting the original. It then imports the root into the session
    ''' document and loads it into memory. Finally it restarts the watcher, saves the session and
    ''' merges device data with UpdateParticipantList. It returns False when any step inside the Try
    ''' throws.
    ''' </summary>
    Public Function WriteExistingParticipantList(ByVal [Name] As String) As Boolean

        'Participants File error check
        If Not System.IO.File.Exists([Name]) Then
            ' A missing file returns False before the session's current list is touched.
            Return False
        End If

        'Local boolean variable to check for success
        Dim success As Boolean = True
        Dim bNeedsUserConvert As Boolean

        'counter for the copy file name (adding 2006 to previous 2006 files as you update them to 2008)
        Dim iCount As Integer = 1
        Dim sFile As String
        Dim ftarget As String = [Name]

        'copy the selected participantlist into an xml doc so we can check for and revise older versions of them.
        Dim oPListDoc As New Xml.XmlDocument

        Try

            ' The session participant list may already
            '   be populated, so remove anything already in the session that would be replaced
            '   by this P/List. Especially if loading a P/List on a Save As.
            RemoveParticipantList()

            ' The watched file may be backed up, deleted and rewritten below; StartFileWatcher
            ' runs after the Try whether or not the import succeeded.
            ControlModule.m_oFWatcher.EnableRaisingEvents = False

            oPListDoc.Load([Name])
            'If the file doesn't have the attribute "plistversion" it is in an older format,
            'so convert it to the current version's P/List format.
            If Not oPListDoc.DocumentElement.HasAttribute("plistversion") Then
                ' A False result means the file lacked a Device ID column. The user is then asked
                ' whether to edit the converted list; on Yes it is saved next to the original with
                ' a .tpl extension and opened in the editor, before the backup below is made.
                bNeedsUserConvert = ConvertPListTo2008Format(oPListDoc)
                If Not bNeedsUserConvert Then
                    If ControlModule.TPMessageBox(ControlModule.DISPLAYTEXT("Data-PListConvEditMsgText").ToString, ControlModule.DISPLAYTEXT("Data-PListConvMsgTitle").ToString, MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                        ' Save changes to new file name if given the chance then open editor
                        Dim strNewFilePath As String = ([Name].Remove([Name].LastIndexOf("."))) & ".tpl"

                        ' The new path is Name without its last extension plus ".tpl", so
                        ' "lists\a.tpp" gives "lists\a.tpl".
                        oPListDoc.Save(strNewFilePath)
                        Dim partListDialog As New TPParticipantListLib.TPPartInfoDialog(False, "")
                        partListDialog.ShowPartInfoDialog(strNewFilePath)
                        partListDialog.Close()
                        partListDialog = Nothing
                    End If
                End If
                'Same file copy naming as prior versions
                If System.IO.File.Exists([Name] & "_2006") Then
                    ' Finds a free backup name. When the plain backup name for Name is already
                    ' taken, a counter n starting at 1 is placed in parentheses and raised until
                    ' the resulting name is free, and the copy below goes to that name.
                    While (System.IO.File.Exists([Name] & "_2006(" & iCount & ")_2006"))
                        iCount = iCount + 1
                    End While
                    ftarget = [Name] & "_2006(" & iCount & ")"

                End If

                'copy the old file to the new target path for safe keeping
                System.IO.File.Copy([Name], ftarget & "_2006")

                ' The original is deleted, and the converted document is then saved under the same
                ' name, except that a .tpp extension becomes .tpl. The saved file is reloaded, so
                ' oPListDoc reflects exactly what is on disk.
                System.IO.File.Delete([Name])
                'overwrite the original file with the new format and updated information
                If ([Name].Substring([Name].LastIndexOf("."))) = ".tpp" Then
                    ' The extension test above needs a dot in Name; a name without one makes
                    ' Substring throw, which lands in the Catch and returns False.
                    sFile = [Name].Remove([Name].LastIndexOf(".tpp")) & ".tpl"
                Else
                    sFile = [Name]
                End If
                oPListDoc.Save(sFile)
                oPListDoc.Load(sFile)
            End If
            'now that revision is done...oPlistdoc is good to go
            Dim oImportNode As Xml.XmlNode
            ' ImportNode makes a deep copy owned by the session document, which is required before
            ' the node can be appended there. The participants element is then given the current
            ' list name.
            oImportNode = m_oXMLDoc.ImportNode(oPListDoc.DocumentElement, True)
            If Not oImportNode.SelectSingleNode("participants") Is Nothing Then
                Dim oTempNode As Xml.XmlElement
                oTempNode = oImportNode.SelectSingleNode("participants")
                oTempNode.SetAttribute("name", ControlModule.m_oToolBarMenus.ParticipantList)
                ' LoadExistingList reads the imported node before it is appended, and it may
                ' rewrite participant id attributes in that node.
                Me.LoadExistingList(oImportNode)
            End If

            m_oXMLDoc.DocumentElement.AppendChild(oImportNode)

            oImportNode = Nothing


        Catch ex As System.Exception
            'There is some exception that will break the flow of writing a participant list. Turn Success off.
            success = False

        End Try

        'we need to start the file watcher for the participant list file again
        ControlModule.StartFileWatcher()

        ' The session is saved and device data merged even when the import failed, in which case
        ' the saved file has no participantlist node.
        m_oXMLDoc.Save(m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession) & "\TPSession.xml")

        oPListDoc = Nothing

        Me.UpdateParticipantList()

        'return success value
        Return success
    End Function

    ''' <summary>
    ''' Finds the participant whose userdata matches Values(3), ignoring case. It writes Values(0)
    ''' as its id (after LTrimZeros), Values(1) as its first name and Values(2) as its last name. A
    ''' missing firstname or lastname element is skipped through the caught exception, and the
    ''' method returns after the first match. Values needs at least four entries. Nothing is saved
    ''' here.
    ''' </summary>
    Public Sub UpdateParticipantListNode(ByVal Values As String())
        Dim oPartInfo As Xml.XmlElement
        Dim oParticipants As Xml.XmlElement
        Dim oPListNode As Xml.XmlElement
        Dim oSessionNode As Xml.XmlElement
        Dim oUserFieldNode As Xml.XmlElement
        Dim ex As Exception
        If Not Me.m_oXMLDoc Is Nothing Then
            oSessionNode = m_oXMLDoc.SelectSingleNode("session")
            If Not oSessionNode Is Nothing Then
                oPListNode = oSessionNode.SelectSingleNode("participantlist")
                If Not oPListNode Is Nothing Then
                    oParticipants = oPListNode.SelectSingleNode("participants")
                    If Not oParticipants Is Nothing Then
                        For Each oPartInfo In oParticipants.ChildNodes
                            If oPartInfo.Name.ToUpper = "PARTICIPANT" Then
                                oUserFieldNode = oPartInfo.SelectSingleNode("userdata")
                                If Not oUserFieldNode Is Nothing Then
                                    If oUserFieldNode.InnerText.ToUpper = Values(3).ToUpper Then
                                        oPartInfo.SetAttribute("id", ControlModule.LTrimZeros(Values(0)))
                                        Try
                                            oPartInfo.SelectSingleNode("firstname").InnerText = Values(1)
                                        Catch ex
                                        End Try
                                        Try
                                            oPartInfo.SelectSingleNode("lastname").InnerText = Values(2)
                                            Exit Sub
                                        Catch ex
                                            Exit Sub
                                        End Try
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Removes the first participant whose userdata matches UserID, ignoring case, and then stops.
    ''' Unlike RemoveParticipantWithUserID, it leaves the participants count attribute unchanged,
    ''' and nothing is saved.
    ''' </summary>
    Public Sub RemoveParticipantXMLWithUserID(ByVal UserID As String)
        Dim oPartInfo As Xml.XmlElement
        Dim oParticipants As Xml.XmlElement
        Dim oPListNode As Xml.XmlElement
        Dim oSessionNode As Xml.XmlElement
        Dim oUserFieldNode As Xml.XmlElement
        If Not Me.m_oXMLDoc Is Nothing Then
            oSessionNode = m_oXMLDoc.SelectSingleNode("session")
            If Not oSessionNode Is Nothing Then
                oPListNode = oSessionNode.SelectSingleNode("participantlist")
                If Not oPListNode Is Nothing Then
                    oParticipants = oPListNode.SelectSingleNode("participants")
                    If Not oParticipants Is Nothing Then
                        For Each oPartInfo In oParticipants.ChildNodes
                            If oPartInfo.Name.ToUpper = "PARTICIPANT" Then
                                oUserFieldNode = oPartInfo.SelectSingleNode("userdata")
                                If Not oUserFieldNode Is Nothing Then
                                    If oUserFieldNode.InnerText.ToUpper = UserID.ToUpper Then
                                        ' Exiting right after RemoveChild stops the For Each
                                        ' before it walks the changed child list.
                                        oParticipants.RemoveChild(oPartInfo)
                                        Exit Sub
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Loads a participantlist element into m_oCurrentParticipantList and m_oGroupInfo. Header
    ''' items define the column positions and, when typed group, the groups. Each participant then
    ''' becomes a field array with one slot per header, stored by device ID, and its group elements
    ''' add it to its groups. The caller must reset the list first, because headers are appended to
    ''' HeaderIndex and HeaderNameHash.Add throws for a name already present.
    ''' </summary>
    Private Sub LoadExistingList(ByRef ParticipantListNode As Xml.XmlElement)
        Dim bHasParticipants As Boolean = True
        Dim sDeviceIDs As New List(Of String)
        Dim iTempNewID As Integer = 1
        ' Groups are rebuilt from this list, so earlier groups are dropped first.
        m_oGroupInfo.Clear()
        If ParticipantListNode.HasChildNodes Then
            Dim iIndex As Integer
            Dim oHeaderNode As Xml.XmlElement
            Dim oItem As Xml.XmlElement
            Dim oValueNode As Xml.XmlElement
            Dim sID As String
            Dim sTitle As String
            Dim aValues As String()
            Dim iHeaderIndex As Integer
            Dim bIsGroupChecked As Boolean

            iIndex = 0

            oHeaderNode = ParticipantListNode.SelectSingleNode("headeritems")
            For Each oItem In oHeaderNode
                m_oCurrentParticipantList.HeaderIndex.Add(oItem.InnerText)
                ' The value stored is the header's position, which is the slot its data takes in
                ' every participant's field array.
                m_oCurrentParticipantList.HeaderNameHash.Add(oItem.InnerText, iIndex)

                'Use following code to create the groups that the item nodes
                'represent.  This is required for older format participant lists
                'that do not include a group <group name="team" checked="true">true</group>
                If oItem.GetAttribute("type") = "group" Then
                    ' A group header is added once, and its checked attribute must be exactly
                    ' "True" for the group to be marked checked.
                    If Not m_oGroupInfo.Contains(oItem.InnerText) Then
                        If oItem.GetAttribute("checked") = "True" Then
                            bIsGroupChecked = True
                        Else
                            bIsGroupChecked = False
                        End If
                        m_oGroupInfo.AddGroup(oItem.InnerText, bIsGroupChecked)
                    End If
                End If

                iIndex = iIndex + 1

            Next

            oHeaderNode = ParticipantListNode.SelectSingleNode("participants")
            For Each oItem In oHeaderNode
                ' With real devices, or in a continued session, the file's id is kept. Otherwise
                ' participants get sequential IDs 1, 2, 3 and so on, written back into the node so
                ' that the session document carries the same ids.
                If ControlModule.m_oToolBarMenus.InputSourceIndex = 1 OrElse ControlModule.m_oContinuedSession Then    'Polling
                    If m_bRightToLeft Then
                        If oItem.GetAttribute("id").ToUpper.Contains(ChrW(&H200E)) Then
                            sID = oItem.GetAttribute("id").ToUpper
                        Else
                            sID = ChrW(&H200E) & oItem.GetAttribute("id").ToUpper    'NEVER DO THIS IN RTL...get attribute gets:  (deviceid + 30 zeros)
                        End If
                    End If
                    ' The id is upper-cased and passed through LTrimZeros before it is used as the
                    ' key.
                    sID = ControlModule.LTrimZeros(oItem.GetAttribute("id").ToUpper)
                Else
                    sID = iTempNewID.ToString
                    oItem.SetAttribute("id", sID)
                    iTempNewID = iTempNewID + 1
                End If
                'REDIM and zero out the existing array
                ReDim aValues(m_oCurrentParticipantList.HeaderIndex.Count - 1)
                aValues(0) = sID
                For Each oValueNode In oItem
                    ' Known element names such as firstname map to their header title through
                    ' HeaderDefinitions. Other elements, group elements included, use their name
                    ' attribute as the header title.
                    If m_oCurrentParticipantList.HeaderDefinitions.Contains(oValueNode.Name) Then
                        sTitle = TPParticipantListLib.frmPList.GetKeyFromValueShared(m_oCurrentParticipantList.HeaderDefinitions(oValueNode.Name))
                    Else
                        sTitle = oValueNode.GetAttribute("name")

                        'CHECK IF GROUP ELEMENT & ADD IF CHECKED
                        If oValueNode.Name = "group" Then
                            If oValueNode.InnerText = "True" Then
                                ' A "True" group element adds the participant to that group once.
                                ' The first member of a group sets GroupHasResponders and raises
                                ' TeamsCount, and every member gets a 0 points entry and a 0 time
                                ' entry parallel to its ID.
                                If sID <> "" AndAlso m_oGroupInfo.Contains(sTitle) Then
                                    iHeaderIndex = Array.IndexOf(m_oGroupInfo.GroupIndex, sTitle)
                                    If Not m_oGroupInfo.Groups(iHeaderIndex).Contains(sID) Then
                                        If ControlModule.m_oData.m_oGroupInfo.Groups(iHeaderIndex).Count = 0 Then
                                            ControlModule.m_oData.m_oGroupInfo.GroupHasResponders(iHeaderIndex) = True
                                            ControlModule.m_oData.m_oGroupInfo.TeamsCount += 1
                                        End If
                                        m_oGroupInfo.Groups(iHeaderIndex).Add(sID)
                                        m_oGroupInfo.ParticipantTotalPoints(iHeaderIndex).Add(0.0)
                                        m_oGroupInfo.ParticipantTotalTime(iHeaderIndex).Add(0L)
                                    End If
                                End If
                            End If
                        End If

                    End If
                    'insert the participant attributes into their specific array indexes
                    'the header name hash is keyed by the header name ("First Name", etc.)
                    If m_oCurrentParticipantList.HeaderNameHash.Contains(sTitle) Then
                        ' A value whose title matches no header is dropped.
                        iHeaderIndex = CType(m_oCurrentParticipantList.HeaderNameHash(sTitle), Integer)
                        aValues(iHeaderIndex) = oValueNode.InnerText

                    End If
                Next

                'check for duplicates here and if duplicate then remove the first one from the existing collections
                If sDeviceIDs IsNot Nothing Then
                    ' sDeviceIDs tracks the IDs seen in this file. The first time an ID appears,
                    ' any row already in memory for it is removed from both parallel collections
                    ' so that the file row replaces it. When the file repeats the ID,
                    ' SetParticipantInfo overwrites the row and sets HasDuplicates. For IDs 5, 7,
                    ' 5 the list ends with rows 5 and 7, row 5 holding the second set of values.
                    If Not sDeviceIDs.Contains(sID) Then
                        sDeviceIDs.Add(sID)
                        If m_oCurrentParticipantList.DeviceIDs.Contains(sID) Then
                            m_oCurrentParticipantList.ParticipantInfoList.RemoveAt(m_oCurrentParticipantList.DeviceIDs.IndexOf(sID))
                            m_oCurrentParticipantList.DeviceIDs.Remove(sID)
                        End If
                    End If
                End If
                m_oCurrentParticipantList.SetParticipantInfo(sID, aValues)
                m_oCurrentParticipantList.MarkOriginal(sID)
            Next
        Else
            ' An element with no children counts as a list without participants.
            bHasParticipants = False
        End If

        'This line needs to be called before updateparticipantinfo() is called
        ' otherwise TP won't save the participant info to the session
        m_oCurrentParticipantList.HasParticipants = bHasParticipants

    End Sub

    ''' <summary>
    ''' Sets the text of the first element named sField anywhere below oNode, creating and appending
    ''' one when there is none, so repeated calls update a single element instead of adding copies.
    ''' </summary>
    Private Sub AddParticipantListParticipantField(ByVal oNode As Xml.XmlElement, ByVal sField As String, ByVal sData As String)
        Dim oElement As Xml.XmlElement
        If oNode.GetElementsByTagName(sField).Count > 0 Then
            oElement = oNode.GetElementsByTagName(sField).Item(0)
        Else
            oElement = m_oXMLDoc.CreateElement(sField)
            oNode.AppendChild(oElement)
        End If
        oElement.InnerText = sData
    End Sub

    ''' <summary>
    ''' Merges live device data into the participantlist node and into m_oCurrentParticipantList.
    ''' Existing participant nodes are first indexed by their normalized id. Each device that passes
    ''' the enforcement filter either gets a new participant element and row or reuses its existing
    ''' ones. Its first name, last name and user ID from the device then fill the row, the XML node
    ''' and any missing header item. The session file is saved when at least one device was
    ''' processed.
    ''' </summary>
    Public Sub UpdateParticipantList()
        Dim oParticipant As Xml.XmlElement
        Dim oDeviceAttribute As Xml.XmlAttribute
        Dim oParticipantFrag As Xml.XmlDocumentFragment
        Dim oNode As Xml.XmlElement
        Dim oParticipants As Hashtable
        Dim oPartNode As Xml.XmlElement

        Dim sKnownIDs As New LookupList
        Dim bNodeAdded As Boolean = False
        Dim bHasFirstName As Boolean = False
        Dim bHasLastName As Boolean = False
        Dim bHasUserID As Boolean = False
        oParticipants = New Hashtable

        Dim oPListNode As Xml.XmlElement = DirectCast(m_oXMLDoc.DocumentElement.SelectSingleNode("participantlist"), Xml.XmlElement)
        If oPListNode IsNot Nothing Then
            If oPListNode.HasChildNodes Then
                oPartNode = DirectCast(oPListNode.SelectSingleNode("participants"), Xml.XmlElement)
                If oPartNode IsNot Nothing Then
                    For Each oNode In oPartNode.ChildNodes
                        ' IDs are normalized with LTrimZeros and upper-casing, and the first node
                        ' for an ID wins; later nodes with the same id are not indexed.
                        If Not oParticipants.ContainsKey(LTrimZeros(oNode.GetAttribute("id")).ToUpper) Then
                            sKnownIDs.Add(LTrimZeros(oNode.GetAttribute("id")).ToUpper)
                            oParticipants.Add(LTrimZeros(oNode.GetAttribute("id")).ToUpper, oNode)
                        End If
                    Next
                    ' One fragment serves every new participant, because appending a fragment
                    ' moves its children into the target and leaves the fragment empty.
                    oParticipantFrag = m_oXMLDoc.CreateDocumentFragment

                    'get the header indexes for UserData Fields
                    Dim iFNameHeaderIndex As Integer = -1
                    Dim iLNameHeaderIndex As Integer = -1
                    Dim iUserIDHeaderIndex As Integer = -1

                    ' Header positions found here are reused for every device. A header created
                    ' later in the loop updates these variables, so later devices see it.
                    If m_oCurrentParticipantList.HeaderNameHash.Contains("First Name") Then
                        iFNameHeaderIndex = CType(m_oCurrentParticipantList.HeaderNameHash("First Name"), Integer)
                    End If

                    If m_oCurrentParticipantList.HeaderNameHash.Contains("Last Name") Then
                        iLNameHeaderIndex = CType(m_oCurrentParticipantList.HeaderNameHash("Last Name"), Integer)
                    End If

                    If m_oCurrentParticipantList.HeaderNameHash.Contains("User ID") Then
                        iUserIDHeaderIndex = CType(m_oCurrentParticipantList.HeaderNameHash("User ID"), Integer)
                    End If
                    Dim oHeaderItems As Xml.XmlElement = DirectCast(oPListNode.SelectSingleNode("headeritems"), Xml.XmlElement)

                    ' The check matches serialized text, so it finds a header item only when it is
                    ' written exactly as <item type="field">First Name</item>. An item with other
                    ' attributes would not match, and a second header item would be appended.
                    If oHeaderItems.InnerXml.Contains("<item type=" & """field""" & ">First Name</item>") Then bHasFirstName = True
                    If oHeaderItems.InnerXml.Contains("<item type=" & """field""" & ">Last Name</item>") Then bHasLastName = True
                    If oHeaderItems.InnerXml.Contains("<item type=" & """field""" & ">User ID</item>") Then bHasUserID = True

                    Dim iCount As Integer
                    Dim oDeviceData As ResponseDevices.DeviceInfo
                    For iCount = 0 To ControlModule.m_oResponseDevices.DeviceData.DeviceIDs.Count - 1
                        oDeviceData = ControlModule.m_oResponseDevices.DeviceData.DeviceInfoList.Item(iCount)
                        'If the Enforce Participant List is checked in advanced admin then check the advanced device info
                        'for the newly responding clicker and if it matches the participant list id then add it.
                        'If the clicker responds again (i.e. to replace their previous response) do not add it again.
                        'Only perform enforcement checks if the participant list is not none

                        If (Not m_oResponseDevices.m_oRDSettings.EnforceParticipantList OrElse m_oToolBarMenus.ParticipantsIndex <= 2 OrElse _
                            (m_oResponseDevices.m_oRDSettings.EnforceParticipantList AndAlso m_oToolBarMenus.ParticipantsIndex > 2 AndAlso m_oCurrentParticipantList.DeviceIDs.Contains(oDeviceData.ID))) Then
                            ' A device is processed when enforcement is off, when the participants
                            ' index is 2 or lower, or when its ID is already in the in-memory
                            ' list.
                            Dim values() As String
                            Dim thiskey As String = LTrimZeros(oDeviceData.ID).ToUpper
                            ' A device whose normalized ID has no node gets a new participant
                            ' element, counted in the participants count attribute, and a new
                            ' in-memory row.
                            If Not sKnownIDs.Contains(thiskey) Then
                                ReDim values(m_oCurrentParticipantList.HeaderIndex.Count - 1)

                                oParticipant = m_oXMLDoc.CreateElement("participant")
                                oParticipant.SetAttribute("id", oDeviceData.ID)
                                bNodeAdded = True
                                oParticipantFrag.AppendChild(oParticipant)
                                oDeviceAttribute = oPartNode.GetAttributeNode("count")
                                'add one to the participant count
                                oPartNode.SetAttribute("count", Val(oDeviceAttribute.Value) + 1)
                                oPartNode.AppendChild(oParticipantFrag)
                                'Instead of adding a new row simply update the participantInfoList (array of ParticipantInfo structs)
                                ReDim values(m_oCurrentParticipantList.HeaderIndex.Count)
                                m_oCurrentParticipantList.SetParticipantInfo(oDeviceData.ID, values) 'This method handles newly responding clickers too...sets values array to initial size of 'headerindexcount'
                                bNodeAdded = True
                            Else
                                'Else update the participantinfolist so the updated first name and last name are submitted
                                'Then update the values array and the index of the particpantinfo list
                                'the participant info list is the arraylist with the participantList structs for the current session
                                values = m_oCurrentParticipantList.GetParticipantInfo(oDeviceData.ID).RawUserFields((m_oCurrentParticipantList.HeaderIndex.Count) - 1)
                                oParticipant = oParticipants(thiskey)
                            End If

                            'the participant info list is the arraylist with the participantList structs for the current session

                            Dim tempinfo As Data.ParticipantInfo
                            ' This is a copy of the row. The SetUserField calls below change it,
                            ' and it is written back after the name handling.
                            tempinfo = m_oCurrentParticipantList.GetParticipantInfo(oDeviceData.ID)

                            ControlModule.m_oResponseDevices.DeviceData.DeviceInfoList.Item(iCount).IsClean()
                            ' Device user fields are read by position: 1 is the first name, 2 the
                            ' last name, and 3 the user ID when present. With three or fewer
                            ' entries, all name handling is skipped.
                            If Not (oDeviceData.UserFields Is Nothing) AndAlso oDeviceData.UserFields.Length > 2 Then
                                Dim bIsHeaderWriteNeeded As Boolean = False
                                'get firstname
                                Dim sFirstName As String
                                sFirstName = oDeviceData.UserFields(1)
                                If sFirstName <> "" Then
                                    ' Participants index 2 overwrites the first name and creates
                                    ' the header when it is missing; any other index writes only
                                    ' into an empty slot of an existing header. With First Name at
                                    ' position 1, a values(1) holding "A" stays under index 3 but
                                    ' is replaced by the device's first name under index 2.
                                    If ControlModule.m_oToolBarMenus.ParticipantsIndex = 2 Then
                                        'do the participant list additions here that need to put in the firstname,
                                        '.... for the advanced admin level only

                                        'first add the firstname index to the headeritem array for the plist node
                                        If iFNameHeaderIndex = -1 Then
                                            ' A new header is appended to HeaderIndex and hashed
                                            ' to its last position, then values is resized so that
                                            ' its last slot is that position. With headers
                                            ' ["Device ID"], First Name becomes position 1 and
                                            ' values ends with two slots.
                                            If Not m_oCurrentParticipantList.HeaderIndex.Contains("First Name") Then
                                                m_oCurrentParticipantList.HeaderIndex.Add("First Name")
                                            End If
                                            If Not m_oCurrentParticipantList.HeaderNameHash.Contains("First Name") Then
                                                m_oCurrentParticipantList.HeaderNameHash.Add("First Name", m_oCurrentParticipantList.HeaderIndex.Count - 1)
                                            End If
                                            iFNameHeaderIndex = CType(m_oCurrentParticipantList.HeaderNameHash("First Name"), Integer)
                                            ReDim Preserve values(iFNameHeaderIndex)
                                        End If

                                        'set the values array item by the oDeviceData value
                                        values(iFNameHeaderIndex) = sFirstName
                                        ' The same name goes to three places that must stay in
                                        ' step: values (stored as the row below), the
                                        ' participant's XML element, and the row copy.
                                        ' SetUserField ignores an index past the end of the copy's
                                        ' array.
                                        AddParticipantListParticipantField(oParticipant, "firstname", sFirstName)
                                        tempinfo.SetUserField(iFNameHeaderIndex, sFirstName)
                                        bIsHeaderWriteNeeded = True
                                    ElseIf iFNameHeaderIndex > -1 Then
                                        'for upgraded files to the 2008 format, the user fields exist already
                                        If values(iFNameHeaderIndex) = "" Then
                                            ' Only an empty slot is filled, so a name already
                                            ' loaded from the list file stays as it is.
                                            values(iFNameHeaderIndex) = sFirstName
                                            AddParticipantListParticipantField(oParticipant, "firstname", sFirstName)
                                            tempinfo.SetUserField(iFNameHeaderIndex, sFirstName)
                                            bIsHeaderWriteNeeded = True
                                        End If
                                    End If 'if firstname has a value
                                End If

                                ' The header item is written once per run, after which
                                ' bHasFirstName prevents repeats for later devices; the
                                ' headeritems count goes up by one.
                                If bIsHeaderWriteNeeded AndAlso Not bHasFirstName Then
                                    Dim oTempElement As Xml.XmlElement
                                    oTempElement = m_oXMLDoc.CreateElement("item")
                                    oTempElement.SetAttribute("type", "field")
                                    oTempElement.InnerText = "First Name"
                                    oPListNode.SelectSingleNode("headeritems").AppendChild(oTempElement)
                                    oTempElement = CType(oPListNode.SelectSingleNode("headeritems"), Xml.XmlElement)
                                    oTempElement.SetAttribute("count", Val(oTempElement.GetAttribute("count")) + 1)
                                    bHasFirstName = True
                                End If
                                'get lastname
                                bIsHeaderWriteNeeded = False
                                Dim sLastName As String
                                ' The last name follows the same rules as the first name, using
                                ' position 2 of the device fields.
                                sLastName = oDeviceData.UserFields(2)
                                If sLastName <> "" Then
                                    If ControlModule.m_oToolBarMenus.ParticipantsIndex = 2 Then
                                        If iLNameHeaderIndex = -1 Then
                                            If Not m_oCurrentParticipantList.HeaderIndex.Contains("Last Name") Then
                                                m_oCurrentParticipantList.HeaderIndex.Add("Last Name")
                                            End If
                                            If Not m_oCurrentParticipantList.HeaderNameHash.Contains("Last Name") Then
                                                m_oCurrentParticipantList.HeaderNameHash.Add("Last Name", m_oCurrentParticipantList.HeaderIndex.Count - 1)
                                            End If
                                            iLNameHeaderIndex = CType(m_oCurrentParticipantList.HeaderNameHash("Last Name"), Integer)
                                            ReDim Preserve values(iLNameHeaderIndex)
                                        End If
                                        values(iLNameHeaderIndex) = sLastName
                                        AddParticipantListParticipantField(oParticipant, "lastname", sLastName)
                                        tempinfo.SetUserField(iLNameHeaderIndex, sLastName)
                                        bIsHeaderWriteNeeded = True
                                    ElseIf iLNameHeaderIndex > -1 Then
                                        If values(iLNameHeaderIndex) = "" Then
                                            values(iLNameHeaderIndex) = sLastName
                                            AddParticipantListParticipantField(oParticipant, "lastname", sLastName)
                                            tempinfo.SetUserField(iLNameHeaderIndex, sLastName)
                                            bIsHeaderWriteNeeded = True
                                        End If
                                    End If 'if lastname has a value
                                End If
                                ' The Last Name header item is added once per run, in the same way
                                ' as First Name.
                                If bIsHeaderWriteNeeded AndAlso Not bHasLastName Then
                                    Dim oTempElement As Xml.XmlElement
                                    oTempElement = m_oXMLDoc.CreateElement("item")
                                    oTempElement.SetAttribute("type", "field")
                                    oTempElement.InnerText = "Last Name"
                                    oPListNode.SelectSingleNode("headeritems").AppendChild(oTempElement)
                                    oTempElement = CType(oPListNode.SelectSingleNode("headeritems"), Xml.XmlElement)
                                    oTempElement.SetAttribute("count", Val(oTempElement.GetAttribute("count")) + 1)
                                    bHasLastName = True
                                End If
                                'get userid
                                bIsHeaderWriteNeeded = False
                                'userid is "UserDataField"
                                Dim sUserID As String

                                ' A fourth device field is optional; a missing or Nothing value is
                                ' treated as "".
                                If oDeviceData.UserFields.Length > 3 Then
                                    sUserID = oDeviceData.UserFields(3)
                                    If sUserID Is Nothing Then
                                        sUserID = ""
                                    End If
                                Else
                                    sUserID = ""
                                End If

                                'check sUserID here, not sLastName
                                If sUserID <> "" Then

                                    ' Unlike first and last name, a missing User ID header is
                                    ' created under any participants index as soon as a device has
                                    ' a user ID.
                                    If iUserIDHeaderIndex = -1 Then
                                        If Not m_oCurrentParticipantList.HeaderIndex.Contains("User ID") Then
                                            m_oCurrentParticipantList.HeaderIndex.Add("User ID")
                                        End If
                                        If Not m_oCurrentParticipantList.HeaderNameHash.Contains("User ID") Then
                                            m_oCurrentParticipantList.HeaderNameHash.Add("User ID", m_oCurrentParticipantList.HeaderIndex.Count - 1)
                                        End If
                                        iUserIDHeaderIndex = CType(m_oCurrentParticipantList.HeaderNameHash("User ID"), Integer)
                                        ReDim Preserve values(iUserIDHeaderIndex)
                                    End If

                                    ' Under index 2 the user ID overwrites the slot; otherwise it
                                    ' fills only an empty slot.
                                    If ControlModule.m_oToolBarMenus.ParticipantsIndex = 2 Then
                                        values(iUserIDHeaderIndex) = sUserID
                                        AddParticipantListParticipantField(oParticipant, "userdata", sUserID)
                                        tempinfo.SetUserField(iUserIDHeaderIndex, sUserID)
                                        bIsHeaderWriteNeeded = True
                                    ElseIf iUserIDHeaderIndex > -1 Then
                                        If values(iUserIDHeaderIndex) = "" Then
                                            values(iUserIDHeaderIndex) = sUserID
                                            AddParticipantListParticipantField(oParticipant, "userdata", sUserID)
                                            tempinfo.SetUserField(iUserIDHeaderIndex, sUserID)
                                            bIsHeaderWriteNeeded = True
                                        End If
                                    End If 'if userid has a value
                                End If
                                ' The User ID header item is added once per run, in the same way
                                ' as the name headers.
                                If bIsHeaderWriteNeeded AndAlso Not bHasUserID Then
                                    Dim oTempElement As Xml.XmlElement
                                    oTempElement = m_oXMLDoc.CreateElement("item")
                                    oTempElement.SetAttribute("type", "field")
                                    oTempElement.InnerText = "User ID"
                                    oPListNode.SelectSingleNode("headeritems").AppendChild(oTempElement)
                                    oTempElement = CType(oPListNode.SelectSingleNode("headeritems"), Xml.XmlElement)
                                    oTempElement.SetAttribute("count", Val(oTempElement.GetAttribute("count")) + 1)
                                    bHasUserID = True
                                End If


                            End If
                            ' Clearing oParticipant stops the next device from writing into this
                            ' node.
                            oParticipant = Nothing
                            m_oCurrentParticipantList.ParticipantInfoList(m_oCurrentParticipantList.DeviceIDs.IndexOf(oDeviceData.ID)) = tempinfo
                            ' The row copy is stored back at the device's position, and
                            ' UpdateParticipantInfo then replaces its field array with values, so
                            ' values is what the row holds afterwards.
                            m_oCurrentParticipantList.UpdateParticipantInfo(oDeviceData.ID, values)
                            oDeviceData.IsClean()


                            ' The local oDeviceData, on which IsClean was just called, is assigned
                            ' back to the same position in DeviceInfoList.
                            ControlModule.m_oResponseDevices.DeviceData.DeviceInfoList.Item(iCount) = oDeviceData
                            bNodeAdded = True
                        End If
                    Next
                End If
            End If

        End If

        ' The file is written only when at least one device passed the filter.
        If bNodeAdded Then
            m_oXMLDoc.Save(m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession) & "\TPSession.xml")
        End If
        oParticipant = Nothing
        oParticipantFrag = Nothing
        oDeviceAttribute = Nothing
        oPListNode = Nothing
        oPartNode = Nothing
    End Sub

    ''' <summary>
    ''' Replaces the session's participant list with an empty one that holds just a Device ID header
    ''' and an empty participants element named after the current list selection. It saves the
    ''' session, then lets UpdateParticipantList fill the list from the devices that have responded.
    ''' Errors show a message box and return False.
    ''' </summary>
    Public Function WriteAutoParticipantList() As Boolean
        Dim oNode As Xml.XmlDocumentFragment
        Dim oPListNode As Xml.XmlElement
        Dim oHeaderNode As Xml.XmlElement
        Dim oItem As Xml.XmlElement
        Dim bSuccess As Boolean = True
        oNode = Me.m_oXMLDoc.CreateDocumentFragment

        Try

            'Check if there's a session already (m_oXMLDoc), if there is one then clear it up and initialize it with blank data
            Me.RemoveParticipantList()

            If m_oXMLDoc.DocumentElement.SelectSingleNode("participantlist") IsNot Nothing Then
                m_oXMLDoc.DocumentElement.RemoveChild(m_oXMLDoc.DocumentElement.SelectSingleNode("participantlist"))
            End If

            'Now add the new header and participants elements with blank data
            oPListNode = m_oXMLDoc.CreateElement("participantlist")
            oPListNode.SetAttribute("plistversion", "2008")
            oNode.AppendChild(oPListNode)
            oHeaderNode = m_oXMLDoc.CreateElement("headeritems")
            ' The count starts at 1 for the single Device ID header item. The participants count
            ' starts at 0, and UpdateParticipantList adds one per new device.
            oHeaderNode.SetAttribute("count", 1)

            'set the elements being appended as blank (have default values)
            oItem = m_oXMLDoc.CreateElement("item")
            oItem.InnerText = "Device ID"
            oItem.SetAttribute("type", "field")
            oHeaderNode.AppendChild(oItem)
            oPListNode.AppendChild(oHeaderNode)
            oHeaderNode = m_oXMLDoc.CreateElement("participants")
            oHeaderNode.SetAttribute("count", 0)
            oHeaderNode.SetAttribute("name", ControlModule.m_oToolBarMenus.ParticipantList)
            oPListNode.AppendChild(oHeaderNode)
            oNode.AppendChild(oPListNode)

            'append the new header and particpants to the current session
            m_oXMLDoc.DocumentElement.AppendChild(oNode)

            'save the current session
            m_oXMLDoc.Save(m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession) & "\TPSession.xml")

            'update the participant list here so that the participantinfolist array has theDeviceid, firstname, and lastname info
            Me.UpdateParticipantList()

        Catch ex As Exception
            bSuccess = False
            ControlModule.TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End Try

        oNode = Nothing
        oPListNode = Nothing
        oHeaderNode = Nothing
        oItem = Nothing

        'return success value
        Return bSuccess

    End Function

    ''' <summary>
    ''' Builds a new participant-list file from the saved session. Every answer text of a
    ''' demographic question becomes a group header. Each participant whose response to that
    ''' question contains the answer's position digit gets a group element with that name. The list
    ''' is saved in the participants folder under a unique name, which is returned. The session is
    ''' read from disk, so unsaved changes in m_oXMLDoc are not included. Without a participantlist
    ''' node nothing is saved and Nothing is returned.
    ''' </summary>
    Public Function ExtractParticipantList() As String
        Dim iCountGroup As Integer
        Dim iCountQuestion As Integer
        Dim oPPT As New Xml.XmlDocument
        Dim sParticipantList As String
        Dim oTempNode As Xml.XmlNode
        Dim oCheckGroup As Hashtable
        Dim oQuestions As Xml.XmlElement
        Dim oQuestion As Xml.XmlElement
        Dim oParticipantList As Xml.XmlElement
        Dim oItem As Xml.XmlElement
        Dim oTempDoc As New Xml.XmlDocument
        Dim oDemoQuestion As Xml.XmlElement
        Dim oAnswer As Xml.XmlElement
        Dim iCountAnswers As Integer
        Dim oParticipantInfo As Xml.XmlElement
        Dim iAnswerIndex As Integer
        Dim sIDGroup As String
        Dim sAnswerValue As String
        Dim oResponse As Xml.XmlElement
        Dim bIsNewParticipant As Boolean
        Dim oParticipantData As Xml.XmlElement
        Dim oParticipantItems As Xml.XmlElement
        Dim oParticipant As Xml.XmlElement
        Dim oParticipantGroupData As Xml.XmlElement
        Dim bIsNewGroupTeam As Boolean
        Dim iNewListIndex As Integer

        'Group names are stored in a hash table; a new group is added if the name isn't present already.
        'Each participant that answered a group in a demographic question gets a group element.

        oCheckGroup = New Hashtable

        oPPT.Load(m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession) & "\TPSession.xml")
        Try
            ' A failure here returns "None" after releasing the locals.
            oParticipantList = oPPT.DocumentElement.SelectSingleNode("participantlist")
        Catch ex As Exception
            ExtractParticipantList = "None"
            oTempNode = Nothing
            oParticipantInfo = Nothing
            oAnswer = Nothing
            oDemoQuestion = Nothing
            oItem = Nothing
            oQuestion = Nothing
            oQuestions = Nothing
            oCheckGroup = Nothing
            oPPT = Nothing
            oTempDoc = Nothing
            oParticipantList = Nothing
            Exit Function
        End Try
        If oParticipantList IsNot Nothing Then

            oParticipantItems = oParticipantList.SelectSingleNode("headeritems")
            If oParticipantItems IsNot Nothing Then
                For Each oItem In oParticipantItems.ChildNodes
                    'Only create collection for groups user decides to save as new participant list
                    If oItem.GetAttribute("type") = "group" Then
                        If Not oCheckGroup.Contains(oItem.InnerText) Then
                            oCheckGroup.Add(oItem.InnerText.ToUpper, oCheckGroup.Count + 1)
                        End If
                    End If
                    iCountGroup = iCountGroup + 1
                Next
            End If
            oQuestions = CType(oPPT.DocumentElement.SelectSingleNode("questions"), Xml.XmlElement)
            If oQuestions IsNot Nothing Then
                For Each oQuestion In oQuestions.ChildNodes
                    iCountQuestion = iCountQuestion + 1

                    'Only add participant info for demo questions, and only if not already added

                    If oQuestion.GetAttribute("demo").ToUpper = "TRUE" Then

                        'Set value from question node for Team as to whether a checkbox should be checked
                        Try
                            ' The question's team attribute decides the checked flag of new group
                            ' headers; a missing or non-Boolean value gives False.
                            bIsNewGroupTeam = CBool(oQuestion.GetAttribute("team"))
                        Catch ex As Exception
                            'just set a default value if there is nothing with the attribute
                            bIsNewGroupTeam = False
                        End Try

                        oAnswer = CType(oQuestion.SelectSingleNode("answers"), Xml.XmlElement)
                        If oAnswer IsNot Nothing Then
                            iCountAnswers = 0
                            For Each oTempNode In oAnswer.ChildNodes
                                iCountAnswers = iCountAnswers + 1
                                ' iCountAnswers is the 1-based position of this answer, and its
                                ' text serves as the group name.
                                sIDGroup = oTempNode.SelectSingleNode("text").InnerText
                                'uppercase only for the searching of the duplicate group
                                If Not oCheckGroup.Contains(sIDGroup.ToUpper) Then
                                    If Not oCheckGroup.Contains(sIDGroup) Then
                                        oCheckGroup.Add(sIDGroup, oCheckGroup.Count + 1)

                                        oParticipantItems = oParticipantList.SelectSingleNode("headeritems")
                                        oItem = oPPT.CreateElement("item")
                                        oItem.InnerText = sIDGroup
                                        oItem.SetAttribute("type", "group")
                                        ' CStr writes checked as "True" or "False", which matches
                                        ' the "True" comparison in LoadExistingList.
                                        oItem.SetAttribute("checked", CStr(bIsNewGroupTeam))
                                        oParticipantItems.AppendChild(oItem)
                                    End If

                                    oResponse = CType(oQuestion.SelectSingleNode("responses"), Xml.XmlElement)
                                    If oResponse IsNot Nothing Then
                                        For Each oParticipantData In oResponse.ChildNodes
                                            If oParticipantData.Name = "response" Then
                                                sAnswerValue = oParticipantData.InnerText
                                                'Participants are added under the group/team they answered.
                                                'check if the response contains the answer value so that only corresponding
                                                'responses are grouped under their corresponding team.

                                                oParticipantItems = oParticipantList.SelectSingleNode("participants")
                                                If oParticipantItems IsNot Nothing Then
                                                    ' Each digit character of the response text is
                                                    ' compared with the answer position. A response "13"
                                                    ' matches answers 1 and 3, so that participant joins
                                                    ' both groups.
                                                    For iAnswerIndex = 0 To Len(sAnswerValue) - 1
                                                        'response data
                                                        If IsNumeric(sAnswerValue.Substring(iAnswerIndex, 1)) Then
                                                            If CDbl(sAnswerValue.Substring(iAnswerIndex, 1)) = iCountAnswers Then
                                                                For Each oParticipant In oParticipantItems.ChildNodes
                                                                    ' Participants are matched on the exact id strings
                                                                    ' of the response and participant elements, without
                                                                    ' normalization.
                                                                    If oParticipant.GetAttribute("id") = oParticipantData.GetAttribute("id") Then
                                                                        bIsNewParticipant = False

                                                                        'Check the child nodes of the participant data for existing group data
                                                                        For Each oParticipantGroupData In oParticipant.ChildNodes
                                                                            'If the participant already has this group, don't add it again.
                                                                            If oParticipantGroupData.Name = "group" Then
                                                                                If oParticipantGroupData.GetAttribute("name") = sIDGroup Then
                                                                                    ' bIsNewParticipant ends True when the participant
                                                                                    ' already has a group element with this name; a new
                                                                                    ' element is added only while it stays False.
                                                                                    bIsNewParticipant = True
                                                                                    Exit For
                                                                                End If
                                                                            End If
                                                                        Next

                                                                        'Add the group to the participant AFTER
                                                                        'checking if it isn't a duplicate
                                                                        If Not bIsNewParticipant Then
                                                                            oParticipantGroupData = oPPT.CreateElement("group")
                                                                            oParticipantGroupData.SetAttribute("name", sIDGroup)
                                                                            oParticipantGroupData.InnerText = "True"
                                                                            oParticipant.AppendChild(oParticipantGroupData)
                                                                        End If

                                                                    End If  'This was the participant id matching search
                                                                Next 'This was the participant id matching loop
                                                            End If  'The answervalue in the answers section is found in the response section
                                                        End If  'If numeric
                                                    Next
                                                End If
                                            End If
                                        Next
                                    End If
                                End If 'end of check for new group
                            Next
                        End If
                    End If
                Next
            End If
            ' The updated participantlist is deep-copied into an empty document, where it becomes
            ' the root and can be saved on its own.
            oTempNode = oTempDoc.ImportNode(oParticipantList, True)
            oTempDoc.AppendChild(oTempNode)
            ' The name is the DISPLAYTEXT label, then the short date with "/" turned into ".",
            ' then the short time with ":" turned into ".", so that the date and time can sit in a
            ' file name. If that .tpl already exists, "(2)", "(3)" and so on are appended until a
            ' free name is found.
            sParticipantList = ControlModule.DISPLAYTEXT("Data-NewList") & " " & Now.ToShortDateString.Replace("/", ".") & " " & Now.ToShortTimeString.Replace(":", ".")
            iNewListIndex = 2

            Do While System.IO.File.Exists(m_oSettings.GetPath(Settings.TurningPointPaths.Participants) & "\" & sParticipantList & ".tpl")
                sParticipantList = ControlModule.DISPLAYTEXT("Data-NewList") & " " & Now.ToShortDateString.Replace("/", ".") & " " & Now.ToShortTimeString.Replace(":", ".") & "(" & iNewListIndex.ToString & ")"
                iNewListIndex += 1
            Loop
            oTempDoc.Save(m_oSettings.GetPath(Settings.TurningPointPaths.Participants) & "\" & sParticipantList & ".tpl")
        End If
        oTempNode = Nothing
        oParticipantInfo = Nothing
        oAnswer = Nothing
        oDemoQuestion = Nothing
        oItem = Nothing
        oQuestion = Nothing
        oQuestions = Nothing
        oCheckGroup = Nothing
        oPPT = Nothing
        oTempDoc = Nothing
        oParticipantList = Nothing
        Return sParticipantList
    End Function

    ''' <summary>
    ''' Replaces the root-level standards node with one built from the DEL1/DEL3 string, using the
    ''' same parsing as the per-question standards in WriteQuestion, and saves. Errors show a
    ''' message box and return False.
    ''' </summary>
    Public Function WritePresentationStandards(ByVal Standards As String) As Boolean
        Dim oFragment As Xml.XmlDocumentFragment
        Dim oStandardNode As Xml.XmlElement
        Dim oNode As Xml.XmlElement
        Dim iCount As Integer
        Dim sTemp() As String
        Dim iIndex As Integer

        'create the standards fragment
        oFragment = Me.m_oXMLDoc.CreateDocumentFragment
        Dim success As Boolean = True

        Try
            If m_oXMLDoc.DocumentElement.SelectSingleNode("standards") IsNot Nothing Then
                m_oXMLDoc.DocumentElement.RemoveChild(m_oXMLDoc.DocumentElement.SelectSingleNode("standards"))
            End If
            oStandardNode = m_oXMLDoc.CreateElement("standards")
            oFragment.AppendChild(oStandardNode)

            sTemp = Split(Standards, ControlModule.m_oSettings.DEL1)
            iCount = 0
            For iIndex = 0 To UBound(sTemp)
                If sTemp(iIndex) <> "" Then
                    oNode = Me.m_oXMLDoc.CreateElement("standard")
                    If sTemp(iIndex).Contains(ControlModule.m_oSettings.DEL3) Then
                        Dim splitStd() As String = Split(sTemp(iIndex), ControlModule.m_oSettings.DEL3)
                        oNode.InnerText = splitStd(0)
                        oNode.SetAttribute("id", splitStd(1))
                    Else
                        oNode.InnerText = sTemp(iIndex)
                    End If
                    oStandardNode.AppendChild(oNode)
                    iCount = iCount + 1
                End If
            Next
            ' count holds the number of non-empty entries, not the number of split pieces.
            oStandardNode.SetAttribute("count", iCount.ToString)

            m_oXMLDoc.DocumentElement.AppendChild(oFragment)
            m_oXMLDoc.Save(m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession) & "\TPSession.xml")
        Catch ex As Exception
            success = False
            ControlModule.TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

        End Try

        oFragment = Nothing
        oStandardNode = Nothing
        oNode = Nothing

        'Return success or failure
        Return success

    End Function

    ''' <summary>
    ''' Removes the root-level standards node; the file is saved only when there was one to remove.
    ''' </summary>
    Public Sub ClearPresentationStandards()
        If m_oXMLDoc.DocumentElement.SelectSingleNode("standards") IsNot Nothing Then
            m_oXMLDoc.DocumentElement.RemoveChild(m_oXMLDoc.DocumentElement.SelectSingleNode("standards"))
            m_oXMLDoc.Save(m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession) & "\TPSession.xml")
        End If
    End Sub

    ''' <summary>
    ''' Adds one ranking result to the chart with the given ID, creating the chart if needed. Type 1
    ''' sets the item's value on the chosen axis to the weighted mean position of the tab-separated
    ''' counts. Other types add head-to-head counts to two items at once, optionally splitting a
    ''' no-preference count between them. Axis 1, 2 or 3 selects X, Y or Z, and any other value
    ''' changes nothing.
    ''' </summary>
    Public Sub AddRankingItem(ByVal Responses As String, ByVal ID As String, ByVal Type As Integer, ByVal ItemIndex As Integer, ByVal ItemName As String, ByVal _
                              Axis As Integer, Optional ByVal Item2Index As Integer = Nothing, Optional ByVal Item2Name As String = "", Optional ByVal NoPreference As Boolean = False)
        Dim sValue() As String
        Dim Count As Integer
        Dim iCountTotal As Integer
        Dim i As Integer
        Dim iGroupIndex As Integer
        Dim ValueTemp As Double
        Dim ValueTemp2 As Double
        If m_oRanking.GroupIndex IsNot Nothing AndAlso Array.IndexOf(m_oRanking.GroupIndex, ID) > -1 Then
            iGroupIndex = Array.IndexOf(m_oRanking.GroupIndex, ID)
        Else
            m_oRanking.AddGroup(ID)
            iGroupIndex = Array.IndexOf(m_oRanking.GroupIndex, ID)
        End If
        sValue = Split(Responses, vbTab)

        ' The item array grows only when ItemIndex lies past its end, and the name is set only on
        ' that growth, so an existing item keeps its name. Slots skipped between the old end and
        ' ItemIndex stay unnamed, with zero values.
        If m_oRanking.Group(iGroupIndex).Item Is Nothing OrElse UBound(m_oRanking.Group(iGroupIndex).Item) < ItemIndex Then
            ReDim Preserve m_oRanking.Group(iGroupIndex).Item(ItemIndex)
            m_oRanking.Group(iGroupIndex).Item(ItemIndex).Name = ItemName
        End If
        'First of two types of ranking.  Custom and the default ranking
        If Type = 1 Then
            ' Count k holds the number of responses at position k + 1, so the mean position is
            ' sum(count × (k + 1)) / sum(count). For "2", "0", "3" the total is 5 and i is 2·1 +
            ' 0·2 + 3·3 = 11, giving 2.2. With no responses the value is 0.
            For Count = 0 To UBound(sValue)
                iCountTotal = iCountTotal + Val(sValue(Count))
                i = i + (Val(sValue(Count)) * (Count + 1))
            Next

            ValueTemp = IIf(iCountTotal > 0, i / iCountTotal, 0)
        Else
            ' The second item is grown in the same way; an omitted Item2Index arrives as 0.
            If m_oRanking.Group(iGroupIndex).Item Is Nothing OrElse UBound(m_oRanking.Group(iGroupIndex).Item) < Item2Index Then
                ReDim Preserve m_oRanking.Group(iGroupIndex).Item(Item2Index)
                m_oRanking.Group(iGroupIndex).Item(Item2Index).Name = Item2Name
            End If

            ' The first value counts preferences for the first item and the second value counts
            ' them for the second item; a missing value is taken as 0.
            ValueTemp = IIf(sValue.Length > 0, Val(sValue(0)), 0)
            ValueTemp2 = IIf(sValue.Length > 1, Val(sValue(1)), 0)

            ' With NoPreference and more than two values, half of the third value is added to
            ' both: tab-separated 5, 4, 1 gives 5.5 and 4.5.
            If NoPreference And sValue.Length > 2 Then
                ValueTemp += Val(sValue(2)) / 2
                ValueTemp2 += Val(sValue(2)) / 2
            End If

        End If
        Select Case Axis
            Case 1 'the x axis for the ranking array
                ' Type 1 overwrites the axis value, while other types add to it, so pairwise
                ' results build up across calls for the same items.
                If Type = 1 Then
                    m_oRanking.Group(iGroupIndex).Item(ItemIndex).X = ValueTemp
                Else
                    m_oRanking.Group(iGroupIndex).Item(ItemIndex).X = m_oRanking.Group(iGroupIndex).Item(ItemIndex).X + ValueTemp
                    m_oRanking.Group(iGroupIndex).Item(Item2Index).X = m_oRanking.Group(iGroupIndex).Item(Item2Index).X + ValueTemp2
                End If
            Case 2 'the y axis for the ranking array
                If Type = 1 Then
                    m_oRanking.Group(iGroupIndex).Item(ItemIndex).Y = ValueTemp
                Else
                    m_oRanking.Group(iGroupIndex).Item(ItemIndex).Y = m_oRanking.Group(iGroupIndex).Item(ItemIndex).Y + ValueTemp
                    m_oRanking.Group(iGroupIndex).Item(Item2Index).Y = m_oRanking.Group(iGroupIndex).Item(Item2Index).Y + ValueTemp2
                End If
            Case 3  'the z axis for the ranking array
                If Type = 1 Then
                    m_oRanking.Group(iGroupIndex).Item(ItemIndex).Z = ValueTemp
                Else
                    m_oRanking.Group(iGroupIndex).Item(ItemIndex).Z = m_oRanking.Group(iGroupIndex).Item(ItemIndex).Z + ValueTemp
                    m_oRanking.Group(iGroupIndex).Item(Item2Index).Z = m_oRanking.Group(iGroupIndex).Item(Item2Index).Z + ValueTemp2
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Overwrites the root's simulated flag with "True" or "False" and saves.
    ''' </summary>
    Public Sub WriteSimToSession(ByVal Simulated As Boolean)
        Dim oSession As Xml.XmlElement

        oSession = DirectCast(m_oXMLDoc.SelectSingleNode("session"), Xml.XmlElement)

        oSession.SetAttribute("simulated", CStr(Simulated))
        m_oXMLDoc.Save(m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession) & "\TPSession.xml")

        oSession = Nothing
    End Sub

    ''' <summary>
    ''' Serializes ranking chart Index into a group element holding the id, the scale, the three
    ''' axis titles and one item per array slot with x, y, z and the name. With Rewrite, the first
    ''' existing group with the same id is replaced, the new element going to the end of the ranking
    ''' node, and count stays as it is; when no group matches, nothing is added. Otherwise the
    ''' element is appended and count rises by one. The file is saved either way.
    ''' </summary>
    Public Sub WriteRankingData(ByVal Index As Integer, ByVal Rewrite As Boolean)
        Dim oFragment As Xml.XmlDocumentFragment
        Dim oGroupNode As Xml.XmlElement
        Dim oItemNode As Xml.XmlElement
        Dim oNode As Xml.XmlElement
        Dim oGroup As Xml.XmlElement
        Dim i As Long

        'create the ranking fragment
        oFragment = Me.m_oXMLDoc.CreateDocumentFragment

        oGroupNode = m_oXMLDoc.CreateElement("group")

        'append Title Info
        oGroupNode.SetAttribute("id", m_oRanking.Group(Index).ID)
        'set the Scale
        oGroupNode.SetAttribute("scale", CStr(m_oRanking.Group(Index).Scale))

        oNode = m_oXMLDoc.CreateElement("xtitle")
        oGroupNode.AppendChild(oNode)
        oNode.InnerText = m_oRanking.Group(Index).XTitle

        oNode = m_oXMLDoc.CreateElement("ytitle")
        oGroupNode.AppendChild(oNode)
        oNode.InnerText = m_oRanking.Group(Index).YTitle

        oNode = m_oXMLDoc.CreateElement("ztitle")
        oGroupNode.AppendChild(oNode)
        oNode.InnerText = m_oRanking.Group(Index).ZTitle

        oItemNode = m_oXMLDoc.CreateElement("items")
        oGroupNode.AppendChild(oItemNode)

        ' Every slot up to the last is written, including slots that AddRankingItem left unnamed;
        ' an Item array of Nothing makes UBound throw.
        For i = 0 To UBound(m_oRanking.Group(Index).Item)

            oNode = m_oXMLDoc.CreateElement("item")
            oItemNode.AppendChild(oNode)
            ' CStr formats with the current culture, so the decimal separators in x, y and z
            ' follow the machine's regional settings.
            oNode.SetAttribute("x", CStr(m_oRanking.Group(Index).Item(i).X))
            oNode.SetAttribute("y", CStr(m_oRanking.Group(Index).Item(i).Y))
            oNode.SetAttribute("z", CStr(m_oRanking.Group(Index).Item(i).Z))

            oNode.InnerText = m_oRanking.Group(Index).Item(i).Name

        Next

        oFragment.AppendChild(oGroupNode)
        Dim oElement As Xml.XmlElement
        oElement = DirectCast(m_oXMLDoc.DocumentElement.SelectSingleNode("ranking"), Xml.XmlElement)
        Dim oAttribute As Xml.XmlAttribute
        If Not oElement Is Nothing Then
            If Rewrite Then    'If this is a rewrite instead of just an add...
                'Search for the originally added element that is being rewritten
                For Each oGroup In oElement
                    If oGroup.GetAttribute("id") = m_oRanking.Group(Index).ID Then
                        m_oXMLDoc.SelectSingleNode("session").SelectSingleNode("ranking").RemoveChild(oGroup)
                        m_oXMLDoc.SelectSingleNode("session").SelectSingleNode("ranking").AppendChild(oGroupNode)
                        'Exit the For statement
                        Exit For
                    End If
                Next
            Else
                ' The ranking node is created without a count attribute, so the first append sets
                ' it to "1" and later appends use Val(count) + 1.
                oAttribute = oElement.GetAttributeNode("count")
                If Not oAttribute Is Nothing Then
                    oElement.SetAttribute("count", Val(oAttribute.Value) + 1)
                Else
                    oElement.SetAttribute("count", "1")
                End If
                oElement.AppendChild(oFragment)
            End If
        End If

        m_oXMLDoc.Save(m_oSettings.GetPath(Settings.TurningPointPaths.CurrentSession) & "\TPSession.xml")

        oElement = Nothing
        oGroupNode = Nothing
        oItemNode = Nothing
        oNode = Nothing
        oFragment = Nothing
        oAttribute = Nothing

    End Sub

    ''' <summary>
    ''' Each row of List becomes one participant-list file. Column 0 is a name prefix for the
    ''' suggested file name. Column 1 is a comma-separated run of last name, first name and device
    ''' ID triples, followed by one trailing character. A save dialog is shown for each row, and
    ''' Cancel ends the whole method without the summary message. After writing, the file is checked
    ''' with CheckDupIDs; when duplicates exist the user is told and the editor opens on the file.
    ''' </summary>
    Public Sub GenerateTPL(ByVal List As String(,))
        Dim iCount As Integer
        Dim iCountLine As Integer
        Dim oPList As Xml.XmlDocument
        Dim oPListFrag As Xml.XmlDocumentFragment
        Dim oPListNode As Xml.XmlElement
        Dim oHeaderNode As Xml.XmlElement
        Dim oHeaderLabel As Xml.XmlElement
        Dim oParticipantList As Xml.XmlElement
        Dim oParticipantNode As Xml.XmlElement
        Dim oParticipantData As Xml.XmlElement
        Dim sResult As String
        Dim aLine As String()
        Dim iCountStart As Integer
        Dim iCountParticipant As Integer
        Dim sLastName As String
        Dim xSaveDialog As Windows.Forms.SaveFileDialog
        Dim xmltw As Xml.XmlTextWriter
        Dim bResult As Boolean
        Dim ex As Exception

        If Not List Is Nothing Then
            Try
                For iCount = 0 To List.GetLength(0) - 1
                    oPList = New Xml.XmlDocument
                    oPListFrag = oPList.CreateDocumentFragment
                    ' The last character of the row text is dropped before splitting, so
                    ' "L1,F1,101,L2,F2,102," gives six fields, which make two participants.
                    aLine = Split(List(iCount, 1).Substring(0, List(iCount, 1).Length - 1), ",")
                    sLastName = List(iCount, 0)
                    xSaveDialog = New Windows.Forms.SaveFileDialog
                    xSaveDialog.InitialDirectory = ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.Participants)

                    xSaveDialog.FileName = sLastName & " " & Now.ToShortDateString.Replace("/", ".") & " " & Now.ToShortTimeString.Replace(":", ".") & ".tpl"
                    xSaveDialog.Filter = DISPLAYTEXT("Data-Save") & " (*.TPL)|*.TPL|" & DISPLAYTEXT("Data-AllFiles") & " (*.*)|*.*"
                    xSaveDialog.FilterIndex = 1
                    xSaveDialog.RestoreDirectory = True
                    If xSaveDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        sResult = xSaveDialog.FileName
                    Else
                        Exit Sub
                    End If
                    Try
                        oPListNode = oPList.CreateElement("participantlist")
                        oPListNode.SetAttribute("plistversion", "2008")
                        oPList.AppendChild(oPListNode)
                        oHeaderNode = oPList.CreateElement("headeritems")
                        ' The header is fixed at three items: Device ID, Last Name and First Name,
                        ' in that order.
                        oHeaderNode.SetAttribute("count", 3)
                        oHeaderLabel = oPList.CreateElement("item")
                        oHeaderLabel.InnerText = "Device ID"
                        oHeaderLabel.SetAttribute("type", "field")
                        oHeaderNode.AppendChild(oHeaderLabel)
                        oHeaderLabel = oPList.CreateElement("item")
                        oHeaderLabel.InnerText = "Last Name"
                        oHeaderLabel.SetAttribute("type", "field")
                        oHeaderNode.AppendChild(oHeaderLabel)
                        oHeaderLabel = oPList.CreateElement("item")
                        oHeaderLabel.InnerText = "First Name"
                        oHeaderLabel.SetAttribute("type", "field")
                        oHeaderNode.AppendChild(oHeaderLabel)
                        oPListFrag.AppendChild(oHeaderNode)

                        oParticipantList = oPList.CreateElement("participants")
                        ' Each pass of the outer loop consumes three fields: the inner loop
                        ' advances iCountLine past the last and first names, and Next then moves
                        ' past the ID. From iCountLine 0 the participant takes fields 0, 1 and 2,
                        ' and the next participant starts at 3. A field count that is not a
                        ' multiple of three runs past the end and throws into the inner Catch.
                        For iCountLine = 0 To aLine.Length - 1

                            oParticipantNode = oPList.CreateElement("participant")
                            For iCountStart = 1 To 3 'The number of elements in a single participant node with Lastname, firstname, and deviceid
                                Select Case iCountStart
                                    Case 1
                                        oParticipantData = oPList.CreateElement("lastname")
                                        oParticipantData.InnerText = aLine(iCountLine)
                                        iCountLine = iCountLine + 1
                                        oParticipantNode.AppendChild(oParticipantData)
                                    Case 2
                                        oParticipantData = oPList.CreateElement("firstname")
                                        oParticipantData.InnerText = aLine(iCountLine)
                                        iCountLine = iCountLine + 1
                                        oParticipantNode.AppendChild(oParticipantData)
                                    Case 3
                                        'ADD the 3 things here (last name, first name, deviceid) before the loop starts
                                        oParticipantNode.SetAttribute("id", aLine(iCountLine))
                                        ' The node is attached only once its ID is set, the last
                                        ' of its three fields.
                                        oParticipantList.AppendChild(oParticipantNode)
                                        iCountParticipant = iCountParticipant + 1

                                End Select
                            Next

                        Next
                        oParticipantList.SetAttribute("count", iCountParticipant.ToString)
                        oPListFrag.AppendChild(oParticipantList)
                        oPList.DocumentElement.AppendChild(oPListFrag)

                        ' An existing file with the chosen name is deleted before writing.
                        If System.IO.File.Exists(sResult) Then
                            System.IO.File.Delete(sResult)
                        End If

                        ' A Nothing encoding makes XmlTextWriter use UTF-8, and Formatting.None
                        ' writes the file without indentation.
                        xmltw = New Xml.XmlTextWriter(sResult, Nothing)
                        xmltw.Formatting = Xml.Formatting.None
                        oPList.Save(xmltw)

                        xmltw.WriteEndDocument()
                        xmltw.Close()
                        xmltw = Nothing

                    Catch ex
                        If xmltw IsNot Nothing Then
                            xmltw.Close()
                            xmltw = Nothing
                        End If

                        'If an exception is generated while writing to file, show a message box to user here
                        'The outer try catch is meant for non-file writing related exceptions
                        ControlModule.TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    End Try
                    oPList = Nothing
                    oPListFrag = Nothing
                    ReDim aLine(0)
                    oPListNode = Nothing
                    oHeaderLabel = Nothing
                    oParticipantList = Nothing
                    oParticipantNode = Nothing
                    oParticipantData = Nothing
                    iCountLine = 0
                    iCountParticipant = 0

                    ' The duplicate check reads the file back from disk; if writing failed, the
                    ' file cannot be loaded and the check reports no duplicates.
                    bResult = CheckDupIDs(sResult)


                    If bResult Then
                        ControlModule.TPMessageBox((DISPLAYTEXT("Data-ChkDupMsg1") & vbCrLf & DISPLAYTEXT("Data-ChkDupMsg2")), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
                        Dim partListDialog As New TPParticipantListLib.TPPartInfoDialog(False, "")
                        partListDialog.ShowPartInfoDialog(sResult)
                        partListDialog = Nothing

                    End If
                Next
                ' The summary message appears after the last row even when a row's file write
                ' failed, since the inner Catch handles that failure without rethrowing.
                ControlModule.TPMessageBox((DISPLAYTEXT("Data-ImpSuccess1") & vbCrLf & DISPLAYTEXT("Data-ImpSuccess2")), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
            Catch ex
                'Error message box will display here because this is a failure not at the file writing level
                'just in case the file permissions or the nomenclature for user data is such that the program doesn't proceed forward
                ControlModule.TPMessageBox((DISPLAYTEXT("Data-ImpError1") & vbCrLf & DISPLAYTEXT("Data-ImpError2")), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Returns True when two participants in the file at Path share the same id, ignoring case.
    ''' Empty ids are not counted as duplicates, and a file that cannot be loaded, or that has no
    ''' participants element, returns False.
    ''' </summary>
    Public Function CheckDupIDs(ByRef Path As String) As Boolean
        Dim oRootElement As Xml.XmlDocument
        Dim hasDuplicates As Boolean
        Dim iCount As Integer
        Dim TempID As Xml.XmlElement
        Dim oParticipants As Xml.XmlElement
        Dim ex As Exception

        oRootElement = New Xml.XmlDocument
        Try
            oRootElement.Load(Path)
            oParticipants = oRootElement.DocumentElement.SelectSingleNode("participants")

            ' The array has one slot per participant plus one, each starting as Nothing.
            ' Array.IndexOf does not match Nothing against "", so the first empty id is stored as
            ' "".
            Dim aIDs() As String = New String(oParticipants.ChildNodes.Count) {}
            For Each TempID In oParticipants.ChildNodes
                ' For ids "5", "", "", "5": "5" and "" are stored as they are, the second "" is
                ' stored as "blank2" without raising the flag, and the last "5" finds index 0, is
                ' stored as "Dup-3-0" and sets the result to True.
                If Array.IndexOf(aIDs, TempID.GetAttribute("id").ToUpper) = -1 Then
                    aIDs(iCount) = (TempID.GetAttribute("id").ToUpper)
                ElseIf TempID.GetAttribute("id").ToUpper = "" Then
                    aIDs(iCount) = "blank" & iCount
                Else
                    ' Storing a marker instead of the id keeps later searches from matching this
                    ' entry, since the first occurrence is already in the array for them.
                    aIDs(iCount) = "Dup-" & iCount & "-" & Array.IndexOf(aIDs, TempID.GetAttribute("id").ToUpper)
                    hasDuplicates = True
                End If
                iCount = iCount + 1
            Next
        Catch ex

        End Try
        oRootElement = Nothing
        oParticipants = Nothing
        TempID = Nothing
        iCount = 0
        Return hasDuplicates
    End Function

End Class

End Namespace
