#Region "Imports"

Imports System.IO
Imports System.Xml
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports TurningPoint.TPSessionManagementOther

#End Region

#Region "Structures"
Namespace TurningPoint
Partial Public Class frmSessionMgmt
    Inherits System.Windows.Forms.Form

#Region "Global variables"

#End Region


#Region "Questions tab-Load Functions"

    ''' <summary>
    ''' Reads TPSession.xml from the current report folder into m_tQnA and lists every kept
    ''' question, checked, on the question tab. It returns False only when the file cannot be
    ''' loaded.
    ''' </summary>
    Private Function LoadQuestion() As Boolean
        Dim iCount As Integer
        Dim iAnsCount As Integer
        Dim iAnswerCount As Integer
        Dim iMNode As Integer
        Dim tPointNode, tQuestionNode, tAnswerNode, tResponseNode, tKeywordsNode As XmlElement
        Dim xmlDoc As New XmlDocument
        Dim sMyDoc, sSplit(), sValue As String
        Dim sTempPath As String = USERAPPDATA & "\Current Report"
        Dim tXMLDeviceID As XmlElement

        iAnswerCount = 0
        sMyDoc = USERAPPDATA & "\Current Report"

        'Does file exist
        Try
            ' The file is read before the loaded flag is checked, so a missing or unreadable
            ' session file returns False even after the questions were loaded once.
            xmlDoc.Load(sMyDoc & "\TPSession.xml")
        Catch xmlex As System.Exception
            Call TPMessageBox(DISPLAYTEXT.Item("CtlMod-ContSessionMsg"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Return False
        End Try

        'can't reload this stuff
        If m_tExInfo.QnALoaded = True Then
            Return True
        End If
        ' The flag is set before parsing, so later calls return True without re-reading the
        ' questions, even if this pass throws part way.
        m_tExInfo.QnALoaded = True
        'get max points
        tPointNode = xmlDoc.DocumentElement.SelectSingleNode("questions")
        ' Str puts a leading space before a non-negative number, so the box shows " 10" for 10.
        txtTotpoints.Text = Str(GetSessionMaxPoints(tPointNode))

        If Not tPointNode Is Nothing Then
            'start counter on questions node
            iMNode = 1

            ' Multiple choice branching slides get no m_tQnA entry, so iMNode counts only kept
            ' questions and can differ from the slide's position among the child nodes.
            For Each tQuestionNode In tPointNode.ChildNodes

                'Need to ignore Multiple Choice Branching slides
                If Not tQuestionNode.GetAttribute("type") = "M" Then

                    'redim array
                    ReDim Preserve m_tQnA(iMNode)
                    ' Entry 0 of m_tQnA is never filled. Questions occupy 1 to UBound, and
                    ' QuestionView item N-1 shows question N.
                    m_tQnA(iMNode).InitializeLists()
                    ' Vertical tabs are stripped and tabs turned into spaces so the question fits
                    ' on one list row.
                    m_tQnA(iMNode).Question = tQuestionNode.SelectSingleNode("text").InnerText.Replace(vbVerticalTab, "").Replace(vbVerticalTab, " ").Replace(vbTab, " ")
                    m_tQnA(iMNode).SlideType = tQuestionNode.GetAttribute("type")
                    If tQuestionNode.HasAttribute("zerobased") Then
                        ' CBool accepts "True", "False" or a number. Any other text throws here.
                        m_tQnA(iMNode).ZeroBased = CBool(tQuestionNode.GetAttribute("zerobased"))
                    Else
                        m_tQnA(iMNode).ZeroBased = False
                    End If

                    If tQuestionNode.GetAttribute("type") = "F" Then
                        'keywords holder
                        tKeywordsNode = tQuestionNode.SelectSingleNode("keywords")
                        sSplit = Split(tKeywordsNode.InnerText, ";")
                        sValue = tKeywordsNode.GetAttribute("value")
                        'responses holder
                        If tQuestionNode.HasAttribute("cvalue") Then
                            m_tQnA(iMNode).DefaultCorrect = tQuestionNode.GetAttribute("cvalue")
                        End If
                        If tQuestionNode.HasAttribute("ivalue") Then
                            m_tQnA(iMNode).DefaultIncorrect = tQuestionNode.GetAttribute("ivalue")
                        End If
                        ' Device IDs and response text are added in step so the same index links a
                        ' device to its answer. If a device ID repeats, IndexOf in LoadResponses
                        ' finds only the first one.
                        For Each tResponseNode In tQuestionNode.SelectSingleNode("responses")
                            If tResponseNode.Name = "response" Then
                                m_tQnA(iMNode).Devices.Add(tResponseNode.GetAttribute("id"))
                                m_tQnA(iMNode).Responses.Add(tResponseNode.InnerText)
                            End If
                        Next
                        ' Every keyword is one answer, and all of them share the value attribute
                        ' of the keywords node. "red;blue" gives AnswerCnt 2 and fills Answers(1)
                        ' and Answers(2). An empty keywords text still splits into one empty
                        ' keyword.
                        m_tQnA(iMNode).AnswerCnt = sSplit.Length                'use keywords length
                        ReDim Preserve m_tQnA(iMNode).Answers(m_tQnA(iMNode).AnswerCnt)
                    Else
                        tAnswerNode = tQuestionNode.SelectSingleNode("answers")
                        If Not tAnswerNode Is Nothing Then
                            m_tQnA(iMNode).AnswerCnt = CLng(tAnswerNode.GetAttribute("count"))
                        End If
                        ' Answers is used from index 1, so slot 0 is never filled.
                        ReDim Preserve m_tQnA(iMNode).Answers(m_tQnA(iMNode).AnswerCnt + 1)
                        iAnswerCount = m_tQnA(iMNode).AnswerCnt

                        If tQuestionNode.HasAttribute("cvalue") Then
                            m_tQnA(iMNode).DefaultCorrect = tQuestionNode.GetAttribute("cvalue")
                        End If
                        If tQuestionNode.HasAttribute("ivalue") Then
                            m_tQnA(iMNode).DefaultIncorrect = tQuestionNode.GetAttribute("ivalue")
                        End If
                        ' Same pairing as for "F" questions: Devices and Responses must stay the
                        ' same length and order.
                        For Each tResponseNode In tQuestionNode.SelectSingleNode("responses")
                            If tResponseNode.Name = "response" Then
                                tXMLDeviceID = tQuestionNode.SelectSingleNode("response")
                                m_tQnA(iMNode).Devices.Add(tResponseNode.GetAttribute("id"))
                                m_tQnA(iMNode).Responses.Add(tResponseNode.InnerText)
                            End If
                        Next
                    End If

                    'start counter on answer nodes
                    iAnsCount = 1

                    If tQuestionNode.GetAttribute("type") = "F" Then
                        For iCnt As Integer = 0 To UBound(sSplit)
                            m_tQnA(iMNode).Answers(iAnsCount).AnswerTxt = sSplit(iCnt)
                            m_tQnA(iMNode).Answers(iAnsCount).AnswerVal = sValue
                            iAnsCount = iAnsCount + 1
                        Next
                        'multiple choice
                    Else
                        If (Not tQuestionNode.SelectSingleNode("answers") Is Nothing) Then
                            For Each tAnswerNode In tQuestionNode.SelectSingleNode("answers")
                                m_tQnA(iMNode).Answers(iAnsCount).AnswerTxt = tAnswerNode.SelectSingleNode("text").InnerText
                                m_tQnA(iMNode).Answers(iAnsCount).AnswerVal = tAnswerNode.GetAttribute("value")
                                iAnsCount = iAnsCount + 1
                            Next
                        End If
                    End If
                    iMNode = iMNode + 1
                End If
            Next

            QuestionView.Items.Clear()
            QuestionView.Visible = False
            For iCount = 1 To UBound(m_tQnA)
                QuestionView.Items.Add(iCount & ".  " & m_tQnA(iCount).Question)
                ' Tag holds the m_tQnA index, which starts at 1. LoadBonusView relies on the item
                ' order matching m_tQnA and uses position plus one.
                QuestionView.Items(iCount - 1).Tag = iCount
                QuestionView.Items(iCount - 1).Checked = True
            Next
            QuestionView.Refresh()
            QuestionView.Visible = True

        End If

        Return True

    End Function


    '**********************************************************************
    ' FUNCTION:LoadPartInfo
    ' PURPOSE: Load Participant information
    ' INPUT:
    ' RETURN:
    ' NOTES:
    '**********************************************************************
    Private Function LoadPartInfo() As Boolean
        'can't reload this stuff
        If m_tExInfo.PartLoaded = True Then
            Return True
        End If

        Dim iPartCount As Integer                       'Represents current participant
        Dim iCount As Integer                           'Represents current column
        Dim sTempPath As String = USERAPPDATA & "\Current Report"
        Dim xmlDoc As New XmlDocument

        'Does file exist
        Try
            xmlDoc.Load(sTempPath & "\TPSession.xml")
        Catch xmlex As Exception
            Call TPMessageBox(xmlex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Return False
        End Try

        If Not xmlDoc Is Nothing Then
            ' This is set before the list is filled, so later calls skip loading even if
            ' FillPartInfo fails.
            m_tExInfo.PartLoaded = True
            'load the info from the xml file
            m_tCurPartList.Clear()
            Cursor.Current = Cursors.WaitCursor
            'fill the participant info--does pdb bring down invisible also 
            Call FillPartInfo(m_tCurPartList, xmlDoc, False)
            Cursor.Current = Cursors.Default
            'begin to dynamically create Participant info as last column
            '***Tag contains column number, not device id
            Partview.Items.Clear()
            ' Hiding the list and calling BeginUpdate keep it from repainting after every added
            ' field.
            Partview.Visible = False
            Partview.BeginUpdate()

            'LOOP to paint all Participant info
            For iPartCount = 0 To m_tCurPartList.HeaderIndex.Count - 1
                Partview.Items.Add(m_tCurPartList.HeaderIndex.Item(iPartCount))
                'populate tag, if user wants to de-select all fields, if scheme is none, then all checks
                Partview.Items(iPartCount).Tag = iPartCount
                ' A scheme of "none" checks every field. Otherwise only fields whose text matches
                ' a saved checked field name are checked, and the rest stay unchecked.
                If m_sCurScheme = "none" Then
                    Partview.Items(iPartCount).Checked = True
                ElseIf Not m_bPartCheckedFields Is Nothing Then
                    For iCount = 0 To UBound(m_bPartCheckedFields)
                        If Partview.Items(iPartCount).Text = m_bPartCheckedFields(iCount) Then
                            Partview.Items(iPartCount).Checked = True
                        End If
                    Next
                End If
            Next
            Partview.Visible = True
            Partview.EndUpdate()

        End If
        xmlDoc = Nothing
    End Function

    '**********************************************************************
    ' FUNCTION:LoadResponses
    ' PURPOSE:Fills "Results" tab with responses and participant info if stored on device
    '         May also sort responses by participant serial number and/or participant ID
    ' INPUT:
    ' RETURN:
    ' NOTES:
    '**********************************************************************
    Private Function LoadResponses() As Boolean
        Dim iQCount As Long                                          'Represents current question on device
        Dim iPartCount As Long                                       'Represents current participant
        Dim iDeviceIndex As Integer
        Dim iRspNum As Long
        Dim sResponse As String
        Dim sTemp As String
        Dim sResp(32, 1) As Long
        Dim iCount As Long

        For iQCount = 1 To UBound(m_tQnA)
            sTemp = ""
            m_tResponses.HasResponses = True
            ' Each pass appends one "value;" segment per participant, in m_tQnA order. Responses
            ' is only appended to here, so a second run without clearing it adds a second set of
            ' segments after the first.
            For iPartCount = 0 To UBound(m_tResponses.PartResps)
                'should oply check devices that responded to the current question
                Select Case m_tQnA(iQCount).SlideType

                    Case "E", "F"
                        ' Devices and Responses are filled in step in LoadQuestion, so the
                        ' position of the device ID in Devices is also the position of its answer
                        ' text. A result of -1 means the device did not answer, and the segment
                        ' becomes "-".
                        iDeviceIndex = m_tQnA(iQCount).Devices.IndexOf(m_tResponses.PartResps(iPartCount).DeviceID)
                        If iDeviceIndex >= 0 Then
                            m_tResponses.PartResps(iPartCount).Responses = m_tResponses.PartResps(iPartCount).Responses & m_tQnA(iQCount).Responses.Item(iDeviceIndex) & ";"
                        Else
                            m_tResponses.PartResps(iPartCount).Responses = m_tResponses.PartResps(iPartCount).Responses & "-;"
                        End If

                    Case "M"            'do nothing with multiple choice
                        m_tResponses.PartResps(iPartCount).Responses = m_tResponses.PartResps(iPartCount).Responses & "-;"

                    Case Else                   'for p,t,r,c,n,s
                        iDeviceIndex = m_tQnA(iQCount).Devices.IndexOf(m_tResponses.PartResps(iPartCount).DeviceID)
                        If iDeviceIndex >= 0 Then
                            'program used to break if there was maybe 20 percent or less
                            'of characters that weren't numbers
                            sResponse = IIf(m_tQnA(iQCount).Responses.Item(iDeviceIndex).Length > 1, ReverseString(m_tQnA(iQCount).Responses.Item(iDeviceIndex)), m_tQnA(iQCount).Responses.Item(iDeviceIndex))
                            ' sResponse was reversed above when longer than one character, so a
                            ' stored "312" is handled as "213". A single character is used as
                            ' stored.
                            If IsNumeric(sResponse) Then
                                'most responses are single digit answers
                                If Len(sResponse) = 1 Then
                                    iRspNum = sResponse

                                    ' On a question that is not zero-based, a 0 key press stands
                                    ' for answer 10, so "0" is written as "10;".
                                    If m_tQnA(iQCount).ZeroBased = False AndAlso iRspNum = 0 Then
                                        iRspNum = 10
                                    End If

                                    m_tResponses.PartResps(iPartCount).Responses = m_tResponses.PartResps(iPartCount).Responses & iRspNum & ";"

                                    'working with multiples
                                Else
                                    'set temp to nothing for new question
                                    sTemp = ""
                                    ' Each digit becomes its own answer number, joined by commas.
                                    ' On a question that is not zero-based, a stored "103" is
                                    ' reversed to "301" and written as "3,10,1;".
                                    For iRspNum = 1 To Len(sResponse)
                                        iCount = Val(Mid(sResponse, iRspNum, 1))

                                        'If instructor set question to be unscored, this could cause code to break
                                        If m_tQnA(iQCount).ZeroBased = False AndAlso iCount = 0 Then
                                            iCount = 10
                                        End If

                                        sTemp = sTemp & iCount & ","
                                    Next
                                    'loop feeds extra comma, so take if off with substring
                                    sTemp = sTemp.Substring(0, sTemp.Length - 1)
                                    'length may be greater than 1, so you need to loop through string
                                    m_tResponses.PartResps(iPartCount).Responses = m_tResponses.PartResps(iPartCount).Responses & sTemp & ";"
                                End If

                            Else
                                m_tResponses.PartResps(iPartCount).Responses = m_tResponses.PartResps(iPartCount).Responses & "-;"
                            End If
                            'didn't respond to question
                        Else
                            m_tResponses.PartResps(iPartCount).Responses = m_tResponses.PartResps(iPartCount).Responses & "-;"
                        End If

                        'end select
                End Select

            Next

        Next
        Return True
    End Function


    '**********************************************************************
    ' METHOD:ReverseString
    ' PURPOSE: Returns responses with digits reversed
    ' INPUT:
    ' RETURN:
    ' NOTES:
    '**********************************************************************
    Public Function ReverseString(ByVal targetString As String) _
    As String
        Dim arrayOfChars() As Char

        ' An empty string comes back empty. Characters are reversed one UTF-16 unit at a time.
        arrayOfChars = targetString.ToCharArray()
        Array.Reverse(arrayOfChars)
        Return New String(arrayOfChars)

    End Function

    '**********************************************************************
    ' FUNCTION:LoadBonusView
    ' PURPOSE: Displays score scheme if enabled
    ' INPUT:
    ' RETURN:
    ' NOTES:
    '**********************************************************************
    Private Sub LoadBonusView()
        Dim iBonusCount As Integer                      'Represents bonus question currently setting
        Dim iCount As Integer                           'Represents current question
        Dim iAnsCount As Integer
        Dim bHasBonus As Boolean

        iBonusCount = 0
        m_tExInfo.ScoresLoaded = True
        Bonusview.Items.Clear()
        Bonusview.Visible = False


        ' Only questions checked on the question list are offered.
        For iCount = 0 To QuestionView.Items.Count - 1

            If QuestionView.Items(iCount).Checked = True Then
                bHasBonus = False

                ' A question counts as scored when any of its answers has a non-empty value.
                For iAnsCount = 1 To m_tQnA(iCount + 1).AnswerCnt
                    If Not (m_tQnA(iCount + 1).Answers(iAnsCount).AnswerVal = "") Then
                        bHasBonus = True
                        Exit For
                    End If
                Next

                If bHasBonus = True Then
                    Bonusview.Items.Add(iCount + 1 & ".  " & m_tQnA(iCount + 1).Question, 14)
                    ' iBonusCount tracks the Bonusview position, which falls behind iCount
                    ' whenever a checked question has no scored answers. Tag keeps the m_tQnA
                    ' index.
                    Bonusview.Items.Item(iBonusCount).Tag = iCount + 1
                    ' Scored questions are listed unchecked, so none is selected until the user
                    ' picks it.
                    Bonusview.Items.Item(iBonusCount).Checked = False

                    iBonusCount = iBonusCount + 1
                End If

            End If

        Next

        Bonusview.Refresh()
        Bonusview.Visible = True

    End Sub

#End Region

#Region "Results Tab: Export Functions"


    '*********************************************************************
    ' FUNCTION:FillResults
    ' PURPOSE:Fills results
    ' INPUT: N/A
    ' RETURN:
    ' NOTES:
    '**********************************************************************
    Public Sub FillResults()
        Dim iPartCount As Integer                   'Represents current participant
        Dim iQuestCount As Integer                  'Represents current question
        Dim sSplit(), sTempstr As String

        ' Without loaded data nothing is cleared or redrawn, and the grid keeps its last contents.
        If m_bDataLoaded = True Then
            Cursor.Current = Cursors.WaitCursor
            ' DoEvents lets the wait cursor show before the long fill.
            Application.DoEvents()

            ResultsView.Visible = False
            ResultsView.Items.Clear()
            ResultsView.Columns.Clear()
            ' Columns are rebuilt on every call because the layout switches between one row per
            ' participant and one row per question.
            ResultsView.BeginUpdate()

            'populate list box fields from Participant Info 
            If optVertical.Checked = True Then

                ResultsView.Columns.Add(DISPLAYTEXT.Item("FieldDevID"), 130, HorizontalAlignment.Left)
                'Horizontal is default
                For iQuestCount = 1 To UBound(m_tQnA)
                    ResultsView.Columns.Add(DISPLAYTEXT.Item("Ques") & " " & iQuestCount, 80, HorizontalAlignment.Left)
                Next
                'Runs loop to fill Devices that responded
                If Not m_tCurPartList.Participant Is Nothing Then
                    ' Only participants at indices 0 to 99 reach the grid. The rest stay loaded
                    ' but are not shown.
                    For iPartCount = 0 To UBound(m_tCurPartList.Participant, 1)
                        'hard coded limit on the amount of responses that displays in results
                        If iPartCount = 100 Then
                            Exit For
                        End If
                        'does device contain responses as xml file to be read gets loaded here
                        If Not m_tResponses.PartResps Is Nothing AndAlso Not m_tResponses.PartResps(iPartCount).Responses = "" Then
                            'Adds Device ID first column
                            ResultsView.Items.Add(m_tResponses.PartResps(iPartCount).DeviceID)
                            'sSplit now holds array of responses
                            sSplit = Split(m_tResponses.PartResps(iPartCount).Responses, ";")
                            'Runs loop to fill columns with responses
                            'Loop is connected to current Device Row
                            For iQuestCount = 0 To UBound(m_tQnA) - 1
                                ' A participant with fewer segments than questions makes
                                ' sSplit(iQuestCount) throw. The empty Catch drops that cell, and
                                ' the row simply ends early.
                                Try
                                    'multi select puts an indicator there to tell if the person answers blank or if there are multiple answers
                                    'on restore, need to convert it back to "¤" for semicolon, and "§" for comma for it to work.
                                    sSplit(iQuestCount) = Replace(sSplit(iQuestCount), "¤", ";")
                                    sSplit(iQuestCount) = Replace(sSplit(iQuestCount), "§", ",")
                                    sSplit(iQuestCount) = Replace(sSplit(iQuestCount), "¬", "/")
                                    'sometimes the data was encoded in a different way as we stored properties elsewhere
                                    sSplit(iQuestCount) = Replace(sSplit(iQuestCount), "|smicln|", ";")
                                    sSplit(iQuestCount) = Replace(sSplit(iQuestCount), "|cma|", ",")
                                    sSplit(iQuestCount) = Replace(sSplit(iQuestCount), "|slsh|", "/")

                                    ResultsView.Items(ResultsView.Items.Count - 1).SubItems.Add(sSplit(iQuestCount))
                                Catch ex As Exception

                                End Try
                            Next
                        End If

                    Next

                End If

            Else

                'populate list box fields from Participant Info 
                ResultsView.Columns.Add(DISPLAYTEXT.Item("Ques+"), 130, HorizontalAlignment.Left)
                'Runs loop to fill columns with responses with participant info

                If Not m_tCurPartList.Participant Is Nothing Then
                    For iPartCount = 0 To UBound(m_tCurPartList.Participant, 1)
                        'Only display results for first 100 participants
                        If iPartCount = 100 Then
                            Exit For
                        End If

                        ' The same filter is used here and when filling cells below, so each
                        ' participant's column lines up with the sub-items added for it.
                        If Not m_tResponses.PartResps Is Nothing AndAlso Not m_tResponses.PartResps(iPartCount).Responses = "" Then
                            ResultsView.Columns.Add(m_tResponses.PartResps(iPartCount).DeviceID, 45, HorizontalAlignment.Left)
                        End If
                    Next
                End If

                For iQuestCount = 1 To UBound(m_tQnA)
                    ResultsView.Items.Add(DISPLAYTEXT.Item("Ques") & " " & iQuestCount, 12)
                Next


                If Not m_tCurPartList.Participant Is Nothing Then
                    'Runs loop to fill Devices that responded
                    For iPartCount = 0 To UBound(m_tCurPartList.Participant, 1)
                        'Only display results for first 100 participants
                        If iPartCount = 100 Then
                            Exit For
                        End If

                        'sSplit now holds array of responses
                        If Not m_tResponses.PartResps Is Nothing AndAlso Not m_tResponses.PartResps(iPartCount).Responses = "" Then
                            ' Rows here are questions, so sub-item N of each row belongs to the
                            ' Nth participant column added above.
                            sSplit = Split(m_tResponses.PartResps(iPartCount).Responses, ";")
                            'Runs loop to fill columns with responses
                            'Loop is connected to current Device Row
                            For iQuestCount = 0 To ResultsView.Items.Count - 1
                                Try

                                    ' The split on ";" has already happened, so restoring ";" here
                                    ' cannot break one cell into two. The markers must stay
                                    ' encoded in the stored string for the segments to line up
                                    ' with questions.
                                    sSplit(iQuestCount) = Replace(sSplit(iQuestCount), "¤", ";")
                                    sSplit(iQuestCount) = Replace(sSplit(iQuestCount), "§", ",")
                                    sSplit(iQuestCount) = Replace(sSplit(iQuestCount), "¬", "/")

                                    sSplit(iQuestCount) = Replace(sSplit(iQuestCount), "|smicln|", ";")
                                    sSplit(iQuestCount) = Replace(sSplit(iQuestCount), "|cma|", ",")
                                    sSplit(iQuestCount) = Replace(sSplit(iQuestCount), "|slsh|", "/")

                                    ResultsView.Items(iQuestCount).SubItems.Add(sSplit(iQuestCount))
                                Catch ex As Exception

                                End Try
                            Next
                        End If
                    Next
                End If
            End If

            Cursor.Current = Cursors.Default
            ResultsView.EndUpdate()
            ResultsView.Visible = True
            Application.DoEvents()
        Else
            Exit Sub
        End If
    End Sub

#End Region

#Region "Control functions"

    Private Sub frmSessionMgmt_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

    End Sub

#End Region


End Class
End Namespace
#End Region
