' Adds response charts to the slides selected in the active PowerPoint window, and refreshes the
' text on login slides. AddChart maps a menu caption to a chart type, then walks the selection
' behind a progress form. For each slide it reads and writes the ResponsesOnly, ChartLabels,
' SlideGUID and SlideType tags and hands the slide to m_oSlides for conversion and to m_oCharts
' for inserting or removing the chart. UpdateLoginSlide uses GetShape to find named shapes and
' fills them from m_oResponseDevices through localized DISPLAYTEXT templates whose numbered
' placeholders are replaced. DeleteLastEvent and DeleteBranchShape delete a shape held in a module
' field and then clear the field, so a repeated call does nothing until the field is set again.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports MSO = Microsoft.Office.Core
Imports PP = Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Core
Imports System.Reflection

Namespace TurningPoint
Partial Module ControlModule


#Region "Options"

#Region "Sub AddLoginNode"
    ''' <summary>
    ''' Looks the shape up by name and creates it only when that lookup throws. A shape that already
    ''' exists keeps its own size and formatting, and only its text is rewritten. A new shape is 600
    ''' by 100 points and centred across the slide by starting 300 left of the middle. Its top sits
    ''' at TopPercent of the slide height, so 0.25 on a 540-point slide puts it at 135.
    ''' </summary>
    Private Sub AddLoginNode(ByVal CurSlide As PP.Slide, ByVal Name As String, ByVal Title As String, ByVal Lines As String, ByVal TopPercent As Double)

        Dim oShape As PP.Shape

        Try
            oShape = CurSlide.Shapes(Name)
        Catch ex As Exception
            ' The failed indexer leaves oShape unassigned, so this test holds whenever the catch
            ' runs.
            If oShape Is Nothing Then
                oShape = CurSlide.Shapes.AddShape(MSO.MsoAutoShapeType.msoShapeRoundedRectangle, PPApp.ActivePresentation.PageSetup.SlideWidth / 2 - 300, PPApp.ActivePresentation.PageSetup.SlideHeight * TopPercent, 600, 100)
                ' The fill is a two-colour gradient from the background scheme colour to the fill
                ' scheme colour, so it follows the presentation's colour scheme.
                oShape.Fill.ForeColor.SchemeColor = PP.PpColorSchemeIndex.ppBackground
                oShape.Fill.BackColor.SchemeColor = PP.PpColorSchemeIndex.ppFill
                oShape.Fill.TwoColorGradient(MSO.MsoGradientStyle.msoGradientHorizontal, 2)
                oShape.Name = Name
            End If
        End Try

        ' Title, a blank line, then the body text, with the whole range set bold.
        oShape.TextFrame.TextRange.Text = Title & vbNewLine & vbNewLine & Lines
        oShape.TextFrame.TextRange.Font.Bold = MSO.MsoTriState.msoTrue

    End Sub
#End Region

