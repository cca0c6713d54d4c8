' Hosts a monitoring window with three stacked panels (questions, participants and per-participant
' detail) that the View menu items and the small close images show, hide and resize.
' AddQuestionNode parses one question's XML into a Data.QuestionInfo, scores the group's responses
' into a percentage and point-total row in QuesView, and appends the question to the shared
' session data, pointing m_iQuesViewIndex at it. UpdateParticipantListView then rebuilds PartView
' for the question at m_iQuesViewIndex and tags gradeable questions "Include". Selecting a
' participant fills IndView through RefreshIndView. CalcAccumGroupPercent reads those tags, so it
' has to run after the participant update, and bStopUpdate lets the stop button, closing or a
' restart cut the long participant loop short.
Namespace TurningPoint
Partial Public Class frmPartMonitor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds each XmlNode passed to AddQuestionNode, in arrival order; its Count supplies the "n) "
    ''' prefix of each QuesView row, and ClearPartMonInfo empties it together with the session data
    ''' so numbering restarts at 1.
    ''' </summary>
    Private QuestionNodes As New ArrayList

    ''' <summary>
    ''' Polled once per device inside UpdateParticipantListView, right after a DoEvents call. The
    ''' stop button, both closing paths and CloseForm set it. The loop clears it again when it
    ''' honours the request, and VisibleChanged clears it before starting the update timer.
    ''' </summary>
    Private bStopUpdate As Boolean = False
    ''' <summary>
    ''' Re-entrancy guard for QuesView_SelectedIndexChanged. UpdateParticipantListView calls
    ''' Application.DoEvents, so further selection events can arrive while an update is still
    ''' running; this flag makes them return at once.
    ''' </summary>
    Private m_bHold As Boolean = False
    ''' <summary>
    ''' Zero-based position in m_oData.m_oSessionData.m_oQuestionData of the question whose
    ''' responses PartView shows; -1 means no question yet. AddQuestionNode sets it to the newest
    ''' question, a QuesView selection sets it to the selected row, and ClearPartMonInfo resets it.
    ''' </summary>
    Private m_iQuesViewIndex As Integer = -1

    ''' <summary>
    ''' Calls Language.RTLAlignForm and loads the localized captions. It then gives all three close
    ''' images image 0 of ImageList1, the same image the MouseLeave handler restores.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Language.RTLAlignForm(Me)

        SetFormText()

        picQuesX.Image = ImageList1.Images.Item(0)
        picPartX.Image = ImageList1.Images.Item(0)
        picIndX.Image = ImageList1.Images.Item(0)
    End Sub


    ''' <summary>
    ''' Keeps the two splitters at least 75 pixels apart when the form shrinks. A bottom splitter at
    ''' or above 150 from the top first forces the question panel down to 75. If the gap is still
    ''' under 75, the detail panel (when the question panel is already at 75) or the question panel
    ''' shrinks in 10-pixel steps. Each loop relies on the docked splitters moving as panel heights
    ''' change, and also stops once its panel is at or under 75.
    ''' </summary>
    Private Sub frmPartMonitor_Resize(ByVal sender As Object, _
               ByVal e As System.EventArgs) Handles MyBase.Resize

        If (splBottom.Top <= 150) And splBottom.Visible Then
            pnlQues.Height = 75
        End If

        If splTop.Top > (splBottom.Top - 75) Then
            If pnlQues.Height <= 75 Then
                While Not ((splTop.Top <= (splBottom.Top - 75)) Or (pnlInd.Height <= 75))
                    pnlInd.Height -= 10
                End While
            Else
                While Not ((splTop.Top <= (splBottom.Top - 75)) Or (pnlQues.Height <= 75))
                    pnlQues.Height -= 10
                End While
            End If
        End If

    End Sub

    ''' <summary>
    ''' Shared by all three close images: image 1 of ImageList1 is the hover image. sender is an
    ''' Object used late-bound, so this compiles only with Option Strict Off.
    ''' </summary>
    Private Sub picQuesX_MouseEnter(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles picQuesX.MouseEnter, picPartX.MouseEnter, picIndX.MouseEnter

        sender.Image = ImageList1.Images.Item(1)

    End Sub

    ''' <summary>
    ''' Restores image 0, the idle image also set in the constructor.
    ''' </summary>
    Private Sub picQuesX_MouseLeave(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles picQuesX.MouseLeave, picPartX.MouseLeave, picIndX.MouseLeave

        sender.Image = ImageList1.Images.Item(0)

    End Sub

    ''' <summary>
    ''' After a click the pointer is still over the image, so it returns to the hover image rather
    ''' than the idle one.
    ''' </summary>
    Private Sub picQuesX_MouseUp(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.MouseEventArgs) Handles picQuesX.MouseUp, picPartX.MouseUp, picIndX.MouseUp

        sender.Image = ImageList1.Images.Item(1)

    End Sub

    ''' <summary>
    ''' Image 2 shows while the mouse button is held down on any of the three images.
    ''' </summary>
    Private Sub picQuesX_MouseDown(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.MouseEventArgs) Handles picQuesX.MouseDown, picPartX.MouseDown, picIndX.MouseDown

        sender.Image = ImageList1.Images.Item(2)

    End Sub

    ''' <summary>
    ''' Also reached from mnuQues_Click when the question panel is already visible, so the close
    ''' image and the menu toggle share one hiding path. When only the detail panel remains, it
    ''' takes the whole area.
    ''' </summary>
    Private Sub picQuesX_Click(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles picQuesX.Click

        pnlQues.Visible = False
        mnuQues.Checked = False
        splTop.Visible = False

        ' Uses the non-short-circuit And; both operands are simple Visible reads, so evaluating
        ' both is harmless.
        If Not pnlPart.Visible And pnlInd.Visible Then
            pnlInd.Dock = DockStyle.Fill
        End If

    End Sub
    ''' <summary>
    ''' Hides the middle panel. The remaining lower panel takes precedence for Fill and loses its
    ''' splitter. If the detail panel is hidden, the question panel fills instead. When both other
    ''' panels stay visible, only the detail panel is re-docked, and the question panel keeps its
    ''' Top docking and splitter.
    ''' </summary>
    Private Sub picPartX_Click(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles picPartX.Click

        pnlPart.Visible = False
        mnuPart.Checked = False

        If pnlInd.Visible Then
            splBottom.Visible = False
            pnlInd.Dock = DockStyle.Fill
        ElseIf pnlQues.Visible Then
            splTop.Visible = False
            pnlQues.Dock = DockStyle.Fill
        End If

    End Sub

    ''' <summary>
    ''' Hides the bottom panel and its splitter. The question panel becomes Fill only when it is the
    ''' sole panel left; if the participant panel is still visible, that panel keeps its docking.
    ''' </summary>
    Private Sub picIndX_Click(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles picIndX.Click

        pnlInd.Visible = False
        mnuInd.Checked = False
        splBottom.Visible = False

        If Not pnlPart.Visible And pnlQues.Visible Then
            splTop.Visible = False
            pnlQues.Dock = DockStyle.Fill
        End If

    End Sub

    ''' <summary>
    ''' Toggles the top panel: when it is already visible the click is routed to picQuesX_Click.
    ''' Otherwise the visible panels are resized to share Panel1 equally. For example, with
    ''' Panel1.Height = 400 and both other panels showing, Int(400 / 3) gives each panel 133; with
    ''' one other panel, each gets 200.
    ''' </summary>
    Private Sub mnuQues_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuQues.Click

        If Not pnlQues.Visible Then

            mnuQues.Checked = True

            ' Order of tests matters: the all-hidden and all-visible cases are checked before the
            ' single-panel cases, so the later ElseIf pnlInd.Visible only sees the case where the
            ' participant panel is hidden.
            If Not pnlPart.Visible And Not pnlInd.Visible Then
                pnlQues.Dock = DockStyle.Fill
                pnlQues.Visible = True
            ElseIf pnlPart.Visible And pnlInd.Visible Then
                pnlQues.Height = Int(Panel1.Height / 3)
                pnlInd.Height = Int(Panel1.Height / 3)
                pnlPart.Height = Int(Panel1.Height / 3)
                pnlQues.Dock = DockStyle.Top
                pnlQues.Visible = True
                splTop.Visible = True
            ElseIf pnlInd.Visible Then
                pnlInd.Height = Int(Panel1.Height / 2)
                pnlQues.Height = Int(Panel1.Height / 2)
                pnlQues.Dock = DockStyle.Top
                pnlQues.Visible = True
                splTop.Visible = True
            Else
                pnlPart.Height = Int(Panel1.Height / 2)
                pnlQues.Height = Int(Panel1.Height / 2)

                pnlQues.Dock = DockStyle.Top
                pnlPart.Visible = True
                pnlQues.Visible = True
                splTop.Visible = True
            End If
        Else
            picQuesX_Click(sender, e)
        End If

    End Sub

    ''' <summary>
    ''' Toggles the middle panel. When shown between both others, the top and bottom panels get
    ''' fixed thirds, and the middle one is docked Fill so it absorbs any rounding remainder. For
    ''' example, 401 / 3 truncates to 133 per panel, and Fill takes what is left.
    ''' </summary>
    Private Sub mnuPart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPart.Click

        If Not pnlPart.Visible Then

            mnuPart.Checked = True

            If Not pnlQues.Visible And Not pnlInd.Visible Then
                pnlPart.Dock = DockStyle.Fill
                pnlPart.Visible = True
            ElseIf pnlQues.Visible And pnlInd.Visible Then
                pnlQues.Height = Int(Panel1.Height / 3)
                pnlInd.Height = Int(Panel1.Height / 3)
                pnlPart.Height = Int(Panel1.Height / 3)
                pnlQues.Dock = DockStyle.Top
                pnlInd.Dock = DockStyle.Bottom
                pnlPart.Dock = DockStyle.Fill
                pnlPart.Visible = True
                splTop.Visible = True
                splBottom.Visible = True
            ElseIf pnlQues.Visible Then
                pnlQues.Dock = DockStyle.Top
                pnlQues.Height = Int(Panel1.Height / 2)
                pnlPart.Height = Int(Panel1.Height / 2)
                pnlPart.Dock = DockStyle.Fill
                pnlPart.Visible = True
                splTop.Visible = True
            Else
                pnlPart.Height = Int(Panel1.Height / 2)
                pnlInd.Height = Int(Panel1.Height / 2)
                pnlInd.Dock = DockStyle.Bottom
                pnlPart.Visible = True
                pnlInd.Visible = True
                splBottom.Visible = True
            End If
        Else
            picPartX_Click(sender, e)
        End If

    End Sub

    ''' <summary>
    ''' Toggles the bottom panel, mirroring mnuQues_Click. A click while it is visible is routed to
    ''' picIndX_Click so the checked state and splitters stay consistent.
    ''' </summary>
    Private Sub mnuInd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInd.Click

        If Not pnlInd.Visible Then

            mnuInd.Checked = True

            If Not pnlPart.Visible And Not pnlQues.Visible Then
                pnlInd.Dock = DockStyle.Fill
                pnlInd.Visible = True
            ElseIf pnlPart.Visible And pnlQues.Visible Then
                pnlQues.Height = Int(Panel1.Height / 3)
                pnlInd.Height = Int(Panel1.Height / 3)
                pnlPart.Height = Int(Panel1.Height / 3)
                pnlInd.Dock = DockStyle.Bottom
                pnlInd.Visible = True
                splBottom.Visible = True
            ElseIf pnlQues.Visible Then
                pnlQues.Dock = DockStyle.Top
                pnlQues.Height = Int(Panel1.Height / 2)
                pnlInd.Height = Int(Panel1.Height / 2)
                pnlInd.Dock = DockStyle.Fill
                pnlInd.Visible = True
                splTop.Visible = True
            Else
                pnlPart.Height = Int(Panel1.Height / 2)
                pnlInd.Height = Int(Panel1.Height / 2)
                pnlInd.Dock = DockStyle.Bottom
                pnlInd.Visible = True
                splBottom.Visible = True

            End If

        Else

            picIndX_Click(sender, e)

        End If

    End Sub

    ''' <summary>
    ''' Every caption comes from DISPLAYTEXT by key, so adding a column or menu item needs a
    ''' matching key. The "PartMon-Ques" and "PartMon-TotPntVal" keys are used for columns in two
    ''' different lists.
    ''' </summary>
    Private Sub SetFormText()

        ColumnHeader1.Text = DISPLAYTEXT("FieldFName")
        ColumnHeader9.Text = DISPLAYTEXT("FieldLName")
        ColumnHeader3.Text = DISPLAYTEXT("FieldDevID")
        ColumnHeader10.Text = DISPLAYTEXT("PartMon-OverallPerc")
        ColumnHeader13.Text = DISPLAYTEXT("PartMon-TotPntVal")
        ColumnHeader5.Text = DISPLAYTEXT("PartMon-RespTime")
        ColumnHeader4.Text = DISPLAYTEXT("PartMon-Response")

        ColumnHeader11.Text = DISPLAYTEXT("PartMon-Ques")
        ColumnHeader12.Text = DISPLAYTEXT("PartMon-Resp")

        lblNo.Text = DISPLAYTEXT("PartMon-NoQuesData")

        ToolTip1.SetToolTip(QuesView, DISPLAYTEXT("PartMon-TTipIndivResults"))
        ColumnHeader6.Text = DISPLAYTEXT("PartMon-Ques")
        ColumnHeader7.Text = DISPLAYTEXT("PartMon-OverallCor")
        ColumnHeader14.Text = DISPLAYTEXT("PartMon-TotPntVal")

        btnStopUpdate.Text = DISPLAYTEXT("PartMon-StopUpdate")
        btnCancel.Text = DISPLAYTEXT("Cancel")
        btnSelect.Text = DISPLAYTEXT("Done")

        MenuItem1.Text = DISPLAYTEXT("PartMon-View")
        mnuQues.Text = DISPLAYTEXT("PartMon-QuesView")
        mnuPart.Text = DISPLAYTEXT("PartMon-PartView")
        mnuInd.Text = DISPLAYTEXT("PartMon-IndDetailView")

        lblAccumGrpPercent.Text = DISPLAYTEXT("PartMon-AccumPerc")

        ' The window title is a fixed prefix followed by the localized monitor name.
        Me.Text = "TurningPoint - " & DISPLAYTEXT("PartMon-PartMon")

    End Sub

    ''' <summary>
    ''' Adds one question from its XML element. It reads the question's attributes, builds the
    ''' answer-value table, and counts how many non-empty responses earn credit. It then writes the
    ''' percentage and point total into a new QuesView row and stores the resulting QuestionInfo in
    ''' the session data. Anonymous changes how response ids are mapped to device IDs, and on the
    ''' first question of a session it is also recorded as the session's AnonymousSession flag.
    ''' </summary>
    Public Sub AddQuestionNode(ByRef Node As System.Xml.XmlNode, Optional ByVal Anonymous As Boolean = False)

        Dim oResponseNode, oTextNode As System.Xml.XmlElement

        Dim oResponse As Data.QuestionInfo
        ' Despite its name this is a Double that sums the point values of the question's answers;
        ' it becomes the second column of the QuesView row, rounded to two places.
        Dim iCurrentQUes As Double = 0
        Dim sQuesType As String
        Dim bZeroBased As Boolean
        Dim iResponseCount As Integer
        Dim iTotalResponseCount As Integer
        Dim iParticipantResponseCounter As Integer
        Dim iResponseStartTime As Long
        Dim iResponseEndTime As Long
        Dim dTotalVal As Double

        Dim oListItem As ListViewItem
        Dim bSpeed, bDemo, bTeam, bCorrect As Boolean
        Dim sRespChars As String
        Dim sPriorityRanking As String

        ' Maps an answer key to its value string. For type "F" the key is a trimmed, upper-cased
        ' keyword; for other types it is the answer number as a string, such as "1" or "10". The
        ' value is a number, "CORRECT" or "INCORRECT".
        Dim htAnswers As New Hashtable
        ' Defaults used for "CORRECT" and "INCORRECT" answers; both are overwritten from the
        ' cvalue and ivalue attributes when a text element exists.
        Dim dCorrectValue As Double = 100
        Dim dIncorrectValue As Double = 0

        ' Hides the empty-state label and image; ClearPartMonInfo shows them again.
        lblNo.Visible = False
        imgNone.Visible = False

        ' Added before anything else, so the count already includes this node when the row number
        ' is built. For example, the third call produces a row starting "3) ".
        QuestionNodes.Add(Node)

        oTextNode = Node.SelectSingleNode("text")

        If Not (oTextNode Is Nothing) Then

            ' Vertical tab (vbVerticalTab) and tab become spaces so the question stays on one line in
            ' the list.
            oListItem = QuesView.Items.Add(QuestionNodes.Count & ") " & _
                                   oTextNode.InnerText.Replace(vbVerticalTab, " ").Replace(vbTab, " "))

            ' Counters for this question; iResponseCount and dTotalVal are reset here but the
            ' tally below uses iParticipantResponseCounter and iTotalResponseCount.
            iResponseCount = 0
            dTotalVal = 0

            ' The type letter decides the parsing path below: "F" reads keywords, every other type
            ' reads a numbered answer list. Only "F", "W", "Q" and "E" get the full QuestionInfo
            ' constructor.
            sQuesType = CType(Node, System.Xml.XmlElement).GetAttribute("type")

            ' Boolean attributes are converted with CType. A missing attribute comes back as "",
            ' which does not convert to Boolean and throws, so the Catch supplies False. The same
            ' pattern is used for demo, team and anonymous.
            Try
                bSpeed = CType(CType(Node, System.Xml.XmlElement).GetAttribute("speed"), Boolean)
            Catch ex As Exception
                bSpeed = False
            End Try


            Try
                bDemo = CType(CType(Node, System.Xml.XmlElement).GetAttribute("demo"), Boolean)
            Catch ex As Exception
                bDemo = False
            End Try

            ' Val reads leading digits and never throws on a string. For example, Val("25") is 25,
            ' Val("12.5x") is 12.5, and Val("") is 0.
            Try
                dCorrectValue = Val(CType(Node, System.Xml.XmlElement).GetAttribute("cvalue"))
            Catch ex As Exception
                dCorrectValue = 100
            End Try

            Try
                dIncorrectValue = Val(CType(Node, System.Xml.XmlElement).GetAttribute("ivalue"))
            Catch ex As Exception
                dIncorrectValue = 0
            End Try

            ' zerobased is read only when the attribute exists. An empty value means False, and
            ' any other value is converted implicitly from the string, which relies on Option
            ' Strict Off. Without the attribute, bZeroBased keeps its default of False.
            If CType(Node, System.Xml.XmlElement).HasAttribute("zerobased") Then
                If CType(Node, System.Xml.XmlElement).GetAttribute("zerobased") = "" Then
                    bZeroBased = False
                Else
                    bZeroBased = CType(Node, System.Xml.XmlElement).GetAttribute("zerobased")
                End If
            End If

            ' An absent priorityranking attribute is passed on as an empty string.
            If CType(Node, System.Xml.XmlElement).HasAttribute("priorityranking") Then
                sPriorityRanking = CType(Node, System.Xml.XmlElement).GetAttribute("priorityranking")
            Else
                sPriorityRanking = ""
            End If

            Try
                bTeam = CType(CType(Node, System.Xml.XmlElement).GetAttribute("team"), Boolean)
            Catch ex As Exception
                bTeam = False
            End Try

            ' The question's anonymous attribute is read into bCorrect and passed as the last
            ' argument of the full QuestionInfo constructor.
            Try
                bCorrect = CType(CType(Node, System.Xml.XmlElement).GetAttribute("anonymous"), Boolean)
            Catch ex As Exception
                bCorrect = False
            End Try

            ' Start and end times come from attributes of the responses element. If the element or
            ' attribute is missing, the resulting exception is swallowed and the Long keeps its
            ' default of 0.
            Try
                iResponseStartTime = CType(CType(Node, System.Xml.XmlElement).SelectSingleNode("responses").Attributes("starttime").Value, Long)
            Catch ex As Exception
            End Try

            Try
                iResponseEndTime = CType(CType(Node, System.Xml.XmlElement).SelectSingleNode("responses").Attributes("endtime").Value, Long)
            Catch ex As Exception
            End Try

            'Retrieve the correct answer values (if any) so we can update the score for each participant      
            If sQuesType = "F" Or sQuesType = "W" Or sQuesType = "Q" Or sQuesType = "E" Then
                ' The full constructor also reads the alias child element, so question types "F",
                ' "W", "Q" and "E" need one. Tabs and vertical tabs are turned into spaces, as in
                ' the list row.
                oResponse = New Data.QuestionInfo(sQuesType, sPriorityRanking, _
                                                  CType(Node, System.Xml.XmlElement).SelectSingleNode("text").InnerText.Replace(vbVerticalTab, " ").Replace(vbTab, " "), _
                                                  CType(Node, System.Xml.XmlElement).SelectSingleNode("alias").InnerText.Replace(vbVerticalTab, " ").Replace(vbTab, " "), _
                                                  dCorrectValue, dIncorrectValue, bDemo, bTeam, bSpeed, bZeroBased, iResponseStartTime, _
                                                  iResponseEndTime, bCorrect)

            Else
                ' Other types, such as "M", carry only the type and the question text.
                oResponse = New Data.QuestionInfo(sQuesType, oTextNode.InnerText.Replace(vbVerticalTab, " ").Replace(vbTab, " "))
            End If


            ' Fill-in questions: the keywords element holds alternatives separated by ";" and one
            ' shared value attribute. A numeric value or "CORRECT" makes the question gradeable
            ' and adds to the total once, not once per keyword.
            If sQuesType = "F" Then
                Dim oNode As System.Xml.XmlElement = CType(Node.SelectSingleNode("keywords"), System.Xml.XmlElement)
                Dim sKeywordArray() As String = Split(oNode.InnerText, ";")
                Dim sAnswerPointValue As String = oNode.GetAttribute("value")
                If IsNumeric(sAnswerPointValue) Then
                    iCurrentQUes += CDbl(sAnswerPointValue)
                    oResponse.Gradeable = True
                Else
                    If sAnswerPointValue.ToUpper = "CORRECT" Then
                        iCurrentQUes += dCorrectValue
                        oResponse.Gradeable = True
                    Else
                        oResponse.Gradeable = False
                    End If
                End If

                ' Compared as an exact string, so only "True" selects numeric-response handling;
                ' "true" or a missing attribute takes the keyword path.
                If CType(Node, System.Xml.XmlElement).GetAttribute("numericresponse") <> "True" Then
                    Dim kk As Integer
                    ' Keys are upper-cased then trimmed, and duplicates are dropped. For example,
                    ' "Paris; paris ;PARIS" yields the key "PARIS" once, recorded with the first
                    ' spelling "Paris" as its display text.
                    For kk = 0 To UBound(sKeywordArray)
                        If Not htAnswers.ContainsKey(Trim(sKeywordArray(kk).ToUpper)) Then
                            htAnswers.Add(Trim(sKeywordArray(kk).ToUpper), sAnswerPointValue)
                            oResponse.AddAnswerToList(Trim(sKeywordArray(kk).ToUpper), sKeywordArray(kk), "", sAnswerPointValue)
                        End If
                    Next
                Else
                    ' For numeric responses the whole keyword array goes to
                    ' SetNumericResponseData, and the shared value is kept in NRAnswerValue. The
                    ' tally below then reads RangeMin, RangeMax and NRCorrectAnswer.
                    oResponse.NRAnswerValue = sAnswerPointValue
                    oResponse.SetNumericResponseData(sKeywordArray)
                End If

            Else
                ' Numbered answers: when the question is not zero-based the counter is incremented
                ' before use, giving keys 1, 2, 3. When it is zero-based it is incremented after
                ' use, giving 0, 1, 2. Because the counter advances on every child, the keys stay
                ' unique and htAnswers.Add cannot hit a duplicate.
                Dim iAnswerCount As Integer = 0
                oResponseNode = CType(Node.SelectSingleNode("answers"), System.Xml.XmlElement)
                Dim sAnswerPointValue As String

                If Not (oResponseNode Is Nothing) Then

                    ' The loop variable is also the source of the collection. ChildNodes is
                    ' evaluated once before the loop starts, so reassigning the variable does not
                    ' change what is iterated.
                    For Each oResponseNode In oResponseNode.ChildNodes

                        If Not bZeroBased Then
                            iAnswerCount += 1
                        End If

                        sAnswerPointValue = oResponseNode.GetAttribute("value")

                        oResponse.AddAnswerToList(iAnswerCount, oResponseNode.SelectSingleNode("text").InnerText, oResponseNode.SelectSingleNode("alias").InnerText, sAnswerPointValue)

                        ' Every numeric value, including negative ones, adds to the total, but
                        ' only a value of 0 or more marks the question gradeable. "CORRECT" adds
                        ' dCorrectValue and "INCORRECT" adds dIncorrectValue; both make it
                        ' gradeable. For example, with values CORRECT, INCORRECT, INCORRECT and
                        ' cvalue 100, ivalue 0, the total is 100.
                        If IsNumeric(sAnswerPointValue) Then
                            iCurrentQUes += CDbl(sAnswerPointValue)
                            If CDbl(sAnswerPointValue) >= 0 Then
                                oResponse.Gradeable = True
                            End If
                        Else
                            If sAnswerPointValue.ToUpper = "CORRECT" Then
                                iCurrentQUes += dCorrectValue
                                oResponse.Gradeable = True
                            End If
                            If sAnswerPointValue.ToUpper = "INCORRECT" Then
                                oResponse.Gradeable = True
                                iCurrentQUes += dIncorrectValue
                            End If
                        End If
                        htAnswers.Add(CStr(iAnswerCount), sAnswerPointValue)

                        If bZeroBased Then
                            iAnswerCount += 1
                        End If

                    Next oResponseNode

                End If
            End If

            'Next Update the number correct for this question in the list view
            iParticipantResponseCounter = 0
            ' iTotalResponseCount is the divisor of the percentage and counts only non-empty
            ' responses; iParticipantResponseCounter counts those that earned credit.
            iTotalResponseCount = 0

            ' The variable is reused for the responses element; enumerating an XmlElement walks
            ' its child nodes, and only children named "response" are considered.
            oResponseNode = CType(Node.SelectSingleNode("responses"), System.Xml.XmlElement)

            Dim iCompareCount As Integer
            Dim sTemp As String
            Dim sAnswerChar As String
            Dim bAnswered As Boolean
            Dim bInCorrectAnswered As Boolean

            If Not (oResponseNode Is Nothing) Then
                For Each oResponseNode In oResponseNode

                    sTemp = ""

                    If oResponseNode.Name = "response" Then

                        ' For choice questions the text is a string of digits, one per selected
                        ' answer; for "F" it is the typed answer.
                        sRespChars = oResponseNode.InnerText

                        ' In anonymous mode a numeric id is turned into a device ID. An id already
                        ' in the device list is used as listed. An unknown id is kept raw in a
                        ' continued session; otherwise it is taken as a 1-based position, so id
                        ' "3" becomes DeviceIDs(2). Non-anonymous responses use the id unchanged.
                        If Anonymous And IsNumeric(oResponseNode.GetAttribute("id")) Then
                            iCompareCount = m_oResponseDevices.DeviceData.DeviceIDs.IndexOf(oResponseNode.GetAttribute("id"))
                            If iCompareCount < 0 Then
                                If m_oContinuedSession Then
                                    sTemp = oResponseNode.GetAttribute("id")
                                Else
                                    iCompareCount = CType(oResponseNode.GetAttribute("id"), Integer) - 1
                                    sTemp = m_oResponseDevices.DeviceData.DeviceIDs(iCompareCount)
                                End If
                            Else
                                sTemp = m_oResponseDevices.DeviceData.DeviceIDs(iCompareCount)
                            End If
                            ' Each response records its device, points, time and raw text on
                            ' oResponse. These lists are what UpdateParticipantListView and
                            ' RefreshIndView later read back.
                            oResponse.AddParticipantInfo(sTemp, CDbl(oResponseNode.GetAttribute("points")), CType(oResponseNode.GetAttribute("time"), Long), sRespChars)
                        Else
                            oResponse.AddParticipantInfo(oResponseNode.GetAttribute("id"), CDbl(oResponseNode.GetAttribute("points")), CType(oResponseNode.GetAttribute("time"), Long), sRespChars)
                        End If
                        ' Flags reset per response: any "INCORRECT" digit blocks credit even if
                        ' another digit was correct.
                        bInCorrectAnswered = False
                        bAnswered = False
                        ' Empty responses and "-" are skipped entirely and do not enter the
                        ' divisor, so the percentage is credited responses over answered
                        ' responses.
                        If sRespChars <> "" And sRespChars <> "-" Then
                            iTotalResponseCount += 1
                            ' Each digit is looked up in htAnswers, with "0" meaning answer 10
                            ' unless the question is zero-based. For example, with 1 = CORRECT and
                            ' 2 = INCORRECT, "1" earns credit, but "12" sets the correct flag on 1
                            ' and then exits at 2 without credit. A non-numeric response is
                            ' counted in the divisor but never credited.
                            If sQuesType <> "F" Then
                                If IsNumeric(sRespChars) And Len(sRespChars) >= 1 Then
                                    Dim iCharCount As Integer
                                    For iCharCount = 0 To Len(sRespChars) - 1
                                        sAnswerChar = sRespChars.Substring(iCharCount, 1)
                                        If sAnswerChar = "0" Then
                                            If Not bZeroBased Then
                                                sAnswerChar = CStr(10)
                                            End If
                                        End If
                                        If htAnswers.ContainsKey(sAnswerChar) Then
                                            If CType(htAnswers(sAnswerChar.ToUpper), String).ToUpper = "INCORRECT" Then
                                                bInCorrectAnswered = True
                                                Exit For
                                            ElseIf htAnswers.ContainsKey(sAnswerChar) Then
                                                If CType(htAnswers(sAnswerChar.ToUpper), String).ToUpper = "CORRECT" Or IsNumeric(htAnswers(sAnswerChar)) Then
                                                    bAnswered = True
                                                End If
                                            End If
                                        End If
                                    Next iCharCount
                                    If bAnswered AndAlso Not bInCorrectAnswered Then
                                        iParticipantResponseCounter += 1
                                    End If
                                End If
                            Else
                                ' A fill-in-the-blank answer with no keyword is marked as "-"
                                If oResponse.IsNumericResponse Then
                                    ' Numeric response with neither a correct value nor a range
                                    ' maximum: every answered response earns credit.
                                    If oResponse.NRCorrectAnswer = "" AndAlso oResponse.RangeMax = "" Then
                                        ' Give it 1 credit for anonymous.
                                        iParticipantResponseCounter += 1
                                    Else
                                        ' With RangeMax set, the range is inclusive. For example,
                                        ' with min 5 and max 10, "7.5" and "10" earn credit and
                                        ' "11" does not. Otherwise values are compared as numbers,
                                        ' so "3.0" matches "3"; non-numeric input never earns
                                        ' credit.
                                        If IsNumeric(sRespChars) Then
                                            If oResponse.RangeMax <> "" Then
                                                If CDbl(sRespChars) >= CDbl(oResponse.RangeMin) AndAlso CDbl(sRespChars) <= CDbl(oResponse.RangeMax) Then
                                                    iParticipantResponseCounter += 1
                                                End If
                                            Else
                                                If CDbl(sRespChars) = CDbl(oResponse.NRCorrectAnswer) Then
                                                    iParticipantResponseCounter += 1
                                                End If
                                            End If
                                        End If
                                    End If
                                ElseIf htAnswers.Count = 1 And htAnswers.Contains("") Then
                                    iParticipantResponseCounter += 1

                                ElseIf htAnswers.Contains(sRespChars.ToUpper) Then
                                    If CType(htAnswers(sRespChars.ToUpper), String).ToUpper <> "CORRECT" Then
                                        If IsNumeric(CType(htAnswers(sRespChars), String)) AndAlso CDbl(htAnswers(sRespChars)) > 0 Then
                                            ' Allow to continue execution of the for loop.
                                        ElseIf sQuesType = "F" AndAlso IsNumeric(CType(htAnswers(sRespChars.ToUpper), String)) Then
                                            'Even though the answer option can be 0 after this change, it should help from crashing the polling
                                        Else
                                            Continue For
                                        End If
                                    End If
                                    iParticipantResponseCounter += 1
                                End If
                            End If
                        End If
                    End If

                Next oResponseNode
            End If

        End If

        ' Type "M" and "E" rows show "-" in both columns. Other types show the credited share
        ' rounded to two places and the point total. For example, 2 credited of 3 answered gives
        ' "66.67%".
        If Not sQuesType = "M" AndAlso Not sQuesType = "E" Then
            oListItem.SubItems.Add(Math.Round((iParticipantResponseCounter / iTotalResponseCount) * 100, 2) & "%")
            oListItem.SubItems.Add(CType(Math.Round(iCurrentQUes, 2, MidpointRounding.AwayFromZero), String))
        Else
            oListItem.SubItems.Add("-")
            oListItem.SubItems.Add("-")
        End If
        'Add this new question to the session data object
        'for storing
        If m_oData.m_oSessionData.Initialized Then

            oResponse.QuestionNumber = m_oData.m_oSessionData.m_oQuestionData.Count + 1
            m_oData.m_oSessionData.m_oQuestionData.Add(oResponse)

        Else

            m_oData.m_oSessionData.Init()
            m_oData.m_oSessionData.AnonymousSession = Anonymous
            oResponse.QuestionNumber = m_oData.m_oSessionData.m_oQuestionData.Count + 1
            m_oData.m_oSessionData.m_oQuestionData.Add(oResponse)

        End If

        ' Points the participant view at the question just added; UpdateParticipantListView and
        ' the timer-driven reselection rely on this.
        m_iQuesViewIndex = oResponse.QuestionNumber - 1

    End Sub
    ''' <summary>
    ''' Rebuilds PartView for the question at m_iQuesViewIndex, one row per device. Each row holds
    ''' names, an ID column, the overall percentage, total points, response time and a coloured
    ''' response cell. It also clears IndView and tags the viewed question's QuesView row "Include"
    ''' when it is gradeable. Any exception ends the loop silently and the footer still hides the
    ''' progress controls.
    ''' </summary>
    Public Sub UpdateParticipantListView()
        Dim i As Integer
        Dim oSessionIndex As Integer

        ' With ParticipantsIndex 2, m_oData.UpdateParticipantList runs before the progress maximum
        ' is read from the current participant list.
        If m_oToolBarMenus.ParticipantsIndex = 2 Then
            m_oData.UpdateParticipantList()
        End If

        ' The maximum comes from the participant list while the loop walks the device list, so the
        ' bar can be asked to go past its maximum; the Try around the Value assignment absorbs the
        ' ArgumentOutOfRangeException this raises.
        ProgressBar1.Maximum = m_oData.m_oCurrentParticipantList.DeviceIDs.Count
        ProgressBar1.Value = 0
        Dim iProgBarCount As Integer = 0

        ProgressBar1.Visible = True
        btnStopUpdate.Visible = True

        PartView.Enabled = True

        ' Lets the progress bar and stop button paint before BeginUpdate suspends PartView
        ' drawing.
        Application.DoEvents()
        PartView.BeginUpdate()
        PartView.Items.Clear()
        ' The detail list is cleared because it belonged to a participant row that is about to be
        ' rebuilt.
        IndView.Items.Clear()

        ' Running number for placeholder names, shared by all rows, so unnamed devices get the
        ' localized prefix followed by 1, 2, 3 in device order.
        Dim iUnknownParticipantCount As Integer = 1
        Dim oItem As ListViewItem

        Dim iDeviceCount As Integer
        Dim sDeviceID As String

        Dim iFirstName, iLastName As Integer

        Dim iResponseIndex As Integer
        Dim iCorrectAnswers As Integer
        Dim iResponseStartTime As Long
        Dim sPartFName As String
        Dim sPartLName As String
        Dim sPartResp As String
        Dim sPartTime As String
        Dim sPartResponse As String
        Dim sCurrentAnswer As String
        Dim sPartIndResp As String
        Dim sTotPointValue As String
        Dim sTotVal As String

        Try
            If Not (m_oData.m_oSessionData.m_oQuestionData Is Nothing) Then
                For iDeviceCount = 0 To m_oResponseDevices.DeviceData.DeviceIDs.Count - 1
                    sDeviceID = m_oResponseDevices.DeviceData.DeviceIDs(iDeviceCount)

                    ' Null and empty device IDs are skipped and do not advance the progress bar or
                    ' the placeholder number.
                    If (Not (sDeviceID Is Nothing)) AndAlso sDeviceID <> "" Then
                        ' DoEvents per device is what lets a stop-button click or a close set
                        ' bStopUpdate in time. On a stop, rows already added stay in the list, the
                        ' progress controls are hidden and the flag is cleared for the next run.
                        Application.DoEvents()

                        If bStopUpdate Then
                            PartView.EndUpdate()

                            ProgressBar1.Visible = False
                            btnStopUpdate.Visible = False
                            bStopUpdate = False
                            Exit Sub
                        Else
                            iProgBarCount += 1
                            Try
                                ProgressBar1.Value = iProgBarCount
                            Catch ex As Exception
                            End Try
                            sPartFName = ""
                            sPartLName = ""
                            sPartResp = ""

                            ' The ID column is filled only when m_iQuesViewIndex points at an
                            ' existing question. For an anonymous question a single blank row is
                            ' added, PartView is disabled and the device loop ends. Otherwise
                            ' ParticipantsIndex 1 shows the device's 1-based position in the
                            ' device list, so the third device shows "3"; any other setting shows
                            ' the device ID itself.
                            If m_iQuesViewIndex >= 0 Then
                                If m_iQuesViewIndex <= m_oData.m_oSessionData.m_oQuestionData.Count - 1 Then
                                    If m_oData.m_oSessionData.m_oQuestionData(m_iQuesViewIndex).Anonymous Then
                                        oItem = PartView.Items.Add("")
                                        PartView.Enabled = False
                                        PartView.EndUpdate()
                                        Exit For

                                    Else
                                        If m_oToolBarMenus.ParticipantsIndex = 1 Then
                                            sPartResp = CType(m_oResponseDevices.DeviceData.DeviceIDs.IndexOf(sDeviceID) + 1, String)

                                        Else
                                            sPartResp = sDeviceID
                                        End If
                                    End If
                                End If
                            End If

                            ' Name columns are found by their localized header first, then by the
                            ' literal English headers; -1 means the participant list has no such
                            ' column.
                            iFirstName = m_oData.m_oCurrentParticipantList.HeaderIndex.IndexOf(DISPLAYTEXT("FieldFName"))
                            iLastName = m_oData.m_oCurrentParticipantList.HeaderIndex.IndexOf(DISPLAYTEXT("FieldLName"))

                            If iFirstName = -1 Then
                                iFirstName = m_oData.m_oCurrentParticipantList.HeaderIndex.IndexOf("First Name")
                            End If

                            If iLastName = -1 Then
                                iLastName = m_oData.m_oCurrentParticipantList.HeaderIndex.IndexOf("Last Name")
                            End If

                            ' First-name rules: with a first-name column, an empty name becomes a
                            ' placeholder when there is no last-name column and "-" when there is
                            ' one. A failed lookup, such as a device not in the participant list,
                            ' also yields a placeholder. Exit Try skips straight past the handler.
                            ' Without a first-name column, a placeholder is always used.
                            If Not iFirstName = -1 Then
                                Try
                                    sPartFName = m_oData.m_oCurrentParticipantList.GetParticipantInfo(sDeviceID).UserFields(iFirstName)

                                    If sPartFName = "" AndAlso iLastName = -1 Then
                                        sPartFName = DISPLAYTEXT("CtlMod-Part") & iUnknownParticipantCount
                                        iUnknownParticipantCount += 1
                                        Exit Try

                                    ElseIf sPartFName = "" Then
                                        sPartFName = "-"

                                    End If

                                Catch

                                    sPartFName = DISPLAYTEXT("CtlMod-Part") & iUnknownParticipantCount
                                    iUnknownParticipantCount += 1

                                End Try

                            Else
                                sPartFName = DISPLAYTEXT("CtlMod-Part") & iUnknownParticipantCount
                                iUnknownParticipantCount += 1
                            End If

                            ' The last name falls back to "-" when the column is missing, the
                            ' value is empty or the lookup throws.
                            If Not (iLastName = -1) Then
                                Try
                                    sPartLName = m_oData.m_oCurrentParticipantList.GetParticipantInfo(sDeviceID).UserFields(iLastName)
                                    If sPartLName = "" Then
                                        sPartLName = "-"

                                    End If

                                Catch
                                    sPartLName = "-"

                                End Try
                            Else
                                sPartLName = "-"
                            End If

                            ' This runs after both lookups, so a device with both name fields
                            ' empty still gets a numbered placeholder, consuming the next number.
                            If sPartFName = "-" AndAlso sPartLName = "-" Then
                                'if both fields are not provided then show Part1, Part2... for unknown participants
                                sPartFName = DISPLAYTEXT("CtlMod-Part") & iUnknownParticipantCount
                                iUnknownParticipantCount += 1
                            End If

                            ' Seven columns in total: first name, last name, ID, overall percent,
                            ' total points, time and response. The four blank cells are filled
                            ' later by index 3 to 6, so the column order here must match those
                            ' indexes.
                            oItem = PartView.Items.Add(sPartFName)
                            oItem.SubItems.Add(sPartLName)

                            oItem.SubItems.Add(sPartResp)
                            oItem.SubItems.Add("")
                            oItem.SubItems.Add("")
                            oItem.SubItems.Add("")
                            oItem.SubItems.Add("")

                            ' The device ID in Tag is what PartView_SelectedIndexChanged hands to
                            ' RefreshIndView.
                            oItem.Tag = sDeviceID
                            sPartTime = ""
                            sPartResponse = ""
                            iCorrectAnswers = 0

                            ' One pass over all questions does three jobs. It finds oSessionIndex,
                            ' the entry whose QuestionNumber equals m_iQuesViewIndex + 1; if none
                            ' matches, oSessionIndex keeps its previous value. It tags that
                            ' question's QuesView row when it is gradeable. It counts every
                            ' gradeable, non-anonymous question in iCorrectAnswers, the divisor of
                            ' the overall percentage.
                            For iSessionCount As Integer = 0 To m_oData.m_oSessionData.m_oQuestionData.Count - 1
                                If m_iQuesViewIndex + 1 = m_oData.m_oSessionData.m_oQuestionData(iSessionCount).QuestionNumber Then
                                    oSessionIndex = iSessionCount
                                End If
                                If m_iQuesViewIndex + 1 = m_oData.m_oSessionData.m_oQuestionData(iSessionCount).QuestionNumber Then

                                    ' Indexing by m_iQuesViewIndex and by iSessionCount hits the
                                    ' same entry because AddQuestionNode numbers questions by list
                                    ' position plus one.
                                    If m_oData.m_oSessionData.m_oQuestionData(m_iQuesViewIndex).DevicesResponded.Contains(sDeviceID) Then

                                        iResponseIndex = m_oData.m_oSessionData.m_oQuestionData(iSessionCount).DevicesResponded.IndexOf(sDeviceID)
                                        If m_oData.m_oSessionData.m_oQuestionData(iSessionCount).Type = "Q" Then

                                            ' For multi-select answers, each digit appends its
                                            ' answer number and a comma, with "0" appended as "10"
                                            ' unless zero-based, and the trailing comma is then
                                            ' removed. For example, digits "130" append "1,", "3,"
                                            ' and "10,".
                                            sPartResponse = m_oData.m_oSessionData.m_oQuestionData(iSessionCount).Responses(iResponseIndex)
                                            If IsNumeric(sPartResponse) Then
                                                For i = 0 To Len(sPartResponse) - 1
                                                    If sPartResponse.Substring(i, 1) = "0" Then
                                                        If Not m_oData.m_oSessionData.m_oQuestionData(iSessionCount).ZeroBased Then
                                                            sPartIndResp &= "10,"
                                                        Else
                                                            sPartIndResp &= "0,"
                                                        End If
                                                    Else
                                                        sPartIndResp &= sPartResponse.Substring(i, 1) & ","
                                                    End If

                                                Next i
                                                sPartIndResp = sPartIndResp.Remove(sPartIndResp.LastIndexOf(","))

                                            Else
                                                sPartIndResp = "-"
                                            End If
                                        Else
                                            sPartIndResp = StripVBChars(m_oData.m_oSessionData.m_oQuestionData(iSessionCount).Responses(iResponseIndex), " ", True, True)
                                        End If

                                    Else
                                        sPartIndResp = "-"

                                    End If

                                    If m_oData.m_oSessionData.m_oQuestionData(iSessionCount).Gradeable Then
                                        QuesView.Items(m_oData.m_oSessionData.m_oQuestionData(iSessionCount).QuestionNumber - 1).Tag = "Include"
                                    End If

                                End If

                                If m_oData.m_oSessionData.m_oQuestionData(iSessionCount).Gradeable And Not m_oData.m_oSessionData.m_oQuestionData(iSessionCount).Anonymous Then
                                    iCorrectAnswers += 1
                                End If
                            Next iSessionCount

                            ' The overall percentage is the device's TotalCorrect over the number
                            ' of gradeable non-anonymous questions. For example, 3 of 4 gives
                            ' "75%", and with none gradeable the cell shows "0". An anonymous
                            ' viewed question shows "NA" in both score cells.
                            If m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).Anonymous Then
                                oItem.SubItems(3).Text = "NA"
                                oItem.SubItems(4).Text = "NA"
                            Else

                                If iCorrectAnswers > 0 Then
                                    oItem.SubItems(3).Text = CType(Math.Round((m_oResponseDevices.DeviceData.GetDeviceInfo(sDeviceID).TotalCorrect / iCorrectAnswers) * 100, 2), String) & "%"
                                Else
                                    oItem.SubItems(3).Text = "0"
                                End If

                                ' Total points are the device's TotalPoints plus, when the
                                ' participant list has an initial-points column, Val of that
                                ' field. The format always shows at least two decimals and more
                                ' only when needed, so 12 gives "12.00" and 12.125 gives "12.125".
                                sTotPointValue = String.Format("{0:0.00##################}", m_oResponseDevices.DeviceData.GetDeviceInfo(sDeviceID).TotalPoints + IIf(m_oData.m_oCurrentParticipantList.HeaderIndex.IndexOf(DISPLAYTEXT("FieldInitPts")) >= 0, Val(m_oData.m_oCurrentParticipantList.GetParticipantInfo(sDeviceID).UserFields(m_oData.m_oCurrentParticipantList.HeaderIndex.IndexOf(DISPLAYTEXT("FieldInitPts")))), 0))
                                oItem.SubItems(4).Text = sTotPointValue

                            End If
                            ' Response time: both the response time and the question start are
                            ' divided by 10000000 before subtracting, and the result is rounded to
                            ' two places away from zero. For example, 75000000 against a start of
                            ' 50000000 gives "2.5". A time before the start, a conversion failure
                            ' or no response gives "0".
                            iResponseIndex = m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).DevicesResponded.IndexOf(sDeviceID)
                            If iResponseIndex >= 0 Then
                                sPartResponse = StripVBChars(m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).Responses(iResponseIndex), " ", True, True)
                                iResponseStartTime = m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).ParticipantTimes(iResponseIndex)
                                If m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).Type = "Q" AndAlso sPartResponse = "" Then
                                    sPartResponse = "-"
                                End If
                                Try
                                    If iResponseStartTime < m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).ResponsesStartTime Then
                                        sPartTime = "0"

                                    Else
                                        sPartTime = CType(Math.Round((iResponseStartTime / 10000000) - (m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).ResponsesStartTime / 10000000), 2, MidpointRounding.AwayFromZero), String)
                                    End If
                                Catch ex As Exception
                                    sPartTime = "0"
                                End Try

                            Else
                                sPartTime = "0"
                                sPartResponse = "-"
                            End If
                            ' Anonymous questions always show a time of "0".
                            oItem.SubItems(5).Text = IIf(m_oData.m_oSessionData.m_oQuestionData(m_iQuesViewIndex).Anonymous, "0", sPartTime)

                            ' Multi-select answers are shown with their characters reversed, so
                            ' "123" displays as "321"; RefreshIndView reverses them the same way
                            ' before mapping to answer text.
                            If m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).Type = "Q" Then
                                oItem.SubItems(6).Text = ReverseResponseString(sPartResponse)
                            Else
                                oItem.SubItems(6).Text = sPartResponse
                            End If

                            ' Must be False for the per-cell colours set below to be drawn;
                            ' otherwise the row style overrides the sub-item colours.
                            oItem.UseItemStyleForSubItems = False

                            ' Colours: no response, types "E" and "M", and ungradeable questions
                            ' get neutral colours. Otherwise sTotVal decides: "CORRECT" is green,
                            ' "INCORRECT" is red, and an empty sTotVal stays neutral. The Select
                            ' Case has only Case Else, so its body always runs.
                            If m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).DevicesResponded.Contains(sDeviceID) Then

                                If m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).Type = "E" OrElse _
                                    m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).Type = "M" OrElse _
                                    Not m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).Gradeable Then
                                    oItem.SubItems(6).BackColor = Color.FromKnownColor(KnownColor.Control)
                                    oItem.SubItems(6).ForeColor = Color.FromKnownColor(KnownColor.MenuText)

                                ElseIf iResponseIndex >= 0 Then

                                    sTotVal = ""
                                    sCurrentAnswer = UCase(m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).Responses(iResponseIndex))
                                    'If gradeable and MC then match answer selected by the user posted to the active question's
                                    'response array. color = green if value is found and > 0 (for correct values) <= 0 (for incorrect values)
                                    'color = red
                                    Select Case sCurrentAnswer
                                        Case Else
                                            If m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).Gradeable Then
                                                If m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).Type = "F" Then

                                                    ' Numeric fill-in answers are judged only when
                                                    ' NRAnswerValue is "correct" in any case, using
                                                    ' CheckNumericResponse against the range or the
                                                    ' exact answer; any other value leaves the cell
                                                    ' neutral.
                                                    If m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).IsNumericResponse Then
                                                        With m_oData.m_oSessionData.m_oQuestionData(oSessionIndex)
                                                            If .NRAnswerValue.ToLower = "correct" Then
                                                                If CheckNumericResponse(sCurrentAnswer, .RangeMax, .RangeMin, .NRCorrectAnswer) Then
                                                                    sTotVal = "CORRECT"
                                                                Else
                                                                    sTotVal = "INCORRECT"
                                                                End If
                                                            End If
                                                        End With
                                                    Else
                                                        ' Keyword fill-in answers share one value, so only
                                                        ' the first entry of AnswersValuesList matters. A
                                                        ' positive number or the exact string "Correct"
                                                        ' makes a listed keyword, or any answer when the
                                                        ' first keyword is empty, green and anything else
                                                        ' red. A negative value makes every answer red, and
                                                        ' zero leaves the cell neutral.
                                                        If (IsNumeric(m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).AnswersValuesList(0)) AndAlso CDbl(m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).AnswersValuesList(0)) > 0) OrElse _
                                                            m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).AnswersValuesList(0) = "Correct" Then
                                                            If m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).AnswersList.Contains(sCurrentAnswer) OrElse m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).AnswersList(0) = "" Then
                                                                sTotVal = "CORRECT"
                                                            Else
                                                                sTotVal = "INCORRECT"
                                                            End If
                                                        ElseIf IsNumeric(m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).AnswersValuesList(0)) Then
                                                            If CDbl(m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).AnswersValuesList(0)) < 0 Then
                                                                sTotVal = "INCORRECT"
                                                            End If
                                                        End If
                                                    End If

                                                Else

                                                    ' Choice answers are checked digit by digit from
                                                    ' left to right, with "0" read as 10 unless
                                                    ' zero-based. Any digit whose value is "INCORRECT"
                                                    ' or not positive turns the cell red and stops. A
                                                    ' "CORRECT" or positive digit sets green but keeps
                                                    ' checking, so a single wrong digit overrides
                                                    ' earlier correct ones.
                                                    If IsNumeric(sCurrentAnswer) Then
                                                        For i = 1 To Len(sCurrentAnswer)
                                                            sPartIndResp = Mid(sCurrentAnswer, i, 1)

                                                            If Not m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).ZeroBased Then
                                                                If sPartIndResp = "0" Then
                                                                    sPartIndResp = 10
                                                                End If
                                                            End If

                                                            ' If the answers are Correct and Incorrect the second clause ored with the first
                                                            If m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).AnswersValuesList(m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).AnswersList.IndexOf(CInt(sPartIndResp))).ToUpper = "INCORRECT" OrElse (IsNumeric(m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).AnswersValuesList(m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).AnswersList.IndexOf(CInt(sPartIndResp)))) AndAlso m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).AnswersValuesList(m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).AnswersList.IndexOf(CInt(sPartIndResp))) <= 0) Then
                                                                sTotVal = "INCORRECT"
                                                                Exit For

                                                            ElseIf m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).AnswersValuesList(m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).AnswersList.IndexOf(CInt(sPartIndResp))).ToUpper = "CORRECT" OrElse (IsNumeric(m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).AnswersValuesList(m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).AnswersList.IndexOf(CInt(sPartIndResp)))) AndAlso m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).AnswersValuesList(m_oData.m_oSessionData.m_oQuestionData(oSessionIndex).AnswersList.IndexOf(CInt(sPartIndResp))) > 0) Then
                                                                sTotVal = "CORRECT"

                                                            End If
                                                        Next i

                                                    End If
                                                End If
                                            End If
                                            If sTotVal.ToUpper = "CORRECT" Then
                                                oItem.SubItems(6).BackColor = Color.FromKnownColor(KnownColor.DarkSeaGreen)
                                                oItem.SubItems(6).ForeColor = Color.FromKnownColor(KnownColor.White)
                                            ElseIf sTotVal.ToUpper = "INCORRECT" Then
                                                oItem.SubItems(6).BackColor = Color.FromKnownColor(KnownColor.IndianRed)
                                                oItem.SubItems(6).ForeColor = Color.FromKnownColor(KnownColor.White)
                                            Else
                                                oItem.SubItems(6).BackColor = Color.FromKnownColor(KnownColor.Control)
                                                oItem.SubItems(6).ForeColor = Color.FromKnownColor(KnownColor.MenuText)
                                            End If
                                    End Select

                                Else
                                    oItem.SubItems(6).BackColor = Color.FromKnownColor(KnownColor.IndianRed)
                                    oItem.SubItems(6).ForeColor = Color.FromKnownColor(KnownColor.White)

                                End If
                            Else
                                oItem.SubItems(6).BackColor = Color.FromKnownColor(KnownColor.Control)
                                oItem.SubItems(6).ForeColor = Color.FromKnownColor(KnownColor.MenuText)
                            End If
                            oItem.UseItemStyleForSubItems = False

                        End If
                    End If
                Next iDeviceCount
            End If
        Catch

        End Try
        ' Reached after a normal finish, an anonymous early Exit For or a swallowed exception; it
        ' resumes drawing and hides the progress controls.
        PartView.EndUpdate()
        PartView.Refresh()

        ProgressBar1.Visible = False
        btnStopUpdate.Visible = False

        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' True only when RangeMin is non-empty and val is numeric within the inclusive range. For
    ''' example, min "5" and max "10" accept "10" and reject "10.5"; an empty RangeMin always gives
    ''' False.
    ''' </summary>
    Private Function InRange(ByVal Question As Data.QuestionInfo, ByVal val As String)
        If Question.RangeMin <> "" Then
            If IsNumeric(val) AndAlso CDbl(val) >= CDbl(Question.RangeMin) AndAlso CDbl(val) <= CDbl(Question.RangeMax) Then
                Return True
            Else
                Return False
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Appends characters from last to first; "321" comes from "123", and an empty string returns
    ''' empty.
    ''' </summary>
    Private Function ReverseResponseString(ByVal Responses As String) As String
        Dim intCount As Integer
        Dim sReversed As String = ""

        For intCount = Responses.Length - 1 To 0 Step -1
            sReversed &= Responses.Chars(intCount)
        Next

        Return sReversed
    End Function
    ''' <summary>
    ''' Fills IndView with one row per non-anonymous question, showing the given device's answer and
    ''' colouring it green or red when the question is gradeable. The answer number is converted to
    ''' answer text for "Q" and "W" questions. Types outside "Q", "F", "E" and "W" show the raw
    ''' response without grading. When the currently viewed question is anonymous the list is left
    ''' empty.
    ''' </summary>
    Public Sub RefreshIndView(ByVal DeviceID As String)
        IndView.BeginUpdate()
        Dim iSessionCount As Integer

        Try
            IndView.Items.Clear()
            If m_iQuesViewIndex >= 0 Then
                If m_oData.m_oSessionData.m_oQuestionData(m_iQuesViewIndex).Anonymous Then
                    Return
                End If
            End If
            For iSessionCount = 0 To m_oData.m_oSessionData.m_oQuestionData.Count - 1

                Dim oListItem As ListViewItem
                Dim sPartIndResp As String = ""
                Dim bInCorrectAnswered As Boolean = False
                Dim bAnswered As Boolean = False
                Dim iResponseInd As Integer
                Dim iTempI As Integer
                Dim sPartReversed As String
                Dim sSingleChar As String
                Dim sTotVal As String
                Dim sAnswerValue As String

                ' Anonymous questions get no row at all, so row positions in IndView do not
                ' necessarily match question numbers.
                If Not m_oData.m_oSessionData.m_oQuestionData(iSessionCount).Anonymous Then
                    iResponseInd = m_oData.m_oSessionData.m_oQuestionData(iSessionCount).DevicesResponded.IndexOf(DeviceID)
                    If m_oData.m_oSessionData.m_oQuestionData(iSessionCount).Type = "Q" OrElse m_oData.m_oSessionData.m_oQuestionData(iSessionCount).Type = "F" OrElse m_oData.m_oSessionData.m_oQuestionData(iSessionCount).Type = "E" OrElse m_oData.m_oSessionData.m_oQuestionData(iSessionCount).Type = "W" Then

                        ' The device must be in the device list, compared after LTrimZeros and
                        ' upper-casing, and must appear among the question's responders; otherwise
                        ' the cell shows "-".
                        If m_oResponseDevices.DeviceData.DeviceIDs.Contains(LTrimZeros(DeviceID).ToUpper) AndAlso iResponseInd >= 0 Then

                            With (m_oData.m_oSessionData.m_oQuestionData(iSessionCount))

                                Select Case .Type

                                    ' Fill-in: when the only keyword is empty every answer is
                                    ' green, and Exit Select leaves the inner Select straight
                                    ' away. Numeric responses that pass CheckNumericResponse take
                                    ' their colour from NRAnswerValue, while failures are red.
                                    ' Keyword answers found in AnswersList take the shared first
                                    ' value. An unlisted keyword is red.
                                    Case "F"
                                        sPartIndResp = StripVBChars(m_oData.m_oSessionData.m_oQuestionData(iSessionCount).Responses(iResponseInd), " ", True, True)
                                        Select Case sPartIndResp
                                            Case Else

                                                If m_oData.m_oSessionData.m_oQuestionData(iSessionCount).Gradeable Then
                                                    With m_oData.m_oSessionData.m_oQuestionData(iSessionCount)
                                                        If .AnswersList.Count = 1 Then
                                                            If m_oData.m_oSessionData.m_oQuestionData(iSessionCount).AnswersList(0) = "" Then
                                                                bAnswered = True
                                                                Exit Select
                                                            End If
                                                        End If
                                                    End With
                                                End If

                                                If m_oData.m_oSessionData.m_oQuestionData(iSessionCount).Gradeable Then
                                                    If m_oData.m_oSessionData.m_oQuestionData(iSessionCount).IsNumericResponse Then
                                                        If CheckNumericResponse(sPartIndResp, m_oData.m_oSessionData.m_oQuestionData(iSessionCount).RangeMax, m_oData.m_oSessionData.m_oQuestionData(iSessionCount).RangeMin, m_oData.m_oSessionData.m_oQuestionData(iSessionCount).NRCorrectAnswer) Then
                                                            If m_oData.m_oSessionData.m_oQuestionData(iSessionCount).NRAnswerValue.ToUpper = "INCORRECT" OrElse (IsNumeric(m_oData.m_oSessionData.m_oQuestionData(iSessionCount).NRAnswerValue) AndAlso m_oData.m_oSessionData.m_oQuestionData(iSessionCount).NRAnswerValue <= 0) Then
                                                                bInCorrectAnswered = True
                                                            ElseIf m_oData.m_oSessionData.m_oQuestionData(iSessionCount).NRAnswerValue.ToUpper = "CORRECT" OrElse (IsNumeric(m_oData.m_oSessionData.m_oQuestionData(iSessionCount).NRAnswerValue) AndAlso m_oData.m_oSessionData.m_oQuestionData(iSessionCount).NRAnswerValue > 0) Then
                                                                bAnswered = True
                                                            End If
                                                        Else
                                                            bInCorrectAnswered = True
                                                        End If
                                                    ElseIf m_oData.m_oSessionData.m_oQuestionData(iSessionCount).AnswersList.Contains(sPartIndResp.ToUpper) Then
                                                        sAnswerValue = m_oData.m_oSessionData.m_oQuestionData(iSessionCount).AnswersValuesList(0)
                                                        If sAnswerValue.ToUpper = "INCORRECT" OrElse (IsNumeric(sAnswerValue) AndAlso sAnswerValue <= 0) Then
                                                            bInCorrectAnswered = True
                                                        ElseIf sAnswerValue.ToUpper = "CORRECT" OrElse (IsNumeric(sAnswerValue) AndAlso sAnswerValue > 0) Then
                                                            bAnswered = True
                                                        End If
                                                    Else
                                                        bInCorrectAnswered = True
                                                    End If
                                                End If
                                        End Select

                                    ' Multi-character answers are reversed and mapped one
                                    ' character at a time. "0" becomes 10 unless zero-based, and
                                    ' the answer texts are joined with ", " and line breaks turned
                                    ' into spaces, so "21" shows answer 1's text then answer 2's.
                                    ' Any incorrect character clears the green flag afterwards.
                                    Case "Q"
                                        If Len(.Responses(iResponseInd)) > 1 Then
                                            sPartReversed = ReverseResponseString(m_oData.m_oSessionData.m_oQuestionData(iSessionCount).Responses(iResponseInd))

                                            For iTempI = 0 To Len(m_oData.m_oSessionData.m_oQuestionData(iSessionCount).Responses(iResponseInd)) - 1
                                                sSingleChar = sPartReversed.Substring(iTempI, 1)

                                                If Not .ZeroBased Then
                                                    If sSingleChar = "0" Then sSingleChar = 10
                                                End If

                                                If .Gradeable Then

                                                    If sSingleChar <> "" Then
                                                        sTotVal = .AnswersValuesList(.AnswersList.IndexOf(sSingleChar))
                                                        If sTotVal.ToUpper = "INCORRECT" OrElse (IsNumeric(sTotVal) AndAlso sTotVal <= 0) Then
                                                            bInCorrectAnswered = True
                                                        ElseIf sTotVal.ToUpper = "CORRECT" OrElse (IsNumeric(sTotVal) AndAlso sTotVal > 0) Then
                                                            bAnswered = True
                                                        End If

                                                    Else
                                                        bInCorrectAnswered = True
                                                    End If
                                                End If
                                                sPartIndResp &= .AnswersTextList(.AnswersList.IndexOf(CInt(sSingleChar))).Replace(vbVerticalTab, _
                                                                       " ").Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " ") & ", "

                                            Next iTempI

                                            sPartIndResp = sPartIndResp.Remove(sPartIndResp.LastIndexOf(","))
                                            If bInCorrectAnswered Then
                                                bAnswered = False
                                            End If

                                        Else

                                            ' Single answers are judged against their own value.
                                            ' After grading, an "INCORRECT" value marks red
                                            ' whether or not the question is gradeable. An empty
                                            ' response shows "-" with no colour.
                                            sPartIndResp = .Responses(iResponseInd)

                                            If sPartIndResp <> "" Then

                                                If .Gradeable Then

                                                    If sPartIndResp <> "" Then
                                                        If sPartIndResp = "0" Then
                                                            If Not .ZeroBased Then sPartIndResp = 10
                                                        End If

                                                        sTotVal = .AnswersValuesList(.AnswersList.IndexOf(sPartIndResp))
                                                        If sTotVal.ToUpper = "CORRECT" OrElse (IsNumeric(sTotVal) AndAlso sTotVal > 0) Then
                                                            bAnswered = True
                                                        ElseIf sTotVal.ToUpper = "INCORRECT" OrElse (IsNumeric(sTotVal) AndAlso sTotVal <= 0) Then
                                                            bInCorrectAnswered = True
                                                        End If
                                                    Else
                                                        bInCorrectAnswered = True
                                                    End If

                                                End If
                                                If .AnswersValuesList(.AnswersList.IndexOf(sPartIndResp)).ToUpper = "INCORRECT" Then
                                                    bInCorrectAnswered = True
                                                End If
                                            Else
                                                sPartIndResp = "-"
                                                bInCorrectAnswered = False
                                                bAnswered = False
                                            End If
                                        End If

                                    ' Word answers are never coloured: both flags stay False, "0"
                                    ' becomes 10 unless zero-based, and the number is replaced by
                                    ' its answer text further down.
                                    Case "W"
                                        bInCorrectAnswered = False
                                        bAnswered = False
                                        sPartIndResp = .Responses(iResponseInd)

                                        If sPartIndResp <> "" Then
                                            If sPartIndResp = "0" Then If Not .ZeroBased Then sPartIndResp = 10
                                        Else
                                            sPartIndResp = "-"
                                        End If

                                    ' Type "E" (the only remaining type on this path) shows the
                                    ' cleaned response, or "-" when empty, without grading.
                                    Case Else
                                        sPartIndResp = StripVBChars(m_oData.m_oSessionData.m_oQuestionData(iSessionCount).Responses(iResponseInd), " ", True, True)
                                        If sPartIndResp = "" Then
                                            sPartIndResp = "-"
                                        End If
                                        bInCorrectAnswered = False
                                        bAnswered = False
                                End Select
                            End With
                        Else

                            sPartIndResp = "-"
                            bInCorrectAnswered = False
                            bAnswered = False
                        End If

                        ' A single numeric "Q" answer or any "W" answer is swapped for its answer
                        ' text. Multi-select text built above is left alone because it is no
                        ' longer a number.
                        If (IsNumeric(sPartIndResp) AndAlso m_oData.m_oSessionData.m_oQuestionData(iSessionCount).Type = "Q") OrElse _
                            (m_oData.m_oSessionData.m_oQuestionData(iSessionCount).Type = "W" AndAlso sPartIndResp <> "-") Then
                            sPartIndResp = m_oData.m_oSessionData.m_oQuestionData(iSessionCount) _
                            .AnswersTextList(m_oData.m_oSessionData.m_oQuestionData(iSessionCount).AnswersList.IndexOf(CInt(sPartIndResp))).Replace(vbVerticalTab, _
                                                       " ").Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " ")
                        End If

                        ' Row caption is the question number and text, matching the "n) text" form
                        ' used in QuesView.
                        oListItem = IndView.Items.Add(m_oData.m_oSessionData.m_oQuestionData(iSessionCount).QuestionNumber & ") " & m_oData.m_oSessionData.m_oQuestionData(iSessionCount).QuestionText)
                        oListItem.UseItemStyleForSubItems = False

                        ' Red takes priority over green. A gradeable answer with neither flag set
                        ' keeps default colours, and a non-responder gets "-" in neutral colours.
                        If Not m_oData.m_oSessionData.m_oQuestionData(iSessionCount).DevicesResponded.Contains(LTrimZeros(DeviceID).ToUpper) Then
                            oListItem.SubItems.Add("-")
                            oListItem.SubItems(1).BackColor = Color.FromKnownColor(KnownColor.Control)
                            oListItem.SubItems(1).ForeColor = Color.FromKnownColor(KnownColor.MenuText)

                        Else

                            oListItem.SubItems.Add(sPartIndResp)
                            If m_oData.m_oSessionData.m_oQuestionData(iSessionCount).Gradeable Then

                                If bInCorrectAnswered Then
                                    oListItem.SubItems(1).BackColor = Color.FromKnownColor(KnownColor.IndianRed)
                                    oListItem.SubItems(1).ForeColor = Color.FromKnownColor(KnownColor.White)

                                ElseIf bAnswered Then
                                    oListItem.SubItems(1).BackColor = Color.FromKnownColor(KnownColor.DarkSeaGreen)
                                    oListItem.SubItems(1).ForeColor = Color.FromKnownColor(KnownColor.White)
                                End If
                            Else
                                oListItem.SubItems(1).BackColor = Color.FromKnownColor(KnownColor.Control)
                                oListItem.SubItems(1).ForeColor = Color.FromKnownColor(KnownColor.MenuText)
                            End If
                        End If
                    Else

                        ' Questions of other types: "M" always shows "-", others show the raw
                        ' response or "-" when it is empty.
                        If m_oData.m_oSessionData.m_oQuestionData(iSessionCount).Type = "M" Then
                            sPartIndResp = "-"

                        Else
                            sPartIndResp = m_oData.m_oSessionData.m_oQuestionData(iSessionCount).Responses(iResponseInd)
                            If sPartIndResp = "" Then sPartIndResp = "-"

                        End If

                        oListItem = IndView.Items.Add(m_oData.m_oSessionData.m_oQuestionData(iSessionCount).QuestionNumber & ") " & m_oData.m_oSessionData.m_oQuestionData(iSessionCount).QuestionText)
                        oListItem.UseItemStyleForSubItems = False
                        oListItem.SubItems.Add(sPartIndResp)
                        oListItem.SubItems(1).BackColor = Color.FromKnownColor(KnownColor.Control)
                        oListItem.SubItems(1).ForeColor = Color.FromKnownColor(KnownColor.MenuText)
                        oListItem.UseItemStyleForSubItems = False
                    End If
                End If
            Next

        Catch ex As Exception
        End Try
        ' Reached after the loop or a swallowed exception; the early Return for an anonymous
        ' viewed question leaves the method before this line.
        IndView.EndUpdate()
    End Sub

    Private Sub frmPartMonitor_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Lets a running participant update stop at its next device instead of touching a closing
        ' form.
        bStopUpdate = True
    End Sub

    ''' <summary>
    ''' Reruns the participant update only when the selected row differs from the viewed question.
    ''' m_bHold blocks nested selection events raised during the update's DoEvents calls. Clearing
    ''' the selection makes SelectedItems(0) throw, and the Catch then releases the guard.
    ''' CalcAccumGroupPercent must follow the update, because the update sets the "Include" tags it
    ''' reads.
    ''' </summary>
    Private Sub QuesView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles QuesView.SelectedIndexChanged
        Try
            If m_bHold Then Exit Sub
            If Not m_iQuesViewIndex = QuesView.SelectedItems(0).Index Then
                m_iQuesViewIndex = QuesView.SelectedItems(0).Index
                m_bHold = True
                QuesView.Refresh()
                UpdateParticipantListView()
                CalcAccumGroupPercent()
                m_bHold = False
            End If
        Catch ex As Exception
            m_bHold = False
        End Try
    End Sub

    ''' <summary>
    ''' The row Tag holds the device ID; an empty selection throws on SelectedItems(0) and is
    ''' ignored.
    ''' </summary>
    Private Sub PartView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PartView.SelectedIndexChanged
        Try
            RefreshIndView(CStr(PartView.SelectedItems(0).Tag))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' CloseForm runs here and again from FormClosing; it only sets flags, so running it twice is
    ''' harmless.
    ''' </summary>
    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        CloseForm()
        Me.Close()
    End Sub

    Private Sub frmPartMonitor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        CloseForm()
    End Sub

    ''' <summary>
    ''' Stops any participant update and sets m_bDontClosePolling to True on every path that closes
    ''' the form.
    ''' </summary>
    Private Sub CloseForm()

        bStopUpdate = True
        m_bDontClosePolling = True

    End Sub

    ''' <summary>
    ''' Resets all monitor state together. Session data, the node list and QuesView restart at the
    ''' same time so that question numbers and list rows stay aligned, and m_iQuesViewIndex returns
    ''' to -1.
    ''' </summary>
    Public Sub ClearPartMonInfo()

        m_oData.m_oSessionData.Clear()
        m_iQuesViewIndex = -1
        QuestionNodes.Clear()
        QuesView.Items.Clear()
        PartView.Items.Clear()
        IndView.Items.Clear()
        lblNo.Visible = True
        imgNone.Visible = True
        lblAccumGrpPercent.Text = DISPLAYTEXT("PartMon-AccumPerc") & " 0%"

    End Sub

    ''' <summary>
    ''' Averages the percentage column over rows tagged "Include" by stripping the trailing "%". For
    ''' example, "80%" and "60%" give 140 / 2 = "70%". A row whose text does not convert, such as
    ''' "-", adds nothing but still counts in the divisor. A zero sum shows "0%" without dividing.
    ''' </summary>
    Public Sub CalcAccumGroupPercent()

        Dim iAllGroups As Double = 0
        Dim iIncQues As Integer
        Dim iCount As Integer
        Dim iTestQuestionCount As Double
        iIncQues = 0
        QuesView.BeginUpdate()
        For iCount = 0 To QuesView.Items.Count - 1

            If QuesView.Items(iCount).Tag = "Include" Then
                iIncQues = iIncQues + 1

                Try
                    iTestQuestionCount = QuesView.Items(iCount).SubItems(1).Text.Substring(0, QuesView.Items(iCount).SubItems(1).Text.Length - 1)
                    iAllGroups = iAllGroups + iTestQuestionCount
                Catch ex As Exception
                End Try
            End If
        Next
        Try
            If iAllGroups = 0 Then
                lblAccumGrpPercent.Text = DISPLAYTEXT("PartMon-AccumPerc") & " 0%"

            Else
                lblAccumGrpPercent.Text = DISPLAYTEXT("PartMon-AccumPerc") & " " & CStr(Math.Round(iAllGroups / iIncQues, 2, MidpointRounding.AwayFromZero)) & "%"
            End If
        Catch ex As Exception
            lblAccumGrpPercent.Text = DISPLAYTEXT("PartMon-AccumPerc") & " 0%"

        End Try
        QuesView.EndUpdate()

    End Sub

    Private Sub frmPartMonitor_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        Dim scrCurrentScreen As Screen

        ' While PPApp reports at least one slide show window, the form moves to the top-right
        ' corner of the screen returned by GetScreen, unless that is the primary screen. For
        ' example, a working area starting at 1920 and 1920 wide puts a 400-wide form at Left
        ' 3440.
        If Me.Visible And PPApp.SlideShowWindows.Count > 0 Then

            scrCurrentScreen = GetScreen()
            If Not (scrCurrentScreen.Primary) Then
                Me.Left = scrCurrentScreen.WorkingArea.Left + (scrCurrentScreen.WorkingArea.Width - Me.Width)
                Me.Top = scrCurrentScreen.WorkingArea.Top
            End If

        End If

        ' Starting the timer instead of updating directly lets the form finish appearing before
        ' the lengthy participant update runs. The stop flag is cleared first so an earlier close
        ' request does not end the new run.
        If Me.Visible And QuesView.Items.Count > 0 Then
            bStopUpdate = False
            tmrBeginUpdate.Start()
        End If

    End Sub


    Private Sub btnStopUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStopUpdate.Click
        ' Read by the update loop after its next DoEvents, so the stop takes effect at the
        ' following device.
        bStopUpdate = True
    End Sub

    Private Sub tmrBeginUpdate_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrBeginUpdate.Tick
        ' Stopped first so each Show triggers a single update. Selecting the last row afterwards
        ' raises QuesView_SelectedIndexChanged, which reruns the update only if that row's index
        ' differs from m_iQuesViewIndex.
        tmrBeginUpdate.Stop()
        UpdateParticipantListView()
        If QuesView.SelectedItems.Count = 0 OrElse QuesView.SelectedIndices(0) < QuesView.Items.Count - 1 Then
            QuesView.Items(QuesView.Items.Count - 1).Selected = True
        End If
    End Sub
End Class
End Namespace
