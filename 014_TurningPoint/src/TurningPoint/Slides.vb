Imports Microsoft.Office.Interop
Imports Office = Microsoft.Office.Core
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Math

Namespace TurningPoint
''' <summary>
''' Holds no presentation of its own: every method works on a slide or presentation passed in or
''' reached through the shared PPApp object, and reads its defaults from
''' m_oSettings.PresentationSettings.
''' </summary>
Public Class Slides

    ''' <summary>
    ''' Ten localized generic answer labels loaded by the constructor; the GenSlide branch of
    ''' InsertNewSlide reads entries 0 to NumAnswers-1, so NumAnswers must be between 1 and 10 for
    ''' that slide type.
    ''' </summary>
    Dim m_sGenericChoices() As String
    ''' <summary>
    ''' Raised at the start of InsertNewSlide and lowered just before it selects or shows the new
    ''' slide, including on the two early returns of the priority-ranking branch.
    ''' </summary>
    Private _AddingSlide As Boolean

    ''' <summary>
    ''' Pool for random decoy consonants in InsertWordScramble; Y is treated as a consonant because
    ''' it is not in VOWELS.
    ''' </summary>
    Private Const CONSONANTS As String = "BCDFGHJKLMNPQRSTVWXYZ"
    ''' <summary>
    ''' InsertWordScramble counts a hidden letter as a vowel when its upper-case form is found in
    ''' this string, and draws decoy vowels from it.
    ''' </summary>
    Private Const VOWELS As String = "AEIOU"

    ''' <summary>
    ''' Space-separated names of shapes that MakePictureSlide must not turn into picture choices. It
    ''' is searched with IndexOf, so any shape name that occurs anywhere inside this string counts
    ''' as reserved, not only a whole listed name.
    ''' </summary>
    Private Const TPSHAPENAMES As String = "TPQuestion TPAnswers ResponseCounter Countdown AnswerNow TPChart TPLastEvent"

    ''' <summary>
    ''' Filled by the constructor with 39 localized strings; InsertAnalogy splits a random one on
    ''' commas and uses it only when it yields exactly seven fields.
    ''' </summary>
    Private m_aAnalogies As ArrayList
    Private m_iTextLayouts() As Integer

    ''' <summary>
    ''' Slide kinds understood by InsertNewSlide. Several of its branches overwrite CurType with the
    ''' StandardChartType setting, so the values 0 to 4 and 17 also serve as the chart selector in
    ''' the second Select of the question-slide path.
    ''' </summary>
    Public Enum TPSlideType
        None = -1
        StdHorizontal = 0
        StdVertical = 1
        StdPie = 2
        Std3DPie = 3
        StdOffset = 4
        GenSlide = 5
        TeamAssign = 6
        TeamBoard = 7
        PartBoard = 8
        YesNo = 9
        YesAbstainNo = 10
        TrueFalse = 11
        Likert = 12
        vPadLogIn = 13
        FillInBlank = 14
        Essay = 15
        M2M = 16
        StdDoughnut = 17
        Custom = 18
        WordScramble = 19
        Analogy = 20
        RnkXOnly = 21
        RnkBubble = 22
        FastestResponders = 23
        RespCardChannel = 24
        RespCardMatching = 25
        StackedRanking = 26
        PriorityRanking = 27
        DemographicComparison = 28
        CustomRaceSlide = 29
        HorseRaceSlide = 30
        BalloonRace = 31
        FinishLine = 32
        TeamMVP = 33
        Wager = 34
        ResponsesOnly = 35
        ComparativeLink = 36
    End Enum

    ''' <summary>
    ''' Read-only view of _AddingSlide; the value can only be changed inside this class.
    ''' </summary>
    Public ReadOnly Property AddingSlide() As Boolean
        Get
            Return _AddingSlide
        End Get
    End Property

    ''' <summary>
    ''' Adds the results table used on fill-in-the-blank slides: a single cell is created and
    ''' formatted, then grown to four columns of widths 250, 100, 250 and 100 (700 in all) and five
    ''' rows, with its header row styled, centred horizontally near the lower part of the slide and
    ''' tagged IsResults. It reads PageSetup from PPApp.ActivePresentation, so it assumes Curslide
    ''' lives in the active presentation.
    ''' </summary>
    Public Sub AddResultsShape(ByRef Curslide As PowerPoint.Slide)

        Dim oResShape As PowerPoint.Shape
        Dim oResTable As PowerPoint.Table
        Dim i As Integer

        ' AddTable takes rows, columns, left, top, width and height; the first cell's font and
        ' alignment are set below before any columns or rows are added.
        oResShape = Curslide.Shapes.AddTable(1, 1, 30, 100, 33, 75)
        oResTable = oResShape.Table

        ' m_bRightToLeft decides the table's reading direction here and again in the left-edge
        ' placement further down.
        If m_bRightToLeft Then
            oResTable.TableDirection = PowerPoint.PpDirection.ppDirectionRightToLeft
        Else
            oResTable.TableDirection = PowerPoint.PpDirection.ppDirectionLeftToRight
        End If
        ' Val parses the leading number of the version string, so a version of "14.0" gives 14.
        ' Below 12 the older TextFrame model and PowerPoint alignment enums are used; otherwise
        ' TextFrame2 with the Office core alignment enum.
        If Val(PPApp.Version) < 12 Then
            oResTable.Cell(1, 1).Shape.TextFrame.TextRange.Font.Size = 24
            If m_bRightToLeft Then
                oResTable.Cell(1, 1).Shape.TextFrame.TextRange.ParagraphFormat.Alignment = PowerPoint.PpParagraphAlignment.ppAlignRight
            Else
                oResTable.Cell(1, 1).Shape.TextFrame.TextRange.ParagraphFormat.Alignment = PowerPoint.PpParagraphAlignment.ppAlignLeft
            End If
        Else
            oResTable.Cell(1, 1).Shape.TextFrame2.TextRange.Font.Size = 24
            If m_bRightToLeft Then
                oResTable.Cell(1, 1).Shape.TextFrame2.TextRange.ParagraphFormat.Alignment = Office.MsoParagraphAlignment.msoAlignRight
            Else
                oResTable.Cell(1, 1).Shape.TextFrame2.TextRange.ParagraphFormat.Alignment = Office.MsoParagraphAlignment.msoAlignLeft
            End If
        End If
        ' Three additions on top of the initial column give four columns, which the width settings
        ' below index as 1 to 4.
        oResTable.Columns.Add()
        oResTable.Columns.Add()
        oResTable.Columns.Add()
        oResTable.Columns.Item(1).Width = 250
        oResTable.Columns.Item(2).Width = 100
        oResTable.Columns.Item(3).Width = 250
        oResTable.Columns.Item(4).Width = 100
        oResTable.Rows(1).Height = 25
        ' Only the first row loses its outer borders; rows added later keep whatever borders the
        ' table style gives them.
        oResTable.Rows(1).Cells.Borders(PowerPoint.PpBorderType.ppBorderBottom).Visible = Office.MsoTriState.msoFalse
        oResTable.Rows(1).Cells.Borders(PowerPoint.PpBorderType.ppBorderTop).Visible = Office.MsoTriState.msoFalse
        oResTable.Rows(1).Cells.Borders(PowerPoint.PpBorderType.ppBorderLeft).Visible = Office.MsoTriState.msoFalse
        oResTable.Rows(1).Cells.Borders(PowerPoint.PpBorderType.ppBorderRight).Visible = Office.MsoTriState.msoFalse
        ' Rows 2 to 5 are added one at a time, giving a five-row table.
        For i = 2 To 5
            oResTable.Rows.Add()
        Next i

        oResTable.Cell(1, 1).Shape.TextFrame.TextRange.Text = ""
        ' The light header fill, black text and non-bold font are applied to every column of row
        ' 1, but only for version numbers above 11.
        If Val(PPApp.Version) > 11 Then
            For i = 1 To oResTable.Columns.Count
                oResTable.Cell(1, i).Shape.Fill.ForeColor.RGB = &HF4EDE9 'BGR(r=233, g=237, b=244)
                oResTable.Cell(1, i).Shape.TextFrame.TextRange.Font.Color.RGB = 0
                oResTable.Cell(1, i).Shape.TextFrame.TextRange.Font.Bold = Office.MsoTriState.msoFalse
            Next
        End If

        ' Centres the table horizontally: on a 720-wide slide with the 700-wide table, Left = 360
        ' - 350 = 10.
        oResShape.Left = PPApp.ActivePresentation.PageSetup.SlideWidth / 2 - oResShape.Width / 2
        ' Places the top 350 points above the slide's bottom edge, e.g. 190 on a 540-high slide;
        ' AddKeywordsShape uses the same offset when the results table is not shown.
        oResShape.Top = PPApp.ActivePresentation.PageSetup.SlideHeight - 350
        oResShape.Fill.Visible = Office.MsoTriState.msoTrue
        ' The IsResults tag marks this table so other code can find it by tag rather than by name.
        oResShape.Tags.Add("IsResults", "True")

        ' Checked after centring so a right-to-left table overrides the centred position with
        ' SlideWidth - 45, e.g. 675 on a 720-wide slide.
        If oResTable.TableDirection = PowerPoint.PpDirection.ppDirectionRightToLeft Then 'for Hebrew
            oResShape.Left = PPApp.ActivePresentation.PageSetup.SlideWidth - 45
        End If
        ' Runs last, so for right-to-left text on version numbers below 12 the left edge ends up
        ' at 10 whatever was set before, and the RTLAligned tag records that this placement was
        ' applied.
        If m_bRightToLeft And Val(PPApp.Version) < 12 Then 'for Arabic
            oResShape.Left = 10
            oResShape.Tags.Add("RTLAligned", "true")
        End If

        oResShape = Nothing
        oResTable = Nothing

    End Sub

    ''' <summary>
    ''' Adds the single-column keywords table for fill-in-the-blank slides: one 700-wide column and
    ''' two rows with a styled, borderless first row, tagged IsKeywords. Its vertical position
    ''' depends on whether the results table is displayed, so the two tables do not take the same
    ''' spot.
    ''' </summary>
    Public Sub AddKeywordsShape(ByRef CurSlide As PowerPoint.Slide)

        Dim DisplayKeywords As Boolean

        Dim oKeyWordsShape As PowerPoint.Shape
        Dim oKeyWordsTable As PowerPoint.Table
        Dim j As Integer

        oKeyWordsShape = CurSlide.Shapes.AddTable(1, 1, 30, 100, 33, 50)
        oKeyWordsTable = oKeyWordsShape.Table
        If m_bRightToLeft Then
            oKeyWordsTable.TableDirection = PowerPoint.PpDirection.ppDirectionRightToLeft
        Else
            oKeyWordsTable.TableDirection = PowerPoint.PpDirection.ppDirectionLeftToRight
        End If
        ' Unlike AddResultsShape, both version branches here use the older TextFrame object and
        ' PowerPoint alignment enums.
        If Val(PPApp.Version) < 12 Then
            oKeyWordsTable.Cell(1, 1).Shape.TextFrame.TextRange.Font.Size = 24
            If m_bRightToLeft Then
                oKeyWordsTable.Cell(1, 1).Shape.TextFrame.TextRange.ParagraphFormat.Alignment = PowerPoint.PpParagraphAlignment.ppAlignRight
            Else
                oKeyWordsTable.Cell(1, 1).Shape.TextFrame.TextRange.ParagraphFormat.Alignment = PowerPoint.PpParagraphAlignment.ppAlignLeft
            End If
        Else
            oKeyWordsTable.Cell(1, 1).Shape.TextFrame.TextRange.Font.Size = 24
            If m_bRightToLeft Then
                oKeyWordsTable.Cell(1, 1).Shape.TextFrame.TextRange.ParagraphFormat.Alignment = PowerPoint.PpParagraphAlignment.ppAlignRight
            Else
                oKeyWordsTable.Cell(1, 1).Shape.TextFrame.TextRange.ParagraphFormat.Alignment = PowerPoint.PpParagraphAlignment.ppAlignLeft
            End If
        End If
        ' 700 matches the total width of the four columns in AddResultsShape, so the two tables
        ' line up when both are centred.
        oKeyWordsTable.Columns.Item(1).Width = 700
        oKeyWordsTable.Rows(1).Height = 25
        oKeyWordsTable.Rows(1).Cells.Borders(PowerPoint.PpBorderType.ppBorderBottom).Visible = False
        oKeyWordsTable.Rows(1).Cells.Borders(PowerPoint.PpBorderType.ppBorderTop).Visible = False
        oKeyWordsTable.Rows(1).Cells.Borders(PowerPoint.PpBorderType.ppBorderLeft).Visible = False
        oKeyWordsTable.Rows(1).Cells.Borders(PowerPoint.PpBorderType.ppBorderRight).Visible = False
        ' A single addition gives the table its second row.
        oKeyWordsTable.Rows.Add()
        For j = 1 To oKeyWordsTable.Columns.Count
            oKeyWordsTable.Cell(1, j).Shape.TextFrame.TextRange.Text = ""
        Next j

        If Val(PPApp.Version) > 11 Then
            For j = 1 To oKeyWordsTable.Columns.Count
                oKeyWordsTable.Cell(1, j).Shape.Fill.ForeColor.RGB = &HF4EDE9 'BGR(r=233, g=237, b=244)
                oKeyWordsTable.Cell(1, j).Shape.TextFrame.TextRange.Font.Color.RGB = 0
                oKeyWordsTable.Cell(1, j).Shape.TextFrame.TextRange.Font.Bold = Office.MsoTriState.msoFalse
            Next
        End If

        oKeyWordsShape.Left = PPApp.ActivePresentation.PageSetup.SlideWidth / 2 - oKeyWordsShape.Width / 2
        ' When InsertNewSlide calls this method, the FIBDisplayResults slide tag has not been
        ' written yet, so the settings value decides; on slides that already carry the tag, its
        ' string is converted to Boolean by VB rules.
        If CurSlide.Tags("FIBDisplayResults") <> "" Then 'Not missing from older saved pres
            DisplayKeywords = CurSlide.Tags("FIBDisplayResults")
        Else
            DisplayKeywords = m_oSettings.PresentationSettings.FIBDisplayResults
        End If
        ' With the results table shown (it sits 350 above the bottom) the keywords go 160 above
        ' the bottom, e.g. top 380 on a 540-high slide; without it they take the results table's
        ' place at 190.
        If DisplayKeywords Then
            oKeyWordsShape.Top = PPApp.ActivePresentation.PageSetup.SlideHeight - 160
        Else
            oKeyWordsShape.Top = PPApp.ActivePresentation.PageSetup.SlideHeight - 350
        End If
        oKeyWordsShape.Tags.Add("IsKeywords", "True")
        oKeyWordsShape.Fill.Visible = Office.MsoTriState.msoTrue
        If oKeyWordsTable.TableDirection = PowerPoint.PpDirection.ppDirectionRightToLeft Then 'for Hebrew
            oKeyWordsShape.Left = PPApp.ActivePresentation.PageSetup.SlideWidth - 45
        End If
        If m_bRightToLeft And Val(PPApp.Version) < 12 Then 'for Arabic
            oKeyWordsShape.Left = 10
            oKeyWordsShape.Tags.Add("RTLAligned", "true")
        End If

        oKeyWordsShape = Nothing
        oKeyWordsTable = Nothing

    End Sub

    ''' <summary>
    ''' Draws one login panel of three stacked shapes: a 660 by 130 grey gradient rectangle at the
    ''' given Top, a 48-high centred title textbox across its top, and a 600 by 72 rounded box 30
    ''' points in and 48 down, filled with Color and carrying white 28-point text.
    ''' </summary>
    Private Sub SetupLoginSlidePanel(ByVal CurSlide As PowerPoint.Slide, ByVal Name As String, ByVal Title As String, ByVal Text As String, ByVal Color As Integer, ByVal Top As Integer)

        Dim oShape As PowerPoint.Shape

        oShape = CurSlide.Shapes.AddShape(Office.MsoAutoShapeType.msoShapeRectangle, 30, Top, 660, 130)
        ' RGB packs its arguments into the integer colour form these Fill properties take.
        oShape.Fill.BackColor.RGB = RGB(192, 192, 192)
        oShape.Fill.ForeColor.RGB = RGB(224, 224, 224)
        ' TwoColorGradient blends the back and fore colours set just above in horizontal bands,
        ' variant 1.
        oShape.Fill.TwoColorGradient(Office.MsoGradientStyle.msoGradientHorizontal, 1)

        oShape = CurSlide.Shapes.AddTextbox(Office.MsoTextOrientation.msoTextOrientationHorizontal, 30, Top, 660, 48)
        oShape.TextFrame.TextRange.Text = Title
        oShape.TextFrame.TextRange.Font.Size = 28
        oShape.TextFrame.HorizontalAnchor = Office.MsoHorizontalAnchor.msoAnchorCenter

        oShape = CurSlide.Shapes.AddShape(Office.MsoAutoShapeType.msoShapeRoundedRectangle, 60, Top + 48, 600, 72)
        oShape.Fill.ForeColor.RGB = Color
        oShape.TextFrame.TextRange.Text = Text
        oShape.TextFrame.TextRange.Font.Size = 28
        oShape.TextFrame.TextRange.Font.Color.RGB = RGB(255, 255, 255)

        ' oShape has been reassigned twice, so the name goes only on the coloured rounded box;
        ' later lookups by this name reach the box whose text is filled in, not the panel
        ' background.
        oShape.Name = Name

    End Sub

    ''' <summary>
    ''' Stacks the two named panels at tops 84 and 234, so the 130-high first panel ends at 214 and
    ''' leaves a 20-point gap; both are created with empty text and UpdateLoginSlide is then called
    ''' on the slide.
    ''' </summary>
    Private Sub SetupLoginSlide(ByVal CurSlide As PowerPoint.Slide)

        SetupLoginSlidePanel(CurSlide, "TPChannel", "ResponseCard", "", RGB(240, 118, 0), 84)
        SetupLoginSlidePanel(CurSlide, "TPResponseWare", "ResponseWare", "", RGB(155, 24, 17), 234)
        UpdateLoginSlide(CurSlide)

    End Sub

    ''' <summary>
    ''' Inserts and configures one slide of type CurType and returns its SlideIndex, or 0 when a
    ''' priority-ranking count is cancelled and the slide is deleted again. With no CurPres it works
    ''' on the active presentation (creating one if none exist) and inserts after the current or
    ''' showing slide; with CurPres it always appends at the end.
    ''' </summary>
    Public Function InsertNewSlide(ByVal CurType As TPSlideType, Optional ByVal NumAnswers As Integer = 2, _
                        Optional ByVal FromShowbar As Boolean = False, Optional ByVal Question As String = "", _
                        Optional ByVal Answers As String = "", Optional ByVal CorrectAnswer As Integer = 0, _
                        Optional ByRef CurPres As PowerPoint.Presentation = Nothing, _
                        Optional ByVal bFromParser As Boolean = False, Optional ByVal Accumulate As Boolean = True, _
                        Optional ByRef TopTwoRacers As String(,) = Nothing, _
                        Optional ByVal RType As Byte = 0, Optional ByVal bAnonymous As Boolean = False, _
                        Optional ByVal NumericResponse As Boolean = False, Optional ByVal NRValues As String() = Nothing) As Integer

        Dim bQuickEntry As Boolean = False
        Dim hCntr As Integer
        Dim iSlideIndex As Integer = 0
        Dim sTestText As String
        Dim sSlideGUID As String
        Dim oTextRange As PowerPoint.TextRange
        Dim bAddedSlide As Boolean
        Dim bParserTemplate As Boolean

        Dim oQuestion As PowerPoint.Shape
        Dim oAnswers As PowerPoint.Shape
        Dim oScores As PowerPoint.Shape

        Dim iBottom As Integer
        Dim iWidth As Integer

        Dim NewSlide As PowerPoint.Slide

        ' Local to this call; the finish-line branch clears it but nothing else here reads it.
        Dim m_sRacerText As String = ""
        bParserTemplate = False
        bAddedSlide = False

        _AddingSlide = True

        ' The branch decides both where the slide goes and which presentation's page size fills
        ' iBottom and iWidth, which later placement code uses.
        If CurPres Is Nothing Then
            ' Creates a presentation with a window when none is open, so ActivePresentation below
            ' has something to refer to.
            If PPApp.Presentations.Count < 1 Then PPApp.Presentations.Add(Office.MsoTriState.msoTrue)
            iBottom = CInt(PPApp.ActivePresentation.PageSetup.SlideHeight)
            iWidth = CInt(PPApp.ActivePresentation.PageSetup.SlideWidth)
            Try
                ' From the show bar during a running show the new slide goes after the slide being
                ' shown; `And` evaluates both sides, which is harmless here because neither has
                ' side effects.
                If PPApp.SlideShowWindows.Count > 0 And FromShowbar Then
                    iSlideIndex = PPApp.SlideShowWindows(1).View.Slide.SlideIndex
                Else
                    Try
                        ' Activating pane 2 makes ActiveWindow.View.Slide refer to the slide being
                        ' edited for version numbers above 9; when that fails the empty Catch lets
                        ' the code carry on.
                        If Val(PPApp.Version) > 9 Then PPApp.ActiveWindow.Panes(2).Activate()
                    Catch ex As Exception
                        'This error indicates that Notes are off, which is OK
                    End Try
                    If Not bFromParser Then
                        iSlideIndex = PPApp.ActiveWindow.View.Slide.SlideIndex
                    Else
                        iSlideIndex = PPApp.ActivePresentation.Slides.Count
                    End If
                End If
            Catch ex As Exception
                If Not bFromParser Then
                    iSlideIndex = PPApp.ActivePresentation.Slides.Count
                Else
                    iSlideIndex = PPApp.ActivePresentation.Slides.Count
                End If
            End Try

            ' ResponsesOnly uses the two-column layout so the slide gets a third placeholder,
            ' which the ResponsesOnly code later reads as Shapes(3) and names TPPercentages; every
            ' other type starts from the title-and-text layout.
            If CurType = TPSlideType.ResponsesOnly Then
                NewSlide = PPApp.ActivePresentation.Slides.Add(iSlideIndex + 1, PowerPoint.PpSlideLayout.ppLayoutTwoColumnText)
            Else
                NewSlide = PPApp.ActivePresentation.Slides.Add(iSlideIndex + 1, PowerPoint.PpSlideLayout.ppLayoutText)
            End If
        Else
            ' Both branches give the slide count, so with an explicit presentation the new slide
            ' is always appended after the last slide.
            If Not bFromParser Then
                iSlideIndex = CurPres.Slides.Count
            Else
                iSlideIndex = CurPres.Slides.Count
            End If
            iBottom = CInt(CurPres.PageSetup.SlideHeight)
            iWidth = CInt(CurPres.PageSetup.SlideWidth)
            If CurType = TPSlideType.ResponsesOnly Then
                NewSlide = CurPres.Slides.Add(iSlideIndex + 1, PowerPoint.PpSlideLayout.ppLayoutTwoColumnText)
            Else
                NewSlide = CurPres.Slides.Add(iSlideIndex + 1, PowerPoint.PpSlideLayout.ppLayoutText)
            End If
            ' A ParserTemplate tag of "True" only suppresses the selection or show navigation at
            ' the end of this method.
            If CurPres.Tags("ParserTemplate") = "True" Then bParserTemplate = True
        End If
        ' Re-reads the index from the new slide so the returned value is the position PowerPoint
        ' actually gave it.
        iSlideIndex = NewSlide.SlideIndex

        ' The GUID is formatted as 32 upper-case hex digits without hyphens and written as both
        ' SlideGUID and SlideID, with SlideOrder starting at 1.
        Dim oGUID As System.Guid = System.Guid.NewGuid
        sSlideGUID = oGUID.ToString.ToUpper.Replace("-", "")
        NewSlide.Tags.Add("SlideGUID", sSlideGUID)
        NewSlide.Tags.Add("SlideID", sSlideGUID)
        NewSlide.Tags.Add("SlideOrder", "1")
        If bAnonymous Then
            NewSlide.Tags.Add("Anonymous", "True")
        End If

        ' With the layouts above, Shapes(1) is the title placeholder and Shapes(2) the body
        ' placeholder; branches that need neither delete them and later code must not touch them
        ' afterwards.
        oQuestion = NewSlide.Shapes.Item(1)
        oAnswers = NewSlide.Shapes.Item(2)

        Select Case CurType

            ' A wager slide offers five stake levels as numbered answers and one response.
            Case TPSlideType.Wager

                ' Clearing this local has no effect on the tags already written from it.
                sSlideGUID = ""
                oQuestion = NewSlide.Shapes.Item(1)
                oQuestion.Name = "TPQuestion"
                NewSlide.Tags.Add("SlideType", "W")
                NewSlide.Tags.Add("NumResponses", "1")
                NewSlide.Tags.Add("ZeroBased", "False")

                oQuestion.TextFrame.TextRange.Text = DISPLAYTEXT.Item("PlaceWager")
                oQuestion.Top = 20
                oQuestion.TextFrame.TextRange.Font.Size = 36
                ' The loop appends 25%, 50%, 75% and 100%, with CRLF after every entry except the
                ' last, giving "0%", "25%", "50%", "75%", "100%" as five lines.
                sTestText = "0%" & vbCrLf
                For hCntr = 1 To 4
                    sTestText = sTestText & (hCntr * 25).ToString() & "%" & IIf(hCntr < 4, vbCrLf, "")
                Next hCntr
                oAnswers.Name = "TPAnswers"
                bQuickEntry = True
                oAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PowerPoint.PpBulletType.ppBulletNumbered
                oAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.Style = m_oSettings.PresentationSettings.AnswerBulletType
                oAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.StartValue = 1
                oAnswers.TextFrame.TextRange.Text = sTestText
                ' AnswerText records the answer text as written so later code can compare it with
                ' the current text.
                oAnswers.Tags.Add("AnswerText", sTestText)

            ' Essay slides only get the type tag E; fill-in-the-blank slides (type F) also get
            ' numeric-response tags and the optional results and keywords tables.
            Case TPSlideType.FillInBlank, TPSlideType.Essay

                If CurType = TPSlideType.Essay Then
                    NewSlide.Tags.Add("SlideType", "E")
                Else
                    NewSlide.Tags.Add("SlideType", "F")
                    NewSlide.Tags.Add("NumericResponse", NumericResponse.ToString)
                    If NumericResponse Then
                        ' NRValues must be non-empty when NumericResponse is true. One value
                        ' becomes an exact Keywords match, two become NRMinimum and NRMaximum,
                        ' three fill all three tags; any other length writes none of them.
                        Select Case NRValues.Length
                            Case 1
                                NewSlide.Tags.Add("Keywords", NRValues(0))
                                NewSlide.Tags.Add("NRMinimum", "")
                                NewSlide.Tags.Add("NRMaximum", "")
                            Case 2
                                NewSlide.Tags.Add("Keywords", "")
                                NewSlide.Tags.Add("NRMinimum", NRValues(0))
                                NewSlide.Tags.Add("NRMaximum", NRValues(1))
                            Case 3
                                NewSlide.Tags.Add("Keywords", NRValues(0))
                                NewSlide.Tags.Add("NRMinimum", NRValues(1))
                                NewSlide.Tags.Add("NRMaximum", NRValues(2))
                        End Select
                    End If
                    ' The results table is added before the keywords table, and AddKeywordsShape
                    ' falls back to this same setting to decide whether to leave room for it.
                    If m_oSettings.PresentationSettings.FIBDisplayResults Then
                        AddResultsShape(NewSlide)
                    End If
                    If m_oSettings.PresentationSettings.FIBDisplayKeywords Then
                        AddKeywordsShape(NewSlide)
                    End If
                End If

                oQuestion.Name = "TPQuestion"
                ' Free-text slides have no answer list, so the body placeholder is removed and
                ' bQuickEntry still brings in reminders below.
                oAnswers.Delete()
                If Not FromShowbar Then
                    oQuestion.TextFrame.TextRange.Text = DISPLAYTEXT.Item("EntQuesTxt")
                Else
                    oQuestion.TextFrame.TextRange.Text = DISPLAYTEXT.Item("EntRespTxt")
                End If

                bQuickEntry = True

                ' The scoring and display settings are copied into slide tags so the slide keeps
                ' them even if presentation settings later change; Tags.Add stores each value in
                ' its string form.
                NewSlide.Tags.Add("CorrectPointValue", m_oSettings.PresentationSettings.CorrectPointValue)
                NewSlide.Tags.Add("IncorrectPointValue", m_oSettings.PresentationSettings.IncorrectPointValue)
                NewSlide.Tags.Add("FIBDisplayResults", m_oSettings.PresentationSettings.FIBDisplayResults)
                NewSlide.Tags.Add("FIBDisplayKeywords", m_oSettings.PresentationSettings.FIBDisplayKeywords)
                NewSlide.Tags.Add("FIBIncludeOther", m_oSettings.PresentationSettings.FIBIncludeOther)
                NewSlide.Tags.Add("FIBNumResults", m_oSettings.PresentationSettings.FIBNumResults)

                If m_oSettings.PresentationSettings.AutoUpdateAliases Then
                    ' Chr(11) is the in-paragraph line break in PowerPoint text, so multi-line
                    ' questions become a single-line alias with spaces.
                    NewSlide.Tags.Add("QuestionAlias", oQuestion.TextFrame.TextRange.Text.Replace(Chr(11), " "))
                End If

            Case TPSlideType.M2M

                oQuestion.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-M2MTxt")
                NewSlide.Tags.Add("SlideType", "M")
                oQuestion.Name = "TPQuestion"
                oAnswers.Delete()
                ' UseExcelCharts chooses between the two chart-insertion routines; the same split
                ' recurs for every chart type below.
                If Not m_oCharts.UseExcelCharts Then
                    m_oCharts.InsertM2M(NewSlide, Charts.TPChartType.MMLine)
                Else
                    m_oCharts.InsertM2M2008(NewSlide, Charts.TPChartType.MMLine)
                End If
                If m_oSettings.PresentationSettings.AutoUpdateAliases Then
                    NewSlide.Tags.Add("QuestionAlias", oQuestion.TextFrame.TextRange.Text.Replace(Chr(11), " "))
                End If

            ' Ranking slides drop both placeholders and pass CurType through so the chart routine
            ' can tell the X-only and bubble variants apart.
            Case TPSlideType.RnkXOnly, TPSlideType.RnkBubble
                oQuestion.Delete()
                oAnswers.Delete()
                NewSlide.Tags.Add("SlideType", "R")
                If m_oCharts.UseExcelCharts Then
                    m_oCharts.InsertRankingChart2008(NewSlide, CurType)
                Else
                    m_oCharts.InsertRankingChart(NewSlide, CurType)
                End If

            ' Builds an 11-row, 3-column scores table (widths 100, 300, 300) under the MVP title
            ' and tags it IsScores.
            Case TPSlideType.TeamMVP

                NewSlide.Tags.Add("SlideType", "MVP")
                oQuestion.Name = "TPMVPTitle"
                oAnswers.Delete()
                oScores = NewSlide.Shapes.AddTable(1, 1, 30, 100, 33, 75)
                oQuestion.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-TeamMVP")
                Dim oTeamTable As PowerPoint.Table = oScores.Table
                ' The "-" text and font settings are applied to the single starting cell before
                ' any columns or rows are added, using TextFrame below version 12 and TextFrame2
                ' otherwise.
                If Val(PPApp.Version) < 12 Then
                    oTeamTable.Cell(1, 1).Shape.TextFrame.TextRange.Text = "-"
                    oTeamTable.Cell(1, 1).Shape.TextFrame.TextRange.Font.Size = 24
                    oTeamTable.Cell(1, 1).Shape.TextFrame.TextRange.ParagraphFormat.Alignment = PowerPoint.PpParagraphAlignment.ppAlignLeft
                Else
                    oTeamTable.Cell(1, 1).Shape.TextFrame2.TextRange.Text = "-"
                    oTeamTable.Cell(1, 1).Shape.TextFrame2.TextRange.Font.Size = 24
                    oTeamTable.Cell(1, 1).Shape.TextFrame2.TextRange.ParagraphFormat.Alignment = Office.MsoParagraphAlignment.msoAlignLeft
                End If
                oTeamTable.TableDirection = PowerPoint.PpDirection.ppDirectionLeftToRight
                oTeamTable.Columns.Add()
                oTeamTable.Columns.Add()
                oTeamTable.Columns.Item(1).Width = 100
                oTeamTable.Columns.Item(2).Width = 300
                oTeamTable.Columns.Item(3).Width = 300
                oTeamTable.Rows(1).Height = 25
                oTeamTable.Rows(1).Cells.Borders(PowerPoint.PpBorderType.ppBorderBottom).Visible = Office.MsoTriState.msoFalse
                oTeamTable.Rows(1).Cells.Borders(PowerPoint.PpBorderType.ppBorderTop).Visible = Office.MsoTriState.msoFalse
                oTeamTable.Rows(1).Cells.Borders(PowerPoint.PpBorderType.ppBorderLeft).Visible = Office.MsoTriState.msoFalse
                oTeamTable.Rows(1).Cells.Borders(PowerPoint.PpBorderType.ppBorderRight).Visible = Office.MsoTriState.msoFalse
                ' Rows 2 to 11 are added, so the table has one header row and ten entry rows.
                For j As Integer = 2 To 11
                    oTeamTable.Rows.Add()
                Next j
                If Val(PPApp.Version) < 12 Then
                    ' Below version 12 the table is centred and its bottom edge sits 30 points
                    ' above the slide's bottom; otherwise it is pinned at left 10, top 120.
                    oScores.Left = iWidth / 2 - oScores.Width / 2
                    oScores.Top = iBottom - (oScores.Height + 30)
                Else
                    oScores.Left = 10
                    oScores.Top = 120
                End If
                Dim TempRow As Integer

                For j As Integer = 1 To 11
                    TempRow = j
                    If Val(PPApp.Version) < 12 Then
                        ' Row 1, column 1 gets the localized points heading and rows 2 to 11 get
                        ' "0"; columns 2 and 3 get the same team and participant labels on every
                        ' row.
                        oTeamTable.Cell(TempRow, 1).Shape.TextFrame.TextRange.Text = IIf(TempRow = 1, DISPLAYTEXT.Item("frmPartMergeOptPts"), "0")
                        oTeamTable.Cell(TempRow, 2).Shape.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-Team")
                        oTeamTable.Cell(TempRow, 3).Shape.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-Participant")
                    Else
                        oTeamTable.Cell(TempRow, 1).Shape.TextFrame2.TextRange.Text = IIf(TempRow = 1, DISPLAYTEXT.Item("frmPartMergeOptPts"), "0")
                        oTeamTable.Cell(TempRow, 2).Shape.TextFrame2.TextRange.Text = DISPLAYTEXT.Item("Slides-Team")
                        oTeamTable.Cell(TempRow, 3).Shape.TextFrame2.TextRange.Text = DISPLAYTEXT.Item("Slides-Participant")
                    End If
                Next j

                'Set the accumulation in the slide
                If Accumulate Then
                    NewSlide.Tags.Add("AccumulatePoints", "True")
                Else
                    NewSlide.Tags.Add("AccumulatePoints", "False")
                End If

                oScores.Tags.Add("IsScores", "True")

                oTeamTable = Nothing

            ' Builds a 10-row, 4-column leaderboard (widths 100, 250, 100, 250): entries 1 to 10
            ' fill columns 1 and 2, entries 11 to 20 fill columns 3 and 4.
            Case TPSlideType.TeamBoard, TPSlideType.PartBoard, TPSlideType.FastestResponders

                oQuestion.Name = "TPBoardTitle"
                oAnswers.Delete()
                oScores = NewSlide.Shapes.AddTable(1, 1, 30, 100, 33, 75)
                Dim oTeamTable As PowerPoint.Table = oScores.Table
                If Val(PPApp.Version) < 12 Then
                    oTeamTable.Cell(1, 1).Shape.TextFrame.TextRange.Text = "-"
                    oTeamTable.Cell(1, 1).Shape.TextFrame.TextRange.Font.Size = 24
                    oTeamTable.Cell(1, 1).Shape.TextFrame.TextRange.ParagraphFormat.Alignment = PowerPoint.PpParagraphAlignment.ppAlignLeft
                Else
                    oTeamTable.Cell(1, 1).Shape.TextFrame2.TextRange.Text = "-"
                    oTeamTable.Cell(1, 1).Shape.TextFrame2.TextRange.Font.Size = 24
                    oTeamTable.Cell(1, 1).Shape.TextFrame2.TextRange.ParagraphFormat.Alignment = Office.MsoParagraphAlignment.msoAlignLeft
                End If
                oTeamTable.TableDirection = PowerPoint.PpDirection.ppDirectionLeftToRight
                oTeamTable.Columns.Add()
                oTeamTable.Columns.Add()
                oTeamTable.Columns.Add()
                oTeamTable.Columns.Item(1).Width = 100
                oTeamTable.Columns.Item(2).Width = 250
                oTeamTable.Columns.Item(3).Width = 100
                oTeamTable.Columns.Item(4).Width = 250
                oTeamTable.Rows(1).Height = 25
                oTeamTable.Rows(1).Cells.Borders(PowerPoint.PpBorderType.ppBorderBottom).Visible = Office.MsoTriState.msoFalse
                oTeamTable.Rows(1).Cells.Borders(PowerPoint.PpBorderType.ppBorderTop).Visible = Office.MsoTriState.msoFalse
                oTeamTable.Rows(1).Cells.Borders(PowerPoint.PpBorderType.ppBorderLeft).Visible = Office.MsoTriState.msoFalse
                oTeamTable.Rows(1).Cells.Borders(PowerPoint.PpBorderType.ppBorderRight).Visible = Office.MsoTriState.msoFalse
                ' Rows 2 to 10 are added, so each column pair holds exactly ten entries.
                For j As Integer = 2 To 10
                    oTeamTable.Rows.Add()
                Next j

                If Val(PPApp.Version) < 12 Then
                    oScores.Left = iWidth / 2 - oScores.Width / 2
                    oScores.Top = iBottom - (oScores.Height + 50)
                Else
                    ' For newer versions the header row of every column gets the light fill, black
                    ' non-bold text before the table is pinned at (10, 120).
                    Dim hCol As Integer
                    For hCol = 1 To oTeamTable.Columns.Count
                        oTeamTable.Cell(1, hCol).Shape.Fill.ForeColor.RGB = &HF4EDE9 'BGR(r=233, g=237, b=244)
                        oTeamTable.Cell(1, hCol).Shape.TextFrame.TextRange.Font.Color.RGB = 0 'Black
                        oTeamTable.Cell(1, hCol).Shape.TextFrame.TextRange.Font.Bold = Office.MsoTriState.msoFalse
                    Next hCol
                    oScores.Left = 10
                    oScores.Top = 120
                End If

                Dim TempName As String
                Dim TempCol As Integer
                Dim TempRow As Integer
                Dim iEntryCount As Integer

                ' Each board kind picks its slide-type letter, the label prefix and how many
                ' entries to pre-fill from its own setting.
                If CurType = TPSlideType.TeamBoard Then
                    NewSlide.Tags.Add("SlideType", "T")
                    oQuestion.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-TeamScores")
                    TempName = DISPLAYTEXT.Item("Slides-Team") & " "
                    iEntryCount = m_oSettings.PresentationSettings.TeamsInLeaderboard
                ElseIf CurType = TPSlideType.PartBoard Then
                    NewSlide.Tags.Add("SlideType", "P")
                    TempName = DISPLAYTEXT.Item("Slides-Participant") & " "
                    iEntryCount = m_oSettings.PresentationSettings.ParticipantsInLeaderboard
                    oQuestion.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-PartScores")
                Else
                    NewSlide.Tags.Add("SlideType", "S")
                    TempName = DISPLAYTEXT.Item("Slides-Participant") & " "
                    iEntryCount = m_oSettings.PresentationSettings.MaxResponders
                    oQuestion.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-FastRespTxt")
                End If

                ' The setting must not exceed 20, because only ten rows and two column pairs
                ' exist. For example, entry 13 lands in row 3 with its score in column 3 and the
                ' label "<prefix> 13" in column 4.
                For j As Integer = 1 To iEntryCount
                    If j < 11 Then
                        TempRow = j
                        TempCol = 1
                    Else
                        TempRow = j - 10
                        TempCol = 3
                    End If

                    If Val(PPApp.Version) < 12 Then
                        oTeamTable.Cell(TempRow, TempCol).Shape.TextFrame.TextRange.Text = "0"
                        oTeamTable.Cell(TempRow, TempCol + 1).Shape.TextFrame.TextRange.Text = TempName & j.ToString
                    Else
                        oTeamTable.Cell(TempRow, TempCol).Shape.TextFrame2.TextRange.Text = "0"
                        oTeamTable.Cell(TempRow, TempCol + 1).Shape.TextFrame2.TextRange.Text = TempName & j.ToString
                    End If
                Next j

                'Set the accumulation in the slide
                If Accumulate Then
                    NewSlide.Tags.Add("AccumulatePoints", "True")
                Else
                    NewSlide.Tags.Add("AccumulatePoints", "False")
                End If

                oScores.Tags.Add("IsScores", "True")

                oTeamTable = Nothing

            ' The login slide keeps only its restyled title and adds the two panels through
            ' SetupLoginSlide.
            Case TPSlideType.vPadLogIn

                NewSlide.Tags.Add("SlideType", "V")
                oQuestion.TextFrame.TextRange.Text = DISPLAYTEXT.Item("WebPadHost-Login")
                oQuestion.TextFrame.TextRange.Font.Size = 40
                oQuestion.Width = 600
                oQuestion.Left = 60
                oQuestion.Top = 12
                oQuestion.Height = 56
                ' A 5-point thick-thin solid outline frames the title box.
                oQuestion.Line.Weight = 5
                oQuestion.Line.Style = Office.MsoLineStyle.msoLineThickThin
                oQuestion.Line.DashStyle = Office.MsoLineDashStyle.msoLineSolid
                oAnswers.Delete()

                SetupLoginSlide(NewSlide)

            ' The channel-setup slide uses the stretched title box as a full-page instruction
            ' text, 25 points from the top and 50 shorter than the slide.
            Case TPSlideType.RespCardChannel

                NewSlide.Tags.Add("SlideType", "RC")
                oQuestion.Height = iBottom - 50
                oQuestion.Top = 25
                If m_bRightToLeft Then
                    oQuestion.TextFrame.TextRange.ParagraphFormat.Alignment = PowerPoint.PpParagraphAlignment.ppAlignRight
                Else
                    oQuestion.TextFrame.TextRange.ParagraphFormat.Alignment = PowerPoint.PpParagraphAlignment.ppAlignLeft
                End If
                Try
                    ' The Select keys on the Length of GetRFChannels minus one: -1 (empty) writes
                    ' text only when ForceChannelChange is set and RecvChannel exists, showing its
                    ' first entry; 0 writes instructions without a channel line; 1 adds a
                    ' single-channel line; anything larger adds a line listing the choices.
                    Dim iChannelCount As Integer = m_oResponseDevices.GetRFChannels.Length - 1
                    Select Case iChannelCount
                        Case -1
                            If m_oResponseDevices.m_oRDSettings.ForceChannelChange AndAlso Not m_oResponseDevices.m_oRDSettings.RecvChannel Is Nothing Then
                                oQuestion.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-SetRFChan") & vbCrLf & vbCrLf & _
                                     DISPLAYTEXT.Item("Slides-RFSetChanInst1") & vbCrLf & vbCrLf & _
                                     DISPLAYTEXT.Item("Slides-RFSetChanInst2") & vbCrLf & vbCrLf & _
                                     "   " & DISPLAYTEXT.Item("Slides-RFOneChannel") & " " & m_oResponseDevices.m_oRDSettings.RecvChannel(0) & vbCrLf & vbCrLf & _
                                     DISPLAYTEXT.Item("Slides-RFSetChanInst3") & vbCrLf & vbCrLf & _
                                     DISPLAYTEXT.Item("Slides-RFSetChanInst4")
                            End If
                        Case 0
                            oQuestion.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-SetRFChan") & vbCrLf & vbCrLf & _
                                 DISPLAYTEXT.Item("Slides-RFSetChanInst1") & vbCrLf & vbCrLf & _
                                 DISPLAYTEXT.Item("Slides-RFSetChanInst2") & vbCrLf & vbCrLf & _
                                 DISPLAYTEXT.Item("Slides-RFSetChanInst3") & vbCrLf & vbCrLf & _
                                 DISPLAYTEXT.Item("Slides-RFSetChanInst4")
                        Case 1
                            oQuestion.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-SetRFChan") & vbCrLf & vbCrLf & _
                                 DISPLAYTEXT.Item("Slides-RFSetChanInst1") & vbCrLf & vbCrLf & _
                                 DISPLAYTEXT.Item("Slides-RFSetChanInst2") & vbCrLf & vbCrLf & _
                                 "   " & DISPLAYTEXT.Item("Slides-RFOneChannel") & " " & m_oResponseDevices.GetRFChannels & vbCrLf & vbCrLf & _
                                 DISPLAYTEXT.Item("Slides-RFSetChanInst3") & vbCrLf & vbCrLf & _
                                 DISPLAYTEXT.Item("Slides-RFSetChanInst4")
                        Case Is > 1
                            oQuestion.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-SetRFChan") & vbCrLf & vbCrLf & _
                                 DISPLAYTEXT.Item("Slides-RFSetChanInst1") & vbCrLf & vbCrLf & _
                                 DISPLAYTEXT.Item("Slides-RFSetChanInst2") & vbCrLf & vbCrLf & _
                                 "   " & DISPLAYTEXT.Item("Slides-RFChannelChoices") & " " & m_oResponseDevices.GetRFChannels & vbCrLf & vbCrLf & _
                                 DISPLAYTEXT.Item("Slides-RFSetChanInst3") & vbCrLf & vbCrLf & _
                                 DISPLAYTEXT.Item("Slides-RFSetChanInst4")
                    End Select
                Catch ex As Exception
                    If m_oResponseDevices.m_oRDSettings.ForceChannelChange AndAlso Not m_oResponseDevices.m_oRDSettings.RecvChannel Is Nothing Then
                        oQuestion.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-SetRFChan") & vbCrLf & vbCrLf & _
                             DISPLAYTEXT.Item("Slides-RFSetChanInst1") & vbCrLf & vbCrLf & _
                             DISPLAYTEXT.Item("Slides-RFSetChanInst2") & vbCrLf & vbCrLf & _
                             "   " & DISPLAYTEXT.Item("Slides-RFOneChannel") & " " & m_oResponseDevices.m_oRDSettings.RecvChannel(0) & vbCrLf & vbCrLf & _
                             DISPLAYTEXT.Item("Slides-RFSetChanInst3") & vbCrLf & vbCrLf & _
                             DISPLAYTEXT.Item("Slides-RFSetChanInst4")
                    Else
                        oQuestion.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-SetRFChan") & vbCrLf & vbCrLf & _
                             DISPLAYTEXT.Item("Slides-RFSetChanInst1") & vbCrLf & vbCrLf & _
                             DISPLAYTEXT.Item("Slides-RFSetChanInst2") & vbCrLf & vbCrLf & _
                             DISPLAYTEXT.Item("Slides-RFSetChanInst3") & vbCrLf & vbCrLf & _
                             DISPLAYTEXT.Item("Slides-RFSetChanInst4")
                    End If
                End Try

                ' The heading is reloaded on its own because the slide text starts with it, so
                ' positions found in it are also positions in the slide text.
                Dim s As String = CStr(DISPLAYTEXT.Item("Slides-SetRFChan"))
                Dim iAsPos As Integer
                Dim iAsLen As Integer

                ' LastIndexOf gives a zero-based position and Characters is 1-based, hence the +1;
                ' when the phrase is absent (-1) no bold or italic is applied.
                iAsPos = s.LastIndexOf("ResponseCard RF")
                If iAsPos >= 0 Then
                    oQuestion.TextFrame.TextRange.Characters(iAsPos + 1, 16).Font.Bold = Office.MsoTriState.msoTrue
                    oQuestion.TextFrame.TextRange.Characters(iAsPos + 1, 16).Font.Italic = Office.MsoTriState.msoTrue
                End If
                ' Underlining the first s.Length characters marks exactly the heading line at the
                ' start of the text.
                iAsLen = s.Length
                oQuestion.TextFrame.TextRange.Characters(1, iAsLen).Font.Underline = Office.MsoTriState.msoTrue
                ' The size is set after the character formatting and applies to the whole text
                ' range.
                oQuestion.TextFrame.TextRange.Font.Size = 24

                oAnswers.Delete()

            ' Same layout as the channel slide, but the matching instructions are always
            ' left-aligned, with no right-to-left check.
            Case TPSlideType.RespCardMatching

                NewSlide.Tags.Add("SlideType", "RM")
                oQuestion.Height = iBottom - 50
                oQuestion.Top = 25
                oQuestion.TextFrame.TextRange.ParagraphFormat.Alignment = PowerPoint.PpParagraphAlignment.ppAlignLeft
                oQuestion.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-SetRFMatching") & vbCrLf & vbCrLf & _
                        DISPLAYTEXT.Item("Slides-RFMatchingInst1") & vbCrLf & vbCrLf & _
                        DISPLAYTEXT.Item("Slides-RFMatchingInst2") & vbCrLf & vbCrLf & _
                        DISPLAYTEXT.Item("Slides-RFMatchingInst3")

                Dim s As String = DISPLAYTEXT.Item("Slides-SetRFMatching").ToString
                Dim iAsPos As Integer
                Dim iAsLen As Integer

                iAsPos = s.LastIndexOf("ResponseCard RF")
                iAsLen = s.Length
                If iAsPos >= 0 Then
                    oQuestion.TextFrame.TextRange.Characters(iAsPos + 1, 16).Font.Bold = Office.MsoTriState.msoTrue
                    oQuestion.TextFrame.TextRange.Characters(iAsPos + 1, 16).Font.Italic = Office.MsoTriState.msoTrue
                End If
                oQuestion.TextFrame.TextRange.Characters(1, iAsLen).Font.Underline = Office.MsoTriState.msoTrue
                oQuestion.TextFrame.TextRange.Font.Size = 24

                oAnswers.Delete()

            ' Demographic comparison slides hold only a chart, so both placeholders are removed
            ' before it is inserted.
            Case TPSlideType.DemographicComparison

                NewSlide.Tags.Add("SlideType", "DC")
                oAnswers.Delete()
                oQuestion.Delete()

                Dim bLabelAsBullets As Boolean = False

                ' The same label-style decision appears in three branches: a ChartLabels slide tag
                ' of 1 means bullet labels, and with no tag the presentation setting decides.
                If NewSlide.Tags("ChartLabels") <> "" Then
                    If Val(NewSlide.Tags("ChartLabels")) = 1 Then
                        bLabelAsBullets = True
                    End If
                Else
                    If m_oSettings.PresentationSettings.ChartLabels = TPPresentationSettings.TPChartLabels.Bullets Then
                        bLabelAsBullets = True
                    End If
                End If

                If m_oCharts.UseExcelCharts Then
                    m_oCharts.InsertDemoCompare2008(NewSlide, Charts.TPChartType.StackedHorizontal, 3) '3 is comparative
                Else
                    m_oCharts.InsertDemoCompare(NewSlide, Charts.TPChartType.StackedHorizontal, 3) '3 is comparative
                End If

            ' Comparative-link slides always use InsertComparativeLink, with no UseExcelCharts
            ' split.
            Case TPSlideType.ComparativeLink

                NewSlide.Tags.Add("SlideType", "CL")
                oAnswers.Delete()
                oQuestion.Delete()

                Dim bLabelAsBullets As Boolean = False

                If NewSlide.Tags("ChartLabels") <> "" Then
                    If Val(NewSlide.Tags("ChartLabels")) = 1 Then
                        bLabelAsBullets = True
                    End If
                Else
                    If m_oSettings.PresentationSettings.ChartLabels = TPPresentationSettings.TPChartLabels.Bullets Then
                        bLabelAsBullets = True
                    End If
                End If

                m_oCharts.InsertComparativeLink(NewSlide, Charts.TPChartType.StackedHorizontal, 3) '3 is comparative link

            ' A balloon race slide is tagged TR with race type B and RaceSlideEnd 0, its notes
            ' body gets the race caption appended, and only the renamed title remains.
            Case TPSlideType.BalloonRace

                sTestText = ""
                ' Placeholders(2) on the notes page is the notes body; InsertAfter keeps any text
                ' already there.
                NewSlide.NotesPage.Shapes.Placeholders(2).TextFrame.TextRange.InsertAfter(DISPLAYTEXT.Item("RacingGame"))
                NewSlide.Tags.Add("SlideType", "TR")
                NewSlide.Tags.Add("RaceType", "B") 'Balloon Race
                NewSlide.Tags.Add("RaceSlideEnd", "0")
                oQuestion.Name = "TPRacingTitle"
                oQuestion.TextFrame.TextRange.Text = DISPLAYTEXT.Item("RacingGame")
                oQuestion.Height = 80
                oAnswers.Delete()

                For hCntr = 1 To 10
                Next hCntr

            ' Horse and custom races differ only in the RaceType tag; both keep the body
            ' placeholder as hidden TPStandings storage with numbered bullets in the chosen style.
            Case TPSlideType.CustomRaceSlide, TPSlideType.HorseRaceSlide

                sTestText = ""
                NewSlide.Tags.Add("SlideType", "TR")
                If CurType = TPSlideType.HorseRaceSlide Then
                    NewSlide.Tags.Add("RaceType", "H") 'Horse Race
                Else
                    NewSlide.Tags.Add("RaceType", "C") 'Custom Race
                End If
                NewSlide.Tags.Add("RaceSlideEnd", "0")
                NewSlide.NotesPage.Shapes.Placeholders(2).TextFrame.TextRange.InsertAfter(DISPLAYTEXT.Item("RacingGame"))
                oQuestion.Name = "TPRacingTitle"
                oQuestion.TextFrame.TextRange.Text = DISPLAYTEXT.Item("RacingGame")
                oQuestion.Height = 80
                oAnswers.Name = "TPStandings"
                oAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PowerPoint.PpBulletType.ppBulletNumbered
                oAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.Style = m_oSettings.PresentationSettings.AnswerBulletType
                oAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.StartValue = 1
                'Adding this shape for storage so set to invisible
                oAnswers.Visible = Office.MsoTriState.msoFalse

            ' The finish-line slide needs TopTwoRacers to be supplied, since TopTwoRacers(0, 1) is
            ' read for the caption, and uses the shared m_eRaceType to choose its picture and
            ' animations.
            Case TPSlideType.FinishLine
                Dim NewBottom As Double
                Dim TopRacers As String() = New String(1) {}
                m_sRacerText = ""
                oAnswers.Delete()
                NewSlide.Tags.Add("SlideType", "FL")
                oQuestion.Name = "TPRacingTitle"
                oQuestion.TextFrame.TextRange.Text = DISPLAYTEXT.Item("RacingGame")
                oQuestion.TextFrame.TextRange.Font.Italic = Microsoft.Office.Core.MsoTriState.msoTrue
                oQuestion.Height = 80

                ' Half of the title's right edge minus half of the 250-wide picture; with Left 36
                ' and Width 648 this gives 342 - 125 = 217.
                Dim PictureLeft As Double = (oQuestion.Left + oQuestion.Width) / 2 - 125
                ' The picture's top goes 75 points below the title's bottom edge, whose height was
                ' just set to 80.
                NewBottom = oQuestion.Top + oQuestion.Height + 75

                oQuestion.TextFrame.TextRange.Text = DISPLAYTEXT.Item("RaceWinner")
                Select Case m_eRaceType
                    Case RaceType.Horse, RaceType.Custom
                        ' With LinkToFile true and SaveWithDocument false, the picture stays
                        ' linked to the file under IMAGESPATH rather than embedded.
                        NewSlide.Shapes.AddPicture(IMAGESPATH & "\horse.png", Office.MsoTriState.msoTrue, Office.MsoTriState.msoFalse, PictureLeft, NewBottom, 250, 250)
                        ' The body placeholder was deleted above, so the title is Shapes(1) and
                        ' the picture just added is Shapes(2).
                        NewSlide.Shapes(2).Name = "TPRacingWinner"
                        InsertRaceShapes(NewSlide, 2, IMAGESPATH & "\horse.png", TopTwoRacers, Nothing)
                        Dim AnimationSpeed As Double
                        Select Case m_oSettings.PresentationSettings.RaceAnimationSpeed
                            Case 0
                                AnimationSpeed = 15
                            Case 1
                                AnimationSpeed = 6.5
                            Case 2
                                AnimationSpeed = 4
                            Case 3
                                AnimationSpeed = 2.5
                            Case 4
                                AnimationSpeed = 1.75
                        End Select
                        With PPApp.ActivePresentation.Slides(NewSlide.SlideIndex).TimeLine.MainSequence
                            ' Shapes 3 and 4 are taken to be the two shapes InsertRaceShapes just
                            ' added; each gets a rightward motion path that starts with the
                            ' previous effect, so both move together.
                            For hCntr = 3 To 4
                                .AddEffect(NewSlide.Shapes(hCntr), PowerPoint.MsoAnimEffect.msoAnimEffectPathRight, PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, PowerPoint.MsoAnimTriggerType.msoAnimTriggerWithPrevious)
                                With .Item(.Count).Behaviors(1)
                                    .MotionEffect.FromX = 0
                                    .MotionEffect.Path = "M 0 0  L 1.35 0  E"
                                    .Timing.SmoothStart = Office.MsoTriState.msoFalse
                                    .Timing.Speed = SetShapeAnimationSpeed(False)
                                    ' Shape 3 gets 0.01 added to its speed, so the two shapes do
                                    ' not run with identical timing.
                                    If hCntr = 3 Then
                                        .Timing.Speed += 0.01
                                    End If
                                End With
                            Next hCntr
                        End With
                    Case RaceType.Balloon
                        NewSlide.Shapes.AddPicture(IMAGESPATH & "\balloon.png", Office.MsoTriState.msoTrue, Office.MsoTriState.msoFalse, PictureLeft, NewBottom, 250, 250) 'Add new image
                        NewSlide.Shapes(2).Name = "TPRacingWinner"
                End Select

                ' The caption box copies the title's left edge, width and height and sits its own
                ' height plus 10 above the slide bottom; being added last, it is
                ' Shapes(Shapes.Count) in the lines that follow.
                NewSlide.Shapes.AddTextbox(Office.MsoTextOrientation.msoTextOrientationHorizontal, oQuestion.Left, PPApp.ActivePresentation. _
                                           PageSetup.SlideHeight - (oQuestion.Height + 10), oQuestion.Width, oQuestion.Height)
                NewSlide.Shapes(NewSlide.Shapes.Count).TextFrame.TextRange.Text = TopTwoRacers(0, 1)
                NewSlide.Shapes(NewSlide.Shapes.Count).TextFrame.TextRange.Font.Size = oQuestion.TextFrame.TextRange.Font.Size
                NewSlide.Shapes(NewSlide.Shapes.Count).TextFrame.TextRange.ParagraphFormat.Alignment = PowerPoint.PpParagraphAlignment.ppAlignCenter
                ' Balloon races reveal the winner picture with the previous effect, horse races
                ' wait for a click, and custom races add no effect for the picture here; the title
                ' and caption effects follow in the same sequence.
                With PPApp.ActivePresentation.Slides(NewSlide.SlideIndex).TimeLine.MainSequence
                    Select Case m_eRaceType
                        Case RaceType.Balloon
                            .AddEffect(NewSlide.Shapes("TPRacingWinner"), PowerPoint.MsoAnimEffect.msoAnimEffectCrawl, PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, PowerPoint.MsoAnimTriggerType.msoAnimTriggerWithPrevious)
                        Case RaceType.Horse
                            .AddEffect(NewSlide.Shapes("TPRacingWinner"), PowerPoint.MsoAnimEffect.msoAnimEffectCheckerboard, PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick)
                    End Select
                    .AddEffect(NewSlide.Shapes("TPRacingTitle"), PowerPoint.MsoAnimEffect.msoAnimEffectCheckerboard, PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, PowerPoint.MsoAnimTriggerType.msoAnimTriggerWithPrevious)
                    ' For balloon races the caption waits until the previous effect finishes; for
                    ' the other race types it starts together with it.
                    If m_eRaceType = RaceType.Balloon Then
                        .AddEffect(NewSlide.Shapes(NewSlide.Shapes.Count), PowerPoint.MsoAnimEffect.msoAnimEffectCheckerboard, PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, PowerPoint.MsoAnimTriggerType.msoAnimTriggerAfterPrevious)
                    Else
                        .AddEffect(NewSlide.Shapes(NewSlide.Shapes.Count), PowerPoint.MsoAnimEffect.msoAnimEffectCheckerboard, PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, PowerPoint.MsoAnimTriggerType.msoAnimTriggerWithPrevious)
                    End If
                End With
                ' The shared flag records that a finish-line slide was created.
                m_bFinishLineSlideInserted = True

            ' Every remaining type becomes a standard question slide (type Q) with default tags,
            ' numbered answers and a chart chosen by CurType, which most inner branches replace
            ' with the StandardChartType setting.
            Case Else
                NewSlide.Tags.Add("SlideType", "Q")
                NewSlide.Tags.Add("Demographic", "False")
                NewSlide.Tags.Add("TeamAssign", "False")
                NewSlide.Tags.Add("SpeedScoring", "False")
                NewSlide.Tags.Add("CorrectPointValue", m_oSettings.PresentationSettings.CorrectPointValue)
                NewSlide.Tags.Add("IncorrectPointValue", m_oSettings.PresentationSettings.IncorrectPointValue)
                ' ZeroBased starts as "False" and is overwritten later when the setting is on,
                ' since Tags.Add with an existing name replaces its value.
                NewSlide.Tags.Add("ZeroBased", "False")
                NewSlide.Tags.Add("NumResponses", m_oSettings.PresentationSettings.NumResponses)
                NewSlide.Tags.Add("AutoAdvance", m_oSettings.PresentationSettings.AutoAdvance)
                oQuestion.Name = "TPQuestion"
                oAnswers.Name = "TPAnswers"
                oAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PowerPoint.PpBulletType.ppBulletNumbered
                oAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.Style = m_oSettings.PresentationSettings.AnswerBulletType
                oAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.StartValue = 1

                Select Case CurType

                    ' Team assignment is a demographic question whose answers are "Team 1" to
                    ' "Team n" for the DefaultNumTeams setting.
                    Case TPSlideType.TeamAssign

                        NewSlide.Tags.Add("TeamAssign", "True")
                        NewSlide.Tags.Add("Demographic", "True")
                        oQuestion.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-SelectTeam")
                        sTestText = ""
                        ' Each line is built with a leading separator that Substring removes
                        ' afterwards: CRLF (two characters) below version 12, CR (one) otherwise;
                        ' 3 teams give "Team 1", "Team 2", "Team 3". DefaultNumTeams must be at
                        ' least 1, since Substring of an empty string throws.
                        If Val(PPApp.Version) < 12 Then
                            For j As Integer = 1 To m_oSettings.PresentationSettings.DefaultNumTeams
                                sTestText = sTestText & vbCrLf & DISPLAYTEXT.Item("Slides-Team") & " " & j.ToString
                            Next j
                        Else
                            For j As Integer = 1 To m_oSettings.PresentationSettings.DefaultNumTeams
                                sTestText = sTestText & vbCr & DISPLAYTEXT.Item("Slides-Team") & " " & j.ToString
                            Next j
                        End If
                        If Val(PPApp.Version) < 12 Then
                            oAnswers.TextFrame.TextRange.Text = sTestText.Substring(2)
                        Else
                            oAnswers.TextFrame.TextRange.Text = sTestText.Substring(1)
                        End If
                        CurType = m_oSettings.PresentationSettings.StandardChartType

                    Case TPSlideType.GenSlide

                        oQuestion.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-TitleMakeSelect")
                        sTestText = ""
                        ' Takes the first NumAnswers generic labels; newer versions then swap CRLF
                        ' for CR before dropping the one leading separator.
                        For j As Integer = 0 To NumAnswers - 1
                            sTestText = sTestText & vbCrLf & m_sGenericChoices(j)
                        Next j
                        If Val(PPApp.Version) < 12 Then
                            oAnswers.TextFrame.TextRange.Text = sTestText.Substring(2)
                        Else
                            sTestText = Replace(sTestText, vbCrLf, vbCr)
                            oAnswers.TextFrame.TextRange.Text = sTestText.Substring(1)
                        End If
                        CurType = m_oSettings.PresentationSettings.StandardChartType

                    Case TPSlideType.Likert

                        oQuestion.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-TitleOpinion")
                        ' NumAnswers 4 gives a scale without a neutral point, 5 adds Neutral in
                        ' the middle, and any other value gives the seven-point scale.
                        If NumAnswers = 4 Then
                            If Val(PPApp.Version) < 12 Then
                                oAnswers.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-StronglyAgree") & vbCrLf & _
                                                DISPLAYTEXT.Item("Slides-Agree") & vbCrLf & _
                                                DISPLAYTEXT.Item("Slides-Disagree") & vbCrLf & _
                                                DISPLAYTEXT.Item("Slides-StronglyDisagree")
                            Else
                                oAnswers.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-StronglyAgree") & vbCr & _
                                                DISPLAYTEXT.Item("Slides-Agree") & vbCr & _
                                                DISPLAYTEXT.Item("Slides-Disagree") & vbCr & _
                                                DISPLAYTEXT.Item("Slides-StronglyDisagree")
                            End If
                        ElseIf NumAnswers = 5 Then
                            If Val(PPApp.Version) < 12 Then
                                oAnswers.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-StronglyAgree") & vbCrLf & _
                                                DISPLAYTEXT.Item("Slides-Agree") & vbCrLf & _
                                                DISPLAYTEXT.Item("Slides-Neutral") & vbCrLf & _
                                                DISPLAYTEXT.Item("Slides-Disagree") & vbCrLf & _
                                                DISPLAYTEXT.Item("Slides-StronglyDisagree")
                            Else
                                oAnswers.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-StronglyAgree") & vbCr & _
                                                DISPLAYTEXT.Item("Slides-Agree") & vbCr & _
                                                DISPLAYTEXT.Item("Slides-Neutral") & vbCr & _
                                                DISPLAYTEXT.Item("Slides-Disagree") & vbCr & _
                                                DISPLAYTEXT.Item("Slides-StronglyDisagree")
                            End If
                        Else
                            If Val(PPApp.Version) < 12 Then
                                oAnswers.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-StronglyAgree") & vbCrLf & _
                                                DISPLAYTEXT.Item("Slides-Agree") & vbCrLf & _
                                                DISPLAYTEXT.Item("Slides-SomewhatAgree") & vbCrLf & _
                                                DISPLAYTEXT.Item("Slides-Neutral") & vbCrLf & _
                                                DISPLAYTEXT.Item("Slides-SomewhatDisagree") & vbCrLf & _
                                                DISPLAYTEXT.Item("Slides-Disagree") & vbCrLf & _
                                                DISPLAYTEXT.Item("Slides-StronglyDisagree")
                            Else
                                oAnswers.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-StronglyAgree") & vbCr & _
                                                DISPLAYTEXT.Item("Slides-Agree") & vbCr & _
                                                DISPLAYTEXT.Item("Slides-SomewhatAgree") & vbCr & _
                                                DISPLAYTEXT.Item("Slides-Neutral") & vbCr & _
                                                DISPLAYTEXT.Item("Slides-SomewhatDisagree") & vbCr & _
                                                DISPLAYTEXT.Item("Slides-Disagree") & vbCr & _
                                                DISPLAYTEXT.Item("Slides-StronglyDisagree")
                            End If
                        End If
                        CurType = m_oSettings.PresentationSettings.StandardChartType

                    Case TPSlideType.TrueFalse

                        oQuestion.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-TitleOpinion")
                        If Val(PPApp.Version) < 12 Then
                            oAnswers.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-True") & vbCrLf & _
                                        DISPLAYTEXT.Item("Slides-False")
                        Else
                            oAnswers.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-True") & vbCr & _
                                        DISPLAYTEXT.Item("Slides-False")
                        End If
                        CurType = m_oSettings.PresentationSettings.StandardChartType

                    Case TPSlideType.YesNo

                        oQuestion.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-TitleDoYouAgree")
                        If Val(PPApp.Version) < 12 Then
                            oAnswers.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-Yes") & vbCrLf & _
                                    DISPLAYTEXT.Item("Slides-No")
                        Else
                            oAnswers.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-Yes") & vbCr & _
                                    DISPLAYTEXT.Item("Slides-No")
                        End If
                        CurType = m_oSettings.PresentationSettings.StandardChartType

                    Case TPSlideType.YesAbstainNo

                        oQuestion.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-TitleDoYouAgree")
                        If Val(PPApp.Version) < 12 Then
                            oAnswers.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-Yes") & vbCrLf & _
                                    DISPLAYTEXT.Item("Slides-No") & vbCrLf & _
                                    DISPLAYTEXT.Item("Slides-Abstain")
                        Else
                            oAnswers.TextFrame.TextRange.Text = DISPLAYTEXT.Item("Slides-Yes") & vbCr & _
                                    DISPLAYTEXT.Item("Slides-No") & vbCr & _
                                    DISPLAYTEXT.Item("Slides-Abstain")
                        End If
                        CurType = m_oSettings.PresentationSettings.StandardChartType

                    Case TPSlideType.Custom

                        ' Custom slides take the caller's question and answers unchanged, with no
                        ' line-ending conversion.
                        oQuestion.TextFrame.TextRange.Text = Question
                        oAnswers.TextFrame.TextRange.Text = Answers
                        CurType = m_oSettings.PresentationSettings.StandardChartType

                    Case TPSlideType.WordScramble, TPSlideType.Analogy

                        sTestText = ""
                        ' The Values tag marks each answer Correct or Incorrect in order, joined
                        ' by m_oSettings.DEL1; NumAnswers 4 and CorrectAnswer 2 give Incorrect,
                        ' Correct, Incorrect, Incorrect. Substring drops the leading delimiter.
                        For j As Integer = 1 To NumAnswers
                            If j = CorrectAnswer Then
                                sTestText = sTestText & m_oSettings.DEL1 & "Correct"
                            Else
                                sTestText = sTestText & m_oSettings.DEL1 & "Incorrect"
                            End If
                        Next j
                        NewSlide.Tags.Add("Values", sTestText.Substring(m_oSettings.DEL1.Length))
                        oQuestion.TextFrame.TextRange.Text = Question
                        If Val(PPApp.Version) < 12 Then
                            oAnswers.TextFrame.TextRange.Text = Answers
                        Else
                            oAnswers.TextFrame.TextRange.Text = Replace(Answers, vbCrLf, vbCr)
                        End If
                        CurType = m_oSettings.PresentationSettings.StandardChartType

                    ' CurType stays StackedRanking, so the chart Select below matches none of its
                    ' cases and the stacked chart inserted here is the only one.
                    Case TPSlideType.StackedRanking
                        CurType = TPSlideType.StackedRanking

                        NewSlide.Tags.Add("StackedRanking", "True")
                        If Not m_oCharts.UseExcelCharts Then
                            m_oCharts.InsertStackedRanking(NewSlide, Charts.TPChartType.StackedHorizontal, NumAnswers)
                        Else
                            m_oCharts.InsertStackedRanking2008(NewSlide, Charts.TPChartType.StackedHorizontal, NumAnswers)
                        End If

                    Case TPSlideType.PriorityRanking

                        sTestText = ""
                        Dim iNumResponses As Long = 3
                        ' Loops until the count lies between 1 and 10: non-numeric input becomes
                        ' "-1" so the prompt repeats, and an empty reply leaves the loop. From the
                        ' show bar the count comes from NumAnswers on each pass.
                        While Val(sTestText) < 1 OrElse Val(sTestText) > 10
                            If FromShowbar Then
                                sTestText = NumAnswers
                            Else
                                sTestText = TPInputBox.ShowForm("TurningPoint", DISPLAYTEXT.Item("PriRank-HowMany"), "3", False)
                            End If
                            If sTestText <> "" Then
                                If Not IsNumeric(sTestText) Then sTestText = "-1"
                            End If
                            If sTestText = "" Then Exit While
                        End While

                        Try
                            If sTestText <> "" Then
                                If IsNumeric(sTestText) Then
                                    Try
                                        ' Int truncates the parsed value, so "4.7" gives 4; any
                                        ' value that still falls outside 1 to 10 is reset to 3.
                                        iNumResponses = CLng(Int(Val(sTestText)))
                                    Catch ex As Exception
                                        iNumResponses = 3
                                    End Try
                                    If iNumResponses < 1 Or iNumResponses > 10 Then
                                        iNumResponses = 3
                                    End If
                                End If
                                NewSlide.Tags.Add("NumResponses", iNumResponses.ToString)
                                NewSlide.Tags.Add("PriorityRanking", "True")
                                NewSlide.Tags.Add("MultiRespDivisor", "0")
                                NewSlide.Tags.Add("AllowDuplicates", "False")
                                ' ResponseWeight lists the ten PRResponse weights in order,
                                ' comma-separated, for positions 1 to 10.
                                NewSlide.Tags.Add("ResponseWeight", m_oSettings.PresentationSettings.PRResponse1.ToString & "," & m_oSettings.PresentationSettings.PRResponse2.ToString & "," & _
                                                  m_oSettings.PresentationSettings.PRResponse3.ToString & "," & m_oSettings.PresentationSettings.PRResponse4.ToString & "," & _
                                                  m_oSettings.PresentationSettings.PRResponse5.ToString & "," & m_oSettings.PresentationSettings.PRResponse6.ToString & "," & _
                                                  m_oSettings.PresentationSettings.PRResponse7.ToString & "," & m_oSettings.PresentationSettings.PRResponse8.ToString & "," & _
                                                  m_oSettings.PresentationSettings.PRResponse9.ToString & "," & m_oSettings.PresentationSettings.PRResponse10.ToString)

                                CurType = m_oSettings.PresentationSettings.StandardChartType
                                If FromShowbar Then
                                    oQuestion.TextFrame.TextRange.Text = Question
                                    oAnswers.TextFrame.TextRange.Text = Answers
                                Else
                                    oQuestion.TextFrame.TextRange.Text = DISPLAYTEXT.Item("EntQuesTxt")
                                    oAnswers.TextFrame.TextRange.Text = DISPLAYTEXT.Item("EntAnsTxt")
                                End If
                            Else
                                ' An empty reply, or any exception in this block, removes the
                                ' half-built slide, lowers the flag and returns 0 instead of a
                                ' slide index.
                                NewSlide.Delete()
                                _AddingSlide = False
                                Return 0
                            End If
                        Catch ex As Exception
                            NewSlide.Delete()
                            _AddingSlide = False
                            Return 0
                        End Try
                        sTestText = ""

                    Case Else

                        ' ResponsesOnly slides narrow the answers column to 500 at left 36 and tag
                        ' the slide with ResponsesOnly and a "No Value" Values entry.
                        If CurType = TPSlideType.ResponsesOnly Then

                            NewSlide.Tags.Add("ResponsesOnly", "true")
                            oAnswers.Name = "TPAnswers"
                            oAnswers.Left = 36
                            oAnswers.Width = 500
                            oAnswers.Tags.Add("oldNumAnswers", "1")
                            NewSlide.Tags.Add("Values", "No Value")

                        End If

                        oQuestion.TextFrame.TextRange.Text = DISPLAYTEXT.Item("EntQuesTxt")
                        oAnswers.TextFrame.TextRange.Text = DISPLAYTEXT.Item("EntAnsTxt")
                        If CurType = TPSlideType.ResponsesOnly Then
                            Dim oPercentage As PowerPoint.Shape
                            ' The third placeholder of the two-column layout becomes the
                            ' right-aligned, unbulleted TPPercentages column starting at left 540.
                            oPercentage = NewSlide.Shapes(3)
                            oPercentage.Name = "TPPercentages"
                            oPercentage.Left = 540
                            oPercentage.Width = 136
                            oPercentage.TextFrame.TextRange.ParagraphFormat.Alignment = PowerPoint.PpParagraphAlignment.ppAlignRight
                            oPercentage.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PowerPoint.PpBulletType.ppBulletNone
                            oPercentage.TextFrame.TextRange.Text = m_oSettings.PresentationSettings.ChartValueFormat
                            oAnswers.Tags.Add("AnswerText", oAnswers.TextFrame.TextRange.Text)
                            ' Setting CurType to None keeps the chart Select below from inserting
                            ' a chart on a responses-only slide.
                            CurType = TPSlideType.None
                        End If

                End Select

                ' The aliases are single-line copies of the question and of each answer paragraph
                ' joined with DEL1; paragraph endings are CR from version 12 and CRLF below, so
                ' the matching one is stripped.
                If m_oSettings.PresentationSettings.AutoUpdateAliases Then
                    NewSlide.Tags.Add("QuestionAlias", oQuestion.TextFrame.TextRange.Text.Replace(Chr(11), " "))
                    sTestText = ""
                    If Val(PPApp.Version) > 11 Then
                        For Each oTextRange In oAnswers.TextFrame.TextRange.Paragraphs()
                            sTestText = sTestText & m_oSettings.DEL1 & oTextRange.Text.Replace(vbCr, "").Replace(Chr(11), " ")
                        Next
                    Else
                        For Each oTextRange In oAnswers.TextFrame.TextRange.Paragraphs()
                            sTestText = sTestText & m_oSettings.DEL1 & oTextRange.Text.Replace(vbCrLf, "").Replace(Chr(11), " ")
                        Next
                    End If
                    NewSlide.Tags.Add("AnswersAlias", sTestText.Substring(m_oSettings.DEL1.Length))
                End If

                ' A newly added slide carries no ChartLabels tag unless the layout supplies one,
                ' so in practice the presentation setting usually decides.
                Dim bLabelAsBullets As Boolean = False
                If NewSlide.Tags("ChartLabels") <> "" Then
                    If Val(NewSlide.Tags("ChartLabels")) = 1 Then
                        bLabelAsBullets = True
                    End If
                Else
                    If m_oSettings.PresentationSettings.ChartLabels = TPPresentationSettings.TPChartLabels.Bullets Then
                        bLabelAsBullets = True
                    End If
                End If

                If m_oSettings.PresentationSettings.ZeroBased Then
                    NewSlide.Tags.Add("ZeroBased", "True")
                End If
                Select Case CurType

                    Case TPSlideType.StdHorizontal

                        If Not m_oCharts.UseExcelCharts Then
                            If Not bFromParser Then
                                ' With more than seven answer paragraphs, outside the parser, the
                                ' horizontal chart is not built now: the slide and label choice
                                ' are parked in oSlde and bBull and the timer inserts the chart
                                ' after 1500 ms (500 ms below version 12).
                                If oAnswers.TextFrame.TextRange.Paragraphs().Count > 7 Then
                                    If Val(PPApp.Version) > 11 Then
                                        m_oTimer.Interval = 1500
                                    Else
                                        m_oTimer.Interval = 500
                                    End If
                                    oSlde = NewSlide
                                    bBull = bLabelAsBullets
                                    ' bAddedSlide stops the COM release of NewSlide at the end,
                                    ' because the timer still needs the same slide object.
                                    bAddedSlide = True
                                    m_oTimer.Start()
                                Else
                                    m_oCharts.InsertChart(NewSlide, False, Charts.TPChartType.Horizontal, bLabelAsBullets, False, True, True, False)
                                End If
                            Else
                                m_oCharts.InsertChart(NewSlide, False, Charts.TPChartType.Horizontal, bLabelAsBullets, False, True, True, False)
                            End If
                        Else
                            m_oCharts.InsertChart2008(NewSlide, False, Charts.TPChartType.Horizontal, bLabelAsBullets, False, True, True)
                        End If

                    Case TPSlideType.StdVertical

                        If Not m_oCharts.UseExcelCharts Then
                            m_oCharts.InsertChart(NewSlide, False, Charts.TPChartType.Vertical, bLabelAsBullets, False, True, True, False)
                        Else
                            m_oCharts.InsertChart2008(NewSlide, False, Charts.TPChartType.Vertical, bLabelAsBullets, False, True, True)
                        End If

                    Case TPSlideType.StdPie

                        If Not m_oCharts.UseExcelCharts Then
                            m_oCharts.InsertChart(NewSlide, False, Charts.TPChartType.Pie, bLabelAsBullets, False, True, True, False)
                        Else
                            m_oCharts.InsertChart2008(NewSlide, False, Charts.TPChartType.Pie, bLabelAsBullets, False, True, True)
                        End If

                    Case TPSlideType.Std3DPie

                        If Not m_oCharts.UseExcelCharts Then
                            m_oCharts.InsertChart(NewSlide, False, Charts.TPChartType.DisPie, bLabelAsBullets, False, True, True, False)
                        Else
                            m_oCharts.InsertChart2008(NewSlide, False, Charts.TPChartType.DisPie, bLabelAsBullets, False, True, True)
                        End If

                    Case TPSlideType.StdOffset

                        If Not m_oCharts.UseExcelCharts Then
                            m_oCharts.InsertChart(NewSlide, False, Charts.TPChartType.Offset, bLabelAsBullets, False, True, True, False)
                        Else
                            m_oCharts.InsertChart2008(NewSlide, False, Charts.TPChartType.Offset, bLabelAsBullets, False, True, True)
                        End If

                    Case TPSlideType.StdDoughnut

                        If Not m_oCharts.UseExcelCharts Then
                            m_oCharts.InsertChart(NewSlide, False, Charts.TPChartType.Doughnut, bLabelAsBullets, False, True, True, False)
                        Else
                            m_oCharts.InsertChart2008(NewSlide, False, Charts.TPChartType.Doughnut, bLabelAsBullets, False, True, True)
                        End If

                End Select

                ' The answer text, its length, font size and bullet style are recorded after the
                ' chart step; when the chart was deferred, the timer rewrites FontSize once the
                ' chart exists.
                oAnswers.Tags.Add("AnswerText", oAnswers.TextFrame.TextRange.Text)
                oAnswers.Tags.Add("TextLength", oAnswers.TextFrame.TextRange.Text.Length.ToString)
                oAnswers.Tags.Add("FontSize", oAnswers.TextFrame.TextRange.Font.Size.ToString)
                oAnswers.Tags.Add("BulletType", oAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.Style.ToString)
                bQuickEntry = True
                Try
                    If m_oSettings.PresentationSettings.ZeroBased Then
                        NewSlide.Tags.Add("ZeroBased", "True")
                        ' Zero-based slides get explicit bullet characters: code 47 + n for
                        ' paragraph n, so paragraph 1 shows "0" and paragraph 10 shows "9". Any
                        ' failure, such as a missing TPAnswers shape, is ignored.
                        NewSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(1).ParagraphFormat.Bullet.Type = PowerPoint.PpBulletType.ppBulletNumbered
                        NewSlide.Shapes("TPAnswers").TextFrame.TextRange.ParagraphFormat.Bullet.Font.Name = NewSlide.Shapes("TPAnswers").TextFrame.TextRange.Font.Name
                        For iBullet As Integer = 1 To NewSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs().Count
                            NewSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(iBullet).ParagraphFormat.Bullet.Character = 47 + iBullet
                        Next iBullet
                    End If
                Catch ex As Exception
                End Try

        End Select

        ' bQuickEntry is set by the wager, fill-in-the-blank, essay and standard-question paths;
        ' only those get the answer-now, countdown, counter and grid extras that the settings ask
        ' for.
        If bQuickEntry Then

            If m_oSettings.PresentationSettings.ANStyle <> ResponseReminders.AnswerNowStyle.Style_None Then
                m_oResponseReminders.AddAnswerNow(NewSlide, m_oSettings.PresentationSettings.ANStyle)
            End If
            If m_oSettings.PresentationSettings.Countdown Then
                'Add the countdown to the slide
                m_oResponseReminders.AddTranslatedCountdown(NewSlide, -1)
            End If
            If m_oSettings.PresentationSettings.RCStyle <> ResponseReminders.RespCounterStyle.Style_None Then
                m_oResponseReminders.AddResponseCounter(NewSlide, m_oSettings.PresentationSettings.RCStyle)
            End If

            If m_oSettings.PresentationSettings.GridStyle <> ResponseTable.GridStyle.Style_None Then
                Select Case m_oSettings.PresentationSettings.GridStyle
                    Case ResponseTable.GridStyle.Style_Response
                        m_oResponseTable.AddTransRespGrid(NewSlide)
                    Case ResponseTable.GridStyle.Syle_NonResponse
                        m_oResponseTable.AddTransNonResponseGrid(NewSlide)
                End Select
            End If

        End If

        ' Right-to-left alignment is applied last, after every shape has been added.
        Language.RTLAlignSlide(NewSlide)

        _AddingSlide = False

        ' Parser templates leave the view alone; otherwise a running show jumps to the new slide
        ' when called from the show bar, and the editor selects it in all other cases.
        If Not bParserTemplate Then
            If PPApp.SlideShowWindows.Count > 0 And FromShowbar Then
                PPApp.SlideShowWindows(1).View.GotoSlide(NewSlide.SlideIndex)
            Else
                NewSlide.Select()
            End If
        End If

        ' Releases the COM references held in locals; NewSlide is only dropped, not released, when
        ' the timer still holds it.
        ReleaseCOMObjects(oTextRange)
        If bAddedSlide Then
            NewSlide = Nothing
        Else
            ReleaseCOMObjects(NewSlide)
        End If
        ReleaseCOMObjects(oQuestion)
        ReleaseCOMObjects(oAnswers)
        ReleaseCOMObjects(oScores)

        Return iSlideIndex

    End Function

    ''' <summary>
    ''' Drives the deferred chart insertion for long horizontal-chart slides; it is created in the
    ''' constructor and started only by InsertNewSlide.
    ''' </summary>
    Friend WithEvents m_oTimer As Windows.Forms.Timer
    ''' <summary>
    ''' Slide awaiting its deferred chart; written by InsertNewSlide just before the timer starts
    ''' and released by the Tick handler.
    ''' </summary>
    Dim oSlde As PowerPoint.Slide
    ''' <summary>
    ''' Label style for the deferred chart, passed through from InsertNewSlide's bLabelAsBullets.
    ''' </summary>
    Dim bBull As Boolean

    ''' <summary>
    ''' Stops the timer first so it fires only once, inserts the horizontal chart on the parked
    ''' slide, refreshes the answers' FontSize tag and then releases the slide reference.
    ''' </summary>
    Public Sub m_oTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_oTimer.Tick

        m_oTimer.Stop()
        m_oCharts.InsertChart(oSlde, False, Charts.TPChartType.Horizontal, bBull, False, True, True, False)
        Try
            oSlde.Shapes("TPAnswers").Tags.Add("FontSize", oSlde.Shapes("TPAnswers").TextFrame.TextRange.Font.Size.ToString)
        Catch ex As Exception
        End Try
        ReleaseCOMObjects(oSlde)

    End Sub

    ''' <summary>
    ''' Turns an existing slide into a standard question slide: adjusts the layout, adopts or
    ''' creates title and body placeholders as TPQuestion and TPAnswers, adds tags that are missing,
    ''' and returns False when a missing placeholder cannot be added, in which case nothing further
    ''' is changed.
    ''' </summary>
    Public Function ConvertPowerPointSlide(ByRef CurSlide As PowerPoint.Slide, Optional ByVal IsResponsesOnly As Boolean = False) As Boolean

        Dim oShape As PowerPoint.Shape
        Dim oNewQuestion As PowerPoint.Shape
        Dim oNewAnswers As PowerPoint.Shape
        Dim oParagraphFormat As PowerPoint.ParagraphFormat
        Dim sTestText As String
        Dim sNewGUID As String
        Dim oTextRange As PowerPoint.TextRange
        Dim oPercentageShape As PowerPoint.Shape

        ConvertPowerPointSlide = True
        oNewQuestion = Nothing
        oNewAnswers = Nothing
        oShape = Nothing

        ' Version numbers above 12 and older ones differ in the target layout (object versus
        ' text), in also converting two-column slides, and in accepting object placeholders as the
        ' answers shape.
        If Val(PPApp.Version) > 11 Then
            If IsResponsesOnly Then
                CurSlide.Layout = PowerPoint.PpSlideLayout.ppLayoutTwoColumnText
            ElseIf CurSlide.Layout = PowerPoint.PpSlideLayout.ppLayoutBlank Or CurSlide.Layout = PowerPoint.PpSlideLayout.ppLayoutTitleOnly OrElse CurSlide.Layout = PowerPoint.PpSlideLayout.ppLayoutTwoColumnText Then
                CurSlide.Layout = PowerPoint.PpSlideLayout.ppLayoutObject
            End If
            ' Takes the first title-type placeholder as the question and the first body-type
            ' placeholder as the answers; later matches are ignored.
            For Each oShape In CurSlide.Shapes.Placeholders()
                Select Case oShape.PlaceholderFormat.Type
                    Case PowerPoint.PpPlaceholderType.ppPlaceholderTitle, PowerPoint.PpPlaceholderType.ppPlaceholderCenterTitle, PowerPoint.PpPlaceholderType.ppPlaceholderVerticalTitle
                        If oNewQuestion Is Nothing Then oNewQuestion = oShape
                    Case PowerPoint.PpPlaceholderType.ppPlaceholderBody, PowerPoint.PpPlaceholderType.ppPlaceholderSubtitle, PowerPoint.PpPlaceholderType.ppPlaceholderVerticalBody, PowerPoint.PpPlaceholderType.ppPlaceholderObject
                        If oNewAnswers Is Nothing Then oNewAnswers = oShape
                End Select
            Next
            ' Missing placeholders are added; if AddPlaceholder throws, for example when the
            ' layout has no slot of that type, the result becomes False.
            Try
                If oNewQuestion Is Nothing Then
                    oNewQuestion = CurSlide.Shapes.AddPlaceholder(PowerPoint.PpPlaceholderType.ppPlaceholderTitle)
                End If
                If oNewAnswers Is Nothing Then
                    oNewAnswers = CurSlide.Shapes.AddPlaceholder(PowerPoint.PpPlaceholderType.ppPlaceholderBody)
                End If
            Catch ex As Exception
                ConvertPowerPointSlide = False
            End Try
        Else
            If IsResponsesOnly Then
                CurSlide.Layout = PowerPoint.PpSlideLayout.ppLayoutTwoColumnText
            ElseIf CurSlide.Layout = PowerPoint.PpSlideLayout.ppLayoutBlank Or CurSlide.Layout = PowerPoint.PpSlideLayout.ppLayoutTitleOnly Then
                CurSlide.Layout = PowerPoint.PpSlideLayout.ppLayoutText
            End If
            For Each oShape In CurSlide.Shapes.Placeholders()
                Select Case oShape.PlaceholderFormat.Type
                    Case PowerPoint.PpPlaceholderType.ppPlaceholderTitle, PowerPoint.PpPlaceholderType.ppPlaceholderCenterTitle, PowerPoint.PpPlaceholderType.ppPlaceholderVerticalTitle
                        If oNewQuestion Is Nothing Then oNewQuestion = oShape
                    Case PowerPoint.PpPlaceholderType.ppPlaceholderBody, PowerPoint.PpPlaceholderType.ppPlaceholderSubtitle, PowerPoint.PpPlaceholderType.ppPlaceholderVerticalBody
                        If oNewAnswers Is Nothing Then oNewAnswers = oShape
                End Select
            Next
            Try
                If oNewQuestion Is Nothing Then
                    oNewQuestion = CurSlide.Shapes.AddPlaceholder(PowerPoint.PpPlaceholderType.ppPlaceholderTitle)
                End If
                If oNewAnswers Is Nothing Then
                    oNewAnswers = CurSlide.Shapes.AddPlaceholder(PowerPoint.PpPlaceholderType.ppPlaceholderBody)
                End If
            Catch ex As Exception
                ConvertPowerPointSlide = False
            End Try
        End If

        If ConvertPowerPointSlide Then

            oNewQuestion.Name = "TPQuestion"
            oNewAnswers.Name = "TPAnswers"
            ' Empty placeholders receive the localized prompt texts so the slide shows something
            ' to edit.
            If oNewQuestion.TextFrame.TextRange.Text = "" Then
                oNewQuestion.TextFrame.TextRange.Text = DISPLAYTEXT.Item("EntQuesTxt")
            End If
            If oNewAnswers.TextFrame.TextRange.Text = "" Then
                oNewAnswers.TextFrame.TextRange.Text = DISPLAYTEXT.Item("EntAnsTxt")
            End If

            Dim oGUID As System.Guid = System.Guid.NewGuid
            sNewGUID = oGUID.ToString.ToUpper.Replace("-", "")

            ' A new GUID is written every time, so converting a slide again replaces its SlideGUID
            ' and SlideID.
            CurSlide.Tags.Add("SlideGUID", sNewGUID)
            CurSlide.Tags.Add("SlideID", sNewGUID)
            CurSlide.Tags.Add("SlideOrder", "1")
            CurSlide.Tags.Add("SlideType", "Q")
            ' These tags are written only when absent, so scoring and zero-based settings already
            ' on the slide are kept.
            If CurSlide.Tags("Demographic") = "" Then CurSlide.Tags.Add("Demographic", "False")
            If CurSlide.Tags("SpeedScoring") = "" Then CurSlide.Tags.Add("SpeedScoring", "False")
            If CurSlide.Tags("CorrectPointValue") = "" Then
                CurSlide.Tags.Add("CorrectPointValue", m_oSettings.PresentationSettings.CorrectPointValue)
            End If
            If CurSlide.Tags("IncorrectPointValue") = "" Then
                CurSlide.Tags.Add("IncorrectPointValue", m_oSettings.PresentationSettings.IncorrectPointValue)
            End If
            If CurSlide.Tags("ZeroBased") = "" Then
                CurSlide.Tags.Add("ZeroBased", m_oSettings.PresentationSettings.ZeroBased.ToString)
            End If

            ' Responses-only conversion narrows the answers to 500 wide at 36, sets 28-point text
            ' with single line spacing and 0.2 lines before each paragraph, and turns the third
            ' shape into the TPPercentages column.
            If IsResponsesOnly Then
                CurSlide.Tags.Add("ResponsesOnly", "True")

                oNewAnswers.Left = 36
                oNewAnswers.Width = 500
                oParagraphFormat = oNewAnswers.TextFrame.TextRange.ParagraphFormat
                oNewAnswers.TextFrame.TextRange.Font.Size = 28
                ' From version 12 on, the answers text is also set to shrink to fit its shape.
                If Val(PPApp.Version) > 11 Then oNewAnswers.TextFrame2.AutoSize = Microsoft.Office.Core.MsoAutoSize.msoAutoSizeTextToFitShape
                With oParagraphFormat
                    .LineRuleWithin = Office.MsoTriState.msoTrue
                    .SpaceWithin = 1
                    .LineRuleBefore = Office.MsoTriState.msoTrue
                    .SpaceBefore = 0.2
                    .LineRuleAfter = Office.MsoTriState.msoFalse
                    .SpaceAfter = 0
                End With
                oParagraphFormat = Nothing

                ' Assumes the two-column layout set above placed a third shape on the slide at
                ' index 3.
                oPercentageShape = CurSlide.Shapes(3)
                oPercentageShape.Name = "TPPercentages"
                oPercentageShape.Left = 540
                oPercentageShape.Width = 136
                oPercentageShape.TextFrame.TextRange.ParagraphFormat.Alignment = PowerPoint.PpParagraphAlignment.ppAlignRight
                oPercentageShape.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PowerPoint.PpBulletType.ppBulletNone
                oPercentageShape.TextFrame.TextRange.Text = m_oSettings.PresentationSettings.ChartValueFormat
                oNewAnswers.Tags.Add("AnswerText", oNewAnswers.TextFrame.TextRange.Text)
                ' The percentage column is refreshed once its shape is named and its format text
                ' placed.
                UpdatePercentageText(CurSlide, False)

            End If

            oNewAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PowerPoint.PpBulletType.ppBulletNumbered
            oNewAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.StartValue = 1

            ' Zero-based slides get their bullets from UpdateZeroBasedBullets; all others take the
            ' bullet style from settings.
            If LCase(CurSlide.Tags("zerobased")) = "true" Then
                UpdateZeroBasedBullets(CurSlide)
            Else
                oNewAnswers.TextFrame.TextRange.ParagraphFormat.Bullet.Style = m_oSettings.PresentationSettings.AnswerBulletType
            End If

            ' Builds the same single-line question and answer aliases as InsertNewSlide, joined
            ' with DEL1.
            If m_oSettings.PresentationSettings.AutoUpdateAliases Then
                CurSlide.Tags.Add("QuestionAlias", oNewQuestion.TextFrame.TextRange.Text.Replace(Chr(11), " "))
                sTestText = ""
                If Val(PPApp.Version) > 11 Then
                    For Each oTextRange In oNewAnswers.TextFrame.TextRange.Paragraphs()
                        sTestText = sTestText & m_oSettings.DEL1 & oTextRange.Text.Replace(vbCr, "").Replace(Chr(11), " ")
                    Next
                Else
                    For Each oTextRange In oNewAnswers.TextFrame.TextRange.Paragraphs()
                        sTestText = sTestText & m_oSettings.DEL1 & oTextRange.Text.Replace(vbCrLf, "").Replace(Chr(11), " ")
                    Next
                End If
                CurSlide.Tags.Add("AnswersAlias", sTestText.Substring(m_oSettings.DEL1.Length))
            End If

        End If

        ReleaseCOMObjects(oShape)
        ReleaseCOMObjects(oNewQuestion)
        ReleaseCOMObjects(oNewAnswers)
        ReleaseCOMObjects(oTextRange)

    End Function

    ''' <summary>
    ''' Asks for a word or phrase, hides the letters at odd positions to form the question, and
    ''' builds a four-answer slide where one answer is the hidden letters in random order and three
    ''' are random letter sets of the same vowel and consonant mix.
    ''' </summary>
    Public Sub InsertWordScramble()

        Dim sValue, sAnswer, sScramble, sOption As String
        Dim j, iCorrect, iNumVowels, iNumConsonants As Integer
        Dim bGood As Boolean
        Dim sAnswers As String()

        sValue = TPInputBox.ShowForm("TurningPoint", DISPLAYTEXT.Item("Slides-WScrambleInputTxt"), "", False)

        Try
            ' Input of two characters or fewer, or a failed read of the reply, produces no slide.
            If sValue.Length > 2 Then
                Randomize()
                sAnswers = New String(3) {}
                Try
                    ' Even positions stay visible in upper case; odd positions are shown as "_"
                    ' when they are letters and collected into the answer. "planet" gives the
                    ' pattern "P_A_E_" and the answer "LNT", with three consonants and no vowels.
                    For i As Integer = 0 To sValue.Length - 1
                        If i Mod 2 = 0 Then
                            sScramble = (sScramble + sValue.Substring(i, 1).ToUpper)
                        Else
                            ' Characters at odd positions that are not letters, such as spaces,
                            ' stay visible instead of becoming blanks.
                            If Not Char.IsLetter(sValue.Chars(i)) Then
                                sScramble = sScramble + sValue.Substring(i, 1).ToUpper
                            Else
                                sScramble = (sScramble & "_")
                                sAnswer = (sAnswer + sValue.Substring(i, 1).ToUpper)
                                If VOWELS.IndexOf(sValue.Substring(i, 1).ToUpper) <> -1 Then
                                    iNumVowels += 1
                                Else
                                    iNumConsonants += 1
                                End If
                            End If
                        End If
                    Next

                    ' Picks which of the four answer positions, 1 to 4, holds the correct answer.
                    iCorrect = CInt(Int(4 * Rnd()) + 1)
                    sValue = ""
                    ' The unshuffled answer is kept in slot 0 so decoys can be compared with it.
                    sAnswers(0) = sAnswer
                    ' The shuffled, space-separated form is what appears on the slide, e.g. "T L
                    ' N" for "LNT".
                    sAnswer = ChangeOrder(sAnswer)
                    j = 1
                    Dim k As Integer
                    ' Keeps drawing candidates until three decoys are accepted, with j counting
                    ' the next decoy slot.
                    While j < 4
                        sOption = ""
                        ' Each candidate has as many random vowels and consonants as the answer,
                        ' so it has the same length.
                        For k = 1 To iNumVowels
                            sOption = sOption & VOWELS.Substring(CInt(Int(VOWELS.Length * Rnd())), 1)
                        Next
                        For k = 1 To iNumConsonants
                            sOption = sOption & CONSONANTS.Substring(CInt(Int(CONSONANTS.Length * Rnd())), 1)
                        Next
                        ' The suffix loop succeeds at once unless the whole candidate occurs
                        ' inside an earlier string, and every suffix of a contained string is
                        ' contained too; with equal lengths this means a candidate is rejected
                        ' only when it equals the answer or an earlier decoy.
                        For k = 0 To j - 1
                            bGood = False
                            For l As Integer = 0 To sOption.Length - 1
                                If sAnswers(k).IndexOf(sOption.Substring(l)) = -1 Then
                                    bGood = True
                                    Exit For
                                End If
                            Next
                            If Not bGood Then Exit For
                        Next
                        If bGood Then
                            ' The slot is filled before the shuffle check, so a candidate rejected
                            ' at the next step is simply overwritten on the next pass.
                            sAnswers(j) = (sOption)
                            sOption = Me.ChangeOrder(sOption)
                            ' The shuffled candidate must also differ from the shuffled answer and
                            ' not already appear in the answer list built so far.
                            If Not sOption = sAnswer And sValue.IndexOf(sOption) = -1 Then
                                ' The correct answer goes in just before decoy number iCorrect;
                                ' with iCorrect 2 the order is decoy 1, answer, decoy 2, decoy 3.
                                If j = iCorrect Then sValue = sValue + vbCrLf + sAnswer
                                sValue = sValue + vbCrLf + sOption
                                j += 1
                            End If
                        End If
                    End While
                    ' Position 4 is never reached inside the loop, so the answer is appended after
                    ' the last decoy.
                    If iCorrect = 4 Then sValue = sValue + vbCrLf + sAnswer

                    ' Substring(2) removes the leading CRLF; the pattern becomes the question and
                    ' iCorrect the correct answer position.
                    Me.InsertNewSlide(TPSlideType.WordScramble, 4, , sScramble, sValue.Substring(2), iCorrect)

                Catch ex As Exception
                    Console.WriteLine(ex.ToString)
                End Try

            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Returns the characters of Value in random order separated by single spaces, e.g. "LNT"
    ''' becomes something like "N T L". Value must be non-empty, since the final Substring needs at
    ''' least one appended character.
    ''' </summary>
    Private Function ChangeOrder(ByVal Value As String) As String

        Dim i As Integer
        Dim sReturnValue As String

        Randomize()
        Try
            While Value.Length > 0
                ' Picks a random remaining position 0 to Length-1, appends that character after a
                ' space and removes it, so each character is used exactly once.
                i = CInt(Int(Value.Length * Rnd()))
                sReturnValue = sReturnValue + " " + Value.Substring(i, 1)
                Value = Value.Remove(i, 1)
            End While
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        End Try

        Return sReturnValue.Substring(1)

    End Function

    ''' <summary>
    ''' Builds an analogy question "a : b :: c : " from a random entry of m_aAnalogies, with field 3
    ''' as the correct answer and fields 4 to 6 as decoys placed around it at a random position.
    ''' </summary>
    Public Sub InsertAnalogy()
        Dim sValue As String
        Dim sAnswers As String()
        Dim iCorrect As Integer
        Dim i As Integer

        Randomize()
        Try
            ' Index 0 to Count-1 chosen by Rnd; the entry is split on commas.
            sAnswers = Split(CStr(Me.m_aAnalogies(CInt(Int(Me.m_aAnalogies.Count * Rnd())))), ",")
            ' Only entries with exactly seven fields (upper bound 6) produce a slide; others do
            ' nothing.
            If UBound(sAnswers) = 6 Then
                iCorrect = CInt(Int(4 * Rnd()) + 1)
                ' The correct field is inserted before decoy i when i - 3 equals iCorrect; with
                ' iCorrect 3 the order is fields 4, 5, 3, 6.
                For i = 4 To 6
                    If i - 3 = iCorrect Then
                        sValue = sValue & vbCrLf & sAnswers(3)
                    End If
                    sValue = sValue & vbCrLf & sAnswers(i)
                Next i
                If iCorrect = 4 Then
                    sValue = sValue & vbCrLf & sAnswers(3)
                End If
                ' Substring(2) drops the leading CRLF before the four lines are handed to
                ' InsertNewSlide.
                Me.InsertNewSlide(TPSlideType.Analogy, 4, , sAnswers(0) + " : " + sAnswers(1) + " :: " + sAnswers(2) + " : ", sValue.Substring(2), iCorrect)
            End If
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the localized lists used by the generated slide types and creates the timer; because
    ''' m_oTimer is declared WithEvents, assigning it here connects the Tick handler.
    ''' </summary>
    Public Sub New()

        ' Exactly ten generic choices, which caps GenSlide at ten answers.
        m_sGenericChoices = {DISPLAYTEXT.Item("Choice1"), DISPLAYTEXT.Item("Choice2"), _
                            DISPLAYTEXT.Item("Choice3"), DISPLAYTEXT.Item("Choice4"), _
                            DISPLAYTEXT.Item("Choice5"), DISPLAYTEXT.Item("Choice6"), _
                            DISPLAYTEXT.Item("Choice7"), DISPLAYTEXT.Item("Choice8"), _
                            DISPLAYTEXT.Item("Choice9"), DISPLAYTEXT.Item("Choice10")}

        _AddingSlide = False

        m_iTextLayouts = {2, 6, 10, 26, 18, 14, 19, 5, 9, 17, 13, 21, 20, 3, 22, 23, 25, 27, 28}

        m_oTimer = New Windows.Forms.Timer

        m_aAnalogies = New ArrayList
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy1"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy2"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy3"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy4"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy5"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy6"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy7"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy8"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy9"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy10"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy11"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy12"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy13"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy14"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy15"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy16"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy17"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy18"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy19"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy20"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy21"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy22"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy23"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy24"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy25"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy26"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy27"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy28"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy29"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy30"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy31"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy32"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy33"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy34"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy35"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy36"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy37"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy38"))
        m_aAnalogies.Add(DISPLAYTEXT.Item("Analogy39"))

    End Sub

    ''' <summary>
    ''' Returns 26 answer labels in the bullet style of the slide's TPAnswers shape when fromSlide
    ''' is set and that shape exists, otherwise in the style from settings; an unrecognised style
    ''' gives an empty array.
    ''' </summary>
    Public Function GetBullets(Optional ByVal fromSlide As Boolean = False, Optional ByRef CurSlide As PowerPoint.Slide = Nothing) As String()

        Dim TestNum As Integer
        Dim bFoundAnswers As Boolean

        ' Without a slide, or when no shape is named TPAnswers, the method falls back to the
        ' settings style.
        If CurSlide Is Nothing Then
            fromSlide = False
        Else
            If fromSlide Then
                TestNum = 0
                bFoundAnswers = False
                For TestNum = 1 To CurSlide.Shapes.Count
                    If CurSlide.Shapes.Item(TestNum).Name = "TPAnswers" Then
                        'use answers shape to gather bullets
                        bFoundAnswers = True
                        Exit For
                    End If
                Next
                fromSlide = bFoundAnswers
            End If
        End If

        If fromSlide Then
            Dim sBullets As String()
            ' If reading the style throws, a message box shows the exception and the function
            ' returns Nothing, since no value is assigned on that path.
            Try
                Select Case CurSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.ParagraphFormat.Bullet.Style
                    Case PowerPoint.PpNumberedBulletStyle.ppBulletAlphaLCParenRight
                        sBullets = {"a)", "b)", "c)", "d)", "e)", "f)", "g)", "h)", "i)", _
                                   "j)", "k)", "l)", "m)", "n)", "o)", "p)", "q)", "r)", _
                                   "s)", "t)", "u)", "v)", "w)", "x)", "y)", "z)"}
                        GetBullets = sBullets
                    Case PowerPoint.PpNumberedBulletStyle.ppBulletAlphaLCPeriod
                        sBullets = {"a.", "b.", "c.", "d.", "e.", "f.", "g.", "h.", "i.", _
                                   "j.", "k.", "l.", "m.", "n.", "o.", "p.", "q.", "r.", _
                                   "s.", "t.", "u.", "v.", "w.", "x.", "y.", "z."}
                        GetBullets = sBullets
                    Case PowerPoint.PpNumberedBulletStyle.ppBulletAlphaUCPeriod
                        sBullets = {"A.", "B.", "C.", "D.", "E.", "F.", "G.", "H.", "I.", _
                                   "J.", "K.", "L.", "M.", "N.", "O.", "P.", "Q.", "R.", _
                                   "S.", "T.", "U.", "V.", "W.", "X.", "Y.", "Z."}
                        GetBullets = sBullets
                    Case PowerPoint.PpNumberedBulletStyle.ppBulletArabicParenRight
                        sBullets = {"1)", "2)", "3)", "4)", "5)", "6)", "7)", "8)", "9)", "10)", _
                                   "11)", "12)", "13)", "14)", "15)", "16)", "17)", "18)", _
                                   "19)", "20)", "21)", "22)", "23)", "24)", "25)", "26)"}
                        GetBullets = sBullets
                    Case PowerPoint.PpNumberedBulletStyle.ppBulletArabicPeriod
                        sBullets = {"1.", "2.", "3.", "4.", "5.", "6.", "7.", "8.", "9.", "10.", _
                                   "11.", "12.", "13.", "14.", "15.", "16.", "17.", "18.", _
                                   "19.", "20.", "21.", "22.", "23.", "24.", "25.", "26."}
                        GetBullets = sBullets
                    Case PowerPoint.PpNumberedBulletStyle.ppBulletRomanLCPeriod
                        sBullets = {"i.", "ii.", "iii.", "iv.", "v.", "vi.", "vii.", "viii.", "ix.", "x.", _
                                   "xi.", "xii.", "xiii.", "xiv.", "xv.", "xvi.", "xvii.", "xviii.", _
                                   "xix.", "xx.", "xxi.", "xxii.", "xxiii.", "xxiv.", "xxv.", "xxvi."}
                        GetBullets = sBullets
                    Case PowerPoint.PpNumberedBulletStyle.ppBulletRomanUCPeriod
                        sBullets = {"I.", "II.", "III.", "IV.", "V.", "VI.", "VII.", "VIII.", "IX.", "X.", _
                                   "XI.", "XII.", "XIII.", "XIV.", "XV.", "XVI.", "XVII.", "XVIII.", _
                                   "XIX.", "XX.", "XXI.", "XXII.", "XXIII.", "XXIV.", "XXV.", "XXVI."}
                        GetBullets = sBullets
                    Case Else
                        GetBullets = (New String() {})
                End Select
            Catch ex As Exception
                TPMessageBox(ex.ToString, "TurningPoint", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information, Windows.Forms.MessageBoxDefaultButton.Button1)
            End Try
        Else
            'use settings
            Select Case m_oSettings.PresentationSettings.AnswerBulletType
                Case TPPresentationSettings.TPAnswerBulletType.AlphaLCaseParenth
                    Dim sBullets As String() = {"a)", "b)", "c)", "d)", "e)", "f)", "g)", "h)", "i)", _
                               "j)", "k)", "l)", "m)", "n)", "o)", "p)", "q)", "r)", _
                               "s)", "t)", "u)", "v)", "w)", "x)", "y)", "z)"}
                    GetBullets = sBullets
                Case TPPresentationSettings.TPAnswerBulletType.AlphaLCasePeriod
                    Dim sBullets As String() = {"a.", "b.", "c.", "d.", "e.", "f.", "g.", "h.", "i.", _
                               "j.", "k.", "l.", "m.", "n.", "o.", "p.", "q.", "r.", _
                               "s.", "t.", "u.", "v.", "w.", "x.", "y.", "z."}
                    GetBullets = sBullets
                Case TPPresentationSettings.TPAnswerBulletType.AlphaUCasePeriod
                    Dim sBullets As String() = {"A.", "B.", "C.", "D.", "E.", "F.", "G.", "H.", "I.", _
                               "J.", "K.", "L.", "M.", "N.", "O.", "P.", "Q.", "R.", _
                               "S.", "T.", "U.", "V.", "W.", "X.", "Y.", "Z."}
                    GetBullets = sBullets
                Case TPPresentationSettings.TPAnswerBulletType.DecParenth
                    Dim sBullets As String() = {"1)", "2)", "3)", "4)", "5)", "6)", "7)", "8)", "9)", "10)", _
                               "11)", "12)", "13)", "14)", "15)", "16)", "17)", "18)", _
                               "19)", "20)", "21)", "22)", "23)", "24)", "25)", "26)"}
                    GetBullets = sBullets
                Case TPPresentationSettings.TPAnswerBulletType.DecPeriod
                    Dim sBullets As String() = {"1.", "2.", "3.", "4.", "5.", "6.", "7.", "8.", "9.", "10.", _
                               "11.", "12.", "13.", "14.", "15.", "16.", "17.", "18.", _
                               "19.", "20.", "21.", "22.", "23.", "24.", "25.", "26."}
                    GetBullets = sBullets
                Case TPPresentationSettings.TPAnswerBulletType.RomanLCasePeriod
                    Dim sBullets As String() = {"i.", "ii.", "iii.", "iv.", "v.", "vi.", "vii.", "viii.", "ix.", "x.", _
                               "xi.", "xii.", "xiii.", "xiv.", "xv.", "xvi.", "xvii.", "xviii.", _
                               "xix.", "xx.", "xxi.", "xxii.", "xxiii.", "xxiv.", "xxv.", "xxvi."}
                    GetBullets = sBullets
                Case TPPresentationSettings.TPAnswerBulletType.RomanUCasePeriod
                    Dim sBullets As String() = {"I.", "II.", "III.", "IV.", "V.", "VI.", "VII.", "VIII.", "IX.", "X.", _
                               "XI.", "XII.", "XIII.", "XIV.", "XV.", "XVI.", "XVII.", "XVIII.", _
                               "XIX.", "XX.", "XXI.", "XXII.", "XXIII.", "XXIV.", "XXV.", "XXVI."}
                    GetBullets = sBullets
                Case Else
                    GetBullets = (New String() {})
            End Select
        End If

    End Function

    ''' <summary>
    ''' Selects every shape on CurSlide that could serve as a picture choice: object and bitmap
    ''' placeholders, equation OLE objects, autoshapes, freeforms, pictures and text effects, except
    ''' shapes with a numeric ShapeType tag from 1 to 7.
    ''' </summary>
    Public Sub SelectPictureObjects(ByRef CurSlide As PowerPoint.Slide)

        Dim bSelect As Boolean = False
        Dim iCount As Integer = 0
        Dim i As Integer
        Dim oShapeIndexes() As Integer

        For i = 1 To CurSlide.Shapes.Count

            bSelect = False
            Select Case CurSlide.Shapes(i).Type
                Case Office.MsoShapeType.msoPlaceholder
                    Select Case CurSlide.Shapes(i).PlaceholderFormat.Type
                        Case PowerPoint.PpPlaceholderType.ppPlaceholderObject, PowerPoint.PpPlaceholderType.ppPlaceholderBitmap
                            bSelect = True
                    End Select
                Case Office.MsoShapeType.msoEmbeddedOLEObject
                    ' InStr returns the match position, and any non-zero position counts as True.
                    If InStr(CurSlide.Shapes(i).OLEFormat.ProgID, "Equation") Then
                        bSelect = True
                    End If
                Case Office.MsoShapeType.msoAutoShape, Office.MsoShapeType.msoFreeform, Office.MsoShapeType.msoPicture, _
                    Office.MsoShapeType.msoTextEffect
                    bSelect = True
            End Select
            ' Runs after the type test so the tag check can veto a shape that the type would
            ' otherwise select.
            If IsNumeric(CurSlide.Shapes(i).Tags("ShapeType")) Then
                If Val(CurSlide.Shapes(i).Tags("ShapeType")) >= 1 And Val(CurSlide.Shapes(i).Tags("ShapeType")) <= 7 Then
                    bSelect = False
                End If
            End If
            If bSelect Then
                ' ReDim Preserve grows the index array one slot at a time, so it ends with exactly
                ' iCount entries for Shapes.Range.
                ReDim Preserve oShapeIndexes(iCount)
                oShapeIndexes(iCount) = i
                iCount += 1
            End If

        Next i

        ' With no matching shapes nothing is selected and the current selection is left as it was.
        If iCount > 0 Then
            CurSlide.Shapes.Range(oShapeIndexes).Select()
        End If

    End Sub

    ''' <summary>
    ''' Turns each eligible selected shape into a picture choice: it is renamed PSPic n and grouped
    ''' with a label textbox PSText n and a curved arrow PSArrow n as "Picture Choice n", up to ten
    ''' choices per slide. The TPAnswers paragraphs are then matched to the number of choices,
    ''' hidden, and the slide tagged PictureSlide.
    ''' </summary>
    Public Sub MakePictureSlide(ByRef CurSlide As PowerPoint.Slide)

        Dim i, j As Integer
        Dim sTemp As String
        Dim oShape As PowerPoint.Shape
        Dim oShapes As PowerPoint.ShapeRange
        Dim oNewShape As PowerPoint.Shape
        Dim oNewGroup As PowerPoint.Shape
        Dim oNewArrow As PowerPoint.Shape
        Dim iSelections As Integer
        Dim oTextRange As PowerPoint.TextRange
        Dim sBullets() As String

        Try
            ' Without a shape selection in the active window there is nothing to convert, so the
            ' method returns at once.
            iSelections = PPApp.ActiveWindow.Selection.ShapeRange.Count
        Catch ex As Exception
            Exit Sub
        End Try

        ' DoEvents lets the wait cursor appear before the slow COM work starts.
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        Windows.Forms.Application.DoEvents()

        ' Zero-based slides label choices with the digits 0 to 9, which is one reason the number
        ' of choices is capped at ten.
        If CurSlide.Tags("ZeroBased") = "True" Then
            sBullets = {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9"}
        Else
            sBullets = GetBullets(False)
        End If

        j = 0
        Dim iShapes As Integer
        Dim sName As String

        ' On a slide that already has picture choices, j starts at their count, so with three
        ' existing groups the first new choice becomes number 4.
        If CurSlide.Tags("PictureSlide") = "True" Then
            For i = 1 To CurSlide.Shapes.Count
                sName = CurSlide.Shapes(i).Name
                If InStr(sName, "Picture Choice") Then
                    j += 1
                End If
            Next
        End If
        For Each oShape In PPApp.ActiveWindow.Selection.ShapeRange
            'These shapes shouldn't be turned into "pictures"
            If ((TPSHAPENAMES.IndexOf(oShape.Name) <> -1) Or (oShape.Tags("IsRespTable") = "True")) OrElse _
                oShape.Name.ToUpper = "TPCHART" OrElse oShape.Name.ToUpper = "COUNTDOWNNEW" OrElse _
                oShape.Name.ToUpper = "RESPONSEGRID" OrElse oShape.Name.ToUpper = "NONRESPONSEGRID" OrElse _
                oShape.Name.Substring(0, oShape.Name.Length - 1).ToUpper = "STATOBJECT" _
                    OrElse (oShape.Name.IndexOf("Picture Choice") <> -1) Then
                ' iShapes is 0 for reserved or already-grouped shapes and 1 for shapes to convert.
                iShapes = 0
            Else
                iShapes = 1
            End If
            ' `j < 10` becomes -1 or 0 as an integer, and 1 And -1 is 1, so this works as a
            ' logical test that the shape is eligible and fewer than ten choices exist.
            If iShapes And j < 10 Then
                j += 1
                Try
                    ' The rename is wrapped because setting a name can fail, and the grouping
                    ' below finds the picture by this name.
                    oShape.Name = "PSPic" & j
                Catch ex As Exception
                End Try
                ' The label box starts off the slide at (-1000, -1000) and is moved next to the
                ' picture once its text and size are known.
                oNewShape = CurSlide.Shapes.AddTextbox(Office.MsoTextOrientation.msoTextOrientationHorizontal, -1000, -1000, 50, 30)
                oNewShape.Name = "PSText" & j
                oNewShape.TextFrame.TextRange.ParagraphFormat.Bullet.Type = PowerPoint.PpBulletType.ppBulletNone
                oNewShape.TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeNone
                ' Choice j uses label j - 1 from the zero-based array, so the first choice gets
                ' "a)" or "0" depending on the style.
                oNewShape.TextFrame.TextRange.Text = sBullets(j - 1)
                ' Roman-numeral labels use 18-point text; all other styles use 24.
                If m_oSettings.PresentationSettings.AnswerBulletType = TPPresentationSettings.TPAnswerBulletType.RomanLCasePeriod Or _
                    m_oSettings.PresentationSettings.AnswerBulletType = TPPresentationSettings.TPAnswerBulletType.RomanUCasePeriod Then
                    oNewShape.TextFrame.TextRange.Font.Size = 18
                Else
                    oNewShape.TextFrame.TextRange.Font.Size = 24
                End If
                oNewShape.TextFrame.TextRange.Paragraphs(1, 1).ParagraphFormat.Alignment = PowerPoint.PpParagraphAlignment.ppAlignLeft
                ' The label sits directly above the picture's top-left corner, and the arrow goes
                ' 20 below the label's top and 15 to its left.
                oNewShape.Top = oShape.Top - oNewShape.Height
                oNewShape.Left = oShape.Left
                oNewArrow = CurSlide.Shapes.AddShape(Office.MsoAutoShapeType.msoShapeCurvedRightArrow, -100, 100, 15, 40)
                oNewArrow.Name = "PSArrow" & j
                oNewArrow.Top = oNewShape.Top + 20
                oNewArrow.Left = oNewShape.Left - 15
                ' The three parts are gathered by the names just given and grouped, then brought
                ' to the front so the choice is not hidden behind other shapes.
                oShapes = CurSlide.Shapes.Range(New String() {"PSPic" & j, "PSText" & j, "PSArrow" & j})
                oNewGroup = oShapes.Group
                oNewGroup.Name = "Picture Choice " & j
                oNewGroup.ZOrder(Office.MsoZOrderCmd.msoBringToFront)
            End If
            oNewShape = Nothing
            oNewArrow = Nothing
        Next


        ' When no shape was converted and no earlier choices exist, the answers are left
        ' untouched.
        If j = 0 Then
            Exit Sub
        End If
        oTextRange = CurSlide.Shapes("TPAnswers").TextFrame.TextRange
        ' A lone paragraph holding the default prompt text is removed so it is not counted as an
        ' answer.
        If oTextRange.Paragraphs(-1, -1).Count = 1 And oTextRange.Paragraphs(1, -1).Text = DISPLAYTEXT.Item("EntAnsTxt") Then
            oTextRange.Paragraphs(1, -1).Delete()
        End If
        ' Extra answer paragraphs are trimmed: with six paragraphs and four choices, paragraphs 5
        ' and 6 are deleted.
        If oTextRange.Paragraphs(-1, -1).Count > j Then
            oTextRange.Paragraphs(j + 1, oTextRange.Paragraphs(-1, -1).Count - j).Delete()
        ElseIf oTextRange.Paragraphs(-1, -1).Count < j Then
            sTemp = ""
            For i = oTextRange.Paragraphs(-1, -1).Count + 1 To j
                If CurSlide.Tags("ZeroBased") = "True" Then
                    sTemp = sTemp & vbCrLf & DISPLAYTEXT.Item("Slides-PicChoice") & " " & (i - 1).ToString
                Else
                    sTemp = sTemp & vbCrLf & DISPLAYTEXT.Item("Slides-PicChoice") & " " & i.ToString
                End If
            Next
            ' If the text already ends with CRLF, the leading separator of the new lines is
            ' dropped so no empty paragraph appears.
            If oTextRange.Text.LastIndexOf(vbCrLf) = oTextRange.Text.Length - 2 Then
                oTextRange.Paragraphs(-1, -1).InsertAfter(sTemp.Substring(2))
            Else
                oTextRange.Paragraphs(-1, -1).InsertAfter(sTemp)
            End If
        End If

        ReleaseCOMObjects(oTextRange)

        ' Aliases and the chart are refreshed because the answer list may just have changed.
        UpdateAliases(CurSlide)

        CheckForChartUpdate(CurSlide, True)

        If j <> 0 Then
            CurSlide.Shapes("TPAnswers").Visible = Office.MsoTriState.msoFalse
            CurSlide.Tags.Add("PictureSlide", "True")
        End If
        ReleaseCOMObjects(oNewArrow)
        ReleaseCOMObjects(oShape)
        ReleaseCOMObjects(oNewGroup)
        ReleaseCOMObjects(oNewShape)

        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
        Windows.Forms.Application.DoEvents()


    End Sub

    ''' <summary>
    ''' Renumbers the picture-choice groups on CurSlide in shape order (at most ten), relabels them
    ''' when their count disagrees with the answer text, and adds or removes answer paragraphs so
    ''' there is one per group. With fromZeroB and equal counts it rewrites every answer line so the
    ''' numbering follows the ZeroBased tag.
    ''' </summary>
    Public Sub CheckPicSlide(ByRef CurSlide As PowerPoint.Slide, Optional ByVal fromZeroB As Boolean = False)

        Dim j, iAnswers, iGroups, hCntr As Integer
        Dim sTemp As String
        Dim oGroup As PowerPoint.Shape
        Dim sBullets As String() = GetBullets(False)
        Dim sNames As ArrayList
        Dim aOrder As Hashtable
        Dim oTextRange As PowerPoint.TextRange

        ' Zero-based slides use digit labels in place of the settings bullets.
        If CurSlide.Tags("ZeroBased") = "True" Then
            sBullets = {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9"}
        End If

        sNames = New ArrayList
        aOrder = New Hashtable
        oTextRange = CurSlide.Shapes("TPAnswers").TextFrame.TextRange

        iGroups = 1
        For hCntr = 1 To CurSlide.Shapes.Count
            ' Groups are renamed in the order they appear in Shapes, numbered from 0 on zero-based
            ' slides and from 1 otherwise; the iGroups < 11 limit stops after ten groups.
            If CurSlide.Shapes(hCntr).Name.IndexOf("Picture Choice") <> -1 AndAlso iGroups < 11 Then
                Try
                    If CurSlide.Tags("ZeroBased") = "True" Then
                        CurSlide.Shapes(hCntr).Name = "Picture Choice " & (iGroups - 1).ToString
                    Else
                        CurSlide.Shapes(hCntr).Name = "Picture Choice " & iGroups.ToString
                    End If
                Catch ex As Exception
                End Try
                sNames.Add(CurSlide.Shapes(hCntr).Name)
                ' aOrder maps each new group name to its index in Shapes, so the relabelling loop
                ' can reach the group again by position.
                aOrder.Add(CurSlide.Shapes(hCntr).Name, hCntr)
                iGroups += 1
            End If
        Next

        ' When the text range's Count differs from the number of groups, each group's PSText label
        ' is reset to the bullet for its position and the group renamed to match.
        If oTextRange.Count <> sNames.Count Then

            For hCntr = 0 To sNames.Count - 1
                If aOrder.Contains(sNames(hCntr)) Then 'Prevent an error if they lower number of reponses
                    oGroup = CurSlide.Shapes(aOrder.Item(sNames(hCntr)))
                    For j = 1 To oGroup.GroupItems.Count
                        ' Only the first grouped item whose name contains PSText is relabelled;
                        ' the loop exits after it.
                        If oGroup.GroupItems.Item(j).Name.Contains("PSText") Then
                            oGroup.GroupItems.Item(j).TextFrame.TextRange.Text = sBullets(hCntr)
                            Try
                                If CurSlide.Tags("ZeroBased") = "True" Then
                                    oGroup.Name = "Picture Choice " & hCntr.ToString
                                Else
                                    oGroup.Name = "Picture Choice " & (hCntr + 1).ToString
                                End If
                            Catch ex As Exception
                            End Try
                            Exit For
                        End If
                    Next
                End If
            Next

        End If

        ' From here on the answer paragraphs are matched to the group count, as in
        ' MakePictureSlide, but the added lines use the literal "Picture Choice" text in place of
        ' the localized one.
        iAnswers = sNames.Count
        If oTextRange.Paragraphs(-1, -1).Count = 1 And oTextRange.Paragraphs(1, -1).Text = DISPLAYTEXT.Item("EntAnsTxt") Then
            oTextRange.Paragraphs(1, -1).Delete()
        End If
        If oTextRange.Paragraphs(-1, -1).Count > iAnswers Then
            ' Deletes the paragraphs after the first iAnswers; for example, five paragraphs and
            ' three groups removes paragraphs 4 and 5.
            oTextRange.Paragraphs(iAnswers + 1, oTextRange.Paragraphs(-1, -1).Count - iAnswers).Delete()
        ElseIf oTextRange.Paragraphs(-1, -1).Count < iAnswers Then
            sTemp = ""
            For j = oTextRange.Paragraphs(-1, -1).Count + 1 To iAnswers
                If CurSlide.Tags("ZeroBased") = "True" Then
                    sTemp = sTemp & vbCrLf & "Picture Choice " & (j - 1).ToString
                Else
                    sTemp = sTemp & vbCrLf & "Picture Choice " & j.ToString
                End If
            Next
            If oTextRange.Text.LastIndexOf(vbCrLf) = oTextRange.Text.Length - 2 Then
                oTextRange.Paragraphs(-1, -1).InsertAfter(sTemp.Substring(2))
            Else
                oTextRange.Paragraphs(-1, -1).InsertAfter(sTemp)
            End If
        ElseIf fromZeroB Then
            sTemp = ""
            oTextRange.Paragraphs(0, iAnswers).Delete()
            For j = 1 To iAnswers
                If CurSlide.Tags("ZeroBased") = "True" Then
                    sTemp = sTemp & vbCrLf & "Picture Choice " & (j - 1).ToString
                Else
                    sTemp = sTemp & vbCrLf & "Picture Choice " & j.ToString
                End If
            Next
            If oTextRange.Text.LastIndexOf(vbCrLf) = oTextRange.Text.Length - 2 Then
                oTextRange.Paragraphs(-1, -1).InsertAfter(sTemp.Substring(2))
            Else
                oTextRange.Paragraphs(-1, -1).InsertAfter(sTemp)
            End If
        End If

        ' Releases the last group and the answers text range taken from the slide.
        ReleaseCOMObjects(oGroup)
        ReleaseCOMObjects(oTextRange)

    End Sub

End Class
End Namespace
