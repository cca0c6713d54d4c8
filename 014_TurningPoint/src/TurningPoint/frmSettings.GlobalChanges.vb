' Holds presentation-wide options as properties of a nested class of the settings form, each
' marked with category and description attributes and a default value where one is given. Each
' setter pushes the new value into every matching slide of the active presentation. Every getter
' except CountdownSound reads the shared m_oSettings.PresentationSettings. Each setter except
' CountdownSound first stores into those settings, then walks the slides, keeps those with a
' non-empty SlideGUID tag and a SlideType from a fixed set, writes a slide tag, and for some
' properties also rewrites shapes or charts. Errors on a single slide are caught so the loop
' continues, and the chart setters wrap their work in SetCulture and RestoreCulture.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.ComponentModel


Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports System.Drawing.Design
Imports Microsoft.Win32

Namespace TurningPoint
Partial Public Class frmSettings
    Inherits System.Windows.Forms.Form

    Partial Private Class GlobalChanges
        Inherits GlobalizedObject

#Region "Reminders"

#Region "Automatically advance"
        ''' <summary>
        ''' Stores the flag and copies it as "True" or "False" into the AutoAdvance tag of Q, E, F
        ''' and M slides. W slides, which CountdownSeconds does touch, are left alone here.
        ''' </summary>
        <System.ComponentModel.Category("rrsettings")> _
        <System.ComponentModel.Description("AutoAdvanceDes")> _
        <System.ComponentModel.DefaultValueAttribute(False)> _
        Public Property AutoAdvance() As Boolean
            Get
                Return m_oSettings.PresentationSettings.AutoAdvance
            End Get
            Set(ByVal Value As Boolean)
                m_oSettings.PresentationSettings.AutoAdvance = Value
                'Update each of the slide title tags
                Dim oSlide As PowerPoint.Slide
                For Each oSlide In PPApp.ActivePresentation.Slides
                    ' Slides without a SlideGUID tag are skipped, because the filter compares the
                    ' tag text with an empty string.
                    If oSlide.Tags.Item("SlideGUID") <> "" Then
                        Select Case oSlide.Tags.Item("SlideType")
                            Case "Q", "E", "F", "M"
                                ' Tags.Add overwrites a tag that already has this name, so setting
                                ' the property again replaces the old value rather than adding a
                                ' second copy.
                                oSlide.Tags.Add("AutoAdvance", Value.ToString)
                        End Select
                    End If
                Next oSlide
                ' Releases the COM reference still held in the loop variable once the walk over
                ' the slides is done.
                ReleaseCOMObjects(oSlide)
            End Set
        End Property
