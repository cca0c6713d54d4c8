Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint

Namespace TurningPoint
Partial Public Class Charts2008

#Region "InsertChart -- If it's a Graphic chart then Update is not used"
    ''' <summary>
    ''' This inserts or refreshes the Excel chart "TPChart" next to the "TPAnswers" and "TPQuestion"
    ''' boxes. When AnswersChanged is False the call is treated as a first run: the old chart is
    ''' deleted, a new OLE chart is added and fully formatted. Otherwise the existing chart is
    ''' reused and only its fonts, heights and colours are adjusted.
    ''' </summary>
    Public Sub InsertChart(ByRef CurSlide As Slide, _
                                ByVal AnswersChanged As Boolean, _
                                ByVal ChartType As TPChartType, _
                                Optional ByVal bIsBullet As Boolean = False, _
                                Optional ByVal bFIB As Boolean = False, _
                                Optional ByVal bCAgain As Boolean = True)
        'First, let's keep the screen updating visible. This should provide the look the user is 
        'expecting. Problems can arise with wrong text being used over shapes / objects when charts
        'are being formatted and shapes are rendered in the normal view (which we cannot work around.

        'We will be adding a chart and format it.
        'Later we will determine if we update this chart (if its allready image or
        'we just created the template) or will we update if the chart is allready an object.
        'A. First Paragraphs are processed directly in the shape
        firstTime = False
        ' firstTime is a class field, not a local variable. It is set here on every call and read
        ' by the rest of this method.
        If Not AnswersChanged Then firstTime = True

        Dim HorzRectInd As Integer = 0
        Dim HorzRectVert As Integer = 0
        Dim bInsertChart As Boolean = True
        Dim n As Integer
        Dim oEffect As Effect
        Dim ppLeft As Integer
        Dim ppTop As Integer
        Dim ppHeight As Integer
        Dim ppWidth As Integer
        Dim oChartShape As PowerPoint.Shape
        Dim ChartEffect As PowerPoint.MsoAnimEffect

        'copy form variables to local chart object
        Dim EffectIndex As Integer = -1
        Dim bNewChart As Boolean = False
        Dim oChart As Excel.Chart
        Dim oWBk As Excel.Workbook
        Dim oWsht As Excel.Worksheet
        Dim sValues As Integer
        Dim sIndices As String
        Dim sColorCheck As String = ""      ' 2/11/08 - TP2008-1 - Used for correct/incorrect chart color checking.
        Dim sListSeparator As String = ""   ' 2/20/08 - TP2008-4 - Used for correct/incorrect chart color checking.
        Dim oColors As TPPresentationSettings.TPChartColors
        Dim oPowerPointEffect As PowerPoint.Effect
        Dim I As Integer

        'The index number of the series
        Dim oldAnswers As Integer

        'Are we updating, if yes which chart are we updating?
        If firstTime Then
            oldAnswers = 0
        Else
            Try
                ' A missing or non-numeric "oldNumAnswers" tag falls back to 0, the same as on a
                ' first run.
                oldAnswers = Integer.Parse(CurSlide.Shapes("TPAnswers").Tags.Item("oldNumAnswers"))
            Catch ex As Exception
                oldAnswers = 0
            End Try
        End If

        'How many answers do we deal with?
        Dim Ans As Integer
        Ans = CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1).Count

        'Take a look at the size of the presentation
        'Set the screen updating to false to avoid the screen flickering.

        'A.3 Okay, after this section we should be able to insert a well sized chart into the slide
        'A.3.1 Set the screen updating to true again since we have a correctly sized chart
        'A.4 Set the screen updating to false untill we have given the slide a good looking format
        Dim ActiveData As Boolean = True
        Dim ChartGap As Boolean = False

        Dim left As Double
        Dim right As Double
        Dim top As Double
        Dim bottom As Double

        'BEGIN try #1
        Try

            'Don't allow the view to be in Slide Sorter view 
            If (PPApp.ActiveWindow.ViewType = PowerPoint.PpViewType.ppViewSlideSorter) Then
                ' Shapes cannot be edited in Slide Sorter view, so the window is switched to
                ' Normal first.
                PPApp.ActiveWindow.ViewType() = PowerPoint.PpViewType.ppViewNormal
            End If

            'Clear out empty paragraphs if this is the FIRST_TIME only.
            If firstTime Then
                ClearEmptyParagraphs(CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1))
                Ans = CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1).Count
                If ChartType = TPChartType.Horizontal Then
                    CurSlide.Shapes("TPAnswers").Left() = 110
                End If
            End If

            ' If the slide has no "TPChart" shape, this throws into the Catch below. Every later
            ' step in this block is then skipped, including the Update type lookup and the
            ' animation capture.
            oChartShape = CurSlide.Shapes("TPChart")

            If ChartType <> TPChartType.Offset Then
                ' Every style except Offset pins the question box here. Offset moves it to top 0
                ' at 303 or 316.
                CurSlide.Shapes("TPQuestion").Top() = 21.625
                CurSlide.Shapes("TPQuestion").Left() = 36
            End If
            If firstTime Then
                If ChartType = TPChartType.Horizontal Then
                    ' Autosize is turned off so the fixed width and positions below are not
                    ' changed as the text reflows.
                    CurSlide.Shapes("TPAnswers").TextFrame.AutoSize = PpAutoSize.ppAutoSizeNone

                    Dim ptypeff As PowerPoint.ParagraphFormat
                    ptypeff = CurSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat
                    ptypeff.LineRuleWithin = True
                    ptypeff.SpaceWithin = 1
                    ptypeff.LineRuleBefore = True
                    ptypeff.SpaceBefore = 0.2
                    ptypeff.LineRuleAfter = False
                    ptypeff.SpaceAfter = 0
                    ptypeff = Nothing
                    Select Case Ans
                        Case 8
                            oChartShape.Height = 358
                        Case 9
                            oChartShape.Height = 351
                        Case 10
                            oChartShape.Height = 355
                    End Select
                    CurSlide.Shapes("TPAnswers").Width = 648
                    CurSlide.Shapes("TPAnswers").Left() = 110
                    CurSlide.Shapes("TPAnswers").Top() = 126

                    CurSlide.Shapes("TPAnswers").TextFrame.MarginTop = 3.6
                    CurSlide.Shapes("TPAnswers").TextFrame.MarginBottom = 3.6

                    If (Ans = 8) Or (Ans = 9) Then
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat.SpaceWithin = 0.9
                    ElseIf (Ans = 10) Then
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat.SpaceWithin = 0.8
                    End If

                    ' Up to 8 answers use 32-point text; 9 or more use 28.
                    If CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1).Count < 9 Then
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1).Font.Size = 32
                    Else
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1).Font.Size = 28
                    End If
                End If
            End If

            ' Update resolves the real style from the "ChartType" tag written at 493. ActiveData
            ' ends True when the Excel chart's current type does not match that stored style, or
            ' when the OLE object cannot be read. ActiveData then triggers the resize and
            ' repositioning below.
            If ChartType = TPChartType.Update Then
                ChartType = Val(oChartShape.Tags.Item("ChartType"))

                Try
                    oWBk = oChartShape.OLEFormat.Object
                    oChart = oWBk.ActiveChart
                    ' Each stored style maps to one Excel chart type: DisPie is 3D pie exploded,
                    ' Doughnut is doughnut, Horizontal is clustered bar, MMLine is line, Offset is
                    ' cylinder bar, Pie is 3D pie, RnkBubble is 3D bubble, RnkXOnly is 3D column,
                    ' and Vertical is cylinder column.
                    Select Case ChartType
                        Case TPChartType.DisPie
                            If oChart.ChartType <> Excel.XlChartType.xl3DPieExploded Then
                                ActiveData = True
                            Else
                                ActiveData = False
                            End If
                        Case TPChartType.Doughnut
                            If oChart.ChartType <> Excel.XlChartType.xlDoughnut Then
                                ActiveData = True
                            Else
                                ActiveData = False
                            End If
                        Case TPChartType.Horizontal
                            If oChart.ChartType <> Excel.XlChartType.xlBarClustered Then
                                ActiveData = True
                            Else
                                ActiveData = False
                            End If
                        Case TPChartType.MMLine
                            If oChart.ChartType <> Excel.XlChartType.xlLine Then
                                ActiveData = True
                            Else
                                ActiveData = False
                            End If
                        Case TPChartType.Offset
                            If oChart.ChartType <> Excel.XlChartType.xlCylinderBarClustered Then
                                ActiveData = True
                            Else
                                ActiveData = False
                            End If
                        Case TPChartType.Pie
                            If oChart.ChartType <> Excel.XlChartType.xl3DPie Then
                                ActiveData = True
                            Else
                                ActiveData = False
                            End If
                        Case TPChartType.RnkBubble
                            If oChart.ChartType <> Excel.XlChartType.xlBubble3DEffect Then
                                ActiveData = True
                            Else
                                ActiveData = False
                            End If
                        Case TPChartType.RnkXOnly
                            If oChart.ChartType <> Excel.XlChartType.xl3DColumn Then
                                ActiveData = True
                            Else
                                ActiveData = False
                            End If
                        Case TPChartType.Vertical
                            If oChart.ChartType <> Excel.XlChartType.xlCylinderColClustered Then
                                ActiveData = True
                            Else
                                ActiveData = False
                            End If
                    End Select
                    ppHeight = oChartShape.Height
                Catch ex As Exception
                    ActiveData = True
                End Try
            Else 'Keep all data
                bNewChart = True
                ' Pie-style charts get 60% of the slide height and other styles 75%. On a 540-high
                ' slide that is 324 or 405.
                If (ChartType = TPChartType.Pie) Or (ChartType = TPChartType.DisPie) Or (ChartType = TPChartType.Doughnut) Then
                    ppHeight = PPApp.ActivePresentation.PageSetup.SlideHeight * 0.6
                Else
                    ppHeight = PPApp.ActivePresentation.PageSetup.SlideHeight * 0.75
                End If
            End If



            'B.1 Get the position and size of the original shape
            ppWidth = oChartShape.Width
            ppLeft = oChartShape.Left
            ppTop = oChartShape.Top

            ' PowerPoint versions above 9 have a timeline, so the chart's position in the effect
            ' sequence is read from it.
            If Val(PPApp.Version) > 9 Then
                EffectIndex = m_oResponseReminders.GetEffectIndex(CurSlide.TimeLine, "TPChart")
            Else
                EffectIndex = oChartShape.AnimationSettings.AnimationOrder
            End If

            'this is enough for 2007
            oPowerPointEffect = CurSlide.TimeLine.MainSequence.FindFirstAnimationFor(CurSlide.Shapes("TPChart"))
            ChartEffect = oPowerPointEffect.EffectType

            'Keep the effect
            oPowerPointEffect.Delete()
            ' ChartGap turns True only after the old animation has been captured and removed. Any
            ' exception earlier in this block leaves it False, and then no effect is re-added at
            ' 915.
            ChartGap = True

        Catch ex As Exception
            'The object is no longer a text object and we
            'should stop working with the paragraphs
            If bFIB Then
                ' Only a fill-in-the-blank slide stops chart insertion when this block fails.
                bInsertChart = False
            End If
        End Try
        'END try #1

        ' If we're dealing with a horizontal chart, then we know we probably have a large list.
        ' Let's see if the text in the answer placeholder needs to be resized smaller since it
        ' may have grown larger than the original size set for it.
        If bInsertChart Then
            ' With more than 9 Horizontal answers, the text is capped at 28 points. DoEvents lets
            ' PowerPoint re-lay out the text before its sizes are read later.
            If Ans > 9 And ChartType = TPChartType.Horizontal Then
                'If any paragraph in the placeholder is larger than 28, then reset it.
                If CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size > 28 Then
                    CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 28
                End If
                System.Windows.Forms.Application.DoEvents()
            End If
        End If

        ' The Finally block runs whether the delete succeeds or not. So the insertion and layout
        ' below still happen when there was no old chart to delete.
        Try
            'Delete the Chart if this is the First Time
            If firstTime Then
                CurSlide.Shapes("TPChart").Delete()
            End If
            'A.1 First we will see if we can find a chart object that is correctly sized and positioned
        Catch ex22 As Exception
        Finally
            If bInsertChart Then
                'B Insert blank Excel Object
                Dim PPans As PowerPoint.Shape

                PPans = CurSlide.Shapes("TPAnswers")

                Select Case ChartType
                    Case TPChartType.Vertical, TPChartType.Pie, TPChartType.DisPie, TPChartType.Doughnut
                        If ActiveData And firstTime Then
                            PPans.Left = 36
                            PPans.Top = 126
                            ' The answer box fills the left half of the slide. On a 720-wide slide
                            ' that is 360 - 36 = 324 wide.
                            PPans.Width = PPApp.ActivePresentation.PageSetup.SlideWidth / 2 - CurSlide.Shapes("TPAnswers").Left
                        End If
                    Case TPChartType.Horizontal
                        ' INITIAL                                        comparable
                        ' Top = XXX 11 para = 139, 1-9 para = 126        X = ?, 1-9 para = 90
                        ' Left = 110                                     110
                        If ActiveData And firstTime Then
                            PPans.Left = 110
                            bInsertChart = False
                        Else
                            If PPans.Top <> 90 Or PPans.Left <> 110 Then bInsertChart = False
                        End If
                    Case TPChartType.Offset
                        CurSlide.Shapes("TPQuestion").Top() = 0
                        ' In the Offset layout the answer box starts at (110, 90) and fills the
                        ' rest of the slide except a 30-point right margin. On a 720 x 540 slide
                        ' that is 580 x 450.
                        PPans.Width = PPApp.ActivePresentation.PageSetup.SlideWidth - 140
                        PPans.Left = 110
                        PPans.Top = 90
                        PPans.Height = PPApp.ActivePresentation.PageSetup.SlideHeight - 90
                End Select

                PPans = Nothing
            Else
                If ChartType = TPChartType.Horizontal Then
                    HorzRectVert = CInt(CurSlide.Shapes("TPAnswers").Top - 90)
                    HorzRectInd = CInt(CurSlide.Shapes("TPAnswers").Height - (PPApp.ActivePresentation.PageSetup.SlideHeight - 90))
                ElseIf ChartType = TPChartType.Offset Then
                    CurSlide.Shapes("TPQuestion").Top() = 0
                    CurSlide.Shapes("TPAnswers").Width = PPApp.ActivePresentation.PageSetup.SlideWidth - 140
                    CurSlide.Shapes("TPAnswers").Left = 110
                    CurSlide.Shapes("TPAnswers").Top = 90
                    CurSlide.Shapes("TPAnswers").Height = PPApp.ActivePresentation.PageSetup.SlideHeight - 90
                End If
            End If

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'B.2.1 Decide on the size of the chart
            If ActiveData Then

                If (ChartType = TPChartType.Pie) Or (ChartType = TPChartType.DisPie) Or (ChartType = TPChartType.Doughnut) Then
                    ppHeight = PPApp.ActivePresentation.PageSetup.SlideHeight * 0.6
                Else
                    ppHeight = PPApp.ActivePresentation.PageSetup.SlideHeight * 0.75
                End If
                ppWidth = PPApp.ActivePresentation.PageSetup.SlideWidth / 2
                ppTop = PPApp.ActivePresentation.PageSetup.SlideHeight - (ppHeight + 5)
                ppLeft = PPApp.ActivePresentation.PageSetup.SlideWidth / 2 - 5
            End If

            ShowScreenUpdating = False

            If ChartType = TPChartType.Horizontal Then
                If firstTime Then
                    oChartShape = CurSlide.Shapes.AddOLEObject(0, 0, 400, 400, "Excel.Chart")
                End If
            ElseIf ChartType = TPChartType.Offset Then
                ' These are Offset layouts keyed on paragraph count. The answer font steps down
                ' from 32 (1-5 answers) to 28, 24, 20, 18 and 16 for 6-10. A count above 10
                ' matches no case, so the font and geometry are left unchanged.
                Select Case CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1).Count
                    Case 1
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 32
                        If Not firstTime Then
                            oChartShape.Left = 10
                            oChartShape.Width = 602.75
                            oChartShape.Height = 91.5
                            oChartShape.Top = 124.375
                        Else
                            left = 10
                            right = 602.75
                            top = 91.5
                            bottom = 124.275
                        End If
                    Case 2
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 32
                        If Not firstTime Then
                            oChartShape.Left = 10
                            oChartShape.Width = 602.75
                            oChartShape.Height = 186
                            oChartShape.Top = 103
                        Else
                            left = 10
                            right = 602.75
                            top = 186
                            bottom = 103
                        End If
                    Case 3
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 32
                        If Not firstTime Then
                            oChartShape.Left = 10
                            oChartShape.Width = 602.75
                            oChartShape.Height = 267.625
                            oChartShape.Top = 101.25
                        Else
                            left = 10
                            right = 602.75
                            top = 267.625
                            bottom = 101.25
                        End If
                    Case 4
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 32
                        If Not firstTime Then
                            oChartShape.Left = 10
                            oChartShape.Width = 602.75
                            oChartShape.Height = 353.875
                            oChartShape.Top = 93.125
                        Else
                            left = 10
                            right = 602.75
                            top = 353.875
                            bottom = 93.125
                        End If
                    Case 5
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 32
                        If Not firstTime Then
                            oChartShape.Left = 10
                            oChartShape.Width = 602.75
                            oChartShape.Height = 442.375
                            oChartShape.Top = 88.875
                        Else
                            left = 10
                            right = 602.75
                            top = 442.375
                            bottom = 88.875
                        End If
                    Case 6
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 28
                        If Not firstTime Then
                            oChartShape.Left = 10
                            oChartShape.Width = 647.75
                            oChartShape.Height = 467.875
                            oChartShape.Top = 82
                        Else
                            left = 10
                            right = 647.75
                            top = 467.875
                            bottom = 82
                        End If
                    Case 7
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 24
                        If Not firstTime Then
                            oChartShape.Left = 10
                            oChartShape.Width = 602.75
                            oChartShape.Height = 470.125
                            oChartShape.Top = 74
                        Else
                            left = 10
                            right = 602.75
                            top = 470.125
                            bottom = 74
                        End If
                    Case 8
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 20
                        If Not firstTime Then
                            oChartShape.Left = 10
                            oChartShape.Width = 647.75
                            oChartShape.Height = 440.125
                            oChartShape.Top = 80
                        Else
                            left = 10
                            right = 647.75
                            top = 440.125
                            bottom = 80
                        End If
                    Case 9
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 18
                        If Not firstTime Then
                            oChartShape.Left = 10
                            oChartShape.Width = 602.75
                            oChartShape.Height = 446.875
                            oChartShape.Top = 77
                        Else
                            left = 10
                            right = 602.75
                            top = 446.875
                            bottom = 77
                        End If
                    Case 10
                        CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 16
                        If Not firstTime Then
                            oChartShape.Left = 10
                            oChartShape.Width = 602.75
                            oChartShape.Height = 440.875
                            oChartShape.Top = 80
                        Else
                            left = 10
                            right = 602.75
                            top = 440.875
                            bottom = 80
                        End If
                End Select

                ' The answer box height is 73% of the slide height, for example 394.2 on a
                ' 540-high slide. This overrides the height set at 307 or 320.
                CurSlide.Shapes("TPAnswers").Height = PPApp.ActivePresentation.PageSetup.SlideHeight * 0.73
                If firstTime Then
                    oChartShape = CurSlide.Shapes.AddOLEObject(0, 0, 400, 400, "Excel.Chart")
                End If
            Else
                If firstTime Then
                    ' 11/10/09 - Default to a chart size of 350w x 400h to match Powerpoint 2003-2007
                    '    regardless if it's Powerpoint 2010 or Powerpoint 2013.
                    '    Otherwise leave it alone and let the user manipulate it as they see fit.
                    '    This also prevents the aspect ratio issue from getting impacted by this.
                    oChartShape = CurSlide.Shapes.AddOLEObject(350, 125, 350, 400, "Excel.Chart")
                End If
            End If
            oChartShape.Name = "TPChart"

            oChartShape.Tags.Add("ChartType", ChartType)
            'Format the OLE object to enable the Chart formatting


        End Try

        'At this point we know that we have a chart or we need to make a new chart
        oWBk = oChartShape.OLEFormat.Object
        oChart = oWBk.ActiveChart

        'Clear the chart sheet
        'First we have the page we want to work with
        oWsht = oWBk.Worksheets(1)

        'Then we clear the cells on that sheet
        oWsht.Cells.ClearContents()

        'First let us just add the heading of the chart
        If firstTime Then
            ' A single space keeps B1 non-empty. Later runs restore it only when it has been
            ' emptied.
            oWsht.Cells(1, 2).value = " " ' Empty heading
        Else
            If CType(oWsht.Cells(1, 2), Object).value = Nothing Then
                oWsht.Cells(1, 2).value = " "
            End If
        End If

        '' Now let's add in the list of answers to the chart
        ' We are being limited in height / line spacing.  Let's do this until we can solve the height reading from the shape issue
        If Ans > 10 Then
            Ans = 10
        End If
        SetBullets(CurSlide, oChart, Ans, True, False)
        '' Add the values
        If firstTime Then
            ' On the first run the default value format is written to the slide, unless the slide
            ' already has one. Later runs prefer the slide's tag, so a per-slide format survives
            ' changes to the presentation default.
            oWsht.Range("B2:K11").NumberFormat = m_oSettings.PresentationSettings.ChartValueFormat
            If (CurSlide.Tags("ValueFormat") = "") Then
                CurSlide.Tags.Add("ValueFormat", m_oSettings.PresentationSettings.ChartValueFormat)
            End If
        Else
            If (CurSlide.Tags("ValueFormat") <> "") Then
                oWsht.Range("B2:K11").NumberFormat = CurSlide.Tags("ValueFormat")
            Else
                oWsht.Range("B2:K11").NumberFormat = m_oSettings.PresentationSettings.ChartValueFormat
            End If
        End If
        Try
            'Set the source data
            ' 4/26/07 - It is not trivial to add more answers to an existing chart so,
            '   if the number of answers has changed, then we need to redraw the chart,
            '   ie. delete the chart placeholder and start over.
            Select Case Ans
                Case 1
                    oChart.SetSourceData(oWsht.Range("A1", "B2"))
                Case 2
                    oChart.SetSourceData(oWsht.Range("A1", "B3"))
                Case 3
                    oChart.SetSourceData(oWsht.Range("A1", "B4"))
                Case 4
                    oChart.SetSourceData(oWsht.Range("A1", "B5"))
                Case 5
                    oChart.SetSourceData(oWsht.Range("A1", "B6"))
                Case 6
                    oChart.SetSourceData(oWsht.Range("A1", "B7"))
                Case 7
                    oChart.SetSourceData(oWsht.Range("A1", "B8"))
                Case 8
                    oChart.SetSourceData(oWsht.Range("A1", "B9"))
                Case 9
                    oChart.SetSourceData(oWsht.Range("A1", "B10"))
                Case 10
                    oChart.SetSourceData(oWsht.Range("A1", "B11"))
            End Select
            oChart.Refresh()
        Catch ex As Exception
            'Rename the topic -- no need to view a visual basic error message
        End Try
        'Set the current Excel sheet to null
        ReleaseCOMObjects(oWsht)

        ReleaseCOMObjects(oWBk)
        With oChart
            ' With VaryByCategories on, each point of the single series gets its own colour
            ' instead of one colour for the whole series.
            .DisplayBlanksAs = Excel.XlDisplayBlanksAs.xlInterpolated
            .ChartGroups(1).VaryByCategories = True
        End With

        'Continue with the chart formating
        'Get the number of Data Series
        sValues = oChart.SeriesCollection.Count

        Try
            If oChart.HasLegend Then
                If AnswersChanged Then FormatLegEntryLength(oChartShape, oChart)
            End If
        Catch ex As Exception

        End Try

        ' Only a first run calls the full per-style formatting routines. Later runs resize the
        ' fonts and heights in place.
        If firstTime Then
            Select Case ChartType
                Case TPChartType.Vertical
                    FormatVertical(CurSlide, oChart, Ans, bIsBullet, bInsertChart)
                Case TPChartType.Doughnut
                    FormatDoughnut(CurSlide, oChart, Ans, ChartType, AnswersChanged, bInsertChart)
                Case TPChartType.Pie, TPChartType.DisPie
                    FormatPie(CurSlide, oChart, Ans, ChartType, AnswersChanged, bInsertChart)
                Case TPChartType.Horizontal
                    FormatHorizontal(CurSlide, oChart, Ans, AnswersChanged, bInsertChart)
                Case TPChartType.Offset
                    FormatOffSet(CurSlide, oChart, Ans, bInsertChart)
                Case Else

            End Select
        Else
            Select Case ChartType
                Case TPChartType.Vertical
                    If Ans < 8 Then
                        oChart.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).TickLabels.Font.Size = 12
                    Else
                        oChart.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary).TickLabels.Font.Size = 10
                    End If

                    ' The label font is estimated from the plot width as a quarter of each
                    ' answer's slot. For example, a width of 400 with 5 answers gives 400 / 10 / 2
                    ' = 20, and GetClosestFont(20) returns the final size. CInt rounds halves to
                    ' even.
                    Dim TempFontSize As Integer = GetClosestFont(CInt(oChart.PlotArea.Width / (2 * Ans) / 2))
                    'Format the labels to an object
                    If Ans > oldAnswers Then
                        For I = Math.Max(oldAnswers, 1) To Ans
                            oChart.SeriesCollection(1).Points(I).HasDataLabel = True
                        Next I
                    End If

                    Dim ChartSeries As Excel.Series
                    For Each ChartSeries In oChart.SeriesCollection()
                        For Each ChartPoint As Excel.Point In ChartSeries.Points()
                            If ChartPoint.HasDataLabel Then
                                ChartPoint.HasDataLabel = True
                                ChartPoint.DataLabel.Font.Size = TempFontSize
                                ChartPoint.DataLabel.NumberFormat = "@" 'Let's use text formatting instead of "general" or "0%"
                                ChartPoint.DataLabel.NumberFormat = "0%"
                            End If
                        Next ChartPoint
                    Next ChartSeries
                    ReleaseCOMObjects(ChartSeries)
                Case TPChartType.Doughnut
                    For I = 1 To sValues
                        If (oChart.SeriesCollection(I).hasdatalabels = True) Then
                            Select Case Ans
                                Case 1, 2, 3, 4
                                    oChart.SeriesCollection(I).datalabels.font.size = 24
                                Case 5, 6
                                    oChart.SeriesCollection(I).datalabels.font.size = 19
                                Case Else
                                    oChart.SeriesCollection(I).datalabels.font.size = 16
                            End Select
                        End If
                    Next I
                Case TPChartType.Pie, TPChartType.DisPie
                    'If we add an answer, then add the value for the new answer
                    If Ans > oldAnswers Then
                        For I = Math.Max(oldAnswers, 1) To Ans
                            oChart.SeriesCollection(1).Points(I).HasDataLabel = True
                        Next I
                    End If
                    For I = 1 To sValues
                        If (oChart.SeriesCollection(I).hasdatalabels = True) Then
                            Select Case Ans
                                Case 1, 2, 3, 4, 5
                                    oChart.SeriesCollection(I).datalabels.font.size = 24
                                Case 6
                                    oChart.SeriesCollection(I).datalabels.font.size = 22
                                Case 7, 8
                                    oChart.SeriesCollection(I).datalabels.font.size = 16
                                Case Else
                                    oChart.SeriesCollection(I).datalabels.font.size = 12
                            End Select
                        End If
                    Next I
                Case TPChartType.Horizontal
                    oChartShape.Left = CurSlide.Shapes("TPAnswers").Left - 70
                    oChartShape.Top = CurSlide.Shapes("TPAnswers").Top - 45

                    ' This uses the same width-based font estimate as the Vertical case.
                    Dim TempFontSize As Integer = GetClosestFont(CInt(oChart.PlotArea.Width / (2 * Ans) / 2))
                    'Format the labels to an object

                    Dim ChartSeries As Excel.Series
                    For Each ChartSeries In oChart.SeriesCollection()
                        If ChartSeries.HasDataLabels Then
                            ChartSeries.DataLabels().font.size = TempFontSize
                        End If
                    Next ChartSeries
                    ReleaseCOMObjects(ChartSeries)

                    'Format Horizontal Chart Size
                    Dim totalcapheight As Double = 0

                    ' The chart height follows the answer text. It is the BoundHeight returned for
                    ' Paragraphs(0) plus a constant for each answer count. For example, 4 answers
                    ' with a bound height of 200 give 200 + 61.66 + 1.84 = 263.5.
                    totalcapheight = CurSlide.Shapes("TPAnswers").TextFrame2.TextRange.Paragraphs(0).BoundHeight

                    'Select case for number of paragraphs, set new height
                    Select Case Ans
                        Case 1
                            oChartShape.Height = totalcapheight + 61.12 + 10.48
                        Case 2
                            oChartShape.Height = totalcapheight + 61.52 + 4
                        Case 3
                            oChartShape.Height = totalcapheight + 60.63 + 8.81
                        Case 4
                            oChartShape.Height = totalcapheight + 61.66 + 1.84
                        Case 5
                            oChartShape.Height = totalcapheight + 61.46 + 5.82
                        Case 6
                            oChartShape.Height = totalcapheight + 62.69 + (-1.48)
                        Case 7
                            oChartShape.Height = totalcapheight + 61.43 + 3.69
                        Case 8
                            oChartShape.Height = totalcapheight + 60 + 4.76
                        Case 9
                            oChartShape.Height = totalcapheight + 63.68 + (-1.24)
                        Case 10
                            oChartShape.Height = totalcapheight + 63 + 0.04
                    End Select

                    oChart.Refresh()
                Case TPChartType.Offset
                    Dim TempFontSize As Integer = GetClosestFont(CInt(oChart.PlotArea.Width / (2 * Ans) / 2))
                    'Format the labels to an object

                    Dim ChartSeries As Excel.Series
                    For Each ChartSeries In oChart.SeriesCollection()
                        ChartSeries.DataLabels().AutoScaleFont = False
                        ' Offset labels are 1.5 times the base estimate and then snapped again.
                        ' For example, a base of 20 gives GetClosestFont(30).
                        ChartSeries.DataLabels().font.size = GetClosestFont(CInt(TempFontSize * 1.5)) 'Maintain consistency between charts
                    Next ChartSeries
                    ReleaseCOMObjects(ChartSeries)
                    'Setting the area of the chart
                    oChartShape.Left = CurSlide.Shapes("TPAnswers").Left - 70
                    oChartShape.Top = CurSlide.Shapes("TPAnswers").Top + 10

                    Select Case Ans
                        Case 1
                            oChartShape.Height = 175
                        Case 2
                            oChartShape.Height = 190
                        Case 3
                            oChartShape.Height = 260
                        Case 4
                            oChartShape.Height = 340
                        Case 5
                            oChartShape.Height = 420
                        Case 6
                            oChartShape.Height = 440
                        Case 7
                            oChartShape.Height = 440
                        Case 8
                            oChartShape.Height = 420
                        Case 9
                            oChartShape.Height = 410
                        Case 10
                            oChartShape.Height = 410
                    End Select
                Case Else

            End Select
        End If

        'Perhaps the first question to ask -- is this chart an object or an image or
        'just an empty shape that is waiting for the template to be added?
        If ChartType = TPChartType.Offset Or ChartType = TPChartType.Horizontal Then
            ' The aspect ratio is unlocked before the first-run height tables at 796 and 822. That
            ' lets their fixed heights apply without the width scaling along with them.
            oChartShape.LockAspectRatio = MsoTriState.msoFalse
        End If
        'Remove any checks or Xs that are in the slide object
        n = CurSlide.Shapes.Count
        While (n > 0)
            If CurSlide.Shapes(n).Tags("CorShape") = "True" Then
                Dim shType As CAnsIndicator.CAIndicator

                Try
                    shType = CType(CurSlide.Shapes(n).Tags("ShapeType"), CAnsIndicator.CAIndicator)
                Catch ex As Exception
                    ' An empty or non-numeric ShapeType tag cannot convert to the enum, so a check
                    ' mark is used instead.
                    shType = CAnsIndicator.CAIndicator.CheckMark
                End Try

                m_oCAIndicators.AddIndicator(CurSlide, shType, "", False)
                Exit While
            End If
            n = n - 1
        End While

        ' A slide tag, when present, overrides the presentation default for both the colour mode
        ' and the colour indices.
        If CurSlide.Tags("ChartColors") <> "" Then
            oColors = Val(CurSlide.Tags("ChartColors"))
        Else
            oColors = m_oSettings.PresentationSettings.ChartColors
        End If

        If CurSlide.Tags("ChartColorIndices") <> "" Then
            sIndices = CurSlide.Tags("ChartColorIndices")
        Else
            sIndices = m_oSettings.ChartColorIndices
        End If

        If firstTime Then
            If ChartType = TPChartType.Vertical Then
                oChart.PlotArea.Height = oChart.PlotArea.Height - 50
                oChart.PlotArea.Top = oChart.PlotArea.Top + 50
            ElseIf ChartType = TPChartType.Horizontal Then
                oChartShape.Left = CurSlide.Shapes("TPAnswers").Left - 70
                oChartShape.Top = CurSlide.Shapes("TPAnswers").Top - 45
                Select Case Ans
                    Case 1
                        oChartShape.Height = 110
                    Case 2
                        oChartShape.Height = 150
                    Case 3
                        oChartShape.Height = 200
                    Case 4
                        oChartShape.Height = 240
                    Case 5
                        oChartShape.Height = 290
                    Case 6
                        oChartShape.Height = 330
                    Case 7
                        oChartShape.Height = 380
                    Case 8
                        oChartShape.Height = 395
                    Case 9
                        oChartShape.Height = 400
                    Case 10
                        oChartShape.Height = 400
                End Select
            ElseIf ChartType = TPChartType.Offset Then
                oChartShape.Left = CurSlide.Shapes("TPAnswers").Left - 70
                oChartShape.Top = CurSlide.Shapes("TPAnswers").Top + 10

                Select Case Ans
                    Case 1
                        oChartShape.Height = 175
                    Case 2
                        oChartShape.Height = 190
                    Case 3
                        oChartShape.Height = 260
                    Case 4
                        oChartShape.Height = 340
                    Case 5
                        oChartShape.Height = 420
                    Case 6
                        oChartShape.Height = 440
                    Case 7
                        oChartShape.Height = 440
                    Case 8
                        oChartShape.Height = 420
                    Case 9
                        oChartShape.Height = 410
                    Case 10
                        oChartShape.Height = 410
                End Select
            End If
        End If
        'End of the Polish part

        'Set the chart colors
        Try
            ' The colour scheme mode ignores stored indices. With more than five answers, a
            ' Horizontal chart also has its sixth bar set to scheme colour 10. Any error in
            ' colouring is ignored, and the chart keeps its current colours.
            If oColors = TPPresentationSettings.TPChartColors.ColorScheme Then
                sIndices = ""
                SetChartColors(oChart, ChartType, sIndices, oldAnswers)
                If ChartType = TPChartType.Horizontal And Ans > 5 Then

                    'Fix Horizontal Chart Bar Color:  
                    oChart.SeriesCollection(1).Points(6).Fill.ForeColor.SchemeColor = 10
                End If

            ElseIf oColors = TPPresentationSettings.TPChartColors.UserDefined Then
                SetChartColors(oChart, ChartType, sIndices, oldAnswers)
            Else
                If oColors = TPPresentationSettings.TPChartColors.CorrectIncorrect Then
                    SetCorrectPoints(oChart, CurSlide.Tags("Values"), ChartType, sIndices, oldAnswers)
                End If
            End If

        Catch ex As Exception

        End Try

        'Change the se order based on the answer order
        CurSlide.Shapes("TPAnswers").ZOrder(MsoZOrderCmd.msoBringToFront)

        'Formatting a Doughnut graphic is a special issue
        'This needs to be moved up to a more precise place
        Dim holdheight As Double = 0

        If ChartType = TPChartType.Doughnut Then

            'Change the format to equal no room left over
            'First adjust the doughn
            holdheight = CurSlide.Shapes("TPChart").Top + CurSlide.Shapes("TPChart").Height - PPApp.ActivePresentation.PageSetup.SlideHeight
            If holdheight > 10 AndAlso CurSlide.Shapes("TPChart").Height > 350 Then
                CurSlide.Shapes("TPChart").Top = CurSlide.Shapes("TPChart").Top - (holdheight / 2)
            Else
                CurSlide.Shapes("TPChart").Top = CurSlide.Shapes("TPChart").Top - (holdheight)
            End If
        End If

        Try
            If oChart.HasLegend Then
                ' Legend entries are fitted again for new charts, now that the size is final.
                ' Errors are ignored.
                If bNewChart Then FormatLegEntryLength(oChartShape, oChart)
            End If
        Catch ex As Exception

        End Try

        'Format the scaling axis for the new graphs
        If oChart.ChartType = Excel.XlChartType.xlCylinderColClustered Or oChart.ChartType = Excel.XlChartType.xlBarClustered _
        Or oChart.ChartType = Excel.XlChartType.xlCylinderBarClustered Then
            If Not m_oSettings.PresentationSettings.ChartScale Then
                oChart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).maximumscaleisauto = False
                oChart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).maximumscale = 1
                oChart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).minimumscaleisauto = False
                oChart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).minimumscale = 0
            Else
                oChart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).maximumscaleisauto = True
                oChart.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).minimumscaleisauto = True
            End If
        End If

        'Time to add in the effect
        If ChartGap Then
            oEffect = CurSlide.TimeLine.MainSequence.AddEffect(CurSlide.Shapes("TPChart"), ChartEffect, PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone)
        End If
        If EffectIndex > -1 Then
            oEffect.MoveTo(EffectIndex)
        End If

        'Off to do the CleanUp

        'Nothing will format a chart properly unless we force the entire update
        oChart.Activate()
        oChart.Refresh()

        'Then we have clean up
        ReleaseCOMObjects(oChart)

        ReleaseCOMObjects(oWBk)
        ReleaseCOMObjects(oChartShape)

        'Add the old number of answers to this chart if it was not there
        Try
            CurSlide.Shapes("TPAnswers").Tags.Add("oldNumAnswers", Ans)
        Catch ex As Exception

        End Try


        'Clear the info from the clipboard (we do not need these extra clips to remain
        'on the users clipboard
        Try
            System.Windows.Forms.Clipboard.SetDataObject("")
        Catch ex2 As Exception

        End Try

        ' The chart is made visible and screen updating restored as the last steps, after all
        ' sizing is done.
        CurSlide.Shapes("TPChart").Visible = MsoTriState.msoTrue
        ShowScreenUpdating = True
    End Sub

#End Region

End Class
End Namespace
