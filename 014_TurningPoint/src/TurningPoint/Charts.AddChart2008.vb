' Adds a hidden chart shape to a slide and hands it back through oShape, named "TPChart" and
' tagged with its chart type. Horizontal and Offset charts are embedded Excel chart OLE objects,
' placed against the "TPAnswers" text shape by its paragraph count. The listed column, pie,
' doughnut and bar types embed a bitmap from the configured FusionCharts folder. Any other type
' gets an Excel chart OLE object. Those last two groups are sized from the slide's page setup, and
' only when bNewChartType is True. Horizontal and Offset need a shape named "TPAnswers" on
' CurSlide.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Interop.Graph
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core

Imports System.Runtime.InteropServices
Imports TurningPoint.FilterList
Imports TurningPoint.GroupAndSubgroups
Namespace TurningPoint
Partial Public Class Charts

    ''' <summary>
    ''' CurSlide is only read and has shapes added to it. oShape is overwritten with the new shape
    ''' on every path, so the caller's reference is replaced rather than reused.
    ''' </summary>
    Sub AddChart2008(ByRef CurSlide As PowerPoint.Slide, ByRef oShape As PowerPoint.Shape, ByVal ChartType As TPChartType, ByVal iNumAnswers As Integer, _
                           ByVal bNewChartType As Boolean, ByVal bmvst As Boolean)

        Dim ChartWidth As Integer
        Dim ChartHeight As Integer
        Dim iChartLeft As Integer
        Dim j As Integer
        ' Declared as Integer, so each sum of it and a Single BoundHeight is rounded to a whole
        ' point before the next paragraph is added.
        Dim fTotalHeight As Integer
        Dim iChartTop As Integer
        Dim iChartHeight As Integer
        Dim iAnswerCount As Integer
        Dim iOleChartTop As Integer
        Dim iOleChartLeft As Integer
        Dim dChartLeft As Double
        Dim dChartTop As Double
        Dim dChartWidth As Double
        Dim dChartHeight As Double

        ' When bNewChartType is False, ChartWidth, ChartHeight, iChartTop and iChartLeft keep
        ' their default of zero. The picture and default branches then create a zero-sized shape
        ' at 0,0.
        If bNewChartType = True Then
            If ChartType = TPChartType.Pie Or ChartType = TPChartType.DisPie Or ChartType = TPChartType.Doughnut Then
                ' Pie-like charts get 60% of the slide height and all others 75%. On a
                ' 540-point-high slide that is 324 or 405 points.
                ChartHeight = PPApp.ActivePresentation.PageSetup.SlideHeight * 0.6
            Else
                ChartHeight = PPApp.ActivePresentation.PageSetup.SlideHeight * 0.75
            End If
            ChartWidth = PPApp.ActivePresentation.PageSetup.SlideWidth / 2
            ' The chart sits 5 points above the bottom edge. For a 405-point chart on a 540-point
            ' slide the top is 540 - 410 = 130.
            iChartTop = PPApp.ActivePresentation.PageSetup.SlideHeight - (ChartHeight + 5)
            ' The chart occupies the right half, starting 5 points left of centre. A
            ' 720-point-wide slide gives width 360 and left 355.
            iChartLeft = PPApp.ActivePresentation.PageSetup.SlideWidth / 2 - 5
        End If

        ' Horizontal charts line up with the answer text. They start at the text box's top and are
        ' offset by tuned amounts that depend on the paragraph count.
        If ChartType = TPChartType.Horizontal Then
            iOleChartTop = CurSlide.Shapes("TPAnswers").Top
            iAnswerCount = CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs.Count
            iAnswerCount = iAnswerCount - 1
            'get total height of answer text : 
            fTotalHeight = 0
            ' Adds up the bound heights of all answer paragraphs. Later steps use this total to
            ' scale the chart height or shift its top.
            For j = 1 To CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs.Count
                fTotalHeight = fTotalHeight + CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(j, -1).BoundHeight
            Next j
            ' With bmvst set and more than one paragraph, the top first drops by a quarter of the
            ' total text height, then by a per-count amount. For 4 paragraphs totalling 160 points
            ' that is 40 + 4 = 44 points lower.
            If (bmvst = True) Then
                If CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs.Count <> 1 Then

                    iOleChartTop = iOleChartTop + (fTotalHeight / 4)
                End If
                ' Counts above 10 get no per-count shift here.
                Select Case CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs.Count
                    Case 1
                        iOleChartTop = iOleChartTop + 6
                    Case 2
                        iOleChartTop = iOleChartTop - 1
                    Case 3
                        iOleChartTop = iOleChartTop + 2
                    Case 4
                        iOleChartTop = iOleChartTop + 4
                    Case 5
                        iOleChartTop = iOleChartTop + 5
                    Case 6
                        iOleChartTop = iOleChartTop + 7
                    Case 7
                        iOleChartTop = iOleChartTop + 8
                    Case 8
                        iOleChartTop = iOleChartTop + 10
                    Case 9
                        iOleChartTop = iOleChartTop + 12
                    Case 10
                        iOleChartTop = iOleChartTop + 10
                End Select
            End If

            'average height of answer:
            iChartHeight = CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(1, -1).BoundHeight
            ' The chart starts 100 points left of the answer box. It is clamped to 0 only in the
            ' non-bmvst path, so with bmvst set a negative left can pass through.
            iOleChartLeft = (CurSlide.Shapes("TPAnswers").Left - 100)
            ' Without bmvst, the height becomes a fraction of the total text height that shrinks
            ' as answers increase. With bmvst, or with more than 10 paragraphs, it stays at the
            ' first paragraph's height.
            If bmvst = False Then
                If iOleChartLeft < 0 Then
                    iOleChartLeft = 0
                End If

                Select Case CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs.Count
                    Case 1
                        ' Val reads the leading number of the PowerPoint version string. Versions
                        ' above 11 choose the first factor, although in this case both factors are
                        ' 1.9.
                        If Val(PPApp.Version) > 11 Then
                            iChartHeight = (fTotalHeight * 1.9)
                        Else
                            iChartHeight = (fTotalHeight * 1.9)
                        End If

                        ' Here the version threshold is 9, not 11. Newer versions move the chart
                        ' 14 points down and older ones 10 points up.
                        If Val(PPApp.Version) > 9 Then
                            iOleChartTop = iOleChartTop + 14
                        Else
                            iOleChartTop = iOleChartTop - 10
                        End If
                    Case 2
                        If Val(PPApp.Version) > 11 Then
                            ' For two paragraphs totalling 100 points on a version above 11, the
                            ' height is 94 and the top moves up by 12.
                            iChartHeight = (fTotalHeight * 0.94)
                        Else
                            iChartHeight = fTotalHeight
                        End If
                        iOleChartTop = iOleChartTop - 12
                    Case 3
                        If Val(PPApp.Version) > 11 Then
                            iChartHeight = (fTotalHeight * 0.76)
                        Else
                            iChartHeight = (fTotalHeight * 0.81)
                        End If
                        iOleChartTop = iOleChartTop - 14
                    Case 4
                        If Val(PPApp.Version) > 11 Then
                            iChartHeight = (fTotalHeight * 0.67)
                        Else
                            iChartHeight = (fTotalHeight * 0.73)
                        End If
                        iOleChartTop = iOleChartTop - 11
                    Case 5
                        If Val(PPApp.Version) > 11 Then
                            iChartHeight = (fTotalHeight * 0.63)
                        Else
                            iChartHeight = (fTotalHeight * 0.68)
                        End If
                        iOleChartTop = iOleChartTop - 10
                    Case 6
                        If Val(PPApp.Version) > 11 Then
                            iChartHeight = (fTotalHeight * 0.61)
                        Else
                            iChartHeight = (fTotalHeight * 0.65)
                        End If
                        iOleChartTop = iOleChartTop - 10
                    Case 7
                        If Val(PPApp.Version) > 11 Then
                            iChartHeight = (fTotalHeight * 0.59)
                        Else
                            iChartHeight = (fTotalHeight * 0.64)
                        End If
                        iOleChartTop = iOleChartTop - 9
                    Case 8
                        If Val(PPApp.Version) > 11 Then
                            iChartHeight = (fTotalHeight * 0.58)
                        Else
                            iChartHeight = (fTotalHeight * 0.62)
                        End If
                        iOleChartTop = iOleChartTop - 8
                    Case 9
                        If Val(PPApp.Version) > 11 Then
                            iChartHeight = (fTotalHeight * 0.56)
                        Else
                            iChartHeight = (fTotalHeight * 0.61)
                        End If
                        iOleChartTop = iOleChartTop - 6
                    Case 10
                        If Val(PPApp.Version) > 11 Then
                            iChartHeight = (fTotalHeight * 0.565)
                        Else
                            iChartHeight = (fTotalHeight * 0.6)
                        End If
                        iOleChartTop = iOleChartTop - 8
                End Select
            End If
            ' Both branches make the same call. The chart spans the full slide width from
            ' iOleChartLeft. The last argument is DisplayAsIcon, which is off.
            If Val(PPApp.Version) > 11 Then
                oShape = CurSlide.Shapes.AddOLEObject(iOleChartLeft, iOleChartTop, PPApp.ActivePresentation.PageSetup.SlideWidth, iChartHeight, "Excel.Chart", , MsoTriState.msoFalse)
            Else
                oShape = CurSlide.Shapes.AddOLEObject(iOleChartLeft, iOleChartTop, PPApp.ActivePresentation.PageSetup.SlideWidth, iChartHeight, "Excel.Chart", , MsoTriState.msoFalse)
            End If
            ' The chart is created hidden, and nothing in this method makes it visible.
            oShape.Visible = MsoTriState.msoFalse
        ElseIf ChartType = TPChartType.Offset Then

            ' Offset charts use a fixed layout in points for each answer count from 1 to 10. The
            ' answer text font shrinks from 32 at five or fewer answers down to 16 at ten. Any
            ' other count leaves the font unchanged and all four dimensions at zero.
            Select Case CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs.Count
                Case 1
                    CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 32
                    dChartLeft = 10
                    dChartWidth = 602.75
                    dChartHeight = 91.5
                    dChartTop = 124.275

                Case 2
                    CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 32
                    dChartLeft = 10
                    dChartWidth = 602.75
                    dChartHeight = 186
                    dChartTop = 103
                Case 3
                    CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 32
                    dChartLeft = 10
                    dChartWidth = 602.75
                    dChartHeight = 267.625
                    dChartTop = 101.25
                Case 4
                    CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 32
                    dChartLeft = 10
                    dChartWidth = 602.75
                    dChartHeight = 353.875
                    dChartTop = 93.125
                Case 5
                    CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 32
                    dChartLeft = 10
                    dChartWidth = 602.75
                    dChartHeight = 442.375
                    dChartTop = 88.875
                Case 6
                    CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 28
                    dChartLeft = 10
                    ' Counts 6 and 8 use a wider 647.75-point chart; every other count uses
                    ' 602.75.
                    dChartWidth = 647.75
                    dChartHeight = 467.875
                    dChartTop = 82
                Case 7
                    CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 24
                    dChartLeft = 10
                    dChartWidth = 602.75
                    dChartHeight = 470.125
                    dChartTop = 74
                Case 8
                    CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 20
                    dChartLeft = 10
                    dChartWidth = 647.75
                    dChartHeight = 440.125
                    dChartTop = 80
                Case 9
                    CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 18
                    dChartLeft = 10
                    dChartWidth = 602.75
                    dChartHeight = 446.875
                    dChartTop = 77
                Case 10
                    CurSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Size = 16
                    dChartLeft = 10
                    dChartWidth = 602.75
                    dChartHeight = 440.875
                    dChartTop = 80
            End Select
            ' The answer box height is set to 73% of the slide height whatever the count, for
            ' example 394.2 points on a 540-point slide.
            CurSlide.Shapes("TPAnswers").Height = PPApp.ActivePresentation.PageSetup.SlideHeight * 0.73
            oShape = CurSlide.Shapes.AddOLEObject(dChartLeft, dChartTop, dChartWidth, dChartHeight, "Excel.Chart", , MsoTriState.msoFalse)
            oShape.Visible = MsoTriState.msoFalse
        ElseIf ChartType = TPChartType.ThreeDColumn Then
            ' LinkToFile is off and SaveWithDocument is on, so the bitmap is embedded in the
            ' presentation. The file name is appended to the configured folder with a backslash.
            oShape = CurSlide.Shapes.AddPicture(m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) & "\3DColumn.bmp", MsoTriState.msoFalse, MsoTriState.msoTrue, iChartLeft, iChartTop, ChartWidth, ChartHeight)
            oShape.Visible = MsoTriState.msoFalse
        ElseIf ChartType = TPChartType.TwoDColumn Then
            oShape = CurSlide.Shapes.AddPicture(m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) & "\2DColumn.bmp", MsoTriState.msoFalse, MsoTriState.msoTrue, iChartLeft, iChartTop, ChartWidth, ChartHeight)
            oShape.Visible = MsoTriState.msoFalse
        ElseIf ChartType = TPChartType.ThreeDPie Then
            oShape = CurSlide.Shapes.AddPicture(m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) & "\3DPie.bmp", MsoTriState.msoFalse, MsoTriState.msoTrue, iChartLeft, iChartTop, ChartWidth, ChartHeight)
            oShape.Visible = MsoTriState.msoFalse
        ElseIf ChartType = TPChartType.TwoDPie Then
            oShape = CurSlide.Shapes.AddPicture(m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) & "\2DPie.bmp", MsoTriState.msoFalse, MsoTriState.msoTrue, iChartLeft, iChartTop, ChartWidth, ChartHeight)
            oShape.Visible = MsoTriState.msoFalse
        ElseIf ChartType = TPChartType.ThreeDDoughnut Then
            oShape = CurSlide.Shapes.AddPicture(m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) & "\3DDoughnut.bmp", MsoTriState.msoFalse, MsoTriState.msoTrue, iChartLeft, iChartTop, ChartWidth, ChartHeight)
            oShape.Visible = MsoTriState.msoFalse
        ElseIf ChartType = TPChartType.TwoDDoughnut Then
            oShape = CurSlide.Shapes.AddPicture(m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) & "\2DDoughnut.bmp", MsoTriState.msoFalse, MsoTriState.msoTrue, iChartLeft, iChartTop, ChartWidth, ChartHeight)
            oShape.Visible = MsoTriState.msoFalse
        ElseIf ChartType = TPChartType.TwoDBar Then
            oShape = CurSlide.Shapes.AddPicture(m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) & "\2DBar.bmp", MsoTriState.msoFalse, MsoTriState.msoTrue, iChartLeft, iChartTop, ChartWidth, ChartHeight)
            oShape.Visible = MsoTriState.msoFalse
        Else 'ole chart:
            ' The left of 1721 given here does not last, because the repositioning below sets Left
            ' to iChartLeft.
            oShape = CurSlide.Shapes.AddOLEObject(1721, iChartTop, ChartWidth, ChartHeight, "Excel.Chart", , MsoTriState.msoFalse)
            oShape.Visible = MsoTriState.msoFalse
        End If

        ' Horizontal and Offset keep the positions computed above. Every other type is moved to
        ' iChartLeft and iChartTop, which repeats what AddPicture already received but sets the
        ' left of the default OLE chart.
        If ChartType <> TPChartType.Horizontal AndAlso ChartType <> TPChartType.Offset Then
            oShape.Left = iChartLeft
            oShape.Top = iChartTop
        End If
        ' Every branch assigns oShape before reaching this point, so the returned shape always
        ' carries this name and a ChartType tag. The enum value is converted to text for the tag.
        oShape.Name = "TPChart"
        oShape.Tags.Add("ChartType", ChartType)


    End Sub


End Class
End Namespace