#End Region
#Region "Countdown Time"
        <System.ComponentModel.Category("rrsettings")> _
        <System.ComponentModel.DefaultValueAttribute(10)> _
        <System.ComponentModel.Description("CountdownSecondsDes")> _
        Public Property CountdownSeconds() As Integer
            Get
                Return m_oSettings.PresentationSettings.CountdownSeconds
            End Get
            Set(ByVal Value As Integer)
                ' Accepts only 1 through 999. A value such as 0 or 1000 is ignored without any
                ' message: nothing is stored and no slide changes, so the getter keeps returning
                ' the old value.
                If Value > 0 And Value < 1000 Then 'Make sure the value entered is less than 999
                    m_oSettings.PresentationSettings.CountdownSeconds = Value
                    'Update each of the slide title tags
                    Dim oSlide As PowerPoint.Slide
                    Dim oShape As PowerPoint.Shape
                    For Each oSlide In PPApp.ActivePresentation.Slides
                        If oSlide.Tags.Item("SlideGUID") <> "" Then
                            Select Case oSlide.Tags.Item("SlideType")
                                ' Unlike the other reminder settings, W slides also get the
                                ' countdown tag and their countdown graphics updated.
                                Case "Q", "E", "F", "M", "W"
                                    oSlide.Tags.Add("CountdownSeconds", Value.ToString)
                                    'Update each of the countdown screens
                                    Try
                                        ' A slide with no "CountdownNew" group throws here. The
                                        ' empty Catch then skips only that slide's graphics, and
                                        ' its tag has already been written.
                                        For Each oShape In oSlide.Shapes("CountdownNew").GroupItems
                                            ' Applies to every style. The text or ball item shows
                                            ' the number, and clock-style countdowns get a colon
                                            ' prefix, so 30 becomes ":30".
                                            If oShape.Name = "CDText" Or oShape.Name = "CDBall" Then
                                                Dim slideCDType As String = oSlide.Shapes("CountdownNew").Tags.Item("CDType")
                                                If slideCDType = "Style_Clock" Then ' Is this a minute/second clock countdown?
                                                    oShape.TextFrame.TextRange.Text = (":" & Value)
                                                Else
                                                    oShape.TextFrame.TextRange.Text = Value
                                                End If
                                            ElseIf oShape.Name = "CDCloud" Then
                                                ' The cloud caption uses the singular word only when
                                                ' Value is 1. For example, 1 gives "1 " plus the
                                                ' Reminder-Second text, a line break and the
                                                ' Reminder-Remaining text, while 5 uses
                                                ' Reminder-Seconds instead.
                                                oShape.TextFrame.TextRange.Text = Value & IIf(Value = 1, " " & DISPLAYTEXT.Item("Reminder-Second") & vbCrLf & DISPLAYTEXT.Item("Reminder-Remaining"), " " & DISPLAYTEXT.Item("Reminder-Seconds") & vbCrLf & DISPLAYTEXT.Item("Reminder-Remaining"))
                                            End If
                                            ' Styles listed here rewrite CDText with the bare
                                            ' number, which replaces what the first block wrote,
                                            ' and shrink the font for three-digit values.
                                            ' Style_Clock is not listed, so its colon prefix
                                            ' stays.
                                            Select Case oSlide.Shapes("CountdownNew").Tags.Item("CDType")
                                                Case "Style_Letter"
                                                    If oShape.Name = "CDText" Then
                                                        oShape.TextFrame.TextRange.Text = Value
                                                        ' Three-digit values get a smaller font in this
                                                        ' style: 120 is set at 24 points, while 45 is set at
                                                        ' 34.
                                                        If Value > 99 Then
                                                            oShape.TextFrame.TextRange.Font.Size = 24
                                                        Else
                                                            oShape.TextFrame.TextRange.Font.Size = 34
                                                        End If
                                                        ' Leaving the loop at CDText means any group items
                                                        ' after it are not visited for this style, including
                                                        ' a cloud caption placed later in the group.
                                                        Exit For
                                                    End If
                                                Case "Style_Timer"
                                                    If oShape.Name = "CDText" Then
                                                        oShape.TextFrame.TextRange.Text = Value
                                                        If Value > 99 Then
                                                            oShape.TextFrame.TextRange.Font.Size = 18
                                                        Else
                                                            oShape.TextFrame.TextRange.Font.Size = 24
                                                        End If
                                                        Exit For
                                                    End If
                                                Case "Style_Candle"
                                                    If oShape.Name = "CDText" Then
                                                        oShape.TextFrame.TextRange.Text = Value
                                                        If Value > 99 Then
                                                            oShape.TextFrame.TextRange.Font.Size = 20
                                                        Else
                                                            oShape.TextFrame.TextRange.Font.Size = 24
                                                        End If
                                                        Exit For
                                                    End If
                                                Case "Style_TurningPoint"
                                                    If oShape.Name = "CDText" Then
                                                        oShape.TextFrame.TextRange.Text = Value
                                                        If Value > 99 Then
                                                            oShape.TextFrame.TextRange.Font.Size = 20
                                                        Else
                                                            oShape.TextFrame.TextRange.Font.Size = 28
                                                        End If
                                                        Exit For
                                                    End If
                                                Case "Style_SecondHand"
                                                    If oShape.Name = "CDText" Then
                                                        oShape.TextFrame.TextRange.Text = Value
                                                        If Value > 99 Then
                                                            oShape.TextFrame.TextRange.Font.Size = 30
                                                        Else
                                                            oShape.TextFrame.TextRange.Font.Size = 40
                                                        End If
                                                        Exit For
                                                    End If
                                                Case "Style_Gemstone"
                                                    If oShape.Name = "CDText" Then
                                                        oShape.TextFrame.TextRange.Text = Value
                                                        If Value > 99 Then
                                                            oShape.TextFrame.TextRange.Font.Size = 20
                                                        Else
                                                            oShape.TextFrame.TextRange.Font.Size = 24
                                                        End If
                                                        Exit For
                                                    End If
                                            End Select
                                        Next oShape
                                    Catch ex As Exception
                                    End Try
                            End Select
                        End If
                    Next oSlide
                    ' Releases the last slide and shape references the loops left behind. This
                    ' happens only when the value passed the range check.
                    ReleaseCOMObjects(oSlide)
                    ReleaseCOMObjects(oShape)
                End If
            End Set
        End Property
