' Holds a question-and-response session: its ordered question list, participant list, user
' feedback and flags, and moves it to and from XML. Questions enter in two ways. The Add methods
' set CurrentQuestion and raise NewQuestion. The loaders instead build question objects from type
' codes and give each one its own XML element to read. Save writes a session element that Load
' reads back, and Load sends documents with no xmlversion or an older one to Load2006. The two
' shared methods convert between a session and a flatter slides format that carries only question
' text, answers and answer values.
Option Explicit On 

Imports System.Xml

Imports TurningPoint

Namespace TurningPoint.TPSessionLibrary
Public Class TPSession

    ''' <summary>
    ''' Builds a slides document with one slide element for each single-response or fill-blank
    ''' question, in list order; other question types emit nothing. The count attribute is
    ''' QuestionCount, so it counts every question in the session, including those that got no
    ''' slide. LoadQuestionList reads this shape back.
    ''' </summary>
    Public Shared Function SaveQuestionList(ByVal oTest As TPSession) As XmlDocument

        ' Saves the question list in the special
        ' format used by the Faculty Center web server
        '
        ' <Test id="43387" type="AS " practiceid="0" version="-1" startdate="1070366400000" 
        '   startdatetime="1070366400000" stopdatetime="1073304000000" stoptime="1073304000000"
        '  public="true" caindicator="true">
        '  <question></question>
        '  <answer>
        '  </answer>
        ' </Test>

        Dim oXMLIter As XmlElement
        Dim oXMLRoot As XmlElement
        Dim oXMLAnswer As XmlElement
        Dim oXMLQuestion As XmlElement
        Dim oXMLAnswers As XmlElement
        Dim oAnswer As TPAnswer
        Dim oSlideElem As XmlElement
        Dim sLine As System.Text.StringBuilder
        Dim oDoc As XmlDocument
        Dim oQ As TPQuestion
        Dim sValue As String

        sLine = New System.Text.StringBuilder
        oDoc = New XmlDocument

        oXMLRoot = oDoc.CreateElement("slides")
        oXMLRoot.Attributes.Append(oDoc.CreateAttribute("count"))
        oXMLRoot.Attributes("count").Value = CStr(oTest.QuestionCount)

        oDoc.AppendChild(oXMLRoot)

        For Each oQ In oTest.Questions
            Select Case oQ.TPQuestionType
                Case eQuestionType.SingleResponse
                    ' add the new slide
                    oSlideElem = oDoc.CreateElement("slide")
                    oSlideElem.Attributes.Append(oDoc.CreateAttribute("type"))
                    oSlideElem.Attributes("type").Value = "Q"
                    oSlideElem.Attributes.Append(oDoc.CreateAttribute("caindicator"))
                    ' CStr of a Boolean gives "True" or "False"; LoadQuestionList upper-cases the
                    ' text and compares it to "TRUE", so the flag survives a round trip.
                    oSlideElem.Attributes("caindicator").Value = CStr(oQ.UseCorrectAnswerIndicator)
                    oXMLRoot.AppendChild(oSlideElem)

                    ' add the question
                    oXMLQuestion = oDoc.CreateElement("question")
                    oXMLQuestion.InnerText = oQ.Text
                    oSlideElem.AppendChild(oXMLQuestion)

                    ' add the answers
                    oXMLAnswers = oDoc.CreateElement("answers")
                    oSlideElem.AppendChild(oXMLAnswers)
                    ' ok, now the answers
                    For Each oAnswer In oQ.Answers()
                        oXMLIter = oDoc.CreateElement("answer")
                        oXMLIter.Attributes.Append(oDoc.CreateAttribute("value"))
                        oXMLIter.Attributes("value").Value = oAnswer.Value
                        oXMLIter.InnerText = oAnswer.Text
                        oXMLAnswers.AppendChild(oXMLIter)
                    Next
                ' Fill-blank slides carry no caindicator attribute, so on reload the question's
                ' indicator is False.
                Case eQuestionType.FillBlank
                    ' add the new slide
                    oSlideElem = oDoc.CreateElement("slide")
                    oSlideElem.Attributes.Append(oDoc.CreateAttribute("type"))
                    oSlideElem.Attributes("type").Value = "F"
                    oXMLRoot.AppendChild(oSlideElem)

                    ' add the question
                    oXMLQuestion = oDoc.CreateElement("question")
                    oXMLQuestion.InnerText = oQ.Text
                    oSlideElem.AppendChild(oXMLQuestion)

                    ' add the answers
                    oXMLAnswers = oDoc.CreateElement("answers")
                    oSlideElem.AppendChild(oXMLAnswers)

                    ' One value string serves every answer of a fill-blank question. It is one of
                    ' the words LoadQuestionList recognises, or the number itself for
                    ' eValueType.Value. For example, KeywordValue 5 writes value="5" on every
                    ' answer.
                    Select Case oQ.ScoringInfo.KeywordValueType
                        Case eValueType.Correct : sValue = "Correct"
                        Case eValueType.Incorrect : sValue = "Incorrect"
                        Case eValueType.NoValue : sValue = "No Value"
                        Case eValueType.Value
                            sValue = CStr(oQ.ScoringInfo.KeywordValue)
                    End Select

                    ' ok, now the answers
                    For Each oAnswer In oQ.Answers()

                        ' ok, make one for each
                        oXMLAnswer = oDoc.CreateElement("answer")
                        oXMLAnswer.Attributes.Append(oDoc.CreateAttribute("value"))
                        oXMLAnswer.Attributes("value").Value = sValue
                        oXMLAnswer.InnerText = oAnswer.Text
                        oXMLAnswers.AppendChild(oXMLAnswer)
                    Next
            End Select
        Next

        Return oDoc

    End Function

    ''' <summary>
    ''' Reads a slides document into oTest when one is given, otherwise into a new session. Without
    ''' exactly one slides element, the oTest passed in is returned untouched, which is Nothing when
    ''' none was passed. An existing session keeps its questions, so new ones are appended after
    ''' them, but its participant list is cleared.
    ''' </summary>
    Public Shared Function LoadQuestionList(ByVal oDoc As XmlDocument, Optional ByVal oTest As TPSession = Nothing) As TPSession

        ' Replacement for QUestionList object
        ' Returns TPSession

        ' Load the question list in the special
        ' format used by the Faculty Center web server
        ' 
        ' <Test id="43387" type="AS " practiceid="0" version="-1" startdate="1070366400000" 
        '   startdatetime="1070366400000" stopdatetime="1073304000000" stoptime="1073304000000"
        '  public="true" caindicator="true">
        '  <question original="17">
        '  <answers>
        '  <answer original="48">
        '  <answer original="49" caindicator="true">
        '  </answer>
        ' </Test>

        Dim oXMLIter As XmlNode
        Dim oXMLRoot As XmlNode
        Dim oXMLAnswer As XmlNode
        Dim oXMLQuestion As XmlNode
        Dim oXMLAnswers As XmlNode
        Dim oXMLAttribute As XmlAttribute

        If Not oDoc.GetElementsByTagName("slides").Count = 1 Then Return oTest
        oXMLRoot = oDoc.GetElementsByTagName("slides").Item(0)
        If oXMLRoot.Name <> "slides" Then Return oTest

        ' set up a test object
        If oTest Is Nothing Then
            oTest = New TPSession
        Else
            oTest.ParticipantList.Clear()
        End If

        Dim oQuestion As TPQuestion
        Dim sText As String
        Dim iLen As Integer
        Dim bUseCorrectAnswer As Boolean

        oTest.SessionID = Common.GetAttrValue(oXMLRoot.Attributes("id"))

        For Each oXMLIter In oXMLRoot.ChildNodes
            If oXMLIter.Name = "slide" Then

                ' Per-slide defaults are type "Q", one response and no correct-answer indicator.
                ' The attributes below override them, matched by name without regard to case.
                bUseCorrectAnswer = False
                Dim sType As String = "Q"
                oQuestion = Nothing
                bUseCorrectAnswer = False
                iLen = 1

                For Each oXMLAttribute In oXMLIter.Attributes
                    Select Case LCase(oXMLAttribute.Name)
                        Case "type" : sType = oXMLAttribute.Value
                        Case "id" : sText = oXMLAttribute.Value
                        Case "multiresponse"
                            If (IsNumeric(oXMLAttribute.Value)) Then
                                iLen = CInt(oXMLAttribute.Value)
                            Else
                                ' A non-numeric multiresponse becomes 0, which, like any value
                                ' other than 1, makes a "Q" slide unsupported below.
                                iLen = 0 ' no response
                            End If
                        Case "caindicator" : bUseCorrectAnswer = UCase(oXMLAttribute.Value) = "TRUE"
                    End Select
                Next

                ' create our question

                Select Case sType
                    ' Only single-response "Q" slides and "F" slides become real questions; for
                    ' example, multiresponse="3" or type="X" leaves oQuestion as Nothing.
                    Case "Q" : oQuestion = If(iLen = 1, oTest.AddSingleQuestion, Nothing)
                    Case "F" : oQuestion = oTest.AddFillBlankQuestion
                    Case Else : oQuestion = Nothing
                End Select

                If oQuestion IsNot Nothing Then

                    Dim dKeywordValue As Double
                    Dim evKeywordValueType As eValueType
                    Dim bSet As Boolean
                    Dim bFirst As Boolean
                    Dim sAnswer As String
                    oQuestion.UseCorrectAnswerIndicator = bUseCorrectAnswer

                    For Each oXMLChild As XmlNode In oXMLIter.ChildNodes
                        Select Case LCase(oXMLChild.Name)
                            Case "question" : oQuestion.Text = oXMLChild.InnerText
                            Case "answers"
                                bFirst = False
                                bSet = False
                                For Each oXMLAnswer In oXMLChild.ChildNodes
                                    If LCase(oXMLAnswer.Name) = "answer" Then
                                        ' Each answer starts as NoValue with 0 until its value
                                        ' attribute says otherwise.
                                        evKeywordValueType = eValueType.NoValue
                                        dKeywordValue = 0
                                        sAnswer = oXMLAnswer.InnerText
                                        For Each oXMLAttribute In oXMLAnswer.Attributes
                                            If LCase(oXMLAttribute.Name) = "value" Then
                                                Select Case LCase(oXMLAttribute.Value)
                                                    Case "correct"
                                                        evKeywordValueType = eValueType.Correct
                                                        bSet = True
                                                    Case "incorrect"
                                                        evKeywordValueType = eValueType.Incorrect
                                                    Case "no value"
                                                        evKeywordValueType = eValueType.NoValue
                                                    Case Else
                                                        ' A numeric value is kept only within -10000 to
                                                        ' 10000. "25" gives Value with 25, "20000" gives
                                                        ' NoValue with 0, and text such as "maybe" gives
                                                        ' NoValue.
                                                        If IsNumeric(oXMLAttribute.Value) Then
                                                            dKeywordValue = Val(oXMLAttribute.Value)
                                                            If dKeywordValue >= -10000 And dKeywordValue <= 10000 Then
                                                                evKeywordValueType = eValueType.Value
                                                                dKeywordValue = Val(oXMLAttribute.Value)
                                                            Else
                                                                dKeywordValue = 0
                                                                evKeywordValueType = eValueType.NoValue
                                                            End If
                                                        Else
                                                            evKeywordValueType = eValueType.NoValue
                                                        End If
                                                End Select

                                            End If
                                        Next

                                        ' Answers are added in document order. The first answer in
                                        ' each answers element also sets the question's scoring
                                        ' keyword, which matches SaveQuestionList writing the same
                                        ' value on every fill-blank answer. ScoringInfo keeps that
                                        ' answer's value as parsed, before the adjustment below.
                                        oQuestion.AddAnswer(sAnswer, evKeywordValueType, dKeywordValue)
                                        If Not bFirst Then
                                            ' first value
                                            bFirst = True
                                            oQuestion.ScoringInfo.KeywordValue = dKeywordValue
                                            oQuestion.ScoringInfo.KeywordValueType = evKeywordValueType
                                        End If
                                    End If
                                Next

                                ' For example, answers valued "correct", none and "incorrect"
                                ' leave the second answer Incorrect as well. With no "correct"
                                ' answer, NoValue answers stay NoValue.
                                If bSet Then
                                    ' an answer has been set to correct
                                    Dim oAnswer As TPAnswer
                                    ' make all other answers incorrect if they are no value
                                    For Each oAnswer In oQuestion.Answers
                                        If oAnswer.ValueType = eValueType.NoValue Then oAnswer.ValueType = eValueType.Incorrect
                                    Next
                                End If
                            ' Standards elements and any other unrecognised children of a slide
                            ' are ignored.
                            Case "standards"

                            Case Else

                        End Select
                    Next

                Else
                    ' skip it

                    ' skip invalid questions
                    oTest.AddQuestion(eQuestionType.Unknown)

                End If
            End If
        Next

        Return oTest

    End Function

    ''' <summary>
    ''' Ordered question list. The Add methods, the loaders and MoveQuestion edit it directly, and
    ''' other classes in the assembly can reach it because it is Friend.
    ''' </summary>
    Friend oQuestions As New List(Of TPQuestion)

    ''' <summary>
    ''' Load sets this to the number of questions loaded, and NewQuestionAdded raises it by one;
    ''' nothing here lowers it.
    ''' </summary>
    Private iNewQuestionCount As Integer = 0

    Public ParticipantList As New TPParticipantList

    Friend Key As Long = 0

    Public ReadOnly Property Questions As IEnumerable(Of TPQuestion)
        Get
            Return oQuestions
        End Get
    End Property
    ''' <summary>
    ''' An out-of-range index gives Nothing rather than an exception.
    ''' </summary>
    Public ReadOnly Property Questions(ByVal Index As Integer) As TPQuestion
        Get
            If Index >= 0 AndAlso Index < oQuestions.Count Then
                Return oQuestions(Index)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property QuestionCount As Integer
        Get
            Return oQuestions.Count
        End Get
    End Property

    Public ReadOnly Property NewQuestionCount As Integer
        Get
            Return iNewQuestionCount
        End Get
    End Property
    Public Sub NewQuestionAdded()
        iNewQuestionCount += 1
    End Sub

    ''' <summary>
    ''' Reset to 0 at the start of each Load. It counts question elements whose type the loader
    ''' could not map to a question class.
    ''' </summary>
    Public SkippedQuestionCount As Integer = 0

    ''' <summary>
    ''' Every Add method sets this to the question just added. Load and Load2006 create questions
    ''' directly and leave it as it was.
    ''' </summary>
    Public CurrentQuestion As TPQuestion = Nothing ' the question that is currently running

    Private bAcceptNewDevices As Boolean = True
    ''' <summary>
    ''' The getter returns True when the flag is set, when the session is anonymous, or when the
    ''' participant list is an auto list. Setting False therefore only takes effect for a named,
    ''' non-auto list.
    ''' </summary>
    Public Property AcceptNewDevices() As Boolean
        Get
            If bAcceptNewDevices Then Return True
            If Anonymous Then Return True
            If ParticipantList IsNot Nothing AndAlso ParticipantList.IsAutoList Then Return True
            Return False
        End Get
        Set(ByVal value As Boolean)
            bAcceptNewDevices = value
        End Set
    End Property

    Public Simulated As Boolean = False

    Public FileName As String = ""
    Public SessionID As String = ""

    Public Application As String = ""
    Public Name As String = ""

    Public ShortFileName As String = ""
    Public LongFileName As String = ""

    ''' <summary>
    ''' Save writes this as xmlversion. Load treats a lower or missing version as the older layout
    ''' and warns about a higher one.
    ''' </summary>
    Public Const XMLVersion As String = "2008"

    ' Currently active wager question in this session.
    Public ActiveWager As Boolean = False

    ' Score across all questions
    Public MaxScore As Double = 0

    Public ControlNumber As String = ""

