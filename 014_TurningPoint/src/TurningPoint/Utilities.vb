' Rewrites tag data stored on PowerPoint presentations, slides and shapes into a new naming and
' value layout. UpdatePresentation walks the slides from last to first, renaming slide types,
' turning old style and format tags into new ones, and swapping some slides for freshly inserted
' ones. UpdateShapeTags2008 reads each embedded Microsoft Graph chart and stores a numeric
' chart-type tag on its shape. ConvertMacPresentation refreshes aliases when stored text no longer
' matches the shapes. ConvertDelimiters and ConvertPresDelimiters replace old separator characters
' with the ones held in m_oSettings. Both update routines set the shared m_bWSCExit flag while
' they run and clear it in Finally.
Imports System.IO
Imports Microsoft.Office.Core

Imports XL = Microsoft.Office.Interop.Excel
Imports PPT = Microsoft.Office.Interop.PowerPoint
Imports MSGRAPH = Microsoft.Office.Interop.Graph
Namespace TurningPoint
Module Utilities

#Region "Version Conversions"
#Region "Update Presentation"
    ''' <summary>
    ''' Converts every slide of NewPres in place. The progress bar goes up once per slide. An
    ''' exception not caught by one of the inner handlers ends the loop early, but the Finally block
    ''' still clears m_bWSCExit and closes the progress form.
    ''' </summary>
    Public Sub UpdatePresentation(ByRef NewPres As PPT.Presentation)
        'Version Conversions
        'Convert Active Presentation
        m_bWSCExit = True
        Dim iSlideCnt As Integer

        Dim oShape, NewChart As PPT.Shape
        Dim CurSlide As PPT.Slide
        Dim arrTags(6) As String
        Dim sSlideGUID As String
        Dim sNewGUID As String
        Dim i As Integer
        Dim sTagNames, sTemp, sTagAry() As String
        Dim vPadSlide As PPT.Slide
        Dim frmProgress As New frmProgress
        Try
            frmProgress.lblCaption.Text = CStr(DISPLAYTEXT("Utils-ProgessUpdate"))
            frmProgress.PBar.Value = 0
            frmProgress.PBar.Maximum = NewPres.Slides.Count
            frmProgress.Show()
            Application.DoEvents()

            'Create presentation level tag array
            sTagNames = "PPTVersion" & m_oSettings.DEL1 & "IsGameShow" & m_oSettings.DEL1 & "AutoChangeTCL" & m_oSettings.DEL1 & _
                        "ChartRefresh" & m_oSettings.DEL1 & "ResponseReminder" & m_oSettings.DEL1 & "CounterValue" & m_oSettings.DEL1 & _
                        "AutoDisplayChart" & m_oSettings.DEL1 & "AllowDuplicates" & m_oSettings.DEL1 & "ValueFormat" & m_oSettings.DEL1 & _
                        "ChartLabelType" & m_oSettings.DEL1 & "PercentFormat" & m_oSettings.DEL1 & "ChartsReviewOnly" & m_oSettings.DEL1 & _
                        "MatchBulletColors" & m_oSettings.DEL1 & "MatchChartColors" & m_oSettings.DEL1 & "AccumulateTP" & m_oSettings.DEL1 & _
                        "TotalTeams" & m_oSettings.DEL1 & "LBParticipants" & m_oSettings.DEL1 & "AccumulatePP" & m_oSettings.DEL1 & _
                        "ZPercentFormat" & m_oSettings.DEL1 & "StatisticalFormat" & m_oSettings.DEL1 & "UseCIChartColors"
            'Remove from presentation
            sTagAry = sTagNames.Split(CChar(m_oSettings.DEL1))
            ' Each presentation-level tag in the list is deleted on its own, inside its own empty
            ' handler, so a failed delete does not stop the others.
            For i = 0 To sTagAry.Length - 1
                Try
                    NewPres.Tags.Delete(sTagAry(i))
                Catch
                End Try
            Next
            sTagNames = ""

            ReDim sTagAry(0)

            ' Going from the last slide to the first means that inserting or deleting near the
            ' current slide leaves the lower, not yet visited indexes unchanged.
            For iSlideCnt = NewPres.Slides.Count To 1 Step -1
                frmProgress.PBar.Value += 1
                CurSlide = NewPres.Slides(iSlideCnt)
                'Convert slide tags to slide GUID
                If CurSlide.Tags("SlideGUID") <> "" Or CurSlide.Tags("SlideType") = "vPad" Then
                    ReadTags(iSlideCnt, False)
                    CurSlide.Select()

                    If CurSlide.Tags("SlideType") <> "vPad" Then

                        ' Keeps only the text before the first "¤", so "ABC¤1" becomes "ABC". If
                        ' there is no marker, IndexOf returns -1 and Substring throws; the outer
                        ' handler catches that and ends the whole conversion.
                        sSlideGUID = CurSlide.Tags("SlideGUID").Substring(0, CurSlide.Tags("SlideGUID").IndexOf("¤"))
                        CurSlide.Tags.Add("SlideGUID", sSlideGUID)
                        CurSlide.Tags.Add("SlideID", sSlideGUID)
                        CurSlide.Tags.Add("SlideOrder", "1")
                    End If

                    ' Old slide type names become letter codes. Demographic, SS and TA slides all
                    ' become Q, each with an extra flag tag set to "True".
                    Select Case CurSlide.Tags("SlideType")
                        'Update slidetypes
                        Case "Question"
                            CurSlide.Tags.Add("SlideType", "Q")
                        Case "Demographic"
                            CurSlide.Tags.Add("SlideType", "Q")
                            CurSlide.Tags.Add("Demographic", "True")
                        Case "SS"
                            CurSlide.Tags.Add("SlideType", "Q")
                            CurSlide.Tags.Add("SpeedScoring", "True")
                        Case "vPad"
                            ' The code takes the slide at iSlideCnt + 1 to be the newly inserted
                            ' one and deletes the old one. The replacement then sits at index
                            ' iSlideCnt, which is why the slide is fetched again further down.
                            m_oSlides.InsertNewSlide(Slides.TPSlideType.vPadLogIn, 2)
                            CurSlide = NewPres.Slides(iSlideCnt + 1)
                            NewPres.Slides(iSlideCnt).Delete()
                            CurSlide.Tags.Add("SlideType", "V")
                        Case "TA"
                            CurSlide.Tags.Add("SlideType", "Q")
                            CurSlide.Tags.Add("TeamAssign", "True")
                        Case "TB"
                            m_oSlides.InsertNewSlide(Slides.TPSlideType.TeamBoard, 2)
                            CurSlide = NewPres.Slides(iSlideCnt + 1)
                            NewPres.Slides(iSlideCnt).Delete()
                            CurSlide.Tags.Add("TeamsinLeaderboard", NewPres.Tags("TotalTeams"))
                            CurSlide.Tags.Add("AccumulatePoints", NewPres.Tags("AccumulateTP"))
                        Case "PB"
                            m_oSlides.InsertNewSlide(Slides.TPSlideType.PartBoard, 2)
                            CurSlide = NewPres.Slides(iSlideCnt + 1)
                            NewPres.Slides(iSlideCnt).Delete()
                            CurSlide.Tags.Add("PartsinLeaderboard", NewPres.Tags("LBParticipants"))
                            CurSlide.Tags.Add("AccumulatePoints", NewPres.Tags("AccumulatePP"))
                        Case "ES"
                            CurSlide.Tags.Add("SlideType", "E")
                        Case "FB"
                            CurSlide.Tags.Add("SlideType", "F")
                        Case "MM"
                            CurSlide.Tags.Add("SlideType", "M")
                    End Select

                    'Convert CDType values
                    Try

                        ' If the slide has no CountdownNew shape, this call throws, and the
                        ' handler skips the whole countdown block. The same applies if Style
                        ' cannot be read as a number for the Integer cases.
                        oShape = CurSlide.Shapes("CountdownNew")
                        Select Case oShape.Tags("Style")
                            Case 0
                                oShape.Tags.Add("CDType", "Style_BallDrop")
                            Case 1
                                oShape.Tags.Add("CDType", "Style_Letter")
                            Case 2
                                oShape.Tags.Add("CDType", "Style_Clock")
                            Case 3
                                oShape.Tags.Add("CDType", "Style_Timer")
                            Case 4
                                ' Styles 4 and 5 get no CDType tag here. Instead, the countdown is
                                ' handed to the ResponseReminders object.
                                m_oResponseReminders.AddTranslatedCountdown(CurSlide, 4)
                            Case 5
                                m_oResponseReminders.AddTranslatedCountdown(CurSlide, 5)
                            Case 6
                                oShape.Tags.Add("CDType", "Style_Sunset")
                            Case 7
                                oShape.Tags.Add("CDType", "Style_NoVote")
                                oShape.Tags.Delete("CDTimeLeft")
                        End Select
                        ' Val gives 0 for an empty or non-numeric CountdownSeconds tag, so "30"
                        ' stores 30 and a missing tag stores 0.
                        oShape.Tags.Add("CDTimeLimit", Val(CurSlide.Tags("CountdownSeconds")))
                    Catch ex As Exception
                    End Try
                    'Convert rsptcounter Style values
                    Try
                        oShape = CurSlide.Shapes("ResponseCounter")
                        Select Case oShape.Tags("Style")
                            Case 0 'ResponseReminders.RespCounterStyle.style_FlagPole
                                oShape.Tags.Add("RCType", "Style_FlagPole")
                            Case 1 'ResponseReminders.RespCounterStyle.style_Meter
                                oShape.Tags.Add("RCType", "Style_Meter")
                            Case 2 'ResponseReminders.RespCounterStyle.style_Bubble
                                ' Style 2 is not re-tagged. The old shape is removed and a new
                                ' bubble counter is built in its place.
                                oShape.Delete()
                                m_oResponseReminders.AddResponseCounter(CurSlide, ResponseReminders.RespCounterStyle.Style_Bubble)
                            Case 3 'ResponseReminders.RespCounterStyle.Style_Gauge
                                oShape.Tags.Add("RCType", "Style_Gauge")
                            Case 4 'ResponseReminders.RespCounterStyle.Style_Liquid
                                oShape.Tags.Add("RCType", "Style_Liquid")
                        End Select
                    Catch ex As Exception
                    End Try

                    'Convert Bullet List Objects to store Text Length Values
                    If CurSlide.Tags("SlideType") = "Q" Then
                        Try
                            oShape = CurSlide.Shapes("TPAnswers")
                            oShape.Tags.Add("TextLength", oShape.TextFrame.TextRange.Text.Length.ToString)
                            oShape.Tags.Add("FontSize", oShape.TextFrame.TextRange.Font.Size.ToString)
                            oShape.Tags.Add("BulletType", oShape.TextFrame.TextRange.ParagraphFormat.Bullet.Style.ToString)
                        Catch ex As Exception
                            'Do nothing
                        End Try

                    End If
                    'convert chart type tags
                    Try
                        ' The slide-level chart name moves to a numeric code on the TPChart shape.
                        ' If the slide has no such shape, the lookup throws before the old slide
                        ' tag is deleted, so that tag stays.
                        oShape = CurSlide.Shapes("TPChart")
                        Select Case CurSlide.Tags("ChartType")
                            Case "Horizontal"
                                oShape.Tags.Add("ChartType", "3")
                            Case "Vertical"
                                oShape.Tags.Add("ChartType", "0")
                            Case "OffSet"
                                oShape.Tags.Add("ChartType", "4")
                            Case "3DPie"
                                oShape.Tags.Add("ChartType", "1")
                            Case "DisPie"
                                oShape.Tags.Add("ChartType", "2")
                        End Select
                        CurSlide.Tags.Delete("ChartType")
                        oShape.Tags.Delete("TemplateChart")
                    Catch ex As Exception
                        'Do nothing
                    End Try

                    ' Fetched again by index because a vPad, TB or PB case may have replaced the
                    ' slide that CurSlide held.
                    CurSlide = NewPres.Slides(iSlideCnt)
                    If CurSlide.Tags("SlideType") <> "T" And CurSlide.Tags("SlideType") <> "P" And CurSlide.Tags("SlideType") <> "V" Then
                        'convert Value type from PercentFormat tags
                        Try
                            ' "Count" becomes "0". Any other value takes its format from
                            ' PercentFormat: for example "0.0%" stays "0.0%", while an empty or
                            ' unknown value falls back to "0%". PercentFormat is deleted only on
                            ' this branch.
                            If CurSlide.Tags("ValueFormat") = "Count" Then
                                CurSlide.Tags.Add("ValueFormat", "0")
                            Else
                                Select Case CurSlide.Tags("PercentFormat")
                                    Case "0%"
                                        CurSlide.Tags.Add("ValueFormat", "0%")
                                    Case "0.0%"
                                        CurSlide.Tags.Add("ValueFormat", "0.0%")
                                    Case "0.00%"
                                        CurSlide.Tags.Add("ValueFormat", "0.00%")
                                    Case Else
                                        CurSlide.Tags.Add("ValueFormat", "0%")
                                End Select
                                CurSlide.Tags.Delete("PercentFormat")
                            End If
                        Catch
                        End Try

                        'Convert ReviewOnly tags
                        Try
                            ' Only an exact "Yes" gives "True". A missing tag reads as an empty
                            ' string and gives "False".
                            If CurSlide.Tags("ChartsReviewOnly") <> "Yes" Then
                                CurSlide.Tags.Add("ReviewOnly", "False")
                            Else
                                CurSlide.Tags.Add("ReviewOnly", "True")
                            End If
                        Catch
                        End Try

                        'Convert to AutoAdvance tag
                        Try
                            ' Any non-empty AutoDisplayChart value, whatever it holds, turns off
                            ' AutoAdvance.
                            If CurSlide.Tags("AutoDisplayChart") <> "" Then
                                CurSlide.Tags.Add("AutoAdvance", "False")
                            End If
                        Catch
                        End Try

                        'Convert to ComparativeSlide tag
                        Try
                            If CurSlide.Tags("Comparativeslide") <> "" Then
                                ' Keeps the part before the first DEL1. A value without DEL1 makes
                                ' Substring throw, and the tag is then left as it was.
                                CurSlide.Tags.Add("ComparativeSlide", CurSlide.Tags("Comparativeslide").Substring(0, CurSlide.Tags("Comparativeslide").IndexOf(m_oSettings.DEL1)))
                            End If
                        Catch ex As Exception
                        End Try

                        'Convert ShowBubbleSize Tag
                        Try
                            If CurSlide.Tags("ShowBubbleSize") = "Yes" Then
                                CurSlide.Tags.Add("ShowBubbleSize", "True")
                            Else
                                CurSlide.Tags.Add("ShowBubbleSize", "False")
                            End If
                        Catch ex As Exception
                        End Try

                        ' All three deletes share one handler, so if one throws, the ones after it
                        ' are skipped.
                        Try
                            CurSlide.Tags.Delete("ChartsReviewOnly")
                            CurSlide.Tags.Delete("AutoDisplayChart")
                            CurSlide.Tags.Delete("ResponseReminder")
                        Catch
                        End Try
                    End If
                End If
                'convert Ranking tags
                CurSlide = NewPres.Slides(iSlideCnt)
                Try
                    If CurSlide.Tags("RankingChartSlide") <> "" Then
                        ' CType turns "False" into False, and Exit Try then leaves the slide
                        ' untouched. A value that is not a Boolean string throws and is swallowed
                        ' by the handler.
                        If Not CType(CurSlide.Tags("RankingChartSlide"), Boolean) Then Exit Try
                        ReadTags(iSlideCnt, False)
                        ' Gives the ranking slide a new 32-character uppercase hex GUID, made by
                        ' removing the hyphens from a new Guid.
                        CurSlide.Tags.Add("SlideGUID", Guid.NewGuid.ToString().ToUpper().Replace("-", ""))
                        Dim arrValues() As String
                        Dim intArrCount As Integer
                        Dim objRankChart As MSGRAPH.Chart
                        ' A YTitle tag selects a two-axis bubble chart (ChartType tag "22").
                        ' Without it, an X-only chart (tag "21") is used with XTitle as the chart
                        ' title.
                        If CurSlide.Tags("YTitle") <> "" Then
                            CurSlide.Shapes("TPChart").Delete()
                            m_oCharts.InsertRankingChart(CurSlide, Charts.TPChartType.RnkBubble)
                            CurSlide.Shapes("TPChart").Tags.Add("ChartType", "22")
                            ' The item count comes from the Values tag of the slide just before
                            ' this one. On the first slide, Slides(0) throws and the rest of the
                            ' ranking conversion is skipped.
                            arrValues = Split(NewPres.Slides(iSlideCnt - 1).Tags("Values"), m_oSettings.DEL1)
                            intArrCount = arrValues.Length
                            objRankChart = CurSlide.Shapes("TPChart").OLEFormat.Object
                            With objRankChart.Axes(CInt(MSGRAPH.XlAxisType.xlCategory))
                                .HasTitle = True
                                .TickLabels.Font.Size = 12
                                .AxisTitle.Text = CurSlide.Tags("XTitle")
                                .AxisTitle.Font.Size = 18
                                .MaximumScale = intArrCount
                                .MinimumScale = 0
                                ' VB's / gives a Double, so 6 values set the axis to 0–6 with
                                ' major unit and crossing at 3, and 5 values give 2.5.
                                .MajorUnit = intArrCount / 2
                                .MinorUnit = 1
                                .CrossesAt = intArrCount / 2
                            End With
                            With objRankChart.Axes(CInt(MSGRAPH.XlAxisType.xlValue))
                                .HasTitle = True
                                .TickLabels.Font.Size = 12
                                .AxisTitle.Text = CurSlide.Tags("YTitle")
                                .AxisTitle.Font.Size = 18
                                .AxisTitle.Orientation = 90
                                .MaximumScale = intArrCount
                                .MinimumScale = 0
                                .MajorUnit = intArrCount / 2
                                .MinorUnit = 1
                                .CrossesAt = intArrCount / 2
                            End With
                            If CurSlide.Tags("ZTitle") <> "" Then
                                objRankChart.HasTitle = True
                                objRankChart.ChartTitle.Text = DISPLAYTEXT("Ranking-BubbleSize") & " = " & CurSlide.Tags("ZTitle")
                                objRankChart.ChartTitle.Font.Size = 18
                            End If
                        Else
                            CurSlide.Shapes("TPChart").Delete()
                            m_oCharts.InsertRankingChart(CurSlide, Charts.TPChartType.RnkXOnly)
                            CurSlide.Shapes("TPChart").Tags.Add("ChartType", "21")
                            objRankChart = CurSlide.Shapes("TPChart").OLEFormat.Object
                            objRankChart.HasTitle = True
                            objRankChart.ChartTitle.Text = CurSlide.Tags("XTitle")
                            objRankChart.ChartTitle.Font.Size = 18
                        End If
                        CurSlide.Tags.Add("SlideType", "R")
                        CurSlide.Tags.Delete("ChartType")
                    Else
                        ' For slides that are not ranking charts, a positive RankItemNum drops by
                        ' one ("3" becomes "2"). Zero, empty or non-numeric values are left alone.
                        If Val(CurSlide.Tags("RankItemNum")) > 0 Then
                            CurSlide.Tags.Add("RankItemNum", CStr(Val(CurSlide.Tags("RankItemNum")) - 1))
                        End If
                        If CurSlide.Tags("NoPreference") = "" Then
                            CurSlide.Tags.Add("NoPreference", "False")
                        End If
                    End If
                Catch
                End Try
                ' ReadTags only deletes the file at its fixed path if that file exists.
                ReadTags(iSlideCnt, True)
                Application.DoEvents()
            Next
        Catch ex As Exception
        Finally
            m_bWSCExit = False
            frmProgress.Close()
            frmProgress = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Tags each TPChart shape in Pres with a TPChartType code worked out from the live Microsoft
    ''' Graph chart type. Shapes are walked from last to first within each slide. Any error on one
    ''' chart is swallowed and the loop goes on to the next shape.
    ''' </summary>
    Public Sub UpdateShapeTags2008(ByRef Pres As PPT.Presentation)

        m_bWSCExit = True

        Dim sGraph As MSGRAPH.Chart
        Dim iSldCnt, iSldPos, iShpCnt As Integer
        Dim vCType As Integer
        Dim frmProgress As New frmProgress
        Try


            frmProgress.lblCaption.Text = CStr(DISPLAYTEXT("Utils-ProgessUpdate"))
            frmProgress.PBar.Value = 0
            frmProgress.PBar.Maximum = Pres.Slides.Count
            frmProgress.Show()
            Application.DoEvents()


            For iSldPos = 1 To Pres.Slides.Count
                frmProgress.PBar.Value += 1
                For iShpCnt = Pres.Slides(iSldPos).Shapes.Count To 1 Step -1
                    If Pres.Slides(iSldPos).Shapes(iShpCnt).Name = "TPChart" Then
                        Try
                            ' Reading OLEFormat.Object activates the embedded Graph server. That
                            ' is why its Application is quit and the COM reference released below,
                            ' once the type has been read.
                            sGraph = CType(Pres.Slides(iSldPos).Shapes(iShpCnt).OLEFormat.Object, MSGRAPH.Chart)
                            Select Case sGraph.ChartType
                                Case MSGRAPH.XlChartType.xl3DPieExploded
                                    vCType = Charts.TPChartType.DisPie
                                Case MSGRAPH.XlChartType.xlDoughnut
                                    vCType = Charts.TPChartType.Doughnut
                                Case MSGRAPH.XlChartType.xlBarClustered
                                    vCType = Charts.TPChartType.Horizontal
                                Case MSGRAPH.XlChartType.xlLine
                                    vCType = Charts.TPChartType.MMLine
                                Case MSGRAPH.XlChartType.xlCylinderBarClustered
                                    vCType = Charts.TPChartType.Offset
                                Case MSGRAPH.XlChartType.xl3DPie
                                    vCType = Charts.TPChartType.Pie
                                Case MSGRAPH.XlChartType.xlBubble3DEffect
                                    vCType = Charts.TPChartType.RnkBubble
                                Case MSGRAPH.XlChartType.xl3DColumn
                                    vCType = Charts.TPChartType.RnkXOnly
                                Case MSGRAPH.XlChartType.xlCylinderColClustered
                                    vCType = Charts.TPChartType.Vertical
                            End Select
                            ' Val takes the leading number, so a version string of "12.0"
                            ' refreshes the chart and "11.0" does not.
                            If Val(PPApp.Version) > 11 Then
                                sGraph.Refresh()
                                Application.DoEvents()
                            End If
                            sGraph.Application.Quit()
                            ReleaseCOMObjects(sGraph)
                            ' The tag is written only after the chart objects are released. If any
                            ' earlier step throws, this shape gets no ChartType tag.
                            Pres.Slides(iSldPos).Shapes(iShpCnt).Tags.Add("ChartType", vCType.ToString)
                        Catch ex As Exception

                        End Try
                    End If
                Next
            Next
        Catch ex As Exception

        Finally
            m_bWSCExit = False
            frmProgress.Close()
            frmProgress = Nothing
        End Try
    End Sub

