' Fills the question slides that already follow position offset with the ranking questions chosen
' on this form, then adds one summary chart slide and sets up its chart. In rating mode each slide
' pairs one item with one criterion; in paired-comparison mode each slide offers two items under
' one criterion. iNum moves forward one slide per question, so the slides from offset + 1 onward
' must already exist in the order these loops produce. Every slide gets string tags (RankId,
' AxisLetter, item numbers, option flags) that link it to this ranking. The summary slide is then
' located as the last slide of the active presentation.
Imports Microsoft.Office.Interop
Namespace TurningPoint
Partial Public Class frmRanking
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Uses form-level state set elsewhere: offset, iXYZ (the Select Case below handles 1 to 3),
    ''' sCriteria indexed from 1, sRankGUID and maxR.
    ''' </summary>
    Private Sub FinishBuilding()
        Dim oChartGObj As Microsoft.Office.Interop.Graph.Chart
        Dim x As Integer  'looper
        Dim iNum As Integer
        ' Holds the number of answer lines on a paired slide: 2, or 3 when the no-preference
        ' choice is added.
        Dim ListTemp As Integer

        ' The first slide to fill is the one just after offset; each question then takes the next
        ' slide.
        iNum = offset + 1

        ' Checked means one rating slide per item and criterion; otherwise the paired-comparison
        ' branch builds one slide per pair of items.
        If RadioButton1.Checked = True Then
            ' Chooses criterion-major order: with items A, B and criteria 1, 2 the slides run 1/A,
            ' 1/B, 2/A, 2/B, while the other branch runs A/1, A/2, B/1, B/2. Both orders use iXYZ
            ' × item count slides.
            If RadioButton3.Checked Then
                For x = 1 To iXYZ
                    For i = 1 To Me.ListView.Items.Count
                        ' The question reads as the criterion, a line break, then the item
                        ' indented by a tab.
                        sTemp = sCriteria(x) & vbCrLf & vbTab & Me.ListView.Items(i - 1).Text
                        PPApp.ActivePresentation.Slides(iNum).Shapes("TPQuestion").TextFrame.TextRange.Text = sTemp
                        ' Lets the question box grow so longer combined text stays visible.
                        PPApp.ActivePresentation.Slides(iNum).Shapes("TPQuestion").TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeShapeToFitText
                        Application.DoEvents()
                        ' ReviewOnly is the inverse of CheckBox3: unchecked stores "True".
                        If Me.CheckBox3.Checked = False Then
                            PPApp.ActivePresentation.Slides(iNum).Tags.Add("ReviewOnly", "True")
                        Else
                            PPApp.ActivePresentation.Slides(iNum).Tags.Add("ReviewOnly", "False")
                        End If

                        If Me.CheckBox2.Checked = True Then
                            PPApp.ActivePresentation.Slides(iNum).Tags.Add("AutoAdvance", "True")
                        Else
                            PPApp.ActivePresentation.Slides(iNum).Tags.Add("AutoAdvance", "False")
                        End If
                        PPApp.ActivePresentation.Slides(iNum).Tags.Add("RankId", sRankGUID)
                        ' Stores the zero-based ListView index, matching the i - 1 used to read
                        ' the item text.
                        PPApp.ActivePresentation.Slides(iNum).Tags.Add("RankItemNum", i - 1)
                        PPApp.ActivePresentation.Slides(iNum).Tags.Add("RankItemText", Me.ListView.Items(i - 1).Text)
                        ' AxisLetter holds the criterion number x (1 to iXYZ), not a letter. The
                        ' summary chart maps criterion 1 to the X axis and criterion 2 to the Y
                        ' axis.
                        PPApp.ActivePresentation.Slides(iNum).Tags.Add("AxisLetter", x)
                        ' Only slides that already carry ZeroBased = "True" have their answer
                        ' bullets renumbered.
                        If PPApp.ActivePresentation.Slides(iNum).Tags("ZeroBased") = "True" Then
                            Try
                                For k As Integer = 1 To PPApp.ActivePresentation.Slides(iNum).Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count
                                    ' Character codes 47 + k give 48, 49, … for paragraphs 1, 2,
                                    ' …, which are the ASCII digits 0, 1, …, so the bullets count
                                    ' from zero. Any failure in this loop leaves the remaining
                                    ' bullets as they were.
                                    PPApp.ActivePresentation.Slides(iNum).Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(k, -1).ParagraphFormat.Bullet.Character = 47 + k
                                Next
                            Catch ex As Exception
                            End Try
                        End If
                        iNum += 1
                    Next
                Next
            Else   'Option 2

                iNum = offset + 1

                For i = 1 To Me.ListView.Items.Count
                    For x = 1 To iXYZ
                        ' Same tags as the first order, but the item comes first and the criterion
                        ' follows on the indented line.
                        sTemp = Me.ListView.Items(i - 1).Text & vbCrLf & vbTab & sCriteria(x)
                        PPApp.ActivePresentation.Slides(iNum).Shapes("TPQuestion").TextFrame.TextRange.Text = sTemp
                        PPApp.ActivePresentation.Slides(iNum).Shapes("TPQuestion").TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeShapeToFitText
                        If Me.CheckBox3.Checked = False Then
                            PPApp.ActivePresentation.Slides(iNum).Tags.Add("ReviewOnly", "True")
                        Else
                            PPApp.ActivePresentation.Slides(iNum).Tags.Add("ReviewOnly", "False")
                        End If

                        If Me.CheckBox2.Checked = True Then
                            PPApp.ActivePresentation.Slides(iNum).Tags.Add("AutoAdvance", "True")
                        Else
                            PPApp.ActivePresentation.Slides(iNum).Tags.Add("AutoAdvance", "False")
                        End If
                        PPApp.ActivePresentation.Slides(iNum).Tags.Add("RankId", sRankGUID)
                        PPApp.ActivePresentation.Slides(iNum).Tags.Add("RankItemNum", i - 1)
                        PPApp.ActivePresentation.Slides(iNum).Tags.Add("RankItemText", Me.ListView.Items(i - 1).Text)
                        PPApp.ActivePresentation.Slides(iNum).Tags.Add("AxisLetter", x)
                        If PPApp.ActivePresentation.Slides(iNum).Tags("ZeroBased") = "True" Then
                            Try
                                For k As Integer = 1 To PPApp.ActivePresentation.Slides(iNum).Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count
                                    PPApp.ActivePresentation.Slides(iNum).Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(k, -1).ParagraphFormat.Bullet.Character = 47 + k
                                Next
                            Catch ex As Exception
                            End Try
                        End If
                        iNum += 1
                    Next
                Next
            End If
        Else   'paired comparison
            ' Short alias of the answers, joined with m_oSettings.DEL1, stored as the AnswersAlias
            ' tag.
            Dim slideString As String = ""
            iNum = offset + 1
            For x = 1 To iXYZ
                For a = 1 To Me.ListView.Items.Count
                    ' c starts at a and the a = c case is skipped, so each unordered pair appears
                    ' once with a < c. With 4 items that gives 6 pairs per criterion, or 12 slides
                    ' for 2 criteria.
                    For c = a To Me.ListView.Items.Count
                        If a = c Then
                        Else
                            ' Advances the progress bar once per paired slide, so its maximum must
                            ' cover every pair for every criterion.
                            PBar.Value += 1
                            If CheckBox5.Checked = False Then
                                ListTemp = 2
                                sTemp = Me.ListView.Items(a - 1).Text & vbCrLf & Me.ListView.Items(c - 1).Text
                                ' Items longer than 26 characters are cut to 23 characters plus
                                ' "...". A 30-character item becomes exactly 26 characters.
                                If Me.ListView.Items(a - 1).Text.Length > 26 Then
                                    slideString = Me.ListView.Items(a - 1).Text.Substring(0, 23) & "..." & m_oSettings.DEL1
                                Else
                                    slideString = Me.ListView.Items(a - 1).Text & m_oSettings.DEL1
                                End If
                                If Me.ListView.Items(c - 1).Text.Length > 26 Then
                                    slideString = slideString & Me.ListView.Items(c - 1).Text.Substring(0, 23) & "..."
                                Else
                                    slideString = slideString & Me.ListView.Items(c - 1).Text
                                End If
                            Else 'we have no preference
                                ListTemp = 3
                                ' With no preference allowed, a third answer line with the
                                ' localized no-preference text is added after the two items.
                                sTemp = Me.ListView.Items(a - 1).Text & vbCrLf & Me.ListView.Items(c - 1).Text & vbCrLf & DISPLAYTEXT.Item("Ranking-NoPreference")
                                If Me.ListView.Items(a - 1).Text.Length > 26 Then
                                    slideString = Me.ListView.Items(a - 1).Text.Substring(0, 23) & "..." & m_oSettings.DEL1
                                Else
                                    slideString = Me.ListView.Items(a - 1).Text & m_oSettings.DEL1
                                End If
                                If Me.ListView.Items(c - 1).Text.Length > 26 Then
                                    slideString = slideString & Me.ListView.Items(c - 1).Text.Substring(0, 23) & "..." & m_oSettings.DEL1
                                Else
                                    ' Unlike the two-answer case, a delimiter also follows the
                                    ' second item, because the no-preference text is appended as a
                                    ' third alias entry.
                                    slideString = slideString & Me.ListView.Items(c - 1).Text & m_oSettings.DEL1
                                End If
                                slideString = slideString & DISPLAYTEXT.Item("Ranking-NoPreference")
                            End If
                            ' On paired slides the criterion is the question, and the two or three
                            ' answers go into the answers box as separate paragraphs split by
                            ' vbCrLf.
                            PPApp.ActivePresentation.Slides(iNum).Shapes("TPQuestion").TextFrame.TextRange.Text = sCriteria(x)
                            PPApp.ActivePresentation.Slides(iNum).Shapes("TPAnswers").TextFrame.TextRange.Text = sTemp
                            PPApp.ActivePresentation.Slides(iNum).Shapes("TPAnswers").Tags.Add("AnswerText", sTemp)
                            ' ChartLabels "0" is written with the alias. Each chart label field
                            ' therefore refers to the truncated names, not the full item text.
                            PPApp.ActivePresentation.Slides(iNum).Tags.Add("AnswersAlias", slideString)
                            PPApp.ActivePresentation.Slides(iNum).Tags.Add("ChartLabels", "0")
                            ' NoPreference is "True" only when both RadioButton5 and CheckBox5 are
                            ' checked. CheckBox5 alone still adds the third answer line above.
                            If Me.RadioButton5.Checked = True And Me.CheckBox5.Checked = True Then
                                PPApp.ActivePresentation.Slides(iNum).Tags.Add("NoPreference", "True")
                            Else
                                PPApp.ActivePresentation.Slides(iNum).Tags.Add("NoPreference", "False")
                            End If
                            If Me.CheckBox3.Checked = False Then
                                PPApp.ActivePresentation.Slides(iNum).Tags.Add("ReviewOnly", "True")
                            Else
                                PPApp.ActivePresentation.Slides(iNum).Tags.Add("ReviewOnly", "False")
                            End If

                            If Me.CheckBox2.Checked = True Then
                                PPApp.ActivePresentation.Slides(iNum).Tags.Add("AutoAdvance", "True")
                            Else
                                PPApp.ActivePresentation.Slides(iNum).Tags.Add("AutoAdvance", "False")
                            End If
                            PPApp.ActivePresentation.Slides(iNum).Tags.Add("RankId", sRankGUID)
                            PPApp.ActivePresentation.Slides(iNum).Tags.Add("AxisLetter", x)
                            ' The pair is recorded by zero-based ListView index and full text for
                            ' both items.
                            PPApp.ActivePresentation.Slides(iNum).Tags.Add("OnePairedNum", a - 1)
                            PPApp.ActivePresentation.Slides(iNum).Tags.Add("OnePairedText", Me.ListView.Items(a - 1).Text)
                            PPApp.ActivePresentation.Slides(iNum).Tags.Add("TwoPairedNum", c - 1)
                            PPApp.ActivePresentation.Slides(iNum).Tags.Add("TwoPairedText", Me.ListView.Items(c - 1).Text)
                            Try
                                ' Gets the embedded Graph chart so SetBullets can match the
                                ' chart's bullets to the answer count. A failure is reported in a
                                ' message box and does not stop the loop.
                                oChartGObj = PPApp.ActivePresentation.Slides(iNum).Shapes("TPChart").OLEFormat.Object
                            Catch ex As Exception
                                TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                            End Try
                            'Set Bullets instead of question marks exists.
                            m_oCharts.SetBullets(PPApp.ActivePresentation.Slides(iNum), oChartGObj, PPApp.ActivePresentation.Slides(iNum).Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count, False, True)

                            If PPApp.ActivePresentation.Slides(iNum).Tags("ZeroBased") = "True" Then
                                Try
                                    For k As Integer = 1 To PPApp.ActivePresentation.Slides(iNum).Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count
                                        PPApp.ActivePresentation.Slides(iNum).Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(k, -1).ParagraphFormat.Bullet.Character = 47 + k
                                    Next
                                Catch ex As Exception
                                End Try
                            End If
                            ' iNum only advances inside the a <> c branch, so skipped diagonal
                            ' cases use no slide.
                            iNum += 1
                        End If
                    Next   'Go through each item in the bubble multiple times for a vs. c,b and b vs. c, a
                Next
            Next 'comparison questions
        End If
        '''''''BUBBLE CHART''''''''

        Select Case iXYZ
            ' One criterion gives a single-axis ranking slide; two or three criteria share the
            ' bubble slide type. The new slide is then treated as the last slide of the
            ' presentation.
            Case 1
                m_oSlides.InsertNewSlide(Slides.TPSlideType.RnkXOnly, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
                Application.DoEvents()
            Case 2
                m_oSlides.InsertNewSlide(Slides.TPSlideType.RnkBubble, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
                Application.DoEvents()
            Case 3
                m_oSlides.InsertNewSlide(Slides.TPSlideType.RnkBubble, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
                Application.DoEvents()
        End Select

        ' Every tag below is written to the final slide, which assumes InsertNewSlide placed the
        ' summary slide at the end.
        PPApp.ActivePresentation.Slides(PPApp.ActivePresentation.Slides.Count).Tags.Add("RankId", sRankGUID)
        PPApp.ActivePresentation.Slides(PPApp.ActivePresentation.Slides.Count).Tags.Add("RankingChartSlide", "True")
        ' All three axis titles are read from sCriteria(1) to sCriteria(3) even when iXYZ is less
        ' than 3, so sCriteria must have at least indexes 1 through 3.
        PPApp.ActivePresentation.Slides(PPApp.ActivePresentation.Slides.Count).Tags.Add("XTitle", sCriteria(1))
        PPApp.ActivePresentation.Slides(PPApp.ActivePresentation.Slides.Count).Tags.Add("YTitle", sCriteria(2))
        PPApp.ActivePresentation.Slides(PPApp.ActivePresentation.Slides.Count).Tags.Add("ZTitle", sCriteria(3))
        ' Bubble size is shown only with a third criterion and CheckBox4 checked.
        If iXYZ = 3 And Me.CheckBox4.Checked = True Then
            PPApp.ActivePresentation.Slides(PPApp.ActivePresentation.Slides.Count).Tags.Add("BubbleSizeVisible", "True")
        Else
            PPApp.ActivePresentation.Slides(PPApp.ActivePresentation.Slides.Count).Tags.Add("BubbleSizeVisible", "False")
        End If
        If Me.CheckBox6.Checked = True Then
            PPApp.ActivePresentation.Slides(PPApp.ActivePresentation.Slides.Count).Tags.Add("BubbleNameVisible", "True")
        Else
            PPApp.ActivePresentation.Slides(PPApp.ActivePresentation.Slides.Count).Tags.Add("BubbleNameVisible", "False")
        End If

        Try
            ' On failure the message box is shown, and the Nothing check below decides whether the
            ' chart is configured.
            oChartGObj = PPApp.ActivePresentation.Slides(PPApp.ActivePresentation.Slides.Count).Shapes("TPChart").OLEFormat.Object
        Catch ex As Exception
            TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
        End Try
        If Not oChartGObj Is Nothing Then
            If iXYZ = 3 Then
                oChartGObj.HasTitle = True
                ' With three criteria, the third criterion is shown as the chart title because it
                ' drives bubble size, not an axis.
                oChartGObj.ChartTitle.Text = DISPLAYTEXT.Item("Ranking-BubbleSize") & " = " & sCriteria(3)
                oChartGObj.ChartTitle.Font.Size = 18
            End If
            If iXYZ > 1 Then
                Try
                    ' HasAxis(group, type) and Axes(type, group) use 1 for the category (X) axis,
                    ' 2 for the value (Y) axis and 1 for the primary group. Any failure skips the
                    ' rest of the axis setup silently.
                    oChartGObj.HasAxis(2, 1) = True 'yaxis
                    oChartGObj.HasAxis(1, 1) = True 'xaxis
                    oChartGObj.Axes(1, 1).HasTitle = True 'xaxis
                    oChartGObj.Axes(1, 1).TickLabels.Font.Size = 12
                    oChartGObj.Axes(1, 1).AxisTitle.Text = sCriteria(1)
                    oChartGObj.Axes(1, 1).AxisTitle.Font.Size = 18
                    ' Both axes run from 0 to maxR and cross at the midpoint, which splits the
                    ' chart into four quadrants. With maxR = 10 the major ticks fall at 0, 5 and
                    ' 10 and the axes cross at 5.
                    oChartGObj.Axes(1, 1).MaximumScale = maxR
                    oChartGObj.Axes(1, 1).MinimumScale = 0
                    oChartGObj.Axes(1, 1).MajorUnit = maxR / 2
                    oChartGObj.Axes(1, 1).MinorUnit = 1
                    oChartGObj.Axes(1, 1).CrossesAt = maxR / 2
                    oChartGObj.Axes(2, 1).HasTitle = True 'yaxis
                    oChartGObj.Axes(2, 1).TickLabels.Font.Size = 12
                    oChartGObj.Axes(2, 1).AxisTitle.Text = sCriteria(2)
                    oChartGObj.Axes(2, 1).AxisTitle.Font.Size = 18
                    oChartGObj.Axes(2, 1).MaximumScale = maxR
                    oChartGObj.Axes(2, 1).MinimumScale = 0
                    oChartGObj.Axes(2, 1).MajorUnit = maxR / 2
                    oChartGObj.Axes(2, 1).MinorUnit = 1
                    oChartGObj.Axes(2, 1).CrossesAt = maxR / 2

                Catch ex As Exception

                End Try
            Else
                ' A single-criterion chart has no axis titles, so the criterion is shown as the
                ' chart title instead.
                oChartGObj.HasTitle = True
                oChartGObj.ChartTitle.Text = sCriteria(1)
                oChartGObj.ChartTitle.Font.Size = 18
            End If
            ' Val reads the leading number of the version string, so "12.0" or above triggers an
            ' explicit refresh and a message pump.
            If Val(PPApp.Version) > 11 Then
                oChartGObj.Refresh()
                Application.DoEvents()
            End If
            ' Pushes the changes into the slide's embedded chart and closes the Graph server
            ' before the COM reference is released. Any later use of oChartGObj would need a fresh
            ' object.
            oChartGObj.Application.Update()
            oChartGObj.Application.Quit()
            ReleaseCOMObjects(oChartGObj)
        End If
    End Sub
End Class
End Namespace