#Region "Feedback"
    Private iUserSubmittedFeedbackCount As Integer = 0
    Public Anonymous As Boolean = False
    ''' <summary>
    ''' Only MakeDirty and Clean change this flag; loading, saving and adding questions in this
    ''' class do not touch it.
    ''' </summary>
    Private bIsDirty As Boolean = False
    Public ReadOnly Property IsDirty() As Boolean
        Get
            Return bIsDirty
        End Get
    End Property
    Public Sub MakeDirty()
        bIsDirty = True
    End Sub
    Public Sub Clean()
        bIsDirty = False
    End Sub
    ''' <summary>
    ''' Every message is stored, but the submitted count grows only for device IDs other than "" and
    ''' "P". For example, a message from "P" is added to UserFeedBack without being counted.
    ''' </summary>
    Public Sub AddFeedback(ByVal DeviceID As String, ByVal Message As String, ByVal Time As Date)
        Dim oUF As New TPUserFeedback
        oUF.ID = DeviceID
        oUF.Message = Message
        oUF.Time = Time
        UserFeedBack.Add(oUF)
        If DeviceID <> "" And DeviceID <> "P" Then iUserSubmittedFeedbackCount += 1
    End Sub
    Public ReadOnly Property UserSubmittedFeedbackCount() As Integer
        Get
            Return iUserSubmittedFeedbackCount
        End Get
    End Property
    Public UserFeedBack As New List(Of TPUserFeedback)
