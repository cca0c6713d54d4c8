Imports System.IO
Imports System.Xml

Namespace TurningPoint
Public Module TPSessionManagementOther

#Region "public declarations"

#Region "Public Variables"
    '************************************************************************************
    'Public Variables
    '************************************************************************************
    Friend m_frmMain As frmSessionMgmt

    Public USERAPPDATA As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\AlvaTra\TurningPoint"
    Public m_oNode() As XmlElement 'Array holding selected xml nodes from left tree for preview.
    Public m_iCTotal As Integer 'Count of correct points in preview pane on left tree print
    Public m_bHold As Boolean = False 'needed to over come recursive loop in comboboxes.
    'In draleza
    Public m_oHeaderDefs As New Hashtable
    ''' <summary>
    ''' This maps a field's display text to the element or custom name used for merge matching.
    ''' </summary>
    Public m_oHeaderFieldDefs As New Hashtable
    Public m_sCurSession As String = ""
    Public m_sCurView As String 'This variable will be used to hold the current view (back to the tree top).
    Public m_SessionVersion As String 'XMLVERSION
    Public m_sTPDir As String 'MYDOCs directory
    Public m_bReLoadTotal As Boolean 'this variable is used to reload the totals when it is set to True
    Public m_dTotal As Double 'This holds total points of the session
    Public m_tScale As GradingScale 'This holds the grading scale for the session
    Public m_sItemOrder() As ExportOrderInfo 'This holds the items and the order that they will be added to the export file(s)
    Public m_sMyDocs As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal) 'The Mydocuments directory
    ''' <summary>
    ''' This has room for 20 entries, indexed 0 to 19.
    ''' </summary>
    Public m_bPartChecked(19) As Boolean 'the first time running report processing run each participant so that correct figures are applied to each.
    Public m_bPartCheckedFields() As String 'same as above because different page
    Public m_iStepText(5) As String
    Public m_bParticipantInfo(19) As Boolean 'what participant information are we wanting to have on our certificate.
    Public m_tGroups As DataGroups 'are we grouping any data that will be exported? Yes or No
    Public m_tExport As ExportFormat 'What is being exported
    Public m_bChanged As Boolean 'This variable is used to determine if the scheme has changed from an aspx side of things
    Public m_bQSelected As Boolean 'This variable is for the aspx preview of the export.
    Public m_bPSelected As Boolean 'This variable is needed for a preview in aspx
    Public m_bHSelected As Boolean 'This variable is needed for a preview in aspx
    Public m_bASelected As Boolean 'This variable is needed for a preview in aspx
    Public m_bJoin As Boolean 'This variable is now needed for preview page of aspx
    Public m_bInScheme As Boolean 'This has been changed for 4000
    Public m_bStarted As Boolean 'This variable is to determine if we have started to make the changes so that we know if quess need to be loaded.
    Public m_DontFillEditAnswers As Boolean = False
    Public m_tExInfo As ExportInfo 'This is used to tell the application what information has been loaded so that it does not load that particular information again
    Public m_tQnA() As QnAInfo 'This holds the cleaned question and answer
    Public m_tResponses As ReportInfo 'This contains Participant data and report data for the session.
    Public m_lPartNum As Long 'This variable holds the number of participants
    Public m_bDataLoaded As Boolean 'Makes sure that all data is loaded if the user is going back to a previous step without going through the entire designer.
    Public m_sFullExport As String 'Is the export being exported Full or just customized
    Public m_DataviewText As String 'Export Format Progress display
    Public m_iMergePListFieldCnt As Integer
    Public m_bContainsQuestionData As Boolean = False
    ''' <summary>
    ''' This holds the display text of the field used to match participants across sessions.
    ''' </summary>
    Public m_SearchField As String = ""

    ''' <summary>
    ''' These markers stand for ";", ",", "/" inside stored values, and CheckKeywords turns them
    ''' back.
    ''' </summary>
    Public Const DELIM1 As String = "|smicln|"
    Public Const DELIM2 As String = "|cma|"
    Public Const DELIM3 As String = "|slsh|"
#End Region

#Region "  Declares / Types / Enums "
    '************************************************************************************
    'Declares / Types / Enums - Shell Function Settings
    '************************************************************************************
    Private Declare Function SHFileOperation Lib "shell32.dll" Alias "SHFileOperationA" (ByRef lpFileOp As SHFILEOPSTRUCT) As Integer

    Private Const FO_DELETE As Short = 3

    Private Const FOF_ALLOWUNDO As Short = 64
    Private Const FOF_NOCONFIRMATION As Short = 16

    ''' <summary>
    ''' The field order and types must match the native structure passed to SHFileOperationA, so
    ''' fields must not be reordered or retyped.
    ''' </summary>
    Private Structure SHFILEOPSTRUCT
        Dim hwnd As IntPtr
        Dim wFunc As Integer
        Dim pFrom As String
        Dim pTo As String
        Dim fFlags As Short
        Dim fAnyOperationsAborted As Boolean
        Dim hNameMappings As Integer
        Dim lpszProgressTitle As String
    End Structure

#End Region

#End Region

#Region "public functions"

#Region "Functions - Reports and Responses"
    ''' <summary>
    ''' This function will fill in the participant information to the report listview
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>3.5.3*****************************************************************************</remarks>
    Public Function FillPartInfo(ByRef PartList As ParticipantList, ByRef XMLDoc As System.Xml.XmlDocument, _
                                 Optional ByVal ParticipantMerge As Boolean = False) As Boolean
        Dim bPartInfo As Boolean = True
        Dim z As Integer
        Dim x As Integer
        Dim y As Integer
        Dim n As Integer
        Dim nxt As XmlElement
        Dim nxtA As XmlElement
        Dim nxtB As XmlElement
        Dim sKey As String
        Dim sPartResp As String

        'Clear the partlist object
        PartList.Clear()
        PartList.Init()

        ' m_tResponses.PartResps grows in step with PartList.Participant, so it is reset together
        ' with the list.
        m_tResponses.Init()

        ' If the document has no root element, the exception is swallowed and nxt stays Nothing,
        ' which leads to the fallback branch or a False result.
        Try
            nxt = XMLDoc.DocumentElement.SelectSingleNode("participantlist")
        Catch ex As Exception
        End Try


        'this code will check all devices, including the defined ones and the undefined devices
        If Not nxt Is Nothing AndAlso Val(nxt.SelectSingleNode("participants").Attributes("count").Value) > 0 Then
            If nxt.HasChildNodes Then  'This means participant data is available.
                'Fill in the header information
                z = 0


                ' z is the column number. HeaderIndex and HeaderTypes are filled in the same
                ' order, and HeaderNameHash maps each header name to that column. A repeated
                ' header name makes Hashtable.Add throw.
                nxtB = nxt.SelectSingleNode("headeritems")

                For Each nxtA In nxtB
                    ' A header gets its localized display text when DISPLAYTEXT has a "plist-"
                    ' entry for it. User ID is mapped through FieldUserData instead.
                    If DISPLAYTEXT.Contains("plist-" & nxtA.InnerText) OrElse _
                    (nxtA.InnerText = "User ID" AndAlso DISPLAYTEXT.Contains("FieldUserData")) Then

                        If nxtA.InnerText = "Student ID" Then
                            PartList.HeaderIndex.Add(DISPLAYTEXT.Item("id"))
                            PartList.HeaderTypes.Add(nxtA.GetAttribute("type"))
                            PartList.HeaderNameHash.Add(DISPLAYTEXT.Item("id"), z)


                        ElseIf nxtA.InnerText = "Device ID" Then
                            PartList.HeaderIndex.Add(DISPLAYTEXT.Item("DevID"))
                            PartList.HeaderTypes.Add(nxtA.GetAttribute("type"))
                            PartList.HeaderNameHash.Add(DISPLAYTEXT.Item("DevID"), z)
                        ElseIf nxtA.InnerText = "User ID" Then
                            PartList.HeaderIndex.Add(DISPLAYTEXT.Item("FieldUserData"))
                            PartList.HeaderTypes.Add(nxtA.GetAttribute("type"))
                            PartList.HeaderNameHash.Add(DISPLAYTEXT.Item("FieldUserData"), z)
                        Else
                            PartList.HeaderIndex.Add(DISPLAYTEXT.Item("plist-" & nxtA.InnerText))
                            PartList.HeaderTypes.Add(nxtA.GetAttribute("type"))
                            PartList.HeaderNameHash.Add(DISPLAYTEXT.Item("plist-" & nxtA.InnerText), z)
                        End If
                    Else

                        PartList.HeaderIndex.Add(nxtA.InnerText)
                        PartList.HeaderTypes.Add(nxtA.GetAttribute("type"))
                        PartList.HeaderNameHash.Add(nxtA.InnerText, z)

                    End If
                    z += 1
                Next

                'fill in the participant information
                nxtB = nxt.SelectSingleNode("participants")

                y = 1
                For Each nxtA In nxtB
                    'Setup space for the new participant
                    If PartList.Participant Is Nothing Then
                        ReDim Preserve PartList.Participant(0)
                        ' Each participant gets one Pfields slot per header column.
                        ReDim Preserve PartList.Participant(0).Pfields(PartList.HeaderNameHash.Count - 1)
                        x = 0

                    Else
                        x = PartList.Participant.Length
                        ReDim Preserve PartList.Participant(x)
                        ReDim Preserve PartList.Participant(x).Pfields(PartList.HeaderNameHash.Count - 1)
                    End If

                    'Increase the length of the response definitions.
                    ReDim Preserve m_tResponses.PartResps(UBound(PartList.Participant))

                    'This is the device ID
                    sPartResp = LTrimZeros(nxtA.GetAttribute("id")).ToUpper
                    'Save the device ID
                    PartList.Participant(x).ID = sPartResp
                    m_tResponses.PartResps(x).DeviceID = sPartResp

                    m_tResponses.Devices.Add(sPartResp)

                    PartList.Devices.Add(sPartResp)

                    ' When the search field is the device ID, the ID itself is the search value.
                    ' Otherwise ReturnMergeFieldCriteria gives the element or custom name to look
                    ' for.
                    If m_SearchField = DISPLAYTEXT.Item("DevID") Then
                        PartList.SearchFieldList.Add(PartList.Participant(x).ID)
                        PartList.Participant(x).SearchFieldValue = PartList.Participant(x).ID
                    Else
                        'This is new
                        sPartResp = ReturnMergeFieldCriteria()

                        ' A custom child is matched on its name attribute, and any other child on
                        ' its element name. If several children match, each one is added to the
                        ' list and the last one becomes SearchFieldValue.
                        For n = 0 To nxtA.ChildNodes.Count - 1
                            If nxtA.ChildNodes(n).Name = "custom" Then
                                If nxtA.ChildNodes(n).Attributes("name").Value = sPartResp Then
                                    PartList.Participant(x).SearchFieldValue = nxtA.ChildNodes(n).InnerText
                                    PartList.SearchFieldList.Add(PartList.Participant(x).SearchFieldValue)
                                End If

                            ElseIf nxtA.ChildNodes(n).Name = sPartResp Then
                                PartList.Participant(x).SearchFieldValue = nxtA.ChildNodes(n).InnerText
                                PartList.SearchFieldList.Add(PartList.Participant(x).SearchFieldValue)
                            End If
                        Next
                    End If
                    If Not nxtA.SelectSingleNode("lastname") Is Nothing Then
                        PartList.Participant(x).LastName = nxtA.SelectSingleNode("lastname").InnerText
                    End If
                    If Not nxtA.SelectSingleNode("firstname") Is Nothing Then
                        PartList.Participant(x).FirstName = nxtA.SelectSingleNode("firstname").InnerText
                    End If
                    If nxtA.HasAttribute("attendance") Then
                        PartList.Participant(x).Attended = nxtA.GetAttribute("attendance")
                    Else
                        ' A participant with no attendance attribute is stored as attended, using
                        ' the string "True".
                        PartList.Participant(x).Attended = CStr(True)
                    End If


                    'Fill in the participant field based off of values returned
                    For Each nxtB In nxtA
                        'Use the overide list to find the key value instead of the stored key value
                        If m_oHeaderDefs.Contains(nxtB.Name) Then
                            ' m_oHeaderDefs overrides the stored key for this element name.
                            ' Without an entry, the name attribute is used.
                            sKey = CStr(m_oHeaderDefs.Item(nxtB.Name))
                        Else
                            sKey = nxtB.GetAttribute("name")
                        End If

                        ' A key missing from HeaderNameHash yields Nothing, which CInt turns into
                        ' 0, so that value lands in column 0.
                        z = CInt(PartList.HeaderNameHash.Item(sKey))

                        PartList.Participant(x).Pfields(z) = nxtB.InnerText 'pass on the ID information to the listview
                    Next
                    'These lines of code have to do with making the Device ID work correctly....which is before merg field selection.
                    z = CInt(PartList.HeaderNameHash.Item("Device ID"))
                    PartList.Participant(x).Pfields(z) = PartList.Participant(x).ID

                    PartList.TotalParticipants += 1
                    y += 1

                Next
            Else
                bPartInfo = False
            End If
        ElseIf Not ParticipantMerge Then
            'This is when an old export is in the report branch
            'This means that this was an export scheme therefore we are going to use the answers instead of participants
            Dim tSessionList As New List(Of String)
            Dim nxtSession As XmlElement
            nxtSession = XMLDoc.SelectSingleNode("session").SelectSingleNode("questions")

            If Not nxtSession Is Nothing Then
                For Each nxt In nxtSession
                    'Going through every answer and getting unique part responses
                    For Each nxtA In nxt.SelectSingleNode("responses")
                        If nxtA.GetAttribute("id") <> "" Then
                            ' tSessionList keeps each id once, across all questions. These ids are
                            ' stored as read, without LTrimZeros or upper-casing.
                            If Not tSessionList.Contains(nxtA.GetAttribute("id")) Then
                                tSessionList.Add(nxtA.GetAttribute("id"))
                                'Ok now lets load up the partlist with the ID numbers
                                'Setup space for the new participant
                                If PartList.Participant Is Nothing Then
                                    ReDim PartList.Participant(0)
                                Else
                                    ReDim Preserve PartList.Participant(PartList.Participant.Length)
                                End If
                                sPartResp = nxtA.GetAttribute("id")
                                'Increase the length of the response definitions.
                                ReDim Preserve m_tResponses.PartResps(PartList.Participant.Length - 1)
                                'This is the device ID
                                m_tResponses.PartResps(UBound(m_tResponses.PartResps)).DeviceID = sPartResp
                                m_tResponses.Devices.Add(sPartResp)
                                PartList.Devices.Add(sPartResp)


                                PartList.Participant(UBound(PartList.Participant)).ID = sPartResp
                                PartList.Participant(UBound(PartList.Participant)).Attended = CStr(True)
                                PartList.TotalParticipants += 1

                            End If
                        End If
                    Next

                Next

            End If
            tSessionList = Nothing
            If PartList.TotalParticipants > 0 Then
                bPartInfo = True
            Else
                bPartInfo = False
            End If
        Else
            bPartInfo = False
        End If
        ' HasParticipants always mirrors the return value.
        PartList.HasParticipants = bPartInfo


        nxt = Nothing
        nxtA = Nothing
        nxtB = Nothing


        Return bPartInfo
    End Function

    ''' <summary>
    ''' This function looks through a PAService and is used to determine the Counts that will be
    ''' used with the variance report
    ''' </summary>
    ''' <param name="oDoc"></param>
    ''' <param name="SessInfo"></param>
    ''' <remarks>4.1****************************************************************************</remarks>
    Public Sub FillSessionInfo(ByRef oDoc As XmlDocument, ByRef SessInfo As ReportInfo, ByRef Totals As SessionTotals)
        'Used in Search Section of session data
        Dim CorrAns() As String
        Dim oPartResp As XmlElement
        Dim oQRes As XmlElement
        Dim oAnsNode As XmlElement
        Dim corrKeys As New Dictionary(Of Integer, String)
        Dim Value As String
        Dim FindAns As Boolean
        Dim ZeroBased As Boolean
        Dim iKeyVal As Integer
        Dim DefCorrect As Double
        Dim DefIncorrect As Double
        Dim iIndex As Integer
        Dim QResValue As String
        Dim QResResp As TriState
        Dim sDevID As String
        SessInfo.Init()
        'Save the participants that correspond to the resdef devices
        oPartResp = oDoc.SelectSingleNode("session").SelectSingleNode("participantlist").SelectSingleNode("participants")
        ' PartResps is sized from the count attribute. The number of participant elements must
        ' match it, or the indexing below runs past the end or leaves empty slots.
        ReDim SessInfo.PartResps(oPartResp.GetAttribute("count") - 1)
        iIndex = 0
        For Each oQRes In oPartResp

            ' IDs are only passed through LTrimZeros here and are not upper-cased. Response ids
            ' below go through the same call, so the two stay comparable.
            Value = LTrimZeros(oQRes.GetAttribute("id"))
            SessInfo.Devices.Add(Value)
            SessInfo.PartResps(iIndex).DeviceID = Value
            If m_SearchField = DISPLAYTEXT("DevID") Then
                SessInfo.SearchFieldList.Add(Value)
                SessInfo.PartResps(iIndex).SearchValue = Value
            Else
                Value = ReturnMergeFieldCriteria()
                For i As Integer = 0 To oQRes.ChildNodes.Count - 1
                    If oQRes.ChildNodes(i).Name = "custom" Then
                        If oQRes.ChildNodes(i).Attributes("name").Value = Value Then
                            SessInfo.PartResps(iIndex).SearchValue = oQRes.ChildNodes(i).InnerText
                            SessInfo.SearchFieldList.Add(SessInfo.PartResps(iIndex).SearchValue)
                        End If
                    ElseIf oQRes.ChildNodes(i).Name = Value Then
                        SessInfo.PartResps(iIndex).SearchValue = oQRes.ChildNodes(i).InnerText
                        SessInfo.SearchFieldList.Add(SessInfo.PartResps(iIndex).SearchValue)
                    End If
                Next
            End If
            iIndex += 1
        Next
        oPartResp = oDoc.SelectSingleNode("session").SelectSingleNode("questions")

        ' The count attribute is a string and is converted implicitly for the comparison.
        ' m_bContainsQuestionData is only ever set True here, never cleared.
        If oPartResp.GetAttribute("count") > 0 Then
            m_bContainsQuestionData = True
            For Each oQRes In oPartResp

                Value = ""
                corrKeys.Clear()
                If oQRes.GetAttribute("type") <> "" Then
                    ' Only F and Q questions are scored. Every other type is skipped, including
                    ' for QuesCount.
                    If oQRes.GetAttribute("type") = "F" OrElse oQRes.GetAttribute("type") = "Q" Then
                        If oQRes.HasAttribute("zerobased") AndAlso oQRes.GetAttribute("zerobased") <> "" Then
                            ZeroBased = CBool(oQRes.GetAttribute("zerobased"))
                        Else
                            ZeroBased = False
                        End If
                        FindAns = False
                        'This is the count of the answers in the list.
                        If ZeroBased Then iKeyVal = 0 Else iKeyVal = 1
                        ' A missing or non-numeric cvalue defaults to 100, and a missing or
                        ' non-numeric ivalue defaults to 0.
                        Try
                            DefCorrect = CDbl(oQRes.GetAttribute("cvalue"))
                        Catch ex As Exception
                            DefCorrect = 100
                        End Try
                        Try
                            DefIncorrect = CDbl(oQRes.GetAttribute("ivalue"))
                        Catch ex As Exception
                            DefIncorrect = 0
                        End Try

                        If oQRes.GetAttribute("type") = "Q" Then

                            ' A Q question counts toward QuesCount only if at least one answer is
                            ' "Correct" in any case or a positive number.
                            For Each oAnsNode In oQRes.SelectSingleNode("answers")
                                corrKeys.Add(iKeyVal, oAnsNode.GetAttribute("value"))
                                If corrKeys(iKeyVal).ToUpper = "CORRECT" OrElse (IsNumeric(corrKeys(iKeyVal)) AndAlso Val(corrKeys(iKeyVal)) > 0) Then
                                    FindAns = True
                                End If
                                iKeyVal += 1
                            Next
                        Else
                            ' Keywords are split on ";". The question is countable when the
                            ' keywords value attribute is Correct, Incorrect or numeric.
                            CorrAns = Split(oQRes.SelectSingleNode("keywords").InnerText, ";")
                            If oQRes.SelectSingleNode("keywords").Attributes("value") IsNot Nothing Then
                                Value = oQRes.SelectSingleNode("keywords").Attributes("value").Value
                            End If
                            If Not IsNumeric(Value) Then
                                If Value.ToUpper = "CORRECT" OrElse Value.ToUpper = "INCORRECT" Then
                                    FindAns = True
                                End If
                            Else
                                FindAns = True
                            End If
                        End If
                        If FindAns Then
                            SessInfo.QuesCount += 1
                        End If

                        'This code will check each response against defined responses so that we know if the information was correct
                        For Each oAnsNode In oQRes.SelectSingleNode("responses")
                            'Simple check, the value to be evaluated has to be numeric, and we need to know if this is the first time responding.
                            QResResp = TriState.UseDefault

                            QResValue = oAnsNode.InnerText
                            sDevID = LTrimZeros(oAnsNode.GetAttribute("id"))

                            ' Responses whose id does not match a participant device are ignored
                            ' entirely.
                            iKeyVal = SessInfo.Devices.IndexOf(sDevID)

                            If iKeyVal >= 0 Then
                                'Keep track of the number of responses each person made.
                                SessInfo.PartResps(iKeyVal).Responses += QResValue & ";"

                                If oQRes.GetAttribute("type") = "Q" Then
                                    ' A numeric response is read one digit at a time, and each
                                    ' digit is one selection. For example, "13" scores answer 1
                                    ' and then answer 3. A digit with no matching key in corrKeys
                                    ' throws KeyNotFoundException.
                                    If IsNumeric(QResValue) Then
                                        'Loop through each response to determine if this response was correct or not.
                                        For iIndex = 0 To QResValue.Length - 1

                                            ' When answers are keyed from 1, the digit 0 stands
                                            ' for the tenth answer. For example, with ten answers
                                            ' keyed 1 to 10, a "0" looks up key 10.
                                            If Not ZeroBased AndAlso Val(QResValue(iIndex)) = 0 Then
                                                Value = corrKeys.Item(10)
                                            Else
                                                Value = corrKeys.Item(Val(QResValue(iIndex)))
                                            End If

                                            ' This match is case-sensitive. Any text other than
                                            ' these four cases must parse as a number, or CDbl
                                            ' throws.
                                            Select Case Value
                                                Case "Correct"
                                                    SessInfo.PartResps(iKeyVal).Points += DefCorrect
                                                Case "Incorrect"
                                                    SessInfo.PartResps(iKeyVal).Points += DefIncorrect
                                                Case "No Value"
                                                Case ""
                                                Case Else
                                                    SessInfo.PartResps(iKeyVal).Points += CDbl(Value)
                                            End Select
                                            'Track if the question is currently correct or not
                                            If QResResp <> TriState.False Then
                                                If Value = "Correct" Then
                                                    QResResp = TriState.True
                                                ElseIf Value = "Incorrect" Then
                                                    QResResp = TriState.False
                                                End If
                                            End If

                                        Next
                                    End If

                                ElseIf oQRes.GetAttribute("type") = "F" Then
                                    ' The keyword match is exact and case-sensitive. A match
                                    ' raises CTotal directly, because F questions never set
                                    ' QResResp.
                                    If Array.IndexOf(Of String)(CorrAns, QResValue) > -1 Then
                                        SessInfo.PartResps(iKeyVal).CTotal += 1
                                        Select Case Value.ToUpper
                                            Case "CORRECT"
                                                SessInfo.PartResps(iKeyVal).Points += DefCorrect
                                            Case "INCORRECT"
                                                SessInfo.PartResps(iKeyVal).Points += DefIncorrect
                                            Case "NO VALUE"
                                            Case ""
                                            Case Else
                                                SessInfo.PartResps(iKeyVal).Points += CDbl(Value)
                                        End Select
                                    Else
                                        ' A wrong F answer adds DefIncorrect only when ivalue is
                                        ' present. Without ivalue, DefIncorrect is 0 anyway.
                                        If oQRes.HasAttribute("ivalue") Then
                                            SessInfo.PartResps(iKeyVal).Points += DefIncorrect
                                        End If
                                    End If
                                End If

                                'This is the final determining of correct questions
                                If QResResp = TriState.True Then
                                    SessInfo.PartResps(iKeyVal).CTotal += 1
                                End If
                            End If


                        Next
                        FindAns = False

                    End If
                End If
            Next
        End If


    End Sub

