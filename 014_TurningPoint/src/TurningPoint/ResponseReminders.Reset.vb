' Resets a slide's response reminders to their starting state: it shows the answer-now button,
' refills the countdown group with its starting seconds and restores its saved size once, and puts
' the response-counter group back to zero. The counter's layout is chosen by its RCType tag, and
' its text by the presentation's counter format. Shapes are found by fixed names, and slide or
' shape tags carry state between calls: CountdownSeconds, RestoreCountdownTimer and the group's
' CDTimeLeft. Option Compare Text makes every string comparison below case-insensitive, including
' the tag tests and the shape-name matches.
Option Compare Text

Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop

Namespace TurningPoint
Partial Public Class ResponseReminders

    ''' <summary>
    ''' Each flag resets its own part, and a part whose flag is off is left untouched. Slides with
    ''' no SlideGUID tag, or with a SlideType of TB or PB, return before anything changes. Counter
    ''' texts and steps use m_iRCMaxValue, and missing countdown seconds fall back to m_oSettings,
    ''' so both must be set before this is called.
    ''' </summary>
    Public Sub ResetResponseReminders(ByRef oSlide As PowerPoint.Slide, ByVal HasAnswerNow As Boolean, ByVal HasCountdown As Boolean, ByVal HasResponseCounter As Boolean, Optional ByVal bNewCountdown As Boolean = False)
        'resets the countdown and response counter (since both use the same shapes, a change to one is reflected in the other).

        Dim fCDSecondsLeft As Single, iTextShapeIndex As Integer, iFillShapeIndex As Integer, iArrowIndex As Integer
        Dim fOldHeight As Single, fNewHeight As Single, fOldWidth As Single, fOldTop As Single
        ' fIncrement is the distance, width or angle that one response moves an indicator. At
        ' reset the indicator stays at zero, so the value is worked out but only used multiplied
        ' by zero.
        Dim fIncrement As Single

        ' Defaults to False, so a slide without a RestoreCountdownTimer tag keeps the countdown's
        ' current size.
        Dim bRestoreCountdown As Boolean = False

        'do nothing if a text box or prereaded question is selected
        If oSlide.Tags("SlideGUID") = "" Or oSlide.Tags("SlideType") = "TB" Or oSlide.Tags("SlideType") = "PB" Then Exit Sub


        Dim oShpGroup As PowerPoint.Shape

        ' Brought to front so the other reminder shapes cannot cover the button.
        If HasAnswerNow Then 'unhide the answer now button
            oSlide.Shapes("AnswerNow").Visible = MsoTriState.msoTrue
            oSlide.Shapes("AnswerNow").ZOrder(MsoZOrderCmd.msoBringToFront)
        End If

        Dim i As Integer
        If HasCountdown Then
            Try
            Catch ex As Exception
                'do nothing
            End Try
            'reset the countdown
            If oSlide.Tags("CountdownSeconds") <> "" Then
                ' Val reads only a leading number, so an empty or non-numeric tag yields 0.
                fCDSecondsLeft = Val(oSlide.Tags("CountdownSeconds"))
            End If
            ' A zero value uses the presentation default instead; for example, a tag of "abc"
            ' gives 0, which becomes m_oSettings.PresentationSettings.CountdownSeconds.
            If fCDSecondsLeft = 0 Then fCDSecondsLeft = m_oSettings.PresentationSettings.CountdownSeconds

            ' Expects a group shape named CountdownNew. Its CDTimeLeft tag receives the starting
            ' seconds, so the value is kept on the shape itself.
            oShpGroup = oSlide.Shapes("CountdownNew")
            'store the total number of seconds left in the Tags property
            oShpGroup.Tags.Add("CDTimeLeft", fCDSecondsLeft)


            If oSlide.Tags("RestoreCountdownTimer") <> "" Then
                ' The tag string is converted implicitly to Boolean, so it is expected to hold
                ' "True" or "False".
                bRestoreCountdown = oSlide.Tags("RestoreCountdownTimer")
            End If

            ' Restores the size saved in the CountdownHeight and CountdownWidth tags. Writing
            ' "False" afterwards means the restore happens once, until something sets the tag
            ' again.
            If bRestoreCountdown Then
                fOldHeight = Val(oSlide.Tags("CountdownHeight"))
                fOldWidth = Val(oSlide.Tags("CountdownWidth"))
                oShpGroup.Height = fOldHeight
                oShpGroup.Width = fOldWidth
                oSlide.Tags.Add("RestoreCountdownTimer", "False") 'now it's dealt with
            End If

            ' Matches group members by name: CDText shows the starting seconds and CDTransText
            ' gets the text from DISPLAYTEXT("TBar-CDown"). Members with other names are not
            ' changed.
            For i = 1 To oShpGroup.GroupItems.Count
                If oShpGroup.GroupItems(i).Name = "CDText" Then
                    oShpGroup.GroupItems(i).TextFrame.TextRange.Text = fCDSecondsLeft
                End If
                If oShpGroup.GroupItems(i).Name = "CDTransText" Then
                    oShpGroup.GroupItems(i).TextFrame.TextRange.Text = DISPLAYTEXT("TBar-CDown")
                End If

            Next
            oShpGroup.Visible = MsoTriState.msoTrue 'make sure the countdown timer is visible
            oShpGroup.ZOrder(MsoZOrderCmd.msoBringToFront)
        End If

        If HasResponseCounter Then
            oShpGroup = oSlide.Shapes("ResponseCounter")
            ' Each style finds its own member names and stores their positions in the three index
            ' variables. The variable names do not match every style's roles; for example, in
            ' Meter the "text" index points at RCFrame.
            Select Case oShpGroup.Tags("RCType")
                Case "Style_FlagPole"
                    For i = 1 To oShpGroup.GroupItems.Count
                        Select Case oShpGroup.GroupItems(i).Name
                            Case "RCFlag"
                                iTextShapeIndex = i
                            Case "RCTop"
                                iFillShapeIndex = i
                            Case "RCPole"
                                iArrowIndex = i
                        End Select
                    Next

                    ' Count shows raw numbers, Percent shows percentages, and Both shows the two
                    ' on separate lines. Here the top label shows the maximum and the flag shows
                    ' zero.
                    Select Case m_oSettings.PresentationSettings.RCFormat
                        Case RespCounterFormat.Count
                            oShpGroup.GroupItems(iFillShapeIndex).TextFrame.TextRange.Text = m_iRCMaxValue
                            oShpGroup.GroupItems(iTextShapeIndex).TextFrame.TextRange.Text = 0
                        Case RespCounterFormat.Percent
                            oShpGroup.GroupItems(iFillShapeIndex).TextFrame.TextRange.Text = "100%"
                            oShpGroup.GroupItems(iTextShapeIndex).TextFrame.TextRange.Text = "0%"
                        Case RespCounterFormat.Both
                            oShpGroup.GroupItems(iFillShapeIndex).TextFrame.TextRange.Text = "100%" & vbCrLf & m_iRCMaxValue
                            oShpGroup.GroupItems(iTextShapeIndex).TextFrame.TextRange.Text = "0%" & vbCrLf & "0"
                    End Select

                    ' The flag travels the pole's height minus its own height, and its zero
                    ' position is that distance below the pole's top. For example, with a pole
                    ' height of 200, a flag height of 40 and a pole top of 100, the travel is 160
                    ' and the zero top is 260. With a maximum of 20, each response would be 8
                    ' points.
                    fOldHeight = oShpGroup.GroupItems(iArrowIndex).Height
                    fNewHeight = fOldHeight - oShpGroup.GroupItems(iTextShapeIndex).Height
                    fOldTop = fNewHeight + oShpGroup.GroupItems(iArrowIndex).Top
                    fIncrement = fNewHeight / m_iRCMaxValue

                    ' Zero responses times the step leaves the flag at the bottom of its travel.
                    oShpGroup.GroupItems(iTextShapeIndex).Top = fOldTop - (fIncrement * 0)
                Case "Style_Meter"
                    For i = 1 To oShpGroup.GroupItems.Count
                        Select Case oShpGroup.GroupItems(i).Name
                            Case "RCFrame"
                                iTextShapeIndex = i
                            Case "RCFill"
                                iFillShapeIndex = i
                        End Select
                    Next

                    Select Case m_oSettings.PresentationSettings.RCFormat
                        Case RespCounterFormat.Count
                            oShpGroup.GroupItems(iTextShapeIndex).TextFrame.TextRange.Text = "0 " & DISPLAYTEXT("Reminder-Of") & " " & CStr(m_iRCMaxValue)
                        Case RespCounterFormat.Percent
                            oShpGroup.GroupItems(iTextShapeIndex).TextFrame.TextRange.Text = "0%"
                        Case RespCounterFormat.Both
                            oShpGroup.GroupItems(iTextShapeIndex).TextFrame.TextRange.Text = "0%     " & "0 " & DISPLAYTEXT("Reminder-Of") & " " & CStr(m_iRCMaxValue)
                    End Select

                    ' The step per response is the frame width divided by the maximum. The fill is
                    ' then emptied by giving it zero width and aligning its left edge with the
                    ' frame.
                    fOldWidth = oShpGroup.GroupItems(iTextShapeIndex).Width
                    fIncrement = fOldWidth / m_iRCMaxValue

                    oShpGroup.GroupItems(iFillShapeIndex).Width = 0
                    oShpGroup.GroupItems(iFillShapeIndex).Left = oShpGroup.GroupItems(iTextShapeIndex).Left

                Case "Style_Bubble"
                    For i = 1 To oShpGroup.GroupItems.Count
                        Select Case oShpGroup.GroupItems(i).Name
                            Case "RCOuter"
                                iTextShapeIndex = i
                            Case "RCInner"
                                iFillShapeIndex = i
                        End Select
                    Next

                    Select Case m_oSettings.PresentationSettings.RCFormat
                        Case RespCounterFormat.Count
                            oShpGroup.GroupItems(iFillShapeIndex).TextFrame.TextRange.Text = "0 " & DISPLAYTEXT("Reminder-Of") & " " & CStr(m_iRCMaxValue)
                        Case RespCounterFormat.Percent
                            oShpGroup.GroupItems(iFillShapeIndex).TextFrame.TextRange.Text = "0%"
                        Case RespCounterFormat.Both
                            oShpGroup.GroupItems(iFillShapeIndex).TextFrame.TextRange.Text = "0%" & vbCrLf & "0 " & DISPLAYTEXT("Reminder-Of") & " " & CStr(m_iRCMaxValue)
                    End Select
                    ' Transparency 0 makes the outer bubble fully opaque again.
                    oShpGroup.GroupItems(iTextShapeIndex).Fill.Transparency = 0

                Case "Style_Gauge"
                    For i = 1 To oShpGroup.GroupItems.Count
                        Select Case oShpGroup.GroupItems(i).Name
                            Case "RCArrow"
                                iTextShapeIndex = i
                            Case "RCTextTop"
                                iFillShapeIndex = i
                            Case "RCTextBottom"
                                iArrowIndex = i
                        End Select
                    Next
                    ' A gauge sweeps 180 degrees over the full range, so a maximum of 30 gives 6
                    ' degrees per response. The arrow's X rotation of -90 is its zero position.
                    fIncrement = 180 / m_iRCMaxValue

                    oShpGroup.GroupItems(iTextShapeIndex).ThreeD.RotationX = -90

                    ' The top label shows the maximum, while the arrow and the bottom label both
                    ' show zero.
                    Select Case m_oSettings.PresentationSettings.RCFormat
                        Case RespCounterFormat.Count
                            oShpGroup.GroupItems(iFillShapeIndex).TextFrame.TextRange.Text = m_iRCMaxValue
                            oShpGroup.GroupItems(iTextShapeIndex).TextFrame.TextRange.Text = "0"
                            oShpGroup.GroupItems(iArrowIndex).TextFrame.TextRange.Text = "0"
                        Case RespCounterFormat.Percent
                            oShpGroup.GroupItems(iFillShapeIndex).TextFrame.TextRange.Text = "100%"
                            oShpGroup.GroupItems(iTextShapeIndex).TextFrame.TextRange.Text = "0%"
                            oShpGroup.GroupItems(iArrowIndex).TextFrame.TextRange.Text = "0%"
                        Case RespCounterFormat.Both
                            oShpGroup.GroupItems(iFillShapeIndex).TextFrame.TextRange.Text = "100%" & vbCrLf & m_iRCMaxValue
                            oShpGroup.GroupItems(iTextShapeIndex).TextFrame.TextRange.Text = "0%" & vbCrLf & "0"
                            oShpGroup.GroupItems(iArrowIndex).TextFrame.TextRange.Text = "0%" & vbCrLf & "0"
                    End Select

                Case "Style_Liquid"
                    For i = 1 To oShpGroup.GroupItems.Count
                        Select Case oShpGroup.GroupItems(i).Name
                            Case "RCCan"
                                iTextShapeIndex = i
                            Case "RCLiquidTop"
                                iFillShapeIndex = i
                            Case "RCLiquid"
                                iArrowIndex = i
                        End Select
                    Next

                    ' The liquid top can travel the can's height minus its own height. For
                    ' example, with a can top of 50, a can height of 150 and a liquid-top height
                    ' of 20, the travel is 130 and the zero top is 180.
                    fOldHeight = oShpGroup.GroupItems(iTextShapeIndex).Height
                    fNewHeight = fOldHeight - oShpGroup.GroupItems(iFillShapeIndex).Height
                    fOldTop = fNewHeight + oShpGroup.GroupItems(iTextShapeIndex).Top
                    fIncrement = fNewHeight / m_iRCMaxValue

                    ' The liquid top rests on the can's bottom, and the liquid column gets zero
                    ' height, starting halfway down the liquid top; in the example that is 180
                    ' plus 10, or 190.
                    oShpGroup.GroupItems(iFillShapeIndex).Top = fOldTop
                    oShpGroup.GroupItems(iArrowIndex).Height = 0
                    oShpGroup.GroupItems(iArrowIndex).Top = fOldTop + (oShpGroup.GroupItems(iFillShapeIndex).Height / 2)
                    Select Case m_oSettings.PresentationSettings.RCFormat
                        Case RespCounterFormat.Count
                            oShpGroup.GroupItems(iTextShapeIndex).TextFrame.TextRange.Text = "0" & vbCrLf & DISPLAYTEXT("Reminder-Of") & vbCrLf & CStr(m_iRCMaxValue)
                        Case RespCounterFormat.Percent
                            oShpGroup.GroupItems(iTextShapeIndex).TextFrame.TextRange.Text = "0%"
                        Case RespCounterFormat.Both
                            oShpGroup.GroupItems(iTextShapeIndex).TextFrame.TextRange.Text = "0%" & vbCrLf & "0" & vbCrLf & DISPLAYTEXT("Reminder-Of") & vbCrLf & CStr(m_iRCMaxValue)
                    End Select
                    oShpGroup.Visible = MsoTriState.msoTrue
                Case "Style_Tube"
                    For i = 1 To oShpGroup.GroupItems.Count
                        Select Case oShpGroup.GroupItems(i).Name
                            Case "RCCan"
                                iTextShapeIndex = i
                            Case "RCFloat"
                                iFillShapeIndex = i
                        End Select
                    Next

                    ' Sets the float's top to the can's bottom edge minus the float's height, so
                    ' the float rests on the bottom of the can.
                    oShpGroup.GroupItems(iFillShapeIndex).Top = oShpGroup.GroupItems(iTextShapeIndex).Top + oShpGroup.GroupItems(iTextShapeIndex).Height - oShpGroup.GroupItems(iFillShapeIndex).Height
                    Select Case m_oSettings.PresentationSettings.RCFormat
                        Case RespCounterFormat.Count
                            oShpGroup.GroupItems(iTextShapeIndex).TextFrame.TextRange.Text = "0" & vbCrLf & DISPLAYTEXT("Reminder-Of") & vbCrLf & CStr(m_iRCMaxValue)
                        Case RespCounterFormat.Percent
                            oShpGroup.GroupItems(iTextShapeIndex).TextFrame.TextRange.Text = "0%"
                        Case RespCounterFormat.Both
                            oShpGroup.GroupItems(iTextShapeIndex).TextFrame.TextRange.Text = "0%" & vbCrLf & "0" & vbCrLf & DISPLAYTEXT("Reminder-Of") & vbCrLf & CStr(m_iRCMaxValue)
                    End Select

            End Select
            ' Runs for every counter style, and also when RCType matches none of the cases, in
            ' which case the group is shown without being reset.
            oShpGroup.Visible = MsoTriState.msoTrue 'make sure the response counter is visible
        End If
        ' Releases the local reference to the last group shape used.
        oShpGroup = Nothing

    End Sub

End Class
End Namespace
