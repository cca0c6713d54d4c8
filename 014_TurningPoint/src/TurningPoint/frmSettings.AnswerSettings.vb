' Exposes one PowerPoint answer's chart label and point value as settings objects in the settings
' form, with ComponentModel category and description attributes. Answer data lives in the slide
' tags "AnswersAlias" and "Values" as DEL1-joined lists, one position per answer. Getters split a
' list and index it. Setters rebuild the whole list, write it back, and then refresh the embedded
' "TPChart" Graph chart, skipping chart types 50 to 56. Each setter wraps its work in SetCulture
' and RestoreCulture, and restores only when SetCulture reports a change.
#Region "Imports"

Imports Microsoft.Office.Interop
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports PowerpointHelper = TurningPoint.PPHelper.TPPowerPointHelper
Imports System.Management
#End Region

'This classed is used to modify presentation properties


Namespace TurningPoint
Partial Public Class frmSettings
    Inherits System.Windows.Forms.Form

#Region "Nested Classes/Enums/Structs"


    ''' <summary>
    ''' Pairs a file name with a language name.
    ''' </summary>
    Private Structure Langs
        Public FileName As String
        Public Language As String
    End Structure

#End Region

#Region "Private Classes"

#Region "GlobalizedObjects"
    Partial Private Class SlideSettings
        Inherits GlobalizedObject


        ''' <summary>
        ''' Keeps the slide so the settings read and write that slide's own tags.
        ''' </summary>
        Public Sub New(ByVal SelectedSlide As PowerPoint.Slide)
            m_oSelectedSlide = SelectedSlide
        End Sub


    End Class


    ''' <summary>
    ''' Edits one answer of one slide, selected by its position in the tag lists.
    ''' </summary>
    Private Class AnswerSettings
        Inherits GlobalizedObject


        Private m_oSelectedSlide As PowerPoint.Slide
        ''' <summary>
        ''' Zero-based position into the split tag lists.
        ''' </summary>
        Private m_iIndex As Integer
        Private _ChartLabel As String
        Private _AnswerValue As String

        Public Sub New(ByVal SelectedSlide As PowerPoint.Slide, ByVal AnswerIndex As Integer)
            m_oSelectedSlide = SelectedSlide
            ' Callers pass a 1-based answer number; answer 1 maps to element 0.
            m_iIndex = AnswerIndex - 1
        End Sub


#Region "Answer Label"
        <CategoryAttribute("answersettings"), _
        DefaultValueAttribute("No Value"), _
        DescriptionAttribute("ChartLabelDes")> _
        Public Property ChartLabel() As String
            Get
                ' An empty tag gives "". So does an index past the list: "A|B" has UBound 1, so
                ' index 2 returns "".
                If m_oSelectedSlide.Tags("AnswersAlias") <> "" Then
                    Dim strAnsArr() As String = Split(m_oSelectedSlide.Tags("AnswersAlias"), m_oSettings.DEL1)
                    If UBound(strAnsArr) >= m_iIndex Then
                        Return strAnsArr(m_iIndex)
                    Else
                        Return ""
                    End If
                Else
                    Return ""
                End If
            End Get
            Set(ByVal Value As String)
                Dim bCultureChanged As Boolean = SetCulture()
                Dim strAnsArr() As String = Split(m_oSelectedSlide.Tags("AnswersAlias"), m_oSettings.DEL1)
                Dim bDonut As Boolean = False

                ' Grows the list so the index exists and keeps earlier labels. The new gap slots
                ' are Nothing and join as empty text: setting index 3 on "A|B" yields
                ' "A|B||Value".
                If UBound(strAnsArr) < m_iIndex Then
                    ReDim Preserve strAnsArr(m_iIndex)
                End If
                ' The stored label never contains tab or vertical-tab characters.
                Value = Replace(Value, vbTab, " ")
                Value = Replace(Value, vbVerticalTab, " ")
                strAnsArr(m_iIndex) = Value
                Dim strAnswers As String = ""
                Dim i As Integer
                ' Every entry gets a leading DEL1. The Substring below strips the first one, so
                ' delimiters sit only between entries.
                For i = 0 To UBound(strAnsArr)
                    strAnswers &= m_oSettings.DEL1 & strAnsArr(i)
                Next
                m_oSelectedSlide.Tags.Add("AnswersAlias", strAnswers.Substring(m_oSettings.DEL1.Length))

                ' The tag is already saved before this block. A missing TPChart or TPAnswers
                ' shape, or any chart error, is swallowed and only skips the chart update.
                Try
                    ' Chart types "50" to "56" count as donut and get no bullet update. Any other
                    ' value, including an empty tag, goes on to SetBullets.
                    Select Case m_oSelectedSlide.Shapes("TPChart").Tags("ChartType")
                        Case "50" 'setting bDonut param
                            bDonut = True
                        Case "51"
                            bDonut = True
                        Case "52"
                            bDonut = True
                        Case "53"
                            bDonut = True
                        Case "54"
                            bDonut = True
                        Case "55"
                            bDonut = True
                        Case "56"
                            bDonut = True
                    End Select
                    If bDonut = False Then
                        Dim oChart As Graph.Chart
                        oChart = DirectCast(m_oSelectedSlide.Shapes("TPChart").OLEFormat.Object, Graph.Chart)
                        ' Passes the number of answer paragraphs so the bullets match the answers
                        ' on the slide.
                        m_oCharts.SetBullets(m_oSelectedSlide, oChart, m_oSelectedSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs.Count, False, False)

                        ' Above version 11, the chart is refreshed and pending window messages are
                        ' processed before the update.
                        If Val(PPApp.Version) > 11.0 Then
                            oChart.Refresh()
                            Application.DoEvents()
                        End If

                        ' Update pushes the changes into the slide object, and Quit closes the
                        ' chart's server before the COM reference is released.
                        oChart.Application.Update()
                        oChart.Application.Quit()
                        ReleaseCOMObjects(oChart)
                    End If
                Catch ex As Exception
                End Try
                ' Culture is restored only if SetCulture actually changed it.
                If bCultureChanged Then
                    RestoreCulture()
                End If
            End Set
        End Property
