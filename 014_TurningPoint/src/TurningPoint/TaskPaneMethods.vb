' Switches the PowerPoint add-in's answer task pane between three layouts, based on the first
' slide in the active window's selection. UpdateTaskPane is the entry point and decides which
' layout applies. If the slide has a "TPAnswers" shape, TaskPaneShowAnswers fills the
' answer-count, demographic, point-value, priority-ranking and label settings from the slide's
' tags. Otherwise slides tagged "F" are passed on as fill-in-the-blank selections, and everything
' else falls back to TaskPaneShowNothing. Each layout sets the visibility of the same shared group
' boxes and toolbar buttons on m_oAnsTaskPane, so every routine must set all of them.
Imports Microsoft.Office.Interop

Namespace TurningPoint
Module TaskPaneMethods
    ''' <summary>
    ''' Control which task pane should be displayed or update any tasks pane information
    ''' </summary>
    Public Sub UpdateTaskPane()
        Dim oSlide As PowerPoint.Slide = Nothing
        ' Only the first selected slide is used; without a selected slide oSlide stays Nothing and
        ' the pane is blanked.
        If PPApp.ActiveWindow.Presentation IsNot Nothing Then
            If PPApp.ActiveWindow.Selection.SlideRange.Count > 0 Then
                oSlide = PPApp.ActiveWindow.Selection.SlideRange(1)
            End If
        End If
        'Display and update the answer task pane if visible and the slide is a question slide
        If oSlide IsNot Nothing Then
            ' A slide that has a "TPAnswers" shape always gets the answer layout, whatever its
            ' SlideType tag says.
            If GetShape(oSlide, "TPAnswers") Is Nothing Then
                Select Case oSlide.Tags("SlideType")
                    Case "F"
                        ' The NumericResponse tag text is read as a Boolean to choose the numeric
                        ' or keyword variant.
                        If oSlide.Tags("NumericResponse") Then
                            SetFIBTaskPane(PPApp.ActiveWindow.Selection, True)
                        Else
                            SetFIBTaskPane(PPApp.ActiveWindow.Selection, False)
                        End If
                    Case Else
                        TaskPaneShowNothing()
                End Select
            Else
                TaskPaneShowAnswers(oSlide)
            End If
        Else
            TaskPaneShowNothing()
        End If
    End Sub

    Public Sub TaskPaneShowNothing()
        ' Disables the demographic and priority-ranking options and hides every group box, leaving
        ' only the slide-options toolbar.
        With m_oAnsTaskPane.Controls("gbSlideOpts")
            Dim toolsAnswerTaskPane As ToolStrip = .Controls("tsSlideOpts")
            m_oAnsTaskPane.setDemographic(False)
            toolsAnswerTaskPane.Items.Item("btnDemographic").Enabled = False

            m_oAnsTaskPane.Controls.Item("gbDefaultVals").Visible = False
            m_oAnsTaskPane.Controls.Item("gbClearAnswers").Visible = False
            m_oAnsTaskPane.Controls.Item("gbAnsVals").Visible = False
            m_oAnsTaskPane.Controls.Item("gbFIBSlide").Visible = False
            m_oAnsTaskPane.Controls.Item("gbMultipleResponse").Visible = False

            m_oAnsTaskPane.setPriorityRanking(False, 0)
            toolsAnswerTaskPane.Items.Item("btnPriorityRanking").Enabled = False
        End With
    End Sub

    Public Sub TaskPaneShowAnswers(oSlide As PowerPoint.Slide)
        Dim bDemographic As Boolean
        Dim bPriority As Boolean
        Dim nAns As Integer
        Dim nValidAnswers As Integer
        Dim nNumFilledInAnswers, i As Integer
        Dim toolsAnswerTaskPane As ToolStrip
        Dim sAnsVals As String = ""
        With oSlide
            ' The paragraph count of the answer shape is the starting answer count, capped at 10
            ' below.
            nAns = .Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(, ).Count
            'Limits answers to 10 in the task pane
            If nAns > 10 Then
                nAns = 10
            End If
            'change nAns to the number of filled answers on the slide so that the task pane will display the highest number of filled answers.
            i = 0
            nNumFilledInAnswers = 0
            nValidAnswers = nAns

            For i = 1 To nAns
                ' Trailing carriage returns are removed before the test, so a paragraph holding
                ' only a line break counts as blank.
                If .Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(i, ).Text.Replace(vbCr, "") <> "" Then
                    'Increase the answer count variable
                    nNumFilledInAnswers = nNumFilledInAnswers + 1
                    If sAnsVals <> "" Then sAnsVals = sAnsVals & m_oSettings.DEL1
                    ' Long answers are shortened for display, so a 30-character answer becomes its
                    ' first 23 characters plus "...". Vertical-tab soft line breaks, ChrW(11), are
                    ' turned into spaces.
                    If .Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(i, ).Text.Length > 25 Then
                        sAnsVals = sAnsVals & DISPLAYTEXT.Item("TBar-Answer") & " " & nNumFilledInAnswers.ToString & ": " & .Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(i, ).Text.Replace(ChrW(11), " ").Substring(0, 23) & "..."
                    Else
                        sAnsVals = sAnsVals & DISPLAYTEXT.Item("TBar-Answer") & " " & nNumFilledInAnswers.ToString & ": " & .Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(i, ).Text.Replace(ChrW(11), " ")
                    End If
                Else
                    'Since this is not a valid answer remove it from the list for those numbers > nNumFilledInAnswers
                    nValidAnswers = nValidAnswers - 1
                End If
            Next i
            'Populate the number of answers value on the task pane
            nAns = nValidAnswers
            ' nValidAnswers starts at the capped count and loses one for each blank paragraph. For
            ' example, the paragraphs "Red", "", "Blue" give 3 - 1 = 2, so the pane shows two
            ' answers even though the blank one sits between them.
            m_oAnsTaskPane.setNumberOfAnswers(nAns)
            ' An absent or empty Demographic tag means False; any other value goes through CBool.
            If .Tags.Item("Demographic") = "" Then
                bDemographic = False
            Else
                bDemographic = CBool(.Tags.Item("Demographic"))
            End If
            m_oAnsTaskPane.setDemographic(bDemographic)
            ' A point value stored on the slide takes precedence over the presentation-wide
            ' default; the default is used only when the slide tag is empty.
            Dim sCor As String = .Tags.Item("CorrectPointValue")
            If sCor = "" Then
                sCor = m_oSettings.PresentationSettings.CorrectPointValue
            End If
            Dim sInc As String = .Tags.Item("IncorrectPointValue")
            If sInc = "" Then
                sInc = m_oSettings.PresentationSettings.IncorrectPointValue
            End If
            m_oAnsTaskPane.setDefaultValues(sCor, sInc)
            ' A pane narrower than 50 pixels is treated as collapsed and widened to 240 so the
            ' answer controls can be seen.
            If CTP.Width < 50 Then
                CTP.Width = 240
            End If
        End With
        With m_oAnsTaskPane.Controls("gbSlideOpts")
            toolsAnswerTaskPane = .Controls("tsSlideOpts")
            toolsAnswerTaskPane.Items.Item("btnDemographic").Enabled = True
        End With
        With m_oAnsTaskPane.Controls("gbDefaultVals")
            ' The incorrect-value controls are made visible again here because the
            ' fill-in-the-blank layout shares this group box.
            .Controls.Item("txtIncorrectVal").Visible = True
            .Controls.Item("lblIncorrectVal").Visible = True
        End With
        m_oAnsTaskPane.Controls.Item("gbDefaultVals").Visible = True
        m_oAnsTaskPane.Controls.Item("gbClearAnswers").Visible = True
        m_oAnsTaskPane.Controls.Item("gbAnsVals").Visible = True
        m_oAnsTaskPane.Controls.Item("gbFIBSlide").Visible = False
        If oSlide.Tags.Item("PriorityRanking") = "" Then
            bPriority = False
        Else
            bPriority = CBool(oSlide.Tags.Item("PriorityRanking"))
        End If
        ' With no NumResponses tag, priority ranking gets a response count of 0.
        If oSlide.Tags.Item("NumResponses") <> "" Then
            m_oAnsTaskPane.setPriorityRanking(bPriority, CInt(oSlide.Tags.Item("NumResponses")))
        Else
            m_oAnsTaskPane.setPriorityRanking(bPriority, 0)
        End If
        toolsAnswerTaskPane.Items.Item("btnPriorityRanking").Enabled = True
        m_oAnsTaskPane.Controls.Item("gbMultipleResponse").Visible = True
        m_oAnsTaskPane.Controls.Item("gbMultipleResponse").Enabled = True
        ' Only the exact tag text "True" turns on zero-based labels; any other value, including
        ' "true", gives labels starting at one.
        If oSlide.Tags.Item("ZeroBased") = "True" Then
            m_oAnsTaskPane.setLabels(nAns, True)
        Else
            m_oAnsTaskPane.setLabels(nAns, False)
        End If
    End Sub

    ''' <summary>
    ''' Displays the fill in the blank slide options task pane
    ''' </summary>
    Public Sub TaskPaneShowFIB(oSlide As PowerPoint.Slide, Optional IsNumericResponse As Boolean = False)
        Dim s As String
        Dim toolsAnswerTaskPane As ToolStrip
        With m_oAnsTaskPane.Controls("gbSlideOpts")
            toolsAnswerTaskPane = .Controls("tsSlideOpts")
            m_oAnsTaskPane.setDemographic(False)
            toolsAnswerTaskPane.Items.Item("btnDemographic").Enabled = False
        End With
        With m_oAnsTaskPane.Controls("gbDefaultVals")
            ' Point values come straight from the slide tags here, with no presentation-default
            ' fallback.
            .Controls.Item("txtCorrectVal").Text = oSlide.Tags("CorrectPointValue")
            .Controls.Item("txtIncorrectVal").Text = oSlide.Tags("IncorrectPointValue")
        End With
        m_oAnsTaskPane.Controls.Item("gbDefaultVals").Visible = True
        m_oAnsTaskPane.Controls.Item("gbClearAnswers").Visible = True
        m_oAnsTaskPane.Controls.Item("gbFIBSlide").Visible = True
        m_oAnsTaskPane.Controls.Item("gbAnsVals").Visible = False
        m_oAnsTaskPane.Controls.Item("gbMultipleResponse").Visible = True
        ' The multiple-response group is shown but disabled, so its settings stay visible without
        ' being editable.
        m_oAnsTaskPane.Controls.Item("gbMultipleResponse").Enabled = False

        m_oAnsTaskPane.setPriorityRanking(False, 0)

        toolsAnswerTaskPane.Items.Item("btnPriorityRanking").Enabled = False

        With m_oAnsTaskPane.Controls("gbFIBSlide")
            s = oSlide.Tags("Values")
            m_oAnsTaskPane.FillFIBCombo(s)
            ' Both variants use the same width. The numeric layout hides the keyword box and shows
            ' the numeric-values button, so it needs 92 pixels of height against 154 for the
            ' keyword layout.
            If IsNumericResponse = True Then
                'Show numeric response groupbox items
                .Controls.Item("txtKeywords").Visible = False
                .Controls("btnSetNRVals").Visible = True
                .Text = DISPLAYTEXT.Item("NROptions")
                .Width = 176
                .Height = 92
            Else
                .Controls.Item("txtKeywords").Text = oSlide.Tags("Keywords")
                .Controls.Item("txtKeywords").Visible = True
                .Controls("btnSetNRVals").Visible = False
                .Text = DISPLAYTEXT.Item("FIBOptions")
                .Width = 176
                .Height = 154
            End If
        End With
    End Sub

End Module
End Namespace
