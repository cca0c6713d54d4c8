' Keeps a slide's answer text, percentage placeholders, stored tags and chart in step after the
' answer text is edited. UpdatePercentageText rebuilds the TPPercentages shape so it has one
' value-format line per TPAnswers paragraph. UpdateAliases copies question and answer text into
' slide tags and realigns the Values list with the answers. ClearEmptyParagraphs trims blank
' answer paragraphs and keeps at most ten. CheckForChartUpdate compares the answer shape with tags
' saved on its last run (and with the oldNumAnswers and AnswerText tags UpdateAliases may write),
' then rebuilds or refreshes the chart and saves new tags. They share m_oSettings, PPApp,
' m_oCharts, m_oCurrentSlide and m_sCurSelShapeName.
Imports System.Math
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports VB = Microsoft.VisualBasic
Imports System.Drawing
Imports System

Namespace TurningPoint
Partial Module ControlModule

#Region "Module Level Variable"



#End Region

#Region "PUBLIC SUB ROUTINE"

#Region "Slide related"

#Region "ConvertSlides"

    ''' <summary>
    ''' Rebuilds the whole percentage text as a single string and assigns it at the end. Pass Reset
    ''' as True to force a rebuild even when responses exist and the paragraph counts already match.
    ''' </summary>
    Public Sub UpdatePercentageText(ByRef oSlide As PowerPoint.Slide, Optional ByVal Reset As Boolean = False)
        Dim bReset As Boolean = False
        Dim iCurPara, idificulty, jj As Integer
        Dim oShp As PowerPoint.Shape
        Dim oPerShape As PowerPoint.Shape
        Dim sTemp As String
        ' A slide without either the TPAnswers or the TPPercentages shape is left untouched.
        Try
            oShp = oSlide.Shapes("TPAnswers")
            oPerShape = oSlide.Shapes("TPPercentages")
        Catch ex As Exception
            Exit Sub
        End Try

        ' When responses are recorded and the two shapes already have equal paragraph counts, the
        ' percentages are kept as they are.
        If Not Reset Then
            If IsNumeric(oSlide.Tags("ResponseCount")) AndAlso Val(oSlide.Tags("ResponseCount")) > 0 Then
                If oPerShape.TextFrame.TextRange.Paragraphs(-1).Count = oShp.TextFrame.TextRange.Paragraphs(-1).Count Then Exit Sub
            End If
        End If

        ' The old percentage paragraphs are removed first, so no stale values survive. The font
        ' size is copied so the line heights can match the answers.
        oPerShape.TextFrame.TextRange.Paragraphs(-1).Delete()
        oSlide.Shapes("TPPercentages").TextFrame.TextRange.Font.Size = oSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size

        ' Each answer paragraph adds one format string to sTemp. A slide ValueFormat tag overrides
        ' the presentation's ChartValueFormat. For example, a tag of "0%" with three one-line
        ' answers on a version above 11 gives "0%" & vbCr repeated three times.
        With oShp.TextFrame.TextRange
            For iCurPara = 1 To .Paragraphs(-1).Count

                If oSlide.Tags("ValueFormat") <> "" Then
                    sTemp = sTemp & oSlide.Tags("ValueFormat")
                Else
                    sTemp = sTemp & m_oSettings.PresentationSettings.ChartValueFormat
                End If

                ' While the percentage shape has fewer paragraphs than the answers, format text is
                ' appended to it, so the height comparison below has text to measure. The
                ' assignment at the end replaces all of it.
                If oPerShape.TextFrame.TextRange.Paragraphs(-1).Count < .Paragraphs(-1).Count Then

                    If oSlide.Tags("ValueFormat") <> "" Then
                        oPerShape.TextFrame.TextRange.Paragraphs(-1).InsertAfter(oSlide.Tags("ValueFormat"))
                    Else
                        oPerShape.TextFrame.TextRange.Paragraphs(-1).InsertAfter(m_oSettings.PresentationSettings.ChartValueFormat)
                    End If

                End If

                ' If the percentage line and the answer paragraph differ in height, vertical tabs
                ' (Chr(11), a line break inside a paragraph) are added, one fewer than the
                ' answer's line count. An answer wrapped over three lines gets two, which keeps
                ' the next value level with the next answer. The last answer gets none.
                If oPerShape.TextFrame.TextRange.Paragraphs(oPerShape.TextFrame.TextRange.Paragraphs(-1).Count).BoundHeight <> .Paragraphs(iCurPara).BoundHeight Then
                    If iCurPara < .Paragraphs(-1).Count Then
                        idificulty = .Paragraphs(iCurPara).Lines(-1).Count
                        idificulty -= 1
                        For jj = 1 To idificulty
                            sTemp = sTemp & Chr(11)
                        Next
                    End If
                End If

                ' Versions above 11 separate paragraphs with vbCr. Older versions use vbCrLf.
                If Val(PPApp.Version) > 11 Then
                    sTemp = sTemp & vbCr
                Else
                    sTemp = sTemp & vbCrLf
                End If

            Next
        End With

        oSlide.Shapes("TPPercentages").TextFrame.TextRange.Text = sTemp
    End Sub


    ''' <summary>
    ''' Only works when auto-update of aliases is on, either from the slide tag or from the
    ''' presentation default. It rewrites QuestionAlias, AnswersAlias and Values, and for
    ''' response-only slides also the answer-shape tags that CheckForChartUpdate compares.
    ''' </summary>
    Public Sub UpdateAliases(ByRef oSlide As PowerPoint.Slide)
        ' Values holds one label per answer, joined by DEL1. It is read before the answers are
        ' trimmed, so positions refer to the old answer order.
        Dim sAliases() As String = Split(oSlide.Tags("Values"), m_oSettings.DEL1)
        Dim sValues As String
        Dim bAutoUpdate As Boolean = m_oSettings.PresentationSettings.AutoUpdateAliases
        Dim i As Byte
        Dim oAnswerShape As PowerPoint.Shape
        Dim oParagraph As PowerPoint.TextRange
        Dim oParagraphs As PowerPoint.TextRange
        Dim sTemp As String
        Dim oQuestionShape As PowerPoint.Shape
        'CONS: VR-1751 3.6.1.11- Errors trying to subtract empty cells in Answer aliases 
        'using new Aliases format
        Try
            ' A missing question or answer shape leaves its variable Nothing. The checks below
            ' then skip that part.
            oQuestionShape = oSlide.Shapes("TPQuestion")
        Catch ex As Exception

        End Try

        Try
            oAnswerShape = oSlide.Shapes("TPAnswers")
        Catch ex As Exception
        End Try

        ' A non-empty slide-level AutoUpdateAliases tag wins over the presentation setting. CBool
        ' needs it to read as a Boolean, such as "True".
        If oSlide.Tags("AutoUpdateAliases") <> "" Then
            bAutoUpdate = CBool(oSlide.Tags("AutoUpdateAliases"))
        End If

        If bAutoUpdate Then
            If Not oQuestionShape Is Nothing Then
                ' The stored alias has soft line breaks turned into spaces. A question containing
                ' Chr(11) therefore never equals its tag and is rewritten on each call.
                If oSlide.Tags("QuestionAlias") <> oQuestionShape.TextFrame.TextRange.Text Then oSlide.Tags.Add("QuestionAlias", oQuestionShape.TextFrame.TextRange.Text.Replace(Chr(11), " "))
            End If

            If Not oAnswerShape Is Nothing Then
                oParagraphs = oAnswerShape.TextFrame.TextRange.Paragraphs(-1)
                ' Blank paragraphs are removed first, so the alias list and the value list both
                ' line up with the answers that remain.
                ClearEmptyParagraphs(oParagraphs)
                ' Each branch strips that version's paragraph terminator and turns soft breaks
                ' into spaces. Every answer is prefixed with DEL1.
                If Val(PPApp.Version) > 11 Then
                    For Each oParagraph In oParagraphs
                        sTemp = sTemp & m_oSettings.DEL1 & oParagraph.Text.Replace(vbCr, "").Replace(Chr(11), " ")
                    Next
                ElseIf Val(PPApp.Version) = 10 Then
                    oParagraphs = oAnswerShape.TextFrame.TextRange.Paragraphs(-1)
                    For Each oParagraph In oParagraphs
                        sTemp = sTemp & m_oSettings.DEL1 & oParagraph.Text.Replace(vbCr, "").Replace(Chr(11), " ").Replace(vbCr, "").Replace(vbLf, "")
                    Next
                Else
                    For Each oParagraph In oParagraphs
                        sTemp = sTemp & m_oSettings.DEL1 & oParagraph.Text.Replace(vbCrLf, "").Replace(Chr(11), " ")
                    Next
                End If

                ' Builds one value per remaining answer. Missing or empty old values are filled
                ' in, and old values past the last answer are dropped. For example, old values
                ' "Correct" and "" with four answers give Correct, No Value, Incorrect, Incorrect.
                ' The Byte index is enough because ClearEmptyParagraphs keeps at most ten
                ' paragraphs.
                For i = 0 To CByte(oParagraphs.Count - 1)

                    If i >= sAliases.Length Then
                        'This must be the newly added numeric answer option.
                        If Array.IndexOf(sAliases, "Correct") >= 0 Then
                            sValues &= m_oSettings.DEL1 & "Incorrect"
                        Else
                            sValues &= m_oSettings.DEL1 & "No Value"
                        End If
                    Else
                        If sAliases(i) = "" Then
                            sValues &= m_oSettings.DEL1 & "No Value"
                        Else
                            sValues &= m_oSettings.DEL1 & sAliases(i)
                        End If
                    End If

                Next
                ' Substring drops the leading DEL1 that the loops put before the first entry.
                oSlide.Tags.Add("AnswersAlias", sTemp.Substring(m_oSettings.DEL1.Length))

                oSlide.Tags.Add("Values", sValues.Substring(m_oSettings.DEL1.Length))

                ' For response-only slides, the answer count and the joined answer text
                ' (delimiters removed) are stored where CheckForChartUpdate reads them as
                ' oldNumAnswers and AnswerText.
                If oSlide.Tags("ResponsesOnly") = "true" Then
                    oAnswerShape.Tags.Add("oldNumAnswers", CStr(oParagraphs.Count))
                    oAnswerShape.Tags.Add("AnswerText", sTemp.Replace(m_oSettings.DEL1, ""))
                End If

                oParagraphs = Nothing
            End If
        End If

        oParagraph = Nothing
        oQuestionShape = Nothing
        oAnswerShape = Nothing
    End Sub

    ''' <summary>
    ''' Deletes blank paragraphs from the last to the first, so deleting one does not shift the
    ''' paragraphs still to be checked. It then keeps only the first ten. Because CurRange is ByRef,
    ''' the caller's range may be replaced.
    ''' </summary>
    Public Sub ClearEmptyParagraphs(ByRef CurRange As PowerPoint.TextRange)
        Dim ParaNum As Integer
        If Val(PPApp.Version) > 11 Then
            For ParaNum = CurRange.Count To 1 Step -1
                If CurRange.Paragraphs(ParaNum).Text.Replace(vbCr, "") = "" Then
                    CurRange.Paragraphs(ParaNum).Delete()
                End If
            Next
            ' Deleting the last paragraph can leave a trailing vbCr, so that final character is
            ' removed too.
            If CurRange.Text.EndsWith(vbCr) Then
                CurRange.Characters(CurRange.Characters(-1).Count).Delete()
            End If
        ElseIf Val(PPApp.Version) = 10 Then
            For ParaNum = CurRange.Paragraphs(-1).Count To 1 Step -1
                If CurRange.Paragraphs(ParaNum).Text.Replace(vbCrLf, "").Replace(vbCr, "") = "" Then
                    CurRange.Paragraphs(ParaNum).Delete()
                    ' On version 10 the range is reloaded after each delete, from the TPAnswers
                    ' shape of m_oCurrentSlide.
                    CurRange = m_oCurrentSlide.Shapes("TPAnswers").TextFrame.TextRange
                End If
            Next

        Else
            For ParaNum = CurRange.Count To 1 Step -1
                If CurRange.Paragraphs(ParaNum).Text.Replace(vbCrLf, "") = "" Then
                    CurRange.Paragraphs(ParaNum).Delete()
                End If
            Next
        End If

        'CONS: CER VR-2161 IN C4
        If Val(PPApp.Version) = 10 Then
            ' Version 10 removes paragraphs 11 and up one at a time, from the end, reloading the
            ' range each time.
            If CurRange.Paragraphs(-1).Count > 10 Then
                For ParaNum = CurRange.Paragraphs(-1).Count To 11 Step -1
                    If Not CurRange.Paragraphs(ParaNum) Is Nothing Then
                        CurRange.Paragraphs(ParaNum).Delete()
                        CurRange = m_oCurrentSlide.Shapes("TPAnswers").TextFrame.TextRange
                    End If
                Next
            End If
        Else
            ' Any CRLF left inside the last paragraph's text is stripped.
            If CurRange.Paragraphs(CurRange.Count).Text.Replace(vbCrLf, "") <> CurRange.Paragraphs(CurRange.Count).Text Then
                CurRange.Paragraphs(CurRange.Count).Text = CurRange.Paragraphs(CurRange.Count).Text.Replace(vbCrLf, "")
            End If
            If CurRange.Count > 10 Then
                ' Paragraphs(11, Count - 10) covers everything after the tenth paragraph. With 13
                ' paragraphs it deletes 11 to 13 in one call.
                CurRange.Paragraphs(11, CurRange.Count - 10).Delete()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Decides whether the chart must be rebuilt by comparing the answer shape with tags it saved
    ''' on its previous run. It then rebuilds or refreshes the chart and saves fresh tags. Any error
    ''' is swallowed, but the culture is still restored and the COM references are released.
    ''' </summary>
    Public Sub CheckForChartUpdate(ByRef oSlide As PowerPoint.Slide, Optional ByVal CheckRange As Boolean = False)
        Dim iIndex As Integer
        Dim bUpdateChart As Boolean
        Dim bCollapsed As Boolean = False
        Dim iOldIndex As Integer
        Dim sCurAnswerText As String
        Dim sOldAnswerText As String
        Dim bCultureset As Boolean
        ' The culture set here is restored in Finally, only if SetCulture reported that it changed
        ' it.
        bCultureset = SetCulture()
        Dim oChartShape As PowerPoint.Shape
        Dim oShp As PowerPoint.Shape
        Try
            oShp = oSlide.Shapes("TPAnswers")

            If oShp.TextFrame.TextRange.Paragraphs(-1).Count > 0 Then

                If CheckRange Then
                    ' With CheckRange set, blank and surplus paragraphs are trimmed before any
                    ' counts or text are compared.
                    ClearEmptyParagraphs(oShp.TextFrame.TextRange.Paragraphs(-1))
                End If

                oChartShape = oSlide.Shapes("TPChart")
                ' A missing ChartType tag gives Val 0, which selects whatever chart type has value
                ' 0.
                Dim eChartType As Charts.TPChartType = CInt(Val(oChartShape.Tags("ChartType")))

                bUpdateChart = False
                ' Column, pie, doughnut and 2D bar charts are rebuilt with their own type. The
                ' others are rebuilt with the Update type.
                Select Case eChartType
                    Case Charts.TPChartType.ThreeDColumn
                        bCollapsed = True
                    Case Charts.TPChartType.TwoDColumn
                        bCollapsed = True
                    Case Charts.TPChartType.ThreeDPie
                        bCollapsed = True
                    Case Charts.TPChartType.TwoDPie
                        bCollapsed = True
                    Case Charts.TPChartType.ThreeDDoughnut
                        bCollapsed = True
                    Case Charts.TPChartType.TwoDDoughnut
                        bCollapsed = True
                    Case Charts.TPChartType.TwoDBar
                        bCollapsed = True
                End Select

                ' For Horizontal charts a font size change forces a rebuild. For Offset charts it
                ' does not, because of the second test.
                If eChartType = Charts.TPChartType.Horizontal Or eChartType = Charts.TPChartType.Offset Then

                    If oShp.Tags("FontSize") <> oShp.TextFrame.TextRange.Font.Size.ToString And Not eChartType = Charts.TPChartType.Offset Then
                        bUpdateChart = True
                    End If

                ElseIf IsNumeric(oShp.Tags("BulletType")) Then
                    ' A numeric BulletType tag is compared as a number. The tag written at the end
                    ' uses the style's ToString form, and that is compared as a string below.
                    If CDbl(oShp.Tags("BulletType")) <> Val(oShp.TextFrame.TextRange.ParagraphFormat.Bullet.Style) Then
                        bUpdateChart = True
                    End If
                ElseIf oShp.Tags("BulletType") <> oShp.TextFrame.TextRange.ParagraphFormat.Bullet.Style.ToString Then
                    bUpdateChart = True
                End If

                ' Text is compared with line breaks, soft breaks and tabs removed. A length
                ' change, or a paragraph count that differs from oldNumAnswers, forces a rebuild.
                ' When oldNumAnswers is missing, TryParse leaves 0, so any non-empty answer shape
                ' counts as changed.
                If Not bUpdateChart Then
                    sOldAnswerText = ""
                    If oShp.Tags("AnswerText") IsNot Nothing Then
                        sOldAnswerText = oShp.Tags("AnswerText")
                    End If
                    If sOldAnswerText.Length > 0 Then
                        sOldAnswerText = Replace(sOldAnswerText, vbLf, "")
                        sOldAnswerText = Replace(sOldAnswerText, vbCr, "")
                        sOldAnswerText = Replace(sOldAnswerText, vbCrLf, "")
                        sOldAnswerText = Replace(sOldAnswerText, Chr(11), "")
                        sOldAnswerText = Replace(sOldAnswerText, Chr(9), "")
                    End If
                    sCurAnswerText = oShp.TextFrame.TextRange.Text
                    sCurAnswerText = Replace(sCurAnswerText, vbLf, "")
                    sCurAnswerText = Replace(sCurAnswerText, vbCr, "")
                    sCurAnswerText = Replace(sCurAnswerText, vbCrLf, "")
                    sCurAnswerText = Replace(sCurAnswerText, Chr(11), "")
                    sCurAnswerText = Replace(sCurAnswerText, Chr(9), "")
                    iOldIndex = 0
                    Integer.TryParse(oSlide.Shapes("TPAnswers").Tags("oldNumAnswers"), iOldIndex)
                    If (sOldAnswerText.Length <> sCurAnswerText.Length) OrElse (oShp.TextFrame.TextRange.Paragraphs(-1).Count <> iOldIndex) Then
                        bUpdateChart = True
                    ElseIf sOldAnswerText <> "" AndAlso sOldAnswerText <> sCurAnswerText Then
                        bUpdateChart = True
                    End If
                End If

                ' For zero-based slides with unnumbered bullets, each bullet character becomes 47
                ' plus its index. Paragraph 1 gets code 48 ("0"), so the bullets read 0, 1, 2 and
                ' so on.
                If oSlide.Tags("ZeroBased") = "True" And bUpdateChart And oShp.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PowerPoint.PpBulletType.ppBulletUnnumbered Then
                    For iIndex = 1 To oShp.TextFrame.TextRange.Paragraphs(-1).Count
                        oShp.TextFrame.TextRange.Paragraphs(iIndex).ParagraphFormat.Bullet.Character = 47 + iIndex
                    Next
                End If

                'Changed the code to support the inserted chart to slide after first question. With SP1 PPT2007
                'if less number of TPAnserws option then it shows chart with no percentage. so, it needs updated chart with percentage. 

                Dim bSKChart As Boolean = False

                ' Bullet-label charts are chosen by a ChartLabels slide tag of 1 or, if the tag is
                ' empty, by the presentation's Bullets setting.
                If (oSlide.Tags("ChartLabels") <> "") Then
                    If Val(oSlide.Tags("ChartLabels")) = 1 Then
                        bSKChart = True
                    End If

                ElseIf m_oSettings.PresentationSettings.ChartLabels = TPPresentationSettings.TPChartLabels.Bullets Then
                    bSKChart = True
                End If


                ' The first branch drives Graph charts and the later branches drive Excel charts.
                If Not m_oCharts.UseExcelCharts Then
                    'End SP1 PPT2007

                    If bUpdateChart Then
                        If Not bCollapsed Then
                            ' Offset and Horizontal rebuilds are deferred to the chart timer,
                            ' which works from the slide index stored in m_iCurSlideIndex.
                            If eChartType = Charts.TPChartType.Offset Or eChartType = Charts.TPChartType.Horizontal Then
                                m_iCurSlideIndex = oSlide.SlideIndex
                                m_oCharts.tmrGraphUpdate.Start()
                            Else
                                m_oCharts.InsertChart(oSlide, True, Charts.TPChartType.Update, bSKChart, False, True, True, False)
                            End If
                        Else
                            m_oCharts.InsertChart(oSlide, True, eChartType, False, False, True, True, False)
                        End If
                    ElseIf Not bSKChart Then
                        ' With no rebuild needed, bullets and legend text are only refreshed in
                        ' place. This happens only while TPAnswers is the selected shape and alias
                        ' auto-update is on.
                        If m_sCurSelShapeName = "TPAnswers" AndAlso ((oSlide.Tags("AutoUpdateAliases") = "True") OrElse (oSlide.Tags("AutoUpdateAliases") = "" And m_oSettings.PresentationSettings.AutoUpdateAliases)) Then
                            If Not bCollapsed Then
                                Try
                                    Dim oChart As Microsoft.Office.Interop.Graph.Chart
                                    oChart = oSlide.Shapes("TPChart").OLEFormat.Object
                                    m_oCharts.SetBullets(oSlide, oChart, oSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs.Count, False, False)
                                    If oChart.HasLegend Then
                                        m_oCharts.FormatLegEntryLength(oChart)
                                        If Val(PPApp.Version) > 11 Then
                                            oChart.Refresh()
                                            System.Windows.Forms.Application.DoEvents()
                                        End If
                                        oChart.Application.Update()
                                    End If
                                    ' The Graph server opened through OLEFormat.Object is closed.
                                    ' Any failure in this refresh is ignored.
                                    oChart.Application.Quit()
                                Catch ex As Exception

                                End Try
                            End If
                        End If
                    End If

                ElseIf bUpdateChart Then
                    ' Excel charts are rebuilt with the Update type, and the slide index is
                    ' recorded as well.
                    m_iCurSlideIndex = oSlide.SlideIndex
                    m_oCharts.InsertChart2008(oSlide, True, Charts.TPChartType.Update, bSKChart, False, True, True)
                ElseIf Not bSKChart Then
                    If m_sCurSelShapeName = "TPAnswers" Then
                        If (oSlide.Tags("AutoUpdateAliases") = "True") OrElse (oSlide.Tags("AutoUpdateAliases") = "" And m_oSettings.PresentationSettings.AutoUpdateAliases) Then
                            Try
                                Dim oDoc As Microsoft.Office.Interop.Excel.Workbook
                                Dim oChart As Microsoft.Office.Interop.Excel.Chart

                                oDoc = oSlide.Shapes("TPChart").OLEFormat.Object
                                oChart = oDoc.ActiveChart
                                m_oCharts.SetBullets2008(oSlide, oChart, oSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs.Count, False, False)
                                If oChart.HasLegend Then
                                    m_oCharts.FormatLegEntryLength2008(oSlide.Shapes("TPChart"), oChart)
                                    oChart.Refresh()
                                End If
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                End If

                ' Saves the current text, font size, bullet style and answer text, which the next
                ' call compares against.
                oShp.Tags.Add("TextLength", oShp.TextFrame.TextRange.Text.Length.ToString)
                oShp.Tags.Add("FontSize", oShp.TextFrame.TextRange.Font.Size.ToString)
                oShp.Tags.Add("BulletType", oShp.TextFrame.TextRange.ParagraphFormat.Bullet.Style.ToString)
                oShp.Tags.Add("AnswerText", oShp.TextFrame.TextRange.Text)
            End If
        Catch ex As Exception
        Finally
            If bCultureset Then RestoreCulture()
            ReleaseCOMObjects(oChartShape)
            ReleaseCOMObjects(oShp)
        End Try
    End Sub

    'CONS: VR-747 If the slide has been demoted, then within PPT 2007, PPT removes stuff that 1 is not a placeholder.
    'If you demote a slide, in PPT this retains the text, whereas our code (currently) deletes the tags and puts it back to a PPT blank slide. 
    Public Sub DemoteSlide(ByRef oSlide As PowerPoint.Slide)
        ' Removes the identifying tags, so the slide is no longer treated as one of these slides,
        ' while its content stays.
        oSlide.Tags.Delete("SlideGUID")
        oSlide.Tags.Delete("SlideType")
    End Sub

#End Region

#End Region

#End Region

End Module
End Namespace