#End Region

#Region "Answer Value"

        <CategoryAttribute("answersettings"), _
       DescriptionAttribute("AnswerValueDes")> _
       Public Property AnswerValue() As String
            Get
                ' "No Value" is returned both for an empty tag and for an index past the list.
                If m_oSelectedSlide.Tags("Values") <> "" Then
                    Dim strValuesArr() As String = Split(m_oSelectedSlide.Tags("Values"), m_oSettings.DEL1)
                    If UBound(strValuesArr) >= m_iIndex Then
                        Return strValuesArr(m_iIndex)
                    Else
                        Return "No Value"
                    End If
                Else
                    Return "No Value"
                End If
            End Get
            Set(ByVal Value As String)
                Dim bCultureChanged As Boolean = SetCulture()
                Dim strValuesArr() As String = Split(m_oSelectedSlide.Tags("Values"), m_oSettings.DEL1)
                Dim bDonut As Boolean = False

                Try
                    ' Makes the list hold exactly one entry per answer paragraph, truncating or
                    ' padding it. If the TPAnswers shape cannot be read, the list stays as split.
                    If UBound(strValuesArr) <> m_oSelectedSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs.Count - 1 Then
                        ReDim Preserve strValuesArr(m_oSelectedSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs.Count - 1)
                    End If
                Catch ex As Exception

                End Try
                ' Still guarantees room for this answer even when it lies past the paragraph
                ' count.
                If UBound(strValuesArr) < m_iIndex Then
                    ReDim Preserve strValuesArr(m_iIndex)
                End If

                Dim bIsError As Boolean = False
                'Start checking for correct, incorrect, etc.
                Value = Trim(Value)
                Dim oChart As Graph.Chart = Nothing
                ' Numbers are accepted from -10000 to 10000 inclusive. "20000" is flagged as an
                ' error and stored as "No Value".
                If IsNumeric(Value) Then
                    'check for very large numbers
                    If Val(Value) < -10000 Or Val(Value) > 10000 Then
                        bIsError = True
                    End If
                Else
                    Dim vValue As String = Value.ToUpper
                    ' Text is matched case-insensitively and normalised, so "correct" becomes
                    ' "Correct". Any other text, such as "maybe", is an error.
                    Select Case vValue
                        Case "CORRECT"
                            Value = "Correct"
                        Case "INCORRECT"
                            Value = "Incorrect"
                        Case "NO VALUE"
                            Value = "No Value"
                    End Select
                    If Value <> "Correct" And Value <> "Incorrect" And Value <> "No Value" Then
                        bIsError = True
                    End If
                End If
                If bIsError = False Then
                    strValuesArr(m_iIndex) = Value

                Else
                    strValuesArr(m_iIndex) = "No Value"
                End If
                Dim strValues As String = ""
                Dim i As Integer
                For i = 0 To UBound(strValuesArr)
                    ' Empty or padded slots are written as "No Value".
                    strValues = CStr(strValues & m_oSettings.DEL1 & IIf(strValuesArr(i) = "", "No Value", strValuesArr(i)))
                Next
                ' When any answer is Correct, every "No Value" becomes "Incorrect": "Correct|No
                ' Value|5" is saved as "Correct|Incorrect|5". Only the joined string changes;
                ' strValuesArr keeps its entry, and that entry is what goes to the task pane
                ' below.
                If InStr(strValues, "Correct") <> 0 Then
                    strValues = strValues.Replace("No Value", "Incorrect")
                End If
                m_oSelectedSlide.Tags.Add("Values", strValues.Substring(m_oSettings.DEL1.Length))

                Dim strChartColors As String
                ' A slide-level ChartColors tag overrides the presentation setting. Points are
                ' recoloured only when the mode is "2".
                If m_oSelectedSlide.Tags("ChartColors") <> "" Then
                    strChartColors = m_oSelectedSlide.Tags("ChartColors")
                Else
                    strChartColors = CStr(m_oSettings.PresentationSettings.ChartColors)
                End If
                If strChartColors = "2" Then
                    Try
                        'Check for regular bullets on donut charts
                        Select Case m_oSelectedSlide.Shapes("TPChart").Tags("ChartType")
                            Case "50" 'setting bDonut param
                                bDonut = True
                            Case "51"
                                bDonut = True
                            Case "52"
                                bDonut = True
                            Case "53"
                                bDonut = True
                            Case "54"
                                bDonut = True
                            Case "55"
                                bDonut = True
                            Case "56"
                                bDonut = True
                        End Select
                        If bDonut = False Then
                            oChart = DirectCast(m_oSelectedSlide.Shapes("TPChart").OLEFormat.Object, Graph.Chart)

                            Dim chartColorIndices As String
                            ' A slide-level ChartColorIndices tag overrides the global indices.
                            If m_oSelectedSlide.Tags("ChartColorIndices") <> "" Then
                                chartColorIndices = m_oSelectedSlide.Tags("ChartColorIndices")
                            Else
                                chartColorIndices = m_oSettings.ChartColorIndices
                            End If

                            ' Reads the Values tag just written, so the recolouring reflects the
                            ' normalised list. The chart type tag is converted to the TPChartType
                            ' enum.
                            m_oCharts.SetCorrectPoints(oChart, m_oSelectedSlide.Tags("Values"), CType(CInt(Val(m_oSelectedSlide.Shapes("TPChart").Tags("ChartType"))), Charts.TPChartType), chartColorIndices, 0)
                            If Val(PPApp.Version) > 11.0 Then
                                oChart.Refresh()
                                Application.DoEvents()
                            End If
                            oChart.Application.Update()
                            oChart.Application.Quit()
                        End If


                    Catch ex As Exception
                    End Try

                    ' Runs outside the Try so the chart reference is released even after an error.
                    ' For donut charts oChart is still Nothing.
                    ReleaseCOMObjects(oChart)
                End If

                ' Syncs the task pane's value combo only above version 11, only while its settings
                ' are open, and only when the pane shows this same slide by SlideGUID.
                If Val(PPApp.Version) > 11.0 AndAlso m_oAnsTaskPane.m_bSettingsOpened AndAlso m_oAnsTaskPane.GetCurrentSlideGUID() = m_oSelectedSlide.Tags("SlideGUID") Then
                    m_oAnsTaskPane.FillAnsValCombos(m_iIndex, strValuesArr(m_iIndex))
                End If
                If bCultureChanged Then
                    RestoreCulture()
                End If
            End Set
        End Property

#End Region


    End Class
#End Region

#Region "ToolStripSettingsControls"
    ''' <summary>
    ''' Names the kinds of settings object the form can show; the members take values 0 through 10
    ''' in declaration order.
    ''' </summary>
    Public Enum SettingTypes
        PresentationSettings
        SlideSettings
        AnswerSettings
        PartLeaderboardSettings
        TeamLeaderboardSettings
        FastestRespondersSettings
        RankingSettings
        TextSlideSettings
        M2MSlideSettings
        RacingSlideSettings
        WagerSlideSettings              'Wager slide settings
    End Enum
#End Region

#End Region

End Class
End Namespace