#End Region

#Region "Reports - Max Points for Questions"
    ''' <summary>
    ''' Based off of the OLD schemes and reports - We need to find the max points for questions - This should still work like it did in TP 2008
    ''' </summary>
    ''' <param name="oQues">The question node we are going to evaluate the max points for</param>
    ''' <returns>Return the max points in the question.</returns>
    ''' <remarks>This should still work like it has forever with the exception of reusing old preprocessed files. The scoring algorithm was changed so that you could not just score 1 point for every correct answer on multi-select questions. So multi-select will score 0 if you select too many answers for correct. This
    ''' also will score 0 if you get a combination of incorrect and correct answers. It now will only give a score if you get the correct answer. The reports need to only evaluate the max for correct questions. For example previously someone could pick 3 correct answers and get 3 points for correct, and if
    ''' only 1 of those three answers were correct, it was still counded as max points. Well now they would get 0 points, so the report of max points will have to be set to evaluate for the actual number of points possible, so if it is actually possible to go up to 3 correct points, this is what the max should be.</remarks>
    Public Function GetSessionMaxPoints(ByRef oQues As XmlElement) As Double
        Dim dblCorrectAnswer As Double
        Dim dblIncorrectAnswer As Double
        Dim dblReturn As Double
        Dim lBase As Integer
        Dim i As Integer
        Dim oNode As XmlElement
        Dim dblVals() As Double
        Dim sItem As String

        For Each oNode In oQues

            'First lets get the inforation that we will need in order to evaluate a correct or incorrect answer
            Try
                ' A missing cvalue counts as 0 here, while FillSessionInfo falls back to 100 for
                ' the same attribute.
                dblCorrectAnswer = CDbl(oNode.GetAttribute("cvalue"))
            Catch ex As Exception
                dblCorrectAnswer = 0
            End Try

            Try
                dblIncorrectAnswer = CDbl(oNode.GetAttribute("ivalue"))
            Catch ex As Exception
                dblIncorrectAnswer = 0
            End Try

            Try
                i = oNode.GetAttribute("multiresponse")
            Catch ex As Exception
                i = 0
            End Try

            sItem = oNode.GetAttribute("type")

            If sItem = "Q" Then

                'First lets set the array up so that it can be evaluated for the amount of points that can be scored for correct.
                lBase = 0
                ReDim dblVals(0)

                For Each x As XmlElement In oNode.SelectSingleNode("answers")
                    ReDim Preserve dblVals(lBase)
                    Select Case x.GetAttribute("value").ToLower
                        Case "correct"
                            dblVals(UBound(dblVals)) = dblCorrectAnswer
                        Case "incorrect"
                            dblVals(UBound(dblVals)) = dblIncorrectAnswer
                        Case "novalue", "no value"
                            dblVals(UBound(dblVals)) = 0
                        Case Else
                            'In this case this must be a point value.
                            dblVals(UBound(dblVals)) = Val(x.GetAttribute("value"))
                    End Select
                    lBase += 1
                Next

                'Now to determine the number of selections we want to evaluate for that question to achieve max points I am going to reverse the order of the array
                System.Array.Sort(dblVals)
                System.Array.Reverse(dblVals)
                ' The reason we went to all of this trouble is in case someone has total points to a question that was not set up properly.

                For lBase = 0 To i - 1
                    'We need to make sure that we dont count selections past i
                    If lBase > UBound(dblVals) Then Exit For
                    dblReturn += dblVals(lBase)

                Next

            ElseIf sItem = "N" OrElse sItem = "F" Then
                'All this code needs to do is determine the correct points based off of the groups field
                'the user should have already typed this in the first time it was received.
                If oNode.SelectSingleNode("keywords").Attributes("value") Is Nothing Then
                ElseIf IsNumeric(oNode.SelectSingleNode("keywords").Attributes("value").Value) Then
                    dblReturn += Val(oNode.SelectSingleNode("keywords").Attributes("value").Value)
                Else
                    'I am doing LCase because the default incorrect needs to be backwards compatible.  So we say that if these questions are correct
                    'we will look at both lower case and Upper case.  In the past correct and incorrect values were hard coded in, and only 
                    If LCase(oNode.SelectSingleNode("keywords").Attributes("value").Value) = "correct" Then
                        dblReturn += dblCorrectAnswer
                    End If
                End If

            End If
        Next

        ' This is the sum over every child of oQues, not the maximum of a single question.
        Return dblReturn

    End Function

