' A Windows Forms user control that lets the user give each of up to ten answers a value: No
' Value, Correct, Incorrect, a stored point value, or a new point value typed into an input box.
' Each answer is a group box AnsN holding a label AnsNValLabel and a combo box cboAnsNVals, and
' most code reaches these children by building their names. The host sets the pane up through the
' set methods, and the pane reports each accepted choice through AnswerValueChanged. The order of
' those calls matters: setDelimiter comes before setAnswerLabel, setTextStrings before the combos
' are rebuilt, and setPointValues before setSelectedIndices. The points array, the m_iIndices
' record of accepted selections and the m_bUpdating and m_bClearingAll flags are shared by the
' single selection handler and by the methods that rebuild or reset the combos.
Partial Public Class TPActionPane
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Point value per answer, where slot 0 is answer 1. The value -99999 means no value is set,
    ''' and only values above it get their own item in the combo.
    ''' </summary>
    Private points() As Double
    Private NoValue As String
    Private Correct As String
    Private Incorrect As String
    Private SetPoints As String
    Private Prompt As String
    Private AppName As String
    Private Warning As String
    ''' <summary>
    ''' Number of visible answers. Loops over the user's answers stop at this count, while the
    ''' layout loops always cover all ten groups.
    ''' </summary>
    Private NumOfAnswers As Int32
    Private Delimiter As String
    Public Event AnswerValueChanged(ByVal e As AnswerValueChangedEventArgs)
    ''' <summary>
    ''' While this is True the selection handler returns at once, so code can set SelectedIndex
    ''' without prompting the user or raising AnswerValueChanged.
    ''' </summary>
    Dim m_bUpdating As Boolean = False
    ''' <summary>
    ''' Last accepted SelectedIndex for each answer. It is used to put a combo back when a choice is
    ''' refused or the input box is cancelled.
    ''' </summary>
    Dim m_iIndices() As Integer
    ''' <summary>
    ''' True only inside btnClearAll_Click. It lets No Value through the handler's Correct guard and
    ''' makes the event carry CLEAR.
    ''' </summary>
    Dim m_bClearingAll As Boolean = False


    ''' <summary>
    ''' Describes one change. NewValue is the combo item as text, AnswerNumber runs from 1 to 10,
    ''' and ChangeCode is SELECTION or CLEAR from AnswerValueChangeCode.
    ''' </summary>
    Public Class AnswerValueChangedEventArgs
        Public NewValue As String
        Public AnswerNumber As Integer
        Public ChangeCode As Integer

    End Class

    Public Sub New()
        MyBase.New()
        ' Language has to be initialized before the designer code and before the DISPLAYTEXT
        ' lookups below.
        Language.InitLanguage()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Ten slots, one per answer, all starting at the no-value sentinel.
        ReDim points(9)
        ReDim m_iIndices(9)
        Dim x As Integer = 0
        For x = 0 To 9
            points(x) = -99999
        Next
        NoValue = "No Value"
        Correct = "Correct"
        Incorrect = "Incorrect"
        SetPoints = "Set Points"
        ' Shows all ten groups and sizes m_iIndices to ten entries before FillCombos writes into
        ' it.
        setNumberOfAnswers(10)
        Prompt = Language.DISPLAYTEXT("PromptPoints")
        Warning = Language.DISPLAYTEXT("InvalidPoints")
        SetFormText()
        AppName = "DraleZa"
        Delimiter = "|smicln|"
        ' FillCombos clears and selects items, which raises SelectedIndexChanged; the flag keeps
        ' the handler from acting on those changes.
        m_bUpdating = True
        CenterAll()
        FillCombos()
        m_bUpdating = False
    End Sub

    ''' <summary>
    ''' Each localized caption keeps its answer number appended, so the groups read "Answer 1"
    ''' through "Answer 10".
    ''' </summary>
    Private Sub SetFormText()
        Ans1.Text = Language.DISPLAYTEXT("Answer") & " 1"
        Ans2.Text = Language.DISPLAYTEXT("Answer") & " 2"
        Ans3.Text = Language.DISPLAYTEXT("Answer") & " 3"
        Ans4.Text = Language.DISPLAYTEXT("Answer") & " 4"
        Ans5.Text = Language.DISPLAYTEXT("Answer") & " 5"
        Ans6.Text = Language.DISPLAYTEXT("Answer") & " 6"
        Ans7.Text = Language.DISPLAYTEXT("Answer") & " 7"
        Ans8.Text = Language.DISPLAYTEXT("Answer") & " 8"
        Ans9.Text = Language.DISPLAYTEXT("Answer") & " 9"
        Ans10.Text = Language.DISPLAYTEXT("Answer") & " 10"
        btnClearAll.Text = Language.DISPLAYTEXT("ClearAnsVal")
        Ans1ValLabel.Text = Language.DISPLAYTEXT("AnswerValue") & ":"
        Ans2ValLabel.Text = Language.DISPLAYTEXT("AnswerValue") & ":"
        Ans3ValLabel.Text = Language.DISPLAYTEXT("AnswerValue") & ":"
        Ans4ValLabel.Text = Language.DISPLAYTEXT("AnswerValue") & ":"
        Ans5ValLabel.Text = Language.DISPLAYTEXT("AnswerValue") & ":"
        Ans6ValLabel.Text = Language.DISPLAYTEXT("AnswerValue") & ":"
        Ans7ValLabel.Text = Language.DISPLAYTEXT("AnswerValue") & ":"
        Ans8ValLabel.Text = Language.DISPLAYTEXT("AnswerValue") & ":"
        Ans9ValLabel.Text = Language.DISPLAYTEXT("AnswerValue") & ":"
        Ans10ValLabel.Text = Language.DISPLAYTEXT("AnswerValue") & ":"
    End Sub

    ''' <summary>
    ''' Expects a value from 1 to 10, because only groups Ans1 to Ans10 exist to look up. ReDim
    ''' Preserve keeps the recorded indices of answers that stay visible. For example, 4 shows Ans1
    ''' to Ans4, hides Ans5 to Ans10 and leaves m_iIndices with four entries.
    ''' </summary>
    Public Sub setNumberOfAnswers(num As Int32)
        NumOfAnswers = num
        ReDim Preserve m_iIndices(0 To num - 1)
        Dim x As Integer = 0
        For x = 1 To num

            gbAnsVals.Controls("Ans" & x.ToString).Visible = True
        Next

        For x = num + 1 To 10
            gbAnsVals.Controls("Ans" & x.ToString).Visible = False
        Next
    End Sub

    ''' <summary>
    ''' Splits on the current Delimiter, so setDelimiter must be called first. Label k goes to group
    ''' Ans k and is re-centred, and groups past the label count keep their caption. For example,
    ''' "A|smicln|B" sets Ans1 to "A" and Ans2 to "B".
    ''' </summary>
    Public Sub setAnswerLabel(newDelimLabels As String)
        Dim labels() As String = Split(newDelimLabels, Delimiter)
        Dim x As Int32
        For x = 0 To labels.Length - 1
            Dim myGroup As String = "Ans" & (x + 1).ToString
            gbAnsVals.Controls(myGroup).Text = labels(x)
            gbAnsVals.Controls(myGroup).Left = (Me.Width - gbAnsVals.Controls(myGroup).Width) / 2
        Next
    End Sub

    Public Sub setDelimiter(newDelim As String)
        Delimiter = newDelim
    End Sub

    ''' <summary>
    ''' Gives the same caption to the value label in all ten groups, hidden ones included, and
    ''' re-centres each label against the pane width.
    ''' </summary>
    Public Sub setAnswerValueLabel(newLabel As String)
        Dim x As Integer
        For x = 0 To 9
            Dim myGroup As GroupBox = CType(gbAnsVals.Controls("Ans" & (x + 1).ToString), GroupBox)
            Dim myLabel As String = "Ans" & (x + 1).ToString & "ValLabel"
            myGroup.Controls(myLabel).Text = newLabel
            myGroup.Controls(myLabel).Left = (Me.Width - myGroup.Controls(myLabel).Width) / 2
        Next

    End Sub

    ''' <summary>
    ''' The combos are not rebuilt here. The new No Value, Correct, Incorrect and Set Points texts
    ''' only appear at the next FillCombos, for example through setPointValues.
    ''' </summary>
    Public Sub setTextStrings(NoVal As String, Cor As String, Incor As String,
                              SetPnts As String, Optional Prmpt As String = "Please enter a point value +/- 10000.",
                              Optional appNme As String = "DraleZa",
                              Optional Wrning As String = "Invalid point value. A point value must be an integer +/- 10000.",
                              Optional Clear As String = "Clear All Answer Values")
        NoValue = NoVal
        Correct = Cor
        Incorrect = Incor
        SetPoints = SetPnts
        Prompt = Prmpt
        AppName = appNme
        Warning = Wrning
        btnClearAll.Text = Clear

    End Sub

    ''' <summary>
    ''' Copies at most ten values and fills the missing ones with -99999. FillCombos then rebuilds
    ''' every combo, which resets every selection to No Value.
    ''' </summary>
    Public Sub setPointValues(Pnts() As Double)
        Dim x As Integer = 0
        For x = 0 To 9
            If x < Pnts.Length Then
                points(x) = Pnts(x)
            Else
                points(x) = -99999
            End If

        Next

        FillCombos()
    End Sub

    ''' <summary>
    ''' Selects without raising events because m_bUpdating is held, and answers past the end of
    ''' indices get No Value. After this call m_iIndices is the passed array, so its length follows
    ''' the caller's array and not NumOfAnswers.
    ''' </summary>
    Public Sub setSelectedIndices(indices() As Integer)
        m_bUpdating = True
        Dim x As Int32
        For x = 0 To 9
            Dim myGroup As GroupBox = CType(gbAnsVals.Controls("Ans" & (x + 1).ToString), GroupBox)
            Dim myCombo As ComboBox = CType(myGroup.Controls("cboAns" & (x + 1).ToString & "Vals"), ComboBox)
            If x < indices.Length Then
                myCombo.SelectedIndex = indices(x)
            Else
                myCombo.SelectedIndex = 0
            End If
        Next
        m_iIndices = indices
        m_bUpdating = False
    End Sub

    ''' <summary>
    ''' One handler serves all ten combos. It accepts or refuses a choice, runs the point-entry
    ''' dialog for Set Points, and raises AnswerValueChanged for any other accepted item.
    ''' </summary>
    Private Sub cboAnsVals_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles cboAns1Vals.SelectedIndexChanged, cboAns2Vals.SelectedIndexChanged, _
        cboAns3Vals.SelectedIndexChanged, cboAns10Vals.SelectedIndexChanged, cboAns9Vals.SelectedIndexChanged, _
        cboAns8Vals.SelectedIndexChanged, cboAns7Vals.SelectedIndexChanged, cboAns6Vals.SelectedIndexChanged, cboAns5Vals.SelectedIndexChanged, cboAns4Vals.SelectedIndexChanged

        If m_bUpdating Then
            Exit Sub
        End If

        Dim objCombo As ComboBox = CType(sender, ComboBox)
        Dim defaultPoints As String = ""

        ' Takes the answer number from the character five places from the end of the name.
        ' "cboAns3Vals" gives '3', and "cboAns10Vals" gives '0', which becomes 10 below.
        Dim index As Int32 = Integer.Parse(objCombo.Name.Substring(objCombo.Name.Length - 5, 1))
        If index = 0 Then
            index = 10
        End If

        ' No Value is refused while another answer has Correct recorded (index 1), except during
        ' clear-all. In that case the combo returns to its recorded index and no event is raised.
        If objCombo.SelectedIndex = 0 Then
            If Not m_bClearingAll Then
                Dim i As Integer
                For i = 0 To m_iIndices.Length - 1
                    If (i <> index - 1) Then
                        If m_iIndices(i) = 1 Then
                            m_bUpdating = True
                            objCombo.SelectedIndex = m_iIndices(index - 1)
                            m_bUpdating = False
                            Exit Sub
                        End If
                    End If
                Next

            End If


        End If

        If index = 0 Then
            index = 10
        End If
        ' The last item is always Set Points, whether or not a point-value item exists.
        If objCombo.SelectedIndex = objCombo.Items.Count - 1 Then
            ' The input box is prefilled with the stored value, or with "0" when no value has been
            ' set.
            If points(index - 1) = -99999 Then
                defaultPoints = "0"
            Else
                defaultPoints = points(index - 1).ToString
            End If

            Dim resultText As String = TPInputBox.ShowForm(AppName, Prompt, defaultPoints, False)
            ' An empty result is treated as a cancel, and the combo goes back to its previous
            ' choice without an event.
            If resultText = "" Then
                m_bUpdating = True
                objCombo.SelectedIndex = m_iIndices(index - 1)
                m_bUpdating = False
                Exit Sub
            End If
            Dim bResultValid As Boolean = False
            Dim dValue As Double
            bResultValid = Double.TryParse(resultText, dValue)
            ' Warns and asks again until the text parses as a Double from -10000 to 10000
            ' inclusive. For example, "12.5" is accepted, while "20000" or "abc" asks again.
            While Not (bResultValid AndAlso (dValue >= -10000) AndAlso (dValue <= 10000))

                TPMessageBox(Warning, AppName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                resultText = TPInputBox.ShowForm(AppName, Prompt, defaultPoints, False)
                If resultText = "" Then
                    m_bUpdating = True
                    objCombo.SelectedIndex = m_iIndices(index - 1)
                    m_bUpdating = False
                    Exit Sub
                End If
                bResultValid = Double.TryParse(resultText, dValue)
            End While
            points(index - 1) = dValue
            ' Rebuilding puts the new point item at Count-2 and resets this combo to 0 under
            ' m_bUpdating. A value of 7 gives No Value, Correct, Incorrect, 7, Set Points, so 7
            ' sits at index 3.
            FillCombos(index - 1)
            m_iIndices(index - 1) = objCombo.Items.Count - 2
            ' This runs without m_bUpdating, so it re-enters the handler with the point item
            ' selected. That nested call raises AnswerValueChanged and records the index.
            objCombo.SelectedIndex = objCombo.Items.Count - 2

        Else
            ' Choosing Correct turns every other visible answer still at No Value into Incorrect.
            ' Each of those assignments re-enters this handler and raises its own event.
            If objCombo.SelectedIndex = 1 Then
                Dim x As Int32 = 0
                For x = 0 To NumOfAnswers - 1
                    If x <> index - 1 Then
                        Dim myGroup As GroupBox = CType(gbAnsVals.Controls("Ans" & (x + 1).ToString), GroupBox)
                        Dim myCombo As ComboBox = CType(myGroup.Controls("cboAns" & (x + 1).ToString & "Vals"), ComboBox)
                        If myCombo.SelectedIndex = 0 Then
                            myCombo.SelectedIndex = 2
                            m_iIndices(x) = 2
                        End If
                    End If

                Next
            End If

            Dim arg As AnswerValueChangedEventArgs = New AnswerValueChangedEventArgs()
            ' For a point item, the stored Double is converted to its string form.
            arg.NewValue = CType(objCombo.SelectedItem, String)
            arg.AnswerNumber = index
            If Not m_bClearingAll Then
                arg.ChangeCode = AnswerValueChangeCode.SELECTION
            Else
                arg.ChangeCode = AnswerValueChangeCode.CLEAR
            End If
            RaiseEvent AnswerValueChanged(arg)

        End If
        ' Records this selection as the one to restore if a later choice is refused or cancelled.
        m_iIndices(index - 1) = objCombo.SelectedIndex

    End Sub

    ''' <summary>
    ''' Sets every visible combo to No Value while m_bClearingAll is held, so each event carries
    ''' CLEAR. A combo already at No Value raises no event, because its index does not change.
    ''' </summary>
    Private Sub btnClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAll.Click
        m_bClearingAll = True

        Dim x As Int32 = 0
        For x = 0 To NumOfAnswers - 1
            Dim myGroup As GroupBox = CType(gbAnsVals.Controls("Ans" & (x + 1).ToString), GroupBox)
            Dim myCombo As ComboBox = CType(myGroup.Controls("cboAns" & (x + 1).ToString & "Vals"), ComboBox)
            myCombo.SelectedIndex = 0
            m_iIndices(x) = 0

        Next

        m_bClearingAll = False

    End Sub

    ''' <summary>
    ''' Centres the controls horizontally in the pane. For example, a width of 200 and a control
    ''' width of 80 give Left 60.
    ''' </summary>
    Private Sub CenterAll()

        btnClearAll.Left = (Me.Width - btnClearAll.Width) / 2
        Ans1.Left = (Me.Width - Ans1.Width) / 2
        Ans1ValLabel.Left = (Me.Width - Ans1ValLabel.Width) / 2
        cboAns1Vals.Left = (Me.Width - cboAns1Vals.Width) / 2

        Ans2.Left = (Me.Width - Ans2.Width) / 2
        Ans2ValLabel.Left = (Me.Width - Ans2ValLabel.Width) / 2
        cboAns2Vals.Left = (Me.Width - cboAns2Vals.Width) / 2

        Ans3.Left = (Me.Width - Ans3.Width) / 2
        Ans3ValLabel.Left = (Me.Width - Ans3ValLabel.Width) / 2
        cboAns3Vals.Left = (Me.Width - cboAns3Vals.Width) / 2

        Ans4.Left = (Me.Width - Ans4.Width) / 2
        Ans4ValLabel.Left = (Me.Width - Ans4ValLabel.Width) / 2
        cboAns4Vals.Left = (Me.Width - cboAns4Vals.Width) / 2

        Ans5.Left = (Me.Width - Ans5.Width) / 2
        Ans5ValLabel.Left = (Me.Width - Ans5ValLabel.Width) / 2
        cboAns5Vals.Left = (Me.Width - cboAns5Vals.Width) / 2

        Ans6.Left = (Me.Width - Ans6.Width) / 2
        Ans6ValLabel.Left = (Me.Width - Ans6ValLabel.Width) / 2
        cboAns6Vals.Left = (Me.Width - cboAns6Vals.Width) / 2

        Ans7.Left = (Me.Width - Ans7.Width) / 2
        Ans7ValLabel.Left = (Me.Width - Ans7ValLabel.Width) / 2
        cboAns7Vals.Left = (Me.Width - cboAns7Vals.Width) / 2

        Ans8.Left = (Me.Width - Ans8.Width) / 2
        Ans8ValLabel.Left = (Me.Width - Ans8ValLabel.Width) / 2
        cboAns8Vals.Left = (Me.Width - cboAns8Vals.Width) / 2

        Ans9.Left = (Me.Width - Ans9.Width) / 2
        Ans9ValLabel.Left = (Me.Width - Ans9ValLabel.Width) / 2
        cboAns9Vals.Left = (Me.Width - cboAns9Vals.Width) / 2

        Ans10.Left = (Me.Width - Ans10.Width) / 2
        Ans10ValLabel.Left = (Me.Width - Ans10ValLabel.Width) / 2
        cboAns10Vals.Left = (Me.Width - cboAns10Vals.Width) / 2


    End Sub

    ''' <summary>
    ''' An index of -1 rebuilds all ten combos; any other value rebuilds only that 0-based answer.
    ''' Items are No Value (0), Correct (1), Incorrect (2), the point value if one is set, and Set
    ''' Points last. Every rebuilt combo ends at No Value.
    ''' </summary>
    Private Sub FillCombos(Optional index As Int32 = -1)

        m_bUpdating = True
        Dim x As Int32 = 0
        If index = -1 Then
            For x = 0 To 9
                Dim myCombo As String = "cboAns" & (x + 1).ToString & "Vals"
                Dim myGroup As GroupBox = CType(gbAnsVals.Controls("Ans" & (x + 1).ToString), GroupBox)
                Dim ComboBox1 As ComboBox = CType(myGroup.Controls(myCombo), ComboBox)
                ComboBox1.BeginUpdate()
                ComboBox1.Items.Clear()
                ComboBox1.Items.Add(NoValue)
                ComboBox1.Items.Add(Correct)
                ComboBox1.Items.Add(Incorrect)
                If points(x) > -99999 Then
                    ComboBox1.Items.Add(points(x))
                End If
                ComboBox1.Items.Add(SetPoints)
                ComboBox1.EndUpdate()
                ComboBox1.Left = (Me.Width - ComboBox1.Width) / 2
                ComboBox1.SelectedIndex = 0
                ' m_iIndices only has NumOfAnswers entries, so hidden answers are skipped here.
                If x < NumOfAnswers Then
                    m_iIndices(x) = 0
                End If
            Next
        Else
            Dim myCombo As String = "cboAns" & (index + 1).ToString & "Vals"
            Dim myGroup As GroupBox = CType(gbAnsVals.Controls("Ans" & (index + 1).ToString), GroupBox)
            Dim ComboBox1 As ComboBox = CType(myGroup.Controls(myCombo), ComboBox)
            ComboBox1.BeginUpdate()
            ComboBox1.Items.Clear()
            ComboBox1.Items.Add(NoValue)
            ComboBox1.Items.Add(Correct)
            ComboBox1.Items.Add(Incorrect)
            If points(index) > -99999 Then
                ComboBox1.Items.Add(points(index))
            End If
            ComboBox1.Items.Add(SetPoints)
            ComboBox1.EndUpdate()
            ComboBox1.Left = (Me.Width - ComboBox1.Width) / 2
            ComboBox1.SelectedIndex = 0
            m_iIndices(index) = 0
        End If
        m_bUpdating = False
    End Sub

    ''' <summary>
    ''' Resizing Ans1 lays out all ten groups, with the label above the combo, both centred in the
    ''' group. For example, height 100, label 13 and combo 21 give a sum of 39, so the label top is
    ''' (100-39)/2, about 30, and the combo goes directly below it.
    ''' </summary>
    Private Sub Ans1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ans1.Resize
        ' Any exception quietly stops the layout of the groups that remain.
        Try
            Dim x As Integer = 0
            For x = 1 To 10

                Dim myGroup As GroupBox = CType(gbAnsVals.Controls("Ans" & x), GroupBox)
                Dim mysum As Integer = myGroup.Controls("Ans" & x & "ValLabel").Height + 5 + _
                    myGroup.Controls("cboAns" & x & "Vals").Height

                Dim maxWidth As Integer = IIf(myGroup.Controls("cboAns" & x & "Vals").Width > myGroup.Controls("Ans" & x & "ValLabel").Width, _
                                              myGroup.Controls("cboAns" & x & "Vals").Width, _
                                              myGroup.Controls("Ans" & x & "ValLabel").Width)

                ' When the centred margin would fall below 11 pixels, the label is pinned at top
                ' 11 and the combo is placed from the label height.
                If (myGroup.Height - mysum) / 2 < 11 Then
                    'too short

                    myGroup.Controls("Ans" & x & "ValLabel").Top = 11
                    myGroup.Controls("cboAns" & x & "Vals").Top = 6 + myGroup.Controls("Ans" & x & "ValLabel").Height
                Else

                    myGroup.Controls("Ans" & x & "ValLabel").Top = (myGroup.Height - mysum) / 2
                    myGroup.Controls("cboAns" & x & "Vals").Top = myGroup.Controls("Ans" & x & "ValLabel").Top + myGroup.Controls("Ans" & x & "ValLabel").Height
                End If

                myGroup.Controls("Ans" & x & "ValLabel").Left = (myGroup.Width - myGroup.Controls("Ans" & x & "ValLabel").Width) / 2
                myGroup.Controls("cboAns" & x & "Vals").Left = (myGroup.Width - myGroup.Controls("cboAns" & x & "Vals").Width) / 2


            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Wraps MessageBox.Show. Right-to-left languages get RtlReading, and the final False hides the
    ''' Help button.
    ''' </summary>
    Public Function TPMessageBox(ByVal text As String, Optional ByVal caption As String = "DraleZa", Optional ByVal buttons As System.Windows.Forms.MessageBoxButtons = System.Windows.Forms.MessageBoxButtons.OK, Optional ByVal icon As System.Windows.Forms.MessageBoxIcon = System.Windows.Forms.MessageBoxIcon.Information, Optional ByVal defaultButton As System.Windows.Forms.MessageBoxDefaultButton = System.Windows.Forms.MessageBoxDefaultButton.Button1) As System.Windows.Forms.DialogResult
        If Language.m_bRightToLeft = True Then
            Return (System.Windows.Forms.MessageBox.Show(text, caption, buttons, icon, defaultButton, System.Windows.Forms.MessageBoxOptions.RtlReading, False))
        Else
            Return (System.Windows.Forms.MessageBox.Show(text, caption, buttons, icon, defaultButton))
        End If

    End Function

End Class
