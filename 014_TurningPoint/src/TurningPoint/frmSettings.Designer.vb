Imports System.ComponentModel
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

Namespace TurningPoint
Partial Public Class frmSettings
    Inherits System.Windows.Forms.Form


#Region " private classes "

    Partial Private Class GlobalChanges
        Inherits GlobalizedObject

        <Category("chartsettings"), Description("ChartLabelsDes")> _
        Public Property ChartLabels() As TPPresentationSettings.TPChartLabels
            Get
                Return m_oSettings.PresentationSettings.ChartLabels
            End Get
            Set(ByVal Value As TPPresentationSettings.TPChartLabels)
                Dim bChngCulture As Boolean
                Dim oSlide As PowerPoint.Slide = Nothing
                'adding ability to save new chart label style to presentation
                m_oSettings.PresentationSettings.ChartLabels = Value
                '  changing culture (and preserving TPCultureInfo.CurrentCulture) is necessary when loading questions with formula answers
                bChngCulture = SetCulture()
                'Burst this template value back to existing slides
                For Each oSlide In PPApp.ActivePresentation.Slides
                    If oSlide.Tags("SlideGUID") <> "" Then
                        Dim fUseChart As Boolean
                        Dim oChart As Microsoft.Office.Interop.Graph.Chart
                        If oSlide.Tags("SlideType") = "Q" Then
                            oSlide.Tags.Add("ChartLabels", CStr(Value))
                        End If
                        Try
                            fUseChart = False

                            Select Case CInt(Val(oSlide.Shapes("TPChart").Tags("ChartType")))
                                Case Charts.TPChartType.ThreeDColumn, Charts.TPChartType.TwoDColumn, Charts.TPChartType.ThreeDPie, Charts.TPChartType.TwoDPie, Charts.TPChartType.ThreeDDoughnut, Charts.TPChartType.TwoDDoughnut, Charts.TPChartType.TwoDBar
                                    fUseChart = True
                            End Select

                            If fUseChart = False Then
                                oChart = oSlide.Shapes("TPChart").OLEFormat.Object
                                m_oCharts.SetBullets(oSlide, oChart, oSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(, ).Count, False, False)

                                If Value = TPPresentationSettings.TPChartLabels.Aliases Then
                                    'fix for 9977
                                    If oChart.HasLegend Then
                                        m_oCharts.FormatLegEntryLength(oChart)
                                        'running refresh in an effort to make slide export consistently work
                                        If Val(PPApp.Version) > 11 Then
                                            oChart.Refresh()
                                            System.Windows.Forms.Application.DoEvents()
                                        End If
                                        oChart.Application.Update()
                                    End If
                                End If
                                oChart.Application.Quit()
                                ReleaseCOMObjects(oChart)
                            Else 'chart type is fusion
                                Try
                                    m_oCharts.SetFusionChartBullets(oSlide, oSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(, ).Count, True)
                                Catch ex As Exception

                                End Try
                            End If

                        Catch ex2 As Exception

                        End Try
                    End If
                Next
                ReleaseCOMObjects(oSlide)
                If bChngCulture Then RestoreCulture()
            End Set
        End Property

        <Description("NumResponsesDes")> _
        Public Property NumResponses() As Integer
            Get
                Return m_oSettings.PresentationSettings.NumResponses
            End Get
            Set(ByVal Value As Integer)
                Dim oSlide As PowerPoint.Slide = Nothing
                If Value < 1 Then Value = 1
                If Value > 10 Then Value = 10
                m_oSettings.PresentationSettings.NumResponses = Value
                'Burst this template value back to existing slides
                For Each oSlide In PPApp.ActivePresentation.Slides
                    If oSlide.Tags("SlideGUID") <> "" Then
                        If oSlide.Tags("SlideType") = "Q" Then
                            oSlide.Tags.Add("NumResponses", CStr(Value))
                        End If
                    End If
                Next
                ReleaseCOMObjects(oSlide)
            End Set
        End Property

        <Description("AllowDuplicatesDes")> _
        Public Property AllowDuplicates() As Boolean
            Get
                Return m_oSettings.PresentationSettings.AllowDuplicates
            End Get
            Set(ByVal Value As Boolean)
                Dim oSlide As PowerPoint.Slide = Nothing
                m_oSettings.PresentationSettings.AllowDuplicates = Value
                'Burst this template value back to existing slides
                For Each oSlide In PPApp.ActivePresentation.Slides
                    If oSlide.Tags("SlideGUID") <> "" Then
                        If oSlide.Tags("SlideType") = "Q" Then
                            oSlide.Tags.Add("AllowDuplicates", CStr(Value))
                        End If
                    End If
                Next
                ReleaseCOMObjects(oSlide)
            End Set
        End Property

        <Category("chartsettings"), Description("ChartValueFormatDes")> _
        Public Property ChartValueFormat() As String
            Get
                Return m_oSettings.PresentationSettings.ChartValueFormat
            End Get
            Set(ByVal Value As String)
                Dim bChngCulture As Boolean
                If Value = "0" Or Value = "0%" Or Value = "0.0%" Or Value = "0.00%" Then
                    m_oSettings.PresentationSettings.ChartValueFormat = Value
                    '  changing culture (and preserving TPCultureInfo.CurrentCulture) is necessary when loading questions with formula answers
                    bChngCulture = SetCulture()
                    'Burst this template value back to existing slides
                    Dim bUseChart As Boolean
                    Dim oDataSheet As Microsoft.Office.Interop.Graph.DataSheet
                    Dim oChart As Microsoft.Office.Interop.Graph.Chart
                    Dim oSlide As PowerPoint.Slide = Nothing
                    Try
                        For Each oSlide In PPApp.ActivePresentation.Slides
                            If oSlide.Tags("SlideGUID") <> "" Then
                                If oSlide.Tags("SlideType") = "Q" Then
                                    Try
                                        bUseChart = False
                                        Select Case Val(oSlide.Shapes("TPChart").Tags("ChartType"))
                                            Case Charts.TPChartType.ThreeDColumn, Charts.TPChartType.TwoDColumn, Charts.TPChartType.ThreeDPie, Charts.TPChartType.TwoDPie, Charts.TPChartType.ThreeDDoughnut, Charts.TPChartType.TwoDDoughnut, Charts.TPChartType.TwoDBar
                                                bUseChart = True
                                        End Select

                                        If bUseChart = False Then
                                            oChart = oSlide.Shapes("TPChart").OLEFormat.Object
                                            oDataSheet = oChart.Application.DataSheet
                                            'fix for 9977
                                            m_oShowbar.ToggleChart(Value)
                                            oDataSheet.Range("A1:J10").NumberFormat = Value
                                            'running refresh in an effort to make slide export consistently work
                                            If Val(PPApp.Version) > 11 Then
                                                oChart.Refresh()
                                                System.Windows.Forms.Application.DoEvents()
                                            End If
                                            oChart.Application.Update()
                                            oChart.Application.Quit()
                                            ReleaseCOMObjects(oDataSheet)
                                            ReleaseCOMObjects(oChart)
                                        End If
                                    Catch ex2 As Exception

                                    End Try
                                    oSlide.Tags.Add("ValueFormat", Value)
                                End If
                            End If
                        Next
                    Finally
                        ReleaseCOMObjects(oSlide)
                        If bChngCulture Then RestoreCulture()
                    End Try
                End If
            End Set
        End Property
    End Class

    Private Class TPInformation
        Inherits GlobalizedObject

        Private m_oActivation As ZaltaRo.ZaltaRo = New ZaltaRo.ZaltaRo(m_oResponseDevices.m_oGarmeNex)
        Private _Language As String = CType(DISPLAYTEXT.Item("CurLanguage"), String)
        Private _LicenseCode As String = "NA"
        Private _ExpirationDate As String = "NA"

        <Category("tpinfo"), Description("UpdateNotificationDes")> _
        Public Property UpdateNotification() As Boolean
            Get
                Return m_oSettings.UpdateNotification
            End Get
            Set(ByVal Value As Boolean)
                m_oSettings.UpdateNotification = Value
            End Set
        End Property

        <Category("tpinfo"), Description("LanguageDes")> _
        Public ReadOnly Property Language() As String
            Get
                Return _Language
            End Get
        End Property

        <[ReadOnly](True), Category("tpinfo"), Description("TurningPointVersionDes")> _
        Public ReadOnly Property TurningPointVersion() As String
            Get
                Dim oAssembly As System.Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
                TurningPointVersion = oAssembly.GetName().Version.ToString
            End Get
        End Property

        <Category("licenseinfo"), Description("LicenseCodeDes")> _
        Public ReadOnly Property LicenseCode() As String
            Get
                LicenseCode = m_oActivation.LicenseCode
            End Get
        End Property

        <Category("licenseinfo"), Description("CapacityDes")> _
        Public ReadOnly Property Capacity() As String
            Get
                Capacity = m_oActivation.Capacity
            End Get
        End Property

        <Category("licenseinfo"), Description("ExpirationDateDes")> _
        Public ReadOnly Property ExpirationDate() As String
            Get
                ExpirationDate = m_oActivation.ExpirationDate
            End Get
        End Property
    End Class

    Private Class TeamLeaderboardSettings
        Inherits GlobalizedObject
        Dim m_oSelectedSlide As PowerPoint.Slide
        Public Sub New(ByVal SelectedSlide As PowerPoint.Slide)
            m_oSelectedSlide = SelectedSlide
        End Sub

        <Category("leaderboardsettings"), Description("AccumulatePointsDes")> _
        Public Property AccumulatePoints As Boolean
            Get
                If m_oSelectedSlide.Tags("AccumulatePoints") = "True" Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                m_oSelectedSlide.Tags.Add("AccumulatePoints", value)
            End Set
        End Property
        <Category("leaderboardsettings"), Description("TeamsInLeaderboardDes")> _
        Public Property TeamsInLeaderboard As Integer
            Get
                If m_oSelectedSlide.Tags("TeamsInLeaderboard") <> "" Then
                    Return Val(m_oSelectedSlide.Tags("TeamsInLeaderboard"))
                Else
                    Return m_oSettings.PresentationSettings.TeamsInLeaderboard
                End If
            End Get
            Set(ByVal value As Integer)
                If value < 1 Then value = 1
                If value > 20 Then value = 20
                m_oSelectedSlide.Tags.Add("TeamsInLeaderboard", CStr(value))
            End Set
        End Property
    End Class

    Private Class ParticipantLeaderboardSettings
        Inherits GlobalizedObject
        Dim m_oSelectedSlide As PowerPoint.Slide
        Public Sub New(ByVal SelectedSlide As PowerPoint.Slide)
            m_oSelectedSlide = SelectedSlide
        End Sub

        <Category("leaderboardsettings"), Description("AccumulatePointsDes")> _
        Public Property AccumulatePoints As Boolean
            Get
                If m_oSelectedSlide.Tags("AccumulatePoints") = "True" Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                m_oSelectedSlide.Tags.Add("AccumulatePoints", value)
            End Set
        End Property

        <Category("leaderboardsettings"), Description("ParticipantsInLeaderboardDes")> _
        Public Property ParticipantsInLeaderboard As Integer
            Get
                If m_oSelectedSlide.Tags("PartsInLeaderboard") <> "" Then
                    Return Val(m_oSelectedSlide.Tags("PartsInLeaderboard"))
                Else
                    Return m_oSettings.PresentationSettings.ParticipantsInLeaderboard
                End If
            End Get
            Set(ByVal value As Integer)
                If value < 1 Then value = 1
                If value > 20 Then value = 20
                m_oSelectedSlide.Tags.Add("PartsInLeaderboard", CStr(value))
            End Set
        End Property
    End Class

    Private Class FastestRespondersSettings
        Inherits GlobalizedObject
        Dim m_oSelectedSlide As PowerPoint.Slide
        Public Sub New(ByVal SelectedSlide As PowerPoint.Slide)
            m_oSelectedSlide = SelectedSlide
        End Sub

        <Category("leaderboardsettings"), Description("MaxRespondersDes")> _
        Public Property MaxResponders As Integer
            Get
                If m_oSelectedSlide.Tags("MaxResponders") <> "" Then
                    Return Val(m_oSelectedSlide.Tags("MaxResponders"))
                Else
                    Return m_oSettings.PresentationSettings.MaxResponders
                End If
            End Get
            Set(ByVal value As Integer)
                If value < 1 Then value = 1
                If value > 20 Then value = 20
                m_oSelectedSlide.Tags.Add("MaxResponders", CStr(value))
            End Set
        End Property
    End Class

    Private Class RankingSettings
        Inherits GlobalizedObject
        Dim m_oSelectedSlide As PowerPoint.Slide
        Public Sub New(ByVal SelectedSlide As PowerPoint.Slide)
            m_oSelectedSlide = SelectedSlide
        End Sub

        <Category("rankingsettings"), Description("BubbleGroupingDes")> _
        Public Property BubbleGrouping() As Integer
            Get
                If m_oSelectedSlide.Tags("BubbleGrouping") <> "" Then
                    Return Val(m_oSelectedSlide.Tags("BubbleGrouping"))
                Else
                    Return m_oSettings.PresentationSettings.BubbleGrouping
                End If
            End Get
            Set(ByVal Value As Integer)
                m_oSelectedSlide.Tags.Add("BubbleGrouping", Value.ToString)
            End Set
        End Property

        <Category("rankingsettings"), Description("BubbleNameVisibleDes")> _
        Public Property BubbleNameVisible() As Boolean
            Get
                If m_oSelectedSlide.Tags("BubbleNameVisible") <> "" Then
                    Return m_oSelectedSlide.Tags("BubbleNameVisible")
                Else
                    Return m_oSettings.PresentationSettings.BubbleNameVisible
                End If
            End Get
            Set(ByVal Value As Boolean)
                m_oSelectedSlide.Tags.Add("BubbleNameVisible", Value.ToString)
            End Set
        End Property

        <Category("rankingsettings"), Description("BubbleSizeVisibleDes")> _
        Public Property BubbleSizeVisible() As Boolean
            Get
                If m_oSelectedSlide.Tags("BubbleSizeVisible") <> "" Then
                    Return m_oSelectedSlide.Tags("BubbleSizeVisible")
                Else
                    Return m_oSettings.PresentationSettings.BubbleSizeVisible
                End If
            End Get
            Set(ByVal Value As Boolean)
                m_oSelectedSlide.Tags.Add("BubbleSizeVisible", Value.ToString)
            End Set
        End Property

        <Category("rankingsettings"), Description("BubbleValueFormatDes")> _
        Public Property BubbleValueFormat() As String
            Get
                If m_oSelectedSlide.Tags("BubbleValueFormat") <> "" Then
                    Return m_oSelectedSlide.Tags("BubbleValueFormat")
                Else
                    Return m_oSettings.PresentationSettings.BubbleValueFormat
                End If
            End Get
            Set(ByVal Value As String)
                If Value = "0" Or Value = "0.0" Or Value = "0.00" Then
                    m_oSelectedSlide.Tags.Add("BubbleValueFormat", Value)
                Else
                    m_oSelectedSlide.Tags.Add("BubbleValueFormat", "0.0")
                End If
            End Set
        End Property
    End Class

    Partial Private Class TextSlideSettings
        Inherits GlobalizedObject
        Dim m_oSelectedSlide As PowerPoint.Slide

        <Description("NRMinimumDesc")> _
        Public Property NRMinimum() As String
            Get
                If m_oSelectedSlide.Tags("NRMinimum") <> "" Then
                    Return m_oSelectedSlide.Tags("NRMinimum")
                Else
                    Return ""
                End If
            End Get
            Set(ByVal Value As String)
                m_oSelectedSlide.Tags.Add("NRMinimum", Value)
            End Set
        End Property

        <Description("NRMaximumDesc")> _
        Public Property NRMaximum() As String
            Get
                If m_oSelectedSlide.Tags("NRMaximum") <> "" Then
                    Return m_oSelectedSlide.Tags("NRMaximum")
                Else
                    Return ""
                End If
            End Get
            Set(ByVal Value As String)
                m_oSelectedSlide.Tags.Add("NRMaximum", Value)
            End Set
        End Property

        <Description("FIBDisplayResultsDes")> _
        Public Property FIBDisplayResults() As Boolean
            Get
                If m_oSelectedSlide.Tags("FIBDisplayResults") = "True" Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal Value As Boolean)
                Dim fHaveKeywords As Boolean = False
                m_oSelectedSlide.Tags.Add("FIBDisplayResults", Value)
                For i As Integer = m_oSelectedSlide.Shapes.Count To 1 Step -1
                    If CBool(m_oSelectedSlide.Shapes(i).HasTable) Then
                        If m_oSelectedSlide.Shapes(i).Tags("IsResults") = "True" Then
                            If Value = False Then
                                m_oSelectedSlide.Shapes(i).Delete()
                            End If
                        ElseIf (m_oSelectedSlide.Shapes(i).Tags("IsKeywords") = "True") Then
                            If (Value) Then
                                m_oSelectedSlide.Shapes(i).Delete()
                            End If
                            fHaveKeywords = True
                        End If
                    End If
                Next i
                If Value = True Then
                    m_oSlides.AddResultsShape(m_oSelectedSlide)
                    If fHaveKeywords Then
                        m_oSlides.AddKeywordsShape(m_oSelectedSlide)
                    End If
                End If
            End Set
        End Property

        <Description("FIBNumResultsDes")> _
        Public Property FIBNumResults() As Integer
            Get
                If m_oSelectedSlide.Tags("FIBNumResults") <> "" Then
                    Return CInt(m_oSelectedSlide.Tags("FIBNumResults"))
                Else
                    Return m_oSettings.PresentationSettings.FIBNumResults
                End If
            End Get
            Set(ByVal Value As Integer)
                If Value > 0 And Value < 11 Then
                    m_oSelectedSlide.Tags.Add("FIBNumResults", CStr(Value))
                End If
            End Set
        End Property

        <Description("FIBIncludeOtherDes")> _
        Public Property FIBIncludeOther() As Boolean
            Get
                If m_oSelectedSlide.Tags("FIBIncludeOther") = "True" Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal Value As Boolean)
                m_oSelectedSlide.Tags.Add("FIBIncludeOther", CStr(Value))
            End Set
        End Property

        <Description("FIBDisplayKeywordsDes")> _
        Public Property FIBDisplayKeywords() As Boolean
            Get
                If m_oSelectedSlide.Tags("FIBDisplayKeywords") = "True" Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal Value As Boolean)
                m_oSelectedSlide.Tags.Add("FIBDisplayKeywords", CStr(Value))
                'Display Keywords shape
                Dim i As Integer
                For i = 1 To m_oSelectedSlide.Shapes.Count
                    If CBool(m_oSelectedSlide.Shapes(i).HasTable) Then
                        If m_oSelectedSlide.Shapes(i).Tags("IsKeywords") = "True" Then
                            If Value = True Then
                                Exit Property
                            Else
                                m_oSelectedSlide.Shapes(i).Delete()
                                Exit Property
                            End If
                        End If
                    End If
                Next
                If Value = True Then
                    m_oSlides.AddKeywordsShape(m_oSelectedSlide)
                End If
            End Set
        End Property
    End Class

#End Region

End Class
End Namespace
