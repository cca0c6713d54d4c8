' Turns raw voter responses into tab-separated chart strings stored as PowerPoint slide tags,
' merges those strings from linked question slides into one multi-row value, and opens, pauses or
' closes the countdown form. All three routines work through module-level objects: PPApp,
' m_oSettings, m_oData, m_oResponseDevices, m_oKeySim, m_oCurShowSlideInfo and m_ofrmCountdown.
' BuildChartStrings writes the ChartStringStd, ChartStringRev, ChartStringStdPer and
' ChartStringRevPer tags. GetLinkChartStrings reads those same tags back from other slides, but
' only when a slide's ResponsesGathered tag is "True". Option Strict Off lets tag strings convert
' implicitly to numbers, enums and Booleans below.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports TurningPoint.TPPresentationSettings
Imports ppExtnWrapper = ContextTaskPaneWrapper.ppExtnWrapper
Imports Microsoft.Office.Interop
Imports System.Timers
Imports System.Reflection
Imports QPData
Imports TurningPoint.FileIO.CSV

Namespace TurningPoint
Partial Module ControlModule

    'When no other files are open, these are the toolbar objects 

    'Declare new objects with classes that contain events, use the WithEvents keyword

    'Instance of the TPSlideInfo class that holds info for the currently selected slide


    Public Function GetLinkChartStrings(ByRef CurSlide As PowerPoint.Slide, ByVal ChartType As TurningPoint.Charts.TPChartType, ByVal Format As String, ByVal Value As String) As String


        ' DICT maps each question slide's SlideGUID to its slide index. Slides with an empty GUID
        ' are left out, and when two slides share a GUID the earlier slide wins.
        Dim DICT As New Hashtable
        Dim intOtherSlide As Integer
        Dim strLinks() As String

        For i As Integer = 1 To PPApp.ActivePresentation.Slides.Count
            If PPApp.ActivePresentation.Slides.Item(i).Tags.Item("SlideGUID") <> "" AndAlso PPApp.ActivePresentation.Slides.Item(i).Tags.Item("SlideType") = "Q" Then
                If Not DICT.ContainsKey(PPApp.ActivePresentation.Slides.Item(i).Tags.Item("SlideGUID")) Then
                    DICT.Add(PPApp.ActivePresentation.Slides.Item(i).Tags.Item("SlideGUID"), PPApp.ActivePresentation.Slides.Item(i).SlideIndex)
                End If
            End If
        Next

        ' Each link is a GUID. A GUID that matches no question slide adds nothing at all, while a
        ' matched slide always adds exactly one row.
        strLinks = Split(CurSlide.Tags.Item("ComparativeLinks"), m_oSettings.DEL1)
        For i As Integer = 0 To UBound(strLinks)
            If DICT.ContainsKey(strLinks(i)) Then
                intOtherSlide = CType(DICT(strLinks(i)), Integer)
                ' A linked slide whose ResponsesGathered tag is empty or not "True" still gets an
                ' empty row, so row positions keep following the link order.
                If PPApp.ActivePresentation.Slides.Item(intOtherSlide).Tags.Item("ResponsesGathered") <> "" Then
                    If PPApp.ActivePresentation.Slides.Item(intOtherSlide).Tags.Item("ResponsesGathered") = "True" Then
                        ' Format "0" selects raw counts and any other value selects fractions.
                        ' Horizontal and Offset charts take the reversed strings, the others take
                        ' the standard order.
                        Select Case Format
                            Case "0" : If ChartType = Charts.TPChartType.Horizontal Or ChartType = Charts.TPChartType.Offset Then
                                    Value = Value & vbNewLine & PPApp.ActivePresentation.Slides.Item(intOtherSlide).Tags.Item("ChartStringRev")
                                Else
                                    Value = Value & vbNewLine & PPApp.ActivePresentation.Slides.Item(intOtherSlide).Tags.Item("ChartStringStd")
                                End If
                            Case Else : If ChartType = Charts.TPChartType.Horizontal Or ChartType = Charts.TPChartType.Offset Then
                                    Value = Value & vbNewLine & PPApp.ActivePresentation.Slides.Item(intOtherSlide).Tags.Item("ChartStringRevPer")
                                Else
                                    Value = Value & vbNewLine & PPApp.ActivePresentation.Slides.Item(intOtherSlide).Tags.Item("ChartStringStdPer")

                                End If
                        End Select
                    Else
                        Value = Value & vbNewLine
                    End If
                Else
                    Value = Value & vbNewLine
                End If
            End If
        Next
        ' Value is passed ByVal, so the caller only sees the result through the return. For
        ' example, input "A" with two gathered links returns "A", newline, first row, newline,
        ' second row.
        Return Value

    End Function

    ''' <summary>
    ''' Responses holds one semicolon-separated field per device, matched to
    ''' m_oResponseDevices.DeviceData.DeviceIDs by position. Each character of a field is one
    ''' single-digit answer, and tmpResponses has AnswerCount+1 slots indexed directly by that
    ''' digit.
    ''' </summary>
    Private Sub BuildChartStrings(ByRef CurSlide As Microsoft.Office.Interop.PowerPoint.Slide, ByVal Responses As String, ByVal StartTime As Long, ByVal EndTime As Long, ByVal AnswerCount As Integer)

        'Procedure splits a string containing voter responses, increments resonse counts by response, calls ChartStringBuilder with the results, then posts the chart string
        'to the response slide using tags.  It also sorts the voter responses into a string for data export into Powerpoint
        Dim tmpResponses(AnswerCount) As Integer
        Dim intIndex As Integer
        Dim intVoterResponse As Integer
        Dim strUserFields() As String
        Dim curDeviceGrp As Integer
        Dim responseCnt As Integer
        Dim intPRFactor As Integer
        Dim tmpDeviceCount As Integer
        Dim VoteSpeed As Double
        'could add parameter to pass ID value for RankID, but not needed right now
        Dim temp() As String
        Dim ChartStringStd As String
        Dim ChartStringRev As String
        Dim ChartStringStdPer As String
        Dim ChartStringRevPer As String
        Dim IsPromptQuestion As Boolean = False
        Dim IsPriorityQuestion As Boolean = False
        Dim IsWeightQuestion As Boolean = False
        Dim tmpDeviceIdx As Integer
        Dim intResponseNum As Integer
        Dim strGroupCodes() As String

        If Not (CurSlide Is Nothing) Then
            If CurSlide.Tags.Item("TeamAssign") = "True" Then
                Try
                    If Val(PPApp.Version) > 11 Then
                        ' Each paragraph of the TPAnswers shape is one group code, in answer
                        ' order. The paragraph separator depends on the PowerPoint version, as the
                        ' two branches show. If the shape lookup throws, IsPromptQuestion stays
                        ' False and no team grouping happens.
                        strGroupCodes = Split(CurSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Text, vbCr) 'Get the group codes...
                    Else
                        strGroupCodes = Split(CurSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Text, vbCrLf)

                    End If
                    IsPromptQuestion = True
                    For i = 0 To UBound(strGroupCodes)
                        If Not m_oData.m_oGroupInfo.Contains(strGroupCodes(i)) Then
                            m_oData.m_oGroupInfo.AddGroup(strGroupCodes(i), True)
                        End If
                    Next
                Catch ex As Exception

                End Try

            End If
        End If

        If m_oCurShowSlideInfo.SpeedScoring Then
            VoteSpeed = EndTime - StartTime
        End If

        If Not (CurSlide Is Nothing) Then
            If CurSlide.Tags.Item("PriorityRanking") = "True" Then
                IsPriorityQuestion = True
            End If
        End If

        ' temp holds one weight per ranking position. Its entries are strings that are parsed with
        ' Val only when a priority question is tallied.
        If Not (CurSlide Is Nothing) AndAlso CurSlide.Tags.Item("ResponseWeight") <> "" Then
            'we need to pseudo-response this value to the number of responders.
            temp = Split(CurSlide.Tags.Item("ResponseWeight"), ",")

        Else
            'this is the fix for the old way.
            ReDim temp(9)
            temp(0) = m_oSettings.PresentationSettings.PRResponse1
            temp(1) = m_oSettings.PresentationSettings.PRResponse2
            temp(2) = m_oSettings.PresentationSettings.PRResponse3
            temp(3) = m_oSettings.PresentationSettings.PRResponse4
            temp(4) = m_oSettings.PresentationSettings.PRResponse5
            temp(5) = m_oSettings.PresentationSettings.PRResponse6
            temp(6) = m_oSettings.PresentationSettings.PRResponse7
            temp(7) = m_oSettings.PresentationSettings.PRResponse8
            temp(8) = m_oSettings.PresentationSettings.PRResponse9
            temp(9) = m_oSettings.PresentationSettings.PRResponse10
        End If
        ' tmpDeviceCount collects the extra weight beyond one per vote, for use by the device
        ' divisor later. The tally loop stops one short of the last split element, so "3;12;"
        ' counts the fields "3" and "12". Non-numeric fields, including empty ones, are skipped.
        tmpDeviceCount = 0
        ' determine if the user has selected a PRExpression
        If m_oData.m_oCurrentParticipantList.HasParticipants Then
            ' IndexOf returns -1 when there is no "Voting Weight" column, and every device then
            ' counts with weight 1.
            intPRFactor = m_oData.m_oCurrentParticipantList.HeaderIndex.IndexOf("Voting Weight")
        End If

        'Put voter response info into an array for easier handling
        strUserFields = Split(Responses, ";")

        'Count the number of each response
        For intIndex = 0 To UBound(strUserFields) - 1

            ' determine the number of responses by multiplying each vote by the VW factor
            If IsNumeric(strUserFields(intIndex)) Then
                'voter responses that come in fixed width.
                If m_oData.m_oCurrentParticipantList.HasParticipants Then
                    ' A field position beyond the known device list has no device ID, so it falls
                    ' back to weight 1.
                    If intIndex >= m_oResponseDevices.DeviceData.DeviceIDs.Count Then
                        tmpDeviceIdx = -1
                    Else
                        tmpDeviceIdx = m_oData.m_oCurrentParticipantList.DeviceIDs.IndexOf(m_oResponseDevices.DeviceData.DeviceIDs(intIndex))
                    End If
                    If tmpDeviceIdx <> -1 And intPRFactor <> -1 Then

                        'check to make sure the value exists
                        curDeviceGrp = Val(m_oData.m_oCurrentParticipantList.GetParticipantInfo(tmpDeviceIdx).UserFields(intPRFactor))
                        ' Val gives 0 for an empty or non-numeric user field, so this clamp keeps
                        ' every vote worth at least 1.
                        If curDeviceGrp < 1 Then curDeviceGrp = 1

                    Else
                        curDeviceGrp = 1
                    End If
                Else
                    curDeviceGrp = 1
                End If

                For idx = 1 To Len(strUserFields(intIndex))
                    intVoterResponse = CInt(Val(Mid(strUserFields(intIndex), idx, 1)))

                    ' With weight 3 and field "2", tmpResponses(2) and responseCnt each rise by 3,
                    ' and tmpDeviceCount rises by 2.
                    tmpResponses(intVoterResponse) = tmpResponses(intVoterResponse) + curDeviceGrp

                    responseCnt = responseCnt + curDeviceGrp

                    'increment this total PRFactor-1 multiple times.
                    tmpDeviceCount = tmpDeviceCount + (curDeviceGrp - 1)

                    ' The first digit of a field takes temp(Length-1) and the last digit takes
                    ' temp(0). With ResponseWeight "1,2" and field "31", answer 3 gains an extra
                    ' (2-1)*weight, while answer 1 gains nothing extra.
                    If IsPriorityQuestion Then
                        ' only modifies the responses if its a priority ranking question.
                        tmpResponses(intVoterResponse) = CInt(tmpResponses(intVoterResponse) + ((Val(temp(strUserFields(intIndex).Length - idx)) - 1) * curDeviceGrp))
                        responseCnt = CInt(responseCnt + ((Val(temp(strUserFields(intIndex).Length - idx)) - 1) * curDeviceGrp))

                        ' Unlike the two lines above, this extra is not multiplied by
                        ' curDeviceGrp.
                        tmpDeviceCount = CInt(tmpDeviceCount + (Val(temp(strUserFields(intIndex).Length - idx)) - 1))
                    End If
                    If IsPromptQuestion Then
                        ' When answers are one-based, key 1 maps to group code 0 and key 9 to
                        ' group code 8, while key 0 maps to group code 9. The tally above has
                        ' already used the unmapped digit.
                        If m_oCurShowSlideInfo.ZeroBased = False Then
                            If intVoterResponse = 0 Then
                                intVoterResponse = 10
                            End If
                            intVoterResponse -= 1
                        End If
                        'put the voter in the group.
                        Dim index As Integer = Array.IndexOf(m_oData.m_oGroupInfo.GroupIndex, strGroupCodes(intVoterResponse))
                        ' A device joins each group once. The first member marks the group as
                        ' having responders and raises TeamsCount. Points and time get a zero
                        ' entry on every join, so they stay the same length as the member list.
                        If Not m_oData.m_oGroupInfo.Groups(index).Contains(m_oResponseDevices.DeviceData.DeviceIDs(intIndex)) Then
                            If m_oData.m_oGroupInfo.Groups(index).Count = 0 Then
                                m_oData.m_oGroupInfo.GroupHasResponders(index) = True
                                m_oData.m_oGroupInfo.TeamsCount += 1
                            End If
                            m_oData.m_oGroupInfo.Groups(index).Add(m_oResponseDevices.DeviceData.DeviceIDs(intIndex))
                            m_oData.m_oGroupInfo.ParticipantTotalPoints(index).Add(0)
                            m_oData.m_oGroupInfo.ParticipantTotalTime(index).Add(0)
                        End If
                    End If
                Next
            End If
            intResponseNum = intResponseNum + 1
        Next

        If Not (CurSlide Is Nothing) Then


            Dim NumResponses As Integer = m_oSettings.PresentationSettings.NumResponses
            If CurSlide.Tags.Item("NumResponses") <> "" Then
                NumResponses = Val(CurSlide.Tags.Item("NumResponses"))
            End If

            ' NumResponses above 1 means a voter may pick several answers, so the divisor choice
            ' matters. A slide tag overrides the presentation setting.
            If NumResponses > 1 Then
                Dim PRDivisor As TPMultiRespDivisor = m_oSettings.PresentationSettings.MultiRespDivisor
                If CurSlide.Tags.Item("MultiRespDivisor") <> "" Then
                    PRDivisor = CInt(Val(CurSlide.Tags.Item("MultiRespDivisor")))
                End If

                If PRDivisor = TPMultiRespDivisor.Devices Then
                    'divide by number of devices instead of number of responses 
                    'this part is always dependent on the device
                    If m_oToolBarMenus.InputSourceIndex = 1 Then
                        ' The Devices divisor switches percentages from total picks to responding
                        ' devices, plus the weighted extras. The count comes from the response
                        ' devices when InputSourceIndex is 1 and from the key simulator otherwise.
                        responseCnt = m_oResponseDevices.ResponseCount + tmpDeviceCount
                    Else
                        responseCnt = m_oKeySim.ResponseCount + tmpDeviceCount
                    End If
                End If
            End If

            ' Zero-based answers use slots 0 to AnswerCount-1. The reversed string reads the same
            ' slots from the end.
            If m_oCurShowSlideInfo.ZeroBased = True Then
                For intIndex = 0 To AnswerCount - 1

                    ChartStringStd = ChartStringStd & vbTab & tmpResponses(intIndex)
                    ChartStringRev = ChartStringRev & vbTab & tmpResponses(AnswerCount - intIndex - 1)
                    If responseCnt > 0 Then
                        ChartStringStdPer = ChartStringStdPer & vbTab & CStr(tmpResponses(intIndex) / responseCnt)
                        ChartStringRevPer = ChartStringRevPer & vbTab & CStr(tmpResponses(AnswerCount - intIndex - 1) / responseCnt)
                    Else
                        ChartStringStdPer = ChartStringStdPer & vbTab & "0"
                        ChartStringRevPer = ChartStringRevPer & vbTab & "0"
                    End If
                Next
            Else
                'fix for old data.
                If UBound(tmpResponses) > 9 Then
                    ' With one-based answers, key 0 stands for answer 10, so its count is copied
                    ' into slot 10 before slots 1 to AnswerCount are read.
                    tmpResponses(10) = tmpResponses(0)
                End If
                ' With AnswerCount 3, counts 5, 2, 1 and responseCnt 8, Std is 5,2,1, Rev is 1,2,5
                ' and StdPer is 0.625,0.25,0.125, each value led by a tab.
                For intIndex = 1 To AnswerCount
                    ChartStringStd = ChartStringStd & vbTab & tmpResponses(intIndex)
                    ChartStringRev = ChartStringRev & vbTab & tmpResponses(AnswerCount - intIndex + 1)
                    If responseCnt > 0 Then
                        ChartStringStdPer = ChartStringStdPer & vbTab & CStr(tmpResponses(intIndex) / responseCnt)
                        ChartStringRevPer = ChartStringRevPer & vbTab & CStr(tmpResponses(AnswerCount - intIndex + 1) / responseCnt)
                    Else
                        ChartStringStdPer = ChartStringStdPer & vbTab & "0"
                        ChartStringRevPer = ChartStringRevPer & vbTab & "0"
                    End If
                Next
            End If

            ' These tags are what GetLinkChartStrings later reads from linked slides.
            CurSlide.Tags.Add("ResponseCount", responseCnt.ToString)
            CurSlide.Tags.Add("Sliced", "False")
            CurSlide.Tags.Add("Responses", Responses)
            ' Every value was appended with a leading tab, so Substring(1) drops only the first
            ' one.
            CurSlide.Tags.Add("ChartStringStd", ChartStringStd.Substring(1))
            CurSlide.Tags.Add("ChartStringRev", ChartStringRev.Substring(1))
            CurSlide.Tags.Add("ChartStringStdPer", ChartStringStdPer.Substring(1))
            CurSlide.Tags.Add("ChartStringRevPer", ChartStringRevPer.Substring(1))
            If CurSlide.Tags.Item("RankId") <> "" Then

                Dim tmpS() As String
                ' RankId holds the ranking ID, then DEL1, then the ranking type. Type "1" is a
                ' single item, and any other type is handled as a two-paired item.
                tmpS = Split(CurSlide.Tags.Item("RankId"), m_oSettings.DEL1)
                If tmpS(1) = "1" Then

                    m_oData.AddRankingItem(ChartStringStd.Substring(1), tmpS(0), Val(tmpS(1)), Val(CurSlide.Tags.Item("RankItemNum")), CurSlide.Tags.Item("RankItemText"), Val(CurSlide.Tags.Item("AxisLetter")), 0, "", False)
                Else 'two-paired
                    Dim tmpNoPref As Boolean = False
                    If CurSlide.Tags.Item("NoPreference") <> "" Then
                        ' Option Strict Off converts the tag text "True" or "False" to Boolean
                        ' here.
                        tmpNoPref = CurSlide.Tags.Item("NoPreference")
                    End If

                    m_oData.AddRankingItem(ChartStringStd.Substring(1), tmpS(0), Val(tmpS(1)), Val(CurSlide.Tags.Item("OnePairedNum")), CurSlide.Tags.Item("OnePairedText"), Val(CurSlide.Tags.Item("AxisLetter")), Val(CurSlide.Tags.Item("TwoPairedNum")), CurSlide.Tags.Item("TwoPairedText"), tmpNoPref)

                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' ToggleCountdown has three outcomes. With no form it opens one, with a form and PauseMode it
    ''' flips the paused state, and otherwise it closes the form.
    ''' </summary>
    Public Sub ToggleCountdown(ByRef oSlide As PowerPoint.Slide, Optional ByVal PauseMode As Boolean = False)
        If m_ofrmCountdown Is Nothing Then
            ' A new countdown opens only while polling is open on either the response devices or
            ' the key simulator. The slide's CountdownSeconds tag overrides the presentation
            ' setting.
            If m_oResponseDevices.PollingOpen Or m_oKeySim.PollingOpen Then

                If oSlide.Tags.Item("CountdownSeconds") <> "" Then
                    m_ofrmCountdown = New frmCountdownCircle(Val(oSlide.Tags.Item("CountdownSeconds")))
                Else
                    m_ofrmCountdown = New frmCountdownCircle(Val(m_oSettings.PresentationSettings.CountdownSeconds))
                End If
                Try
                    m_ofrmCountdown.Show()
                Catch ex As Exception

                End Try

            End If
        ElseIf PauseMode Then
            m_ofrmCountdown.Paused = Not m_ofrmCountdown.Paused
        Else
            m_ofrmCountdown.Close()
            ' Clearing the reference lets the next call create a fresh form instead of pausing or
            ' closing the old one.
            m_ofrmCountdown = Nothing
        End If
    End Sub

End Module
End Namespace
