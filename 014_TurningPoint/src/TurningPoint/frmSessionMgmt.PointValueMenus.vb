' Provides the session-editing form's menu and keyboard actions: changing correct and incorrect
' point values, editing a question's keyword or numeric-range answer, showing point-value labels,
' checking typed point values, mapping shortcut keys to button and toolbar handlers, and updating
' export delimiters. Question data lives as XML elements in TPSessionManagementOther.m_oNode,
' indexed by the list-view row index of EditQuesView. Every edit follows the same order: write the
' new attribute or keyword text into that element, then rescore each child of its responses
' element through ReCalcResponsePoints. The point-value handlers then set m_bSessionEdited and
' re-run the question selection handler to refresh the display. The delimiter boxes write into
' TPSessionManagementOther.m_tExport and rebuild the export only when m_bDataLoaded is set.
Imports Microsoft.Office.Interop
Imports System.Xml
Imports System.IO
Imports Microsoft.VisualBasic
Imports System.Collections.Generic
Imports System.IO.Compression
Imports System.Security.Cryptography
Imports TurningPoint.ModuleExports
Imports System.Math
Imports TurningPoint.clsScoring


Namespace TurningPoint
Partial Public Class frmSessionMgmt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Asks once for a correct-answer point value, then applies it to every selected question and
    ''' rescores all of that question's responses. For example, typing "3.14159" passes the check
    ''' and is stored as 3.14.
    ''' </summary>
    Private Sub MenuItemChgCVal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemChgCVal.Click
        ' With nothing selected, a notice is shown and no question is touched.
        If EditQuesView.SelectedItems.Count = 0 Then
            TPMessageBox(DISPLAYTEXT("MnuNoItem"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If
        Dim bIsNumeric, bIsSpeedRes, bAnonymous, bZeroBased As Boolean
        Dim dbCVal, dbIVal, dblTemp As Double
        Dim strQuesType, strKeywords, strKeyvalue, strAnsVal() As String
        Dim i, iSRow As Integer
        Dim lStartTime, lEndTime As Long
        Dim x, y As Xml.XmlElement
        ' Holds up to ten answer values, at indexes 0 to 9, which are filled in the answers
        ' element's child order.
        ReDim strAnsVal(9)
        iSRow = EditQuesView.SelectedItems(0).Index
        Try
            Dim sVal As String
            sVal = (TPInputBox.ShowForm(DISPLAYTEXT("TP-Reps"), DISPLAYTEXT("Tbar-EnterPointVal"), "", False))

            ' VerifyPointValue returns False with no message for an empty entry, so a blank or
            ' cancelled prompt just leaves the handler.
            If VerifyPointValue(sVal) = True Then
                ' The stored value is rounded to two decimals, although the range check in
                ' VerifyPointValue rounds to three.
                dblTemp = Round(CDbl(sVal), 2)
            Else
                Exit Sub
            End If

            For Each Item As ListViewItem In EditQuesView.SelectedItems
                ' The new value is written before the attributes are read back, so the rescoring
                ' below sees the new cvalue together with the question's existing ivalue.
                TPSessionManagementOther.m_oNode(Item.Index).SetAttribute("cvalue", CStr(dblTemp))
                x = TPSessionManagementOther.m_oNode(Item.Index)
                ' Val reads the leading number of the text, so a missing attribute gives an empty
                ' string and therefore 0.
                dbCVal = Val(x.GetAttribute("cvalue"))
                dbIVal = Val(x.GetAttribute("ivalue"))
                strQuesType = x.GetAttribute("type")
                ' These are reset for each question so that flags and keywords from a previously
                ' processed question cannot carry over.
                bIsSpeedRes = False : bZeroBased = False
                strKeywords = Nothing : strKeyvalue = Nothing
                ' The speed and zero-based flags are read only for type "Q" questions and stay
                ' False for every other type.
                If strQuesType = "Q" Then
                    Try
                        ' CBool throws on a missing (empty) or non-boolean attribute, so the empty
                        ' Catch leaves the flag False.
                        bIsSpeedRes = CBool(x.GetAttribute("speed"))
                    Catch ex As Exception
                    End Try
                    Try
                        bZeroBased = CBool(x.GetAttribute("zerobased"))
                    Catch ex As Exception
                    End Try
                End If
                bAnonymous = False
                Try
                    bAnonymous = CBool(x.GetAttribute("anonymous"))
                Catch ex As Exception
                End Try
                ' The keywords element is optional, and both keyword values stay Nothing when it
                ' is absent.
                If Not x.SelectSingleNode("keywords") Is Nothing Then
                    y = x.SelectSingleNode("keywords")
                    strKeywords = y.InnerText
                    strKeyvalue = y.GetAttribute("value")
                End If
                y = x.SelectSingleNode("answers")
                i = 0
                If Not y Is Nothing Then
                    For Each a As XmlElement In y.ChildNodes
                        strAnsVal(i) = a.GetAttribute("value")
                        i = i + 1
                    Next
                End If
                ' Without a responses element the question keeps its new value but has nothing to
                ' rescore.
                y = x.SelectSingleNode("responses")
                If Not y Is Nothing Then
                    ' The response window times apply to every response of this question and are
                    ' passed through for speed-based scoring.
                    lStartTime = Val(y.GetAttribute("starttime"))
                    lEndTime = Val(y.GetAttribute("endtime"))
                    For Each a As XmlElement In y.ChildNodes
                        ' Each child of responses is one participant response, and the final False
                        ' marks this as not a numeric-range rescoring.
                        ReCalcResponsePoints(a, strQuesType, bAnonymous, bZeroBased, strKeywords, strKeyvalue,
                                             dbCVal, dbIVal, strAnsVal, bIsSpeedRes, lStartTime, lEndTime, False)
                    Next a
                End If
            Next
        Catch ex As Exception
            ' An exception stops the loop, so later selected questions keep their old values while
            ' earlier ones stay changed.
            TPMessageBox(ex.Message, DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End Try
        ' This is reached after the selected questions have been processed, or after an error
        ' once some values may already have changed. The selection
        ' handler is then re-run so the labels and lists show the new values.
        m_bSessionEdited = True
        EditQuesView_SelectedIndexChanged(EditQuesView, e)
    End Sub

    ''' <summary>
    ''' Mirrors the correct-value handler but writes the incorrect-answer point value (ivalue) to
    ''' every selected question before rescoring.
    ''' </summary>
    Private Sub MenuItemChgIVal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemChgIVal.Click
        If EditQuesView.SelectedItems.Count = 0 Then
            TPMessageBox(DISPLAYTEXT("MnuNoItem"), DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If
        Dim bIsNumeric, bAnonymous, bZeroBased As Boolean
        Dim dbCVal, dbIVal, dblTemp As Double
        Dim strQuesType, strKeywords, strKeyvalue, strAnsVal() As String
        Dim i, iSRow As Integer
        Dim lStartTime, lEndTime As Long
        Dim bIsSpeedRes As Boolean
        Dim x As Xml.XmlElement
        Dim item As ListViewItem
        Dim y, z, r As Xml.XmlElement
        ReDim strAnsVal(9)
        iSRow = EditQuesView.SelectedItems(0).Index
        Try
            Dim sVal As String
            sVal = (TPInputBox.ShowForm(DISPLAYTEXT("TP-Reps"), DISPLAYTEXT("Tbar-EnterPointVal"), "", False))
            ' Passes True as the optional flag, and the entry is held to the same -10000 to 10000
            ' range.
            If VerifyPointValue(sVal, True) = True Then
                dblTemp = Round(CDbl(sVal), 2)
            Else
                Exit Sub
            End If

            For Each item In EditQuesView.SelectedItems
                ' Storing ivalue first means the recalculation reads the new incorrect value along
                ' with the question's current cvalue.
                TPSessionManagementOther.m_oNode(item.Index).SetAttribute("ivalue", CStr(dblTemp))
                r = TPSessionManagementOther.m_oNode(item.Index)
                dbCVal = Val(r.GetAttribute("cvalue"))
                dbIVal = Val(r.GetAttribute("ivalue"))
                strQuesType = r.GetAttribute("type")
                bIsSpeedRes = False : bZeroBased = False
                strKeywords = Nothing : strKeyvalue = Nothing
                ' As in the correct-value handler, speed and zero-based flags apply only to type
                ' "Q" questions.
                If strQuesType = "Q" Then
                    Try
                        bIsSpeedRes = CBool(r.GetAttribute("speed"))
                    Catch ex As Exception
                    End Try
                    Try
                        bZeroBased = CBool(r.GetAttribute("zerobased"))
                    Catch ex As Exception
                    End Try
                End If
                bAnonymous = False
                Try
                    bAnonymous = CBool(r.GetAttribute("anonymous"))
                Catch ex As Exception
                End Try
                ' Keywords are copied only when the element exists, and otherwise both values stay
                ' Nothing for this question.
                If Not r.SelectSingleNode("keywords") Is Nothing Then
                    z = r.SelectSingleNode("keywords")
                    strKeywords = z.InnerText
                    strKeyvalue = z.GetAttribute("value")
                End If
                y = r.SelectSingleNode("answers")
                i = 0
                If Not y Is Nothing Then
                    For Each a As XmlElement In y.ChildNodes
                        strAnsVal(i) = a.GetAttribute("value")
                        i = i + 1
                    Next
                End If
                y = r.SelectSingleNode("responses")
                If Not y Is Nothing Then
                    lStartTime = Val(y.GetAttribute("starttime"))
                    lEndTime = Val(y.GetAttribute("endtime"))
                    ' Every response is rescored with the updated values, and False again selects
                    ' non-numeric scoring.
                    For Each a As XmlElement In y.ChildNodes
                        ReCalcResponsePoints(a, strQuesType, bAnonymous, bZeroBased, strKeywords, strKeyvalue,
                                             dbCVal, dbIVal, strAnsVal, bIsSpeedRes, lStartTime, lEndTime, False)
                    Next a
                End If
            Next
        Catch ex As Exception
            TPMessageBox(ex.Message, DISPLAYTEXT("TP-Reps"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End Try
        m_bSessionEdited = True
        ' Refreshes labels and lists from the edited XML, whether the loop finished or stopped on
        ' an error.
        EditQuesView_SelectedIndexChanged(EditQuesView, e)
    End Sub

    ''' <summary>
    ''' Rescores every response of the first selected question as type "F", reading keywords, point
    ''' values and time window straight from its XML element. The question must have a keywords
    ''' element with a value attribute, cvalue and ivalue attributes, and a responses element with
    ''' starttime and endtime. Otherwise a NullReferenceException reaches the caller.
    ''' </summary>
    Private Sub CallScoringRoutine(ByVal IsNumeric As Boolean)
        Dim intQueSelected As Integer
        Dim bitAnon, bZeroBased, bIsSpeedRes As Boolean
        intQueSelected = EditQuesView.SelectedItems(0).Index
        Try
            ' Attributes(...) gives Nothing for a missing attribute, so .Value throws and the
            ' empty Catch leaves the flag False.
            bitAnon = CBool(TPSessionManagementOther.m_oNode(intQueSelected).Attributes("anonymous").Value)
        Catch ex As Exception
        End Try
        Try
            bZeroBased = CBool(TPSessionManagementOther.m_oNode(intQueSelected).Attributes("zerobased").Value)
        Catch ex As Exception
        End Try
        Try
            bIsSpeedRes = CBool(TPSessionManagementOther.m_oNode(intQueSelected).GetAttribute("speed"))
        Catch ex As Exception
        End Try
        ' Enumerating the responses element walks its child nodes, one per response.
        For Each a As XmlElement In TPSessionManagementOther.m_oNode(intQueSelected).SelectSingleNode("responses")
            ' No answer-value array is passed, and IsNumeric is True when called from the range
            ' editor and False from the keyword editor.
            ReCalcResponsePoints(a, "F", bitAnon, bZeroBased,
                                 TPSessionManagementOther.m_oNode(intQueSelected).SelectSingleNode("keywords").InnerText,
                                 TPSessionManagementOther.m_oNode(intQueSelected).SelectSingleNode("keywords").Attributes("value").Value,
                                 TPSessionManagementOther.m_oNode(intQueSelected).Attributes("cvalue").Value,
                                 TPSessionManagementOther.m_oNode(intQueSelected).Attributes("ivalue").Value, Nothing,
                                 bIsSpeedRes, TPSessionManagementOther.m_oNode(intQueSelected).SelectSingleNode("responses").Attributes("starttime").Value,
                                 TPSessionManagementOther.m_oNode(intQueSelected).SelectSingleNode("responses").Attributes("endtime").Value, IsNumeric)
        Next
    End Sub

    ''' <summary>
    ''' Lets the user edit the first selected question's semicolon-separated keywords, normalises
    ''' the entry, stores it, shows it in the first row of EditAnsView and rescores the question.
    ''' </summary>
    Private Sub mnuChgKeys_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuChgKeys.Click
        Dim i As Integer
        Dim newEntry As String

        If EditQuesView.SelectedItems.Count < 1 Then Exit Sub
        i = EditQuesView.SelectedItems(0).Index
        ' The dialog is prefilled with the current keyword text, which requires the question to
        ' have a keywords element.
        Dim InputBox As TPInputBox = New TPInputBox("DraleZa", DISPLAYTEXT("EditSessEnterKeys"), TPSessionManagementOther.m_oNode(i).SelectSingleNode("keywords").InnerText, True)
        If i >= 0 Then
            InputBox.ShowDialog(Me)
            ' Both the UserCancelled flag and a Cancel dialog result end the handler without
            ' changes.
            If InputBox.UserCancelled = False Then
                If InputBox.DialogResult = System.Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                Else
                    newEntry = Trim(InputBox.ValueToReturn)
                    If newEntry = "" Then
                        ' A blank entry asks for confirmation and defaults to No. Answering Yes
                        ' keeps the stored keywords but still rescores.
                        If TPMessageBox(DISPLAYTEXT("EditSessEnterKeysWarn"), "DraleZa", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.No Then Exit Sub
                    End If
                    If newEntry <> "" Then
                        Dim stringarray As String()
                        Dim j As Integer
                        ' Each piece is trimmed and blank pieces are dropped. For example, " cat ;
                        ' ;dog; " splits into four pieces and builds "cat;dog;", which the
                        ' trailing-semicolon step turns into "cat;dog".
                        stringarray = Microsoft.VisualBasic.Split(newEntry, ";")
                        newEntry = ""
                        For j = 0 To stringarray.Length - 1
                            If Trim(stringarray(j)) <> "" Then
                                If j = stringarray.Length - 1 Then
                                    newEntry = newEntry & Trim(stringarray(j))
                                Else
                                    newEntry = newEntry & Trim(stringarray(j)) & ";"
                                End If
                            End If
                        Next
                        ' An entry made only of separators and spaces, such as ";;", leaves
                        ' without storing or rescoring.
                        If newEntry = "" Then Exit Sub
                        ' A trailing semicolon appears when the last piece was blank, because the
                        ' earlier pieces were each written with a separator.
                        If newEntry(newEntry.Length - 1) = ";" Then newEntry = newEntry.Remove(newEntry.LastIndexOf(";"))

                        TPSessionManagementOther.m_oNode(i).SelectSingleNode("keywords").InnerText = newEntry
                        ' The first row of EditAnsView displays the keyword text for this kind of
                        ' question.
                        EditAnsView.Items(0).Text = newEntry
                    ElseIf newEntry = "" Then
                    End If
                    Call CallScoringRoutine(False)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Edits the first selected question's numeric range, which is kept in the keywords text as one
    ''' to three semicolon-separated parts. The range dialog opens with those parts, the result is
    ''' stored back and the question is rescored as numeric.
    ''' </summary>
    Private Sub mnuChgRange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuChgRange.Click
        If EditQuesView.SelectedItems.Count < 1 Then Exit Sub
        Dim i As Integer
        i = EditQuesView.SelectedItems(0).Index
        Dim stringarray As String()
        Dim INumericRange As frmNumericResponse

        If i >= 0 Then
            stringarray = Microsoft.VisualBasic.Split(TPSessionManagementOther.m_oNode(i).SelectSingleNode("keywords").InnerText, ";")
            ' One stored part fills the dialog's first field. Two parts fill the second and third
            ' fields, leaving the first empty, and three parts fill all three.
            Select Case stringarray.Length
                Case 1
                    INumericRange = New frmNumericResponse(stringarray(0), "", "")
                Case 2
                    INumericRange = New frmNumericResponse("", stringarray(0), stringarray(1))
                Case 3
                    INumericRange = New frmNumericResponse(stringarray(0), stringarray(1), stringarray(2))
            End Select
            INumericRange.ShowDialog()
            stringarray = INumericRange.ReturnValuesArray
            ' When the dialog returns no array, or reports Cancel, the stored range stays
            ' unchanged.
            If stringarray IsNot Nothing Then
                If INumericRange.Cancel Then
                    Exit Sub
                End If
                ' The keyword text is cleared and rebuilt joined by semicolons without a trailing
                ' one, so {"5", "1", "10"} becomes "5;1;10".
                EditAnsView.Items(0).Text = ""
                TPSessionManagementOther.m_oNode(i).SelectSingleNode("keywords").InnerText = ""
                For j As Integer = 0 To stringarray.Length - 1
                    TPSessionManagementOther.m_oNode(i).SelectSingleNode("keywords").InnerText += IIf(j = stringarray.Length - 1, stringarray(j), stringarray(j) + ";")
                Next
                ' Rescoring runs on the stored text before the answer row is reformatted for
                ' display.
                Call CallScoringRoutine(True)
                EditAnsView.Items(0).Text = ReturnFormattedNumRespString(TPSessionManagementOther.m_oNode(i).SelectSingleNode("keywords").InnerText)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the question's correct and incorrect point values in lblCVal and lblIVal, using the
    ''' "no value" caption for any attribute that is missing or empty. For example, cvalue "2" with
    ''' no ivalue gives the correct-value caption followed by 2, plus the no-incorrect-value
    ''' caption.
    ''' </summary>
    Public Sub FillCorIncDefaultLabels(ByRef oQuesNode As System.Xml.XmlElement)
        If oQuesNode.HasAttribute("cvalue") OrElse oQuesNode.HasAttribute("ivalue") Then
            If oQuesNode.GetAttribute("cvalue") <> "" Then
                lblCVal.Text = DISPLAYTEXT("EQViewCVal") & oQuesNode.GetAttribute("cvalue")
            Else
                lblCVal.Text = DISPLAYTEXT("EQViewNoCVal")
            End If
            If oQuesNode.GetAttribute("ivalue") <> "" Then
                lblIVal.Text = DISPLAYTEXT("EQViewIVal") & oQuesNode.GetAttribute("ivalue")
            Else
                lblIVal.Text = DISPLAYTEXT("EQViewNoIVal")
            End If
        Else
            lblCVal.Text = DISPLAYTEXT("EQViewNoCVal")
            lblIVal.Text = DISPLAYTEXT("EQViewNoIVal")
        End If
    End Sub

    ''' <summary>
    ''' Both typed point-value prompts use this check. The range test uses the value rounded to
    ''' three decimals, so "10000.0004" rounds to 10000 and passes, while "10000.001" fails.
    ''' </summary>
    Public Function VerifyPointValue(ByVal sVal As String, Optional ByVal bInc As Boolean = False) As Boolean
        ' Verifies that sVal is numeric and in the proper range
        ' for a point value.
        If Not Microsoft.VisualBasic.IsNumeric(sVal) Then
            ' Empty input fails without a message, which lets callers treat a blank entry as a
            ' quiet cancel.
            If sVal <> "" Then TPMessageBox(DISPLAYTEXT("InvalidPointVal"), DISPLAYTEXT("MnuBadEntryTitle"),
                                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        Else
            Dim dblVal As Double = Round(CDbl(sVal), 3)
            ' Out-of-range values show the same message as non-numeric ones.
            If dblVal < -10000 OrElse dblVal > 10000 Then
                TPMessageBox(DISPLAYTEXT("InvalidPointVal"), DISPLAYTEXT("MnuBadEntryTitle"),
                                     MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Return False
            End If
            Return True
        End If
    End Function

    ''' <summary>
    ''' Maps form-level key presses to the same handlers that buttons and toolbar buttons use,
    ''' choosing the action from whichever panel is visible. Any exception raised by those handlers
    ''' is swallowed by the empty Catch.
    ''' </summary>
    Private Sub ShortcutKeyDownHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try

            Select Case e.KeyCode
                Case System.Windows.Forms.Keys.Home
                    ' in datascreange, back step once takes you to screen 5, with a click on cancel button
                    Dim iLoop As Integer
                    ' btnBack_Click is called five times whether or not the Back button is
                    ' enabled.
                    For iLoop = 1 To 5
                        btnBack_Click(sender, e)
                    Next
                Case Keys.Add, Keys.Oemplus
                    'Export Data Wizard : While focus is on the dgAnsBrkdwn
                    'shift + '+' shouldbe treated as '-' and '+' extends column 
                    'width and -collapses it 
                    If pnlExportStep3.Visible = True Then
                        If DataView.Focused Then
                            If e.Shift Then
                                Dim x As New ToolBarButtonClickEventArgs(ToolBarButton6)
                                Call ToolBar2_ButtonClick(sender, x)
                            Else
                                Dim x As New ToolBarButtonClickEventArgs(ToolBarButton5)
                                Call ToolBar2_ButtonClick(sender, x)
                            End If
                        End If
                        ' While export step 3 is visible, plus is consumed even when DataView
                        ' lacks focus.
                        Exit Sub
                    End If
                Case Keys.S
                    ' Ctrl+S uses the export step 4 toolbar action first and saves the edited
                    ' session only when that step is hidden.
                    If e.Control Then
                        'Export Data Wizard : While focus is on the tbScheme
                        If pnlExportStep4.Visible = True Then
                            Dim x As New ToolBarButtonClickEventArgs(ToolBarButton8)
                            Call ToolBar4_ButtonClick(sender, x)
                        ElseIf pnlEditSession.Visible = True Then
                            Call btnSaveEditedSession_Click(sender, e)
                        End If
                        Exit Sub
                    End If
                Case Keys.F1
                    ' F1 only sets the form's help string through HelpProvider1.
                    Me.HelpProvider1.SetHelpString(Me, DISPLAYTEXT("frmMainHelpProvider1String2"))
                Case Keys.F2
                    'Sessions node is focused
                    '(main,report node)
                    If pnlSessions.Visible = True Then
                        'Activate appropriate item in report pane 
                        'Import Sessions 
                        If BtnMerge.Visible Then
                            Call BtnMerge_Click(sender, e)
                            Exit Sub
                        End If
                        'Extract .ppp file 
                        If BtnExtractPPP.Visible Then
                            Call BtnExtractPPP_Click(sender, e)
                            Exit Sub
                        End If
                        'Extract session.xml file
                        If BtnExtractSessionXML.Visible Then
                            Call BtnExtractSessionXML_Click(sender, e)
                            Exit Sub
                        End If
                        'Extract participant list 
                        If BtnExtractPartList.Visible Then
                            Call btnExtractPartList_Click(sender, e)
                            Exit Sub
                        End If

                    ElseIf pnlSendSessionFiles.Visible = True Then
                        'Send Session Files
                        Call BtnSendFiles_Click(sender, e)
                        Exit Sub
                    ElseIf pnlEditSession.Visible = True Then
                        Call btnSaveEditedSession_Click(sender, e)
                        Exit Sub
                    End If
                    'Handle shortcut key for toolbar buttons 
                Case Keys.F3
                    'back in navigation pane 
                    If btnBack.Enabled Then
                        Call btnBack_Click(sender, e)
                        Exit Sub
                    End If
                Case Keys.F4, Keys.Enter, Keys.Return
                    'catches menu item Keys.Enter as well as function part of dialog
                    'forward in navigation pane 
                    If btnNext.Enabled AndAlso btnNext.Visible Then
                        Call btnNext_Click(sender, e)
                        Exit Sub
                    End If
                    ' Enter with no usable Next is re-dispatched as F2 through a recursive call,
                    ' so Enter performs the current panel's F2 action. F4 in that case does
                    ' nothing.
                    If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Return Then
                        Dim args As New System.Windows.Forms.KeyEventArgs(Keys.F2)
                        Call ShortcutKeyDownHandler(sender, args)
                    End If
                    Exit Sub
                Case Keys.F5
                    ' F5 reloads the session list when either session view is shown. On export
                    ' step 2 it refreshes participant info only when the second tab (index 1) is
                    ' selected.
                    If SessionView.Visible OrElse BackupView.Visible Then
                        'refresh current pane 
                        'refresh (main,sessions)
                        Call FillSessions(True)
                    ElseIf pnlExportStep2.Visible Then
                        If Me.TabData.SelectedIndex = 1 Then
                            Call RefreshExportPartInfo()
                        End If
                        Exit Sub
                    End If
                Case Keys.F6
                    'finish button in navigation pane 
                    If btnFinish.Visible Then
                        Call btnFinish_Click(sender, e)
                        Exit Sub
                    End If
                Case Keys.F7
                    'click on to open action in report pane
                    'Export Data Wizard: Load export scheme 
                    If pnlExportStep1.Visible Then
                        Dim x As New ToolBarButtonClickEventArgs(tbbOpenExportScheme)
                        Call ToolBar3_ButtonClick(sender, x)
                        Exit Sub
                    ElseIf pnlSessions.Visible Then
                        'Add session 
                        Dim x As New ToolBarButtonClickEventArgs(ToolBarButton11)
                        Call ToolBar5_ButtonClick(sender, x)
                        Exit Sub
                    End If
                Case Keys.Delete
                    'Export Data Wizard: Delete export scheme 
                    If pnlExportStep1.Visible Then
                        Dim x As New ToolBarButtonClickEventArgs(tbbDeleteExportScheme)
                        Call ToolBar3_ButtonClick(sender, x)
                        Exit Sub
                    ElseIf pnlExportStep3.Visible Then
                        'Delete response (while question table focused) 
                        If DataView.Focused Then
                            Dim x As New ToolBarButtonClickEventArgs(ToolBarButton9)
                            Call ToolBar2_ButtonClick(sender, x)
                            Exit Sub
                        End If
                    ElseIf pnlSessions.Visible = True Then
                        'Delete Session 
                        Dim x As New ToolBarButtonClickEventArgs(ToolBarButton12)
                        Call ToolBar5_ButtonClick(sender, x)
                        Exit Sub
                    End If
                Case Keys.Left
                    If pnlExportStep2.Visible Then
                        Me.TabData.Focus()
                        Exit Sub
                    End If
                Case Keys.Right
                    'Export Data Wizard: On question/answers table 
                    If pnlExportStep2.Visible Then
                        Me.TabData.Focus()
                        Exit Sub
                    End If
                Case Keys.Escape
                    ' Escape always goes to the Cancel handler, whatever panel is showing.
                    Call btnCancel_Click(sender, e)
            End Select
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' While the delete-session action is active, the include-PPT option is disabled when the
    ''' selected row is the current-session entry and enabled for any other row.
    ''' </summary>
    Private Sub SessionView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SessionView.SelectedIndexChanged
        If m_ButtonVal = e_DataAction.DeleteSession AndAlso SessionView.SelectedItems.Count > 0 Then
            'this was enabled in case user has 2 ipads plugged in and accidentally selects the current session
            'cant delete a session that doesnt exist!
            If SessionView.SelectedItems(0).Text = DISPLAYTEXT("CurSess") Then
                ChkIncludePPT.Enabled = False
            Else
                ChkIncludePPT.Enabled = True
            End If
        ElseIf m_ButtonVal = e_DataAction.ImportSession Then
        End If
    End Sub

    ''' <summary>
    ''' Every keystroke copies the text into the export's JoinDelimiter. The preview is rebuilt only
    ''' once data is loaded, and DoEvents lets the form repaint.
    ''' </summary>
    Private Sub txtJoin_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtJoin.TextChanged
        TPSessionManagementOther.m_tExport.JoinDelimiter = Me.txtJoin.Text
        If TPSessionManagementOther.m_bDataLoaded = True Then
            Call BuildExport(True)
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Accepts only numeric text for the fixed delimiter value and caps it at 999, and any
    ''' non-numeric text is cleared without updating the export.
    ''' </summary>
    Private Sub txtFixed_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFixed.TextChanged
        If IsNumeric(Me.txtFixed.Text) = True Then
            If Val(Me.txtFixed.Text) > 999 Then
                ' Assigning Text raises TextChanged again, so "1500" becomes "999" and the nested
                ' call stores 999 before this call does the same.
                Me.txtFixed.Text = 999
            End If
            ' The export setting is taken from the box text after any capping, so it never exceeds
            ' 999.
            TPSessionManagementOther.m_tExport.Delimiter = Me.txtFixed.Text
            If TPSessionManagementOther.m_bDataLoaded = True Then
                Call BuildExport(True)
                System.Windows.Forms.Application.DoEvents()
            End If
        Else
            Me.txtFixed.Text = ""
        End If
    End Sub

End Class
End Namespace
