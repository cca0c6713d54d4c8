' Exposes per-slide chart, countdown and response settings to a property grid, keeping the values
' as tags on the selected slide. Most getters read the slide tag first and fall back to the
' presentation-wide value in m_oSettings when the tag is empty, so an untouched slide shows the
' presentation defaults. Setters write the tag and, for chart settings, also push the change onto
' the embedded chart, the answer shapes or the countdown group. The chart setters bracket their
' work with SetCulture and RestoreCulture. After driving the chart they call Update, Quit and
' ReleaseCOMObjects, so the chart server is closed and its references are dropped.
Imports System.Windows.Forms

Imports Microsoft.Office.Interop

Imports Microsoft.Win32

Namespace TurningPoint
Partial Public Class frmSettings
    Inherits System.Windows.Forms.Form


#Region "SlideSettings"
    Partial Private Class SlideSettings
        Inherits GlobalizedObject


#Region "Chart Settings"
        ''' <summary>
        ''' The flag is stored as CStr of the Boolean, and the getter reads it back with CBool. An
        ''' empty tag means the slide inherits the presentation setting.
        ''' </summary>
        <System.ComponentModel.Category("chartsettings"), _
            System.ComponentModel.Description("ReviewOnlyDes")> _
        Public Property ReviewOnly() As Boolean
            Get
                If m_oSelectedSlide.Tags.Item("ReviewOnly") <> "" Then
                    Return CBool(m_oSelectedSlide.Tags.Item("ReviewOnly"))
                Else
                    Return m_oSettings.PresentationSettings.ReviewOnly
                End If
            End Get
            Set(ByVal Value As Boolean)
                m_oSelectedSlide.Tags.Add("ReviewOnly", CStr(Value))
            End Set
        End Property

        ''' <summary>
        ''' The format string does two jobs: it is kept in the ValueFormat tag, and it is applied as
        ''' the number format of the chart datasheet or response text.
        ''' </summary>
        <System.ComponentModel.Category("chartsettings"), _
            System.ComponentModel.Description("ChartValueFormatDes")> _
        Public Property ChartValueFormat() As String
            Get
                If m_oSelectedSlide.Tags.Item("ValueFormat") <> "" Then
                    Return m_oSelectedSlide.Tags.Item("ValueFormat")
                Else
                    Return m_oSettings.PresentationSettings.ChartValueFormat
                End If
            End Get
            Set(ByVal Value As String)
                ' SetCulture reports whether it switched the culture. The Finally block calls
                ' RestoreCulture only when this flag is True, so it undoes only a switch it made.
                Dim bCultureSet As Boolean = SetCulture()

                Try
                ' Only these four formats are acted on. Any other value is ignored and leaves the
                ' ValueFormat tag unchanged.
                If Value = "0" Or Value = "0%" Or Value = "0.0%" Or Value = "0.00%" Then
                    ' The old format is captured before the tag is overwritten, so the code below
                    ' can detect a change to or from the plain numeric "0" format.
                    Dim sOldFormat As String = m_oSelectedSlide.Tags.Item("ValueFormat")
                    Dim bNeedsChartUpdate As Boolean = False

                    m_oSelectedSlide.Tags.Add("ValueFormat", Value)

                    ' The comparison is case-insensitive. Unless ResponsesOnly is "true", the
                    ' slide carries a chart to reformat; otherwise the responses are shown as text
                    ' shapes and handled in the Else branch.
                    If LCase(m_oSelectedSlide.Tags.Item("ResponsesOnly")) <> "true" Then

                        'update format
                        Dim oCType As Charts.TPChartType = Val(m_oSelectedSlide.Shapes.Item("TPChart").Tags.Item("ChartType"))
                        Dim bIsPie As Boolean = False

                        ' For the column, pie, doughnut and 2D bar types listed here, the flag
                        ' becomes True and the datasheet block below is skipped. Only chart types
                        ' not listed take the datasheet path.
                        Select Case oCType
                            Case Charts.TPChartType.ThreeDColumn, Charts.TPChartType.TwoDColumn
                                bNeedsChartUpdate = True
                            Case Charts.TPChartType.ThreeDPie, Charts.TPChartType.TwoDPie
                                bNeedsChartUpdate = True
                            Case Charts.TPChartType.ThreeDDoughnut, Charts.TPChartType.TwoDDoughnut
                                bNeedsChartUpdate = True
                            Case Charts.TPChartType.TwoDBar
                                bNeedsChartUpdate = True
                        End Select

                        If bNeedsChartUpdate = False Then
                            ' OLEFormat.Object activates the embedded Graph chart, and the
                            ' datasheet is taken from that chart's Application.
                            Dim oChart As Graph.Chart = m_oSelectedSlide.Shapes.Item("TPChart").OLEFormat.Object
                            Dim oCDSheet As Graph.DataSheet = oChart.Application.DataSheet

                            'If we had a percentage or nothing format and set it to numeric, we 
                            'need to toggle the chart to restore the values
                            If (sOldFormat = "0" Or m_oSelectedSlide.Tags.Item("ValueFormat") = "0") _
                            And sOldFormat <> m_oSelectedSlide.Tags.Item("ValueFormat") Then
                                ' Example: switching from "0.0%" to "0" differs and involves "0",
                                ' so the chart is toggled. Switching from "0%" to "0.00%" involves
                                ' no "0", so it is not toggled.
                                m_oShowbar.ToggleChart(Value)
                            End If

                            ' The format is applied to the fixed block A1:J10, so chart data must
                            ' sit inside that range to be reformatted.
                            oCDSheet.Range("A1:J10").NumberFormat = Value

                            ' When the host version number is above 11, the chart is refreshed and
                            ' DoEvents lets pending window messages run before Update is called.
                            If Val(PPApp.Version) > 11 Then
                                oChart.Refresh()
                                System.Windows.Forms.Application.DoEvents()
                            End If

                            ' Update writes the changes back into the embedded object, and Quit
                            ' closes the chart server. Both must run before the COM references are
                            ' released.
                            oChart.Application.Update()
                            oChart.Application.Quit()

                            ReleaseCOMObjects(oCDSheet)
                            ReleaseCOMObjects(oChart)
                        End If
                    Else
                        ' An empty or non-numeric ResponseCount gives Val 0, so it counts as no
                        ' responses. The "False" test is case-sensitive.
                        If Not Val(m_oSelectedSlide.Tags.Item("ResponseCount")) > 0 OrElse m_oSelectedSlide.Tags.Item("ResponsesGathered") = "False" Then
                            'just make current shapes have text
                            UpdatePercentageText(m_oSelectedSlide, False)
                        Else 'actual response values exist
                            ' The plain "0" format repopulates from the ChartStringStd tag. Every
                            ' percentage format uses ChartStringStdPer instead.
                            If Value = "0" Then
                                'add standard values to new format
                                PopulatePercentages(m_oSelectedSlide, m_oSelectedSlide.Tags.Item("ChartStringStd"), Value)
                            Else
                                'add percentage values to new format
                                PopulatePercentages(m_oSelectedSlide, m_oSelectedSlide.Tags.Item("ChartStringStdPer"), Value)
                            End If
                        End If
                    End If
                End If

                Finally
                    ' Because this runs in Finally, the culture is restored even when a chart or
                    ' shape call throws.
                    If bCultureSet = True Then
                        RestoreCulture()
                    End If
                End Try
            End Set
        End Property

        ''' <summary>
        ''' The enum is stored as its numeric string and read back with Val. For example, a value of
        ''' 2 is kept as "2".
        ''' </summary>
        <System.ComponentModel.Category("chartsettings"), _
            System.ComponentModel.Description("ChartColorsDes")> _
        Public Property ChartColors() As TPPresentationSettings.TPChartColors
            Get
                If m_oSelectedSlide.Tags.Item("ChartColors") <> "" Then
                    Return Val(m_oSelectedSlide.Tags.Item("ChartColors"))
                Else
                    Return m_oSettings.PresentationSettings.ChartColors
                End If
            End Get
            Set(ByVal Value As TPPresentationSettings.TPChartColors)
                ' bIsPie is set True for the column, pie, doughnut and 2D bar types in the Select
                ' below, and those types skip the recolouring block. Only other chart types are
                ' recoloured.
                Dim bIsPie As Boolean = False
                Dim bCultureSet As Boolean = SetCulture()

                ' The tag is written before the chart is touched, so the chosen setting persists
                ' even if the chart update below fails.
                m_oSelectedSlide.Tags.Add("ChartColors", CStr(Value))

                Dim oChart As Graph.Chart
                ' Any failure inside this block lands in the Catch, including a missing TPChart
                ' shape. If the lookup itself failed, oChart is still Nothing there.
                Try
                    Dim oCType As Charts.TPChartType = Val(m_oSelectedSlide.Shapes.Item("TPChart").Tags.Item("ChartType"))

                    Select Case oCType
                        Case Charts.TPChartType.ThreeDColumn, Charts.TPChartType.TwoDColumn
                            bIsPie = True
                        Case Charts.TPChartType.ThreeDPie, Charts.TPChartType.TwoDPie
                            bIsPie = True
                        Case Charts.TPChartType.ThreeDDoughnut, Charts.TPChartType.TwoDDoughnut
                            bIsPie = True
                        Case Charts.TPChartType.TwoDBar
                            bIsPie = True
                    End Select

                    If bIsPie = False Then
                        Dim sIndex As String = ""

                        oChart = m_oSelectedSlide.Shapes.Item("TPChart").OLEFormat.Object

                        ' A slide-level ChartColorIndices tag overrides the presentation-wide
                        ' index list.
                        If m_oSelectedSlide.Tags.Item("ChartColorIndices") <> "" Then
                            sIndex = m_oSelectedSlide.Tags.Item("ChartColorIndices")
                        Else
                            sIndex = m_oSettings.ChartColorIndices
                        End If

                        ' UserDefined colours the chart from the index list, and ColorScheme
                        ' passes an empty list. CorrectIncorrect marks points from the slide's
                        ' Values tag. Any other value recolours nothing, but the chart is still
                        ' refreshed, updated and closed.
                        If Value = TPPresentationSettings.TPChartColors.UserDefined Then
                            m_oCharts.SetChartColors(oChart, Val(m_oSelectedSlide.Shapes.Item("TPChart").Tags.Item("ChartType")), sIndex, 0)
                        ElseIf Value = TPPresentationSettings.TPChartColors.ColorScheme Then
                            m_oCharts.SetChartColors(oChart, Val(m_oSelectedSlide.Shapes.Item("TPChart").Tags.Item("ChartType")), "", 0)

                            ' The answer count is taken as the number of paragraphs in the
                            ' TPAnswers text.
                            Dim iNumAnswers As Integer = m_oSelectedSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs.Count

                            'to match color scheme we will need to set the color of the first bar in a bar graph
                            'with more than 5 answers back to the forecolor of the first bar
                            If oChart.ChartType = Graph.XlChartType.xlBarClustered And iNumAnswers > 5 Then
                                ' Example: a clustered bar chart with 7 answers gets the fill
                                ' scheme colour of its sixth point reset. A chart with 5 answers
                                ' is left as SetChartColors drew it.
                                oChart.SeriesCollection(1).Points(6).Fill.ForeColor.SchemeColor = 10
                            End If
                        ElseIf Value = TPPresentationSettings.TPChartColors.CorrectIncorrect Then
                            m_oCharts.SetCorrectPoints(oChart, m_oSelectedSlide.Tags.Item("Values"), Val(m_oSelectedSlide.Shapes.Item("TPChart").Tags.Item("ChartType")), sIndex, 0)
                        End If

                        If Val(PPApp.Version) > 11 Then
                            oChart.Refresh()
                            System.Windows.Forms.Application.DoEvents()
                        End If

                        oChart.Application.Update()
                        oChart.Application.Quit()
                    End If
                Catch ex As Exception
                    'chart has not been created yet
                    CloseGraph(oChart)
                End Try

                ' The release sits outside the Try, so it runs on both the success path and the
                ' Catch path.
                ReleaseCOMObjects(oChart)

                If bCultureSet = True Then
                    RestoreCulture()
                End If
            End Set
        End Property

        ''' <summary>
        ''' The labels enum is stored as its numeric string, read back with Val, and falls back to
        ''' the presentation setting.
        ''' </summary>
        <System.ComponentModel.Category("chartsettings"), _
            System.ComponentModel.Description("ChartLabelsDes")> _
        Public Property ChartLabels() As TPPresentationSettings.TPChartLabels
            Get
                If m_oSelectedSlide.Tags.Item("ChartLabels") <> "" Then
                    Return Val(m_oSelectedSlide.Tags.Item("ChartLabels"))
                Else
                    Return m_oSettings.PresentationSettings.ChartLabels
                End If
            End Get
            Set(ByVal Value As TPPresentationSettings.TPChartLabels)
                Dim bIsFusion As Boolean = False
                Dim bCultureSet As Boolean = SetCulture()

                m_oSelectedSlide.Tags.Add("ChartLabels", CStr(Value))

                Try
                    ' The chart type is compared as text. Only the tag values "50" through "56"
                    ' select the fusion path; any other value, or an error while reading the tag,
                    ' leaves bIsFusion False.
                    Select Case m_oSelectedSlide.Shapes.Item("TPChart").Tags.Item("ChartType")
                        Case "50"
                            bIsFusion = True
                        Case "51"
                            bIsFusion = True
                        Case "52"
                            bIsFusion = True
                        Case "53"
                            bIsFusion = True
                        Case "54"
                            bIsFusion = True
                        Case "55"
                            bIsFusion = True
                        Case "56"
                            bIsFusion = True
                    End Select
                Catch ex As Exception

                End Try

                If bIsFusion = True Then
                    Try
                        ' Fusion charts have their bullets rebuilt from the answer paragraph
                        ' count, and any error from this is swallowed.
                        m_oCharts.SetFusionChartBullets(m_oSelectedSlide, m_oSelectedSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs.Count, True)
                    Catch ex As Exception

                    End Try
                Else
                    Dim oChart As Graph.Chart
                    Try
                        oChart = m_oSelectedSlide.Shapes.Item("TPChart").OLEFormat.Object
                        ' SetBullets reapplies the labels to the Graph chart using the number of
                        ' answer paragraphs.
                        m_oCharts.SetBullets(m_oSelectedSlide, oChart, m_oSelectedSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs.Count, False, False)

                        ' Legend entry lengths are reformatted, and the chart refreshed and
                        ' updated, only for Aliases labels on a chart with a legend. Quit runs on
                        ' every successful path.
                        If Value = TPPresentationSettings.TPChartLabels.Aliases AndAlso oChart.HasLegend Then
                            m_oCharts.FormatLegEntryLength(oChart)
                            If Val(PPApp.Version) > 11 Then
                                oChart.Refresh()
                                System.Windows.Forms.Application.DoEvents()
                            End If
                            oChart.Application.Update()
                        End If

                        oChart.Application.Quit()

                    Catch ex As Exception
                        ' On any failure the graph is closed, so the chart server is not left
                        ' running.
                        CloseGraph(oChart)
                    End Try
                    ReleaseCOMObjects(oChart)
                End If

                If bCultureSet = True Then
                    RestoreCulture()
                End If
            End Set
        End Property