#End Region
    ''' <summary>
    ''' Both parameters are ignored by this body.
    ''' </summary>
    Private Sub ReadTags(ByVal Slide As Integer, ByVal Converted As Boolean)
        If File.Exists("C:\ReadTags.tag") Then
            File.Delete("C:\ReadTags.tag")
        End If
    End Sub
#Region "Convert Mac Presentation"
    ''' <summary>
    ''' Updates aliases only on slides that carry a SlideGUID. The answers shape is checked first.
    ''' The question shape is checked only when the answers did not already trigger an update, so
    ''' UpdateAliases runs at most once per slide.
    ''' </summary>
    Public Sub ConvertMacPresentation(ByRef oPres As PPT.Presentation)
        Dim bAliasesUpdated As Boolean = False
        Dim CurSlide As PPT.Slide

        For Each CurSlide In oPres.Slides()
            If CurSlide.Tags("SlideGUID") <> "" Then

                bAliasesUpdated = False
                If Not (GetShape(CurSlide, "TPAnswers") Is Nothing) Then
                    ' The stored AnswerText tag is compared with the live text. A difference means
                    ' the text was edited, so the aliases and the chart are refreshed from the
                    ' slide.
                    If CurSlide.Shapes("TPAnswers").Tags("AnswerText") <> CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Text Then
                        UpdateAliases(CurSlide)
                        CheckForChartUpdate(CurSlide, True)
                        bAliasesUpdated = True
                    End If
                End If
                ' This parses as (GetShape(...) Is Nothing) = False, meaning the TPQuestion shape
                ' exists, combined with And Not bAliasesUpdated.
                If GetShape(CurSlide, "TPQuestion") Is Nothing = False And Not bAliasesUpdated Then
                    If CurSlide.Tags("QuestionAlias") <> CurSlide.Shapes("TPQuestion").TextFrame.TextRange.Text Then
                        UpdateAliases(CurSlide)
                    End If
                End If
            End If

        Next

        ' After the loop, CurSlide holds the last slide visited, or Nothing when the presentation
        ' has no slides.
        ReleaseCOMObjects(CurSlide)
        CurSlide = Nothing
    End Sub
    ''' <summary>
    ''' Replaces "¤" with the current DEL1 in four list-valued slide tags, then marks the slide with
    ''' Delimiters = "3.1". Tags that are empty are skipped.
    ''' </summary>
    Public Sub ConvertDelimiters(ByRef oSlide As PPT.Slide)
        Try
            If oSlide.Tags("RankId").ToString() <> "" Then
                oSlide.Tags.Add("RankId", oSlide.Tags("RankId").Replace("¤", m_oSettings.DEL1))
            End If
            If oSlide.Tags("Values").ToString() <> "" Then
                oSlide.Tags.Add("Values", oSlide.Tags("Values").Replace("¤", m_oSettings.DEL1))
            End If
            If oSlide.Tags("AnswersAlias").ToString() <> "" Then
                oSlide.Tags.Add("AnswersAlias", oSlide.Tags("AnswersAlias").Replace("¤", m_oSettings.DEL1))
            End If
            If oSlide.Tags("ComparativeLinks").ToString() <> "" Then
                oSlide.Tags.Add("ComparativeLinks", oSlide.Tags("ComparativeLinks").Replace("¤", m_oSettings.DEL1))
            End If

            oSlide.Tags.Add("Delimiters", "3.1")
        Catch ex As Exception
            ' On an exception, the text of that exception is shown to the user, and the Delimiters
            ' marker is not written, so the slide stays unmarked.
            TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Applies three replacements to every presentation tag value: "¤" becomes DEL1, "§" becomes
    ''' DEL2 and "¬" becomes DEL3.
    ''' </summary>
    Public Sub ConvertPresDelimiters(ByVal oPres As PPT.Presentation)
        Dim iCnt As Integer
        Try
            For iCnt = 1 To oPres.Tags.Count
                ' Adding a tag under an existing name replaces its value. Each of the three lines
                ' reads the value again, so the replacements build on one another.
                oPres.Tags.Add(oPres.Tags.Name(iCnt), oPres.Tags.Value(iCnt).Replace("¤", m_oSettings.DEL1))
                oPres.Tags.Add(oPres.Tags.Name(iCnt), oPres.Tags.Value(iCnt).Replace("§", m_oSettings.DEL2))
                oPres.Tags.Add(oPres.Tags.Name(iCnt), oPres.Tags.Value(iCnt).Replace("¬", m_oSettings.DEL3))
                ' Unlike the For bound, which is evaluated once, Tags.Count is read again here on
                ' every pass.
                If iCnt = oPres.Tags.Count Then Exit For
            Next
            ' The Delimiters tag is added after the loop, so its own value is never run through
            ' the replacements.
            oPres.Tags.Add("Delimiters", "3.1")
        Catch ex As Exception
            TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

#End Region

#End Region

End Module
End Namespace