#End Region

#Region "ScoreBoard - Merge Field Criteria - What field are we using to match with"
    ''' <summary>
    ''' ScoreBoard - Merge Field Criteria - What field are we using to match with
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>2.2.3.0</remarks>
    Public Function ReturnMergeFieldCriteria() As String
        ' This maps the search field's display text to the element or custom name stored in
        ' m_oHeaderFieldDefs. The first matching case wins, and unknown text is returned
        ' unchanged.
        Select Case m_SearchField
            Case DISPLAYTEXT.Item("FName").ToString
                Return CStr(m_oHeaderFieldDefs.Item(DISPLAYTEXT.Item("FName")))
            Case DISPLAYTEXT.Item("department").ToString
                Return CStr(m_oHeaderFieldDefs.Item(DISPLAYTEXT.Item("department")))
            Case DISPLAYTEXT.Item("email").ToString
                Return CStr(m_oHeaderFieldDefs.Item(DISPLAYTEXT.Item("email")))
            Case DISPLAYTEXT.Item("fax").ToString
                Return CStr(m_oHeaderFieldDefs.Item(DISPLAYTEXT.Item("fax")))
            Case DISPLAYTEXT.Item("mobile").ToString
                Return CStr(m_oHeaderFieldDefs.Item(DISPLAYTEXT.Item("mobile")))
            Case DISPLAYTEXT.Item("phone1").ToString
                Return CStr(m_oHeaderFieldDefs.Item(DISPLAYTEXT.Item("phone1")))
            Case DISPLAYTEXT.Item("Country").ToString
                Return CStr(m_oHeaderFieldDefs.Item(DISPLAYTEXT.Item("Country")))
            Case DISPLAYTEXT.Item("zippostalcode").ToString
                Return CStr(m_oHeaderFieldDefs.Item(DISPLAYTEXT.Item("zippostalcode")))
            Case DISPLAYTEXT.Item("stateprovince").ToString
                Return CStr(m_oHeaderFieldDefs.Item(DISPLAYTEXT.Item("stateprovince")))
            Case DISPLAYTEXT.Item("City").ToString
                Return CStr(m_oHeaderFieldDefs.Item(DISPLAYTEXT.Item("City")))
            Case DISPLAYTEXT.Item("address2").ToString
                Return CStr(m_oHeaderFieldDefs.Item(DISPLAYTEXT.Item("address2")))
            Case DISPLAYTEXT.Item("address1").ToString
                Return CStr(m_oHeaderFieldDefs.Item(DISPLAYTEXT.Item("address1")))
            Case DISPLAYTEXT.Item("title").ToString
                Return CStr(m_oHeaderFieldDefs.Item(DISPLAYTEXT.Item("title")))
            Case DISPLAYTEXT.Item("Co").ToString
                Return CStr(m_oHeaderFieldDefs.Item(DISPLAYTEXT.Item("Co")))
            Case DISPLAYTEXT.Item("VoteWeight").ToString
                Return CStr(m_oHeaderFieldDefs.Item(DISPLAYTEXT.Item("VoteWeight")))
            Case DISPLAYTEXT.Item("LName").ToString
                Return CStr(m_oHeaderFieldDefs.Item(DISPLAYTEXT.Item("LName")))
            Case DISPLAYTEXT.Item("id").ToString
                Return CStr(m_oHeaderFieldDefs.Item(DISPLAYTEXT.Item("id")))
            Case DISPLAYTEXT.Item("FieldUserData")
                Return CStr(m_oHeaderFieldDefs.Item(DISPLAYTEXT.Item("FieldUserData")))

            Case Else
                Return m_SearchField
        End Select
    End Function

