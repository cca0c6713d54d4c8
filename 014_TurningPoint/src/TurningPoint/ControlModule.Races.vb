' Builds animated race slides in PowerPoint from team scores: it ranks teams, finds each team's
' best participant, places a horse or balloon picture per team and adds main-sequence motion
' effects that move them. BuildRacingSlideShapes drives a rebuild. It picks how many teams to show
' and the finish score, and clears the previous race shapes with ResetRaceShapes. It then writes
' the standings or labels, calls InsertRaceShapes to place the pictures, and animates each lane.
' Score arrays hold the score in column 0 and the team in column 1, with the leading team in the
' last row. Horse pictures are found by their "lane" names and balloons by shape position, so the
' order in which shapes are added matters. m_bRaceStarted becomes True after the first build,
' which changes start positions and effects on later builds.
Option Strict Off
Imports System.Drawing
Imports System.IO
Imports System.IO.IsolatedStorage
Imports System.Data.OleDb
Imports System.Collections.Generic
Imports System.Reflection
Imports TurningPoint
Imports TurningPoint.RootModule
Imports TurningPoint.ControlModule
Imports office = Microsoft.Office.Core
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports TurningPoint.PowerPointFunctions
Imports System.Windows.Forms
Imports TurningPoint.Iresponse.Devices
Imports Microsoft.Office.Interop

Namespace TurningPoint
Partial Friend Module ControlModule

#Region " Global Variables "

#Region " PowerPoint "
#End Region


#End Region



