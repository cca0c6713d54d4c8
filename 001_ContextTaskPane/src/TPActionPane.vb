''' <summary>
''' The slide-option members of the answer pane that the add-in drives: slide options toolbar,
''' participant list, default point values, multiple response, fill-in-the-blank options and the
''' settings link. The answer-value combos are in ContextTaskPane.vb.
''' </summary>
Partial Public Class TPActionPane

    ''' <summary>
    ''' Tells the add-in how an answer value changed. Clear All also removes the slide's
    ''' correct-answer marks, which the add-in looks for as Delete.
    ''' </summary>
    Public Enum AnswerValueChangeCode
        SELECTION = 0
        CLEAR = 1
        Delete = CLEAR
    End Enum

    Public Class FIBValueChangedEventArgs
        Public sValue As String
    End Class

    Public Class FIBKeywordsChangedEventArgs
        Public sKeywords As String
    End Class

    Public Class DemographicEventArgs
        Public Demographic As Boolean
    End Class

    Public Class PriorityRankingEventArgs
        Public Ranking As Boolean
    End Class

    Public Class MultipleResponseEventArgs
        Public Responses As Integer
    End Class

    Public Class CorrectPointValueChangedEventArgs
        Public CorrectPointValue As String
    End Class

    Public Class IncorrectPointValueChangedEventArgs
        Public IncorrectPointValue As String
    End Class

    ''' <summary>
    ''' NewIndex is 1-based: 1 anonymous, 2 auto, 3 and up a roster file. NewList is the entry
    ''' text for 1 and 2, the roster's full path otherwise, or Nothing when the file is gone.
    ''' </summary>
    Public Class ChangePListEventArgs
        Public NewList As String
        Public NewIndex As Integer
    End Class

    Public Event FIBValueChanged(ByVal e As FIBValueChangedEventArgs)
    Public Event FIBKeywordsChanged(ByVal e As FIBKeywordsChangedEventArgs)
    Public Event DemographicChanged(ByVal e As DemographicEventArgs)
    Public Event PriorityRankingChanged(ByVal e As PriorityRankingEventArgs)
    Public Event MultipleResponseChanged(ByVal e As MultipleResponseEventArgs)
    Public Event CorrectPointValueChanged(ByVal e As CorrectPointValueChangedEventArgs)
    Public Event IncorrectPointValueChanged(ByVal e As IncorrectPointValueChangedEventArgs)
    Public Event ChangePList(ByVal e As ChangePListEventArgs)
    Public Event OpenSettingsEvent()
    Public Event OpenStandardsEvent()
    Public Event NumericDetailsSelected()

    ''' <summary>
    ''' Set when the settings window opens, with the slide it shows, so the window updates this
    ''' pane only while both show the same slide.
    ''' </summary>
    Public m_bSettingsOpened As Boolean = False
    Private m_sSlideGUID As String = ""
    ''' <summary>
    ''' Set while the pane itself fills the participant combo, so only user choices are reported.
    ''' </summary>
    Private m_bPListUpdating As Boolean = False
    Private m_sPartPath As String

    Private Sub TPActionPane_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        btnDemographic.ToolTipText = Language.DISPLAYTEXT("TT-DemoSlide")
        btnPriorityRanking.Text = Language.DISPLAYTEXT("TBar-PriorityRank")
        btnPriorityRanking.ToolTipText = Language.DISPLAYTEXT("TT-PriorityRanking")
        btnSettings.ToolTipText = Language.DISPLAYTEXT("TT-ViewPresSets")
        btnStandards.ToolTipText = Language.DISPLAYTEXT("TT-ViewStandards")
        gbSessionOpts.Text = Language.DISPLAYTEXT("SessionOptions")
        lblPList.Text = Language.DISPLAYTEXT("ParticipantList")
        gbDefaultVals.Text = Language.DISPLAYTEXT("DefaultPointVals")
        lblCorrectVal.Text = Language.DISPLAYTEXT("Correct-Colon")
        lblIncorrectVal.Text = Language.DISPLAYTEXT("Incorrect-Colon")
        gbMultipleResponse.Text = Language.DISPLAYTEXT("EVImp-MultiResp")
        gbAnsVals.Text = Language.DISPLAYTEXT("AnswerValues")
        gbFIBSlide.Text = Language.DISPLAYTEXT("FIBOpts")
        lblFIBVal.Text = Language.DISPLAYTEXT("FIBVal")
        lblKeywords.Text = Language.DISPLAYTEXT("FIBKeyword")
        btnSetNRVals.Text = Language.DISPLAYTEXT("SetRange")
        If cboPList.Items.Count = 0 Then UpdatePartListCombo(Language.DISPLAYTEXT("AutoList"))
    End Sub

    Public Sub SettingsOpened(ByVal bOpened As Boolean, ByVal sSlideGUID As String)
        m_bSettingsOpened = bOpened
        m_sSlideGUID = sSlideGUID
    End Sub

    Public Function GetCurrentSlideGUID() As String
        Return m_sSlideGUID
    End Function

