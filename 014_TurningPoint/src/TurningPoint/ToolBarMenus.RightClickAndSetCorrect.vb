' Adds, labels, shows, hides and removes custom buttons on PowerPoint's slide-thumbnail
' right-click command bar, and marks one answer of a question slide as correct.
' BuildRightClickItems2008 creates the buttons and stores them in class fields.
' SetRCThumbnail2008Visible and SetRCThumbnail2008Invisible later toggle those fields, so the
' build must run first. SetCorrect2008 rewrites the slide's delimited "Values" tag, where each
' answer is labelled "Correct", "Incorrect" or "No Value". When the chart-colour setting asks for
' it, it then redraws the slide's "TPChart" graph from that tag through m_oCharts.
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core


Imports System.Windows.Forms.AccessibleObject

Imports TurningPoint.TPExcel


Namespace TurningPoint
Partial Public Class ToolBarMenus


#Region "Right-Click Menu Methods"

    ''' <summary>
    ''' Resetting a built-in command bar restores its default controls, which drops every button
    ''' added to it. Any failure, such as a bar name that does not exist, is swallowed.
    ''' </summary>
    Public Sub DeleteRightClickItems()
        Try
            If Val(PPApp.Version) > 9 Then ' PPT 2007+ drops the cmdbar and uses the ribbon
                PPApp.CommandBars("Thumbnails").Reset()
            Else
                PPApp.CommandBars("Slide Miniature").Reset()
            End If
            ' These bars are reset whatever the application version.
            PPApp.CommandBars("Slide Sorter").Reset()
            PPApp.CommandBars("Frames").Reset()
            PPApp.CommandBars("Shapes").Reset()

            PPApp.CommandBars("Spelling").Reset()
        Catch ex As Exception
            'not needed was called earlier
        End Try
    End Sub

#End Region

