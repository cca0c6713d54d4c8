' These click handlers for the slide-option toolbar buttons store per-slide settings as PowerPoint
' slide tags. Response count, priority ranking and demographic flags each go in their own tag.
' Answer scoring is kept in the slide's "Values" tag as a DEL1-delimited list, one entry per
' paragraph of the "TPAnswers" shape. The entries are "Correct", "Incorrect", "No Value" or a
' point number. After a scoring change, the "TPChart" graph is recoloured only when the slide's
' chart-colour mode is "2". Save and Reports work from the shared m_oData session state, writing
' the session or launching the external Reports.exe.
Imports System.Array
Imports System.String
Imports System.Drawing

Imports Microsoft.Office.Core
Imports Microsoft.VisualBasic
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Interop.Graph

Namespace TurningPoint
Partial Public Class ToolBarMenus

    ''' <summary>
    ''' Prompts for how many responses the slide accepts and stores the accepted whole number (1 to
    ''' 10) in the "NumResponses" tag; cancelling leaves the tag untouched.
    ''' </summary>
    Private Sub btnMR_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
        Dim i As Integer
        Dim tpSelect As PowerPoint.Selection
        Dim tpResp As String = ""

        tpSelect = PPApp.ActiveWindow.Selection
        ' The prompt is pre-filled with the current tag value, or 0 when the slide has none yet.
        If Not tpSelect.SlideRange(1).Tags("NumResponses") = "" Then
            i = CType(tpSelect.SlideRange(1).Tags("NumResponses"), Integer)
        End If

        ' tpResp starts as "", and Val("") is 0, so the first pass always shows the prompt; the
        ' loop repeats until Val gives 1 to 10 or the user returns an empty answer.
        Do While Val(tpResp) < 1 OrElse Val(tpResp) > 10
            tpResp = TPInputBox.ShowForm("TurningPoint", DISPLAYTEXT("PriRank-HowMany"), i.ToString, False)
            If Not tpResp = "" Then
                ' Non-numeric text is forced to "-1" so the range test fails and the prompt
                ' reappears instead of ending the loop.
                If Not IsNumeric(tpResp) Then tpResp = "-1"
            End If
            If tpResp = "" Then
                Exit Do
            End If
        Loop

        If tpResp <> "" Then
            If IsNumeric(tpResp) Then
                Try
                    ' Int truncates fractions that passed the loop's range test, e.g. "2.7" gives
                    ' Val 2.7, which is in range, and is stored as 2.
                    i = CInt(Int(Val(tpResp)))
                Catch ex As Exception
                    i = 3
                End Try
                ' Falls back to 3 if conversion failed or produced a number outside 1 to 10.
                If i < 1 Or i > 10 Then i = 3
            End If
            ' Tags.Add overwrites any existing "NumResponses" value on the first slide of the
            ' selection.
            tpSelect.SlideRange(1).Tags.Add("NumResponses", i.ToString)
        End If

    End Sub
    ''' <summary>
    ''' Toggles the "PriorityRanking" tag on the first selected slide.
    ''' </summary>
    Private Sub btnPR_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
        Dim tpSelect As PowerPoint.Selection
        tpSelect = PPApp.ActiveWindow.Selection
        ' A missing tag ("") counts as off, so the first click sets "True"; any value other than
        ' "" or "False" is switched to "False".
        If tpSelect.SlideRange(1).Tags("PriorityRanking") = "" OrElse tpSelect.SlideRange(1).Tags("PriorityRanking") = "False" Then
            tpSelect.SlideRange(1).Tags.Add("PriorityRanking", "True")
        Else
            tpSelect.SlideRange(1).Tags.Add("PriorityRanking", "False")
        End If

    End Sub
    ''' <summary>
    ''' Toggles the "Demographic" tag the same way: "" or "False" becomes "True", anything else
    ''' becomes "False".
    ''' </summary>
    Private Sub btnDemographic_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
        Dim tpSelect As PowerPoint.Selection
        tpSelect = PPApp.ActiveWindow.Selection
        If tpSelect.SlideRange(1).Tags("Demographic") = "" OrElse tpSelect.SlideRange(1).Tags("Demographic") = "False" Then
            tpSelect.SlideRange(1).Tags.Add("Demographic", "True")
        Else
            tpSelect.SlideRange(1).Tags.Add("Demographic", "False")
        End If
    End Sub
    ''' <summary>
    ''' Sets the scoring value chosen by the button's DescriptionText for the selected answer(s),
    ''' rewrites the slide's "Values" tag and, in chart-colour mode "2", refreshes the chart's
    ''' colouring. Picture-choice shapes are located by the number at the end of their name, and
    ''' text answers by the vertical position of the selected paragraphs.
    ''' </summary>
    Private Sub btnSetCorrect_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
        Try
            Dim ch As Graph.Chart
            Dim tpSelect As PowerPoint.Selection
            Dim i As Integer
            Dim ansIdx As Integer
            Dim paraIdx As Integer
            Dim s As String
            Dim slide As PowerPoint.Slide
            Dim slideIdx As Integer
            Dim sValues() As String
            Dim sVal As String
            Dim tpVal As String
            Dim tmpVal As String
            Dim noPointVal As Boolean
            Dim sClrIdxes As String
            Dim chartColors As String
            Dim oldAnswerCount As Integer

            tpSelect = PPApp.ActiveWindow.Selection

            ' For a shape named like "Picture Choice 3", the number after the last space minus one
            ' gives the zero-based answer index, here 2.
            If tpSelect.ShapeRange(1).Name.Contains("Picture Choice") Then ' handle picture choices differently
                ' get our answer index
                ansIdx = Val(tpSelect.ShapeRange(1).Name.Substring(tpSelect.ShapeRange(1).Name.LastIndexOf(" ") + 1)) - 1

                ' The slide index is taken from the whole range, so this branch runs only when
                ' exactly one slide is selected.
                If tpSelect.SlideRange.Count = 1 Then ' only handle one slide at a time for this
                    slideIdx = tpSelect.SlideRange.SlideIndex
                    slide = PPApp.ActivePresentation.Slides(slideIdx)
                    sValues = Strings.Split(slide.Tags("Values"), m_oSettings.DEL1)
                    Try
                        ' Resizes the stored list to the current paragraph count of "TPAnswers"
                        ' while keeping existing entries; failures such as a missing "TPAnswers"
                        ' shape are ignored and the tag's own length is kept.
                        If UBound(sValues) <> slide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count - 1 Then
                            ReDim Preserve sValues(slide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count - 1)
                        End If
                    Catch ex As Exception
                    End Try
                    ' Grows the list so the picture's index is always addressable, even beyond the
                    ' answer paragraph count.
                    If UBound(sValues) < ansIdx Then ReDim Preserve sValues(ansIdx)

                    ' set value based on selection
                    Select Case Ctrl.DescriptionText
                        Case "Set as Correct" ' set as "Correct"
                            tpVal = "Correct"
                        Case "Set as Incorrect" ' set as "Incorrect"
                            tpVal = "Incorrect"
                        Case "Set Point Value" ' ask user for a point value 
                            noPointVal = False
                            sVal = TPInputBox.ShowForm("TurningPoint", DISPLAYTEXT("Tbar-EnterPointVal"), "", False)
                            Try
                                If IsNumeric(sVal) Then
                                    ' Accepts only numbers from -10000 to 10000 typed without an
                                    ' "E", and stores the text exactly as entered.
                                    If Val(sVal) >= -10000 And Val(sVal) <= 10000 AndAlso Not sVal.ToUpper.Contains("E") Then
                                        tpVal = sVal
                                    Else
                                        noPointVal = True
                                    End If
                                Else
                                    noPointVal = True
                                End If
                                ' An invalid or cancelled entry exits without touching any tag;
                                ' the warning is skipped when the input was empty, i.e. the prompt
                                ' was cancelled.
                                If noPointVal Then
                                    tpSelect = Nothing
                                    If Not sVal = "" Then TPMessageBox(DISPLAYTEXT("InvalidPointVal"), _
                                        "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                                    Exit Sub
                                End If
                            Catch
                                tpSelect = Nothing
                                Exit Sub
                            End Try
                        Case "Clear Answer Value" ' clear answer value
                            tpVal = "No Value"
                        Case "Clear All Answer Values" ' clear all answer values
                            tpVal = "No Value"
                            ' ReDim without Preserve empties every entry, so after this button
                            ' only the chosen answer carries a value before the "No Value" fill
                            ' below.
                            ReDim sValues(slide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count - 1)
                            tpSelect.SlideRange(1).Tags.Add("Values", "")
                            ' Shapes are walked from last to first because deleting a marker shape
                            ' renumbers the shapes after it.
                            For i = tpSelect.SlideRange(1).Shapes.Count To 1 Step -1
                                If tpSelect.SlideRange(1).Shapes(i).Tags("CorShape") = "True" Then
                                    tpSelect.SlideRange(1).Shapes(i).Delete()
                                End If
                            Next
                    End Select

                    ' In the "Clear All" case, tpVal is "No Value", so the chosen answer also ends
                    ' up cleared.
                    sValues(ansIdx) = tpVal
                    s = ""
                    ' Each entry gets a leading DEL1, and blanks become "No Value", e.g.
                    ' {"Correct", "", "5"} gives DEL1 "Correct" DEL1 "No Value" DEL1 "5".
                    For i = 0 To UBound(sValues)
                        s &= m_oSettings.DEL1 & IIf(sValues(i) = "", "No Value", sValues(i))
                    Next

                    ' Once any answer is marked Correct, every unset answer is recorded as
                    ' "Incorrect", so the example becomes Correct, Incorrect, 5.
                    If InStr(s, "Correct") Then
                        s = s.Replace("No Value", "Incorrect")
                    End If
                    ' Substring drops the leading delimiter added by the loop before storing the
                    ' list.
                    slide.Tags.Add("Values", s.Substring(m_oSettings.DEL1.Length))

                    ' A slide-level "ChartColors" tag overrides the presentation-wide setting.
                    If Not slide.Tags("ChartColors") = "" Then
                        chartColors = slide.Tags("ChartColors")
                    Else
                        chartColors = CStr(m_oSettings.PresentationSettings.ChartColors)
                    End If
                    If chartColors = "2" Then
                        Try
                            ch = slide.Shapes("TPChart").OLEFormat.Object
                            If Not slide.Tags("ChartColorIndices") = "" Then
                                sClrIdxes = slide.Tags("ChartColorIndices")
                            Else
                                sClrIdxes = m_oSettings.ChartColorIndices
                            End If
                            ' The colour indices come from the slide tag when present, otherwise
                            ' from the global settings; the chart type is read from the chart
                            ' shape's own tag.
                            m_oCharts.SetCorrectPoints(ch, slide.Tags("Values"), Val(slide.Shapes("TPChart").Tags("ChartType")), _
                                sClrIdxes, 0)
                            ' When PPApp.Version is above 11, the chart is refreshed explicitly
                            ' and pending window messages are pumped before the graph application
                            ' updates.
                            If Val(PPApp.Version) > 11 Then
                                ch.Refresh()
                                System.Windows.Forms.Application.DoEvents()
                            End If
                            ch.Application.Update()
                        Catch ex As Exception
                        Finally
                            ' CloseGraph runs even when recolouring fails, and chart errors are
                            ' swallowed so the saved tag stays.
                            CloseGraph(ch)
                        End Try
                        ReleaseCOMObjects(ch)
                    End If

                End If

            Else ' handle non-picture select
                ' The list length is reconciled with the "TPAnswers" paragraph count the same way
                ' as in the picture branch.
                sValues = Strings.Split(tpSelect.SlideRange(1).Tags("Values"), m_oSettings.DEL1)
                Try
                    If UBound(sValues) <> tpSelect.ShapeRange("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count - 1 Then
                        ReDim Preserve sValues(tpSelect.ShapeRange("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count - 1)
                    End If
                Catch ex As Exception
                End Try

                Select Case Ctrl.DescriptionText
                    Case "Set as Correct" ' set as "Correct"
                        tpVal = "Correct"
                    Case "Set as Incorrect" ' set as "Incorrect"
                        tpVal = "Incorrect"
                    Case "Set Point Value" ' ask user for a point value 
                        noPointVal = False
                        tmpVal = TPInputBox.ShowForm("TurningPoint", DISPLAYTEXT("Tbar-EnterPointVal"), "", False)
                        Try
                            If IsNumeric(tmpVal) Then
                                ' Unlike the picture branch, the stored value is Val's numeric
                                ' result turned back into text, e.g. " 7.50" is stored as "7.5".
                                tmpVal = Val(tmpVal)
                                If Val(tmpVal) < -10000 Or Val(tmpVal) > 10000 Then
                                    noPointVal = True
                                Else
                                    tpVal = tmpVal
                                End If
                            Else
                                noPointVal = True
                            End If
                            If noPointVal Then
                                tpSelect = Nothing
                                ' A non-numeric entry keeps its text and triggers the warning; an
                                ' empty one (cancel) exits silently.
                                If Not tmpVal = "" Then TPMessageBox(DISPLAYTEXT("InvalidPointVal"), _
                                    "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                                Exit Sub
                            End If
                        Catch
                            tpSelect = Nothing
                            Exit Sub
                        End Try
                    Case "Clear Answer Value" ' clear answer value
                        tpVal = "No Value"
                    Case "Clear All Answer Values" ' clear all answer values
                        tpVal = "No Value"
                        ReDim sValues(tpSelect.ShapeRange("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count - 1)
                        tpSelect.SlideRange(1).Tags.Add("Values", "")
                        For i = tpSelect.SlideRange(1).Shapes.Count To 1 Step -1
                            If tpSelect.SlideRange(1).Shapes(i).Tags("CorShape") = "True" Then
                                tpSelect.SlideRange(1).Shapes(i).Delete()
                            End If
                        Next
                End Select

                ' paraIdx is the one-based "TPAnswers" paragraph lying at the top of the first
                ' selected paragraph; it is later used for single-answer chart formatting.
                paraIdx = GetParagraphIndexFromBHTop(tpSelect.ShapeRange("TPAnswers").TextFrame.TextRange, _
                    tpSelect.TextRange.Paragraphs(1, -1).BoundTop)
                ' Every selected paragraph is mapped by its top position to its answer, so a
                ' multi-line selection sets all covered answers to the same value.
                For i = 1 To tpSelect.TextRange.Paragraphs(-1, -1).Count
                    sValues(GetParagraphIndexFromBHTop(tpSelect.ShapeRange("TPAnswers").TextFrame.TextRange, _
                        tpSelect.TextRange.Paragraphs(i, -1).BoundTop) - 1) = tpVal
                Next

                s = ""
                For i = 0 To UBound(sValues)
                    s &= m_oSettings.DEL1 & IIf(sValues(i) = "", "No Value", sValues(i))
                Next

                ' Same rule as above: any Correct entry turns every "No Value" into "Incorrect".
                If InStr(s, "Correct") Then
                    s = s.Replace("No Value", "Incorrect")
                End If
                tpSelect.SlideRange(1).Tags.Add("Values", s.Substring(m_oSettings.DEL1.Length))

                'Update the chart
                If Not tpSelect.SlideRange(1).Tags("ChartColors") = "" Then
                    chartColors = tpSelect.SlideRange(1).Tags("ChartColors")
                Else
                    chartColors = CStr(m_oSettings.PresentationSettings.ChartColors)
                End If
                If chartColors = "2" Then
                    Try
                        ch = tpSelect.SlideRange(1).Shapes("TPChart").OLEFormat.Object
                        If Not tpSelect.SlideRange(1).Tags("ChartColorIndices") = "" Then
                            sClrIdxes = tpSelect.SlideRange(1).Tags("ChartColorIndices")
                        Else
                            sClrIdxes = m_oSettings.ChartColorIndices
                        End If
                        Try
                            ' A missing or non-integer "oldNumAnswers" tag on "TPAnswers" yields
                            ' 0.
                            oldAnswerCount = Integer.Parse(tpSelect.ShapeRange("TPAnswers").Tags("oldNumAnswers"))
                        Catch ex As Exception
                            oldAnswerCount = 0
                        End Try
                        ' Correct, point-value and clear-all changes recolour the whole chart with
                        ' SetCorrectPoints; Incorrect and single clears reformat only the bar for
                        ' paraIdx with SetValueFormatting.
                        Select Case Ctrl.DescriptionText
                            Case "Set as Correct" ' set as "Correct"
                                m_oCharts.SetCorrectPoints(ch, tpSelect.SlideRange(1).Tags("Values"), _
                                    Val(tpSelect.SlideRange(1).Shapes("TPChart").Tags("ChartType")), sClrIdxes, _
                                    oldAnswerCount)
                            Case "Set as Incorrect" ' set as "Incorrect"
                                m_oCharts.SetValueFormatting(ch, tpSelect.SlideRange(1).Tags("Values"), _
                                    Val(tpSelect.SlideRange(1).Shapes("TPChart").Tags("ChartType")), sClrIdxes, _
                                    paraIdx)
                            Case "Set Point Value" ' ask user for a point value
                                m_oCharts.SetCorrectPoints(ch, tpSelect.SlideRange(1).Tags("Values"), _
                                    Val(tpSelect.SlideRange(1).Shapes("TPChart").Tags("ChartType")), sClrIdxes, _
                                    oldAnswerCount)
                            Case "Clear Answer Value" ' clear answer value
                                m_oCharts.SetValueFormatting(ch, tpSelect.SlideRange(1).Tags("Values"), _
                                    Val(tpSelect.SlideRange(1).Shapes("TPChart").Tags("ChartType")), sClrIdxes, _
                                    paraIdx)
                                ' set all to no value
                            Case "Clear All Answer Values" ' clear all answer values
                                m_oCharts.SetCorrectPoints(ch, tpSelect.SlideRange(1).Tags("Values"), _
                                    Val(tpSelect.SlideRange(1).Shapes("TPChart").Tags("ChartType")), sClrIdxes, 0)
                        End Select

                        If Val(PPApp.Version) > 11 Then
                            ch.Refresh()
                            System.Windows.Forms.Application.DoEvents()
                        End If
                        ch.Application.Update()
                    Catch ex As Exception
                    Finally
                        CloseGraph(ch)
                    End Try
                    ReleaseCOMObjects(ch)
                End If

            End If

        Catch ex As Exception
            ' Any failure, including a selection without text, is only written to the console, and
            ' tags already written stay changed.
            Console.WriteLine(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Presentation copies are saved on every click, before the check for session data.
    ''' </summary>
    Public Sub btnSave_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
        SavePresentationCopies(False)

        ' The session is saved only when feedback was received or question data exists with at
        ' least one entry; otherwise a warning is shown.
        If (m_oResponseDevices.FeedbackList.Count > 0 OrElse (m_oData.m_oSessionData.m_oQuestionData IsNot Nothing AndAlso _
        m_oData.m_oSessionData.m_oQuestionData.Count > 0)) Then

            ' JustSaved is set for any result except Cancel and Abort (the archive was not written).
            Dim Rslt As System.Windows.Forms.DialogResult = SaveSession(False, False, Nothing)
            If Rslt <> System.Windows.Forms.DialogResult.Cancel AndAlso Rslt <> System.Windows.Forms.DialogResult.Abort Then
                m_oData.JustSaved = True
            End If
        Else
            TPMessageBox(DISPLAYTEXT("EmptySessSaveWarn"), "TurningPoint", _
                    MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
        End If

    End Sub

    Public Sub btnReports_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
        Dim p As New System.Diagnostics.Process
        Try
            ' When _ParticipantsIndex is 2, the participant list is refreshed before the reports
            ' run.
            If _ParticipantsIndex = 2 Then
                ' update the participant list
                m_oData.UpdateParticipantList()
            End If

            p.StartInfo.FileName = IO.Path.Combine(m_oSettings.GetPath(Settings.TurningPointPaths.ApplicationPath), "Reports.exe")
            ' "/cur" is passed only when the current session holds data.
            If m_oData.HasSessionData Then p.StartInfo.Arguments = "/cur"
            p.Start()

        Catch ex As Exception
            ' Any failure, such as Reports.exe missing from the application path, shows the
            ' not-found message.
            TPMessageBox(DISPLAYTEXT("TBar-ReportsNotFnd"), "TurningPoint", MessageBoxButtons.OK, _
                MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        Finally
            ' Disposing releases this Process object's resources; the launched Reports.exe keeps
            ' running.
            p.Dispose()
        End Try

    End Sub

End Class
End Namespace