#Region "Slide options"

    Public Sub setDemographic(ByVal bDemographic As Boolean)
        btnDemographic.Checked = bDemographic
    End Sub

    ''' <summary>
    ''' CheckOnClick has already toggled the button when Click arrives.
    ''' </summary>
    Private Sub btnDemographic_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDemographic.Click
        Dim arg As New DemographicEventArgs
        arg.Demographic = btnDemographic.Checked
        RaiseEvent DemographicChanged(arg)
    End Sub

    ''' <summary>
    ''' A ranking slide ranks as many answers as it takes responses, so the count is shown too.
    ''' </summary>
    Public Sub setPriorityRanking(ByVal bRanking As Boolean, ByVal iResponses As Integer)
        btnPriorityRanking.Checked = bRanking
        setResponses(iResponses)
    End Sub

    Private Sub btnPriorityRanking_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPriorityRanking.Click
        Dim arg As New PriorityRankingEventArgs
        arg.Ranking = btnPriorityRanking.Checked
        RaiseEvent PriorityRankingChanged(arg)
    End Sub

    ''' <summary>
    ''' Counts outside 1 to 10 (0 means no tag) are shown as the nearest end of the range.
    ''' </summary>
    Public Sub setResponses(ByVal iResponses As Integer)
        m_bUpdating = True
        nudResponses.Value = Math.Min(Math.Max(iResponses, 1), 10)
        m_bUpdating = False
    End Sub

    Private Sub nudResponses_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudResponses.ValueChanged
        If m_bUpdating Then Exit Sub
        Dim arg As New MultipleResponseEventArgs
        arg.Responses = CInt(nudResponses.Value)
        RaiseEvent MultipleResponseChanged(arg)
    End Sub

    Private Sub btnSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSettings.Click
        RaiseEvent OpenSettingsEvent()
    End Sub

    Private Sub btnStandards_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStandards.Click
        RaiseEvent OpenStandardsEvent()
    End Sub

#End Region

#Region "Point values and answer values"

    Public Sub setDefaultValues(ByVal sCorrect As String, ByVal sIncorrect As String)
        txtCorrectVal.Text = sCorrect
        txtIncorrectVal.Text = sIncorrect
    End Sub

    ''' <summary>
    ''' Only typing is reported (the add-in also writes these boxes). An empty box means the
    ''' presentation default; other text is reported once it is a number within +/- 10000.
    ''' </summary>
    Private Sub txtPointVal_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCorrectVal.TextChanged, txtIncorrectVal.TextChanged
        Dim txtBox As TextBox = CType(sender, TextBox)
        If Not txtBox.Focused Then Exit Sub
        Dim dValue As Double
        If txtBox.Text <> "" AndAlso Not (Double.TryParse(txtBox.Text, dValue) AndAlso dValue >= -10000 AndAlso dValue <= 10000) Then Exit Sub
        If txtBox Is txtCorrectVal Then
            Dim arg As New CorrectPointValueChangedEventArgs
            arg.CorrectPointValue = txtBox.Text
            RaiseEvent CorrectPointValueChanged(arg)
        Else
            Dim arg As New IncorrectPointValueChangedEventArgs
            arg.IncorrectPointValue = txtBox.Text
            RaiseEvent IncorrectPointValueChanged(arg)
        End If
    End Sub

    ''' <summary>
    ''' Answer labels read "Answer 1" on, or "Answer 0" on for zero-based slides.
    ''' </summary>
    Public Sub setLabels(ByVal iAnswers As Integer, ByVal bZeroBased As Boolean)
        Dim x As Integer
        For x = 1 To Math.Min(iAnswers, 10)
            gbAnsVals.Controls("Ans" & x).Text = Language.DISPLAYTEXT("Answer") & " " & IIf(bZeroBased, x - 1, x)
        Next
    End Sub

    ''' <summary>
    ''' Shows one stored answer value (zero-based answer index) without raising events: "No
    ''' Value", "Correct", "Incorrect" or a point value. Hidden answers are left alone.
    ''' </summary>
    Public Sub FillAnsValCombos(ByVal index As Integer, ByVal sValue As String)
        If index < 0 OrElse index >= NumOfAnswers Then Exit Sub
        Dim dValue As Double
        If Double.TryParse(sValue, dValue) Then
            points(index) = dValue
        Else
            points(index) = -99999
        End If
        FillCombos(index)
        Dim objCombo As ComboBox = CType(gbAnsVals.Controls("Ans" & (index + 1)).Controls("cboAns" & (index + 1) & "Vals"), ComboBox)
        m_bUpdating = True
        If sValue = Correct Then
            objCombo.SelectedIndex = 1
        ElseIf sValue = Incorrect Then
            objCombo.SelectedIndex = 2
        ElseIf points(index) > -99999 Then
            objCombo.SelectedIndex = objCombo.Items.Count - 2
        End If
        m_iIndices(index) = objCombo.SelectedIndex
        m_bUpdating = False
    End Sub

    ''' <summary>
    ''' Values are split with the current Delimiter; answers past the list show "No Value".
    ''' </summary>
    Public Sub SetAllAnswerValues(ByVal sValues As String)
        Dim sVals() As String = Split(sValues, Delimiter)
        Dim x As Integer
        For x = 0 To NumOfAnswers - 1
            FillAnsValCombos(x, IIf(x < sVals.Length, sVals(x), NoValue))
        Next
    End Sub

    ''' <summary>
    ''' Back to "No Value" everywhere with no point values, before another slide is shown.
    ''' </summary>
    Public Sub ResetCombos()
        setPointValues(New Double() {})
    End Sub

