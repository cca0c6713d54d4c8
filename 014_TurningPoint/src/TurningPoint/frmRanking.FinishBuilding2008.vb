' Fills in the text and tags of ranking slides already in the active PowerPoint presentation,
' starting at slide offset+1, then inserts a results slide and formats its embedded Excel chart.
' With RadioButton1 checked, each item gets one slide per criterion; otherwise each unordered pair
' of items gets one comparison slide per criterion, with an optional "no preference" answer. Every
' slide is tagged with sRankGUID and its settings, and the results slide also gets tags recording
' the criterion titles. The running index j walks the slides in loop order, so the slides must sit
' in that same order. The chart axes are scaled from maxR.
#Region " Imports "

Option Explicit On

Imports System
Imports System.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel
Imports Graph = Microsoft.Office.Interop.Graph

#End Region

Namespace TurningPoint
Partial Public Class frmRanking
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the form's controls and the shared fields iXYZ, sCriteria, ListView items, offset,
    ''' sRankGUID and maxR, and writes through PPApp into the active presentation.
    ''' </summary>
    Private Sub FinishBuilding2008()
        Dim oChart As Microsoft.Office.Interop.Excel.Chart
        Dim oWorkbook As Microsoft.Office.Interop.Excel.Workbook
        Dim j As Int32
        Dim i, a, c, d, e As Int32
        Dim x As String

        ' j is the slide being filled. Each branch adds one to it per slide written, so it ends
        ' one past the last ranking slide.
        j = offset + 1
        If RadioButton1.Checked Then
            ' RadioButton3 picks criterion-major order. With two criteria and items A and B the
            ' slides go crit1/A, crit1/B, crit2/A, crit2/B. The other branch goes A/crit1,
            ' A/crit2, B/crit1, B/crit2.
            If RadioButton3.Checked Then
                For i = 1 To iXYZ
                    For d = 1 To ListView.Items.Count
                        ' The criterion goes on the first line and the item on a tab-indented
                        ' second line. The item-major branch reverses the two.
                        sTemp = sCriteria(i) & vbCr & vbTab & ListView.Items(d - 1).Text
                        PPApp.ActivePresentation.Slides(j).Shapes("TPQuestion").TextFrame2.TextRange.Text = sTemp
                        PPApp.ActivePresentation.Slides(j).Shapes("TPQuestion").TextFrame2.AutoSize = Microsoft.Office.Core.MsoAutoSize.msoAutoSizeShapeToFitText
                        ' Pumps the message loop between slides so the form keeps repainting; only
                        ' this ordering does it.
                        Application.DoEvents()
                        ' ReviewOnly is the inverse of CheckBox3: it is "True" when the box is
                        ' unchecked.
                        If Me.CheckBox3.Checked = False Then
                            PPApp.ActivePresentation.Slides(j).Tags.Add("ReviewOnly", "True")
                        Else
                            PPApp.ActivePresentation.Slides(j).Tags.Add("ReviewOnly", "False")
                        End If
                        If Me.CheckBox2.Checked = True Then
                            PPApp.ActivePresentation.Slides(j).Tags.Add("AutoAdvance", "True")
                        Else
                            PPApp.ActivePresentation.Slides(j).Tags.Add("AutoAdvance", "False")
                        End If
                        PPApp.ActivePresentation.Slides(j).Tags.Add("RankId", sRankGUID)
                        ' RankItemNum is the zero-based position of the item in ListView.
                        PPApp.ActivePresentation.Slides(j).Tags.Add("RankItemNum", d - 1)
                        PPApp.ActivePresentation.Slides(j).Tags.Add("RankItemText", ListView.Items(d - 1).Text)
                        ' Stores the criterion index i as text, "1" up to iXYZ.
                        PPApp.ActivePresentation.Slides(j).Tags.Add("AxisLetter", CStr(i))
                        ' On ZeroBased slides each answer bullet is set to the character Asc("/")
                        ' + c. For c = 1 that is 48, "0"; for c = 2 it is "1", so bullets count
                        ' from zero. Any error, such as a missing TPAnswers shape, is swallowed
                        ' and leaves the bullets as they were.
                        If PPApp.ActivePresentation.Slides(j).Tags("ZeroBased") = "True" Then
                            Try
                                For c = 1 To PPApp.ActivePresentation.Slides(j).Shapes("TPAnswers").TextFrame2.TextRange.Paragraphs(-1, -1).Count
                                    PPApp.ActivePresentation.Slides(j).Shapes("TPAnswers").TextFrame2.TextRange.Paragraphs(c, -1).ParagraphFormat.Bullet.Character = Asc("/") + c
                                Next c
                            Catch ex As Exception

                            End Try
                        End If
                        j = j + 1
                    Next d
                Next i
            Else
                j = offset + 1
                For d = 1 To ListView.Items.Count
                    For i = 1 To iXYZ
                        ' Item-major order puts the item first and the criterion on the
                        ' tab-indented second line.
                        sTemp = ListView.Items(d - 1).Text & vbCr & vbTab & sCriteria(i)
                        PPApp.ActivePresentation.Slides(j).Shapes("TPQuestion").TextFrame2.TextRange.Text = sTemp
                        PPApp.ActivePresentation.Slides(j).Shapes("TPQuestion").TextFrame2.AutoSize = Microsoft.Office.Core.MsoAutoSize.msoAutoSizeShapeToFitText
                        If Me.CheckBox3.Checked = False Then
                            PPApp.ActivePresentation.Slides(j).Tags.Add("ReviewOnly", "True")
                        Else
                            PPApp.ActivePresentation.Slides(j).Tags.Add("ReviewOnly", "False")
                        End If
                        If Me.CheckBox2.Checked = True Then
                            PPApp.ActivePresentation.Slides(j).Tags.Add("AutoAdvance", "True")
                        Else
                            PPApp.ActivePresentation.Slides(j).Tags.Add("AutoAdvance", "False")
                        End If
                        PPApp.ActivePresentation.Slides(j).Tags.Add("RankId", sRankGUID)
                        PPApp.ActivePresentation.Slides(j).Tags.Add("RankItemNum", d - 1)
                        PPApp.ActivePresentation.Slides(j).Tags.Add("RankItemText", ListView.Items(d - 1).Text)
                        PPApp.ActivePresentation.Slides(j).Tags.Add("AxisLetter", CStr(i))
                        If PPApp.ActivePresentation.Slides(j).Tags("ZeroBased") = "True" Then
                            Try
                                For c = 1 To PPApp.ActivePresentation.Slides(j).Shapes("TPAnswers").TextFrame2.TextRange.Paragraphs(-1, -1).Count
                                    PPApp.ActivePresentation.Slides(j).Shapes("TPAnswers").TextFrame2.TextRange.Paragraphs(c, -1).ParagraphFormat.Bullet.Character = Asc("/") + c
                                Next c
                            Catch ex As Exception

                            End Try
                        End If
                        j = j + 1
                    Next i
                Next d
            End If
        Else
            ' Paired-comparison mode: x builds the short answer alias for each pair slide.
            x = ""
            j = offset + 1
            For i = 1 To iXYZ
                For d = 1 To ListView.Items.Count
                    ' e starts at d and the d <> e test skips self-pairs, so each unordered pair
                    ' is visited once with d < e. Four items give 6 slides per criterion, or 18
                    ' for three criteria.
                    For e = d To ListView.Items.Count
                        If d <> e Then
                            ' Advances once per pair slide. A WinForms ProgressBar throws if Value
                            ' goes past Maximum, so Maximum has to cover the starting value plus
                            ' every pair.
                            PBar.Value = PBar.Value + 1
                            ' Without CheckBox5 the slide offers the two items as answers. With
                            ' it, a third "no preference" answer from DISPLAYTEXT is added.
                            If Me.CheckBox5.Checked = False Then
                                a = 2
                                sTemp = ListView.Items(d - 1).Text & vbCr & ListView.Items(e - 1).Text
                                ' Texts longer than 26 characters are cut to 23 plus "...", giving
                                ' 26 characters. A 30-character item becomes its first 23
                                ' characters and "...". The alias parts are joined with
                                ' m_oSettings.DEL1.
                                If ListView.Items(d - 1).Text.Length > 26 Then
                                    x = ListView.Items(d - 1).Text.Substring(0, 23) & "..." & m_oSettings.DEL1
                                Else
                                    x = ListView.Items(d - 1).Text & m_oSettings.DEL1
                                End If
                                If ListView.Items(e - 1).Text.Length > 26 Then
                                    x &= ListView.Items(e - 1).Text.Substring(0, 23) & "..."
                                Else
                                    x &= ListView.Items(e - 1).Text
                                End If
                            Else
                                a = 3
                                ' The answers are split by vbCr, and the no-preference line
                                ' follows after vbCrLf.
                                sTemp = CStr(ListView.Items(d - 1).Text & vbCr & ListView.Items(e - 1).Text & vbCrLf & DISPLAYTEXT("Ranking-NoPreference"))
                                If ListView.Items(d - 1).Text.Length > 26 Then
                                    x = ListView.Items(d - 1).Text.Substring(0, 23) & "..." & m_oSettings.DEL1
                                Else
                                    x = ListView.Items(d - 1).Text & m_oSettings.DEL1
                                End If
                                If ListView.Items(e - 1).Text.Length > 26 Then
                                    ' Here DEL1 follows the second item too, so the no-preference
                                    ' text becomes the third alias part.
                                    x &= ListView.Items(e - 1).Text.Substring(0, 23) & "..." & m_oSettings.DEL1
                                Else
                                    x &= ListView.Items(e - 1).Text & m_oSettings.DEL1
                                End If
                                x &= DISPLAYTEXT("Ranking-NoPreference")
                            End If
                            ' Pair slides use TextFrame rather than TextFrame2. The question holds
                            ' only the criterion, and the items go into TPAnswers.
                            PPApp.ActivePresentation.Slides(j).Shapes("TPQuestion").TextFrame.TextRange.Text = sCriteria(i)
                            PPApp.ActivePresentation.Slides(j).Shapes("TPAnswers").TextFrame.TextRange.Text = sTemp
                            PPApp.ActivePresentation.Slides(j).Tags.Add("AnswersAlias", x)
                            ' ChartLabels is written as "0" on every pair slide.
                            PPApp.ActivePresentation.Slides(j).Tags.Add("ChartLabels", "0")
                            ' NoPreference is "True" only when both RadioButton5 and CheckBox5 are
                            ' checked.
                            If RadioButton5.Checked = True And CheckBox5.Checked = True Then
                                PPApp.ActivePresentation.Slides(j).Tags.Add("NoPreference", "True")
                            Else
                                PPApp.ActivePresentation.Slides(j).Tags.Add("NoPreference", "False")
                            End If
                            If Me.CheckBox3.Checked = False Then
                                PPApp.ActivePresentation.Slides(j).Tags.Add("ReviewOnly", "True")
                            Else
                                PPApp.ActivePresentation.Slides(j).Tags.Add("ReviewOnly", "False")
                            End If
                            If Me.CheckBox2.Checked = True Then
                                PPApp.ActivePresentation.Slides(j).Tags.Add("AutoAdvance", "True")
                            Else
                                PPApp.ActivePresentation.Slides(j).Tags.Add("AutoAdvance", "False")
                            End If
                            PPApp.ActivePresentation.Slides(j).Tags.Add("RankId", sRankGUID)
                            PPApp.ActivePresentation.Slides(j).Tags.Add("AxisLetter", CStr(i))
                            ' The zero-based indexes and full texts of both items are stored, so
                            ' the truncated alias does not lose the real item names.
                            PPApp.ActivePresentation.Slides(j).Tags.Add("OnePairedNum", CStr(d - 1))
                            PPApp.ActivePresentation.Slides(j).Tags.Add("OnePairedText", ListView.Items(d - 1).Text)

                            PPApp.ActivePresentation.Slides(j).Tags.Add("TwoPairedNum", CStr(e - 1))
                            PPApp.ActivePresentation.Slides(j).Tags.Add("TwoPairedText", ListView.Items(e - 1).Text)

                            ' A failure to open the chart's workbook is shown in a message box,
                            ' and processing continues with the rest of the slide.
                            Try
                                oWorkbook = CType(PPApp.ActivePresentation.Slides(j).Shapes("TPChart").OLEFormat.Object, Microsoft.Office.Interop.Excel.Workbook)
                                oChart = oWorkbook.ActiveChart
                            Catch ex As Exception
                                TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                            End Try

                            ' Passes the slide, its chart and the number of answer paragraphs (two
                            ' or three) to SetBullets2008.
                            m_oCharts.SetBullets2008(PPApp.ActivePresentation.Slides(j), oChart, PPApp.ActivePresentation.Slides(j).Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count, False, True)

                            ' This runs after SetBullets2008, so on ZeroBased slides the
                            ' zero-based characters are the ones left on the bullets.
                            If PPApp.ActivePresentation.Slides(j).Tags("ZeroBased") = "True" Then
                                Try
                                    For c = 1 To PPApp.ActivePresentation.Slides(j).Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count
                                        PPApp.ActivePresentation.Slides(j).Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(c, -1).ParagraphFormat.Bullet.Character = Asc("/") + c
                                    Next c
                                Catch ex As Exception

                                End Try
                            End If
                            ' Releases the per-slide workbook before moving to the next slide.
                            If oWorkbook IsNot Nothing Then ReleaseCOMObjects(oWorkbook)
                            j = j + 1
                        End If
                    Next e
                Next d

            Next i
        End If

        ' One criterion passes 21 as the first argument to InsertNewSlide, and two or three
        ' criteria pass 22. Any other iXYZ inserts nothing, and the tags below then land on
        ' whatever slide is last.
        Select Case iXYZ
            Case 1
                m_oSlides.InsertNewSlide(21, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing) 'Insert ranking results
                Application.DoEvents()
            Case 2
                m_oSlides.InsertNewSlide(22, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
                Application.DoEvents()
            Case 3
                m_oSlides.InsertNewSlide(22, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
                Application.DoEvents()
        End Select

        ' The inserted slide is taken to be the last one in the presentation, and all results tags
        ' go on Slides(Count).
        PPApp.ActivePresentation.Slides(PPApp.ActivePresentation.Slides.Count).Tags.Add("RankId", sRankGUID)
        PPApp.ActivePresentation.Slides(PPApp.ActivePresentation.Slides.Count).Tags.Add("RankingChartSlide", "True")
        ' XTitle, YTitle and ZTitle read sCriteria(1) to sCriteria(3) whatever iXYZ is, so the
        ' array must reach index 3.
        PPApp.ActivePresentation.Slides(PPApp.ActivePresentation.Slides.Count).Tags.Add("XTitle", sCriteria(1))
        PPApp.ActivePresentation.Slides(PPApp.ActivePresentation.Slides.Count).Tags.Add("YTitle", sCriteria(2))
        PPApp.ActivePresentation.Slides(PPApp.ActivePresentation.Slides.Count).Tags.Add("ZTitle", sCriteria(3))
        ' BubbleSizeVisible is "True" only with three criteria and CheckBox4 checked.
        ' BubbleNameVisible follows CheckBox6 alone.
        If iXYZ = 3 And CheckBox4.Checked = True Then
            PPApp.ActivePresentation.Slides(PPApp.ActivePresentation.Slides.Count).Tags.Add("BubbleSizeVisible", "True")
        Else
            PPApp.ActivePresentation.Slides(PPApp.ActivePresentation.Slides.Count).Tags.Add("BubbleSizeVisible", "False")
        End If
        If CheckBox6.Checked Then
            PPApp.ActivePresentation.Slides(PPApp.ActivePresentation.Slides.Count).Tags.Add("BubbleNameVisible", "True")
        Else
            PPApp.ActivePresentation.Slides(PPApp.ActivePresentation.Slides.Count).Tags.Add("BubbleNameVisible", "False")
        End If

        Try
            ' Opens the results slide's chart in the same way as the pair slides; a failure is
            ' reported and execution continues.
            oWorkbook = CType(PPApp.ActivePresentation.Slides(PPApp.ActivePresentation.Slides.Count).Shapes("TPChart").OLEFormat.Object, Microsoft.Office.Interop.Excel.Workbook)
            oChart = oWorkbook.ActiveChart
        Catch ex As Exception
            TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
        End Try

        ' With three criteria the chart title names the third criterion as the bubble size
        ' measure.
        If iXYZ = 3 Then
            oChart.HasTitle = True
            oChart.ChartTitle.Text = DISPLAYTEXT("Ranking-BubbleSize") & " = " & sCriteria(3)
            oChart.ChartTitle.Font.Size = 18
        End If

        ' With two or more criteria, both axes run from 0 to maxR with a major unit of maxR/2 and
        ' cross at the midpoint, which splits the plot into quadrants. For maxR = 10 the ticks are
        ' 0, 5 and 10 and the axes cross at 5. Any error while setting the axes is swallowed.
        If iXYZ > 1 Then
            Try
                oChart.HasAxis(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary) = True
                oChart.HasAxis(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary) = True
                oChart.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).HasTitle = True
                oChart.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).TickLabels.Font.Size = 12
                ' The category axis shows the first criterion and the value axis the second,
                ' matching the XTitle and YTitle tags.
                oChart.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).AxisTitle.Text = sCriteria(1)
                oChart.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).AxisTitle.Font.Size = 18
                oChart.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).MaximumScale = maxR
                oChart.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).MinimumScale = 0
                oChart.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).MajorUnit = maxR / 2
                oChart.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).MinorUnit = 1
                oChart.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).CrossesAt = maxR / 2


                oChart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).HasTitle = True
                oChart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).TickLabels.Font.Size = 12
                oChart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).AxisTitle.Text = sCriteria(2)
                oChart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).AxisTitle.Font.Size = 18
                ' Rotates the value-axis title to read vertically.
                oChart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).AxisTitle.Orientation = 90
                oChart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).MaximumScale = maxR
                oChart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).MinimumScale = 0
                oChart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).MajorUnit = maxR / 2
                oChart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).MinorUnit = 1
                oChart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).CrossesAt = maxR / 2
            Catch ex As Exception

            End Try
        Else
            ' With a single criterion there are no titled axes; the criterion becomes the chart
            ' title instead.
            oChart.HasTitle = True
            oChart.ChartTitle.Text = sCriteria(1)
            oChart.ChartTitle.Font.Size = 18
        End If

        ' Redraws the chart with the new settings before its COM reference and then the workbook's
        ' are released.
        oChart.Refresh()
        ReleaseCOMObjects(oChart)
        If oWorkbook IsNot Nothing Then ReleaseCOMObjects(oWorkbook)
    End Sub

End Class
End Namespace