#End Region

#Region "Functions - Studnet Reports - Get column totals for the student report"
    ''' <summary>
    ''' Right here we need to get the column totals so that they are looped out correctly.
    ''' </summary>
    ''' <param name="Totals"></param>
    ''' <param name="Session"></param>
    ''' <remarks>3.5.3****************************************************************************</remarks>
    Public Sub GetColumnTotals(ByRef Totals As SessionTotals, ByRef Session As ReportInfo)
        Dim i As Integer
        Dim Index As Integer

        ' Totals must have had Init called first, because the lists are used directly.
        For i = 0 To UBound(Session.PartResps)
            If Session.PartResps(i).SearchValue Is Nothing Then Continue For
            If Totals.SearchFieldList.Contains(Session.PartResps(i).SearchValue) Then
                ' Values are added only when absent, so each search value appears once and
                ' LastIndexOf finds the same slot as IndexOf.
                Index = Totals.SearchFieldList.LastIndexOf(Session.PartResps(i).SearchValue)

                ' Each participant is matched by their own search value. A participant with no
                ' matching search field is skipped.
                Totals.TotalCorrect(Index) += Session.PartResps(i).CTotal
                ' Questions are credited only to participants who gave at least one response in
                ' this session.
                Totals.TotalQuestions(Index) += IIf(Session.PartResps(i).Responses = "", 0, Session.QuesCount)
                ' TotalPoints holds Integers, so fractional points are rounded on assignment. For
                ' example, 2.5 becomes 2 and 3.5 becomes 4.
                Totals.TotalPoints(Index) += Session.PartResps(i).Points

            Else
                Totals.SearchFieldList.Add(Session.PartResps(i).SearchValue)
                Totals.TotalCorrect.Add(Session.PartResps(i).CTotal)
                Totals.TotalQuestions.Add(IIf(Session.PartResps(i).Responses = "", 0, Session.QuesCount))
                Totals.TotalPoints.Add(Session.PartResps(i).Points)

            End If
        Next
    End Sub

    ''' <summary>
    ''' Checks whether the value matches one of the keywords.
    ''' </summary>
    ''' <param name="Keywords"></param>
    ''' <param name="Value"></param>
    ''' <returns></returns>
    Public Function CheckKeywords(ByRef Keywords() As String, ByVal Value As String) As Boolean
        Dim i As Integer

        ' Both the single-character markers and the DELIM constants are decoded back to ";", ",",
        ' "/" before comparing. For example, "a|cma|b" becomes "a,b".
        Value = Replace(Value, "¤", ";")
        Value = Replace(Value, "§", ",")
        Value = Replace(Value, "¬", "/")
        Value = Replace(Value, DELIM1, ";")
        Value = Replace(Value, DELIM2, ",")
        Value = Replace(Value, DELIM3, "/")

        For i = 0 To UBound(Keywords)
            ' An empty string equals Nothing in this comparison, so an empty value matches only an
            ' empty keyword.
            If Value <> Nothing Then
                ' The comparison ignores surrounding spaces and letter case.
                If Value.Trim.ToUpper = Keywords(i).Trim.ToUpper Then
                    Return True
                End If
            ElseIf Keywords(i) = "" Then
                Return True
            End If
        Next
        Return False
    End Function