#End Region

#Region "Fill in the blank"

    Public Sub FillFIBCombo(ByVal sValue As String)
        m_bUpdating = True
        cboFIBVal.Items.Clear()
        cboFIBVal.Items.Add(NoValue)
        cboFIBVal.Items.Add(Correct)
        cboFIBVal.Items.Add(Incorrect)
        cboFIBVal.SelectedIndex = Math.Max(cboFIBVal.Items.IndexOf(sValue), 0)
        m_bUpdating = False
    End Sub

    Private Sub cboFIBVal_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFIBVal.SelectedIndexChanged
        If m_bUpdating Then Exit Sub
        Dim arg As New FIBValueChangedEventArgs
        arg.sValue = CType(cboFIBVal.SelectedItem, String)
        RaiseEvent FIBValueChanged(arg)
    End Sub

    Private Sub txtKeywords_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKeywords.TextChanged
        If Not txtKeywords.Focused Then Exit Sub
        Dim arg As New FIBKeywordsChangedEventArgs
        arg.sKeywords = txtKeywords.Text
        RaiseEvent FIBKeywordsChanged(arg)
    End Sub

    Private Sub btnSetNRVals_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetNRVals.Click
        RaiseEvent NumericDetailsSelected()
    End Sub

#End Region

#Region "Participant list"

    ''' <summary>
    ''' Refills the combo from the participants folder (read each time as the participant-list
    ''' pane reads it, so a new save path shows) and shows the named list, or the auto entry when
    ''' it is not there. With bNoEvent False the choice is reported as if the user had made it.
    ''' </summary>
    Public Sub UpdatePartListCombo(ByVal sListName As String, Optional ByVal bNoEvent As Boolean = True)
        Using oPartPane As New PartTaskPane
            oPartPane.SetPartPath()
            m_sPartPath = oPartPane.PartPath
        End Using
        m_bPListUpdating = True
        cboPList.Items.Clear()
        cboPList.Items.Add(Language.DISPLAYTEXT("AnonList"))
        cboPList.Items.Add(Language.DISPLAYTEXT("AutoList"))
        If IO.Directory.Exists(m_sPartPath) Then
            Dim sNames As New List(Of String)
            For Each sFile As String In IO.Directory.GetFiles(m_sPartPath)
                Dim sExt As String = IO.Path.GetExtension(sFile).ToLower
                Dim sName As String = IO.Path.GetFileNameWithoutExtension(sFile)
                If (sExt = ".tpl" OrElse sExt = ".tpp") AndAlso Not cboPList.Items.Contains(sName) AndAlso Not sNames.Contains(sName) Then sNames.Add(sName)
            Next
            sNames.Sort()
            cboPList.Items.AddRange(sNames.ToArray)
        End If
        cboPList.SelectedIndex = IIf(cboPList.Items.IndexOf(sListName) = -1, 1, cboPList.Items.IndexOf(sListName))
        m_bPListUpdating = False
        If Not bNoEvent Then RaisePListChange()
    End Sub

    ''' <summary>
    ''' A roster just imported from the LMS into the participants folder becomes the chosen list.
    ''' </summary>
    Public Sub UpdatePartListComboLMS(ByVal sListName As String)
        UpdatePartListCombo(sListName, False)
    End Sub

    Public Sub SetPlistToAuto()
        UpdatePartListCombo(Language.DISPLAYTEXT("AutoList"), False)
    End Sub

    Public Function GetCurrentParticipantList() As String
        Return cboPList.Text
    End Function

    Private Sub cboPList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPList.SelectedIndexChanged
        If m_bPListUpdating Then Exit Sub
        RaisePListChange()
    End Sub

    ''' <summary>
    ''' A roster name resolves to its file, .tpl before .tpp.
    ''' </summary>
    Private Sub RaisePListChange()
        Dim arg As New ChangePListEventArgs
        arg.NewIndex = cboPList.SelectedIndex + 1
        If arg.NewIndex <= 2 Then
            arg.NewList = cboPList.Text
        ElseIf IO.File.Exists(m_sPartPath & "\" & cboPList.Text & ".tpl") Then
            arg.NewList = m_sPartPath & "\" & cboPList.Text & ".tpl"
        ElseIf IO.File.Exists(m_sPartPath & "\" & cboPList.Text & ".tpp") Then
            arg.NewList = m_sPartPath & "\" & cboPList.Text & ".tpp"
        End If
        RaiseEvent ChangePList(arg)
    End Sub

#End Region

End Class