#Region "Race Functions"

    ''' <summary>
    ''' Returns three strings for one team: the best participant's points, the team name, and that
    ''' participant's display name followed by a space. TeamIndex counts from the leader, so 0 reads
    ''' the last row of the sorted group scores, 1 the row before it, and so on. Returns Nothing
    ''' when no groups are indexed.
    ''' </summary>
    Public Function ReturnTeamMVP(ByVal TeamIndex As Integer) As String()
        Dim Return_Array(2) As String
        Dim Team(,) As String

        Dim Team_Score, Participant_Score As Double
        Dim I, Win_Index, Batch_Index, Participant_Index As Integer
        Dim Winner As String

        Team = GetGroupScores(True, True)

        If m_oData.m_oGroupInfo.GroupIndex Is Nothing OrElse
            m_oData.m_oGroupInfo.GroupIndex.Length < 1 Then
            Return Nothing
        End If

        ' Batch_Index is the team's position in GroupIndex, and it indexes Groups,
        ' ParticipantTotalPoints and ParticipantTotalTime in parallel.
        Batch_Index = System.Array.IndexOf(m_oData.m_oGroupInfo.GroupIndex, Team((UBound(Team) - TeamIndex), 1))
        Team_Score = m_oData.m_oGroupInfo.ParticipantTotalPoints(Batch_Index)(0)
        Win_Index = 0
        ' The highest points wins, and a tie goes to the lower total time. For example, points 5,
        ' 8, 8 with times 10, 12, 9: participant 1 takes the lead with 8, then participant 2 ties
        ' at 8 with 9 < 12 and wins.
        For Participant_Index = 1 To (m_oData.m_oGroupInfo.Groups(Batch_Index).Count - 1) 'TeamScore(i)

            If m_oData.m_oGroupInfo.ParticipantTotalPoints(Batch_Index)(Participant_Index) > Team_Score Then
                Team_Score = m_oData.m_oGroupInfo.ParticipantTotalPoints(Batch_Index)(Participant_Index)
                Win_Index = Participant_Index
            ElseIf m_oData.m_oGroupInfo.ParticipantTotalPoints(Batch_Index)(Participant_Index) = Team_Score AndAlso
                m_oData.m_oGroupInfo.ParticipantTotalTime(Batch_Index)(Participant_Index) <
                m_oData.m_oGroupInfo.ParticipantTotalTime(Batch_Index)(Win_Index) Then

                Win_Index = Participant_Index

            End If
        Next Participant_Index
        ' Winner is the participant id stored in the group, and it is used below as the key for
        ' participant details.
        Winner = m_oData.m_oGroupInfo.Groups(Batch_Index)(Win_Index)
        ' Starting at -1 means a failed header lookup skips the first-name field instead of
        ' reading an arbitrary column.
        I = -1

        ' This is the winning participant's points, not the team total.
        Return_Array(0) = CStr(Team_Score)
        Return_Array(1) = Team((UBound(Team) - TeamIndex), 1)

        Try
            I = m_oData.m_oCurrentParticipantList.HeaderIndex.IndexOf("First Name")
        Catch Exc As Exception
        End Try
        If I >= 0 Then
            Return_Array(2) &= m_oData.m_oCurrentParticipantList.GetParticipantInfo(Winner).UserFields(I) & " "
        End If

        Try
            I = m_oData.m_oCurrentParticipantList.HeaderIndex.IndexOf("Last Name")
        Catch Exc As Exception
        End Try


        If I >= 0 Then
            Return_Array(2) &= m_oData.m_oCurrentParticipantList.GetParticipantInfo(Winner).UserFields(I) & " "
        End If

        ' Falls back to the participant id when neither name column exists or both are blank, so
        ' the third entry is never empty.
        If Return_Array(2) Is Nothing OrElse Return_Array(2).Replace(" ", "") = "" Then
            Return_Array(2) = Winner & " "
        End If


        Return Return_Array


    End Function

    ''' <summary>
    ''' Converts the 0-based speed setting into an animation speed, with balloons twice as fast as
    ''' horses. For example, a setting of 2 gives 3/10 = 0.3 for horses and 3/5 = 0.6 for balloons.
    ''' </summary>
    Public Function SetShapeAnimationSpeed(ByVal IsBalloonRace As Boolean) As Double

        Return (m_oSettings.PresentationSettings.RaceAnimationSpeed + 1) / IIf(IsBalloonRace, 5, 10)
    End Function


    Public Sub ResetRaceShapes(ByVal CurSlide As PowerPoint.Slide)
        Dim I As Integer

        With CurSlide

            ' Runs from the last shape down so that deleting a shape does not shift the indexes
            ' still to be visited. It stops at 2, so the first shape is never removed.
            For I = .Shapes.Count To 2 Step -1
                If .Shapes(I).Tags.Item("raceshape") = "true" Then 'setting this tag so we can delete it here when displaying new racing slide
                    .Shapes(I).Delete()
                ElseIf .Shapes(I).Name.ToLower.Contains("tpstandings") Then
                    ' Clears the standings text and removes the first animation on it, which is
                    ' where BuildRacingSlideShapes adds the checkerboard effect. This keeps
                    ' repeated rebuilds from stacking effects.
                    .Shapes("TPStandings").TextFrame.TextRange.Text = "" 'so we don't need to recreate the shape everytime
                    Dim StandingsAnimation As PowerPoint.Effect = .TimeLine.MainSequence.FindFirstAnimationFor(.Shapes("TPStandings"))
                    If StandingsAnimation IsNot Nothing Then StandingsAnimation.Delete()
                End If
            Next I
        End With

    End Sub

    Private Sub FillFakeTeamData(ByVal cnt As Integer)

    End Sub

    ''' <summary>
    ''' Picks two teams from a score array scanned from the last row (the leader) upward. The first
    ''' two rows fill the slots, and a later row with an equal score and a lower accumulated group
    ''' time, for a different team, displaces a slot. With fewer than two rows, the second slot
    ''' stays Nothing.
    ''' </summary>
    Public Function ReturnTop2Teams(ByRef Teams As String(,)) As String(,)
        Dim I, J As Integer
        Dim OldTime As New List(Of Long)
        Dim Top2(1, 1) As String

        For I = UBound(Teams) To 0 Step -1

            ' OldTime holds each team's accumulated group time, found through the team's position
            ' in GroupIndex. The lookups below read these times back by value.
            OldTime.Add(m_oData.m_oGroupInfo.GroupAccumulatedTime(System.Array.IndexOf(m_oData.m_oGroupInfo.GroupIndex, Teams(I, 1))))
        Next I

        ' Example, scanning rows A 10 pts time 30, B 8 time 20, C 8 time 15: A takes slot 0 and B
        ' takes slot 1. C does not match A's score, then ties B with a lower time and replaces it,
        ' giving A, C.
        For I = UBound(Teams) To 0 Step -1

            J = 0
            Do While J < 2

                ' An empty slot takes the current team and ends the search for that row.
                If Top2(J, 0) = Nothing Then
                    Top2(J, 0) = Teams(I, 0)
                    Top2(J, 1) = Teams(I, 1)
                    Exit Do

                ElseIf CDbl(Teams(I, 0)) = CDbl(Top2(J, 0)) AndAlso
                    OldTime(OldTime.IndexOf(m_oData.m_oGroupInfo.GroupAccumulatedTime(System.Array.IndexOf(m_oData.m_oGroupInfo.GroupIndex, Teams(I, 1))))) < OldTime(OldTime.IndexOf(m_oData.m_oGroupInfo.GroupAccumulatedTime(System.Array.IndexOf(m_oData.m_oGroupInfo.GroupIndex, Top2(J, 1))))) AndAlso
                    Teams(I, 1) <> Top2(J, 1) Then
                    ' A tie that wins in slot 1 just replaces it. A tie that wins in slot 0 pushes
                    ' the old leader down to slot 1 first.
                    If J > 0 Then
                        Top2(J, 0) = Teams(I, 0)
                        Top2(J, 1) = Teams(I, 1)
                        Exit Do
                    Else
                        Top2(J + 1, 0) = Top2(J, 0)
                        Top2(J + 1, 1) = Top2(J, 1)
                        Top2(J, 0) = Teams(I, 0)
                        Top2(J, 1) = Teams(I, 1)
                        Exit Do

                    End If

                End If

                J += 1
            Loop
        Next I

        Return Top2
    End Function

    ''' <summary>
    ''' Adds one picture per displayed team and tags each with raceshape=true so ResetRaceShapes can
    ''' delete it on the next rebuild. Horse and custom races stack square lanes down the slide.
    ''' Balloon races place 72-point balloons in a centered row on a start line, raised by score
    ''' once the race has started.
    ''' </summary>
    Public Sub InsertRaceShapes(ByRef CurrentSlide As PowerPoint.Slide,
                                ByVal TeamsDisplayed As Integer,
                                ByVal ImagePath As String,
                                Optional ByRef TopTwo As String(,) = Nothing, Optional ByRef TeamScores As String(,) = Nothing)

        Dim Increment As Double
        Dim TopPosition As Double
        Dim LeftPosition As Integer
        Dim StandingsPosition As Double
        Dim TeamIndex As Integer

        Try

            ' 21.625 is used as the title top when the title shape cannot be found.
            TopPosition = CurrentSlide.Shapes("TPRacingTitle").Top
        Catch Exc As Exception
            'Racing title might have been deleted by user
            TopPosition = 21.625
        End Try

        Select Case m_eRaceType


            Case RaceType.Horse, RaceType.Custom
                'Subtraction 4 is the racing title
                Increment = 360 / TeamsDisplayed
                'Addition is for the spacing between shapes
                'Height of racing title plus space adjustment
                Try
                    ' This sets TopPosition to twice the title top plus its height plus 5. With
                    ' the fallbacks this is 21.625 * 2 + 85 = 128.25.
                    TopPosition += TopPosition + CurrentSlide.Shapes("TPRacingTitle").Height + 5
                Catch Exc As Exception
                    'Racing title might have been deleted by user
                    TopPosition += TopPosition + 85
                End Try

                Try
                    CurrentSlide.Shapes("TPStandings").Visible = office.MsoTriState.msoTrue
                Catch Exc As Exception
                End Try

                ' Lanes start at shape index 3, which assumes the reset slide holds exactly two
                ' shapes (title and standings), so Shapes(TeamIndex) is the picture just added.
                For TeamIndex = 3 To (TeamsDisplayed + 2)

                    ' Once a race has started, horses begin off the left edge (-200 when TopTwo is
                    ' given, otherwise -100) instead of at 25.
                    If m_bRaceStarted Then
                        CurrentSlide.Shapes.AddPicture(ImagePath, office.MsoTriState.msoFalse, office.MsoTriState.msoTrue,
                                                       IIf(TopTwo IsNot Nothing, -200, -100), TopPosition, Increment, Increment)
                    Else
                        CurrentSlide.Shapes.AddPicture(ImagePath, office.MsoTriState.msoFalse, office.MsoTriState.msoTrue,
                                                       25, TopPosition, Increment, Increment)
                    End If



                    Try
                        ' BuildRacingSlideShapes finds horses by these names, lane1 to laneN, in
                        ' the same leader-first order.
                        CurrentSlide.Shapes(TeamIndex).Name = "lane" & TeamIndex - 2
                    Catch Exc As Exception

                    End Try
                    CurrentSlide.Shapes(TeamIndex).Tags.Add("raceshape", "true")

                    ' Each lane is Increment high plus a 5-point gap. For 4 teams, Increment is
                    ' 90, so lanes start at 128.25, 223.25, 318.25 and 413.25 with the fallback
                    ' title.
                    TopPosition += Increment + 5
                Next TeamIndex

            Case RaceType.Balloon
                ' 396 is the balloon start line, and 72 points below it is where
                ' BuildRacingSlideShapes puts the team labels (468).
                StandingsPosition = 396

                Try
                    TopPosition += TopPosition + CurrentSlide.Shapes("TPRacingTitle").Height + 5
                Catch Exc As Exception
                    'Racing title might have been deleted by user
                    TopPosition += TopPosition + 85
                End Try

                Increment = StandingsPosition - TopPosition
                ' The row is centered by ReturnBalloonLeftStartPoint, and each balloon steps 72
                ' points right.
                LeftPosition = ReturnBalloonLeftStartPoint(TeamsDisplayed)

                For TeamIndex = 2 To (TeamsDisplayed + 1)

                    ' On a slide tagged RaceSlideEnd 1, balloons line up from the left edge at
                    ' 72-point steps rather than in the centered row.
                    If Val(CurrentSlide.Tags("RaceSlideEnd")) = 1 Then 'FIRST RACE SLIDE
                        CurrentSlide.Shapes.AddPicture(ImagePath, office.MsoTriState.msoFalse, office.MsoTriState.msoTrue,
                                                       72 * (TeamIndex - 2), StandingsPosition, 72, 72)
                        CurrentSlide.Shapes(CurrentSlide.Shapes.Count).Tags.Add("raceshape", "true")

                    ElseIf m_bRaceStarted AndAlso Val(m_oSettings.PresentationSettings.RaceEndPoints) Then

                        ' Height is proportional to score / RaceEndPoints between the start line
                        ' (396) and the top of the track. For example, score 50 of 100 with a
                        ' track top of 98.25 gives 396 - 0.5 * 297.75 = 247.125. TeamScores must
                        ' be passed on this path, and the leftmost balloon takes row
                        ' UBound(TeamScores), the leading team.
                        Dim TopPOS As Double = StandingsPosition - (TeamScores(UBound(TeamScores) + 2 - TeamIndex, 0) / m_oSettings.PresentationSettings.RaceEndPoints _
                                      * (StandingsPosition - TopPosition))
                        CurrentSlide.Shapes.AddPicture(ImagePath, office.MsoTriState.msoFalse, office.MsoTriState.msoTrue,
                                                       LeftPosition, TopPOS, 72, 72)
                        CurrentSlide.Shapes(CurrentSlide.Shapes.Count).Tags.Add("raceshape", "true")

                    Else

                        ' Before the race starts, or when RaceEndPoints is zero, every balloon
                        ' sits on the start line.
                        CurrentSlide.Shapes.AddPicture(ImagePath, office.MsoTriState.msoFalse, office.MsoTriState.msoTrue,
                                                       LeftPosition, StandingsPosition, 72, 72)
                        CurrentSlide.Shapes(CurrentSlide.Shapes.Count).Tags.Add("raceshape", "true")

                    End If

                    LeftPosition += 72
                Next TeamIndex

        End Select

    End Sub
    ''' <summary>
    ''' Returns 360 - 36 * n for 1 to 10 balloons, which centers a row of n 72-point balloons on x =
    ''' 360. For example, 4 gives 216, so the row spans 216 to 504. Any other count returns the
    ''' default 0.
    ''' </summary>
    Public Function ReturnBalloonLeftStartPoint(ByVal BalloonsCnt As Byte) As Integer
        Select Case BalloonsCnt
            Case 1
                Return 324
            Case 2
                Return 288
            Case 3
                Return 252
            Case 4
                Return 216
            Case 5
                Return 180
            Case 6
                Return 144
            Case 7
                Return 108
            Case 8
                Return 72
            Case 9
                Return 36
            Case 10
                Return 0

        End Select
    End Function

    ''' <summary>
    ''' Rebuilds the race on the slide shown in Wn using aTeamScores, whose last row is the leader.
    ''' It picks the team count and finish score, clears old race shapes, writes standings or
    ''' labels, inserts pictures, then chains one motion effect per lane. The leader moves on a
    ''' click, and the others follow with growing delays.
    ''' </summary>
    Public Sub BuildRacingSlideShapes(ByRef aTeamScores As String(,), ByRef Wn As PowerPoint.SlideShowWindow)
        Dim BatchPosition As Double
        Dim CurPosition As String
        Dim Increment As Double
        Dim Multiplier As Double
        Dim GroupIndex As Integer
        Dim I As Integer
        Dim ShapeImg, Lane As String
        Dim TeamsDisplayed As Integer
        Dim MaxPoints As Double
        Dim TriggerDelay As Double

        'Display the top 2 teams
        If m_oData.m_oGroupInfo.TeamsCount >= m_oSettings.PresentationSettings.RacersMaxDisplayed Then

            'Don't get passed this line unless you are in play preview with a racing slide
            If m_oCurrentShowSlide.Tags("RacersMaxDisplayed") <> "" Then
                ' A RacersMaxDisplayed tag on the slide overrides the setting. Otherwise the count
                ' is the smaller of the setting and the number of teams.
                TeamsDisplayed = Val(m_oCurrentShowSlide.Tags("RacersMaxDisplayed"))
            Else
                TeamsDisplayed = m_oSettings.PresentationSettings.RacersMaxDisplayed
            End If

        ElseIf m_oSettings.PresentationSettings.RacersMaxDisplayed > m_oData.m_oGroupInfo.TeamsCount Then

            TeamsDisplayed = m_oData.m_oGroupInfo.TeamsCount

        End If

        ' The RaceSlideEnd tag chooses the finish score: 0 uses the global RaceEndPoints, or the
        ' previous slide's maximum when that is zero; 1 keeps the previous maximum; 2 uses the
        ' slide's custom points; anything else uses RaceEndPoints.
        Select Case Val(m_oCurrentShowSlide.Tags("RaceSlideEnd"))
            Case 0 ''Default starts at zero meaning the next race slide will use these personal option settings
                'resets the data each time the race ends,
                'to the end of the race a set of race slides is updated and the SlideEnd option is set to either 1,2, or 3
                If Val(m_oSettings.PresentationSettings.RaceEndPoints) = 0 Then
                    MaxPoints = m_dPrevSlideMaxPoints
                Else
                    MaxPoints = m_oSettings.PresentationSettings.RaceEndPoints
                End If
            Case 1 'No Change
                MaxPoints = m_dPrevSlideMaxPoints
            Case 2 'Custom
                MaxPoints = Val(m_oCurrentShowSlide.Tags("RaceSlideCustomPoints"))
            Case Else 'Highest Response Score in Batch
                MaxPoints = m_oSettings.PresentationSettings.RaceEndPoints 'Global Setting from Tab Racing Options
        End Select

        ' Old race shapes must be gone before new ones are added, because InsertRaceShapes and the
        ' balloon code below locate shapes by index.
        ResetRaceShapes(Wn.View.Slide)
        ' Increment is the extra start delay in seconds between successive lanes, shorter at
        ' faster settings (0.7 down to 0.3). Any other setting leaves it 0, so all lanes start
        ' together.
        Select Case m_oSettings.PresentationSettings.RaceAnimationSpeed
            Case 0 '1
                Increment = 0.7
            Case 1 '2
                Increment = 0.6
            Case 2 '3
                Increment = 0.5
            Case 3 '4
                Increment = 0.4
            Case 4 '5
                Increment = 0.3
        End Select

        Select Case m_eRaceType
            Case RaceType.Horse
                ShapeImg = IMAGESPATH & "\horse.png"
                For I = 0 To TeamsDisplayed - 1 'Top 2 Teams

                    ' Appends one line per shown team, leader first, as "name (score)" to the
                    ' standings box that ResetRaceShapes emptied.
                    With Wn.View.Slide.Shapes("TPStandings").TextFrame.TextRange
                        .Text = .Text & aTeamScores(UBound(aTeamScores) - I, 1) & " (" & aTeamScores(UBound(aTeamScores) - I, 0) & ")" & ControlChars.NewLine
                    End With

                Next

                Wn.View.Slide.Shapes("TPStandings").Visible = office.MsoTriState.msoTrue

            Case RaceType.Balloon
                Dim LeftPositionStart As Integer = ReturnBalloonLeftStartPoint(TeamsDisplayed)

                For I = 0 To TeamsDisplayed - 1
                    ' Score labels go in the same centered 72-point columns as the balloons, 468
                    ' points down. They are tagged raceshape so the next reset removes them.
                    Wn.View.Slide.Shapes.AddTextbox(office.MsoTextOrientation.msoTextOrientationHorizontal, LeftPositionStart, 468, 72, 72)
                    Wn.View.Slide.Shapes(Wn.View.Slide.Shapes.Count).TextFrame.TextRange.ParagraphFormat.Alignment = PowerPoint.PpParagraphAlignment.ppAlignCenter
                    Wn.View.Slide.Shapes(Wn.View.Slide.Shapes.Count).TextFrame.TextRange.Text = aTeamScores(UBound(aTeamScores) - I, 1)
                    Wn.View.Slide.Shapes(Wn.View.Slide.Shapes.Count).TextFrame.TextRange.Font.Size = 12
                    Wn.View.Slide.Shapes(Wn.View.Slide.Shapes.Count).Tags.Add("raceshape", "true")
                    LeftPositionStart += 72
                Next I

                ShapeImg = IMAGESPATH & "\balloon.png"

            ' Custom races set no image, so ShapeImg stays Nothing when passed to
            ' InsertRaceShapes.
            Case RaceType.Custom 'Continue

        End Select

        With PPApp.ActivePresentation.Slides(Wn.View.Slide.SlideIndex).TimeLine.MainSequence
            InsertRaceShapes(Wn.View.Slide, TeamsDisplayed, ShapeImg, , aTeamScores)

            I = 0

            ' The finish score is raised to the leader's score so no path goes past the top of the
            ' track.
            If MaxPoints < aTeamScores(UBound(aTeamScores), 0) Then    '0 because made the sort flip
                MaxPoints = aTeamScores(UBound(aTeamScores), 0)
            End If


            'Rebuild animations
            For GroupIndex = 3 To (TeamsDisplayed + 2)
                ' Lanes are visited leader first, so I = 0 reads row UBound(aTeamScores).
                Lane = "lane" & GroupIndex - 2

                BatchPosition = Math.Round(CDbl(aTeamScores(UBound(aTeamScores) - I, 0)), 2)
                Select Case m_eRaceType
                    Case RaceType.Custom
                        'make own Rules/ structure
                    Case RaceType.Horse

                        Try
                            ' A lane whose score equals the previous lane's reuses the current
                            ' TriggerDelay, so tied horses start together. Multiplier starts at 0,
                            ' so the GroupIndex <> 3 check stops a zero-scored leader from being
                            ' treated as a tie. Example at speed setting 2 with scores 10, 10, 7,
                            ' 5: delays are 0, 0, 0.5 and 1.0.
                            If Multiplier = BatchPosition AndAlso GroupIndex <> 3 Then
                                If m_bRaceStarted Then
                                    .AddEffect(Wn.View.Slide.Shapes(Lane), PowerPoint.MsoAnimEffect.msoAnimEffectAppear, PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, PowerPoint.MsoAnimTriggerType.msoAnimTriggerWithPrevious) 'Animation
                                End If
                                .AddEffect(Wn.View.Slide.Shapes(Lane), PowerPoint.MsoAnimEffect.msoAnimEffectPathRight, PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, PowerPoint.MsoAnimTriggerType.msoAnimTriggerWithPrevious) 'Animation
                                With .Item(.Count).Behaviors(1)
                                    ' Every horse travels the same distance, 1.25 slide widths to
                                    ' the right. The finishing order comes only from the start
                                    ' delays.
                                    .MotionEffect.Path = "M 0 0  L 1.25 0  E"
                                    .Timing.SmoothStart = False
                                    .Timing.SmoothEnd = False
                                    .Timing.Speed = SetShapeAnimationSpeed(False)
                                    .Timing.TriggerDelayTime = TriggerDelay
                                End With
                                Exit Select

                            Else

                                ' The leader's effect is the click that starts the race. Every
                                ' other lane starts with the previous effect plus its delay.
                                If GroupIndex = 3 Then
                                    If m_bRaceStarted Then
                                        .AddEffect(Wn.View.Slide.Shapes(Lane), PowerPoint.MsoAnimEffect.msoAnimEffectAppear, PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick) 'Animation
                                        .AddEffect(Wn.View.Slide.Shapes(Lane), PowerPoint.MsoAnimEffect.msoAnimEffectPathRight, PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, PowerPoint.MsoAnimTriggerType.msoAnimTriggerWithPrevious) 'Animation
                                    Else
                                        .AddEffect(Wn.View.Slide.Shapes(Lane), PowerPoint.MsoAnimEffect.msoAnimEffectPathRight, PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick) 'Animation
                                    End If

                                Else
                                    TriggerDelay += Increment
                                    If m_bRaceStarted Then
                                        .AddEffect(Wn.View.Slide.Shapes(Lane), PowerPoint.MsoAnimEffect.msoAnimEffectAppear, PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, PowerPoint.MsoAnimTriggerType.msoAnimTriggerWithPrevious) 'Animation
                                    End If
                                    .AddEffect(Wn.View.Slide.Shapes(Lane), PowerPoint.MsoAnimEffect.msoAnimEffectPathRight, PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, PowerPoint.MsoAnimTriggerType.msoAnimTriggerWithPrevious) 'Animation
                                    .Item(.Count).Behaviors(1).Timing.TriggerDelayTime = TriggerDelay

                                End If
                            End If


                            ' Recording this lane's score lets the next lane detect a tie.
                            Multiplier = BatchPosition
                            With .Item(.Count).Behaviors(1)
                                .MotionEffect.Path = "M 0 0  L 1.25 0  E"
                                .Timing.SmoothEnd = False
                                .Timing.SmoothStart = False
                                .Timing.Speed = SetShapeAnimationSpeed(False)
                            End With
                        Catch Exc As Exception
                        End Try
                    Case RaceType.Balloon
                        If m_bRaceStarted Then
                            ' Moves up a fraction of the slide height based on r = score /
                            ' MaxPoints. Before the start it moves -0.53 * r. After the start it
                            ' moves -0.53 * r * (1 - r), because InsertRaceShapes has already
                            ' raised it. For r = 0.5 these are -0.265 and -0.1325.
                            CurPosition = "M 0 0 L 0 " & Math.Round(BatchPosition / MaxPoints * (-0.53 + (BatchPosition / MaxPoints * 0.53)), 4) & " E"
                        Else
                            CurPosition = "M 0 0 L 0 " & Math.Round(BatchPosition / MaxPoints * (-0.53), 4) & " E"
                        End If

                        Try

                            ' As with horses, a balloon tied with the previous lane keeps the same
                            ' delay and rises with it.
                            If Multiplier = BatchPosition Then
                                ' Only true when GroupIndex is 3, so the first balloon waits for a
                                ' click and the others follow it. Balloon shapes sit after the race
                                ' title and the TeamsDisplayed score labels, so shape
                                ' GroupIndex + TeamsDisplayed - 1 is the balloon for this lane.
                                If GroupIndex + TeamsDisplayed - 1 = TeamsDisplayed + 2 Then
                                    .AddEffect(Wn.View.Slide.Shapes(GroupIndex + TeamsDisplayed - 1), PowerPoint.MsoAnimEffect.msoAnimEffectPathUp, PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick) 'Animation
                                Else
                                    .AddEffect(Wn.View.Slide.Shapes(GroupIndex + TeamsDisplayed - 1), PowerPoint.MsoAnimEffect.msoAnimEffectPathUp, PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, PowerPoint.MsoAnimTriggerType.msoAnimTriggerWithPrevious) 'Animation
                                End If


                                With .Item(.Count).Behaviors(1)
                                    .MotionEffect.Path = CurPosition
                                    .Timing.SmoothStart = False
                                    .Timing.SmoothEnd = True
                                    .Timing.Speed = SetShapeAnimationSpeed(True)
                                    .Timing.TriggerDelayTime = TriggerDelay
                                End With
                                Exit Select

                            Else
                                If GroupIndex + TeamsDisplayed - 1 = TeamsDisplayed + 2 Then
                                    .AddEffect(Wn.View.Slide.Shapes(GroupIndex + TeamsDisplayed - 1), PowerPoint.MsoAnimEffect.msoAnimEffectPathUp, PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick) 'Animation
                                Else

                                    ' Each lower distinct score starts Increment seconds after the
                                    ' previous one.
                                    TriggerDelay += Increment
                                    .AddEffect(Wn.View.Slide.Shapes(GroupIndex + TeamsDisplayed - 1), PowerPoint.MsoAnimEffect.msoAnimEffectPathUp, PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, PowerPoint.MsoAnimTriggerType.msoAnimTriggerWithPrevious) 'Animation
                                    .Item(.Count).Behaviors(1).Timing.TriggerDelayTime = TriggerDelay
                                End If
                            End If
                            Multiplier = BatchPosition

                            With .Item(.Count).Behaviors(1)
                                .MotionEffect.Path = CurPosition
                                .Timing.SmoothEnd = True
                                .Timing.SmoothStart = False
                                .Timing.Speed = SetShapeAnimationSpeed(True)
                            End With


                        Catch Exc As Exception
                        End Try
                End Select

                I += 1
            Next GroupIndex


            Try
                ' The standings reveal waits for one more click after the race. Races without a
                ' standings box skip it through the catch.
                .AddEffect(Wn.View.Slide.Shapes("TPStandings"), PowerPoint.MsoAnimEffect.msoAnimEffectCheckerboard, PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick)
            Catch exc As Exception

            End Try
        End With

        ' Later builds of this race place horses off-stage with Appear effects and raise balloons
        ' from their score heights.
        m_bRaceStarted = True

    End Sub

    ''' <summary>
    ''' Returns the sum of the largest MaxResps values in AnswerVals, with MaxResps capped at the
    ''' list size. A MaxResps of zero or less gives 0.
    ''' </summary>
    Private Function CalculateSlideMaxPoints(ByVal MaxResps As Integer,
                                             ByRef AnswerVals As List(Of Double)) As Double
        Dim I As Integer


        If MaxResps > AnswerVals.Count Then
            MaxResps = AnswerVals.Count
        End If

        ' The sort reorders the caller's list in place, ascending.
        AnswerVals.Sort()

        ' Example: values 3, 1, 4, 2 with MaxResps 2 sort to 1, 2, 3, 4, and the sum is 4 + 3 = 7.
        For I = (AnswerVals.Count - 1) To (AnswerVals.Count - MaxResps) Step -1
            CalculateSlideMaxPoints += AnswerVals(I)
        Next I

    End Function

#End Region
End Module
End Namespace
