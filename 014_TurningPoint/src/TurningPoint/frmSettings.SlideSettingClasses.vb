' Exposes one PowerPoint slide's settings to a property grid, keeping each value as a tag on that
' slide. When a tag is empty, most getters fall back to the matching value in
' m_oSettings.PresentationSettings, so the grid shows the inherited default. Each class wraps the
' slide passed to its constructor, and its setters write tags straight onto that slide. Several
' text-slide setters also update the answer task pane, but only when Val(PPApp.Version) > 11, the
' pane's settings are open and the pane shows the same slide (matched by the SlideGUID tag). The
' PRResponse properties all share one comma-separated "ResponseWeight" tag, one position each.
#Region "Imports"
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports System.Management
Imports Microsoft.Office.Interop
#End Region

Namespace TurningPoint
Partial Public Class frmSettings
    Inherits System.Windows.Forms.Form

#Region " Slide Specific Classes "

    Partial Private Class TextSlideSettings : Inherits GlobalizedObject

        <Description("CorrectPointValueDes")> _
            Public Property CorrectPointValue() As String
            Get
                ' PowerPoint's Tags returns an empty string for a tag that was never added. An
                ' empty tag therefore means the slide has no value of its own.
                If m_oSelectedSlide.Tags("CorrectPointValue") <> "" Then
                    Return m_oSelectedSlide.Tags("CorrectPointValue")
                Else
                    Return m_oSettings.PresentationSettings.CorrectPointValue
                End If
            End Get
            Set(ByVal Value As String)
                ' Value is a string compared with numbers, so it is converted before the range
                ' test. An empty value clears the slide's own value (the presentation default is
                ' shown again). Text that is not a number and values outside -10000 to 10000 are
                ' dropped without a message, and the tag keeps its old value.
                If Value = "" OrElse (IsNumeric(Value) AndAlso Value >= -10000 AndAlso Value <= 10000) Then
                    m_oSelectedSlide.Tags.Add("CorrectPointValue", Value.ToString)
                    ' Val reads the leading number of the version string. For example, "12.0"
                    ' gives 12 and updates the pane, while "11.0" gives 11 and skips it.
                    If Val(PPApp.Version) > 11 Then
                        If m_oAnsTaskPane.m_bSettingsOpened Then
                            ' Only the pane for this same slide is refreshed. A pane showing
                            ' another slide must not take this slide's values.
                            If m_oAnsTaskPane.GetCurrentSlideGUID() = m_oSelectedSlide.Tags("SlideGUID") Then
                                ' The tag was just stored empty, but the pane needs a concrete
                                ' number, so the presentation default is used for display only.
                                If CStr(Value) = "" Then
                                    Value = m_oSettings.PresentationSettings.CorrectPointValue
                                End If
                                ' The incorrect value is read through its property, so an empty
                                ' slide tag gives the pane the presentation default.
                                m_oAnsTaskPane.setDefaultValues(Value, IncorrectPointValue)
                            End If
                        End If
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Behaves like CorrectPointValue: it reads the slide tag first and falls back to the
        ''' presentation default when the tag is empty.
        ''' </summary>
        <Description("IncorrectPointValueDes")> _
            Public Property IncorrectPointValue() As String
            Get
                If m_oSelectedSlide.Tags("IncorrectPointValue") <> "" Then
                    Return m_oSelectedSlide.Tags("IncorrectPointValue")
                Else
                    Return m_oSettings.PresentationSettings.IncorrectPointValue
                End If
            End Get
            Set(ByVal Value As String)
                ' Same rule as the correct value. An empty value clears the slide's own value,
                ' while non-numeric text or a value outside -10000 to 10000 is ignored and leaves
                ' the tag unchanged. The string is converted to a number for the comparison, so
                ' "250" is stored and "20000" is dropped.
                If Value = "" OrElse (IsNumeric(Value) AndAlso Value >= -10000 AndAlso Value <= 10000) Then
                    m_oSelectedSlide.Tags.Add("IncorrectPointValue", Value.ToString)
                    If Val(PPApp.Version) > 11 Then
                        If m_oAnsTaskPane.m_bSettingsOpened Then
                            If m_oAnsTaskPane.GetCurrentSlideGUID() = m_oSelectedSlide.Tags("SlideGUID") Then
                                If CStr(Value) = "" Then
                                    Value = m_oSettings.PresentationSettings.IncorrectPointValue
                                End If
                                ' CorrectPointValue is read through its property, so the pane
                                ' receives the slide's own value or the presentation default.
                                m_oAnsTaskPane.setDefaultValues(CorrectPointValue, Value)
                            End If
                        End If
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Keywords has no presentation default, so a missing tag reads as an empty string. The
        ''' setter stores any text, including an empty string, without checks.
        ''' </summary>
        <Description("KeywordsDes")> _
            Public Property Keywords() As String
            Get
                If m_oSelectedSlide.Tags("Keywords") <> "" Then
                    Return m_oSelectedSlide.Tags("Keywords")
                Else
                    Return ""
                End If
            End Get
            Set(ByVal Value As String)
                m_oSelectedSlide.Tags.Add("Keywords", Value)
            End Set
        End Property

        ''' <summary>
        ''' There is no presentation fallback. Only the exact text "True" reads as True, so a
        ''' missing tag or any other text reads as False.
        ''' </summary>
        <Description("SpeedScoringDes")> _
            Public Property SpeedScoring() As Boolean
            Get
                If m_oSelectedSlide.Tags("SpeedScoring") = "True" Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal Value As Boolean)
                ' The Boolean is converted to its string form ("True" or "False") when stored,
                ' which matches the getter's comparison.
                m_oSelectedSlide.Tags.Add("SpeedScoring", Value)
            End Set
        End Property

        ''' <summary>
        ''' An empty tag falls back to the presentation setting. A stored tag must hold text that
        ''' CBool accepts, which ToString in the setter always provides.
        ''' </summary>
        <DefaultValue(False)> _
        <Category("rrsettings")> _
        <Description("AutoAdvanceDes")> _
            Public Property AutoAdvance() As Boolean
            Get
                If m_oSelectedSlide.Tags("AutoAdvance") <> "" Then
                    Return CBool(m_oSelectedSlide.Tags("AutoAdvance"))
                Else
                    Return m_oSettings.PresentationSettings.AutoAdvance
                End If
            End Get
            Set(ByVal Value As Boolean)
                m_oSelectedSlide.Tags.Add("AutoAdvance", Value.ToString)
            End Set
        End Property

        ''' <summary>
        ''' The title is kept under the "QuestionAlias" tag. It has no fallback, so a missing tag
        ''' reads as an empty string.
        ''' </summary>
        <Description("TitleDes")> _
        Public Property Title() As String
            Get
                Return m_oSelectedSlide.Tags("QuestionAlias")
            End Get
            Set(ByVal Value As String)
                m_oSelectedSlide.Tags.Add("QuestionAlias", Value)
            End Set
        End Property

        ''' <summary>
        ''' The getter converts the tag with Val, so "15" gives 15. An empty tag falls back to the
        ''' presentation countdown.
        ''' </summary>
        <DefaultValue(10)> _
        <Description("CountdownSecondsDes")> _
        <Category("rrsettings")> _
            Public Property CountdownSeconds() As Integer
            Get
                If m_oSelectedSlide.Tags("CountdownSeconds") <> "" Then
                    Return Val(m_oSelectedSlide.Tags("CountdownSeconds"))
                Else
                    Return m_oSettings.PresentationSettings.CountdownSeconds
                End If
            End Get
            Set(ByVal Value As Integer)
                ' Only 1 to 999 seconds are accepted. Zero, negative values and 1000 or more are
                ' ignored, and the old tag stays.
                If Value > 0 And Value < 1000 Then
                    m_oSelectedSlide.Tags.Add("CountdownSeconds", Value.ToString)
                    Dim shp As PowerPoint.Shape
                    Try
                        ' After storing the tag, the setter updates the text of the slide's
                        ' "CountdownNew" group so the visible countdown matches. If the slide has
                        ' no such group, the lookup throws and the empty Catch keeps the tag
                        ' change anyway.
                        For Each shp In m_oSelectedSlide.Shapes("CountdownNew").GroupItems
                            ' Only the first matching item is changed, then the loop exits.
                            ' "CDText" and "CDBall" show the bare number.
                            If shp.Name = "CDText" Or shp.Name = "CDBall" Then
                                shp.TextFrame.TextRange.Text = Value
                                Exit For
                            ElseIf shp.Name = "CDCloud" Then
                                ' "CDCloud" shows the number, a localized unit and, on a second
                                ' line, a localized "remaining" word. For example, 1 uses the
                                ' singular "Reminder-Second" text and 5 uses "Reminder-Seconds".
                                shp.TextFrame.TextRange.Text = Value & IIf(Value = 1, " " & DISPLAYTEXT("Reminder-Second") & vbCrLf & DISPLAYTEXT("Reminder-Remaining"), " " & DISPLAYTEXT("Reminder-Seconds") & vbCrLf & DISPLAYTEXT("Reminder-Remaining"))
                                Exit For
                            End If
                        Next
                    Catch ex As Exception
                    End Try
                    ' This runs after the Try block, so it runs whether or not the loop threw. shp
                    ' holds the last enumerated group item, or Nothing if none was reached.
                    ReleaseCOMObjects(shp)
                End If
            End Set
        End Property

        ''' <summary>
        ''' A missing tag is shown as "(None)", and the Editor attribute supplies the grid's editor
        ''' for picking the value.
        ''' </summary>
        <Description("CountdownSoundDes")> _
        <Category("rrsettings")> _
        <Editor(GetType(WindowsFormsComponentEditor), GetType(UITypeEditor))> _
            Public Property CountdownSound() As String
            Get
                If m_oSelectedSlide.Tags("CountdownSound") <> "" Then
                    Return m_oSelectedSlide.Tags("CountdownSound")
                Else
                    Return "(None)"
                End If
            End Get
            Set(ByVal Value As String)
                ' Because Or evaluates every operand, each Substring call runs. Requiring more
                ' than 3 characters keeps Substring(Value.Length - 4) in range.
                If Value.Length > 3 Then
                    ' The extension is compared case-insensitively. For example, "C:\a.Wav" ends
                    ' in ".WAV" and is stored, while "C:\a.ogg" shows the message and leaves the
                    ' tag unchanged.
                    If Value.ToUpper.EndsWith(".AIFF") Or _
                        Value.Substring(Value.Length - 3).ToUpper = ".AU" Or _
                        Value.Substring(Value.Length - 4).ToUpper = ".MID" Or _
                        Value.ToUpper.EndsWith(".MIDI") Or _
                        Value.Substring(Value.Length - 4).ToUpper = ".MP3" Or _
                        Value.Substring(Value.Length - 4).ToUpper = ".WAV" Or _
                        Value.Substring(Value.Length - 4).ToUpper = ".WMA" Then
                        m_oSelectedSlide.Tags.Add("CountdownSound", Value)
                    Else
                        TPMessageBox(DISPLAYTEXT("Settings-MsgSelectWav"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    End If
                Else
                    ' A value of 3 characters or fewer, such as an empty string, removes the tag,
                    ' so the getter shows "(None)" again.
                    m_oSelectedSlide.Tags.Delete("CountdownSound")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The answer state is kept in the "responsesgathered" tag. A missing tag reads as False.
        ''' </summary>
        <Description("HasResponsesDes")> _
        Public Property HasResponses() As Boolean
            Get
                If m_oSelectedSlide.Tags("responsesgathered") <> "" Then
                    Return CBool(m_oSelectedSlide.Tags("responsesgathered"))
                Else
                    Return False
                End If
            End Get
            Set(ByVal Value As Boolean)
                m_oSelectedSlide.Tags.Add("responsesgathered", Value.ToString)
            End Set
        End Property

        ''' <summary>
        ''' The getter shows "No Value" when the "Values" tag is empty. The setter stores either a
        ''' number or one of three fixed words.
        ''' </summary>
        <Category("answersettings")> _
        <Description("AnswerValueDes")> _
        Public Property AnswerValue() As String
            Get
                If m_oSelectedSlide.Tags("Values") <> "" Then
                    Return m_oSelectedSlide.Tags("Values")
                Else
                    Return "No Value"
                End If
            End Get
            Set(ByVal Value As String)
                ' The value is trimmed first, so " correct " is matched the same as "correct".
                Value = Trim(Value)
                System.Diagnostics.Debug.WriteLine(Value & " VALUE ")
                Dim bIllegalCharacter As Boolean
                ' A number within -10000 to 10000 is stored as typed. Outside that range it is
                ' flagged and replaced, for example "20000" becomes "No Value".
                If IsNumeric(Value) Then
                    If Value < -10000 Or Value > 10000 Then
                        bIllegalCharacter = True
                    End If
                Else
                    ' The three words are matched case-insensitively and rewritten with fixed
                    ' capitalization, so "incorrect" is stored as "Incorrect".
                    Select Case Value.ToUpper()
                        Case "CORRECT"
                            Value = "Correct"
                        Case "INCORRECT"
                            Value = "Incorrect"
                        Case "NO VALUE"
                            Value = "No Value"
                    End Select
                    ' Any other text, including an empty string (which IsNumeric rejects), is
                    ' flagged. For example, "maybe" becomes "No Value".
                    If Value <> "Correct" And Value <> "Incorrect" And Value <> "No Value" Then
                        bIllegalCharacter = True
                    End If
                End If
                ' Unlike the point-value setters, invalid input is still written, as "No Value",
                ' instead of leaving the old tag.
                If bIllegalCharacter Then
                    Value = "No Value"
                End If
                m_oSelectedSlide.Tags.Add("Values", Value)
                If Val(PPApp.Version) > 11 Then
                    If m_oAnsTaskPane.m_bSettingsOpened Then
                        If m_oAnsTaskPane.GetCurrentSlideGUID() = m_oSelectedSlide.Tags("SlideGUID") Then
                            ' The fill-in combo in the pane is refreshed under the same version,
                            ' open-pane and same-slide checks as the point values.
                            m_oAnsTaskPane.FillFIBCombo(Value)
                        End If
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' The constructor keeps the slide, and every property reads and writes that slide's tags
        ''' directly. A change is on the slide as soon as its setter returns.
        ''' </summary>
        Public Sub New(ByVal SelectedSlide As PowerPoint.Slide)
            MyBase.New()
            m_oSelectedSlide = SelectedSlide
        End Sub

    End Class

    ''' <summary>
    ''' Wraps a slide with only a title, an answer state and a polling cycle.
    ''' </summary>
    Private Class M2MSlideSettings : Inherits GlobalizedObject

        ''' <summary>
        ''' This is the slide whose tags all the properties below read and write.
        ''' </summary>
        Private m_oSelectedSlide As PowerPoint.Slide

        <Description("TitleDes")> _
        Public Property Title() As String
            Get
                Return m_oSelectedSlide.Tags("QuestionAlias")
            End Get
            Set(ByVal Value As String)
                m_oSelectedSlide.Tags.Add("QuestionAlias", Value)
            End Set
        End Property

        <Description("HasResponsesDes")> _
        Public Property HasResponses() As Boolean
            Get
                ' The answer state uses the "ResponsesGathered" tag. A missing tag reads as False.
                If m_oSelectedSlide.Tags("ResponsesGathered") <> "" Then
                    Return CBool(m_oSelectedSlide.Tags("ResponsesGathered"))
                Else
                    Return False
                End If
            End Get
            Set(ByVal Value As Boolean)
                m_oSelectedSlide.Tags.Add("ResponsesGathered", Value.ToString)
            End Set
        End Property

        <Description("PollingCycleDes")> _
        <Category("m2msettings")> _
        Public Property PollingCycle() As Integer
            Get
                ' The polling cycle is read with Val, for example "20" gives 20. An empty tag
                ' falls back to the presentation polling cycle.
                If m_oSelectedSlide.Tags("PollingCycle") <> "" Then
                    Return Val(m_oSelectedSlide.Tags("PollingCycle"))
                Else
                    Return m_oSettings.PresentationSettings.PollingCycle
                End If
            End Get
            Set(ByVal Value As Integer)
                ' Only 1 to 60 is accepted. Any other value is ignored and the old tag stays.
                If Value > 0 And Value < 61 Then
                    m_oSelectedSlide.Tags.Add("PollingCycle", Value.ToString)
                End If
            End Set
        End Property

        Public Sub New(ByVal SelectedSlide As PowerPoint.Slide)
            MyBase.New()
            m_oSelectedSlide = SelectedSlide
        End Sub

    End Class

    Partial Private Class SlideSettings : Inherits GlobalizedObject

        ''' <summary>
        ''' This is the slide whose "ResponseWeight" tag holds the weights for all PRResponse
        ''' properties.
        ''' </summary>
        Private m_oSelectedSlide As PowerPoint.Slide

        ''' <summary>
        ''' PRResponseN reads position N-1 of the comma-separated "ResponseWeight" tag. For example,
        ''' with "5,3,0" PRResponse1 gives 5 and PRResponse2 gives 3. An empty tag falls back to the
        ''' presentation's PRResponse1.
        ''' </summary>
        <Description("PRResponseDes")> _
                <Category("PRsettings")> _
         Public Property PRResponse1() As Integer
            Get
                If m_oSelectedSlide.Tags("ResponseWeight") <> "" Then
                    Dim strArray() As String = Split(m_oSelectedSlide.Tags("ResponseWeight"), ",")
                    Return Val(strArray(0))
                Else
                    Return m_oSettings.PresentationSettings.PRResponse1
                End If
            End Get
            Set(ByVal value As Integer)
                ' Weights from -100000 to 100000 are accepted. A value outside that range leaves
                ' the tag unchanged.
                If value >= -100000 And value <= 100000 Then
                    Dim ResponseWeight As String
                    ' When the tag exists, only position 0 is replaced and the list is joined
                    ' again, so the other weights keep their slide values.
                    If m_oSelectedSlide.Tags("ResponseWeight") <> "" Then
                        Dim strArray() As String = Split(m_oSelectedSlide.Tags("ResponseWeight"), ",")
                        strArray(0) = value.ToString
                        ResponseWeight = Join(strArray, ",")
                    Else
                        ' With no tag yet, the full list is built from the presentation defaults,
                        ' with this value in position 0. Dim strValues(10) makes 11 elements and
                        ' the last stays Nothing. Join therefore gives ten values and a trailing
                        ' comma, for example "7,d2,...,d10,".
                        Dim strValues(10) As String
                        strValues(0) = value.ToString
                        strValues(1) = m_oSettings.PresentationSettings.PRResponse2.ToString
                        strValues(2) = m_oSettings.PresentationSettings.PRResponse3.ToString
                        strValues(3) = m_oSettings.PresentationSettings.PRResponse4.ToString
                        strValues(4) = m_oSettings.PresentationSettings.PRResponse5.ToString
                        strValues(5) = m_oSettings.PresentationSettings.PRResponse6.ToString
                        strValues(6) = m_oSettings.PresentationSettings.PRResponse7.ToString
                        strValues(7) = m_oSettings.PresentationSettings.PRResponse8.ToString
                        strValues(8) = m_oSettings.PresentationSettings.PRResponse9.ToString
                        strValues(9) = m_oSettings.PresentationSettings.PRResponse10.ToString
                        ResponseWeight = Join(strValues, ",")
                    End If
                    m_oSelectedSlide.Tags.Add("ResponseWeight", ResponseWeight)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same scheme as PRResponse1, at position 1 of "ResponseWeight", with the presentation's
        ''' PRResponse2 as the fallback.
        ''' </summary>
        <Description("PRResponseDes")> _
                <Category("PRsettings")> _
         Public Property PRResponse2() As Integer
            Get
                If m_oSelectedSlide.Tags("ResponseWeight") <> "" Then
                    Dim strArray() As String = Split(m_oSelectedSlide.Tags("ResponseWeight"), ",")
                    Return Val(strArray(1))
                Else
                    Return m_oSettings.PresentationSettings.PRResponse2
                End If
            End Get
            Set(ByVal value As Integer)
                If value >= -100000 And value <= 100000 Then
                    Dim ResponseWeight As String
                    ' Replacing only position 1 keeps the weights already stored for the other
                    ' responses.
                    If m_oSelectedSlide.Tags("ResponseWeight") <> "" Then
                        Dim strArray() As String = Split(m_oSelectedSlide.Tags("ResponseWeight"), ",")
                        strArray(1) = value.ToString
                        ResponseWeight = Join(strArray, ",")
                    Else
                        ' With no tag yet, the presentation defaults fill every position except
                        ' position 1, which takes the new value.
                        Dim strValues(10) As String
                        strValues(0) = m_oSettings.PresentationSettings.PRResponse1.ToString
                        strValues(1) = value.ToString
                        strValues(2) = m_oSettings.PresentationSettings.PRResponse3.ToString
                        strValues(3) = m_oSettings.PresentationSettings.PRResponse4.ToString
                        strValues(4) = m_oSettings.PresentationSettings.PRResponse5.ToString
                        strValues(5) = m_oSettings.PresentationSettings.PRResponse6.ToString
                        strValues(6) = m_oSettings.PresentationSettings.PRResponse7.ToString
                        strValues(7) = m_oSettings.PresentationSettings.PRResponse8.ToString
                        strValues(8) = m_oSettings.PresentationSettings.PRResponse9.ToString
                        strValues(9) = m_oSettings.PresentationSettings.PRResponse10.ToString
                        ResponseWeight = Join(strValues, ",")
                    End If
                    m_oSelectedSlide.Tags.Add("ResponseWeight", ResponseWeight)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same scheme, at position 2 of "ResponseWeight", with the presentation's PRResponse3 as
        ''' the fallback.
        ''' </summary>
        <Description("PRResponseDes")> _
                <Category("PRsettings")> _
         Public Property PRResponse3() As Integer
            Get
                If m_oSelectedSlide.Tags("ResponseWeight") <> "" Then
                    Dim strArray() As String = Split(m_oSelectedSlide.Tags("ResponseWeight"), ",")
                    Return Val(strArray(2))
                Else
                    Return m_oSettings.PresentationSettings.PRResponse3
                End If
            End Get
            Set(ByVal value As Integer)
                If value >= -100000 And value <= 100000 Then
                    Dim ResponseWeight As String
                    ' When a list exists, only position 2 is replaced before it is joined again.
                    If m_oSelectedSlide.Tags("ResponseWeight") <> "" Then
                        Dim strArray() As String = Split(m_oSelectedSlide.Tags("ResponseWeight"), ",")
                        strArray(2) = value.ToString
                        ResponseWeight = Join(strArray, ",")
                    Else
                        ' With no tag yet, a full list is built from the presentation defaults
                        ' with the new value in position 2. The first write thus stores all ten
                        ' weights at once.
                        Dim strValues(10) As String
                        strValues(0) = m_oSettings.PresentationSettings.PRResponse1.ToString
                        strValues(1) = m_oSettings.PresentationSettings.PRResponse2.ToString
                        strValues(2) = value.ToString
                        strValues(3) = m_oSettings.PresentationSettings.PRResponse4.ToString
                        strValues(4) = m_oSettings.PresentationSettings.PRResponse5.ToString
                        strValues(5) = m_oSettings.PresentationSettings.PRResponse6.ToString
                        strValues(6) = m_oSettings.PresentationSettings.PRResponse7.ToString
                        strValues(7) = m_oSettings.PresentationSettings.PRResponse8.ToString
                        strValues(8) = m_oSettings.PresentationSettings.PRResponse9.ToString
                        strValues(9) = m_oSettings.PresentationSettings.PRResponse10.ToString
                        ResponseWeight = Join(strValues, ",")
                    End If
                    m_oSelectedSlide.Tags.Add("ResponseWeight", ResponseWeight)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same scheme, at position 3 of "ResponseWeight", with the presentation's PRResponse4 as
        ''' the fallback.
        ''' </summary>
        <Category("PRsettings")> _
          <Description("PRResponseDes")> _
          Public Property PRResponse4() As Integer
            Get
                If m_oSelectedSlide.Tags("ResponseWeight") <> "" Then
                    Dim strArray() As String = Split(m_oSelectedSlide.Tags("ResponseWeight"), ",")
                    Return Val(strArray(3))
                Else
                    Return m_oSettings.PresentationSettings.PRResponse4
                End If
            End Get
            Set(ByVal value As Integer)
                If value >= -100000 And value <= 100000 Then
                    Dim ResponseWeight As String
                    ' When a list exists, only position 3 is replaced before it is joined again.
                    If m_oSelectedSlide.Tags("ResponseWeight") <> "" Then
                        Dim strArray() As String = Split(m_oSelectedSlide.Tags("ResponseWeight"), ",")
                        strArray(3) = value.ToString()
                        ResponseWeight = Join(strArray, ",")
                    Else
                        ' With no tag yet, the presentation defaults fill every position except
                        ' position 3, which takes the new value.
                        Dim strValues(10) As String
                        strValues(0) = m_oSettings.PresentationSettings.PRResponse1.ToString
                        strValues(1) = m_oSettings.PresentationSettings.PRResponse2.ToString
                        strValues(2) = m_oSettings.PresentationSettings.PRResponse3.ToString
                        strValues(3) = value.ToString
                        strValues(4) = m_oSettings.PresentationSettings.PRResponse5.ToString
                        strValues(5) = m_oSettings.PresentationSettings.PRResponse6.ToString
                        strValues(6) = m_oSettings.PresentationSettings.PRResponse7.ToString
                        strValues(7) = m_oSettings.PresentationSettings.PRResponse8.ToString
                        strValues(8) = m_oSettings.PresentationSettings.PRResponse9.ToString
                        strValues(9) = m_oSettings.PresentationSettings.PRResponse10.ToString
                        ResponseWeight = Join(strValues, ",")
                    End If
                    m_oSelectedSlide.Tags.Add("ResponseWeight", ResponseWeight)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same scheme, at position 4 of "ResponseWeight", with the presentation's PRResponse5 as
        ''' the fallback.
        ''' </summary>
        <Description("PRResponseDes")> _
            <Category("PRsettings")> _
            Public Property PRResponse5() As Integer
            Get
                If m_oSelectedSlide.Tags("ResponseWeight") <> "" Then
                    Dim strArray() As String = Split(m_oSelectedSlide.Tags("ResponseWeight"), ",")
                    Return Val(strArray(4))
                Else
                    Return m_oSettings.PresentationSettings.PRResponse5
                End If
            End Get
            Set(ByVal value As Integer)
                If value >= -100000 And value <= 100000 Then
                    Dim ResponseWeight As String
                    ' When a list exists, only position 4 is replaced before it is joined again.
                    If m_oSelectedSlide.Tags("ResponseWeight") <> "" Then
                        Dim strArray() As String = Split(m_oSelectedSlide.Tags("ResponseWeight"), ",")
                        strArray(4) = value.ToString
                        ResponseWeight = Join(strArray, ",")
                    Else
                        ' With no tag yet, the presentation defaults fill every position except
                        ' position 4, which takes the new value.
                        Dim strValues(10) As String
                        strValues(0) = m_oSettings.PresentationSettings.PRResponse1.ToString
                        strValues(1) = m_oSettings.PresentationSettings.PRResponse2.ToString
                        strValues(2) = m_oSettings.PresentationSettings.PRResponse3.ToString
                        strValues(3) = m_oSettings.PresentationSettings.PRResponse4.ToString
                        strValues(4) = value.ToString
                        strValues(5) = m_oSettings.PresentationSettings.PRResponse6.ToString
                        strValues(6) = m_oSettings.PresentationSettings.PRResponse7.ToString
                        strValues(7) = m_oSettings.PresentationSettings.PRResponse8.ToString
                        strValues(8) = m_oSettings.PresentationSettings.PRResponse9.ToString
                        strValues(9) = m_oSettings.PresentationSettings.PRResponse10.ToString
                        ResponseWeight = Join(strValues, ",")
                    End If
                    ' The whole joined list is written back, so a single setter call can change
                    ' both this weight and, on the first write, all the others.
                    m_oSelectedSlide.Tags.Add("ResponseWeight", ResponseWeight)
                End If
            End Set
        End Property

    End Class

#End Region

End Class
End Namespace
