' Builds leaderboard data for the current slide from the latest poll: the fastest responders, the
' top participant scores and team averages. Each is returned as a two-column string array holding
' a value and a name, and FillScores writes such an array into the slide's scores table. The three
' getters read per-device results from m_oResponseDevices, read names and initial points from the
' current participant list, and take their row limits from slide tags, falling back to
' presentation settings. GetGroupScores only reads the averages stored by CalculateGroupScores, so
' that sub must run first for each poll. The arrays are filled toward their last row, and
' FillScores reads them from the last row back, so the last row becomes the table's first row.
#Region "Imports"
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Graph
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Interop.Word
Imports MyListView
Imports TurningPoint.PowerPointLoader
Imports TurningPoint.QuestionIntro
Imports System.Threading
#End Region

Namespace TurningPoint
Partial Module ControlModule


#Region " Public Variables "


#End Region

#Region " Private Variables "

#End Region

#Region " Functions "

#Region " Scores - Participant, Group "

    ''' <summary>
    ''' Keeps a board of N places ordered from slowest at index 0 to fastest at the last index.
    ''' Empty places have Time 0 and sit at the low end, so once index 0 is filled the board is full
    ''' and its time is the threshold for entry. The result's row i holds the board's place i as a
    ''' time text and a name.
    ''' </summary>
    Public Function GetFastestResponders() As String(,)
        ' Description: Retrieves the fastest responding devices for the next polling session
        '
        ' Parameters: none
        '
        ' Return Value: A string array containing a list of the fastest "X" Responders that respond
        '               correctly as well as the users name as listed in the poll results.
        Dim bIncludeAllFastest As Boolean
        Dim iNumberOfFastestToInsert As Integer

        Try
            ' The tag text is converted to Boolean; a missing or unconvertible tag raises and
            ' falls back to False.
            bIncludeAllFastest = m_oCurrentShowSlide.Tags("IncludeAllFastest")
        Catch ex As Exception
            bIncludeAllFastest = False
        End Try
        ' A non-empty slide tag overrides the presentation setting; Val reads only its leading
        ' number, so a non-numeric tag gives 0.
        If m_oCurrentShowSlide.Tags("MaxResponders") <> "" Then
            iNumberOfFastestToInsert = Val(m_oCurrentShowSlide.Tags("MaxResponders"))
        Else
            iNumberOfFastestToInsert = m_oSettings.PresentationSettings.MaxResponders
        End If

        Dim iFastestResponders(iNumberOfFastestToInsert - 1, 1) As String
        Dim iCurrentScoreBoard(iNumberOfFastestToInsert - 1) As ScoreBoard
        Dim iResponderIndex As Integer
        Dim iScoreBoardIndex As Integer
        Dim iFirstNameFieldIndex As Integer = -1
        Dim iLastNameFieldIndex As Integer = -1
        Dim iSwapIndex As Integer
        Dim lResponseTime As Long
        Dim oResponseText As String

        ' The loop index is a position in the device lists, not a device ID.
        For iScoreBoardIndex = 0 To m_oResponseDevices.DeviceData.DeviceIDs.Count - 1
            lResponseTime = m_oResponseDevices.DeviceData.DeviceInfoList.Item(iScoreBoardIndex).Time


            ' Devices with no answer are never placed.
            If m_oResponseDevices.DeviceData.DeviceInfoList.Item(iScoreBoardIndex).LastResponse <> "" Then
                ' With IncludeAllFastest, a response that beats slot 0 (or any response while slot
                ' 0 is still empty) is placed without the correctness test. Everything else takes
                ' the Else path, where it must be correct or have earned points, and it must also
                ' beat the slowest kept time.
                If bIncludeAllFastest = True AndAlso (lResponseTime < iCurrentScoreBoard(0).Time _
                    Or iCurrentScoreBoard(0).Time = 0) Then
                Else
                    If m_oResponseDevices.DeviceData.DeviceInfoList.Item(iScoreBoardIndex).Correct = False Then
                        If Not (m_oResponseDevices.DeviceData.DeviceInfoList.Item(iScoreBoardIndex).Points > 0) Then
                            Continue For
                        End If
                    End If
                    ' A full board rejects a time equal to or above its slowest entry, so ties
                    ' with the threshold keep the earlier device.
                    If lResponseTime >= iCurrentScoreBoard(0).Time AndAlso iCurrentScoreBoard(0).Time <> 0 Then
                        Continue For
                    End If
                End If

                ' Scans from the fastest end for the first place that is slower or empty. Equal
                ' times do not stop the scan, so a later device with the same time ranks behind
                ' the earlier one. With N=3 and board 0,5,3, time 4 stops at index 1, the shift
                ' moves 5 to index 0, and the board becomes 5,4,3.
                For iResponderIndex = iNumberOfFastestToInsert - 1 To 0 Step -1
                    If lResponseTime < iCurrentScoreBoard(iResponderIndex).Time Or iCurrentScoreBoard(iResponderIndex).Time = 0 Then
                        Exit For
                    End If
                Next
                ' Moves places 1 to i one step toward index 0, dropping the old slot-0 entry and
                ' freeing place i.
                For iSwapIndex = 1 To iResponderIndex
                    iCurrentScoreBoard(iSwapIndex - 1).Time = iCurrentScoreBoard(iSwapIndex).Time
                    iCurrentScoreBoard(iSwapIndex - 1).DeviceID = iCurrentScoreBoard(iSwapIndex).DeviceID
                Next
                iCurrentScoreBoard(iResponderIndex).Time = lResponseTime
                ' While polling is open, or when ParticipantsIndex is 1, the ID is the 1-based
                ' device position; otherwise it is the stored device ID. The name lookup below
                ' searches the participant list with this value.
                If m_oKeySim.PollingOpen Then
                    iCurrentScoreBoard(iResponderIndex).DeviceID = iScoreBoardIndex + 1
                Else
                    If m_oToolBarMenus.ParticipantsIndex = 1 Then
                        iCurrentScoreBoard(iResponderIndex).DeviceID = iScoreBoardIndex + 1
                    Else
                        iCurrentScoreBoard(iResponderIndex).DeviceID = m_oResponseDevices.DeviceData.DeviceIDs(iScoreBoardIndex)
                    End If
                End If
            End If
        Next

        oResponseText = ""
        'We need to find which columns represent what data
        If m_oData.m_oCurrentParticipantList.HasParticipants Then
            ' Name columns are looked up by their display-text header first and then by the
            ' English header. A column still at -1 is left out of the name.
            iFirstNameFieldIndex = m_oData.m_oCurrentParticipantList.HeaderIndex.IndexOf(DISPLAYTEXT.Item("FieldFName"))
            iLastNameFieldIndex = m_oData.m_oCurrentParticipantList.HeaderIndex.IndexOf(DISPLAYTEXT.Item("FieldLName"))

            If iFirstNameFieldIndex = -1 Then
                iFirstNameFieldIndex = m_oData.m_oCurrentParticipantList.HeaderIndex.IndexOf("First Name")
            End If
            If iLastNameFieldIndex = -1 Then
                iLastNameFieldIndex = m_oData.m_oCurrentParticipantList.HeaderIndex.IndexOf("Last Name")
            End If
        End If

        For iScoreBoardIndex = 0 To UBound(iCurrentScoreBoard)
            oResponseText = ""
            ' Only devices found in the participant list get a name from its fields; first and
            ' last name are joined by a space.
            If m_oData.m_oCurrentParticipantList.HasParticipants _
                AndAlso m_oData.m_oCurrentParticipantList.DeviceIDs.Contains(iCurrentScoreBoard(iScoreBoardIndex).DeviceID) Then
                iResponderIndex = m_oData.m_oCurrentParticipantList.DeviceIDs.IndexOf(iCurrentScoreBoard(iScoreBoardIndex).DeviceID)
                If iFirstNameFieldIndex <> -1 Then
                    oResponseText = m_oData.m_oCurrentParticipantList.GetParticipantInfo(iResponderIndex).UserFields(iFirstNameFieldIndex)
                End If
                If iLastNameFieldIndex <> -1 Then
                    oResponseText = oResponseText & " " & m_oData.m_oCurrentParticipantList.GetParticipantInfo(iResponderIndex).UserFields(iLastNameFieldIndex)
                End If
            End If

            ' Without a name, a filled place is labelled with the participant text and its ID. An
            ' empty place keeps an empty name, and its time column is set to an empty string.
            If Trim(oResponseText) = "" AndAlso iCurrentScoreBoard(iScoreBoardIndex).DeviceID IsNot Nothing AndAlso iCurrentScoreBoard(iScoreBoardIndex).DeviceID <> "" Then
                oResponseText = DISPLAYTEXT.Item("CtlMod-Part") & " " & iCurrentScoreBoard(iScoreBoardIndex).DeviceID
            End If
            If oResponseText = "" Then
                iFastestResponders(iScoreBoardIndex, 0) = ""
            Else
                ' Times earlier than the polling start show as "0", which FillScores blanks under
                ' its default Condition.
                If iCurrentScoreBoard(iScoreBoardIndex).Time < m_oResponseDevices.PollingStartTime Then
                    iFastestResponders(iScoreBoardIndex, 0) = "0"
                Else
                    ' Both values are divided by 10,000,000 before subtracting, and the result is
                    ' rounded to two places with midpoints away from zero. For example, 25,000,000
                    ' and 10,000,000 give 2.5 - 1 = 1.5.
                    iFastestResponders(iScoreBoardIndex, 0) = Math.Round(CDbl(iCurrentScoreBoard(iScoreBoardIndex).Time) / 10000000 - CDbl(m_oResponseDevices.PollingStartTime) / 10000000, 2, MidpointRounding.AwayFromZero).ToString
                End If
            End If
            iFastestResponders(iScoreBoardIndex, 1) = oResponseText
        Next


        Return iFastestResponders
    End Function

    ''' <summary>
    ''' Builds one entry per device with score, time and ID, sorts them with ScoreBoardComparer, and
    ''' copies the last iMaxIndex sorted entries into the result, last entry into the last row.
    ''' </summary>
    Public Function GetParticipantScores(ByVal Accumulated As Boolean) As String(,)
        ' Description: Retrieves the top participant scores for the next polling session
        '
        ' Parameters: Accumulated - When true, returns the accumulated score, 
        '             otherwise returns the current score
        '
        ' Return Value: A string array containing a list of the top scores for all participants,
        '               including the users name as listed in the poll results.

        Dim oSBComparer As New ScoreBoardComparer
        Dim oResponseScore As String = 0
        Dim iScoreBoardIndex As Integer
        Dim iValueFieldIndex As Integer
        Dim iResponderIndex As Integer
        Dim iFirstNameFieldIndex As Integer
        Dim iLastNameFieldIndex As Integer
        Dim iMaxIndex As Integer
        Dim dResponderScore As Double
        Dim lResponseTime As Long
        Dim iArrayUBound As Integer
        Dim oUserScores(,) As String
        Dim oUserName As String = ""

        iArrayUBound = 0
        If m_oData.m_oCurrentParticipantList.HasParticipants Then
            iFirstNameFieldIndex = m_oData.m_oCurrentParticipantList.HeaderIndex.IndexOf(DISPLAYTEXT.Item("FieldFName"))
            iLastNameFieldIndex = m_oData.m_oCurrentParticipantList.HeaderIndex.IndexOf(DISPLAYTEXT.Item("FieldLName"))
            If iFirstNameFieldIndex = -1 Then
                iFirstNameFieldIndex = m_oData.m_oCurrentParticipantList.HeaderIndex.IndexOf("First Name")
            End If
            If iLastNameFieldIndex = -1 Then
                iLastNameFieldIndex = m_oData.m_oCurrentParticipantList.HeaderIndex.IndexOf("Last Name")
            End If
            ' The initial-points column is found only by its display-text header; without it no
            ' initial points are added.
            iValueFieldIndex = m_oData.m_oCurrentParticipantList.HeaderIndex.IndexOf(DISPLAYTEXT.Item("FieldInitPts"))
        End If

        ' The slide tag overrides the leaderboard size setting, read with Val as above.
        If m_oCurrentShowSlide.Tags("PartsInLeaderboard") <> "" Then
            iMaxIndex = Val(m_oCurrentShowSlide.Tags("PartsInLeaderboard"))
        Else
            iMaxIndex = m_oSettings.PresentationSettings.ParticipantsInLeaderboard
        End If
        ReDim oUserScores(iMaxIndex - 1, 1)

        Dim iCurScoreBoard(m_oResponseDevices.DeviceData.DeviceIDs.Count - 1) As ScoreBoard

        For iScoreBoardIndex = 0 To m_oResponseDevices.DeviceData.DeviceIDs.Count - 1
            oResponseScore = 0
            If m_oData.m_oCurrentParticipantList.HasParticipants Then
                If m_oData.m_oCurrentParticipantList.DeviceIDs.Contains(m_oResponseDevices.DeviceData.DeviceIDs(iScoreBoardIndex)) Then
                    iResponderIndex = m_oData.m_oCurrentParticipantList.DeviceIDs.IndexOf(m_oResponseDevices.DeviceData.DeviceIDs(iScoreBoardIndex))
                    If iValueFieldIndex <> -1 Then
                        ' A participant's initial points come from that field through Val, so
                        ' non-numeric text counts as 0.
                        oResponseScore = Val(m_oData.m_oCurrentParticipantList.GetParticipantInfo(iResponderIndex).UserFields(iValueFieldIndex))
                    End If
                End If
            End If
            ' Accumulated picks TotalPoints instead of Points. The time is the device's Time in
            ' both cases, and the participant's initial points are then added to the score.
            dResponderScore = CDbl(IIf(Accumulated, m_oResponseDevices.DeviceData.DeviceInfoList(iScoreBoardIndex).TotalPoints, m_oResponseDevices.DeviceData.DeviceInfoList(iScoreBoardIndex).Points))
            lResponseTime = CLng(IIf(Accumulated, m_oResponseDevices.DeviceData.DeviceInfoList(iScoreBoardIndex).Time, m_oResponseDevices.DeviceData.DeviceInfoList(iScoreBoardIndex).Time))
            dResponderScore += oResponseScore
            iCurScoreBoard(iScoreBoardIndex).Points = dResponderScore
            iCurScoreBoard(iScoreBoardIndex).Time = lResponseTime
            ' The ID rule matches GetFastestResponders, and the name lookup below searches the
            ' participant list with this value.
            If m_oKeySim.PollingOpen Then
                iCurScoreBoard(iScoreBoardIndex).DeviceID = iScoreBoardIndex + 1
            Else
                If m_oToolBarMenus.ParticipantsIndex = 1 Then
                    iCurScoreBoard(iScoreBoardIndex).DeviceID = iScoreBoardIndex + 1
                Else
                    iCurScoreBoard(iScoreBoardIndex).DeviceID = m_oResponseDevices.DeviceData.DeviceIDs(iScoreBoardIndex)
                End If
            End If
        Next

        'Sort the Scoreboards from highest score to lowest score.
        Array.Sort(iCurScoreBoard, oSBComparer)

        iArrayUBound = UBound(iCurScoreBoard) + 1

        ' Row k takes sorted entry k + count - iMaxIndex. With 30 devices and 10 rows, rows 0-9
        ' take entries 20-29. With 4 devices, rows 6-9 take entries 0-3 and rows 0-5 get empty
        ' strings.
        For iScoreBoardIndex = iMaxIndex - 1 To 0 Step -1
            oUserName = ""
            oResponseScore = 0
            If iScoreBoardIndex + iArrayUBound - iMaxIndex > -1 Then
                If m_oData.m_oCurrentParticipantList.HasParticipants Then
                    If m_oData.m_oCurrentParticipantList.DeviceIDs.Contains(iCurScoreBoard(iScoreBoardIndex + iArrayUBound - iMaxIndex).DeviceID) Then
                        iResponderIndex = m_oData.m_oCurrentParticipantList.DeviceIDs.IndexOf(iCurScoreBoard(iScoreBoardIndex + iArrayUBound - iMaxIndex).DeviceID)
                        If iFirstNameFieldIndex <> -1 Then
                            oUserName = m_oData.m_oCurrentParticipantList.GetParticipantInfo(iResponderIndex).UserFields(iFirstNameFieldIndex)
                        End If
                        If iLastNameFieldIndex <> -1 Then
                            oUserName = oUserName & " " & m_oData.m_oCurrentParticipantList.GetParticipantInfo(iResponderIndex).UserFields(iLastNameFieldIndex)
                        End If
                        If iValueFieldIndex <> -1 Then
                            oResponseScore = Val(m_oData.m_oCurrentParticipantList.GetParticipantInfo(iResponderIndex).UserFields(iValueFieldIndex))
                        End If
                    End If
                End If
            End If
            ' Names are trimmed so that a lone joining space counts as no name.
            If oUserName IsNot Nothing Then
                oUserName = oUserName.Trim()
            End If
            If iScoreBoardIndex + iArrayUBound - iMaxIndex > -1 Then
                ' An entry is written only when it carries an ID; a missing name falls back to the
                ' participant text and the ID.
                If iCurScoreBoard(iScoreBoardIndex + iArrayUBound - iMaxIndex).DeviceID IsNot Nothing Then
                    If Trim(oUserName) = "" Then
                        oUserName = DISPLAYTEXT.Item("CtlMod-Part") & " " & iCurScoreBoard(iScoreBoardIndex + iArrayUBound - iMaxIndex).DeviceID
                    End If
                    ' The score is rounded to two places with midpoints away from zero and stored
                    ' as text. A zero score becomes "0", which FillScores blanks by default.
                    oUserScores(iScoreBoardIndex, 0) = Math.Round(iCurScoreBoard(iScoreBoardIndex + iArrayUBound - iMaxIndex).Points, 2, MidpointRounding.AwayFromZero)
                    oUserScores(iScoreBoardIndex, 1) = oUserName
                Else
                    oUserScores(iScoreBoardIndex, 0) = ""
                    oUserScores(iScoreBoardIndex, 1) = ""
                End If
            Else
                oUserScores(iScoreBoardIndex, 0) = ""
                oUserScores(iScoreBoardIndex, 1) = ""
            End If
        Next
        Return oUserScores


    End Function

    ''' <summary>
    ''' For each checked group, averages its members' points in three ways and stores them for
    ''' GetGroupScores. The per-question averages are overwritten, while GroupNonIncludeAccumulated
    ''' and GroupAccumulatedTime are added to, so each call counts the current question once more.
    ''' </summary>
    Public Sub CalculateGroupScores()
        'This SUB is called from the individual response device objects when all the data has come in and made sure none is still missing
        Dim iGIdx As Integer
        Dim iDeviceIndex As Integer
        Dim iGCount As Integer
        Dim iNonZeroCount As Integer
        Dim iPtr As Integer
        Dim dGroupNIA As Double
        Dim dGroupNINA As Double
        Dim dGroupNI As Double
        Dim oDeviceID As String
        Dim lPartTime As Long

        For iGIdx = 0 To UBound(m_oData.m_oGroupInfo.Groups)
            If m_oData.m_oGroupInfo.GroupChecked(iGIdx) = True Then
                iNonZeroCount = 0
                ' The group size counts every member, including those not found in the device
                ' list, and it is the divisor for the include-non-responders averages.
                iGCount = m_oData.m_oGroupInfo.Groups(iGIdx).Count
                lPartTime = 0
                dGroupNIA = 0
                dGroupNINA = 0
                dGroupNI = 0
                For iPtr = 0 To m_oData.m_oGroupInfo.Groups(iGIdx).Count - 1
                    oDeviceID = CType(m_oData.m_oGroupInfo.Groups(iGIdx).Item(iPtr), String) ' participant ID
                    ' Members with no device entry add nothing to any sum.
                    iDeviceIndex = m_oResponseDevices.DeviceData.DeviceIDs.IndexOf(oDeviceID) ' index in device info array
                    If iDeviceIndex <> -1 Then
                        With m_oResponseDevices.DeviceData.DeviceInfoList.Item(iDeviceIndex)
                            ' Only members with a non-empty last response add to the
                            ' responders-only sum and its divisor.
                            If .LastResponse IsNot Nothing Then
                                If m_oResponseDevices.DeviceData.DeviceInfoList.Item(iDeviceIndex).LastResponse <> "" Then
                                    iNonZeroCount = iNonZeroCount + 1
                                    dGroupNINA = dGroupNINA + m_oResponseDevices.DeviceData.DeviceInfoList.Item(iDeviceIndex).Points
                                End If
                            End If
                            dGroupNI = dGroupNI + m_oResponseDevices.DeviceData.DeviceInfoList.Item(iDeviceIndex).Points
                            dGroupNIA = dGroupNIA + m_oResponseDevices.DeviceData.DeviceInfoList.Item(iDeviceIndex).TotalPoints
                            ' Per-member totals are stored by the member's position in the group.
                            m_oData.m_oGroupInfo.ParticipantTotalPoints(iGIdx)(iPtr) = m_oResponseDevices.DeviceData.DeviceInfoList.Item(iDeviceIndex).TotalPoints
                            m_oData.m_oGroupInfo.ParticipantTotalTime(iGIdx)(iPtr) = m_oResponseDevices.DeviceData.DeviceInfoList.Item(iDeviceIndex).TotalTime
                            ' Time is divided by 1,000,000,000 and rounded to four places. Because
                            ' the running total is a Long, each new sum is rounded to a whole
                            ' number when assigned.
                            lPartTime = lPartTime + Math.Round(m_oResponseDevices.DeviceData.DeviceInfoList.Item(iDeviceIndex).Time / 1000000000, 4)
                        End With
                    End If
                Next
                ' For a group of 4 where two members scored 10 and 6 and two did not answer, the
                ' include-non-responders average is 16/4 = 4 and the responders-only average is
                ' 16/2 = 8. An empty group, or one with no responders, gives 0 instead of dividing
                ' by zero.
                m_oData.m_oGroupInfo.GroupIncludeAccumulated(iGIdx) = CDbl(IIf(iGCount > 0, dGroupNIA / iGCount, 0))
                m_oData.m_oGroupInfo.GroupIncludeNonAccumulated(iGIdx) = CDbl(IIf(iGCount > 0, dGroupNI / iGCount, 0))
                m_oData.m_oGroupInfo.GroupNonIncludeNonAccumulated(iGIdx) = CDbl(IIf(iNonZeroCount > 0, dGroupNINA / iNonZeroCount, 0))
                ' The responders-only running total is built by adding each question's average.
                ' The include-non-responders accumulated figure is instead an average of each
                ' member's own TotalPoints.
                m_oData.m_oGroupInfo.GroupNonIncludeAccumulated(iGIdx) += m_oData.m_oGroupInfo.GroupNonIncludeNonAccumulated(iGIdx)
                ' The average time per member is added to the group's race time.
                m_oData.m_oGroupInfo.GroupAccumulatedTime(iGIdx) += IIf(iGCount > 0, lPartTime / iGCount, 0) ' for racing game only
            End If
        Next iGIdx
    End Sub

    Public Function GetGroupScores(ByVal Accumulated As Boolean, Optional ByVal ForRacingGame As Boolean = False) As String(,)
        ' Description: Retrieves the top group scores for the next polling session
        '
        ' Parameters: Accumulated - When true, returns the accumulated score, 
        '             otherwise returns the current score
        '             ForRacingGame - when true, it means that the function is used in a racing game
        '             and therefore it returns the scores of all teams and checks whether the race has been won
        ' Return Value: A string array containing a list of the top scores for all groups.

        Dim oSBComparer As New ScoreBoardComparer
        Dim iSIdx As Integer
        Dim iCIdx As Integer = 0
        Dim dGroupScore() As Double
        Dim iGroupRow As Integer
        Dim iMaxGroupCount As Integer
        ' A racing game shows every team; otherwise the slide tag, then the setting, limits the
        ' rows.
        If ForRacingGame Then
            iMaxGroupCount = m_oData.m_oGroupInfo.TeamsCount
        ElseIf m_oCurrentShowSlide.Tags("TeamsInLeaderboard") <> "" Then
            iMaxGroupCount = Val(m_oCurrentShowSlide.Tags("TeamsInLeaderboard"))
        Else
            iMaxGroupCount = m_oSettings.PresentationSettings.TeamsInLeaderboard
        End If

        Dim asGroupData(iMaxGroupCount - 1, 1) As String
        ' Without groups the rows stay unset.
        If Not m_oData.m_oGroupInfo.HasGroups Then Return asGroupData

        ' One slot per team. Only checked groups with responders are copied in, packed from index
        ' 0, so the remaining slots keep zero points and no name and still take part in the sort.
        Dim iCurGroupScores(m_oData.m_oGroupInfo.TeamsCount - 1) As ScoreBoard
        ReDim dGroupScore(UBound(m_oData.m_oGroupInfo.GroupIndex))

        For iSIdx = 0 To UBound(m_oData.m_oGroupInfo.Groups)
            If m_oData.m_oGroupInfo.GroupChecked(iSIdx) = True AndAlso m_oData.m_oGroupInfo.GroupHasResponders(iSIdx) Then
                ' IncludeNonResponders chooses between the whole-group averages and the
                ' responders-only averages stored by CalculateGroupScores.
                If m_oSettings.PresentationSettings.IncludeNonResponders Then
                    ' In racing mode the finish-line flag follows the accumulated average,
                    ' whichever score Accumulated selects.
                    If ForRacingGame AndAlso m_oData.m_oGroupInfo.GroupIncludeAccumulated(iSIdx) >= m_oSettings.PresentationSettings.RaceEndPoints Then
                        m_bInsertFinishLineSlide = True
                    End If
                    If Accumulated Then
                        dGroupScore(iSIdx) = m_oData.m_oGroupInfo.GroupIncludeAccumulated(iSIdx)
                    Else
                        dGroupScore(iSIdx) = m_oData.m_oGroupInfo.GroupIncludeNonAccumulated(iSIdx)
                    End If
                Else
                    If ForRacingGame AndAlso m_oData.m_oGroupInfo.GroupNonIncludeAccumulated(iSIdx) >= m_oSettings.PresentationSettings.RaceEndPoints Then
                        m_bInsertFinishLineSlide = True
                    End If
                    If Accumulated Then
                        dGroupScore(iSIdx) = m_oData.m_oGroupInfo.GroupNonIncludeAccumulated(iSIdx)
                    Else
                        dGroupScore(iSIdx) = m_oData.m_oGroupInfo.GroupNonIncludeNonAccumulated(iSIdx)
                    End If
                End If
                iCurGroupScores(iCIdx).Points = dGroupScore(iSIdx)
                iCurGroupScores(iCIdx).GroupName = m_oData.m_oGroupInfo.GroupIndex(iSIdx)
                iCIdx = iCIdx + 1
            End If
        Next iSIdx

        'Sort the Scoreboards from highest score to lowest score.
        Array.Sort(iCurGroupScores, oSBComparer)
        If Not ForRacingGame Then
            iGroupRow = iMaxGroupCount - 1         ' index for the final results
            ' m_iCurTeamIndex pages through the sorted teams from the end. A negative value
            ' restarts at the last team, each call fills up to iMaxGroupCount rows from the bottom
            ' row up, and the index then moves back by iMaxGroupCount. With 12 teams and 5 rows,
            ' calls take entries 11-7, then 6-2, then 1-0 with rows 2-0 left unset. After that the
            ' index is -4, so the next call starts again at 11.
            If m_iCurTeamIndex < 0 Then ' first time
                m_iCurTeamIndex = m_oData.m_oGroupInfo.TeamsCount - 1
            End If
            For iSIdx = m_iCurTeamIndex To m_iCurTeamIndex - (iMaxGroupCount - 1) Step -1
                If iSIdx < 0 Then Exit For ' done
                asGroupData(iGroupRow, 0) = Math.Round(iCurGroupScores(iSIdx).Points, 2, MidpointRounding.AwayFromZero)
                asGroupData(iGroupRow, 1) = iCurGroupScores(iSIdx).GroupName
                iGroupRow -= 1
            Next iSIdx
            m_iCurTeamIndex -= iMaxGroupCount
        Else
            ' In racing mode, rows follow the sorted order directly, one row per team.
            For iSIdx = 0 To UBound(iCurGroupScores)
                asGroupData(iSIdx, 0) = Math.Round(iCurGroupScores(iSIdx).Points, 2, MidpointRounding.AwayFromZero)
                asGroupData(iSIdx, 1) = iCurGroupScores(iSIdx).GroupName
                ' The check uses the rounded value read back with Val, and any team at or over
                ' RaceEndPoints sets the won flag.
                If Val(asGroupData(iSIdx, 0)) >= m_oSettings.PresentationSettings.RaceEndPoints Then ' do this in case a tie is broken here!
                    m_bRacingGameWon = True
                End If
            Next iSIdx
        End If

        Return asGroupData
    End Function


    ''' <summary>
    ''' Fills the table of the first shape tagged IsScores, laid out as two column pairs of ten
    ''' rows. Array rows are read from the last back to the first: cells 1-10 go to columns 1-2 of
    ''' rows 1-10, and cells 11-20 go to columns 3-4. Rows whose value equals Condition are blanked,
    ''' and every cell after the data, up to cell 20, is cleared.
    ''' </summary>
    Public Sub FillScores(ByVal NewScores(,) As String, Optional ByVal Condition As String = "0")
        'This sub enters the values from an array generated by one of the previous
        'three functions into the LeaderBoard table in the current slide.

        Dim iCell As Integer
        Dim iRow As Integer
        Dim iCollumn As Integer
        Dim iArrayIndex As Integer
        Dim iScoresIndex As Integer
        Dim pptTable As PowerPoint.Table = Nothing
        If NewScores IsNot Nothing Then
            ' Shapes are 1-based. The loop exits on the tagged shape, so iScoresIndex still points
            ' at it when the shape is moved below.
            For iScoresIndex = 1 To m_oCurrentShowSlide.Shapes.Count
                If m_oCurrentShowSlide.Shapes(iScoresIndex).Tags.Item("IsScores") = "True" Then
                    pptTable = m_oCurrentShowSlide.Shapes(iScoresIndex).Table
                    Exit For
                End If
            Next
            If pptTable Is Nothing Then
                Exit Sub
            End If

            iArrayIndex = NewScores.GetUpperBound(0)

            ' With 12 array rows, row 11 lands in table row 1 column 1, row 2 in row 10 column 1,
            ' row 1 in row 1 column 3, and row 0 in row 2 column 3.
            For iCell = 1 To NewScores.GetUpperBound(0) + 1
                If iCell < 11 Then
                    iRow = iCell
                    iCollumn = 1
                Else
                    iRow = iCell - 10
                    iCollumn = 3
                End If

                ' With the default "0", zero scores and times before polling start show as blank;
                ' an empty value is written as it stands.
                If NewScores(iArrayIndex, 0) <> Condition Then
                    pptTable.Cell(iRow, iCollumn).Shape.TextFrame.TextRange.Text = NewScores(iArrayIndex, 0)
                    pptTable.Cell(iRow, iCollumn + 1).Shape.TextFrame.TextRange.Text = NewScores(iArrayIndex, 1)
                Else
                    pptTable.Cell(iRow, iCollumn).Shape.TextFrame.TextRange.Text = ""
                    pptTable.Cell(iRow, iCollumn + 1).Shape.TextFrame.TextRange.Text = ""
                End If
                iArrayIndex = iArrayIndex - 1
            Next iCell

            ' Here iCell is one past the last written cell, so cells from there to 20 are cleared.
            ' After 12 rows, for example, cells 13-20 (rows 3-10 of columns 3-4) are emptied.
            For iArrayIndex = iCell To 20
                If iArrayIndex < 11 Then
                    iRow = iArrayIndex
                    iCollumn = 1
                Else
                    iRow = iArrayIndex - 10
                    iCollumn = 3
                End If
                pptTable.Cell(iRow, iCollumn).Shape.TextFrame.TextRange.Text = ""
                pptTable.Cell(iRow, iCollumn + 1).Shape.TextFrame.TextRange.Text = ""
            Next iArrayIndex

            'Nudge the table so the scores are redrawn when questions are posed too quickly.
            If Val(PPApp.Version) > 11.0 Then
                ' Val reads the leading number of the application version. Moving the shape by
                ' 0.01 and back leaves its position as it was, and DoEvents processes pending
                ' window messages before the sub returns.
                m_oCurrentShowSlide.Shapes(iScoresIndex).IncrementTop(0.01)
                m_oCurrentShowSlide.Shapes(iScoresIndex).IncrementTop(-0.01)
                System.Windows.Forms.Application.DoEvents()
            End If

            pptTable = Nothing
        End If
    End Sub
#End Region

#End Region

End Module
End Namespace
