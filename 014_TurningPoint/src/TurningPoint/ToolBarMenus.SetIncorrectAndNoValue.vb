' Marks one answer of a response slide as Incorrect or as No Value by rewriting the slide's
' delimited Values tag. When the effective chart-color setting is "2", it also hands the new list
' to the chart helper so the slide's embedded TPChart graph is recolored. Both methods follow the
' same path: read the active selection, rebuild the per-answer list sized to the answer
' paragraphs, write it back, then open, update, close and release the graph object. They differ
' only in the label written, and they share the class's PPApp, m_oSettings and m_oCharts members.
' A first selected shape whose name contains "Picture Choice" takes a separate branch that looks
' the slide up by index.
Imports TpMenu
Imports System.Drawing
Imports stdole
Imports System.Windows.Forms
Imports Microsoft.Office.Interop

Namespace TurningPoint
Partial Public Class ToolBarMenus
    ''' <summary>
    ''' iAnswerNum is 1-based and addresses slot iAnswerNum - 1 of the Values list. If that slot is
    ''' out of range, the outer Catch ends the call before any tag is written.
    ''' </summary>
    Public Sub SetIncorrect2008(ByVal iAnswerNum As Integer)
        Try
            Dim s As PowerPoint.Selection = PPApp.ActiveWindow.Selection
            Dim sChartColors As String

            ' Only the first selected shape's name decides the branch, so a mixed selection
            ' follows whichever shape PowerPoint lists first.
            If s.ShapeRange.Item(1).Name.Contains("Picture Choice") = True Then
                ' The answer index is the number after the last space in the shape name, made
                ' 0-based. For example, "Picture Choice 3" gives Val("3") - 1 = 2.
                Dim iAnswer As Integer = Val(s.ShapeRange.Item(1).Name.Substring(s.ShapeRange.Item(1).Name.LastIndexOf(" ") + 1)) - 1
                ' When more than one slide is selected, this branch writes nothing and simply
                ' falls through to the end.
                If s.SlideRange.Count = 1 Then 'For Single Slides Only
                    Dim iSlide As Integer = s.SlideRange.SlideIndex
                    Dim oSlide = PPApp.ActivePresentation.Slides(iSlide)
                    ' A slide without a Values tag yields an empty string, which splits into a
                    ' one-element array holding "".
                    Dim asVals() As String = Strings.Split(oSlide.Tags("Values"), m_oSettings.DEL1)
                    Try
                        ' The list is resized to one slot per paragraph of the TPAnswers text.
                        ' Four paragraphs give UBound 3. Fewer paragraphs truncate the list, and
                        ' new slots start as Nothing. If the shape is absent, the inner Catch
                        ' keeps the tag-derived length.
                        If UBound(asVals) <> oSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count - 1 Then
                            ReDim Preserve asVals(oSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count - 1)
                        End If
                    Catch ex As Exception
                    End Try
                    ' The list is also widened so the picture's own index always has a slot, even
                    ' when it exceeds the paragraph count.
                    If UBound(asVals) < iAnswer Then
                        ReDim Preserve asVals(iAnswer)
                    End If
                    asVals(iAnswerNum - 1) = "Incorrect"
                    Dim sVals As String = ""
                    Dim i As Integer
                    ' In Visual Basic, Nothing compares equal to "", so padded slots are written
                    ' as "No Value". Each entry is prefixed with the delimiter, which leaves one
                    ' extra delimiter at the front.
                    For i = 0 To UBound(asVals)
                        sVals += m_oSettings.DEL1 & IIf(asVals(i) = "", "No Value", asVals(i))
                    Next
                    ' InStr is a substring test, so "Incorrect" also matches "Correct", and the
                    ' slot just set here always triggers it. For example, with delimiter D,
                    ' [Correct, "", Incorrect] becomes Correct D Incorrect D Incorrect.
                    If InStr(sVals, "Correct") Then
                        sVals = sVals.Replace("No Value", "Incorrect")
                    End If
                    ' Substring drops the leading delimiter added by the loop, and Tags.Add
                    ' overwrites any existing Values tag.
                    oSlide.Tags.Add("Values", sVals.Substring(m_oSettings.DEL1.Length))
                    ' A slide-level ChartColors tag overrides the presentation default. Only the
                    ' value "2" leads to recoloring.
                    If oSlide.Tags("ChartColors") <> "" Then
                        sChartColors = oSlide.Tags("ChartColors")
                    Else
                        sChartColors = m_oSettings.PresentationSettings.ChartColors
                    End If
                    If sChartColors = "2" Then
                        'Set color points for chart
                        Dim oChart1 As Graph.Chart
                        Try
                            ' If the TPChart shape is missing or is not a Graph chart, the cast
                            ' throws and control goes straight to Finally.
                            oChart1 = CType(oSlide.Shapes("TPChart").OLEFormat.Object, Graph.Chart)

                            Dim sIndices As String

                            If oSlide.Tags("ChartColorIndices") <> "" Then
                                sIndices = oSlide.Tags("ChartColorIndices")
                            Else
                                sIndices = m_oSettings.ChartColorIndices
                            End If

                            ' The Values tag is read back, so the helper sees exactly the stored
                            ' string. A non-numeric ChartType tag gives Val 0. This branch always
                            ' passes 0 as the old answer count.
                            m_oCharts.SetCorrectPoints(oChart1, oSlide.Tags("Values"), CType(Val(oSlide.Shapes("TPChart").Tags("ChartType")), Charts.TPChartType), sIndices, 0)
                            ' Val reads the leading number of the version string, so "12.0" gives
                            ' 12. Only hosts above 11 get the explicit Refresh and a DoEvents pass
                            ' before Update.
                            If Val(PPApp.Version) > 11 Then
                                oChart1.Refresh()
                                System.Windows.Forms.Application.DoEvents()
                            End If
                            oChart1.Application.Update()
                        Catch ex As Exception
                        Finally
                            ' The graph is closed even when recoloring throws. Release follows
                            ' after the Try, with oChart1 possibly still Nothing.
                            CloseGraph(oChart1)
                        End Try
                        ReleaseCOMObjects(oChart1)
                    End If
                    Exit Sub
                End If
            Else
                ' This branch reads the first selected slide and looks up TPAnswers among the
                ' selected shapes, not among all shapes on the slide.
                Dim asVals() As String = Strings.Split(s.SlideRange.Item(1).Tags("Values"), m_oSettings.DEL1)
                Try
                    If UBound(asVals) <> s.ShapeRange("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count - 1 Then
                        ReDim Preserve asVals(s.ShapeRange("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count - 1)
                    End If
                Catch ex As Exception
                End Try
                ' Unlike the picture branch, there is no padding here, so iAnswerNum must fall
                ' within the paragraph-sized list.
                asVals(iAnswerNum - 1) = "Incorrect"
                Dim sVals As String = ""
                Dim i As Integer
                For i = 0 To UBound(asVals)
                    sVals += m_oSettings.DEL1 & IIf(asVals(i) = "", "No Value", asVals(i))
                Next
                If InStr(sVals, "Correct") Then
                    sVals = sVals.Replace("No Value", "Incorrect")
                End If
                s.SlideRange.Item(1).Tags.Add("Values", sVals.Substring(m_oSettings.DEL1.Length))
                If s.SlideRange.Item(1).Tags("ChartColors") <> "" Then
                    sChartColors = s.SlideRange.Item(1).Tags("ChartColors")
                Else
                    sChartColors = m_oSettings.PresentationSettings.ChartColors
                End If
                If sChartColors = "2" Then
                    'Set color points for chart
                    Dim oChart1 As Graph.Chart
                    Try
                        oChart1 = CType(s.SlideRange.Item(1).Shapes("TPChart").OLEFormat.Object, Graph.Chart)

                        Dim sIndices As String

                        If s.SlideRange.Item(1).Tags("ChartColorIndices") <> "" Then
                            sIndices = s.SlideRange.Item(1).Tags("ChartColorIndices")
                        Else
                            sIndices = m_oSettings.ChartColorIndices
                        End If

                        Dim iOldNumAnswers As Integer
                        Try
                            ' A missing or non-numeric oldNumAnswers tag on the answers shape
                            ' makes Parse throw, and the count falls back to 0.
                            iOldNumAnswers = Integer.Parse(s.ShapeRange("TPAnswers").Tags("oldNumAnswers"))
                        Catch ex As Exception
                            iOldNumAnswers = 0
                        End Try
                        ' Unlike the picture branch, this call passes the answer shape's stored
                        ' previous answer count to the chart helper.
                        m_oCharts.SetCorrectPoints(oChart1, s.SlideRange.Item(1).Tags("Values"), CType(Val(s.SlideRange.Item(1).Shapes("TPChart").Tags("ChartType")), Charts.TPChartType), sIndices, iOldNumAnswers)
                        If Val(PPApp.Version) > 11 Then
                            oChart1.Refresh()
                            System.Windows.Forms.Application.DoEvents()
                        End If
                        oChart1.Application.Update()
                    Catch ex As Exception
                    Finally
                        CloseGraph(oChart1)
                    End Try
                    ReleaseCOMObjects(oChart1)
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors SetIncorrect2008 step for step, except that it writes "No Value" into slot
    ''' iAnswerNum - 1.
    ''' </summary>
    Public Sub SetNoValue2008(ByVal iAnswerNum As Integer)
        Try
            Dim s As PowerPoint.Selection = PPApp.ActiveWindow.Selection
            Dim sChartColors As String

            If s.ShapeRange.Item(1).Name.Contains("Picture Choice") = True Then
                ' Same name parsing as above. For example, "Picture Choice 1" gives index 0.
                Dim iAnswer As Integer = Val(s.ShapeRange.Item(1).Name.Substring(s.ShapeRange.Item(1).Name.LastIndexOf(" ") + 1)) - 1
                If s.SlideRange.Count = 1 Then 'For Single Slides Only
                    Dim iSlide As Integer = s.SlideRange.SlideIndex
                    Dim oSlide = PPApp.ActivePresentation.Slides(iSlide)
                    Dim asVals() As String = Strings.Split(oSlide.Tags("Values"), m_oSettings.DEL1)
                    Try
                        ' The resize again follows the TPAnswers paragraph count, and it is
                        ' skipped silently when that shape is missing.
                        If UBound(asVals) <> oSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count - 1 Then
                            ReDim Preserve asVals(oSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count - 1)
                        End If
                    Catch ex As Exception
                    End Try
                    If UBound(asVals) < iAnswer Then
                        ReDim Preserve asVals(iAnswer)
                    End If
                    ' The label written here is the same text that the join loop substitutes for
                    ' empty slots.
                    asVals(iAnswerNum - 1) = "No Value"
                    Dim sVals As String = ""
                    Dim i As Integer
                    For i = 0 To UBound(asVals)
                        sVals += m_oSettings.DEL1 & IIf(asVals(i) = "", "No Value", asVals(i))
                    Next
                    ' The same normalization as in SetIncorrect2008 applies: any Correct or
                    ' Incorrect in the joined string turns every "No Value" into "Incorrect"
                    ' before saving.
                    If InStr(sVals, "Correct") Then
                        sVals = sVals.Replace("No Value", "Incorrect")
                    End If
                    ' The result overwrites the slide's Values tag without the leading delimiter.
                    oSlide.Tags.Add("Values", sVals.Substring(m_oSettings.DEL1.Length))
                    If oSlide.Tags("ChartColors") <> "" Then
                        sChartColors = oSlide.Tags("ChartColors")
                    Else
                        sChartColors = m_oSettings.PresentationSettings.ChartColors
                    End If
                    If sChartColors = "2" Then
                        'Set color points for chart
                        Dim oChart1 As Graph.Chart
                        Try
                            oChart1 = CType(oSlide.Shapes("TPChart").OLEFormat.Object, Graph.Chart)
                            Dim sIndices As String
                            If oSlide.Tags("ChartColorIndices") <> "" Then
                                sIndices = oSlide.Tags("ChartColorIndices")
                            Else
                                sIndices = m_oSettings.ChartColorIndices
                            End If
                            ' The picture branch again passes 0 as the old answer count, with the
                            ' chart type taken from the TPChart shape's tag.
                            m_oCharts.SetCorrectPoints(oChart1, oSlide.Tags("Values"), CType(Val(oSlide.Shapes("TPChart").Tags("ChartType")), Charts.TPChartType), sIndices, 0)
                            If Val(PPApp.Version) > 11 Then
                                oChart1.Refresh()
                                System.Windows.Forms.Application.DoEvents()
                            End If
                            oChart1.Application.Update()
                        Catch ex As Exception
                        Finally
                            CloseGraph(oChart1)
                        End Try
                        ReleaseCOMObjects(oChart1)
                    End If
                    Exit Sub
                End If
            Else
                Dim asVals() As String = Strings.Split(s.SlideRange.Item(1).Tags("Values"), m_oSettings.DEL1)
                Try
                    If UBound(asVals) <> s.ShapeRange("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count - 1 Then
                        ' The list is resized to the paragraph count of the selected TPAnswers
                        ' shape. New slots become "No Value" in the loop below.
                        ReDim Preserve asVals(s.ShapeRange("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count - 1)
                    End If
                Catch ex As Exception
                End Try
                asVals(iAnswerNum - 1) = "No Value"
                Dim sVals As String = ""
                Dim i As Integer
                For i = 0 To UBound(asVals)
                    sVals += m_oSettings.DEL1 & IIf(asVals(i) = "", "No Value", asVals(i))
                Next
                If InStr(sVals, "Correct") Then
                    sVals = sVals.Replace("No Value", "Incorrect")
                End If
                ' The tag is written on the first selected slide, which is the same slide the list
                ' was read from.
                s.SlideRange.Item(1).Tags.Add("Values", sVals.Substring(m_oSettings.DEL1.Length))
                If s.SlideRange.Item(1).Tags("ChartColors") <> "" Then
                    sChartColors = s.SlideRange.Item(1).Tags("ChartColors")
                Else
                    sChartColors = m_oSettings.PresentationSettings.ChartColors
                End If
                If sChartColors = "2" Then
                    'Set color points for chart
                    Dim oChart1 As Graph.Chart
                    Try
                        oChart1 = CType(s.SlideRange.Item(1).Shapes("TPChart").OLEFormat.Object, Graph.Chart)
                        Dim sIndices As String
                        If s.SlideRange.Item(1).Tags("ChartColorIndices") <> "" Then
                            sIndices = s.SlideRange.Item(1).Tags("ChartColorIndices")
                        Else
                            sIndices = m_oSettings.ChartColorIndices
                        End If
                        Dim iOldNumAnswers As Integer
                        Try
                            ' Same fallback as above: an absent or unparsable oldNumAnswers tag
                            ' gives 0.
                            iOldNumAnswers = Integer.Parse(s.ShapeRange("TPAnswers").Tags("oldNumAnswers"))
                        Catch ex As Exception
                            iOldNumAnswers = 0
                        End Try
                        ' Same recoloring call as in SetIncorrect2008, fed from the freshly stored
                        ' Values tag.
                        m_oCharts.SetCorrectPoints(oChart1, s.SlideRange.Item(1).Tags("Values"), CType(Val(s.SlideRange.Item(1).Shapes("TPChart").Tags("ChartType")), Charts.TPChartType), sIndices, iOldNumAnswers)
                        If Val(PPApp.Version) > 11 Then
                            oChart1.Refresh()
                            System.Windows.Forms.Application.DoEvents()
                        End If
                        oChart1.Application.Update()
                    Catch ex As Exception
                    Finally
                        ' CloseGraph runs on success or failure, and the COM references are
                        ' released afterwards.
                        CloseGraph(oChart1)
                    End Try
                    ReleaseCOMObjects(oChart1)
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

End Class
End Namespace