#Region "Office 2007 Rich Customization UI Methods"


    ''' <summary>
    ''' Resets the bars first so that repeated calls do not stack duplicate buttons. It then adds
    ''' three buttons to the Thumbnails bar and keeps them in fields that the visibility methods
    ''' reuse.
    ''' </summary>
    Public Sub BuildRightClickItems2008()
        DeleteRightClickItems2008()
        'Create new menu items in the Thumbnail (Slide) Right Click

        btnSetDefaultCorrectValue = PPApp.CommandBars("Thumbnails").Controls.Add(Type:=MsoControlType.msoControlButton)
        btnSetDefaultCorrectValue.Caption = DISPLAYTEXT("TBar-SetDefaultCor")
        btnSetDefaultCorrectValue.DescriptionText = DISPLAYTEXT("TBar-SetDefaultCor")
        ' The Tag holds the same localized text as the caption and description.
        btnSetDefaultCorrectValue.Tag = DISPLAYTEXT("TBar-SetDefaultCor")
        ' BeginGroup draws a separator above this button, setting it apart from the built-in
        ' items. The Demote button starts a second group.
        btnSetDefaultCorrectValue.BeginGroup = True
        btnSetDefaultCorrectValue.FaceId = 1087
        btnSetDefaultCorrectValue.Visible = True


        btnSetDefaultIncorrectValue = PPApp.CommandBars("Thumbnails").Controls.Add(Type:=MsoControlType.msoControlButton)
        btnSetDefaultIncorrectValue.Caption = DISPLAYTEXT("TBar-SetDefaultIncor")
        btnSetDefaultIncorrectValue.DescriptionText = DISPLAYTEXT("TBar-SetDefaultIncor")
        btnSetDefaultIncorrectValue.Tag = DISPLAYTEXT("TBar-SetDefaultIncor")
        btnSetDefaultIncorrectValue.FaceId = 1088
        btnSetDefaultIncorrectValue.Visible = True

        btnDemoteSlide = PPApp.CommandBars("Thumbnails").Controls.Add(Type:=MsoControlType.msoControlButton)
        btnDemoteSlide.Caption = DISPLAYTEXT("TBar-Demote")
        btnDemoteSlide.DescriptionText = DISPLAYTEXT("TBar-Demote")
        btnDemoteSlide.Tag = DISPLAYTEXT("TBar-Demote")
        btnDemoteSlide.BeginGroup = True
        btnDemoteSlide.FaceId = 4356 'Demote
        ' With a caption-only style the button shows its text and no face image.
        btnDemoteSlide.Style = MsoButtonStyle.msoButtonCaption
        btnDemoteSlide.Visible = True


    End Sub
    ''' <summary>
    ''' There is no Try here, so a failing Reset raises to the caller.
    ''' </summary>
    Public Sub DeleteRightClickItems2008()
        'Delete items
        PPApp.CommandBars("Thumbnails").Reset()
        PPApp.CommandBars("Spelling").Reset()
    End Sub
    ''' <summary>
    ''' Adds the slide's point values to the two captions. With no current slide the defaults apply,
    ''' so the captions end in " (100)" and " (0)". With a current slide, an empty or non-numeric
    ''' point tag makes CDbl raise, and that error reaches the caller.
    ''' </summary>
    Public Sub SetRCThumbnail2008Visible()
        Dim dCorPoints As Double = CDbl("100")
        Dim dIncorPoints As Double = CDbl("0")

        If Not m_oCurrentSlide Is Nothing Then
            dCorPoints = CDbl(m_oCurrentSlide.Tags("CorrectPointValue"))
            dIncorPoints = CDbl(m_oCurrentSlide.Tags("IncorrectPointValue"))
        End If

        btnSetDefaultCorrectValue.Caption = DISPLAYTEXT("TBar-SetDefaultCor") & " (" & dCorPoints & ")"
        btnSetDefaultIncorrectValue.Caption = DISPLAYTEXT("TBar-SetDefaultIncor") & " (" & dIncorPoints & ")"

        btnSetDefaultCorrectValue.Visible = True
        btnSetDefaultIncorrectValue.Visible = True

        btnDemoteSlide.Visible = True


    End Sub
    Public Sub SetRCThumbnail2010Visible()
    End Sub
    ''' <summary>
    ''' Hides the buttons instead of deleting them, so the next Visible call can show them again
    ''' without a rebuild.
    ''' </summary>
    Public Sub SetRCThumbnail2008Invisible()
        btnSetDefaultCorrectValue.Visible = False

        btnSetDefaultIncorrectValue.Visible = False

        btnDemoteSlide.Visible = False


    End Sub


    ''' <summary>
    ''' iAnswerNum is 1-based. If the first selected shape is a picture choice, the method edits the
    ''' one selected slide. Otherwise it edits the first slide of the selection. Any error,
    ''' including an empty selection, ends up in the outer Catch, and the method returns silently.
    ''' </summary>
    Public Sub SetCorrect2008(ByVal iAnswerNum As Integer)
        Dim arrUseChoices() As String
        Dim iShapeIndex As Integer
        Try
            Dim objSelection As PowerPoint.Selection
            objSelection = PPApp.ActiveWindow.Selection
            If objSelection.ShapeRange(1).Name.Contains("Picture Choice") Then
                ' Get the index of this shape in the pics collection
                iShapeIndex = CInt(Val(objSelection.ShapeRange(1).Name.Substring(objSelection.ShapeRange(1).Name.LastIndexOf(" ") + 1)) - 1)

                ' Nothing changes unless exactly one slide is selected.
                If objSelection.SlideRange.Count = 1 Then
                    Dim iSlideNumber As Integer = objSelection.SlideRange.SlideIndex

                    Dim oSlide As PowerPoint.Slide = PPApp.ActivePresentation.Slides(iSlideNumber)
                    Dim sChartClrs As String

                    arrUseChoices = Split(oSlide.Tags.Item("Values"), m_oSettings.DEL1)


                    ' Dimension the array values to be the same as the # of answers
                    Try
                        ' Matches the array to the answer paragraphs. Four paragraphs give UBound
                        ' 3. ReDim Preserve keeps the existing entries, leaves new slots as
                        ' Nothing and drops extra ones. If there is no TPAnswers shape, the split
                        ' length stays.
                        If UBound(arrUseChoices) <> oSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs.Count - 1 Then
                            ReDim Preserve arrUseChoices(oSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs.Count - 1)
                        End If
                    Catch ex As Exception
                    End Try


                    ' Grows the array so the picture's slot exists. Index 5 with UBound 3 gives
                    ' UBound 5.
                    If UBound(arrUseChoices) < iShapeIndex Then
                        ReDim Preserve arrUseChoices(iShapeIndex)
                    End If

                    ' Set the array value being changed
                    ' An iAnswerNum beyond the array raises, and the outer Catch leaves the tag
                    ' unchanged.
                    arrUseChoices(iAnswerNum - 1) = "Correct"

                    ' Recreate the value tag
                    Dim sValues As String = ""
                    ' Each entry gets a leading delimiter. Empty and Nothing slots both compare
                    ' equal to "" and become "No Value".
                    For i As Integer = 0 To UBound(arrUseChoices)
                        sValues = sValues + (m_oSettings.DEL1 & IIf(arrUseChoices(i) = "", "No Value", arrUseChoices(i)))
                    Next
                    ' The match is case-sensitive, so "Incorrect" does not count. Once a "Correct"
                    ' entry exists, the placeholders turn into "Incorrect": "No Value", "Correct",
                    ' "No Value" becomes "Incorrect", "Correct", "Incorrect".
                    If InStr(sValues, "Correct") <> 0 Then
                        sValues = sValues.Replace("No Value", "Incorrect")
                    End If
                    ' Substring removes the delimiter in front of the first entry. Tags.Add
                    ' replaces the existing "Values" value.
                    oSlide.Tags.Add("Values", sValues.Substring(m_oSettings.DEL1.Length))


                    ' Update the chart if present
                    If oSlide.Tags.Item("ChartColors") <> "" Then
                        ' A ChartColors tag on the slide overrides the presentation-wide setting.
                        sChartClrs = oSlide.Tags.Item("ChartColors")
                    Else
                        sChartClrs = CStr(m_oSettings.PresentationSettings.ChartColors)
                    End If

                    ' The chart is redrawn only for this colour setting. Any other value leaves
                    ' the chart as it is.
                    If sChartClrs = "2" Then
                        Dim graphChart As Graph.Chart = Nothing
                        Try
                            graphChart = CType(oSlide.Shapes("TPChart").OLEFormat.Object, Graph.Chart)
                            Dim sClrIndices As String
                            If oSlide.Tags.Item("ChartColorIndices") <> "" Then
                                sClrIndices = oSlide.Tags.Item("ChartColorIndices")
                            Else
                                sClrIndices = m_oSettings.ChartColorIndices
                            End If

                            ' Passes the tag just written, so the chart shows the new labels. This
                            ' branch always passes 0 as the final count.
                            m_oCharts.SetCorrectPoints(graphChart, oSlide.Tags.Item("Values"), CType(Val(oSlide.Shapes("TPChart").Tags.Item("ChartType")),  _
                             Charts.TPChartType), sClrIndices, 0)
                            ' Refresh and DoEvents run only when the version number is above 11.
                            ' Update runs for every version.
                            If Val(PPApp.Version) > 11 Then
                                graphChart.Refresh()
                                System.Windows.Forms.Application.DoEvents()
                            End If
                            graphChart.Application.Update()
                        Catch excp As Exception
                        Finally
                            ' The graph is closed even when the cast or redraw fails. The COM
                            ' reference is then released outside the Try.
                            CloseGraph(graphChart)
                        End Try
                        ReleaseCOMObjects(graphChart)
                    End If
                End If
            Else
                ' This branch looks up TPAnswers in the selected shapes, not in all the slide's
                ' shapes. So the resize below takes effect only when that shape is part of the
                ' selection.
                arrUseChoices = Split(objSelection.SlideRange(1).Tags.Item("Values"), m_oSettings.DEL1)

                ' Dimension the array values to be the same as the # of answers
                Try
                    If UBound(arrUseChoices) <> objSelection.ShapeRange("TPAnswers").TextFrame.TextRange.Paragraphs.Count - 1 Then
                        ReDim Preserve arrUseChoices(objSelection.ShapeRange("TPAnswers").TextFrame.TextRange.Paragraphs.Count - 1)
                    End If
                Catch ex As Exception
                End Try

                ' Set the array value being changed
                arrUseChoices(iAnswerNum - 1) = "Correct"

                ' Recreate the value tag
                Dim sValues As String = ""
                ' Same rebuild as the picture branch: empty slots become "No Value" and then turn
                ' into "Incorrect".
                For i As Integer = 0 To UBound(arrUseChoices)
                    sValues = sValues + (m_oSettings.DEL1 & IIf(arrUseChoices(i) = "", "No Value", arrUseChoices(i)))
                Next
                If InStr(sValues, "Correct") <> 0 Then
                    sValues = sValues.Replace("No Value", "Incorrect")
                End If
                ' Writes back to the first selected slide, dropping the leading delimiter.
                objSelection.SlideRange(1).Tags.Add("Values", sValues.Substring(m_oSettings.DEL1.Length))

                Dim sChartClrs As String

                ' Update the chart if present
                If objSelection.SlideRange(1).Tags.Item("ChartColors") <> "" Then
                    sChartClrs = objSelection.SlideRange(1).Tags.Item("ChartColors")
                Else
                    sChartClrs = CStr(m_oSettings.PresentationSettings.ChartColors)
                End If

                ' Same colour gate as above. The chart tag and the colour-index tag are read from
                ' the selected slide.
                If sChartClrs = "2" Then
                    Dim graphChart As Graph.Chart = Nothing
                    Try
                        graphChart = CType(objSelection.SlideRange(1).Shapes("TPChart").OLEFormat.Object, Graph.Chart)
                        Dim sClrIndices As String
                        If objSelection.SlideRange(1).Tags.Item("ChartColorIndices") <> "" Then
                            sClrIndices = objSelection.SlideRange(1).Tags.Item("ChartColorIndices")
                        Else
                            sClrIndices = m_oSettings.ChartColorIndices
                        End If
                        Dim iCurAnswers As Integer
                        ' A missing, unselected or non-integer oldNumAnswers tag falls back to 0,
                        ' the same count the picture branch passes.
                        Try
                            iCurAnswers = Integer.Parse(objSelection.ShapeRange("TPAnswers").Tags.Item("oldNumAnswers"))
                        Catch ex As Exception
                            iCurAnswers = 0
                        End Try

                        m_oCharts.SetCorrectPoints(graphChart, objSelection.SlideRange(1).Tags.Item("Values"), CType(Val(objSelection.SlideRange(1).Shapes("TPChart").Tags.Item("ChartType")),  _
                         Charts.TPChartType), sClrIndices, iCurAnswers)
                        If Val(PPApp.Version) > 11 Then
                            graphChart.Refresh()
                            System.Windows.Forms.Application.DoEvents()
                        End If
                        graphChart.Application.Update()
                    Catch excp As Exception
                    Finally
                        CloseGraph(graphChart)
                    End Try
                    ' Releases the graph reference after CloseGraph has already run in the Finally
                    ' block.
                    ReleaseCOMObjects(graphChart)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub


#End Region
End Class

End Namespace