#End Region

#Region "Session Events"

    Public Event NewQuestion(ByVal oQuestion As TPQuestion)
    ''' <summary>
    ''' RaiseEvent works only inside the declaring class, so these Friend helpers let other classes
    ''' in the assembly fire the session's events.
    ''' </summary>
    Friend Sub RaiseNewQuestion(ByVal oQuestion As TPQuestion)
        RaiseEvent NewQuestion(oQuestion)
    End Sub

    Public Event NewParticipant(ByVal oParticipant As TPParticipant)
    Friend Sub RaiseNewParticipant(ByVal oParticipant As TPParticipant)
        RaiseEvent NewParticipant(oParticipant)
    End Sub

    Public Event WarningMessage(ByVal iMessage As eTPSessionCode, ByVal Data As String)
    Friend Sub RaiseWarningMessage(ByVal iMessage As eTPSessionCode, ByVal Data As String)
        RaiseEvent WarningMessage(iMessage, Data)
    End Sub

    Public Event ErrorMessage(ByVal iMessage As eTPSessionCode, ByVal Data As String)
    Friend Sub RaiseErrorMessage(ByVal iMessage As eTPSessionCode, ByVal Data As String)
        RaiseEvent ErrorMessage(iMessage, Data)
    End Sub

    Public Event ProgressMessage(ByVal iMessage As eTPSessionCode, ByVal Data As String)
    Friend Sub RaiseProgressMessage(ByVal iMessage As eTPSessionCode, ByVal Data As String)
        RaiseEvent ProgressMessage(iMessage, Data)
    End Sub