#End Region
#Region "Countdown Sound"
        <System.ComponentModel.Category("rrsettings")> _
        <System.ComponentModel.Description("CountdownSoundDes")> _
        <System.ComponentModel.Editor(GetType(System.Windows.Forms.Design.WindowsFormsComponentEditor), _
            GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property CountdownSound() As String
            Get
                ' Returns the backing field rather than a value in the shared presentation
                ' settings, so the setter alone decides what is shown.
                Return _CountdownSound
            End Get
            Set(ByVal newvalue As String)

                ' Is this a valid sound file?
                Dim sounds As String = ""
                ' Length above 3 ensures that Substring(Length - 4) cannot go out of range, which
                ' matters because Or evaluates every test. Names ending in .AIFF and .MIDI are
                ' checked with EndsWith because their extensions are longer.
                If newvalue.Length > 3 AndAlso _
                   (newvalue.Substring(newvalue.Length - 4).ToUpper = ".WAV" Or _
                    newvalue.ToUpper.EndsWith(".AIFF") Or _
                    newvalue.Substring(newvalue.Length - 3).ToUpper = ".AU" Or _
                    newvalue.Substring(newvalue.Length - 4).ToUpper = ".MID" Or _
                    newvalue.ToUpper.EndsWith(".MIDI") Or _
                    newvalue.Substring(newvalue.Length - 4).ToUpper = ".MP3" Or _
                    newvalue.Substring(newvalue.Length - 4).ToUpper = ".WAV" Or _
                    newvalue.Substring(newvalue.Length - 4).ToUpper = ".WMA") Then
                    ' Only a name with a recognised audio extension is kept. Anything else leaves
                    ' sounds empty, and that empty string clears the sound tag on the slides
                    ' below.
                    sounds = newvalue
                End If

                ' Change the tags in all the review slides
                Dim oSlide As PowerPoint.Slide
                For Each oSlide In PPApp.ActivePresentation.Slides
                    If oSlide.Tags.Item("SlideGUID") <> "" Then
                        Select Case oSlide.Tags.Item("SlideType")
                            Case "Q", "E", "F", "M"
                                ' Q, E, F and M slides receive either the accepted path or an
                                ' empty string, even when the new value was rejected.
                                oSlide.Tags.Add("CountdownSound", sounds)
                        End Select
                    End If
                Next oSlide

                ' A rejected or empty name is shown as "(None)". For example, "beep.txt" clears
                ' the slide tags and displays "(None)", while "ding.WAV" is stored and written as
                ' given.
                If sounds = "" Then
                    _CountdownSound = "(None)"
                Else
                    _CountdownSound = newvalue
                End If

                ReleaseCOMObjects(oSlide)
                Dim oShape As PowerPoint.Shape
                ReleaseCOMObjects(oShape)
            End Set
        End Property
#End Region
#End Region
#Region "Chart"
#Region "Answer Now Text"
        ''' <summary>
        ''' Stores the caption, then rewrites the ANText item inside each Q, E, F or M slide's
        ''' "AnswerNow" group. Slides without that group throw, and the empty Catch skips them.
        ''' </summary>
        <System.ComponentModel.Category("rrsettings")> _
        <System.ComponentModel.DefaultValueAttribute("Answer Now")> _
        <System.ComponentModel.Description("ANTextDes")> _
        Public Property ANText() As String
            Get
                Return m_oSettings.PresentationSettings.ANText
            End Get
            Set(ByVal Value As String)
                m_oSettings.PresentationSettings.ANText = Value
                'Update each of the Answer Now screens
                Dim oSlide As PowerPoint.Slide
                Dim oShape As PowerPoint.Shape
                For Each oSlide In PPApp.ActivePresentation.Slides
                    If oSlide.Tags.Item("SlideGUID") <> "" Then
                        Select Case oSlide.Tags.Item("SlideType")
                            Case "Q", "E", "F", "M"
                                'update the answer now text
                                Try
                                    For Each oShape In oSlide.Shapes("AnswerNow").GroupItems
                                        If oShape.Name = "ANText" Then
                                            oShape.TextFrame.TextRange.Text = Value
                                            ' Only the first item named ANText in the group is
                                            ' changed.
                                            Exit For
                                        End If
                                    Next oShape
                                Catch ex As Exception
                                End Try
                        End Select
                    End If
                Next oSlide
                ReleaseCOMObjects(oSlide)
                ReleaseCOMObjects(oShape)
            End Set
        End Property
#End Region
#Region "Display Only as Review"
        ''' <summary>
        ''' Only Q slides receive this tag. The Boolean is converted to "True" or "False" when it is
        ''' passed to Tags.Add.
        ''' </summary>
        <System.ComponentModel.Category("chartsettings")> _
        <System.ComponentModel.Description("ReviewOnlyDes")> _
        Public Property ReviewOnly() As Boolean
            Get
                Return m_oSettings.PresentationSettings.ReviewOnly
            End Get
            Set(ByVal Value As Boolean)
                m_oSettings.PresentationSettings.ReviewOnly = Value
                Dim oSlide As PowerPoint.Slide
                For Each oSlide In PPApp.ActivePresentation.Slides
                    If oSlide.Tags.Item("SlideGUID") <> "" Then
                        Select Case oSlide.Tags.Item("SlideType")
                            Case "Q"
                                oSlide.Tags.Add("ReviewOnly", Value)
                        End Select
                    End If
                Next oSlide
                ReleaseCOMObjects(oSlide)
            End Set
        End Property
#End Region
#Region "Chart Colors"
        ''' <summary>
        ''' Stores the colour mode, tags every Q slide with it and recolours the embedded chart on
        ''' each one. Chart types handled by the fusion path are skipped by the recolouring.
        ''' </summary>
        <System.ComponentModel.Category("chartsettings")> _
        <System.ComponentModel.Description("ChartColorsDes")> _
        Public Property ChartColors() As TPPresentationSettings.TPChartColors
            Get
                Return m_oSettings.PresentationSettings.ChartColors
            End Get
            Set(ByVal Value As TPPresentationSettings.TPChartColors)
                m_oSettings.PresentationSettings.ChartColors = Value
                ' Change the tags in all the review slides
                Dim cultureChange As Boolean = SetCulture()
                Dim oChart As Microsoft.Office.Interop.Graph.Chart
                Dim oSlide As PowerPoint.Slide
                Dim fusionChart As Boolean
                Dim [type] As Charts.TPChartType
                Dim colorIndices As String
                Dim pointCount As Integer
                For Each oSlide In PPApp.ActivePresentation.Slides
                    If oSlide.Tags.Item("SlideGUID") <> "" AndAlso oSlide.Tags.Item("SlideType") = "Q" Then
                        oSlide.Tags.Add("ChartColors", Value)
                        ' These are reset for each slide so that the Catch does not act on a chart
                        ' or a flag left over from an earlier slide.
                        Try
                            fusionChart = False
                            oChart = Nothing
                            ' Val reads a missing or empty ChartType tag as 0, and a slide without
                            ' a "TPChart" shape throws here and goes to the Catch.
                            [type] = Val(oSlide.Shapes("TPChart").Tags.Item("ChartType"))
                            Select Case [type]
                                ' These chart types are treated as fusion charts and are not
                                ' recoloured here. Only the other types are opened as an embedded
                                ' Graph object.
                                Case Charts.TPChartType.ThreeDColumn, Charts.TPChartType.TwoDColumn, Charts.TPChartType.ThreeDPie, Charts.TPChartType.TwoDPie, Charts.TPChartType.ThreeDDoughnut, Charts.TPChartType.TwoDDoughnut, Charts.TPChartType.TwoDBar
                                    fusionChart = True
                            End Select
                            ' The saved colour indices are used only by the UserDefined and
                            ' CorrectIncorrect branches.
                            colorIndices = m_oSettings.ChartColorIndices
                            If fusionChart = False Then
                                oChart = oSlide.Shapes("TPChart").OLEFormat.Object
                                ' UserDefined passes the saved indices, ColorScheme passes an
                                ' empty string, and CorrectIncorrect marks points using the
                                ' slide's "Values" tag. Any other mode recolours nothing, but the
                                ' chart is still updated and closed.
                                If Value = TPPresentationSettings.TPChartColors.UserDefined Then
                                    m_oCharts.SetChartColors(oChart, CType(Val(oSlide.Shapes("TPChart").Tags.Item("ChartType")), Charts.TPChartType), colorIndices, 0)
                                ElseIf Value = TPPresentationSettings.TPChartColors.ColorScheme Then
                                    m_oCharts.SetChartColors(oChart, CType(Val(oSlide.Shapes("TPChart").Tags.Item("ChartType")), Charts.TPChartType), "", 0)
                                    'Set the last bar to tan
                                    pointCount = oSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count
                                    ' Counts the paragraphs in the answer list to get the number
                                    ' of points. Only a clustered bar chart with more than five
                                    ' answers gets its sixth point recoloured: 7 answers recolour
                                    ' point 6, and 5 answers change nothing.
                                    If oChart.ChartType = Microsoft.Office.Interop.Graph.XlChartType.xlBarClustered AndAlso pointCount > 5 Then
                                        oChart.SeriesCollection(1).Points(6).Fill.ForeColor.SchemeColor = 10
                                    End If
                                ElseIf Value = TPPresentationSettings.TPChartColors.CorrectIncorrect Then
                                    m_oCharts.SetCorrectPoints(oChart, oSlide.Tags.Item("Values"), CType(Val(oSlide.Shapes("TPChart").Tags.Item("ChartType")), Charts.TPChartType), colorIndices, 0)
                                End If
                                ' Val turns a version string such as "12.0" into 12, so the
                                ' refresh and the DoEvents call happen only for versions above 11.
                                If Val(PPApp.Version) > 11 Then
                                    oChart.Refresh()
                                    System.Windows.Forms.Application.DoEvents()
                                End If
                                ' Update is called before Quit so the edited chart is committed to
                                ' the slide before the Graph server is closed.
                                oChart.Application.Update()
                                oChart.Application.Quit()
                            End If
                        Catch ex As Exception
                            ' When an error occurs, the chart is closed with CloseGraph instead of
                            ' Quit. Fusion charts are excluded because no Graph object was opened
                            ' for them.
                            If Not fusionChart Then CloseGraph(oChart)
                        End Try
                    End If
                Next oSlide
                ReleaseCOMObjects(oChart)
                ReleaseCOMObjects(oSlide)
                ' The culture is put back only if SetCulture reported that it changed it, and only
                ' after every chart has been processed.
                If cultureChange Then RestoreCulture()
            End Set
        End Property
#End Region
#Region "Bullet Type"
        ''' <summary>
        ''' This property has no category or description attributes. The culture is switched before
        ''' the value is stored and is restored after the last slide.
        ''' </summary>
        Public Property AnswerBulletType() As TPPresentationSettings.TPAnswerBulletType
            Get
                Return m_oSettings.PresentationSettings.AnswerBulletType
            End Get
            Set(ByVal Value As TPPresentationSettings.TPAnswerBulletType)
                Dim cultureChange As Boolean = SetCulture()
                m_oSettings.PresentationSettings.AnswerBulletType = Value
                'Change the tags in all the review slides
                Dim oSlide As PowerPoint.Slide
                Dim fusionChart As Boolean
                Dim oAnswersShape As PowerPoint.Shape
                Dim oChart As Microsoft.Office.Interop.Graph.Chart
                For Each oSlide In PPApp.ActivePresentation.Slides
                    If oSlide.Tags.Item("SlideGUID") <> "" Then
                        ' Only Q slides get the tag, but the bullet formatting below runs on every
                        ' tagged slide that has a "TPAnswers" shape, whatever its type.
                        If oSlide.Tags.Item("SlideType") = "Q" Then
                            oSlide.Tags.Add("AnswerBulletType", Value)
                        End If
                        Try
                            oAnswersShape = oSlide.Shapes("TPAnswers")
                            ' Numbers the answers starting at 1 with the style just stored, so the
                            ' style used always equals Value.
                            oAnswersShape.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PowerPoint.PpBulletType.ppBulletNumbered
                            oAnswersShape.TextFrame.TextRange.ParagraphFormat.Bullet.Style = m_oSettings.PresentationSettings.AnswerBulletType
                            oAnswersShape.TextFrame.TextRange.ParagraphFormat.Bullet.StartValue = 1
                            fusionChart = False
                            ' A missing "TPChart" shape throws here, after the bullets are already
                            ' set. The outer Catch then skips only the chart step for that slide.
                            Select Case CType(Val(oSlide.Shapes("TPChart").Tags.Item("ChartType")), Charts.TPChartType)
                                Case Charts.TPChartType.ThreeDColumn, Charts.TPChartType.TwoDColumn, Charts.TPChartType.ThreeDPie, Charts.TPChartType.TwoDPie, Charts.TPChartType.ThreeDDoughnut, Charts.TPChartType.TwoDDoughnut, Charts.TPChartType.TwoDBar
                                    fusionChart = True
                            End Select
                            If fusionChart = False Then 'set the bullets using VML on the outlookSlide
                                'VML is not accessible through PowerPoint shape
                                oChart = oSlide.Shapes("TPChart").OLEFormat.Object
                                ' Passes the answer count so the chart's own bullets match the
                                ' answer list.
                                m_oCharts.SetBullets(oSlide, oChart, oAnswersShape.TextFrame.TextRange.Paragraphs(-1, -1).Count, False, False)
                            Else
                                ' The inner Try keeps a failure in the fusion-chart update from
                                ' being reported to the outer Catch. The slide's text bullets stay
                                ' as set.
                                Try
                                    m_oCharts.SetFusionChartBullets(oSlide, oSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(-1, -1).Count, True)
                                    'NOTE: could use the VML way with FC 2.51 Refresh()
                                Catch ex As Exception
                                End Try
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                Next oSlide
                ' Releases the last slide reference. The culture is restored afterwards, under the
                ' same condition as in ChartColors.
                ReleaseCOMObjects(oSlide)
                If cultureChange Then RestoreCulture()
            End Set
        End Property
#End Region


#End Region

    End Class


End Class

End Namespace
