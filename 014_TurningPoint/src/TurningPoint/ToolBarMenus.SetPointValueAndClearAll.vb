' Lets the user edit and clear the per-answer point values of a TurningPoint question slide, and
' also holds small toolbar and clipboard helpers. Point values live in the slide's "Values" tag as
' one DEL1-delimited string, one entry per paragraph of the "TPAnswers" text box, with empty
' entries written as "No Value". SetPointValue2008 and ClearAllValues2008 both read the active
' window selection, rebuild that string and write it back. When the slide's chart color mode is
' "2", they then recolor the embedded "TPChart" Graph object through m_oCharts.SetCorrectPoints,
' and close and release it. A selected shape whose name contains "Picture Choice" takes a separate
' path that takes its answer index from the shape's name instead of from the caller's argument.
Imports Microsoft.Office.Core
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop.Graph
Imports System.Drawing.Imaging

Namespace TurningPoint
Partial Public Class ToolBarMenus

    ''' <summary>
    ''' Prompts for a point value and stores it as one answer's entry in the slide's "Values" tag.
    ''' Outside the picture path iAnswerNum is one-based, so iAnswerNum = 1 writes tValues(0). The
    ''' tag is written before the chart step, and chart errors are caught inside, so a chart failure
    ''' never undoes the new tag; any other exception is swallowed by the outer Try.
    ''' </summary>
    Public Sub SetPointValue2008(ByVal iAnswerNum As Integer)
        Try
            'break it out into json or something to parse

            Dim sValue, sPtVal As String
            Dim i As Integer
            Dim iPicAnswerNum As Integer
            Dim sSel As PowerPoint.Selection

            Dim bInvalidValue As Boolean
            Dim lpage As Integer
            Dim oSlide As PowerPoint.Slide
            Dim sChartColors As String
            Dim tValues() As String
            ' Only the first selected shape and the selection's slide range are used; with no
            ' shape selected ShapeRange(1) throws and the outer Catch ends the method.
            sSel = PPApp.ActiveWindow.Selection

            If sSel.ShapeRange(1).Name.Contains("Picture Choice") Then
                ' Takes the text after the last space of the shape name as a one-based number and
                ' subtracts one, so "Picture Choice 3" gives Val("3") - 1 = 2.
                iPicAnswerNum = CInt(Val(sSel.ShapeRange(1).Name.Substring(sSel.ShapeRange(1).Name.LastIndexOf(" ") + 1)) - 1)
                ' Only a single-slide selection is edited; with several slides selected nothing is
                ' changed.
                If sSel.SlideRange.Count = 1 Then
                    lpage = sSel.SlideRange.SlideIndex
                    oSlide = PPApp.ActivePresentation.Slides(lpage)
                    ' An empty or missing tag splits into a one-element array holding an empty
                    ' string.
                    tValues = Split(oSlide.Tags("Values"), ControlModule.m_oSettings.DEL1)
                    Try
                        ' Resizes the array to one slot per TPAnswers paragraph, where
                        ' Paragraphs(-1, -1) covers the whole text. For example, 2 stored values
                        ' and 4 paragraphs give UBound 3, and the two new slots are Nothing. If
                        ' the slide has no TPAnswers shape, the error is ignored and the stored
                        ' length is kept.
                        If UBound(tValues) <> oSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count - 1 Then
                            ReDim Preserve tValues(oSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count - 1)
                        End If
                    Catch ex As Exception

                    End Try
                    ' Grows the array again if the picture's index lies past the last slot, so the
                    ' assignment below stays in range.
                    If UBound(tValues) < iPicAnswerNum Then
                        ReDim Preserve tValues(iPicAnswerNum)
                    End If
                    bInvalidValue = False
                    ' Shows the input dialog with an empty default; nothing is written until the
                    ' result passes the checks below.
                    sValue = TurningPoint.TPInputBox.ShowForm("TurningPoint", ControlModule.DISPLAYTEXT("Tbar-EnterPointVal"), "", False)
                    Try
                        ' Accepts only numeric text from -10000 to 10000 inclusive, so "250"
                        ' passes while "20000" or "abc" is rejected. An empty result exits without
                        ' a message; any other rejected text shows InvalidPointVal first.
                        If IsNumeric(sValue) Then
                            If Val(sValue) < -10000 Or Val(sValue) > 10000 Then
                                bInvalidValue = True
                            Else
                                sPtVal = sValue
                            End If
                        Else
                            bInvalidValue = True
                        End If
                        If bInvalidValue Then
                            sSel = Nothing
                            If sValue <> "" Then
                                TPMessageBox(ControlModule.DISPLAYTEXT("InvalidPointVal"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            End If
                            Exit Sub
                        End If
                    Catch ex As Exception
                        sSel = Nothing
                        Exit Sub
                    End Try
                    ' Stores the text exactly as typed, not a parsed number.
                    tValues(iPicAnswerNum) = sPtVal
                    sValue = ""
                    ' Prefixes every entry with DEL1 and writes empty or Nothing entries as "No
                    ' Value"; e.g. {"5", "", "Correct"} builds DEL1 5 DEL1 No Value DEL1 Correct.
                    For i = 0 To UBound(tValues)
                        sValue = sValue + ControlModule.m_oSettings.DEL1 + IIf(tValues(i) = "", "No Value", tValues(i))
                    Next
                    ' When any entry contains "Correct", each "No Value" becomes "Incorrect", so
                    ' the example above is saved as 5, Incorrect, Correct.
                    If InStr(sValue, "Correct") Then
                        sValue = sValue.Replace("No Value", "Incorrect")
                    End If
                    ' Drops the leading DEL1 added by the loop; Tags.Add overwrites an existing
                    ' "Values" tag.
                    oSlide.Tags.Add("Values", sValue.Substring(ControlModule.m_oSettings.DEL1.Length))
                    ' A ChartColors tag on the slide overrides the presentation setting, and only
                    ' mode "2" triggers the chart recolor.
                    If oSlide.Tags("ChartColors") <> "" Then
                        sChartColors = oSlide.Tags("ChartColors")
                    Else
                        ' The setting is converted with CInt and then stored as text, so it
                        ' compares against "2" as a string.
                        sChartColors = CInt(ControlModule.m_oSettings.PresentationSettings.ChartColors)
                    End If
                    If sChartColors = "2" Then
                        Dim oChart As Microsoft.Office.Interop.Graph.Chart
                        Try
                            ' Gets the Graph chart inside the TPChart shape; if that shape is
                            ' missing, the Catch ignores the error and Finally still calls
                            ' CloseGraph.
                            oChart = oSlide.Shapes("TPChart").OLEFormat.Object
                            Dim sColors As String
                            ' A ChartColorIndices tag on the slide takes priority over the global
                            ' color indices.
                            If oSlide.Tags("ChartColorIndices") <> "" Then
                                sColors = oSlide.Tags("ChartColorIndices")
                            Else
                                sColors = ControlModule.m_oSettings.ChartColorIndices
                            End If
                            ' Passes the freshly saved Values tag, the chart type from the TPChart
                            ' shape's own tag, the color indices, and an old answer count of 0 for
                            ' picture choices.
                            ControlModule.m_oCharts.SetCorrectPoints(oChart, oSlide.Tags("Values"), Val(oSlide.Shapes("TPChart").Tags("ChartType")), sColors, 0)
                            ' A version string such as "12.0" gives Val = 12, so Refresh and
                            ' DoEvents run only above 11, while Update runs on every version.
                            If Val(PPApp.Version) > 11 Then
                                oChart.Refresh()
                                System.Windows.Forms.Application.DoEvents()
                            End If
                            oChart.Application.Update()
                        Catch ex As Exception

                        Finally
                            CloseGraph(oChart)
                        End Try
                        ' Released only after CloseGraph in the Finally block has run.
                        ControlModule.ReleaseCOMObjects(oChart)
                    End If
                End If
            Else
                'Get current answer value
                tValues = Split(sSel.SlideRange(1).Tags("Values"), ControlModule.m_oSettings.DEL1)
                ' Here TPAnswers is looked up in the selection's shape range, not on the slide, so
                ' the resize happens only when that text box is part of the selection.
                Try
                    If UBound(tValues) <> sSel.ShapeRange("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count - 1 Then
                        ReDim Preserve tValues(sSel.ShapeRange("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count - 1)
                    End If
                Catch ex As Exception

                End Try

                'Get new answer value from user
                bInvalidValue = False
                ' Same validation as the picture path: empty input exits silently, and other
                ' invalid input shows a message and exits.
                sValue = TurningPoint.TPInputBox.ShowForm("TurningPoint", ControlModule.DISPLAYTEXT("Tbar-EnterPointVal"), "", False)
                Try
                    If IsNumeric(sValue) Then
                        If Val(sValue) < -10000 Or Val(sValue) > 10000 Then
                            bInvalidValue = True
                        Else
                            sPtVal = sValue
                        End If
                    Else
                        bInvalidValue = True
                    End If
                    If bInvalidValue Then
                        sSel = Nothing
                        If sValue <> "" Then
                            TPMessageBox(ControlModule.DISPLAYTEXT("InvalidPointVal"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        End If
                        Exit Sub
                    End If
                Catch ex As Exception
                    sSel = Nothing
                    Exit Sub
                End Try

                'add new answer value to array
                tValues(iAnswerNum - 1) = sPtVal

                'union array into string of answer values in order to update tag
                sValue = ""
                ' Same join as the picture path: blank or Nothing slots become "No Value", and
                ' they become "Incorrect" once any entry holds "Correct".
                For i = 0 To UBound(tValues)
                    sValue = sValue + ControlModule.m_oSettings.DEL1 + IIf(tValues(i) = "", "No Value", tValues(i))
                Next
                If InStr(sValue, "Correct") Then
                    sValue = sValue.Replace("No Value", "Incorrect")
                End If

                'tag slide with new answer values
                sSel.SlideRange(1).Tags.Add("Values", sValue.Substring(ControlModule.m_oSettings.DEL1.Length))

                'update chart if necessary
                If sSel.SlideRange(1).Tags("ChartColors") <> "" Then
                    sChartColors = sSel.SlideRange(1).Tags("ChartColors")
                Else
                    sChartColors = CInt(ControlModule.m_oSettings.PresentationSettings.ChartColors)
                End If
                If sChartColors = "2" Then
                    Dim oChart As Microsoft.Office.Interop.Graph.Chart
                    Try
                        oChart = sSel.SlideRange(1).Shapes("TPChart").OLEFormat.Object
                        Dim sColors As String
                        If sSel.SlideRange(1).Tags("ChartColorIndices") <> "" Then
                            sColors = sSel.SlideRange(1).Tags("ChartColorIndices")
                        Else
                            sColors = ControlModule.m_oSettings.ChartColorIndices
                        End If
                        Dim iOldAnswerCount As Integer
                        Try
                            ' Reads the previous answer count from the TPAnswers "oldNumAnswers"
                            ' tag. A missing or non-numeric tag, or TPAnswers not being in the
                            ' selection, gives 0.
                            iOldAnswerCount = Integer.Parse(sSel.ShapeRange("TPAnswers").Tags("oldNumAnswers"))
                        Catch ex As Exception
                            iOldAnswerCount = 0
                        End Try
                        ' Debug.Print output appears only in builds with DEBUG defined.
                        Debug.Print("iOldAnswerCount (ToolbarMenus, SetPointValue2008): " + CStr(iOldAnswerCount))
                        Debug.Print("tValues count (ToolbarMenus, SetPointValue2008): " + CStr(tValues.Count))
                        ControlModule.m_oCharts.SetCorrectPoints(oChart, sSel.SlideRange(1).Tags("Values"), Val(sSel.SlideRange(1).Shapes("TPChart").Tags("ChartType")), sColors, iOldAnswerCount)
                        If Val(PPApp.Version) > 11 Then
                            oChart.Refresh()
                            System.Windows.Forms.Application.DoEvents()
                        End If
                        oChart.Application.Update()
                    Catch ex As Exception

                    Finally
                        CloseGraph(oChart)
                    End Try
                    ControlModule.ReleaseCOMObjects(oChart)
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Resets the slide's Values tag so every answer reads "No Value", deletes every shape tagged
    ''' CorShape = "True", and recolors the chart under color mode "2" as SetPointValue2008 does.
    ''' With 3 answer paragraphs the saved tag becomes three "No Value" entries joined by DEL1. All
    ''' exceptions are swallowed by the outer Try.
    ''' </summary>
    Public Sub ClearAllValues2008()
        Try
            'break it out into array
            Dim i As Integer
            Dim iAnswerNum As Integer
            Dim sSel As PowerPoint.Selection
            Dim sValue, sClearVal As String
            Dim lpage As Integer
            Dim oSlide As PowerPoint.Slide
            Dim sChartColors As String
            Dim tValues() As String
            sSel = PPApp.ActiveWindow.Selection

            If sSel.ShapeRange(1).Name.Contains("Picture Choice") Then
                ' Same name parsing as SetPointValue2008: "Picture Choice 2" gives index 1.
                iAnswerNum = CInt(Val(sSel.ShapeRange(1).Name.Substring(sSel.ShapeRange(1).Name.LastIndexOf(" ") + 1)) - 1)
                If sSel.SlideRange.Count = 1 Then
                    lpage = sSel.SlideRange.SlideIndex
                    oSlide = PPApp.ActivePresentation.Slides(lpage)
                    tValues = Split(oSlide.Tags("Values"), ControlModule.m_oSettings.DEL1)
                    Try
                        If UBound(tValues) <> oSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count - 1 Then
                            ReDim Preserve tValues(oSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count - 1)
                        End If
                    Catch ex As Exception

                    End Try
                    If UBound(tValues) < iAnswerNum Then
                        ReDim Preserve tValues(iAnswerNum)
                    End If

                    ' The blank array that follows is sized by the slide's TPAnswers paragraph
                    ' count. If that shape is missing, the ReDim throws and the outer Catch exits
                    ' before the tag is cleared or any shape is deleted.
                    sClearVal = "No Value"

                    'redim array as blank
                    ReDim tValues(oSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count - 1)

                    'clear tag
                    sSel.SlideRange(1).Tags.Add("Values", "")

                    'clear all chart shapes
                    For i = sSel.SlideRange(1).Shapes.Count To 1 Step -1
                        ' The loop runs from the highest shape index down, so a deletion never
                        ' shifts a shape that is still to be checked.
                        If sSel.SlideRange(1).Shapes(i).Tags("CorShape") = "True" Then
                            sSel.SlideRange(1).Shapes(i).Delete()
                        End If
                    Next

                    'add bad answer value to array
                    tValues(iAnswerNum) = sClearVal

                    'union array into string of answer values in order to update tag
                    sValue = ""
                    ' Every slot is blank here, so the joined string is "No Value" repeated once
                    ' per answer paragraph.
                    For i = 0 To UBound(tValues)
                        sValue = sValue + ControlModule.m_oSettings.DEL1 + IIf(tValues(i) = "", "No Value", tValues(i))
                    Next
                    If InStr(sValue, "Correct") Then
                        sValue = sValue.Replace("No Value", "Incorrect")
                    End If

                    'tag slide with new answer values
                    oSlide.Tags.Add("Values", sValue.Substring(ControlModule.m_oSettings.DEL1.Length))

                    'update chart if necessary
                    If oSlide.Tags("ChartColors") <> "" Then
                        ' Color mode is resolved as in SetPointValue2008: the slide tag first,
                        ' then the presentation setting.
                        sChartColors = oSlide.Tags("ChartColors")
                    Else
                        sChartColors = CInt(ControlModule.m_oSettings.PresentationSettings.ChartColors)
                    End If
                    If sChartColors = "2" Then
                        Dim oChart As Microsoft.Office.Interop.Graph.Chart
                        Try
                            oChart = oSlide.Shapes("TPChart").OLEFormat.Object
                            Dim sColors As String
                            If oSlide.Tags("ChartColorIndices") <> "" Then
                                sColors = oSlide.Tags("ChartColorIndices")
                            Else
                                sColors = ControlModule.m_oSettings.ChartColorIndices
                            End If
                            ' Recolors from the all-"No Value" tag just saved, with an old answer
                            ' count of 0.
                            ControlModule.m_oCharts.SetCorrectPoints(oChart, oSlide.Tags("Values"), Val(oSlide.Shapes("TPChart").Tags("ChartType")), sColors, 0)
                            If Val(PPApp.Version) > 11 Then
                                oChart.Refresh()
                                System.Windows.Forms.Application.DoEvents()
                            End If
                            oChart.Application.Update()
                        Catch ex As Exception

                        Finally
                            CloseGraph(oChart)
                        End Try
                        ControlModule.ReleaseCOMObjects(oChart)
                    End If
                End If
            Else
                'Get current answer value
                tValues = Split(sSel.SlideRange(1).Tags("Values"), ControlModule.m_oSettings.DEL1)
                ' The resize uses TPAnswers from the selection; when it is not selected, the error
                ' is ignored.
                Try
                    If UBound(tValues) <> sSel.ShapeRange("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count - 1 Then
                        ReDim Preserve tValues(sSel.ShapeRange("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count - 1)
                    End If
                Catch ex As Exception

                End Try

                ' The blank ReDim below also needs TPAnswers in the selection; otherwise it throws
                ' and the outer Catch exits before the tag is cleared.
                sClearVal = "No Value"

                'redim array as blank
                ReDim tValues(sSel.ShapeRange("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count - 1)

                'clear tag
                sSel.SlideRange(1).Tags.Add("Values", "")

                'clear all chart shapes
                For i = sSel.SlideRange(1).Shapes.Count To 1 Step -1
                    ' Deletes shapes tagged CorShape = "True", walking backwards so the remaining
                    ' indices stay valid.
                    If sSel.SlideRange(1).Shapes(i).Tags("CorShape") = "True" Then
                        sSel.SlideRange(1).Shapes(i).Delete()
                    End If
                Next

                'union array into string of answer values in order to update tag
                sValue = ""
                ' With every slot blank, the saved tag is "No Value" once per answer paragraph.
                For i = 0 To UBound(tValues)
                    sValue = sValue + ControlModule.m_oSettings.DEL1 + IIf(tValues(i) = "", "No Value", tValues(i))
                Next
                If InStr(sValue, "Correct") Then
                    sValue = sValue.Replace("No Value", "Incorrect")
                End If

                'tag slide with new answer values
                sSel.SlideRange(1).Tags.Add("Values", sValue.Substring(ControlModule.m_oSettings.DEL1.Length))

                'update chart if necessary
                If sSel.SlideRange(1).Tags("ChartColors") <> "" Then
                    sChartColors = sSel.SlideRange(1).Tags("ChartColors")
                Else
                    sChartColors = CInt(ControlModule.m_oSettings.PresentationSettings.ChartColors)
                End If
                If sChartColors = "2" Then
                    Dim oChart As Microsoft.Office.Interop.Graph.Chart
                    Try
                        oChart = sSel.SlideRange(1).Shapes("TPChart").OLEFormat.Object
                        Dim sColors As String
                        If sSel.SlideRange(1).Tags("ChartColorIndices") <> "" Then
                            sColors = sSel.SlideRange(1).Tags("ChartColorIndices")
                        Else
                            sColors = ControlModule.m_oSettings.ChartColorIndices
                        End If
                        Dim iOldAnswerCount As Integer
                        Try
                            ' Falls back to 0 when the oldNumAnswers tag is missing or not an
                            ' integer, or when TPAnswers is not selected.
                            iOldAnswerCount = Integer.Parse(sSel.ShapeRange("TPAnswers").Tags("oldNumAnswers"))
                        Catch ex As Exception
                            iOldAnswerCount = 0
                        End Try

                        ' Recolors from the cleared tag, passing the old answer count read above.
                        ControlModule.m_oCharts.SetCorrectPoints(oChart, sSel.SlideRange(1).Tags("Values"), Val(sSel.SlideRange(1).Shapes("TPChart").Tags("ChartType")), sColors, iOldAnswerCount)
                        If Val(PPApp.Version) > 11 Then
                            oChart.Refresh()
                            System.Windows.Forms.Application.DoEvents()
                        End If
                        oChart.Application.Update()
                    Catch ex As Exception

                    Finally
                        CloseGraph(oChart)
                    End Try
                    ControlModule.ReleaseCOMObjects(oChart)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sets the Demographic button caption from the current slide's Demographic tag. "True" appends
    ''' " (True)" to the SetDemo text; any other value, including a missing tag, appends " (False)".
    ''' oSel is reassigned to the active window selection before it is read, so the caption always
    ''' reflects that selection.
    ''' </summary>
    Public Sub GetDemographicStatus(ByVal oSel As PowerPoint.Selection)
        oSel = PPApp.ActiveWindow.Selection
        If oSel.SlideRange(1).Tags("Demographic") = "True" Then
            btnDemographic.Caption = ControlModule.DISPLAYTEXT("TBar-SetDemo") & " (True)"
        Else
            btnDemographic.Caption = ControlModule.DISPLAYTEXT("TBar-SetDemo") & " (False)"
        End If
    End Sub
    ''' <summary>
    ''' Reading Visible forces the command bar lookup. When no bar named "TurningPoint" exists the
    ''' lookup throws and the function returns False; the value read is not used.
    ''' </summary>
    Private Function HasTPCommandBar() As Boolean
        Try
            Dim qfound As Boolean = ppApp.CommandBars("TurningPoint").Visible
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Works from clipboard contents: each GetDataPresent check looks at a different clipboard
    ''' format, and the branches run independently of one another.
    ''' </summary>
    Public Sub MakeTransparent(ByVal NewPic As Image)
        Dim BM As Bitmap
        ' When a palette is on the clipboard, a bitmap copy of NewPic is given that palette; the
        ' copy stays local to this method.
        If Clipboard.GetDataObject.GetDataPresent(DataFormats.Palette) Then
            BM = New Bitmap(NewPic)
            BM.Palette = Clipboard.GetDataObject.GetData(DataFormats.Palette)
        End If
        If Clipboard.GetDataObject.GetDataPresent(DataFormats.Dib) Then
            Console.WriteLine("Dib")
        End If
        ' When toolbar button face data is present, its bitmap is read and its height and width
        ' are written to the console.
        If Clipboard.GetDataObject.GetDataPresent(DataFormats.GetFormat("Toolbar Button Face").Name) Then
            Console.WriteLine(DataFormats.GetFormat("Toolbar Button Mask").Name)
            BM = Clipboard.GetDataObject.GetData(DataFormats.GetFormat("Toolbar Button Face").Name)
            Console.WriteLine(BM.Height)
            Console.WriteLine(BM.Width)
            ' Passing True keeps the bitmap on the clipboard after the application exits.
            Clipboard.SetDataObject(BM, True)

        End If
    End Sub
End Class
End Namespace
