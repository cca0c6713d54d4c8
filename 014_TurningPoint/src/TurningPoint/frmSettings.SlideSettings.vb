' Exposes the per-slide settings of the currently selected slide as typed properties, and stores
' every value in the PowerPoint tags of m_oSelectedSlide. When a tag is empty, most getters fall
' back to the presentation-wide values in m_oSettings.PresentationSettings or to a fixed default.
' Some setters also reformat the slide's TPAnswers text and TPChart graph, or push the new value
' to m_oAnsTaskPane, but only when the host's Version parses above 11. Every member casts
' m_oSelectedSlide to _Slide on each access, so a slide must be selected before any property is
' read or written.
Imports System.ComponentModel
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint

Namespace TurningPoint
Partial Public Class frmSettings
    Inherits System.Windows.Forms.Form

#Region "Slide Settings"
    Partial Private Class SlideSettings
        Inherits GlobalizedObject

        ''' <summary>
        ''' The ten response weights share one comma-separated "ResponseWeight" tag, and this
        ''' property owns field index 5 of it. PRResponse7 to PRResponse10 repeat the same scheme
        ''' with indices 6 to 9.
        ''' </summary>
        <Description("PRResponseDes"), _
        Category("PRsettings")> Public Property PRResponse6() As Integer
            Get
                ' An empty tag means no weight has been stored for this slide yet, so the
                ' presentation default is used instead.
                If CType(m_oSelectedSlide, _Slide).Tags.Item("ResponseWeight") <> "" Then
                    ' Split must yield at least six fields here, or indexing strArray(5) throws.
                    Dim strArray() As String = Split(CType(m_oSelectedSlide, _Slide).Tags.Item("ResponseWeight"), ",")
                    ' Val reads the leading number and gives 0 for non-numeric text, and CInt then
                    ' rounds. For example, a field of "2.5" becomes 2 under banker's rounding, and
                    ' "x" becomes 0.
                    Return CInt(Val(strArray(5)))
                Else
                    ' Nothing is written on a read, so the slide keeps following the presentation
                    ' default until a setter stores the tag.
                    Return m_oSettings.PresentationSettings.PRResponse6
                End If
            End Get
            Set(ByVal Value As Integer)
                ' Values outside -100000 to 100000 are dropped silently and the tag stays
                ' unchanged. For example, 200000 has no effect.
                If Value >= -100000 And Value <= 100000 Then
                    Dim strVal As String
                    ' Only field 5 of the existing list is rewritten. For example,
                    ' "5,4,3,2,1,0,0,0,0,0" with Value 7 becomes "5,4,3,2,1,7,0,0,0,0".
                    If CType(m_oSelectedSlide, _Slide).Tags.Item("ResponseWeight") <> "" Then
                        Dim strArray() As String = Split(CType(m_oSelectedSlide, _Slide).Tags.Item("ResponseWeight"), ",")
                        strArray(5) = Value.ToString
                        strVal = Join(strArray, ",")
                    Else
                        ' The first write on a slide copies all ten presentation defaults so that
                        ' the other nine weights keep their current values. strValues(10) declares
                        ' indices 0 to 10, so the joined string ends with an empty eleventh field
                        ' (a trailing comma).
                        Dim strValues(10) As String
                        strValues(0) = m_oSettings.PresentationSettings.PRResponse1.ToString
                        strValues(1) = m_oSettings.PresentationSettings.PRResponse2.ToString
                        strValues(2) = m_oSettings.PresentationSettings.PRResponse3.ToString
                        strValues(3) = m_oSettings.PresentationSettings.PRResponse4.ToString
                        strValues(4) = m_oSettings.PresentationSettings.PRResponse5.ToString
                        strValues(5) = Value.ToString
                        strValues(6) = m_oSettings.PresentationSettings.PRResponse7.ToString
                        strValues(7) = m_oSettings.PresentationSettings.PRResponse8.ToString
                        strValues(8) = m_oSettings.PresentationSettings.PRResponse9.ToString
                        strValues(9) = m_oSettings.PresentationSettings.PRResponse10.ToString
                        strVal = Join(strValues, ",")
                    End If
                    ' Tags.Add replaces an existing tag of the same name, so this overwrites the
                    ' whole list at once.
                    CType(m_oSelectedSlide, _Slide).Tags.Add("ResponseWeight", strVal)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Field index 6 of "ResponseWeight", with the same read, range check and first-write copy
        ''' as PRResponse6.
        ''' </summary>
        <Description("PRResponseDes"), _
        Category("PRsettings")> Public Property PRResponse7() As Integer
            Get
                If CType(m_oSelectedSlide, _Slide).Tags.Item("ResponseWeight") <> "" Then
                    Dim strArray() As String = Split(CType(m_oSelectedSlide, _Slide).Tags.Item("ResponseWeight"), ",")
                    Return CInt(Val(strArray(6)))
                Else
                    Return (m_oSettings.PresentationSettings.PRResponse7)
                End If
            End Get
            Set(ByVal Value As Integer)
                If Value >= -100000 And Value <= 100000 Then
                    Dim strVal As String
                    If CType(m_oSelectedSlide, _Slide).Tags.Item("ResponseWeight") <> "" Then
                        Dim strArray() As String = Split(CType(m_oSelectedSlide, _Slide).Tags.Item("ResponseWeight"), ",")
                        strArray(6) = Value.ToString
                        strVal = Join(strArray, ",")
                    Else
                        Dim strValues(10) As String
                        strValues(0) = m_oSettings.PresentationSettings.PRResponse1.ToString
                        strValues(1) = m_oSettings.PresentationSettings.PRResponse2.ToString
                        strValues(2) = m_oSettings.PresentationSettings.PRResponse3.ToString
                        strValues(3) = m_oSettings.PresentationSettings.PRResponse4.ToString
                        strValues(4) = m_oSettings.PresentationSettings.PRResponse5.ToString
                        strValues(5) = m_oSettings.PresentationSettings.PRResponse6.ToString
                        strValues(6) = Value.ToString
                        strValues(7) = m_oSettings.PresentationSettings.PRResponse8.ToString
                        strValues(8) = m_oSettings.PresentationSettings.PRResponse9.ToString
                        strValues(9) = m_oSettings.PresentationSettings.PRResponse10.ToString
                        strVal = Join(strValues, ",")
                    End If
                    CType(m_oSelectedSlide, _Slide).Tags.Add("ResponseWeight", strVal)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Field index 7 of "ResponseWeight". For example, setting 9 on "1,2,3,4,5,6,7,8,9,10"
        ''' gives "1,2,3,4,5,6,7,9,9,10".
        ''' </summary>
        <Description("PRResponseDes"), _
        Category("PRsettings")> Public Property PRResponse8() As Integer
            Get
                If CType(m_oSelectedSlide, _Slide).Tags.Item("ResponseWeight") <> "" Then
                    Dim strArray() As String = Split(CType(m_oSelectedSlide, _Slide).Tags.Item("ResponseWeight"), ",")
                    Return CInt(Val(strArray(7)))
                Else
                    Return (m_oSettings.PresentationSettings.PRResponse8)
                End If
            End Get
            Set(ByVal Value As Integer)
                If Value >= -100000 And Value <= 100000 Then
                    Dim strVal As String
                    If CType(m_oSelectedSlide, _Slide).Tags.Item("ResponseWeight") <> "" Then
                        Dim strArray() As String = Split(CType(m_oSelectedSlide, _Slide).Tags.Item("ResponseWeight"), ",")
                        strArray(7) = Value.ToString
                        strVal = Join(strArray, ",")
                    Else
                        Dim strValues(10) As String
                        strValues(0) = m_oSettings.PresentationSettings.PRResponse1.ToString
                        strValues(1) = m_oSettings.PresentationSettings.PRResponse2.ToString
                        strValues(2) = m_oSettings.PresentationSettings.PRResponse3.ToString
                        strValues(3) = m_oSettings.PresentationSettings.PRResponse4.ToString
                        strValues(4) = m_oSettings.PresentationSettings.PRResponse5.ToString
                        strValues(5) = m_oSettings.PresentationSettings.PRResponse6.ToString
                        strValues(6) = m_oSettings.PresentationSettings.PRResponse7.ToString
                        strValues(7) = Value.ToString
                        strValues(8) = m_oSettings.PresentationSettings.PRResponse9.ToString
                        strValues(9) = m_oSettings.PresentationSettings.PRResponse10.ToString
                        strVal = Join(strValues, ",")
                    End If
                    CType(m_oSelectedSlide, _Slide).Tags.Add("ResponseWeight", strVal)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Field index 8 of "ResponseWeight", handled the same way as the other weight properties.
        ''' </summary>
        <Description("PRResponseDes"), _
        Category("PRsettings")> Public Property PRResponse9() As Integer
            Get
                If CType(m_oSelectedSlide, _Slide).Tags.Item("ResponseWeight") <> "" Then
                    Dim strArray() As String = Split(CType(m_oSelectedSlide, _Slide).Tags.Item("ResponseWeight"), ",")
                    Return CInt(Val(strArray(8)))
                Else
                    Return (m_oSettings.PresentationSettings.PRResponse9)
                End If
            End Get
            Set(ByVal Value As Integer)
                If Value >= -100000 And Value <= 100000 Then
                    Dim strVal As String
                    If CType(m_oSelectedSlide, _Slide).Tags.Item("ResponseWeight") <> "" Then
                        Dim strArray() As String = Split(CType(m_oSelectedSlide, _Slide).Tags.Item("ResponseWeight"), ",")
                        strArray(8) = Value.ToString
                        strVal = Join(strArray, ",")
                    Else
                        Dim strValues(10) As String
                        strValues(0) = m_oSettings.PresentationSettings.PRResponse1.ToString
                        strValues(1) = m_oSettings.PresentationSettings.PRResponse2.ToString
                        strValues(2) = m_oSettings.PresentationSettings.PRResponse3.ToString
                        strValues(3) = m_oSettings.PresentationSettings.PRResponse4.ToString
                        strValues(4) = m_oSettings.PresentationSettings.PRResponse5.ToString
                        strValues(5) = m_oSettings.PresentationSettings.PRResponse6.ToString
                        strValues(6) = m_oSettings.PresentationSettings.PRResponse7.ToString
                        strValues(7) = m_oSettings.PresentationSettings.PRResponse8.ToString
                        strValues(8) = Value.ToString
                        strValues(9) = m_oSettings.PresentationSettings.PRResponse10.ToString
                        strVal = Join(strValues, ",")
                    End If
                    CType(m_oSelectedSlide, _Slide).Tags.Add("ResponseWeight", strVal)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Field index 9 of "ResponseWeight", the last of the ten weights, so the stored list needs
        ''' at least ten fields for the getter.
        ''' </summary>
        <Description("PRResponseDes"), _
        Category("PRsettings")> Public Property PRResponse10() As Integer
            Get
                If CType(m_oSelectedSlide, _Slide).Tags.Item("ResponseWeight") <> "" Then
                    Dim strArray() As String = Split(CType(m_oSelectedSlide, _Slide).Tags.Item("ResponseWeight"), ",")
                    Return CInt(Val(strArray(9)))
                Else
                    Return (m_oSettings.PresentationSettings.PRResponse10)
                End If
            End Get
            Set(ByVal Value As Integer)
                If Value >= -100000 And Value <= 100000 Then
                    Dim strVal As String
                    If CType(m_oSelectedSlide, _Slide).Tags.Item("ResponseWeight") <> "" Then
                        Dim strArray() As String = Split(CType(m_oSelectedSlide, _Slide).Tags.Item("ResponseWeight"), ",")
                        strArray(9) = Value.ToString
                        strVal = Join(strArray, ",")
                    Else
                        Dim strValues(10) As String
                        strValues(0) = m_oSettings.PresentationSettings.PRResponse1.ToString
                        strValues(1) = m_oSettings.PresentationSettings.PRResponse2.ToString
                        strValues(2) = m_oSettings.PresentationSettings.PRResponse3.ToString
                        strValues(3) = m_oSettings.PresentationSettings.PRResponse4.ToString
                        strValues(4) = m_oSettings.PresentationSettings.PRResponse5.ToString
                        strValues(5) = m_oSettings.PresentationSettings.PRResponse6.ToString
                        strValues(6) = m_oSettings.PresentationSettings.PRResponse7.ToString
                        strValues(7) = m_oSettings.PresentationSettings.PRResponse8.ToString
                        strValues(8) = m_oSettings.PresentationSettings.PRResponse9.ToString
                        strValues(9) = Value.ToString
                        strVal = Join(strValues, ",")
                    End If
                    CType(m_oSelectedSlide, _Slide).Tags.Add("ResponseWeight", strVal)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Stores the flag as "True" or "False" in the "PriorityRanking" tag, and may refresh the
        ''' answer task pane.
        ''' </summary>
        <Description("PRDes")> _
        Public Property PriorityRanking() As Boolean
            Get
                ' AndAlso keeps CBool from running on an empty tag, where it would throw. An
                ' untagged slide therefore reads as False.
                Return CType(m_oSelectedSlide, _Slide).Tags.Item("PriorityRanking") <> "" AndAlso CBool(CType(m_oSelectedSlide, _Slide).Tags.Item("PriorityRanking"))
            End Get
            Set(ByVal Value As Boolean)
                ' The tag is written before the task pane check, so it is saved even when the pane
                ' is not updated.
                CType(m_oSelectedSlide, _Slide).Tags.Add("PriorityRanking", CStr(Value))
                ' Val("12.0") gives 12, which passes this check. A host reporting "11.0" skips the
                ' pane entirely.
                If Val(CType(PPApp, _Application).Version) > 11 Then
                    If m_oAnsTaskPane.m_bSettingsOpened Then
                        ' The pane is refreshed only when the settings view is open and its
                        ' current slide GUID matches this slide's "SlideGUID" tag.
                        If m_oAnsTaskPane.GetCurrentSlideGUID() = CType(m_oSelectedSlide, _Slide).Tags.Item("SlideGUID") Then
                            ' The response count comes from the "NumResponses" tag of
                            ' m_oCurrentSlide. CInt throws if that tag is empty or non-numeric.
                            Dim intNumResponses As Integer = CInt(CType(m_oCurrentSlide, _Slide).Tags.Item("NumResponses"))
                            m_oAnsTaskPane.setPriorityRanking(Value, intNumResponses)
                        End If
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Plain tag-backed flag, and an empty tag reads as False through the same AndAlso guard.
        ''' </summary>
        <Description("AnonymousDes")> _
        Public Property Anonymous() As Boolean
            Get
                Return CType(m_oSelectedSlide, _Slide).Tags.Item("Anonymous") <> "" AndAlso CBool(CType(m_oSelectedSlide, _Slide).Tags.Item("Anonymous"))
            End Get
            Set(ByVal Value As Boolean)
                CType(m_oSelectedSlide, _Slide).Tags.Add("Anonymous", CStr(Value))
            End Set
        End Property

        ''' <summary>
        ''' Plain tag-backed flag with the same empty-tag handling as Anonymous.
        ''' </summary>
        <Description("IncludeAllFastestDes")> _
        Public Property IncludeAllFastest() As Boolean
            Get
                Return CType(m_oSelectedSlide, _Slide).Tags.Item("IncludeAllFastest") <> "" AndAlso CBool(CType(m_oSelectedSlide, _Slide).Tags.Item("IncludeAllFastest"))
            End Get
            Set(ByVal Value As Boolean)
                CType(m_oSelectedSlide, _Slide).Tags.Add("IncludeAllFastest", CStr(Value))
            End Set
        End Property

        <Description("ZeroBasedDes")> _
        Public Property ZeroBased() As Boolean
            Get
                ' Only the exact text "True" counts. "true", "False" or an empty tag all read as
                ' False, and CStr(True) writes exactly "True".
                If CType(m_oSelectedSlide, _Slide).Tags.Item("ZeroBased") = "True" Then
                    Return CBool("True")
                Else
                    Return CBool("False")
                End If
            End Get
            Set(ByVal Value As Boolean)
                'START CULTURE SETTING
                Dim bRestoreCulture As Boolean
                ' The setter ends with RestoreCulture only when SetCulture returned True. The Try
                ' blocks below swallow every exception, so that step is still reached after a
                ' failure.
                bRestoreCulture = SetCulture()
                'END CULTURE SETTING

                CType(m_oSelectedSlide, _Slide).Tags.Add("ZeroBased", CStr(Value))
                ' The "ZeroBased" tag is already saved, so a missing TPAnswers or TPChart shape
                ' only skips the reformatting.
                Try
                    If Value Then
                        ' Zero-based labels use unnumbered bullets with explicit characters,
                        ' because numbered bullets cannot start below 1.
                        CType(m_oSelectedSlide, _Slide).Shapes.Item("TPAnswers").TextFrame.TextRange.ParagraphFormat.Bullet.Type = PpBulletType.ppBulletUnnumbered
                        ' Matching the bullet font to the text font makes the digit bullets look
                        ' like the answer text.
                        CType(m_oSelectedSlide, _Slide).Shapes.Item("TPAnswers").TextFrame.TextRange.ParagraphFormat.Bullet.Font.Name = CType(m_oSelectedSlide, _Slide).Shapes.Item("TPAnswers").TextFrame.TextRange.Font.Name
                        ' Character 47 + ix gives code 48, the digit "0", for paragraph 1, then
                        ' "1" for paragraph 2, and so on. Past ten paragraphs the codes continue
                        ' beyond "9".
                        For ix As Integer = 1 To CType(m_oSelectedSlide, _Slide).Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(, ).Count
                            CType(m_oSelectedSlide, _Slide).Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(ix, ).ParagraphFormat.Bullet.Character = 47 + ix
                        Next
                        ' The task pane is told the answer count and that labels start at zero,
                        ' again only when the host's Version parses above 11.
                        If Val(CType(PPApp, _Application).Version) > 11 Then
                            m_oAnsTaskPane.setLabels(CType(m_oSelectedSlide, _Slide).Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(, ).Count, True)
                        End If
                    Else
                        ' Turning zero-based off restores numbered bullets in the presentation's
                        ' AnswerBulletType style, counting from 1.
                        CType(m_oSelectedSlide, _Slide).Shapes.Item("TPAnswers").TextFrame.TextRange.ParagraphFormat.Bullet.Type = PpBulletType.ppBulletNumbered
                        CType(m_oSelectedSlide, _Slide).Shapes.Item("TPAnswers").TextFrame.TextRange.ParagraphFormat.Bullet.Style = m_oSettings.PresentationSettings.AnswerBulletType
                        CType(m_oSelectedSlide, _Slide).Shapes.Item("TPAnswers").TextFrame.TextRange.ParagraphFormat.Bullet.StartValue = 1
                    End If
                    ' Slides tagged "PictureSlide" are passed to m_oSlides.CheckPicSlide after the
                    ' bullets change.
                    If CType(m_oSelectedSlide, _Slide).Tags.Item("PictureSlide") = "True" Then
                        m_oSlides.CheckPicSlide(m_oSelectedSlide, True)
                    End If
                    ' Own Try block, so a chart failure does not affect the bullet changes made
                    ' above.
                    Try
                        ' The TPChart shape's OLE object is taken as a Graph chart, and its
                        ' bullets are rebuilt to match the number of answer paragraphs.
                        Dim chart As Graph.Chart = CType(m_oSelectedSlide, _Slide).Shapes.Item("TPChart").OLEFormat.Object
                        m_oCharts.SetBullets(m_oSelectedSlide, chart, CType(m_oSelectedSlide, _Slide).Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(, ).Count, False, False)
                        ' Quits the chart's application once its bullets are updated.
                        chart.Application.Quit()
                    Catch ex As System.Exception
                    End Try
                Catch ex As System.Exception
                End Try
                ' Restoring is tied to SetCulture's result, so the culture is put back only if
                ' this setter changed it.
                If bRestoreCulture = True Then
                    'START CULTURE SETTING
                    RestoreCulture()
                    'END CULTURE SETTING
                End If
            End Set
        End Property

        ''' <summary>
        ''' Untagged slides report a speed of 3. Reads go through Val and CInt, so "4.6" gives 5.
        ''' </summary>
        <Description("RaceAnimSpeedDes")> _
        Public Property RaceAnimSpeed() As Integer
            Get
                If CType(m_oSelectedSlide, _Slide).Tags.Item("RaceAnimSpeed") <> "" Then
                    Return CInt(Val(CType(m_oSelectedSlide, _Slide).Tags.Item("RaceAnimSpeed")))
                Else
                    Return 3
                End If
            End Get
            Set(ByVal Value As Integer)
                CType(m_oSelectedSlide, _Slide).Tags.Add("RaceAnimSpeed", Value.ToString)
            End Set
        End Property

        ''' <summary>
        ''' Untagged slides report 0, and a non-numeric tag also reads as 0 through Val.
        ''' </summary>
        <Description("RaceSlideEndDes")> _
        Public Property RaceSlideEnd() As Integer
            Get
                If CType(m_oSelectedSlide, _Slide).Tags.Item("RaceSlideEnd") <> "" Then
                    Return CInt(Val(CType(m_oSelectedSlide, _Slide).Tags.Item("RaceSlideEnd")))
                Else
                    Return 0
                End If
            End Get
            Set(ByVal Value As Integer)
                CType(m_oSelectedSlide, _Slide).Tags.Add("RaceSlideEnd", Value.ToString)
            End Set
        End Property

        ''' <summary>
        ''' Untagged slides report 100 points. The value is written with Double.ToString and read
        ''' back with Val.
        ''' </summary>
        <Description("RaceSlideCustomPointsDes")> _
        Public Property RaceSlideCustomPoints() As Double
            Get
                If CType(m_oSelectedSlide, _Slide).Tags.Item("RaceSlideCustomPoints") <> "" Then
                    Return Val(CType(m_oSelectedSlide, _Slide).Tags.Item("RaceSlideCustomPoints"))
                Else
                    Return 100
                End If
            End Get
            Set(ByVal Value As Double)
                CType(m_oSelectedSlide, _Slide).Tags.Add("RaceSlideCustomPoints", Value.ToString)
            End Set
        End Property

        ''' <summary>
        ''' Stores a point value as text, so an empty string can stand for "use the presentation
        ''' default".
        ''' </summary>
        <Description("CorrectPointValueDes")> _
        Public Property CorrectPointValue() As String
            Get
                If CType(m_oSelectedSlide, _Slide).Tags.Item("CorrectPointValue") <> "" Then
                    Return CType(m_oSelectedSlide, _Slide).Tags.Item("CorrectPointValue")
                Else
                    ' The default passes through LTrimZeros, while IncorrectPointValue returns its
                    ' default unchanged.
                    Return LTrimZeros(m_oSettings.PresentationSettings.CorrectPointValue)
                End If
            End Get
            Set(ByVal Value As String)
                ' The point value must be empty (the presentation default) or lie between -10000
                ' and 10000. Otherwise the tag and the task pane are left unchanged. CDbl parses
                ' with the current culture.
                If Value = "" OrElse (IsNumeric(Value) AndAlso CDbl(Value) >= -10000 AndAlso CDbl(Value) <= 10000) Then
                    ' CStr(Value) on a String leaves it unchanged, so the accepted text is stored
                    ' exactly as typed, for example "05".
                    CType(m_oSelectedSlide, _Slide).Tags.Add("CorrectPointValue", CStr(Value))
                    If Val(CType(PPApp, _Application).Version) > 11 Then
                        If m_oAnsTaskPane.m_bSettingsOpened Then
                            If m_oAnsTaskPane.GetCurrentSlideGUID() = CType(m_oSelectedSlide, _Slide).Tags.Item("SlideGUID") Then
                                ' The pane always receives a concrete number, so a cleared value
                                ' is replaced by the presentation default before it is sent.
                                If Value = "" Then Value = m_oSettings.PresentationSettings.CorrectPointValue
                                ' The other point value is read through its property, so an
                                ' empty tag gives the presentation default.
                                m_oAnsTaskPane.setDefaultValues(CStr(Value), IncorrectPointValue)
                            End If
                        End If
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Mirrors CorrectPointValue. An empty tag returns the presentation's IncorrectPointValue
        ''' with no trimming.
        ''' </summary>
        <Description("IncorrectPointValueDes")> _
        Public Property IncorrectPointValue() As String
            Get
                If CType(m_oSelectedSlide, _Slide).Tags.Item("IncorrectPointValue") <> "" Then
                    Return CType(m_oSelectedSlide, _Slide).Tags.Item("IncorrectPointValue")
                Else
                    ' Untagged slides follow later changes to the presentation default, because
                    ' nothing is stored on read.
                    Return m_oSettings.PresentationSettings.IncorrectPointValue
                End If
            End Get
            Set(ByVal Value As String)
                ' Same rule as CorrectPointValue: empty, or numeric between -10000 and 10000. For
                ' example, "-20000" is ignored.
                If Value = "" OrElse (IsNumeric(Value) AndAlso CDbl(Value) >= -10000 AndAlso CDbl(Value) <= 10000) Then
                    CType(m_oSelectedSlide, _Slide).Tags.Add("IncorrectPointValue", CStr(Value))
                    If Val(CType(PPApp, _Application).Version) > 11 Then
                        If m_oAnsTaskPane.m_bSettingsOpened Then
                            If m_oAnsTaskPane.GetCurrentSlideGUID() = CType(m_oSelectedSlide, _Slide).Tags.Item("SlideGUID") Then
                                If Value = "" Then Value = m_oSettings.PresentationSettings.IncorrectPointValue
                                ' The correct value is read through its property, so an untagged
                                ' slide sends the trimmed presentation default.
                                m_oAnsTaskPane.setDefaultValues(CorrectPointValue, CStr(Value))
                            End If
                        End If
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' The enum is stored as its number, because CStr of an enum gives the underlying value.
        ''' The getter parses that number with Val and casts it back.
        ''' </summary>
        <Description("MultiRespDivisorDes")> _
        Public Property MultiRespDivisor() As TPPresentationSettings.TPMultiRespDivisor
            Get
                If CType(m_oSelectedSlide, _Slide).Tags.Item("MultiRespDivisor") <> "" Then
                    ' A tag that is not numeric parses as 0, and the cast accepts 0 whether or not
                    ' the enum defines it.
                    Return CType(CInt(Val(CType(m_oSelectedSlide, _Slide).Tags.Item("MultiRespDivisor"))), TPPresentationSettings.TPMultiRespDivisor)
                Else
                    Return m_oSettings.PresentationSettings.MultiRespDivisor
                End If
            End Get
            Set(ByVal Value As TPPresentationSettings.TPMultiRespDivisor)
                ' For example, an enum member with value 2 is stored as "2".
                CType(m_oSelectedSlide, _Slide).Tags.Add("MultiRespDivisor", CStr(Value))
            End Set
        End Property

        ''' <summary>
        ''' Reads like ZeroBased: only the exact text "True" gives True.
        ''' </summary>
        <Description("DemographicDes")> _
        Public Property Demographic() As Boolean
            Get
                ' An empty tag reads as False here, not as a presentation default.
                If CType(m_oSelectedSlide, _Slide).Tags.Item("Demographic") = "True" Then
                    Return CBool("True")
                Else
                    Return CBool("False")
                End If
            End Get
            Set(ByVal Value As Boolean)
                CType(m_oSelectedSlide, _Slide).Tags.Add("Demographic", CStr(Value))
                ' Unlike PriorityRanking, this updates the task pane on every set above version
                ' 11, without the settings-opened or slide GUID checks.
                If Val(CType(PPApp, _Application).Version) > 11 Then
                    m_oAnsTaskPane.setDemographic(Value)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Tag-backed flag where only "True" counts. It has no presentation fallback and no side
        ''' effects.
        ''' </summary>
        <Description("SpeedScoringDes")> _
        Public Property SpeedScoring() As Boolean
            Get
                If CType(m_oSelectedSlide, _Slide).Tags.Item("SpeedScoring") = "True" Then
                    Return CBool("True")
                Else
                    Return CBool("False")
                End If
            End Get
            Set(ByVal Value As Boolean)
                CType(m_oSelectedSlide, _Slide).Tags.Add("SpeedScoring", CStr(Value))
            End Set
        End Property

        ''' <summary>
        ''' An empty tag falls back to the presentation's AutoUpdateAliases. A stored tag goes
        ''' through CBool, which throws on text it cannot convert.
        ''' </summary>
        <Description("AutoUpdateAliasesDes")> _
        Public Property AutoUpdateAliases() As Boolean
            Get
                If CType(m_oSelectedSlide, _Slide).Tags.Item("AutoUpdateAliases") <> "" Then
                    Return CBool(CType(m_oSelectedSlide, _Slide).Tags.Item("AutoUpdateAliases"))
                Else
                    Return CBool(m_oSettings.PresentationSettings.AutoUpdateAliases)
                End If

            End Get
            Set(ByVal Value As Boolean)
                'START CULTURE SETTING
                Dim bRestoreCulture As Boolean
                ' As in ZeroBased, the culture is restored at the end only when SetCulture reports
                ' it changed something.
                bRestoreCulture = SetCulture()
                'END CULTURE SETTING

                CType(m_oSelectedSlide, _Slide).Tags.Add("AutoUpdateAliases", CStr(Value))
                ' Only switching the option on triggers work. Switching it off writes the tag and
                ' leaves the slide as it is.
                If Value Then
                    Try
                        ' UpdateAliases runs first. If it throws, the Catch below also skips the
                        ' chart bullet refresh.
                        UpdateAliases(m_oSelectedSlide)
                        ' Rebuilds the chart bullets for the current answer count, then quits the
                        ' chart application, in the same order as the ZeroBased setter.
                        Dim chart As Graph.Chart = CType(m_oSelectedSlide, _Slide).Shapes.Item("TPChart").OLEFormat.Object
                        m_oCharts.SetBullets(m_oSelectedSlide, chart, CType(m_oSelectedSlide, _Slide).Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(, ).Count, False, False)
                        chart.Application.Quit()
                    Catch ex As Exception
                    End Try
                End If
                ' Reached after any swallowed exception above, so a failed alias or chart update
                ' still restores the culture.
                If bRestoreCulture = True Then
                    'START CULTURE SETTING
                    RestoreCulture()
                    'END CULTURE SETTING
                End If
            End Set
        End Property
    End Class
#End Region

End Class
End Namespace
