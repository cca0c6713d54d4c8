' Lets the user preview seven sample chart styles and then put the chosen style onto slides in the
' open PowerPoint presentation. Each chart button records an index from 1 to 7 in
' m_iSelectedChart, marks itself as the selected button and calls ToggleChart with a matching code
' from 50 to 56. ToggleChart turns a .swf movie and its .xml data file from the FusionCharts
' folder into file URLs and plays them in oChartSample. The two apply buttons map the same index
' to a Charts.TPChartType. They then walk either the selected slides or every slide, adding charts
' through m_oCharts and m_oSlides.
Imports Microsoft.Office.Interop.PowerPoint

Namespace TurningPoint
Public Class frmSampleCharts
    ''' <summary>
    ''' The selected chart as an index from 1 to 7, written by the chart buttons and read by both
    ''' apply handlers. It starts at 1 so that it matches the 3D column preview shown on Load.
    ''' </summary>
    Public m_iSelectedChart As Integer = 1
    ''' <summary>
    ''' Sets the form and button captions from localized text looked up by key. It must run after
    ''' InitializeComponent, because it writes to controls that InitializeComponent creates.
    ''' </summary>
    Private Sub SetFormText()
        Me.Text = "TurningPoint - " & DISPLAYTEXT("TBar-SampleCharts")
        btnClose.Text = DISPLAYTEXT("Delete-Close")
        btn3DColumn.Text = DISPLAYTEXT("TBar-3DColumnChart")
        btn2DColumn.Text = DISPLAYTEXT("TBar-2DColumnChart")
        btn3DPie.Text = DISPLAYTEXT("TBar-3DPieChart")
        btn2DPie.Text = DISPLAYTEXT("TBar-2DPieChart")
        btn3DDoughnut.Text = DISPLAYTEXT("TBar-3DDoughnutChart")
        btn2DDoughnut.Text = DISPLAYTEXT("TBar-2DDoughnutChart")
        btn2DBar.Text = DISPLAYTEXT("TBar-2DBarChart")
        btnApplyAll.Text = DISPLAYTEXT("ApplyToAllSlides")
        btnApplySelected.Text = DISPLAYTEXT("ApplyToSelectedSlides")
        lnkCantSee.Text = DISPLAYTEXT("Flash-CannotSee")
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' InitializeComponent must run first, because RTLAlignForm and SetFormText both work on the
    ''' controls it creates.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        RTLAlignForm(Me)
        ' Add any initialization after the InitializeComponent() call.
        SetFormText()
    End Sub

    ''' <summary>
    ''' Every chart button handler has the same shape. It stores its index n, gives all seven
    ''' buttons a background again so that only one looks selected, and previews code 49 + n. For
    ''' example, 2D pie stores 4 and previews 53.
    ''' </summary>
    Private Sub btn3DColumn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn3DColumn.Click
        ' Stays in step with the Select Case in both apply handlers, where 1 maps to ThreeDColumn.
        m_iSelectedChart = 1
        btn3DColumn.BackgroundImage = My.Resources.ChartSampleButtonSelected
        btn2DColumn.BackgroundImage = My.Resources.ChartSampleButton
        btn3DPie.BackgroundImage = My.Resources.ChartSampleButton
        btn2DPie.BackgroundImage = My.Resources.ChartSampleButton
        btn3DDoughnut.BackgroundImage = My.Resources.ChartSampleButton
        btn2DDoughnut.BackgroundImage = My.Resources.ChartSampleButton
        btn2DBar.BackgroundImage = My.Resources.ChartSampleButton
        ToggleChart(50)
    End Sub

    ''' <summary>
    ''' Index 2 maps to TwoDColumn when applied and previews code 51.
    ''' </summary>
    Private Sub btn2DColumn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn2DColumn.Click
        m_iSelectedChart = 2
        btn3DColumn.BackgroundImage = My.Resources.ChartSampleButton
        btn2DColumn.BackgroundImage = My.Resources.ChartSampleButtonSelected
        btn3DPie.BackgroundImage = My.Resources.ChartSampleButton
        btn2DPie.BackgroundImage = My.Resources.ChartSampleButton
        btn3DDoughnut.BackgroundImage = My.Resources.ChartSampleButton
        btn2DDoughnut.BackgroundImage = My.Resources.ChartSampleButton
        btn2DBar.BackgroundImage = My.Resources.ChartSampleButton
        ToggleChart(51)
    End Sub

    ''' <summary>
    ''' Index 3 maps to ThreeDPie when applied and previews code 52.
    ''' </summary>
    Private Sub btn3DPie_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn3DPie.Click
        m_iSelectedChart = 3
        btn3DColumn.BackgroundImage = My.Resources.ChartSampleButton
        btn2DColumn.BackgroundImage = My.Resources.ChartSampleButton
        btn3DPie.BackgroundImage = My.Resources.ChartSampleButtonSelected
        btn2DPie.BackgroundImage = My.Resources.ChartSampleButton
        btn3DDoughnut.BackgroundImage = My.Resources.ChartSampleButton
        btn2DDoughnut.BackgroundImage = My.Resources.ChartSampleButton
        btn2DBar.BackgroundImage = My.Resources.ChartSampleButton
        ToggleChart(52)
    End Sub

    ''' <summary>
    ''' Index 4 maps to TwoDPie when applied and previews code 53.
    ''' </summary>
    Private Sub btn2DPie_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn2DPie.Click
        m_iSelectedChart = 4
        btn3DColumn.BackgroundImage = My.Resources.ChartSampleButton
        btn2DColumn.BackgroundImage = My.Resources.ChartSampleButton
        btn3DPie.BackgroundImage = My.Resources.ChartSampleButton
        btn2DPie.BackgroundImage = My.Resources.ChartSampleButtonSelected
        btn3DDoughnut.BackgroundImage = My.Resources.ChartSampleButton
        btn2DDoughnut.BackgroundImage = My.Resources.ChartSampleButton
        btn2DBar.BackgroundImage = My.Resources.ChartSampleButton
        ToggleChart(53)
    End Sub

    ''' <summary>
    ''' Index 5 maps to ThreeDDoughnut when applied and previews code 54.
    ''' </summary>
    Private Sub btn3DDoughnut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn3DDoughnut.Click
        m_iSelectedChart = 5
        btn3DColumn.BackgroundImage = My.Resources.ChartSampleButton
        btn2DColumn.BackgroundImage = My.Resources.ChartSampleButton
        btn3DPie.BackgroundImage = My.Resources.ChartSampleButton
        btn2DPie.BackgroundImage = My.Resources.ChartSampleButton
        btn3DDoughnut.BackgroundImage = My.Resources.ChartSampleButtonSelected
        btn2DDoughnut.BackgroundImage = My.Resources.ChartSampleButton
        btn2DBar.BackgroundImage = My.Resources.ChartSampleButton
        ToggleChart(54)
    End Sub

    ''' <summary>
    ''' Index 6 maps to TwoDDoughnut when applied and previews code 55.
    ''' </summary>
    Private Sub btn2DDoughnut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn2DDoughnut.Click
        m_iSelectedChart = 6
        btn3DColumn.BackgroundImage = My.Resources.ChartSampleButton
        btn2DColumn.BackgroundImage = My.Resources.ChartSampleButton
        btn3DPie.BackgroundImage = My.Resources.ChartSampleButton
        btn2DPie.BackgroundImage = My.Resources.ChartSampleButton
        btn3DDoughnut.BackgroundImage = My.Resources.ChartSampleButton
        btn2DDoughnut.BackgroundImage = My.Resources.ChartSampleButtonSelected
        btn2DBar.BackgroundImage = My.Resources.ChartSampleButton
        ToggleChart(55)
    End Sub

    ''' <summary>
    ''' Index 7 maps to TwoDBar when applied and previews code 56.
    ''' </summary>
    Private Sub btn2DBar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn2DBar.Click
        m_iSelectedChart = 7
        btn3DColumn.BackgroundImage = My.Resources.ChartSampleButton
        btn2DColumn.BackgroundImage = My.Resources.ChartSampleButton
        btn3DPie.BackgroundImage = My.Resources.ChartSampleButton
        btn2DPie.BackgroundImage = My.Resources.ChartSampleButton
        btn3DDoughnut.BackgroundImage = My.Resources.ChartSampleButton
        btn2DDoughnut.BackgroundImage = My.Resources.ChartSampleButton
        btn2DBar.BackgroundImage = My.Resources.ChartSampleButtonSelected
        ToggleChart(56)
    End Sub
    ''' <summary>
    ''' Picks a movie file and a data file from the FusionCharts folder for a code from 50 to 56 and
    ''' loads the pair into the preview control. The chart buttons are the only callers, and each
    ''' passes one of these seven codes.
    ''' </summary>
    Private Sub ToggleChart(ByVal iChartType As Integer)
        Dim sMovieURL As String, sDataURL As String
        Select Case iChartType
            Case 50
                sDataURL = m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) & "\3DColumn.xml"
                sMovieURL = m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) & "\Column3D.swf"
            Case 51
                sDataURL = m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) & "\2DColumn.xml"
                sMovieURL = m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) & "\Column2D.swf"
            Case 52
                sDataURL = m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) & "\3DPie.xml"
                sMovieURL = m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) & "\Pie3D.swf"
            Case 53
                sDataURL = m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) & "\2DPie.xml"
                sMovieURL = m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) & "\Pie2D.swf"
            Case 54
                sDataURL = m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) & "\3DDoughnut.xml"
                sMovieURL = m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) & "\Doughnut3D.swf"
            Case 55
                sDataURL = m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) & "\2DDoughnut.xml"
                sMovieURL = m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) & "\Doughnut2D.swf"
            Case 56
                sDataURL = m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) & "\2DBar.xml"
                sMovieURL = m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) & "\Bar2D.swf"
        End Select
        sMovieURL = "file:///" & Replace(sMovieURL, "\", "/")
        sDataURL = "file:///" & Replace(sDataURL, "\", "/")
        ' The data file goes to the movie as its dataURL query parameter, so one movie can show
        ' whichever XML sample is passed.
        sMovieURL = sMovieURL & "?dataURL=" & sDataURL
        ' Loads the URL into layer 0 of the Flash control, replacing the preview already there,
        ' and then starts it playing.
        Me.oChartSample.LoadMovie(0, sMovieURL)
        Me.oChartSample.Playing = True
        Me.oChartSample.Play()

    End Sub
    ''' <summary>
    ''' Repeats the code 50 branch of ToggleChart, so the first preview is the 3D column chart,
    ''' which matches the starting value of m_iSelectedChart.
    ''' </summary>
    Private Sub frmSampleCharts_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sMovieURL As String, sDataURL As String
        sDataURL = m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) & "\3DColumn.xml"
        sMovieURL = m_oSettings.GetPath(Settings.TurningPointPaths.FusionCharts) & "\Column3D.swf"

        sMovieURL = "file:///" & Replace(sMovieURL, "\", "/")
        sDataURL = "file:///" & Replace(sDataURL, "\", "/")
        sMovieURL = sMovieURL & "?dataURL=" & sDataURL
        Me.oChartSample.LoadMovie(0, sMovieURL)
        Me.oChartSample.Playing = True
        Me.oChartSample.Play()

    End Sub

    ''' <summary>
    ''' Applies the selected chart type to the slides in the current selection of the active window,
    ''' with a progress form shown while it works. Nothing happens when no presentation is open.
    ''' </summary>
    Private Sub btnApplySelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplySelected.Click
        Dim bCancel As Boolean = False
        Dim iChartType As Charts.TPChartType
        ' Turns the 1 to 7 button index into the chart type that InsertChart expects. The table is
        ' the same as the one in btnApplyAll_Click.
        Select Case m_iSelectedChart
            Case 1
                iChartType = Charts.TPChartType.ThreeDColumn
            Case 2
                iChartType = Charts.TPChartType.TwoDColumn
            Case 3
                iChartType = Charts.TPChartType.ThreeDPie
            Case 4
                iChartType = Charts.TPChartType.TwoDPie
            Case 5
                iChartType = Charts.TPChartType.ThreeDDoughnut
            Case 6
                iChartType = Charts.TPChartType.TwoDDoughnut
            Case 7
                iChartType = Charts.TPChartType.TwoDBar
        End Select

        Dim oProgForm As frmProgress
        Dim i As Integer
        Dim oSlide As Slide
        Dim bShowLabels As Boolean
        ' With no presentation open, the handler does nothing and shows no progress form.
        If PPApp.Presentations.Count > 0 Then
            Try
                'Get the progress form for the Chart addition
                oProgForm = New frmProgress
                i = 1
                oProgForm.lblCaption.Text = DISPLAYTEXT("TBar-ProgressAddChart")
                oProgForm.PBar.Value = 0
                'Set the progress bar's maximum value to the number of slides
                oProgForm.PBar.Maximum = PPApp.ActiveWindow.Selection.SlideRange.Count
                oProgForm.Show()
                ' Lets the progress form paint before the loop starts. Unlike apply-to-all, this
                ' handler does not yield again inside the loop.
                System.Windows.Forms.Application.DoEvents()
                'Loop through each slide in the current selection
                For Each oSlide In PPApp.ActiveWindow.Selection.SlideRange
                    oProgForm.PBar.Value = i
                    ' A non-empty ChartLabels tag on the slide takes priority over the
                    ' presentation default. Val turns "1" into 1, so labels are shown; "0" or text
                    ' that is not a number gives 0, so labels stay hidden. Only when the tag is
                    ' empty does the presentation setting decide, and only the Bullets setting
                    ' shows labels.
                    bShowLabels = False
                    If oSlide.Tags("ChartLabels") <> "" Then
                        If Val(oSlide.Tags("ChartLabels")) = 1 Then
                            bShowLabels = True
                        End If
                    Else
                        If m_oSettings.PresentationSettings.ChartLabels = TPPresentationSettings.TPChartLabels.Bullets Then
                            bShowLabels = True
                        End If
                    End If
                    'Only insert charts on question slides
                    If oSlide.Tags("SlideGUID") <> "" AndAlso LCase(oSlide.Tags("ResponsesOnly")) <> "true" Then
                        If oSlide.Tags("SlideType") = "Q" Then
                            ' Only the slide, the chart type and the label choice change between
                            ' calls; the other flags are the same in every InsertChart call in
                            ' this form.
                            m_oCharts.InsertChart(oSlide, False, iChartType, bShowLabels, False, True, False, False)
                        End If
                    Else
                        ' Val reads the leading number of the version string, so "12.0" gives 12
                        ' and also accepts the object layout. "11.0" gives 11 and accepts only the
                        ' text layout.
                        If Val(PPApp.Version) > 11 Then
                            If oSlide.Layout = PpSlideLayout.ppLayoutObject Or oSlide.Layout = PpSlideLayout.ppLayoutText Then
                                ' As in apply-to-all, a chart is added only when
                                ' ConvertPowerPointSlide returns True.
                                If m_oSlides.ConvertPowerPointSlide(oSlide, False) Then
                                    m_oCharts.InsertChart(oSlide, False, iChartType, bShowLabels, False, True, False, False)
                                End If
                            End If
                        Else
                            If oSlide.Layout = PpSlideLayout.ppLayoutText Then
                                If m_oSlides.ConvertPowerPointSlide(oSlide, False) Then
                                    m_oCharts.InsertChart(oSlide, False, iChartType, bShowLabels, False, True, False, False)
                                End If
                            End If
                        End If

                    End If
                    i += 1

                Next
                oProgForm.Close()
                oProgForm = Nothing
                If bCancel Then
                    oSlide = Nothing
                    Exit Sub
                End If
                ' The loop variable still holds the last slide visited, and that COM reference is
                ' released here.
                ReleaseCOMObjects(oSlide)
            Catch ex As Exception
                ' Any exception thrown while slides are processed ends the loop and skips the
                ' remaining slides. The progress form is closed if it is showing, and then the
                ' message is reported.
                If oProgForm IsNot Nothing Then
                    If oProgForm.Visible = True Then
                        oProgForm.Close()
                        oProgForm = Nothing
                    End If

                End If
                TPMessageBox(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Does the same work as btnApplySelected_Click, with the same type mapping, label rule and
    ''' slide tests. It walks every slide of the active presentation instead of the selection.
    ''' </summary>
    Private Sub btnApplyAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyAll.Click
        Dim bCancel As Boolean = False
        Dim iChartType As Charts.TPChartType

        Select Case m_iSelectedChart
            Case 1
                iChartType = Charts.TPChartType.ThreeDColumn
            Case 2
                iChartType = Charts.TPChartType.TwoDColumn
            Case 3
                iChartType = Charts.TPChartType.ThreeDPie
            Case 4
                iChartType = Charts.TPChartType.TwoDPie
            Case 5
                iChartType = Charts.TPChartType.ThreeDDoughnut
            Case 6
                iChartType = Charts.TPChartType.TwoDDoughnut
            Case 7
                iChartType = Charts.TPChartType.TwoDBar
        End Select
        Dim oProgForm As frmProgress
        Dim i As Integer
        Dim oSlide As Slide
        Dim bShowLabels As Boolean
        ' With no presentation open, the handler does nothing.
        If PPApp.Presentations.Count > 0 Then
            Try
                'Get the progress form for the Chart addition
                oProgForm = New frmProgress
                i = 1
                oProgForm.lblCaption.Text = DISPLAYTEXT("TBar-ProgressAddChart")
                oProgForm.PBar.Value = 0
                'Set the progress bar's maximum value to the number of slides
                oProgForm.PBar.Maximum = PPApp.ActivePresentation.Slides.Count
                oProgForm.Show()
                'Loop through each slide in the currently selected presentation
                For Each oSlide In PPApp.ActivePresentation.Slides
                    oProgForm.PBar.Value = i
                    bShowLabels = False
                    ' The same label rule as in apply-to-selected: a non-empty tag wins, "1" shows
                    ' labels, and an empty tag falls back to the presentation's Bullets setting.
                    If oSlide.Tags("ChartLabels") <> "" Then
                        If Val(oSlide.Tags("ChartLabels")) = 1 Then
                            bShowLabels = True
                        End If
                    Else
                        If m_oSettings.PresentationSettings.ChartLabels = TPPresentationSettings.TPChartLabels.Bullets Then
                            bShowLabels = True
                        End If
                    End If
                    'Only insert charts on question slides
                    If oSlide.Tags("SlideGUID") <> "" AndAlso LCase(oSlide.Tags("ResponsesOnly")) <> "true" Then
                        If oSlide.Tags("SlideType") = "Q" Then
                            m_oCharts.InsertChart(oSlide, False, iChartType, bShowLabels, False, True, False, False)
                        End If
                    Else
                        ' On a version above 11, both object and text layouts are converted; on 11
                        ' and below, only the text layout is. A chart follows only when the
                        ' conversion returns True.
                        If Val(PPApp.Version) > 11 Then
                            If oSlide.Layout = PpSlideLayout.ppLayoutObject Or oSlide.Layout = PpSlideLayout.ppLayoutText Then
                                If m_oSlides.ConvertPowerPointSlide(oSlide, False) Then
                                    m_oCharts.InsertChart(oSlide, False, iChartType, bShowLabels, False, True, False, False)
                                End If

                            End If
                        Else
                            If oSlide.Layout = PpSlideLayout.ppLayoutText Then
                                If m_oSlides.ConvertPowerPointSlide(oSlide, False) Then
                                    m_oCharts.InsertChart(oSlide, False, iChartType, bShowLabels, False, True, False, False)
                                End If
                            End If
                        End If

                    End If
                    i += 1
                    ' Yields on every slide, so the progress bar repaints and the UI stays
                    ' responsive through a long presentation.
                    System.Windows.Forms.Application.DoEvents()
                Next
                oProgForm.Close()
                oProgForm = Nothing
                If bCancel Then
                    oSlide = Nothing
                    Exit Sub
                End If
                ' Releases the COM reference to the last slide that the loop left in oSlide.
                ReleaseCOMObjects(oSlide)
            Catch ex As Exception
                ' On any failure, the progress form is closed if it is showing, and the exception
                ' message is reported through TPMessageBox.
                If oProgForm IsNot Nothing Then
                    If oProgForm.Visible = True Then
                        oProgForm.Close()
                        oProgForm = Nothing
                    End If

                End If
                TPMessageBox(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Looks for an open form by the name frmFlashWarning and brings it forward if one exists, so
    ''' the warning is not opened twice. Otherwise the link is marked visited and a new warning is
    ''' shown modally, with CheckBox1 hidden.
    ''' </summary>
    Private Sub lnkCantSee_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkCantSee.LinkClicked
        If System.Windows.Forms.Application.OpenForms.Item("frmFlashWarning") IsNot Nothing Then
            System.Windows.Forms.Application.OpenForms.Item("frmFlashWarning").Focus()
        Else
            lnkCantSee.LinkVisited = True
            Dim frmFlashError As New frmFlashWarning
            frmFlashError.CheckBox1.Visible = False
            frmFlashError.ShowDialog()
        End If
    End Sub
End Class
End Namespace
