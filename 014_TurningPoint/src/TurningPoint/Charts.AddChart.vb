' Adds a chart placeholder shape to a PowerPoint slide and hands it back through the ByRef oShape
' argument. The chart type picks one of three layouts. The horizontal MSGraph object is sized and
' placed from the paragraphs of the slide's "TPAnswers" text shape. The offset MSGraph object uses
' fixed sizes per answer count. The bitmap pictures and the fallback MSGraph object are placed
' from slide-size ratios. Every shape is hidden when added, then named "TPChart" and tagged with
' its chart type; the horizontal and offset types need a shape named "TPAnswers" on the slide.
Imports System.Drawing.Color
Imports System.Web.Mail
Imports System.Windows.Forms
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Graph
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel


Namespace TurningPoint
Partial Public Class Charts

    ''' <summary>
    ''' Builds the chart shape for CurSlide and returns it in oShape; bmvst switches the horizontal
    ''' layout between two sets of position adjustments, and bNewChartType decides whether the
    ''' slide-ratio size and position below are computed at all.
    ''' </summary>
    Public Sub AddChart(ByRef CurSlide As PowerPoint.Slide, ByRef oShape As PowerPoint.Shape, _
    ByVal ChartType As TPChartType, ByVal iNumAnswers As Integer, _
    ByVal bNewChartType As Boolean, ByVal bmvst As Boolean)

        ' These four stay 0 unless bNewChartType is True, so the picture branches and the fallback
        ' then place and size their shape with zeros.
        Dim Height As Integer
        Dim Width As Integer
        Dim ChartLeft As Integer
        Dim ChartTop As Integer


        ' Pie, DisPie and Doughnut get 60% of the slide height, other types 75%; width is half the
        ' slide, the left edge sits 5 points left of the centre and the bottom 5 points above the
        ' slide's bottom. Example: on a 720 by 540 slide a pie gets Height 324, Width 360,
        ' ChartTop 540 - 329 = 211 and ChartLeft 355, while a column type gets Height 405 and
        ' ChartTop 130.
        If bNewChartType = True Then
            If ChartType = TPChartType.Pie Or ChartType = TPChartType.DisPie Or _
                ChartType = TPChartType.Doughnut Then
                Height = ControlModule.PPApp.ActivePresentation.PageSetup.SlideHeight * 0.6
            Else
                Height = ControlModule.PPApp.ActivePresentation.PageSetup.SlideHeight * 0.75
            End If

            Width = CInt(ControlModule.PPApp.ActivePresentation.PageSetup.SlideWidth / 2)
            ChartTop = ControlModule.PPApp.ActivePresentation.PageSetup.SlideHeight - (Height + 5)
            ChartLeft = CInt(ControlModule.PPApp.ActivePresentation.PageSetup.SlideWidth / 2 - 5)

        End If

        If ChartType = TPChartType.Horizontal Then
            'Horizontal graph in PowerPoint format. The top
            'is dependant on the # of paragraphs.
            Dim iCount As Integer ' use this as a counter
            Dim iTemp As Integer
            Dim iTop As Integer
            Dim paranum As Integer
            Dim iParaHeight As Integer
            Dim iLeft As Integer

            iParaHeight = 0

            ' The chart starts level with the top of the answer text; the steps below shift it by
            ' paragraph count.
            iTop = CInt(CurSlide.Shapes("TPAnswers").Top)
            paranum = CurSlide.Shapes("TPAnswers").TextFrame.TextRange. _
                Paragraphs().Count - 1

            ' iParaHeight sums the rounded BoundHeight of every paragraph in "TPAnswers", giving
            ' the total text height that the later offsets and chart heights are scaled from.
            For iCount = 1 To CurSlide.Shapes("TPAnswers").TextFrame. _
                TextRange.Paragraphs().Count
                iParaHeight = CInt(iParaHeight + CurSlide.Shapes("TPAnswers"). _
                    TextFrame.TextRange.Paragraphs(iCount).BoundHeight)
            Next iCount

            ' With bmvst, the top moves down by a quarter of the total text height (skipped for a
            ' single paragraph) plus a small fixed nudge per count; counts above 10 get no nudge.
            ' Example: 4 paragraphs totalling 160 points with the answer box at top 100 give 100 +
            ' 40 + 4 = 144.
            If bmvst = True Then
                If CurSlide.Shapes("TPAnswers").TextFrame.TextRange. _
                    Paragraphs().Count <> 1 Then
                    iTop = CInt(iTop + (iParaHeight / 4))
                End If

                Select Case CurSlide.Shapes("TPAnswers").TextFrame.TextRange. _
                    Paragraphs().Count
                    Case 1
                        iTop = iTop + 6
                    Case 2
                        iTop = iTop - 1
                    Case 3
                        iTop = iTop + 2
                    Case 4
                        iTop = iTop + 4
                    Case 5
                        iTop = iTop + 5
                    Case 6
                        iTop = iTop + 7
                    Case 7
                        iTop = iTop + 8
                    Case 8
                        iTop = iTop + 10
                    Case 9
                        iTop = iTop + 12
                    Case 10
                        iTop = iTop + 10
                End Select
            End If

            ' The chart height defaults to the first paragraph's height; only the non-bmvst table
            ' below replaces it, so bmvst charts and counts above 10 keep this value.
            iTemp = CInt(CurSlide.Shapes("TPAnswers").TextFrame. _
                TextRange.Paragraphs(1).BoundHeight)
            ' The chart starts 100 points left of the answer text; the non-bmvst path clamps a
            ' negative left to 0, the bmvst path keeps it as computed.
            iLeft = CInt(CurSlide.Shapes("TPAnswers").Left - 100)
            If bmvst = False Then
                'adjust left
                If iLeft < 0 Then iLeft = 0
                ' Without bmvst, chart height is the total text height times a factor that falls
                ' as the paragraph count grows, with slightly smaller factors when Val of the
                ' PowerPoint version exceeds 11, and the top is pulled up by a fixed amount.
                ' Example: 4 paragraphs totalling 160 points, version above 11, top 100 gives
                ' iTemp = CInt(107.2) = 107 and iTop = 89.
                Select Case CurSlide.Shapes("TPAnswers").TextFrame.TextRange. _
                    Paragraphs().Count
                    ' A single paragraph gets a chart nearly twice the text height, and its top
                    ' moves down 14 when the version exceeds 9 or up 10 otherwise.
                    Case 1
                        If Val(ControlModule.PPApp.Version) > 11 Then
                            iTemp = CInt(iParaHeight * 1.9)
                        Else
                            iTemp = CInt(iParaHeight * 1.9)
                        End If
                        If Val(ControlModule.PPApp.Version) > 9 Then
                            iTop = iTop + 14
                        Else
                            iTop = iTop - 10
                        End If
                    Case 2
                        If Val(ControlModule.PPApp.Version) > 11 Then
                            iTemp = CInt(iParaHeight * 0.94)
                        Else
                            iTemp = iParaHeight
                        End If
                        iTop = iTop - 12
                    Case 3
                        If Val(ControlModule.PPApp.Version) > 11 Then
                            iTemp = CInt(iParaHeight * 0.76)
                        Else
                            iTemp = CInt(iParaHeight * 0.81)
                        End If
                        iTop = iTop - 14
                    Case 4
                        If Val(ControlModule.PPApp.Version) > 11 Then
                            iTemp = CInt(iParaHeight * 0.67)
                        Else
                            iTemp = CInt(iParaHeight * 0.73)
                        End If
                        iTop = iTop - 11
                    Case 5
                        If Val(ControlModule.PPApp.Version) > 11 Then
                            iTemp = CInt(iParaHeight * 0.63)
                        Else
                            iTemp = CInt(iParaHeight * 0.68)
                        End If
                        iTop = iTop - 10
                    Case 6
                        If Val(ControlModule.PPApp.Version) > 11 Then
                            iTemp = CInt(iParaHeight * 0.61)
                        Else
                            iTemp = CInt(iParaHeight * 0.65)
                        End If
                        iTop = iTop - 10
                    Case 7
                        If Val(ControlModule.PPApp.Version) > 11 Then
                            iTemp = CInt(iParaHeight * 0.59)
                        Else
                            iTemp = CInt(iParaHeight * 0.64)
                        End If
                        iTop = iTop - 9
                    Case 8
                        If Val(ControlModule.PPApp.Version) > 11 Then
                            iTemp = CInt(iParaHeight * 0.58)
                        Else
                            iTemp = CInt(iParaHeight * 0.62)
                        End If
                        iTop = iTop - 8
                    Case 9
                        If Val(ControlModule.PPApp.Version) > 11 Then
                            iTemp = CInt(iParaHeight * 0.56)
                        Else
                            iTemp = CInt(iParaHeight * 0.61)
                        End If
                        iTop = iTop - 6
                    Case 10
                        If Val(ControlModule.PPApp.Version) > 11 Then
                            iTemp = CInt(iParaHeight * 0.565)
                        Else
                            iTemp = CInt(iParaHeight * 0.6)
                        End If
                        iTop = iTop - 8
                End Select
            End If

            ' The graph spans the full slide width starting at iLeft, with height iTemp, and is
            ' created through OLE as an "MSGraph.Chart" object.
            If Val(ControlModule.PPApp.Version) > 11 Then
                oShape = CurSlide.Shapes.AddOLEObject( _
                    iLeft, iTop, _
                    ControlModule.PPApp.ActivePresentation.PageSetup.SlideWidth, _
                    iTemp, "MSGraph.Chart")
            Else
                oShape = CurSlide.Shapes.AddOLEObject(iLeft, iTop, _
                ControlModule.PPApp.ActivePresentation.PageSetup.SlideWidth, _
                    iTemp, "MSGraph.Chart")
            End If
            ' Every branch adds the chart with Visible = msoFalse, so it starts hidden.
            oShape.Visible = MsoTriState.msoFalse
        ElseIf ChartType = TPChartType.Offset Then
            'Offset chart. OLE object of the PowerPoint graph type.
            Dim iHeight As Double
            Dim iTop As Double
            Dim iLeft As Double
            Dim iWidth As Double

            ' Each answer count from 1 to 10 fixes the answer font size and the chart's left,
            ' width, height and top in points, with the font stepping down from 32 at five answers
            ' or fewer to 16 at ten. Counts outside 1 to 10 set no font and leave all four values
            ' at 0.
            Select Case CurSlide.Shapes("TPAnswers").TextFrame.TextRange. _
                Paragraphs().Count
                Case 1
                    CurSlide.Shapes("TPAnswers").TextFrame. _
                        TextRange.Font.Size = 32
                    iLeft = 10
                    iWidth = 602.75
                    iHeight = 91.5
                    iTop = 124.275
                Case 2
                    CurSlide.Shapes("TPAnswers").TextFrame. _
                        TextRange.Font.Size = 32
                    iLeft = 10
                    iWidth = 602.75
                    iHeight = 186
                    iTop = 103
                Case 3
                    CurSlide.Shapes("TPAnswers").TextFrame. _
                        TextRange.Font.Size = 32
                    iLeft = 10
                    iWidth = 602.75
                    iHeight = 267.625
                    iTop = 101.25
                Case 4
                    CurSlide.Shapes("TPAnswers").TextFrame. _
                        TextRange.Font.Size = 32
                    iLeft = 10
                    iWidth = 602.75
                    iHeight = 353.875
                    iTop = 93.125
                Case 5
                    CurSlide.Shapes("TPAnswers").TextFrame. _
                        TextRange.Font.Size = 32
                    iLeft = 10
                    iWidth = 602.75
                    iHeight = 442.375
                    iTop = 88.875
                Case 6
                    ' Six and eight answers use a 647.75-point wide chart; every other count uses
                    ' 602.75.
                    CurSlide.Shapes("TPAnswers").TextFrame. _
                        TextRange.Font.Size = 28
                    iLeft = 10
                    iWidth = 647.75
                    iHeight = 467.875
                    iTop = 82
                Case 7
                    CurSlide.Shapes("TPAnswers").TextFrame. _
                        TextRange.Font.Size = 24
                    iLeft = 10
                    iWidth = 602.75
                    iHeight = 470.125
                    iTop = 74
                Case 8
                    CurSlide.Shapes("TPAnswers").TextFrame. _
                        TextRange.Font.Size = 20
                    iLeft = 10
                    iWidth = 647.75
                    iHeight = 440.125
                    iTop = 80
                Case 9
                    CurSlide.Shapes("TPAnswers").TextFrame. _
                        TextRange.Font.Size = 18
                    iLeft = 10
                    iWidth = 602.75
                    iHeight = 446.875
                    iTop = 77
                Case 10
                    CurSlide.Shapes("TPAnswers").TextFrame. _
                        TextRange.Font.Size = 16
                    iLeft = 10
                    iWidth = 602.75
                    iHeight = 440.875
                    iTop = 80
            End Select
            ' Whatever the count, the answer box is resized to 73% of the slide height, for
            ' example 394.2 points on a 540-point slide, before the chart object is added.
            CurSlide.Shapes("TPAnswers").Height = CSng(ControlModule.PPApp.ActivePresentation.PageSetup.SlideHeight * 0.73)
            oShape = CurSlide.Shapes.AddOLEObject(iLeft, iTop, _
                iWidth, iHeight, "MSGraph.Chart")
            oShape.Visible = MsoTriState.msoFalse
        ElseIf ChartType = TPChartType.ThreeDColumn Then
            '3D column
            oShape = CurSlide.Shapes.AddPicture(ControlModule.m_oSettings. _
                GetPath(Settings.TurningPointPaths.FusionCharts) & _
                "\3DColumn.bmp", _
                MsoTriState.msoFalse, _
                MsoTriState.msoTrue, ChartLeft, _
                ChartTop, Width, Height)
            oShape.Visible = MsoTriState.msoFalse
        ElseIf ChartType = TPChartType.TwoDColumn Then
            'TwoD Column
            oShape = CurSlide.Shapes.AddPicture(ControlModule.m_oSettings. _
                GetPath(Settings.TurningPointPaths.FusionCharts) & _
                "\2DColumn.bmp", _
                MsoTriState.msoFalse, _
                MsoTriState.msoTrue, ChartLeft, _
                ChartTop, Width, Height)
            oShape.Visible = MsoTriState.msoFalse
        ElseIf ChartType = TPChartType.ThreeDPie Then
            ' Like the column branches above, each picture type loads a fixed bitmap from the
            ' configured FusionCharts folder, embedded rather than linked (LinkToFile False,
            ' SaveWithDocument True), at the slide-ratio position and size; only the file name
            ' differs between branches.
            oShape = CurSlide.Shapes.AddPicture(ControlModule.m_oSettings. _
                GetPath(Settings.TurningPointPaths.FusionCharts) & _
                "\3DPie.bmp", _
                MsoTriState.msoFalse, _
                MsoTriState.msoTrue, ChartLeft, _
                ChartTop, Width, Height)
            oShape.Visible = MsoTriState.msoFalse
        ElseIf ChartType = TPChartType.TwoDPie Then
            oShape = CurSlide.Shapes.AddPicture(ControlModule.m_oSettings. _
                GetPath(Settings.TurningPointPaths.FusionCharts) & _
                "\2DPie.bmp", _
                MsoTriState.msoFalse, _
                MsoTriState.msoTrue, ChartLeft, _
                ChartTop, Width, Height)
            oShape.Visible = MsoTriState.msoFalse
        ElseIf ChartType = TPChartType.ThreeDDoughnut Then
            oShape = CurSlide.Shapes.AddPicture(ControlModule.m_oSettings. _
                GetPath(Settings.TurningPointPaths.FusionCharts) & _
                "\3DDoughnut.bmp", _
                MsoTriState.msoFalse, _
                MsoTriState.msoTrue, ChartLeft, _
                ChartTop, Width, Height)
            oShape.Visible = MsoTriState.msoFalse
        ElseIf ChartType = TPChartType.TwoDDoughnut Then
            oShape = CurSlide.Shapes.AddPicture(ControlModule.m_oSettings. _
                GetPath(Settings.TurningPointPaths.FusionCharts) & _
                "\2DDoughnut.bmp", _
                MsoTriState.msoFalse, _
                MsoTriState.msoTrue, ChartLeft, _
                ChartTop, Width, Height)
            oShape.Visible = MsoTriState.msoFalse
        ElseIf ChartType = TPChartType.TwoDBar Then
            oShape = CurSlide.Shapes.AddPicture(ControlModule.m_oSettings. _
                GetPath(Settings.TurningPointPaths.FusionCharts) & _
                "\2DBar.bmp", _
                MsoTriState.msoFalse, _
                MsoTriState.msoTrue, ChartLeft, _
                ChartTop, Width, Height)
            oShape.Visible = MsoTriState.msoFalse
        Else
            ' Fallback types get an MSGraph object of the slide-ratio size; its left is
            ' overwritten with ChartLeft in the step below, so only the size and top from this
            ' call remain.
            oShape = CurSlide.Shapes.AddOLEObject(1721, ChartTop, Width, _
                Height, "MSGraph.Chart")
            oShape.Visible = MsoTriState.msoFalse
        End If

        ' Picture and fallback shapes are moved to ChartLeft and ChartTop again here; horizontal
        ' and offset shapes keep the positions computed in their own branches.
        If ChartType <> TPChartType.Horizontal AndAlso _
            ChartType <> TPChartType.Offset Then
            oShape.Left = ChartLeft
            oShape.Top = ChartTop
        End If

        ' The fixed name lets the shape be fetched with Shapes("TPChart"), the same way this
        ' method reaches "TPAnswers"; the ChartType tag holds CStr of the enum, which is its
        ' numeric value as text.
        oShape.Name = "TPChart"
        oShape.Tags.Add("ChartType", CStr(ChartType))
    End Sub


End Class
End Namespace
