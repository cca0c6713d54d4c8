' Defines the enumerations used when loading and scoring a session, and the callback interface
' through which that work reports questions, participants and status codes.
Namespace TurningPoint.TPSessionLibrary

    ''' <summary>
    ''' CorrectAndRange is 3, the sum of CorrectOnly 1 and RangeOnly 2, though the enum carries no
    ''' Flags attribute.
    ''' </summary>
    Public Enum NumericResponseValueType
        None = 0
        CorrectOnly = 1
        RangeOnly = 2
        CorrectAndRange = 3
    End Enum

    ''' <summary>
    ''' Values run from 0 to 11 without gaps, so they can index a twelve-slot array, with
    ''' TotalQuestions at slot 0.
    ''' </summary>
    Public Enum QuestionCounts
        TotalQuestions = 0
        SingleResponse = 1
        FIB = 2
        Unsupported = 3
        Multiresponse = 4
        Picture = 5
        Demographic = 6
        SpeedScoring = 7
        Essay = 8
        MomentToMoment = 9
        Matching = 10
        Other = 11
    End Enum

    ''' <summary>
    ''' Custom holds 0, the default of an unassigned enum field, and the named headers run from 1 to
    ''' 20.
    ''' </summary>
    Public Enum TPStandardHeaders
        Custom = 0
        FirstName = 1
        LastName = 2
        VotingWeight = 3
        Address1 = 4
        Address2 = 5
        City = 6
        State = 7
        ZipCode = 8
        Country = 9
        Phone = 10
        Mobile = 11
        Fax = 12
        Company = 13
        Title = 14
        Email = 15
        Department = 16
        StudentID = 17
        InitialPoints = 18
        UserData = 19
        DeviceID = 20
    End Enum

    Public Enum eBulletStyle
        Normal = 0
        Zero = 1
        UpperAlpha = 2
        LowerAlpha = 3
        UpperRoman = 4
        LowerRoman = 5
    End Enum

    Public Enum eQuestionType
        Unknown = 0
        SingleResponse = 1
        MultiChoice = 2
        M2M = 3
        FillBlank = 4
        Essay = 5
        Matching = 6
        Numeric = 7
        Wager = 8
    End Enum

    ''' <summary>
    ''' Codes fall into ranges: 0 and 1 are general, 10 to 17 name stages of loading and scoring,
    ''' and 1001 to 1005 name file or structure problems.
    ''' </summary>
    Public Enum eTPSessionCode
        Success = 0
        Unknown = 1
        LoadingSessionFile = 10
        LoadingParticipantList = 11
        LoadingQuestions = 12
        OnQuestion = 13
        OnParticipant = 14
        Scoring = 15
        CalculatingResults = 16
        LoadingResponses = 17
        NotSessionFile = 1001
        UnsupportedVersion = 1002
        UnknownQuestionType = 1003
        InvalidQuestionStructure = 1004
        UnknownXMLNode = 1005
    End Enum

    Public Enum eValueType
        NoValue = 0
        Correct = 1
        Incorrect = 2
        Value = 3
    End Enum

    ''' <summary>
    ''' Implemented by a caller to follow session work; the three message members share one shape, a
    ''' code plus a free-form Data string.
    ''' </summary>
    Public Interface iTPSessionWatcher
        Sub NewQuestion(ByVal oQuestion As TPQuestion)
        Sub NewParticipant(ByVal oParticipant As TPParticipant)
        Sub ErrorMessage(ByVal iMessage As eTPSessionCode, ByVal Data As String)
        Sub WarningMessage(ByVal iMessage As eTPSessionCode, ByVal Data As String)
        Sub ProgressMessage(ByVal iMessage As eTPSessionCode, ByVal Data As String)
    End Interface

End Namespace