#Region "Sub AddChart"
    ''' <summary>
    ''' The caption must match one of the cases exactly. Any other text leaves iChartType at its
    ''' enum default and fCaptureVal False. "Responses Only" is the only caption that removes charts
    ''' instead of inserting them. Only the captions ending in "Chart" raise the flash warning.
    ''' </summary>
    Public Sub AddChart(ByVal sDescriptionText As String)

        Dim fImpliedResponseOnly As Boolean
        Dim fUserAccepted As Boolean
        ' Makes the insert-chart warning dialog appear at most once per call, and its answer is
        ' reused for every later slide that needs it.
        Dim fFirstPass As Boolean = True
        ' Set once the flash warning has been shown, so it appears at most once per call whichever
        ' branch shows it.
        Dim fNoWarning As Boolean = False
        Dim fShowFlash As Boolean = False
        Dim iChartType As Charts.TPChartType
        Dim oProgressForm As frmProgress
        Dim fChartLabels As Boolean
        Dim oFlashWarning As frmFlashWarning
        Dim fResponsesOnly As Boolean
        Dim fCaptureVal As Boolean

        Select Case sDescriptionText
            Case "Vertical" : iChartType = Charts.TPChartType.Vertical
            Case "Horizontal" : iChartType = Charts.TPChartType.Horizontal
            Case "3D Pie" : iChartType = Charts.TPChartType.Pie
            Case "Distributed Pie" : iChartType = Charts.TPChartType.DisPie
            Case "Doughnut" : iChartType = Charts.TPChartType.Doughnut
            Case "Offset" : iChartType = Charts.TPChartType.Offset
            Case "3D Column Chart" : iChartType = Charts.TPChartType.ThreeDColumn : fShowFlash = True
            Case "2D Column Chart" : iChartType = Charts.TPChartType.TwoDColumn : fShowFlash = True
            Case "3D Pie Chart" : iChartType = Charts.TPChartType.ThreeDPie : fShowFlash = True
            Case "2D Pie Chart" : iChartType = Charts.TPChartType.TwoDPie : fShowFlash = True
            Case "3D Doughnut Chart" : iChartType = Charts.TPChartType.ThreeDDoughnut : fShowFlash = True
            Case "2D Doughnut Chart" : iChartType = Charts.TPChartType.TwoDDoughnut : fShowFlash = True
            Case "2D Bar Chart" : iChartType = Charts.TPChartType.TwoDBar : fShowFlash = True
            Case "Responses Only"
                fCaptureVal = True
        End Select

        ' With no open presentation the call does nothing, not even showing the progress form.
        If PPApp.Presentations.Count > 0 Then

            Try

                oProgressForm = New frmProgress

                Dim lCurStep As Integer = 1
                oProgressForm.lblCaption.Text = DISPLAYTEXT.Item("TBar-ProgressAddChart")
                oProgressForm.PBar.Value = 0
                ' The maximum equals the selection count, and lCurStep starts at 1, so the bar
                ' reaches the maximum on the last slide.
                oProgressForm.PBar.Maximum = PPApp.ActiveWindow.Selection.SlideRange.Count
                oProgressForm.Show()

                Dim lSlide As Integer
                For lSlide = 1 To PPApp.ActiveWindow.Selection.SlideRange.Count

                    Try
                        ' A missing tag reads as an empty string, and converting that to Boolean
                        ' throws, so untagged slides count as False. Because the throw skips the
                        ' next statement, the tag is only rewritten on slides that already carry a
                        ' valid value.
                        fResponsesOnly = CType(PPApp.ActiveWindow.Selection.SlideRange.Item(lSlide).Tags("ResponsesOnly"), Boolean)
                        If Not fCaptureVal Then
                            PPApp.ActiveWindow.Selection.SlideRange.Item(lSlide).Tags.Add("ResponsesOnly", "False")
                        End If
                    Catch ex As Exception
                        fResponsesOnly = False
                    End Try

                    ' The test below reduces to this: a slide is skipped only when it is already
                    ' tagged ResponsesOnly and the user chose "Responses Only".
                    oProgressForm.PBar.Value = lCurStep

                    'if its not an implied response chart, or if the user did not check Get Response Only
                    If Not fResponsesOnly OrElse fResponsesOnly AndAlso Not fCaptureVal Then

                        'check for Chart Labels tag
                        fChartLabels = False

                        ' A non-empty tag always overrides the presentation setting; only a value
                        ' of 1 turns labels on, and any other value turns them off.
                        If PPApp.ActiveWindow.Selection.SlideRange.Item(lSlide).Tags("ChartLabels") <> "" Then
                            'set local chartlabels based on slide tag   
                            If Val(PPApp.ActiveWindow.Selection.SlideRange.Item(lSlide).Tags("ChartLabels")) = 1 Then
                                fChartLabels = True
                            End If

                        Else
                            'if there is no slide tag, use the presentation setting 
                            If m_oSettings.PresentationSettings.ChartLabels = TPPresentationSettings.TPChartLabels.Bullets Then
                                fChartLabels = True
                            End If
                        End If

                        'if it contains one of our tagged slides
                        'THESE ARE QUESTIONS THAT ARE BEING TAGGED BY THE USER

                        If PPApp.ActiveWindow.Selection.SlideRange.Item(lSlide).Tags("SlideGUID") <> "" Then

                            ' Only question slides are handled. Slides with a SlideGUID and any
                            ' other SlideType are left untouched.
                            Select Case PPApp.ActiveWindow.Selection.SlideRange.Item(lSlide).Tags("SlideType")
                                Case "Q"
                                    'if the user checked the Get Response Only box
                                    If fCaptureVal Then
                                        ' The chart is removed only when the conversion reports
                                        ' success.
                                        If m_oSlides.ConvertPowerPointSlide(PPApp.ActiveWindow.Selection.SlideRange.Item(lSlide), fCaptureVal) Then
                                            m_oCharts.RemoveChart(PPApp.ActiveWindow.Selection.SlideRange.Item(lSlide))
                                        End If
                                    Else
                                        If fResponsesOnly Then
                                            ' The conversion result is ignored here. The width
                                            ' assignment needs a shape named TPAnswers; if it is
                                            ' absent, the exception reaches the outer handler and
                                            ' ends processing of the remaining slides.
                                            m_oSlides.ConvertPowerPointSlide(PPApp.ActiveWindow.Selection.SlideRange.Item(lSlide), fCaptureVal)

                                            PPApp.ActiveWindow.Selection.SlideRange.Item(lSlide).Shapes("TPAnswers").Width = 500
                                        End If

                                        'check for a user setting to omit the flash labels warning
                                        If Not m_oCharts.UseExcelCharts Then
                                            If Not fNoWarning Then
                                                If fShowFlash AndAlso m_oSettings.PresentationSettings.ShowFlashWarning Then
                                                    fNoWarning = True
                                                    oFlashWarning = New frmFlashWarning
                                                    oFlashWarning.Show()
                                                End If
                                            End If
                                            ' The slide's own responses-only flag is passed last,
                                            ' so a slide tagged that way keeps that behaviour
                                            ' while getting a chart.
                                            m_oCharts.InsertChart(PPApp.ActiveWindow.Selection.SlideRange.Item(lSlide), False, iChartType, fChartLabels, False, True, False, fResponsesOnly)
                                        Else
                                            m_oCharts.InsertChart2008(PPApp.ActiveWindow.Selection.SlideRange.Item(lSlide), False, iChartType, fChartLabels, False, True, False)
                                        End If

                                    End If

                            End Select

                        Else
                            'for regular slides...THESE ARE SLIDES BEING ADDED BY THE USER
                            If PPApp.ActiveWindow.Selection.SlideRange.Item(lSlide).Layout <> PP.PpSlideLayout.ppLayoutObject AndAlso PPApp.ActiveWindow.Selection.SlideRange.Item(lSlide).Layout <> PP.PpSlideLayout.ppLayoutText Then

                                ' Slides without the Object or Text layout need the user's
                                ' consent, asked once through the dialog. Cancelling it means none
                                ' of those slides in this call are converted.
                                If fFirstPass Then
                                    Dim oFrm As frmInsertChartWarning = New frmInsertChartWarning()
                                    oFrm.ShowDialog()
                                    If oFrm.DialogResult = Windows.Forms.DialogResult.OK Then
                                        fUserAccepted = True
                                    Else
                                        fUserAccepted = False
                                    End If
                                    oFrm = Nothing
                                    fFirstPass = False
                                End If
                                fImpliedResponseOnly = fUserAccepted
                            Else
                                ' Object and Text layout slides are converted without asking.
                                fImpliedResponseOnly = True
                            End If

                            'convert the slide if fImpliedResponseOnly is true 
                            If fImpliedResponseOnly Then
                                ' Chart handling runs only when the conversion reports success.
                                If m_oSlides.ConvertPowerPointSlide(PPApp.ActiveWindow.Selection.SlideRange.Item(lSlide), fCaptureVal) Then
                                    'if this was an implied response chart and user checked Get Response Only box, remove the chart
                                    If fCaptureVal Then
                                        m_oCharts.RemoveChart(PPApp.ActiveWindow.Selection.SlideRange.Item(lSlide))
                                    Else
                                        'check for a user setting to omit the flash labels warning
                                        If Not fNoWarning Then
                                            If fShowFlash AndAlso m_oSettings.PresentationSettings.ShowFlashWarning Then
                                                fNoWarning = True
                                                oFlashWarning = New frmFlashWarning
                                                oFlashWarning.Show()
                                            End If
                                        End If
                                        ' False is passed for responses-only because these slides
                                        ' have only just been converted.
                                        m_oCharts.InsertChart(PPApp.ActiveWindow.Selection.SlideRange.Item(lSlide), False, iChartType, fChartLabels, False, True, False, False)
                                    End If
                                End If
                            End If
                        End If
                    End If
                    lCurStep += 1
                Next

                oProgressForm.Close()
                oProgressForm = Nothing

                ' If no slide is tracked yet, the first selected slide becomes the current one.
                If m_oCurrentSlide Is Nothing Then
                    m_oCurrentSlide = PPApp.ActiveWindow.Selection.SlideRange.Item(1)
                End If

                TaskPaneMethods.UpdateTaskPane()

            Catch ex As Exception
                ' Any error is swallowed after closing the progress form, so the task pane is not
                ' refreshed on that path.
                If oProgressForm IsNot Nothing AndAlso oProgressForm.Visible Then
                    oProgressForm.Close()
                    oProgressForm = Nothing
                End If
            End Try

        End If


    End Sub
#End Region

#End Region


#Region "SubsFunctions / Properties"

#Region "Function GetShape"
    ''' <summary>
    ''' Scans the shapes in order and returns the first whose name matches. It returns Nothing for a
    ''' Nothing slide or when no shape matches, where the Shapes indexer would throw instead.
    ''' </summary>
    Public Function GetShape(ByVal CurSlide As PP.Slide, ByVal ShapeName As String) As PP.Shape
        If Not CurSlide Is Nothing Then
            For lShp As Integer = 1 To CurSlide.Shapes.Count
                If CurSlide.Shapes(lShp).Name = ShapeName Then
                    Return CurSlide.Shapes(lShp)
                End If
            Next
        End If
        Return Nothing
    End Function
#End Region

    ''' <summary>
    ''' Each of the three named shapes is optional and is skipped when absent. Every one that is
    ''' found gets 28-point white text.
    ''' </summary>
    Public Sub UpdateLoginSlide(ByVal CurSlide As PP.Slide)

        'get the wpad shape and update it with current webpad info
        Dim oShape As PP.Shape = GetShape(CurSlide, "TPResponseWare")
        If Not oShape Is Nothing Then
            If m_oResponseDevices.m_oWebPadHost IsNot Nothing Then
                ' The template's "{1}" placeholder is filled from one localized string with the
                ' server URL and from another with the session ID, joined by a line break.
                oShape.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Settings-WebvPadURL-Colon").ToString.Replace("{1}", m_oResponseDevices.m_oWebPadHost.ServerURL) & vbNewLine & DISPLAYTEXT.Item("Settings-SessionName-Colon").ToString.Replace("{1}", m_oResponseDevices.m_oWebPadHost.SessionID)
            Else
                oShape.TextFrame.TextRange.Text = DISPLAYTEXT.Item("NotConnected")
            End If
            oShape.TextFrame.TextRange.Font.Size = 28
            oShape.TextFrame.TextRange.Font.Color.RGB = RGB(255, 255, 255)
        End If

        'get the channels and update 
        oShape = GetShape(CurSlide, "TPChannel")
        If Not oShape Is Nothing Then
            ' When m_oGarmeNex holds any entries, the channel list comes from GetRFChannels;
            ' otherwise the localized "NA" text fills the same placeholder.
            If m_oResponseDevices.m_oGarmeNex.Count > 0 Then
                oShape.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Settings-Channels-Colon-Param").ToString.Replace("{1}", m_oResponseDevices.GetRFChannels)
            Else
                oShape.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Settings-Channels-Colon-Param").ToString.Replace("{1}", DISPLAYTEXT.Item("NA"))
            End If
            oShape.TextFrame.TextRange.Font.Size = 28
            oShape.TextFrame.TextRange.Font.Color.RGB = RGB(255, 255, 255)
        End If

        'get the vPad Shape 
        oShape = GetShape(CurSlide, "TPvPad")

        If Not oShape Is Nothing Then
            If m_oResponseDevices.m_oRDSettings.vPadEnabled Then
                ' The template takes three placeholders: host name, IP address and port.
                oShape.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Setup-Host-Port-Colon").ToString.Replace("{1}", m_oResponseDevices.LocalHostName).Replace("{2}", m_oResponseDevices.LocalHostIP).Replace("{3}", m_oResponseDevices.LocalHostPort)
            Else
                oShape.TextFrame.TextRange.Text = DISPLAYTEXT.Item("NotEnabled")
            End If
            oShape.TextFrame.TextRange.Font.Size = 28
            oShape.TextFrame.TextRange.Font.Color.RGB = RGB(255, 255, 255)

        End If
    End Sub

    ''' <summary>
    ''' Delegates straight to UpdateLoginSlide. The ByRef slide is never reassigned.
    ''' </summary>
    Private Sub PrepvPadLogIn(ByRef CurSlide As PP.Slide)
        UpdateLoginSlide(CurSlide)
    End Sub

#Region "Sub DeleteLastEvent"
    Public Sub DeleteLastEvent()
        ' Val reads the leading number of the version string. When it equals 10 the shape is
        ' neither deleted nor cleared, so the reference stays set.
        If m_oCurLastEvent IsNot Nothing AndAlso Val(PPApp.Version) <> 10 Then ' Not support in 2002 
            m_oCurLastEvent.Delete()
            m_oCurLastEvent = Nothing
        End If
    End Sub
#End Region

#Region "Sub DeleteBranchShape"
    Public Sub DeleteBranchShape()
        If m_oCurBranchShape IsNot Nothing Then
            ' The field is cleared right after deleting, so a second call cannot try to delete the
            ' same shape again.
            m_oCurBranchShape.Delete()
            m_oCurBranchShape = Nothing
        End If
    End Sub
#End Region


#End Region


End Module
End Namespace