#End Region

#Region "RR Settings"
        ''' <summary>
        ''' The stored tag string is converted implicitly to Boolean, so it must hold "True" or
        ''' "False".
        ''' </summary>
        <System.ComponentModel.Category("rrsettings"), _
            System.ComponentModel.Description("AutoAdvanceDes"), _
            System.ComponentModel.DefaultValue(False)> _
        Public Property AutoAdvance() As Boolean
            Get
                If m_oSelectedSlide.Tags.Item("AutoAdvance") <> "" Then
                    Return m_oSelectedSlide.Tags.Item("AutoAdvance")
                Else
                    Return m_oSettings.PresentationSettings.AutoAdvance
                End If
            End Get
            Set(ByVal Value As Boolean)
                ' ToString writes "True" or "False", which the getter's implicit conversion
                ' accepts.
                m_oSelectedSlide.Tags.Add("AutoAdvance", Value.ToString)
            End Set
        End Property

        ''' <summary>
        ''' There is no presentation fallback here, so an empty QuestionAlias tag yields an empty
        ''' title.
        ''' </summary>
        <System.ComponentModel.Description("TitleDes")> _
        Public Property Title() As String
            Get
                Return m_oSelectedSlide.Tags.Item("QuestionAlias")
            End Get
            Set(ByVal Value As String)
                m_oSelectedSlide.Tags.Add("QuestionAlias", Value)
            End Set
        End Property

        <System.ComponentModel.Category("rrsettings"), _
            System.ComponentModel.Description("CountdownSecondsDes"), _
            System.ComponentModel.DefaultValue(10)> _
        Public Property CountdownSeconds() As Integer
            Get
                ' The tag is read with Val, so a non-numeric tag gives 0 rather than an error.
                If m_oSelectedSlide.Tags.Item("CountdownSeconds") <> "" Then
                    Return Val(m_oSelectedSlide.Tags.Item("CountdownSeconds"))
                Else
                    Return m_oSettings.PresentationSettings.CountdownSeconds
                End If
            End Get
            Set(ByVal Value As Integer)
                ' Only values from 1 to 999 are accepted. For example, 0 or 1000 is ignored, and
                ' neither the tag nor the countdown shapes change.
                If Value > 0 And Value < 1000 Then
                    m_oSelectedSlide.Tags.Add("CountdownSeconds", Value.ToString)
                    Dim oShape As PowerPoint.Shape
                    Dim sCDType As String

                    Try
                        ' The loop walks the members of the CountdownNew group. If that shape is
                        ' missing, the lookup throws and the Catch below absorbs it.
                        For Each oShape In m_oSelectedSlide.Shapes.Item("CountdownNew").GroupItems

                            ' CDText and CDBall show the bare number. CDCloud shows the number
                            ' followed by the reminder text, singular when Value is 1 and plural
                            ' otherwise.
                            If oShape.Name = "CDText" Or oShape.Name = "CDBall" Then
                                'set text of seconds
                                oShape.TextFrame.TextRange.Text = Value

                            ElseIf oShape.Name = "CDCloud" Then
                                'set text of reminder
                                oShape.TextFrame.TextRange.Text = Value & IIf(Value = 1, " " & DISPLAYTEXT("Reminder-Second") & vbNewLine & DISPLAYTEXT("Reminder-Remaining"), " " & DISPLAYTEXT("Reminder-Seconds") & vbNewLine & DISPLAYTEXT("Reminder-Remaining"))
                            End If

                            ' CDType is read again for each group item. In each style, the CDText
                            ' font shrinks for three-digit values. Example: on Style_Timer, 120
                            ' gives size 18 and 45 gives 24. After CDText is handled in a matched
                            ' style, Exit For stops the loop, so group items after it are not
                            ' visited.
                            sCDType = m_oSelectedSlide.Shapes.Item("CountdownNew").Tags.Item("CDType")

                            Select Case sCDType
                                Case "Style_Letter" 'size is 24/34
                                    If oShape.Name = "CDText" Then
                                        oShape.TextFrame.TextRange.Text = Value
                                        If Value > 99 Then
                                            oShape.TextFrame.TextRange.Font.Size = 24
                                        Else
                                            oShape.TextFrame.TextRange.Font.Size = 34
                                        End If
                                        Exit For
                                    End If
                                Case "Style_Timer" 'size is 18/24
                                    If oShape.Name = "CDText" Then
                                        oShape.TextFrame.TextRange.Text = Value
                                        If Value > 99 Then
                                            oShape.TextFrame.TextRange.Font.Size = 18
                                        Else
                                            oShape.TextFrame.TextRange.Font.Size = 24
                                        End If
                                        Exit For
                                    End If
                                Case "Style_Candle" 'size is 20/24
                                    If oShape.Name = "CDText" Then
                                        oShape.TextFrame.TextRange.Text = Value
                                        If Value > 99 Then
                                            oShape.TextFrame.TextRange.Font.Size = 20
                                        Else
                                            oShape.TextFrame.TextRange.Font.Size = 24
                                        End If
                                        Exit For
                                    End If
                                Case "Style_DraleZa" 'size is 20/28
                                    If oShape.Name = "CDText" Then
                                        oShape.TextFrame.TextRange.Text = Value
                                        If Value > 99 Then
                                            oShape.TextFrame.TextRange.Font.Size = 20
                                        Else
                                            oShape.TextFrame.TextRange.Font.Size = 28
                                        End If
                                        Exit For
                                    End If
                                Case "Style_SecondHand" 'size is 30/40
                                    If oShape.Name = "CDText" Then
                                        oShape.TextFrame.TextRange.Text = Value
                                        If Value > 99 Then
                                            oShape.TextFrame.TextRange.Font.Size = 30
                                        Else
                                            oShape.TextFrame.TextRange.Font.Size = 40
                                        End If
                                        Exit For
                                    End If
                                Case "Style_Gemstone" 'size is 20/24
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

                        Next

                    Catch ex As Exception
                        ' if the countdown is not set, an exception occurs (the groupitems collection doesn't exist)
                        ' when it is changed in  the settings form.  Trap that error.
                    End Try

                    ' Only the last shape the loop referenced is released here.
                    ReleaseCOMObjects(oShape)
                End If
            End Set
        End Property

        ''' <summary>
        ''' The Editor attribute supplies the grid's editing control for the sound path. The getter
        ''' shows "(None)" when no tag is set.
        ''' </summary>
        <System.ComponentModel.Category("rrsettings"), _
            System.ComponentModel.Description("CountdownSoundDes"), _
            System.ComponentModel.Editor(GetType(System.Windows.Forms.Design.WindowsFormsComponentEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property CountdownSound() As String
            Get
                If m_oSelectedSlide.Tags.Item("CountdownSound") <> "" Then
                    Return m_oSelectedSlide.Tags.Item("CountdownSound")
                Else
                    Return "(None)"
                End If
            End Get
            Set(ByVal Value As String)
                ' A value of three characters or fewer, including an empty string, deletes the
                ' tag, so the getter shows "(None)" again.
                If Value.Length > 3 Then
                    ' The extension test ignores case. Example: "beep.wav" ends in ".WAV" and is
                    ' stored, while "tone.ogg" brings up the message and leaves the existing tag
                    ' unchanged.
                    If Value.ToUpper.EndsWith(".AIFF") Or _
                        Value.Substring(Value.Length - 3).ToUpper = ".AU" Or _
                        Value.Substring(Value.Length - 4).ToUpper = ".MID" Or _
                        Value.ToUpper.EndsWith(".MIDI") Or _
                        Value.Substring(Value.Length - 4).ToUpper = ".MP3" Or _
                        Value.Substring(Value.Length - 4).ToUpper = ".WAV" Or _
                        Value.Substring(Value.Length - 4).ToUpper = ".WMA" Then
                        m_oSelectedSlide.Tags.Add("CountdownSound", Value)
                    Else
                        TPMessageBox(DISPLAYTEXT("Settings-MsgSelectWav"), "DraleZa", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    End If
                Else 'Delete tag to add "(None) to the field
                    m_oSelectedSlide.Tags.Delete("CountdownSound")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The count is clamped to the range 1 to 10 before it is stored. For example, 0 becomes 1
        ''' and 15 becomes 10.
        ''' </summary>
        <System.ComponentModel.Description("NumResponsesDes")> _
        Public Property NumResponses() As Integer
            Get
                If m_oSelectedSlide.Tags.Item("NumResponses") <> "" Then
                    Return Val(m_oSelectedSlide.Tags.Item("NumResponses"))
                Else
                    Return m_oSettings.PresentationSettings.NumResponses
                End If
            End Get
            Set(ByVal Value As Integer)
                If Value < 1 Then
                    Value = 1
                End If

                If Value > 10 Then
                    Value = 10
                End If

                m_oSelectedSlide.Tags.Add("NumResponses", Value.ToString)

                ' The answer task pane is updated only when the host version number is above 11,
                ' the pane reports settings as opened, and it is showing the slide with the same
                ' SlideGUID.
                If Val(PPApp.Version) > 11 Then
                    If m_oAnsTaskPane.m_bSettingsOpened = True Then
                        If m_oAnsTaskPane.GetCurrentSlideGUID = m_oSelectedSlide.Tags.Item("SlideGUID") Then
                            'change the number of responses in the advanced task pane
                            m_oAnsTaskPane.setResponses(Value)
                        End If
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' The tag is stored as "True" or "False" and converted implicitly back to Boolean, falling
        ''' back to the presentation setting when it is empty.
        ''' </summary>
        <System.ComponentModel.Description("AllowDuplicatesDes")> _
        Public Property AllowDuplicates() As Boolean
            Get
                If m_oSelectedSlide.Tags.Item("AllowDuplicates") <> "" Then
                    Return m_oSelectedSlide.Tags.Item("AllowDuplicates")
                Else
                    Return m_oSettings.PresentationSettings.AllowDuplicates
                End If
            End Get
            Set(ByVal Value As Boolean)
                m_oSelectedSlide.Tags.Add("AllowDuplicates", Value.ToString)
            End Set
        End Property

        <System.ComponentModel.Description("HasResponsesDes")> _
        Public Property HasResponses() As Boolean
            Get
                ' AndAlso keeps an empty tag from being converted to Boolean. There is no
                ' presentation fallback, so an empty tag means False.
                If m_oSelectedSlide.Tags.Item("ResponsesGathered") <> "" AndAlso m_oSelectedSlide.Tags.Item("ResponsesGathered") Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal Value As Boolean)
                ' Setting the value writes the same ResponsesGathered tag that the
                ' ChartValueFormat setter reads when it chooses between refreshing text and
                ' repopulating percentages.
                m_oSelectedSlide.Tags.Add("ResponsesGathered", Value.ToString)
            End Set
        End Property
#End Region

    End Class
#End Region

End Class
End Namespace