#End Region

#Region "Various Session Functions - Recyle Bin - Auto Creation Name"
    ''' <summary>
    ''' This is the code that will make sure that the session is removed to the recycle bin.
    ''' </summary>
    ''' <param name="sPath"></param>
    ''' <returns></returns>
    ''' <remarks>2.1</remarks>
    Public Function SessionMgmtRecycle(ByRef sPath As String) As Integer
        Dim lpFileOp As SHFILEOPSTRUCT
        Dim iResult As Integer

        If Not System.IO.File.Exists(sPath) Then
            TPMessageBox(DISPLAYTEXT.Item("RecNoPath") & " " & sPath & "." & ControlChars.NewLine & DISPLAYTEXT.Item("RecVerPath"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            iResult = -1
        Else
            With lpFileOp
                .wFunc = FO_DELETE
                ' pFrom must end in two nulls. The marshalled string supplies one, and ChrW(0)
                ' supplies the other.
                .pFrom = sPath & ChrW(0)
                .pTo = ChrW(0)
                ' FOF_ALLOWUNDO sends the file to the recycle bin rather than deleting it.
                ' FOF_NOCONFIRMATION suppresses the shell prompt.
                .fFlags = FOF_ALLOWUNDO Or FOF_NOCONFIRMATION
                .lpszProgressTitle = DISPLAYTEXT.Item("RecSnd") & " " & sPath & " " & DISPLAYTEXT.Item("RecBin")
            End With

            Try
                SHFileOperation(lpFileOp)
            Catch ex As Exception
                TPMessageBox(ex.Message, "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            End Try
            ' The shell's return code is not checked, so 0 only means the call was made, while -1
            ' means the file was not found.
            iResult = 0
        End If
        Return iResult
    End Function

    ''' <summary>
    ''' This function will figure out what the progress bar count should be for exports
    ''' </summary>
    ''' <param name="IncNum"></param>
    ''' <param name="TotCount"></param>
    ''' <returns></returns>
    ''' <remarks>2.1$$</remarks>
    Public Function GetProgressBarCount(ByVal IncNum As Integer, ByVal TotCount As Integer) As Integer
        'In order to have 100 reperesent the maximum number we need this to be (IncNum/TotCount) *100
        Return CInt(Math.Round(IncNum / TotCount * 100))
    End Function

    ''' <summary>
    ''' As sessions are saved with a default name, we will automatically create the name of the following form,
    ''' name MMddyy hhmmtt
    ''' </summary>
    ''' <param name="CurName"></param>
    ''' <returns></returns>
    ''' <remarks>$$</remarks>
    Public Function SessionMgmtCreateSessionName(ByVal CurName As String) As String
        ' "/" and ":" are replaced because they cannot appear in a file name. The rest of the
        ' format follows the current culture.
        Return CurName & " " & Now.ToShortDateString.Replace("/", "-") & " " & Now.ToShortTimeString.Replace(":", "-")
    End Function

    ''' <remarks>2.1$$</remarks>
    Public Sub SessionMgmtCreateSessionDocument(ByRef XMLDoc As XmlDocument)
        Dim ndSess As XmlElement
        Dim ndPinfo As XmlElement

        ' The caller's variable is replaced with a new document, so any document passed in is
        ' discarded.
        XMLDoc = New XmlDocument
        XMLDoc.PreserveWhitespace = False

        'Create root session node
        ndSess = XMLDoc.CreateElement("session")
        ' The id is a GUID as 32 upper-case hex characters without dashes.
        ndSess.SetAttribute("id", System.Guid.NewGuid.ToString.Replace("-", "").ToUpper)
        ndSess.SetAttribute("name", "")
        ndSess.SetAttribute("application", "DraleZa")
        ' tpversion records the running assembly's version, while xmlversion is fixed.
        ndSess.SetAttribute("tpversion", System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString)
        ndSess.SetAttribute("xmlversion", "2008")

        XMLDoc.AppendChild(ndSess)

        'Create questions node
        ndPinfo = XMLDoc.CreateElement("questions")
        ndPinfo.SetAttribute("count", "0")
        ndSess.AppendChild(ndPinfo)

        ndSess.AppendChild(XMLDoc.CreateElement("ranking"))
        ndSess.AppendChild(XMLDoc.CreateElement("userfeedback"))

        ndPinfo = XMLDoc.CreateElement("questions")

        ndSess = Nothing
        ndPinfo = Nothing
    End Sub

    Public Sub FillEditSessionInfo(ByVal Path As String)
        Dim bDefinedDevices As Boolean = False
        Dim XMLDoc As New XmlDocument
        Dim oLvi As ListViewItem
        Dim oNode As XmlElement
        Dim ndQues As XmlElement
        Dim ndAns As XmlElement
        Dim n As XmlElement
        Dim ndQuestions As XmlElement
        Dim lCount As Integer

        ' m_oNode(k) is the question shown at row k of EditQuesView. With no questions, the array
        ' keeps one empty slot.
        ReDim m_oNode(0)
        lCount = 0


        m_frmMain.EditQuesView.Items.Clear()
        m_frmMain.EditAnsView.Items.Clear()
        Cursor.Current = Cursors.WaitCursor
        Try
            XMLDoc.Load(Path & "\TPSession.xml")
        Catch ex As Exception
            TPMessageBox(ex.ToString, "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            Return
        End Try
        ' The flag stays True for the whole fill and is reset only after both lists are populated.
        m_DontFillEditAnswers = True
        ndQuestions = XMLDoc.DocumentElement.SelectSingleNode("questions")

        If Not ndQuestions Is Nothing Then
            For Each ndQues In ndQuestions.ChildNodes
                ReDim Preserve m_oNode(lCount)
                m_oNode(UBound(m_oNode)) = ndQues
                lCount += 1
                ' Line breaks and tabs are flattened so each question fits on one row. The Tag
                ' keeps the original text.
                oLvi = m_frmMain.EditQuesView.Items.Add(CStr(lCount) & ") " & ndQues.SelectSingleNode("text").InnerText.Replace(ControlChars.NewLine, " ").Replace(ControlChars.Cr, " ").Replace(vbVerticalTab, " ").Replace(ControlChars.Tab, " "))
                oLvi.Checked = True
                oLvi.Tag = ndQues.SelectSingleNode("text").InnerText
                ndAns = ndQues.SelectSingleNode("answers")

                If Not ndAns Is Nothing Then
                    For Each n In ndAns.ChildNodes
                        m_frmMain.EditAnsView.Items.Add(n.SelectSingleNode("text").InnerText)
                    Next
                End If
            Next

        End If
        m_DontFillEditAnswers = False


        Call ReleaseCOMObjects(ndQuestions)
        Call ReleaseCOMObjects(oNode)
        Call ReleaseCOMObjects(ndQues)
        Call ReleaseCOMObjects(ndAns)
        Call ReleaseCOMObjects(n)
        Call ReleaseCOMObjects(XMLDoc)
        Call ReleaseCOMObjects(oLvi)
    End Sub
#End Region

#Region "Session Management Edit a complete session"
    ''' <summary>
    ''' IF the feedback data was reordered and then saved in a question,
    ''' save it under a new name to preserve the old.
    ''' We now need to save this information so that it can be used with other schemes.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SaveEditedSession()
        Dim sPath As String

        'Now get the file and save it to a defined location that can be restored later
        m_frmMain.SaveFileDialog1.Title = DISPLAYTEXT.Item("SaveEdSessSaveScheme")

        m_frmMain.SaveFileDialog1.DefaultExt = ".tpx"
        m_frmMain.SaveFileDialog1.Filter = DISPLAYTEXT.Item("SvSchemeXML") & " (*.tpx)|*.tpx"
        m_frmMain.SaveFileDialog1.FilterIndex = 0
        m_frmMain.SaveFileDialog1.FileName = ""
        'if the export scheme directory doesn't exist, create it
        If Not Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\DraleZa\Export Schemes") Then
            Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\DraleZa\Export Schemes")
        End If
        m_frmMain.SaveFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\DraleZa\Export Schemes"

        If m_frmMain.SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.Cancel Then
            Return
        End If

        sPath = m_frmMain.SaveFileDialog1.FileName

        ' An existing file is deleted first. If it still exists after DoEvents, the user is told
        ' and nothing is saved.
        If File.Exists(sPath) Then
            File.Delete(sPath)
            Application.DoEvents()
            If File.Exists(sPath) Then
                TPMessageBox(DISPLAYTEXT.Item("SaveEdSessMsg"), DISPLAYTEXT.Item("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Return
            End If
        End If
    End Sub
#End Region

#Region "Logging errors"
    ''' <remarks>2.3.0.4</remarks>
    Public Sub LogNewEvent(ByVal LogString As String)
        On Error Resume Next
    End Sub
#End Region

    Public Function ReturnWholeNumber(ByVal Number As Double) As Integer
        ' This truncates toward zero by cutting the text at ".", so it relies on "." being the
        ' culture's decimal separator. For example, 7.9 gives 7 and -2.5 gives -2.
        Dim StringArray() As String = Split(CStr(Number), ".")
        Return CInt(StringArray(0))
    End Function

#End Region

#Region "Public Structures"
    '************************************************************************************
    'Public Structures
    '************************************************************************************
    ''' <summary>
    ''' This structure will hold the information for all totals associated with the session.
    ''' </summary>
    ''' <remarks>3.5.3*****************************************************************************</remarks>
    Public Structure SessionTotals
        Dim SearchFieldList As ArrayList
        Dim TotalCorrect As List(Of Integer)
        Dim TotalQuestions As List(Of Integer)
        ''' <summary>
        ''' Points are Double elsewhere but are stored as Integer here, so they are rounded when
        ''' added.
        ''' </summary>
        Dim TotalPoints As List(Of Integer)
        Public Sub Clear()
            SearchFieldList.Clear()
            TotalCorrect.Clear()
            TotalQuestions.Clear()
            TotalPoints.Clear()
        End Sub
        Public Sub Init()
            SearchFieldList = New ArrayList
            TotalCorrect = New List(Of Integer)
            TotalQuestions = New List(Of Integer)
            TotalPoints = New List(Of Integer)
        End Sub
    End Structure
    ''' <summary>
    ''' This structure will contain all of the individual reports from each participant
    ''' </summary>
    ''' <remarks>3.5.3*****************************************************************************</remarks>
    Public Structure ReportInfo
        Dim SearchFieldList As ArrayList
        Dim Devices As List(Of String)
        Dim QuesCount As Integer
        Dim HasResponses As Boolean
        Dim PartResps() As PartInfo
        Public Sub Init()
            SearchFieldList = New ArrayList
            Devices = New List(Of String)
            QuesCount = 0
            HasResponses = False
            ReDim PartResps(0)
        End Sub
    End Structure

    ''' <summary>
    ''' Clear sets the lists to Nothing but does not reset TotalParticipants. Init recreates the
    ''' lists and zeroes the count.
    ''' </summary>
    Public Structure ParticipantList
        Dim Devices As List(Of String)
        Dim SearchFieldList As ArrayList
        Dim HasParticipants As Boolean
        Dim TotalParticipants As Integer
        Dim Participant() As PartListFields
        Dim HeaderIndex As ArrayList
        Dim HeaderNameHash As Hashtable 'this holds the index of the columns to write to
        Dim HeaderTypes As ArrayList
        Public Sub Clear()
            Devices = Nothing
            HasParticipants = False
            SearchFieldList = Nothing 'This will hold the values that will be used to search verses
            Participant = Nothing
            HeaderIndex = Nothing
            HeaderNameHash = Nothing
            HeaderTypes = Nothing
        End Sub
        Public Sub Init()
            Devices = New List(Of String)
            TotalParticipants = 0

            SearchFieldList = New ArrayList 'This will hold the values that will be used to search verses
            HeaderIndex = New ArrayList
            HeaderNameHash = New Hashtable 'this holds the index of the columns to write to
            HeaderTypes = New ArrayList
        End Sub
    End Structure

    ''' <summary>
    ''' This structure will be used with the data merge to hold a question and the channels that are associated with that question.
    ''' </summary>
    ''' <remarks>2.3$</remarks>
    Public Structure QnAInfo
        Dim Question As String
        Dim SlideType As String
        Dim ZeroBased As Boolean
        Dim AnswerCnt As Long
        Dim Answers() As AnswerInfo
        Dim Responses As List(Of String)
        Dim Devices As List(Of String)
        Dim DefaultCorrect As Double
        Dim DefaultIncorrect As Double
        Public Sub InitializeLists()
            Responses = New List(Of String)
            Devices = New List(Of String)
        End Sub
    End Structure

    Public Structure AnswerInfo
        Dim AnswerTxt As String
        Dim AnswerVal As String
    End Structure

    Public Structure DataGroups
        Dim QnAInfo As Boolean
        Dim ParInfo As Boolean
        Dim ResInfo As Boolean
        Dim Scores As Boolean
        Dim IncludeHeaders As Boolean
    End Structure

    ''' <summary>
    ''' This is what is actually going to be exported to the file.
    ''' </summary>
    ''' <remarks>2.3.0.9</remarks>
    ''' <summary>ExportFormat.ScoreFormat: the score kinds of GetScore (1 percent, 2 grade, 3 point total).</summary>
    Public Enum EXValType
        _ValsPercent = 1
        _ValsGrade = 2
        _ValsTotal = 3
    End Enum

    ''' <summary>ExportFormat.CalculateType: 1 correct/incorrect (optCI), 2 point values (optPVALS).</summary>
    Public Enum CALCS
        Correct = 1
        Points = 2
    End Enum

    Public Structure ExportFormat
        'Group Data
        Dim Questions As Boolean 'Do we need to include Questions? 1
        Dim JustCorrect As Boolean 'Do we need to find the correct answers to the questions?
        Dim ShowAnswers As Boolean 'Do we need to show the answers along with the questions
        Dim Participants As Boolean 'Participant information 2
        Dim Responses As Boolean 'Group section for information 3
        Dim Scores As Boolean 'Grou information 4
        Dim IncludeHeaders As Boolean 'Should we include headers for the information we are exporting
        Dim HorizontalResults As Boolean 'Do we need to display the results horizintally or vertically
        Dim DelimiterFormat As Boolean ' Group section is this going to be a delimited value
        Dim Delimiter As String 'if so what delimiter should we use
        Dim Qualifier As String 'What Qualifier should we use
        Dim JoinDelimiter As String 'This could get complicated but we need a way to join multiple choice responses
        Dim ScoreFormat As Integer 'How data is going to be organized.. I know this is not what it is doing now but prior to TP 4000 version it was the format of the scores file.. one question per row etc
        Dim CalculateType As Integer 'How scores are going to be calculated
        Dim UseAlphaChars As Boolean
    End Structure

    Public Structure ExportInfo
        Dim QnALoaded As Boolean
        Dim PartLoaded As Boolean
        Dim ScoresLoaded As Boolean
    End Structure

    Public Structure ExportOrderInfo
        Dim Name As String
        Dim Index As Integer
    End Structure

    Public Structure GradingScale
        Dim Max As Integer
        Dim ALow As Integer
        Dim BLow As Integer
        Dim CLow As Integer
        Dim DLow As Integer
        Dim TotalPoints As Double
    End Structure

    Public Structure GroupPartTots
        Dim TotCorrect As Integer
        Dim Total As Integer
    End Structure

    ''' <summary>
    ''' This structure will contain all merged fields. If we need other fields for export this is where
    ''' they should be added.
    ''' </summary>
    ''' <remarks>2.2.3.0</remarks>
    Public Structure PartInfo
        Dim CTotal As Integer
        Dim Points As Double
        Dim Responses As String
        Dim Times As String
        Dim SearchValue As String
        Dim DeviceID As String
    End Structure

    Public Structure PartListFields
        Dim Pfields() As String
        Dim ID As String
        Dim SearchFieldValue As String
        Dim FirstName As String
        Dim LastName As String 'Participant data actual from file.
        Dim Attended As String
    End Structure

    Public Structure QuesComment
        Dim Question As String
        Dim Time As String
    End Structure


#End Region

End Module
End Namespace
