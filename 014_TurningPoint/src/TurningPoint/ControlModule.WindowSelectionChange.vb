' Keeps the add-in's per-slide state in step with PowerPoint's current selection and reacts when
' the user clicks special shapes. The handler first tidies up after a slideshow that ended outside
' the show bar, then either adopts the selected tagged slide as the tracked one or detects that
' the user moved off the tracked slide or shape. It runs CheckSlide and the answer-text resync on
' the old slide before switching tracking to the new one. It also prompts for countdown seconds or
' message text when those shapes are entered. On version 12 and above it shows or hides answer
' task pane groups from the slide's tags. Module fields m_oCurrentSlide, m_oCurrentSelectionType
' and m_sCurSelShapeName carry the tracked slide, selection type and edited shape name from one
' event to the next.
#If DEBUGTP <> "1" Then
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Core
#End If
Namespace TurningPoint
Partial Module ControlModule

    ''' <summary>
    ''' Sel is the selection as it stands after the change. The labels ExitLines, ExitLines2,
    ''' ExitSlide and ContinueCheck stand in for nested Else blocks, so moving a statement across a
    ''' label changes which steps run for a given slide type.
    ''' </summary>
    Public Sub PPApp_WindowSelectionChange(ByVal Sel As PowerPoint.Selection) Handles PPApp.WindowSelectionChange
        'This event is behaving strangely in PowerPoint 2003. It is triggered in the Outline View whenver any part of the active text area
        'is changed. It is not triggered below version 10.0.

        Dim lTimeToDisplay As Integer

        ' Stays -1 unless the selection covers exactly one slide. Later tests use "> 0" to mean
        ' one slide is selected; a selection of several slides or none keeps -1.
        Dim lSelShapeIndex As Integer

        ' Loop variable for the items of a countdown group; it is handed to ReleaseCOMObjects
        ' after the loop.
        Dim oTempShape As PowerPoint.Shape

        ' This check comes before the m_bWSCExit test, so a show bar left visible with no
        ' slideshow window open is closed even when the rest of the handler is suppressed.
        If PPApp.SlideShowWindows.Count = 0 Then
            If m_oShowbar.Visible Then
                SlideShowEnd()
            End If
        End If
        'This is a catch for a small bug where the slideshow is ended by something other than from the slideshow controls
        'If the shell isn't disabled, it is possible to get presentations to pop up in the slideshow window. The WindowSelectionChange event
        'gets called here which should be checking for the slideshow end again.

        If m_bWSCExit Then
            ' While m_bWSCExit is set, tracking is not updated and no pane or shape handling runs.
            Exit Sub
        End If


        lSelShapeIndex = -1

        ' Set when the tracked slide must go through CheckSlide and tracking must move to the new
        ' selection.
        Dim bCheck As Boolean = False
        ' Receives SlideIndex only to test whether the tracked slide object can still be read.
        Dim i As Integer
        Dim iAnswerCount As Integer
        iAnswerCount = 0

        ' Reading SlideRange is wrapped so a selection that throws on it leaves the index at -1
        ' and only writes the message to the console.
        Try

            If Sel.SlideRange.Count = 1 Then
                lSelShapeIndex = Sel.SlideRange.SlideIndex 'use the same variable for both shape selections and slide selections since they're mutually exclusive
            End If
        Catch exp As Exception
            Console.WriteLine(exp.Message)
        End Try

        ' With nothing tracked yet, no CheckSlide is needed; the selected slide is simply adopted
        ' if it qualifies.
        If m_oCurrentSlide Is Nothing Then  'Can't check for document end now since the PPApp.WindowSelectionChange event stopped firing when the last document is closed.

            If lSelShapeIndex > 0 Then    ' Selected one slide

                ' Only slides with a non-empty SlideGUID tag are tracked; any other slide leaves
                ' m_oCurrentSlide as Nothing.
                If Sel.SlideRange(1).Tags.Item("SlideGUID") <> "" Then
                    m_oCurrentSlide = Sel.SlideRange(1)
                    ' The type and, for text editing, the shape name are stored so a later event
                    ' can tell when the user leaves this shape or changes selection type.
                    m_oCurrentSelectionType = Sel.Type
                    If (m_oCurrentSelectionType = PpSelectionType.ppSelectionText) Then

                        m_sCurSelShapeName = Sel.ShapeRange(1).Name
                        If m_sCurSelShapeName = "TPAnswers" Then
                            iAnswerCount = Sel.ShapeRange(1).TextFrame.TextRange.Paragraphs(-1).Count
                        End If

                    Else
                        m_sCurSelShapeName = ""
                    End If
                    ' Val reads the leading number of the version string, so "12.0" gives 12 and
                    ' passes; the answer task pane is only set up at 12 or above.
                    If Val(PPApp.Version) >= 12.0 Then
                        ' Any exception in the pane setup is absorbed by the empty Catch, leaving
                        ' the pane as far as it got.
                        Try
                            ' Slides of type "F" get the fill-in pane instead; both calls jump
                            ' past the multiple-choice setup. NumericResponse is converted to
                            ' Boolean implicitly, so an empty or non-Boolean tag throws and the
                            ' Catch ends the setup with neither call made.
                            If Sel.SlideRange(1).Tags.Item("SlideType") = "F" Then
                                If (Sel.SlideRange(1).Tags.Item("NumericResponse")) Then
                                    SetFIBTaskPane(Sel, True)
                                    GoTo ExitLines
                                Else
                                    SetFIBTaskPane(Sel, False)
                                    GoTo ExitLines
                                End If

                            End If
                            ' The multiple-choice setup runs only when the slide has a TPAnswers
                            ' shape.
                            If (GetShape(Sel.SlideRange(1), "TPAnswers") IsNot Nothing) Then
                                'Removing MC answer count from the Tags in the slide

                                Dim sTempAnswers As String = ""
                                Dim numAnswers As Integer

                                ' At most ten answer paragraphs are considered; a shape with 12
                                ' paragraphs is counted as 10.
                                numAnswers = Sel.SlideRange(1).Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1).Count
                                If numAnswers > 10 Then
                                    numAnswers = 10
                                End If
                                Dim tempint As Integer = 0
                                Dim actLineNum As Integer = 0
                                ' tempLineNum starts at the capped count and loses one for each
                                ' paragraph that is empty once carriage returns are removed. With
                                ' 10 paragraphs of which the 3rd and 7th are blank, it ends at 8.
                                Dim tempLineNum As Integer = numAnswers
                                For tempint = 1 To numAnswers
                                    If Sel.SlideRange(1).Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(tempint).Text.Replace(vbCr, "") <> "" Then
                                        actLineNum = actLineNum + 1
                                        If Not sTempAnswers = "" Then
                                            sTempAnswers = sTempAnswers & m_oSettings.DEL1
                                        End If
                                        If Not Sel.SlideRange(1).Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(tempint).Text.Length <= 25 Then
                                            sTempAnswers = sTempAnswers & DISPLAYTEXT("TBar-Answer") & " " & actLineNum.ToString() & ": " & Sel.SlideRange(1).Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(tempint).Text.Replace(vbVerticalTab, " ").Substring(0, 23) & "..."
                                            'TextFrames each have a line limit, If this line exceeds 23 characters toolbar labels become truncated
                                        Else
                                            sTempAnswers = sTempAnswers & DISPLAYTEXT("TBar-Answer") & " " & actLineNum.ToString() & ": " & Sel.SlideRange(1).Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(tempint).Text.Replace(vbVerticalTab, " ")
                                        End If
                                    Else
                                        tempLineNum = tempLineNum - 1
                                    End If
                                Next
                                ' The count of non-blank paragraphs, not the raw paragraph count,
                                ' drives the pane and the labels below.
                                numAnswers = tempLineNum

                                m_oAnsTaskPane.setNumberOfAnswers(numAnswers)
                                ' The slide's Values tag is passed as stored; its format is left
                                ' to SetAllAnswerValues.
                                m_oAnsTaskPane.SetAllAnswerValues(Sel.SlideRange(1).Tags.Item("Values"))

                                Dim demog As Boolean
                                ' An empty Demographic tag means False; any other value goes
                                ' through CBool, which throws on non-Boolean text and ends the
                                ' setup in the Catch.
                                If Sel.SlideRange(1).Tags.Item("Demographic") = "" Then
                                    demog = False
                                Else
                                    demog = CBool(Sel.SlideRange(1).Tags.Item("Demographic"))
                                End If
                                m_oAnsTaskPane.setDemographic(demog)

                                ' Per-slide point values win; an empty CorrectPointValue or
                                ' IncorrectPointValue tag falls back to the presentation-wide
                                ' setting.
                                Dim corpoints As String = Sel.SlideRange(1).Tags.Item("CorrectPointValue")
                                If corpoints = "" Then
                                    corpoints = m_oSettings.PresentationSettings.CorrectPointValue
                                End If
                                Dim incorpoints As String = Sel.SlideRange(1).Tags.Item("IncorrectPointValue")
                                If incorpoints = "" Then
                                    incorpoints = m_oSettings.PresentationSettings.IncorrectPointValue
                                End If
                                m_oAnsTaskPane.setDefaultValues(corpoints, incorpoints)

                                ' Only this first branch widens the pane: any width under 50 is
                                ' set to 240, so a collapsed pane becomes readable when a tracked
                                ' slide is first selected.
                                If CTP.Width < 50 Then
                                    CTP.Width = 240
                                End If

                                ' Controls are found by name, so the pane needs a gbSlideOpts
                                ' group holding a ToolStrip named tsSlideOpts; a missing control
                                ' throws and the Catch ends the setup.
                                Dim cc As Control = m_oAnsTaskPane.Controls("gbSlideOpts")
                                Dim slideopts As ToolStrip = CType(cc.Controls("tsSlideOpts"), ToolStrip)
                                slideopts.Items("btnDemographic").Enabled = True

                                cc = m_oAnsTaskPane.Controls("gbDefaultVals")
                                ' The incorrect-value box and label are shown here because the
                                ' final block and other slide types hide them.
                                cc.Controls("txtIncorrectVal").Visible = True
                                cc.Controls("lblIncorrectVal").Visible = True

                                ' Multiple-choice groups are shown and the fill-in group hidden,
                                ' the inverse of what the final block does for slides without
                                ' answers.
                                m_oAnsTaskPane.Controls("gbDefaultVals").Visible = True
                                m_oAnsTaskPane.Controls("gbClearAnswers").Visible = True
                                m_oAnsTaskPane.Controls("gbAnsVals").Visible = True
                                m_oAnsTaskPane.Controls("gbFIBSlide").Visible = False

                                Dim bPriorityRanking As Boolean
                                ' An empty PriorityRanking tag means False; NumResponses is
                                ' converted to Integer, with 0 when the tag is empty, and a
                                ' non-numeric value throws into the Catch.
                                If Sel.SlideRange(1).Tags.Item("PriorityRanking") = "" Then
                                    bPriorityRanking = False
                                Else
                                    bPriorityRanking = CBool(Sel.SlideRange(1).Tags.Item("PriorityRanking"))
                                End If
                                If (Sel.SlideRange(1).Tags.Item("NumResponses") <> "") Then
                                    m_oAnsTaskPane.setPriorityRanking(bPriorityRanking, CType(Sel.SlideRange(1).Tags.Item("NumResponses"), Integer))
                                Else
                                    m_oAnsTaskPane.setPriorityRanking(bPriorityRanking, 0)
                                End If
                                slideopts.Items("btnPriorityRanking").Enabled = True

                                m_oAnsTaskPane.Controls("gbMultipleResponse").Visible = True
                                m_oAnsTaskPane.Controls("gbMultipleResponse").Enabled = True

                                ' Only the exact text "True" in ZeroBased makes setLabels number
                                ' from zero.
                                If (Sel.SlideRange(1).Tags.Item("ZeroBased") = "True") Then
                                    m_oAnsTaskPane.setLabels(numAnswers, True)
                                Else
                                    m_oAnsTaskPane.setLabels(numAnswers, False)
                                End If
                            End If

                        Catch exp As Exception

                        End Try
                    End If


                End If
' Both fill-in jumps land here, so the first branch ends with tracking set whatever the slide
' type.
ExitLines:

            End If 'lSelShapeIndex
        Else ' Slide has been checked in when montioring slide views. Note at this point CheckSlide() has not been called on this slide so the Nav Order not correct for old slides.

            ' Val gives 12 for "12.0" (called), 14 for "14.0" (skipped) and 15 for "15.0"
            ' (called).
            If Val(PPApp.Version) >= 12 AndAlso Val(PPApp.Version) <> 14 Then m_oToolBarMenus.SetRCThumbnail2008Invisible()

            ' A slide is already tracked here; pane setup runs first, then the code decides
            ' whether the user left the tracked slide or shape.
            If lSelShapeIndex > 0 Then    ' Selected one slide

                ' Second branch: a slide is already tracked. The pane setup repeats the first
                ' branch, but it does not touch the pane width.
                If Sel.SlideRange(1).Tags.Item("SlideGUID") <> "" Then

                    ' Same version gate and fill-in short cut as the first branch, jumping to
                    ' ExitLines2 instead.
                    If Val(PPApp.Version) >= 12.0 Then
                        Try
                            If Sel.SlideRange(1).Tags.Item("SlideType") = "F" Then
                                If (Sel.SlideRange(1).Tags.Item("NumericResponse")) Then
                                    SetFIBTaskPane(Sel, True)
                                    GoTo ExitLines2
                                Else
                                    SetFIBTaskPane(Sel, False)
                                    GoTo ExitLines2
                                End If

                            End If
                            ' Same answer counting as the first branch: cap at ten, then drop
                            ' blank paragraphs.
                            If (GetShape(Sel.SlideRange(1), "TPAnswers") IsNot Nothing) Then
                                'Removing MC answer count from the Tags in the slide

                                Dim sTempAnswers As String = ""
                                Dim numAnswers As Integer

                                numAnswers = Sel.SlideRange(1).Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1).Count
                                If numAnswers > 10 Then
                                    numAnswers = 10
                                End If
                                Dim tempint As Integer = 0
                                Dim actLineNum As Integer = 0
                                Dim tempLineNum As Integer = numAnswers
                                For tempint = 1 To numAnswers
                                    If Sel.SlideRange(1).Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(tempint).Text.Replace(vbCr, "") <> "" Then
                                        actLineNum = actLineNum + 1
                                        If Not sTempAnswers = "" Then
                                            sTempAnswers = sTempAnswers & m_oSettings.DEL1
                                        End If
                                        If Not Sel.SlideRange(1).Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(tempint).Text.Length <= 25 Then
                                            sTempAnswers = sTempAnswers & DISPLAYTEXT("TBar-Answer") & " " & actLineNum.ToString() & ": " & Sel.SlideRange(1).Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(tempint).Text.Replace(vbVerticalTab, " ").Substring(0, 23) & "..."
                                            'TextFrames each have a line limit, If this line exceeds 23 characters toolbar labels become truncated
                                        Else
                                            sTempAnswers = sTempAnswers & DISPLAYTEXT("TBar-Answer") & " " & actLineNum.ToString() & ": " & Sel.SlideRange(1).Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(tempint).Text.Replace(vbVerticalTab, " ")
                                        End If
                                    Else
                                        tempLineNum = tempLineNum - 1
                                    End If
                                Next
                                ' The non-blank count goes to setNumberOfAnswers and later to
                                ' setLabels.
                                numAnswers = tempLineNum

                                m_oAnsTaskPane.setNumberOfAnswers(numAnswers)
                                m_oAnsTaskPane.SetAllAnswerValues(Sel.SlideRange(1).Tags.Item("Values"))

                                Dim demog As Boolean
                                If Sel.SlideRange(1).Tags.Item("Demographic") = "" Then
                                    demog = False
                                Else
                                    demog = CBool(Sel.SlideRange(1).Tags.Item("Demographic"))
                                End If
                                m_oAnsTaskPane.setDemographic(demog)

                                ' Empty point tags again fall back to the presentation defaults.
                                Dim corpoints As String = Sel.SlideRange(1).Tags.Item("CorrectPointValue")
                                If corpoints = "" Then
                                    corpoints = m_oSettings.PresentationSettings.CorrectPointValue
                                End If
                                Dim incorpoints As String = Sel.SlideRange(1).Tags.Item("IncorrectPointValue")
                                If incorpoints = "" Then
                                    incorpoints = m_oSettings.PresentationSettings.IncorrectPointValue
                                End If
                                m_oAnsTaskPane.setDefaultValues(corpoints, incorpoints)

                                ' Name lookups again; a missing control throws into the empty
                                ' Catch.
                                Dim cc As Control = m_oAnsTaskPane.Controls("gbSlideOpts")
                                Dim slideopts As ToolStrip = CType(cc.Controls("tsSlideOpts"), ToolStrip)
                                slideopts.Items("btnDemographic").Enabled = True

                                cc = m_oAnsTaskPane.Controls("gbDefaultVals")
                                cc.Controls("txtIncorrectVal").Visible = True
                                cc.Controls("lblIncorrectVal").Visible = True

                                m_oAnsTaskPane.Controls("gbDefaultVals").Visible = True
                                m_oAnsTaskPane.Controls("gbClearAnswers").Visible = True
                                m_oAnsTaskPane.Controls("gbAnsVals").Visible = True
                                m_oAnsTaskPane.Controls("gbFIBSlide").Visible = False
                                ' The multiple-choice group is shown and enabled before priority
                                ' ranking is set, the reverse of the first branch's order.
                                m_oAnsTaskPane.Controls("gbMultipleResponse").Visible = True
                                m_oAnsTaskPane.Controls("gbMultipleResponse").Enabled = True

                                Dim bPriorityRanking As Boolean
                                If (Sel.SlideRange(1).Tags.Item("PriorityRanking") = "") Then
                                    bPriorityRanking = False
                                Else
                                    bPriorityRanking = CBool(Sel.SlideRange(1).Tags.Item("PriorityRanking"))
                                End If
                                ' NumResponses becomes an Integer, with 0 for an empty tag.
                                If (Sel.SlideRange(1).Tags.Item("NumResponses") <> "") Then
                                    m_oAnsTaskPane.setPriorityRanking(bPriorityRanking, CType(Sel.SlideRange(1).Tags.Item("NumResponses"), Integer))
                                Else
                                    m_oAnsTaskPane.setPriorityRanking(bPriorityRanking, 0)
                                End If
                                slideopts.Items("btnPriorityRanking").Enabled = True

                                ' ZeroBased must be exactly "True" for zero-based labels.
                                If (Sel.SlideRange(1).Tags.Item("ZeroBased") = "True") Then
                                    m_oAnsTaskPane.setLabels(numAnswers, True)
                                Else
                                    m_oAnsTaskPane.setLabels(numAnswers, False)
                                End If

                            End If
                        Catch exp As Exception

                        End Try
                    End If
                End If
' Change detection below runs whether the pane setup ran, jumped or failed.
ExitLines2:


                ' IsNot compares object references; a different slide object sets bCheck so the
                ' tracked slide is checked and tracking moves.
                If m_oCurrentSlide IsNot Sel.SlideRange(1) Then
                    bCheck = True
                Else
                    ' Same slide but a different selection type, such as leaving text editing for
                    ' a shape selection or for none.
                    If Not (m_oCurrentSelectionType = Sel.Type) Then
                        ' On a slide tagged Pictureslide "True", leaving a shapes selection sets
                        ' bCheck.
                        If m_oCurrentSlide.Tags("Pictureslide") = "True" Then
                            If m_oCurrentSelectionType = PowerPoint.PpSelectionType.ppSelectionShapes Then
                                bCheck = True
                            End If
                        End If
                        ' Above version 11, clearing the selection on a ResponsesOnly slide sets
                        ' bCheck; the tag is compared in lower case, so "True" and "true" both
                        ' match.
                        If (Val(PPApp.Version) > 11) AndAlso (Sel.Type = PowerPoint.PpSelectionType.ppSelectionNone) Then
                            If LCase(m_oCurrentSlide.Tags("ResponsesOnly")) = "true" Then
                                bCheck = True
                            End If
                        End If

                        ' The new type is stored first, but m_sCurSelShapeName still names the
                        ' shape just left, which is what the test below needs; the name is
                        ' refreshed at the end of this block.
                        m_oCurrentSelectionType = Sel.Type
                        If (m_sCurSelShapeName = "TPAnswers") Then
                            ' The AnswerText tag holds the answer text as last synced; a mismatch
                            ' means the answers were edited while the shape was selected.
                            If m_oCurrentSlide.Shapes("TPAnswers").Tags("AnswerText") <> m_oCurrentSlide.Shapes("TPAnswers").TextFrame.TextRange.Text Then
                                If m_oCurrentSlide.Tags("SlideType") = "W" Then 'Disabling autotext fix for multiple choices. This was making tags out of sync.
                                    ' On "W" slides the edit is undone by writing the tagged text
                                    ' back into the shape.
                                    m_oCurrentSlide.Shapes("TPAnswers").TextFrame.TextRange.Text = m_oCurrentSlide.Shapes("TPAnswers").Tags("AnswerText")
                                End If
                                If ((m_oCurrentSlide.Tags("ZeroBased") = "True")) Then 'If the slide is zero based, then remove the ordinal numbers inserted in the answer options within the Slide module (post update)
                                    ResetZeroBasedWagerBullets(m_oCurrentSlide)
                                End If
                                ' Aliases are refreshed after any answer text edit, before the
                                ' chart and value checks.
                                UpdateAliases(m_oCurrentSlide)
                                ' Slides without ResponsesOnly "true" get the chart percentage and
                                ' answer value checks.
                                If LCase(m_oCurrentSlide.Tags("ResponsesOnly")) <> "true" Then
                                    'Single choice format checks
                                    CheckForChartUpdate(m_oCurrentSlide, True) ' Update percent text on chart
                                    CheckAnswerValues(m_oCurrentSlide)
                                Else

                                    ' The ResponsesOnly path tidies the text first: blank
                                    ' paragraphs go, zero-based bullets and percentage text are
                                    ' redone.
                                    ClearEmptyParagraphs(m_oCurrentSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1))

                                    If m_oCurrentSlide.Tags("ZeroBased").ToLower = "true" Then
                                        UpdateZeroBasedBullets(m_oCurrentSlide)
                                    End If
                                    UpdatePercentageText(m_oCurrentSlide, False)

                                    ' Text length, font size, bullet style and the answer text are
                                    ' written to shape tags last, so they describe the tidied text
                                    ' and the next comparison of AnswerText sees it as synced.
                                    m_oCurrentSlide.Shapes("TPAnswers").Tags.Add("TextLength", m_oCurrentSlide.Shapes("TPAnswers").TextFrame.TextRange.Text.Length.ToString)
                                    m_oCurrentSlide.Shapes("TPAnswers").Tags.Add("FontSize", m_oCurrentSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size.ToString)

                                    m_oCurrentSlide.Shapes("TPAnswers").Tags.Add("BulletType", m_oCurrentSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat.Bullet.Style.ToString())

                                    m_oCurrentSlide.Shapes("TPAnswers").Tags.Add("AnswerText", m_oCurrentSlide.Shapes("TPAnswers").TextFrame.TextRange.Text)
                                End If
                            ElseIf m_oCurrentSlide.Shapes("TPAnswers").Tags("AnswerBullets") <> CStr(CInt(m_oCurrentSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat.Bullet.Style)) Then
                                If LCase(m_oCurrentSlide.Tags("ResponsesOnly")) <> "true" Then
                                    'Single choice format checks
                                    CheckForChartUpdate(m_oCurrentSlide, True) ' Update percent text on chart
                                    CheckAnswerValues(m_oCurrentSlide)
                                Else
                                    If m_oCurrentSlide.Tags("ZeroBased").ToLower = "true" Then
                                        UpdateZeroBasedBullets(m_oCurrentSlide)
                                    End If
                                End If
                            End If
                        ElseIf m_sCurSelShapeName = "TPQuestion" Then
                            ' The presentation setting is the default; a non-empty
                            ' AutoUpdateAliases tag on the slide overrides it through CBool.
                            Dim allowAutoAliasUpdate As Boolean = m_oSettings.PresentationSettings.AutoUpdateAliases
                            If Not m_oCurrentSlide Is Nothing Then
                                If Not m_oCurrentSlide.Shapes("TPQuestion") Is Nothing Then
                                    'Quick fix for auto aliases not updating correctly
                                    If Not m_oCurrentSlide.Tags.Item("AutoUpdateAliases") = "" Then
                                        allowAutoAliasUpdate = CBool(m_oCurrentSlide.Tags.Item("AutoUpdateAliases"))
                                    End If
                                    If allowAutoAliasUpdate Then
                                        ' When the QuestionAlias tag differs from the question
                                        ' text, it is rewritten with vertical tabs replaced by
                                        ' spaces.
                                        If Not m_oCurrentSlide.Tags.Item("QuestionAlias") = m_oCurrentSlide.Shapes("TPQuestion").TextFrame.TextRange.Text Then
                                            m_oCurrentSlide.Tags.Add("QuestionAlias", m_oCurrentSlide.Shapes("TPQuestion").TextFrame.TextRange.Text.Replace(vbVerticalTab, " "))
                                        End If
                                    End If
                                End If
                            End If
                        End If

                        ' Uses the new selection type, so the stored name is the shape now being
                        ' edited, or empty when no text is selected.
                        If m_oCurrentSelectionType = PowerPoint.PpSelectionType.ppSelectionText Then
                            m_sCurSelShapeName = Sel.ShapeRange(1).Name
                        Else
                            m_sCurSelShapeName = ""
                        End If
                    Else    '---------------------------------- Check different shapes are selected

                        ' Same slide and still text editing, but in a different shape: the shape
                        ' just left is tidied and bCheck set.
                        If m_oCurrentSelectionType = PowerPoint.PpSelectionType.ppSelectionText AndAlso Not Sel.ShapeRange(1).Name = m_sCurSelShapeName Then    ' Selection changed from a shape to different shape

                            ' Sel and m_oCurrentSlide are the same slide here, so either one's
                            ' SlideType tag gives the same answer.
                            If Sel.SlideRange(1).Tags.Item("SlideType") = "W" Then 'Disabling autotext fix for multiple choices. This was making tags out of sync.
                                m_oCurrentSlide.Shapes("TPAnswers").TextFrame.TextRange.Text = m_oCurrentSlide.Shapes("TPAnswers").Tags("AnswerText")
                            End If

                            If ((m_oCurrentSlide.Tags("ZeroBased") = "True")) Then 'If the slide is zero based, then remove the ordinal numbers inserted in the answer options within the Slide module (post update)
                                ResetZeroBasedWagerBullets(m_oCurrentSlide)
                            End If
                            ' On zero-based ResponsesOnly slides the bullets are rebuilt after the
                            ' wager bullet reset.
                            If (m_oCurrentSlide.Tags("ZeroBased") = "True") AndAlso (LCase(m_oCurrentSlide.Tags("ResponsesOnly")) = "true") Then
                                UpdateZeroBasedBullets(m_oCurrentSlide)
                            End If
                            bCheck = True
                        ElseIf m_oCurrentSelectionType = PowerPoint.PpSelectionType.ppSelectionText AndAlso Sel.ShapeRange(1).Name = m_sCurSelShapeName Then
                            If (m_oCurrentSlide.Tags("ZeroBased") = "True") AndAlso (LCase(m_oCurrentSlide.Tags("ResponsesOnly")) = "true") Then
                                UpdateZeroBasedBullets(m_oCurrentSlide)
                            End If
                        End If '----------------------------------  Check different shapes are selected
                    End If
                End If

            Else

                ' The selection no longer covers exactly one slide, so the tracked slide is
                ' checked and tracking is dropped below.
                bCheck = True

            End If
        End If 'm_oCurrentSlide Is Nothing

        ' Reading SlideIndex throws when the tracked slide no longer exists, for example after
        ' deletion; tracking is then cleared so CheckSlide never gets that object.
        If bCheck Then
            Try
                i = m_oCurrentSlide.SlideIndex
            Catch exp As Exception
                m_oCurrentSlide = Nothing
            End Try

            If m_oCurrentSlide IsNot Nothing Then
                ' CheckSlide runs on the slide being left, before m_oCurrentSlide is replaced
                ' below; reversing this order would check the new slide instead.
                CheckSlide(m_oCurrentSlide, False)
                If (m_oCurrentSlide.Tags("SlideType") = "W") Then 'Disabling autotext fix for multiple choices. This was making tags out of sync.
                    m_oCurrentSlide.Shapes("TPAnswers").TextFrame.TextRange.Text = m_oCurrentSlide.Shapes("TPAnswers").Tags("AnswerText")
                End If
                ' The wager bullet reset here matches the one done when leaving a shape.
                If ((m_oCurrentSlide.Tags("ZeroBased") = "True")) Then
                    ResetZeroBasedWagerBullets(m_oCurrentSlide)
                End If
            End If

            ' Tracking moves to the new slide only if it has a SlideGUID; an untagged slide or a
            ' selection without one slide leaves nothing tracked.
            If lSelShapeIndex > 0 Then    ' Selected one slide

                If (Sel.SlideRange(1).Tags.Item("SlideGUID") <> "") Then
                    m_oCurrentSlide = Sel.SlideRange(1)
                    m_oCurrentSelectionType = Sel.Type
                    ' Type and shape name are recorded as in the first branch, so the next event
                    ' compares against the new selection.
                    If (m_oCurrentSelectionType = PpSelectionType.ppSelectionText) Then
                        m_sCurSelShapeName = Sel.ShapeRange(1).Name
                    Else
                        m_sCurSelShapeName = ""
                    End If
                Else
                    m_oCurrentSlide = Nothing
                End If
            Else    ' No slides selected, maybe 10 shapes
                m_oCurrentSlide = Nothing
            End If
        End If

        ' Special shapes are handled only while exactly one shape is in text editing.
        If Sel.Type = PowerPoint.PpSelectionType.ppSelectionText Then
            If Sel.ShapeRange.Count = 1 Then

                If Sel.ShapeRange(1).Name = "TPAnswers" Then
                    ' When the answer or question shape still holds its DISPLAYTEXT prompt, the
                    ' whole text range is selected so typing replaces the prompt.
                    If Sel.ShapeRange(1).TextFrame.TextRange.Text = DISPLAYTEXT("EntAnsTxt") Then Sel.ShapeRange(1).TextFrame.TextRange.Select()

                ElseIf Sel.ShapeRange(1).Name = "TPQuestion" Then
                    If Sel.ShapeRange(1).TextFrame.TextRange.Text = DISPLAYTEXT("EntQuesTxt") Then Sel.ShapeRange(1).TextFrame.TextRange.Select()
                ElseIf Sel.ShapeRange(1).Name = "CountdownNew" Then

                    Dim bFinished As Boolean = False
                    Dim sResult As String = ""

                    ' The prompt repeats until a valid value arrives; an empty answer leaves the
                    ' loop without changes.
                    Do Until bFinished
                        sResult = TPInputBox.ShowForm("TurningPoint", DISPLAYTEXT("CtlMod-CDLimitInput"), "", False)

                        If sResult = "" Then
                            Exit Do
                        End If

                        ' Accepted values are numeric with 0 < value < 1000. "45" gives 45, "0"
                        ' and "1000" show the error and prompt again, and "12.7" gives 13 through
                        ' CInt.
                        If IsNumeric(sResult) AndAlso (Val(sResult) > 0 And Val(sResult) < 1000) Then
                            lTimeToDisplay = CInt(Val(sResult))
                            bFinished = True
                        Else
                            TPMessageBox(DISPLAYTEXT("CtlMod-CntDownError"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                        End If

                    Loop

                    ' An empty sResult means the prompt was cancelled, so no tag or shape text is
                    ' written.
                    If sResult <> "" Then
                        If 0 < lTimeToDisplay And lTimeToDisplay < 1000 Then
                            ' The seconds are stored on the slide as the CountdownSeconds tag, as
                            ' text.
                            Sel.SlideRange(1).Tags.Add("CountdownSeconds", lTimeToDisplay.ToString)

                            Try

                                ' The CDType tag of the group picks the child that shows the
                                ' number; each case writes into the first child with the matching
                                ' name and stops. Failures are absorbed by the empty Catch.
                                For Each oTempShape In Sel.ShapeRange(1).GroupItems
                                    Select Case Sel.ShapeRange(1).Tags("CDType")
                                        Case "Style_BallDrop"
                                            If oTempShape.Name = "CDBall" Then
                                                oTempShape.TextFrame.TextRange.Text = CStr(lTimeToDisplay)
                                                Exit For
                                            End If
                                        Case "Style_Letter"
                                            If oTempShape.Name = "CDText" Then
                                                oTempShape.TextFrame.TextRange.Text = CStr(lTimeToDisplay)
                                                ' Three-digit values get a smaller font so they fit:
                                                ' 150 gives size 24, 60 gives 34.
                                                If lTimeToDisplay > 99 Then
                                                    oTempShape.TextFrame.TextRange.Font.Size = 24
                                                Else
                                                    oTempShape.TextFrame.TextRange.Font.Size = 34
                                                End If
                                                Exit For
                                            End If
                                        Case "Style_Clock"
                                            If oTempShape.Name = "CDText" Then
                                                ' The clock style puts a colon before the number, so
                                                ' 30 shows as ":30".
                                                oTempShape.TextFrame.TextRange.Text = ":" & CStr(lTimeToDisplay)
                                                Exit For
                                            End If
                                        Case "Style_Timer"
                                            If oTempShape.Name = "CDText" Then
                                                oTempShape.TextFrame.TextRange.Text = CStr(lTimeToDisplay)
                                                If lTimeToDisplay > 99 Then
                                                    oTempShape.TextFrame.TextRange.Font.Size = 18
                                                Else
                                                    oTempShape.TextFrame.TextRange.Font.Size = 24
                                                End If
                                                Exit For
                                            End If
                                        Case "Style_Hourglass"
                                            If oTempShape.Name = "CDText" Then
                                                oTempShape.TextFrame.TextRange.Text = CStr(lTimeToDisplay)
                                                oTempShape.TextFrame.TextRange.Font.Size = 28
                                                Exit For
                                            End If
                                        Case "Style_Candle"
                                            If oTempShape.Name = "CDText" Then
                                                oTempShape.TextFrame.TextRange.Text = CStr(lTimeToDisplay)
                                                If lTimeToDisplay > 99 Then
                                                    oTempShape.TextFrame.TextRange.Font.Size = 20
                                                Else
                                                    oTempShape.TextFrame.TextRange.Font.Size = 24
                                                End If
                                                Exit For
                                            End If
                                        Case "Style_Sunset"
                                            If oTempShape.Name = "CDCloud" Then
                                                ' The sunset style writes the seconds with a
                                                ' singular or plural word and a second line; 1 uses
                                                ' CtlMod-CDSecond, any other value CtlMod-CDSeconds.
                                                oTempShape.TextFrame.TextRange.Text = lTimeToDisplay & IIf(lTimeToDisplay = 1, " " & DISPLAYTEXT("CtlMod-CDSecond") & vbNewLine & DISPLAYTEXT("CtlMod-Remaining"), " " & DISPLAYTEXT("CtlMod-CDSeconds") & vbNewLine & DISPLAYTEXT("CtlMod-Remaining"))
                                                Exit For
                                            End If
                                        Case "Style_NoVote"
                                            ' The no-vote style has no number to show, so the loop
                                            ' stops at once.
                                            Exit For
                                        Case "Style_TurningPoint"
                                            If oTempShape.Name = "CDText" Then
                                                oTempShape.TextFrame.TextRange.Text = CStr(lTimeToDisplay)
                                                If lTimeToDisplay > 99 Then
                                                    oTempShape.TextFrame.TextRange.Font.Size = 20
                                                Else
                                                    oTempShape.TextFrame.TextRange.Font.Size = 28
                                                End If
                                                Exit For
                                            End If
                                        Case "Style_SecondHand"
                                            If oTempShape.Name = "CDText" Then
                                                oTempShape.TextFrame.TextRange.Text = CStr(lTimeToDisplay)
                                                If lTimeToDisplay > 99 Then
                                                    oTempShape.TextFrame.TextRange.Font.Size = 30
                                                Else
                                                    oTempShape.TextFrame.TextRange.Font.Size = 40
                                                End If
                                                Exit For
                                            End If
                                        Case "Style_Gemstone"
                                            If oTempShape.Name = "CDText" Then
                                                oTempShape.TextFrame.TextRange.Text = CStr(lTimeToDisplay)
                                                If lTimeToDisplay > 99 Then
                                                    oTempShape.TextFrame.TextRange.Font.Size = 20
                                                Else
                                                    oTempShape.TextFrame.TextRange.Font.Size = 24
                                                End If
                                                Exit For
                                            End If
                                        ' An unknown or empty CDType leaves every child unchanged
                                        ' while the loop runs to the end.
                                        Case Else
                                    End Select
                                Next

                            Catch exp As Exception
                            End Try

                            ' Releases the COM shape held by the loop variable once the loop is
                            ' done.
                            ReleaseCOMObjects(oTempShape)

                        End If
                    End If
                    ' The countdown shape is deselected whether or not a value was entered.
                    Sel.Unselect()
                ElseIf (Sel.ShapeRange(1).Name.IndexOf("Message") > -1) Then
                    Dim sCanvasText As String = TPInputBox.ShowForm("TurningPoint", DISPLAYTEXT("CtlMod-InpEnterMessage"), "", False)

                    If sCanvasText <> "" Then
                        ' The first group item shows at most seven characters plus "...", so
                        ' "Welcome all" shows as "Welcome...". The full text is kept in the
                        ' TextMessage tag.
                        If sCanvasText.Length > 7 Then
                            Sel.ShapeRange(1).GroupItems(1).TextFrame.TextRange.Text = sCanvasText.Substring(0, 7) & "..."
                        Else
                            Sel.ShapeRange(1).GroupItems(1).TextFrame.TextRange.Text = sCanvasText
                        End If
                        Sel.ShapeRange(1).Tags.Add("TextMessage", sCanvasText)
                    End If
                    Sel.Unselect()
                End If '------------------------------------ CD Shape
            End If
        End If

        'If Selecting a slide, make sure you are on the main view and then show the task pane if it is enabled (PowerPoint 2007 only)
        If Val(PPApp.Version) >= 12.0 Then
            ' The final block runs only when the custom task pane CTP exists.
            If Not CTP Is Nothing Then
                Try
                    ' Slides without a SlideGUID, and slides without TPAnswers unless they are
                    ' type "F", go to ExitSlide.
                    If Not Sel.SlideRange(1) Is Nothing Then
                        If (Sel.SlideRange(1).Tags.Item("SlideGUID") = "") Then
                            GoTo ExitSlide
                        End If
                        If GetShape(Sel.SlideRange(1), "TPAnswers") Is Nothing Then
                            If Sel.SlideRange(1).Tags.Item("SlideType") <> "F" Then
                                GoTo ExitSlide
                            End If
                        End If
                    End If
                    ' Type "W" slides also fall into ExitSlide; all other slides that passed jump
                    ' to ContinueCheck. A "W" slide with answers therefore has its answer groups
                    ' hidden.
                    If Sel.SlideRange(1).Tags.Item("SlideType") <> "W" Then
                        GoTo ContinueCheck
                    End If
ExitSlide:

                    ' ExitSlide hides every answer group and disables the demographic and priority
                    ' buttons, then ends the handler.
                    Dim ccExit As Control = m_oAnsTaskPane.Controls("gbSlideOpts")
                    Dim slideoptsExit As ToolStrip = CType(ccExit.Controls("tsSlideOpts"), ToolStrip)
                    m_oAnsTaskPane.setDemographic(False)
                    slideoptsExit.Items("btnDemographic").Enabled = False

                    m_oAnsTaskPane.Controls("gbDefaultVals").Visible = False
                    m_oAnsTaskPane.Controls("gbClearAnswers").Visible = False
                    m_oAnsTaskPane.Controls("gbAnsVals").Visible = False
                    m_oAnsTaskPane.Controls("gbFIBSlide").Visible = False
                    m_oAnsTaskPane.Controls("gbMultipleResponse").Visible = False

                    Dim bCheckPR As Boolean
                    ' Priority ranking is still passed from the slide's tags, with 0 when
                    ' NumResponses is empty, even though the button is disabled afterwards.
                    If Sel.SlideRange(1).Tags.Item("PriorityRanking") = "" Then
                        bCheckPR = False
                    Else
                        bCheckPR = CBool(Sel.SlideRange(1).Tags.Item("PriorityRanking"))
                    End If
                    If (Sel.SlideRange(1).Tags.Item("NumResponses") <> "") Then
                        m_oAnsTaskPane.setPriorityRanking(bCheckPR, CType(Sel.SlideRange(1).Tags.Item("NumResponses"), Integer))
                    Else
                        m_oAnsTaskPane.setPriorityRanking(bCheckPR, 0)
                    End If

                    slideoptsExit.Items("btnPriorityRanking").Enabled = False
                    Exit Sub
ContinueCheck:

                    ' When nothing is tracked after the earlier steps, the pane is cleared the
                    ' same way, with priority ranking reset to False and 0.
                    If m_oCurrentSlide Is Nothing Then

                        Dim cc As Control = m_oAnsTaskPane.Controls("gbSlideOpts")
                        Dim slideopts As ToolStrip = CType(cc.Controls("tsSlideOpts"), ToolStrip)
                        m_oAnsTaskPane.setDemographic(False)
                        slideopts.Items("btnDemographic").Enabled = False

                        m_oAnsTaskPane.Controls("gbDefaultVals").Visible = False
                        m_oAnsTaskPane.Controls("gbClearAnswers").Visible = False
                        m_oAnsTaskPane.Controls("gbAnsVals").Visible = False
                        m_oAnsTaskPane.Controls("gbFIBSlide").Visible = False
                        m_oAnsTaskPane.Controls("gbMultipleResponse").Visible = False
                        m_oAnsTaskPane.setPriorityRanking(False, 0)
                        slideopts.Items("btnPriorityRanking").Enabled = False


                    End If

                Catch exp As Exception
                    ' Any exception in this block, such as a selection with no slide range, leads
                    ' to the same cleared pane as the untracked case.
                    Dim cc As Control = m_oAnsTaskPane.Controls("gbSlideOpts")
                    Dim slideopts As ToolStrip = CType(cc.Controls("tsSlideOpts"), ToolStrip)
                    m_oAnsTaskPane.setDemographic(False)
                    slideopts.Items("btnDemographic").Enabled = False

                    m_oAnsTaskPane.Controls("gbDefaultVals").Visible = False
                    m_oAnsTaskPane.Controls("gbClearAnswers").Visible = False
                    m_oAnsTaskPane.Controls("gbAnsVals").Visible = False
                    m_oAnsTaskPane.Controls("gbFIBSlide").Visible = False
                    m_oAnsTaskPane.Controls("gbMultipleResponse").Visible = False
                    m_oAnsTaskPane.setPriorityRanking(False, 0)
                    slideopts.Items("btnPriorityRanking").Enabled = False
                End Try
            End If
        End If

    End Sub

End Module
End Namespace