#End Region

    ''' <summary>
    ''' Each Add method makes the new question current, appends it at the end of the list and raises
    ''' NewQuestion before returning it.
    ''' </summary>
    Public Function AddFillBlankQuestion() As TPQuestion
        ' Add a new question
        CurrentQuestion = New ShortAnswerQuestion(Me)
        oQuestions.Add(CurrentQuestion)
        RaiseNewQuestion(CurrentQuestion)
        Return CurrentQuestion
    End Function

    Public Function AddSingleQuestion() As TPQuestion
        ' Add a new question
        CurrentQuestion = New MultiChoiceQuestion(Me)
        ' Limits a single-response question to one response. AddQuestion does not set this for
        ' SingleResponse or MultiChoice.
        CurrentQuestion.ResponseLength = 1
        oQuestions.Add(CurrentQuestion)
        RaiseNewQuestion(CurrentQuestion)
        Return CurrentQuestion
    End Function

    Public Function AddQuestion(ByVal QType As eQuestionType) As TPQuestion
        ' Add a new question

        Select Case QType
            Case eQuestionType.SingleResponse : CurrentQuestion = New MultiChoiceQuestion(Me)
            Case eQuestionType.MultiChoice : CurrentQuestion = New MultiChoiceQuestion(Me)
            Case eQuestionType.M2M : CurrentQuestion = New M2MQuestion(Me)
            Case eQuestionType.FillBlank : CurrentQuestion = New ShortAnswerQuestion(Me)
            ' Essay returns Nothing without adding anything and leaves CurrentQuestion as it was.
            ' Any type not listed here becomes an UnknownQuestion.
            Case eQuestionType.Essay : Return Nothing ' not a valid type
            Case Else
                CurrentQuestion = New UnknownQuestion(Me)
        End Select

        oQuestions.Add(CurrentQuestion)
        RaiseNewQuestion(CurrentQuestion)
        Return CurrentQuestion
    End Function

    ''' <summary>
    ''' The participant list creates the participant, and the session then raises NewParticipant for
    ''' it.
    ''' </summary>
    Public Function AddParticipant(ByVal sDeviceID As String) As TPParticipant
        Dim pPart As TPParticipant = ParticipantList.InternalAddParticipant(sDeviceID)
        RaiseNewParticipant(pPart)
        Return pPart
    End Function

    ''' <summary>
    ''' The copy is appended at the end as a new question of the source's type and becomes
    ''' CurrentQuestion. The new question object copies the source's content itself.
    ''' </summary>
    Public Function CopyQuestion(ByVal oSource As TPQuestion) As TPQuestion
        Dim oNewQuestion As TPQuestion = AddQuestion(oSource.TPQuestionType)
        oNewQuestion.CopyQuestion(oSource)
        Return oNewQuestion
    End Function
    ''' <summary>
    ''' An out-of-range OriginalIndex or a negative NewIndex is ignored. NewIndex counts positions
    ''' after the removal: with A B C D E, moving 0 to 2 gives B C A D E. Any NewIndex of Count-1 or
    ''' more appends at the end, so moving 1 to 9 gives A C D E B.
    ''' </summary>
    Public Sub MoveQuestion(ByVal OriginalIndex As Integer, ByVal NewIndex As Integer)

        Dim Question As TPQuestion

        If OriginalIndex < 0 Then Return
        If OriginalIndex >= oQuestions.Count Then Return
        If NewIndex < 0 Then Return
        If NewIndex >= oQuestions.Count - 1 Then
            ' Last card
            Question = oQuestions(OriginalIndex)
            oQuestions.RemoveAt(OriginalIndex)
            oQuestions.Add(Question)
        Else
            Question = oQuestions(OriginalIndex)
            oQuestions.RemoveAt(OriginalIndex)
            oQuestions.Insert(NewIndex, Question)
        End If

    End Sub

    ' XML Routines

    Public Function SaveFile(ByVal Filename As String)
        ' Save the session to an XML document
        Dim oDoc As XmlDocument  ' XML document we're saving to

        ' Returns True after writing the file, or False if building or saving throws. With no
        ' declared return type, the result comes back as an Object.
        Try
            oDoc = Save()
            oDoc.Save(Filename)
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes a session element with id, application, the running assembly version, xmlversion and
    ''' simulated. Then it writes the questions, then the feedback if there is any, then the
    ''' participant list unless the session is anonymous. Load reads this layout.
    ''' </summary>
    Public Function Save() As XmlDocument

        Dim oDoc As XmlDocument  ' XML document we're saving to
        Dim oRoot As XmlElement  ' Root of our XML document
        Dim oElem As XmlElement  ' Element we're adding to
        Dim oSubElem As XmlElement ' Sub element we're adding to
        Dim oQuestion As TPQuestion

        oDoc = New XmlDocument

        oRoot = oDoc.CreateElement("session")
        oRoot.SetAttribute("id", SessionID)
        oRoot.SetAttribute("application", Application)
        oRoot.SetAttribute("tpversion", My.Application.Info.Version.ToString)
        oRoot.SetAttribute("xmlversion", XMLVersion)
        oRoot.SetAttribute("simulated", CStr(Simulated))
        oDoc.AppendChild(oRoot)

        oElem = oDoc.CreateElement("questions")
        oElem.SetAttribute("count", CStr(oQuestions.Count))
        oRoot.AppendChild(oElem)

        ' save the questions
        For Each oQuestion In Questions
            oSubElem = oDoc.CreateElement("question")
            oElem.AppendChild(oSubElem)
            ' Each question writes its own content into the element created for it, in list order.
            oQuestion.Save(oSubElem)
        Next

        ' save the feedback
        Dim oFeedback As TPUserFeedback
        If UserFeedBack.Count > 0 Then
            oElem = oDoc.CreateElement("userfeedback")
            oElem.SetAttribute("count", CStr(UserFeedBack.Count))
            oRoot.AppendChild(oElem)
            For Each oFeedback In UserFeedBack
                oSubElem = oDoc.CreateElement("feedback")
                oSubElem.SetAttribute("id", CStr(oFeedback.ID))
                ' Only the time of day is written. Load reads it back with CDate, so a reloaded
                ' entry keeps the clock time but not the day.
                oSubElem.SetAttribute("time", oFeedback.Time.ToLongTimeString)
                oSubElem.InnerText = oFeedback.Message
                oElem.AppendChild(oSubElem)
            Next
        End If

        ' save the participant list
        If Not Anonymous = True Then
            oElem = oDoc.CreateElement("participantlist")
            oRoot.AppendChild(oElem)
            ParticipantList.Save(oElem)
        End If

        Return oDoc

    End Function

    Public Function LoadFile(ByVal sFilename As String) As Boolean
        ' Load an XML file.
        Try
            Dim oDoc As XmlDocument = New XmlDocument
            ' With no resolver, external DTDs and entities named in the file are not fetched.
            oDoc.XmlResolver = Nothing
            oDoc.Load(sFilename)
            ' Any failure while opening, parsing or loading returns False instead of throwing.
            Return Load(oDoc)
        Catch
            Return False
        End Try

    End Function

    Public Function Load(ByVal sData As String) As Boolean
        ' Load the XML string
        Try
            Dim oDoc As XmlDocument = New XmlDocument
            ' Same resolver setting as LoadFile, so text input is read the same way as a file.
            oDoc.XmlResolver = Nothing
            oDoc.LoadXml(sData)
            Return Load(oDoc)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads the older layout: root attributes, the participant list, and questions of type "Q"
    ''' with a single response or of type "F". User feedback and ranking are skipped, and questions
    ''' of other types are only counted.
    ''' </summary>
    Private Function Load2006(ByVal oDoc As XmlDocument) As Boolean

        Dim oRoot As XmlNode ' Element we're reading from
        Dim oElem As XmlNode ' Element we're reading from
        Dim oItem As XmlNode ' Item attribute

        ' The root is taken as the document's first child node rather than found by name.
        oRoot = oDoc.ChildNodes(0)

        SkippedQuestionCount = 0

        SessionID = Common.GetAttrValue(oRoot.Attributes("id"))
        Dim sVer As String = Common.GetAttrValue(oRoot.Attributes("tpversion"))
        Name = Common.GetAttrValue(oRoot.Attributes("name"))
        Application = Common.GetAttrValue(oRoot.Attributes("application"))
        ControlNumber = Common.GetAttrValue((oRoot.Attributes("controlnumber")))
        Simulated = Common.ReadBoolean(Common.GetAttrValue(oRoot.Attributes("simulated")))

        Dim oQ As TPQuestion

        For Each oElem In oRoot.ChildNodes
            Select Case oElem.Name

                Case "participantlist"
                    ' a participant list
                    ' Not anonymous
                    Anonymous = False
                    ' The participant list reads the whole document, not just this element.
                    ParticipantList.Load2006(oDoc)

                Case "userfeedback"

                Case "ranking"

                Case "questions"
                    ' List of questions

                    oQ = Nothing
                    For Each oItem In oElem.ChildNodes
                        oQ = Nothing
                        ' A question element without a type attribute throws here; LoadFile and
                        ' Load(String) turn that into False.
                        Select Case oItem.Attributes("type").Value
                            Case "Q"
                                ' The attribute text is compared with the number 1, so "1" matches
                                ' and a non-numeric value throws.
                                If oItem.Attributes("multiresponse") Is Nothing OrElse oItem.Attributes("multiresponse").Value = 1 Then
                                    oQ = New MultiChoiceQuestion(Me)
                                Else
                                    ' unless new, let's not deal with this right now
                                End If

                            Case "F"
                                oQ = New ShortAnswerQuestion(Me)

                        End Select

                        If oQ IsNot Nothing Then
                            ' The question is added to the list before it reads its element.
                            Me.oQuestions.Add(oQ)
                            oQ.Load2006(oItem)
                        Else
                            SkippedQuestionCount += 1
                        End If
                    Next

            End Select
        Next

        ' Runs after all nodes are read, even when there was no participantlist element.
        ParticipantList.Fix2006()
        Return True

    End Function

    ''' <summary>
    ''' Entry point for all the loaders; it needs exactly one session element. Questions and
    ''' participants are cleared before the body is read, so a document that throws partway leaves
    ''' the session partly filled.
    ''' </summary>
    Public Function Load(ByVal oDoc As XmlDocument) As Boolean

        ' ok, so, in this case, create the session
        SkippedQuestionCount = 0

        If Not oDoc.GetElementsByTagName("session").Count = 1 Then Return False
        ' Stays True unless a participantlist element is found, and it decides the anonymous step
        ' at the end.
        Anonymous = True ' for now
        Dim oRoot As XmlNode = oDoc.GetElementsByTagName("session")(0)
        If oRoot.Name <> "session" Then Return False

        oQuestions.Clear()
        ParticipantList.Clear()

        SessionID = Common.GetAttrValue(oRoot.Attributes("id"))
        Dim sVer As String = Common.GetAttrValue(oRoot.Attributes("xmlversion"))
        ' For example, xmlversion="2006" goes to Load2006, "2008" continues here, and "2010"
        ' continues with an UnsupportedVersion warning. A non-numeric version makes CInt throw.
        If sVer Is Nothing OrElse CInt(sVer) < 2008 Then Return Load2006(oDoc)

        If CInt(sVer) > 2008 Then
            RaiseWarningMessage(eTPSessionCode.UnsupportedVersion, sVer)
        End If

        Name = Common.GetAttrValue(oRoot.Attributes("name"))
        Application = Common.GetAttrValue(oRoot.Attributes("application"))
        ControlNumber = Common.GetAttrValue((oRoot.Attributes("controlnumber")))
        Simulated = Common.ReadBoolean(Common.GetAttrValue(oRoot.Attributes("simulated")))

        Dim oParticipant As TPParticipantList
        Dim oFeedbackElement As XmlElement
        Dim oQ As TPQuestion
        Dim oQuestion As XmlNode

        For Each oQuestion In oRoot.ChildNodes
            Select Case oQuestion.Name

                Case "participantlist"
                    ' a participant list
                    ' Not anonymous
                    Anonymous = False
                    ' The list is read into a fresh list tied to this session and then merged into
                    ' ParticipantList, rather than loaded in place.
                    oParticipant = New TPParticipantList
                    oParticipant.oSession = Me
                    oParticipant.Load(oDoc)
                    ParticipantList.MergeParticipantList(oParticipant)

                ' Each child goes through AddFeedback, so UserSubmittedFeedbackCount is rebuilt
                ' with the same "" and "P" rule. Each child must be an element whose time CDate
                ' can parse, or the load throws.
                Case "userfeedback"
                    ' a set of text messages (e.g., questions the user asked during a session)
                    For Each oFeedbackElement In oQuestion.ChildNodes()
                        ' Add the user feedback to the session
                        AddFeedback(oFeedbackElement.GetAttribute("id"), oFeedbackElement.InnerText, CDate(oFeedbackElement.GetAttribute("time")))
                    Next

                Case "ranking"

                Case "questions"
                    ' List of questions
                    oQ = Nothing
                    For Each oElem As XmlNode In oQuestion.ChildNodes
                        oQ = Nothing
                        Select Case oElem.Attributes("type").Value
                            Case "Q"
                                ' Uses the same "Q" test as Load2006, but a multi-response
                                ' question is kept. For example, multiresponse="3" gives a
                                ' MultiChoiceQuestion with ResponseLength 3.
                                If oElem.Attributes("multiresponse") Is Nothing OrElse oElem.Attributes("multiresponse").Value = 1 Then
                                    oQ = New MultiChoiceQuestion(Me)
                                Else
                                    oQ = New MultiChoiceQuestion(Me)
                                    oQ.ResponseLength = CInt(oElem.Attributes("multiresponse").Value)
                                End If

                            Case "H"
                                oQ = New MatchingQuestion(Me)

                            Case "M"
                                oQ = New M2MQuestion(Me)

                            Case "F"
                                ' Only the exact text "True" makes a numeric-response question;
                                ' "true" or a missing attribute gives a short-answer question.
                                If Not oElem.Attributes("numericresponse") Is Nothing AndAlso _
                                    Not oElem.Attributes("numericresponse") Is Nothing AndAlso _
                                    Not oElem.Attributes("numericresponse").Value Is Nothing AndAlso _
                                    oElem.Attributes("numericresponse").Value = "True" Then
                                    oQ = New NumericResponseQuestion(Me)
                                Else
                                    oQ = New ShortAnswerQuestion(Me)
                                End If

                            Case "E"
                                oQ = New EssayQuestion(Me)

                            Case "W"
                                oQ = New WagerQuestion(Me)

                        End Select

                        ' Unmapped type codes are counted and skipped, not stored as placeholders.
                        If oQ IsNot Nothing Then
                            Me.oQuestions.Add(oQ)
                            oQ.Load(oElem)
                        Else
                            SkippedQuestionCount += 1
                        End If
                    Next

                    ' NewQuestionCount starts from the number of questions loaded.
                    iNewQuestionCount = oQuestions.Count

                Case Else
                    ' Any other root child, including text or comment nodes, raises UnknownXMLNode
                    ' with its name, while "ranking" is accepted silently.
                    RaiseWarningMessage(eTPSessionCode.UnknownXMLNode, oQuestion.Name)

            End Select
        Next

        ' With no participantlist element, every participant now in ParticipantList is also added
        ' to its unassigned-anonymous list.
        If Anonymous Then
            Dim oPart As TPParticipant
            For Each oPart In ParticipantList.oParticipants
                ParticipantList.oUnassignedAnonymous.Add(oPart)
            Next
        End If
        Return True

    End Function

    Public Sub New()
        ' Links the participant list back to the session that owns it, as Load does for each list
        ' it reads.
        ParticipantList.oSession = Me
    End Sub

End Class
End Namespace
