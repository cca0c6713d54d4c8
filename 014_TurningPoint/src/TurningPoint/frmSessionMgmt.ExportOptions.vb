' Handles the export-options part of the session form: the six grade-scale lists, the delimited or
' fixed-width choice, the text qualifier, the email-send label and the export-scheme toolbar.
' Option handlers write each choice into the shared m_tExport record. Once m_bDataLoaded is set,
' they call BuildExport(True) so the preview follows every change. Score-list changes only raise
' m_bChanged. InitValues resets m_tExport, the grade scale m_tScale, the m_tExInfo load flags and
' m_bDataLoaded, and fills the two header-name collections if they are empty.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop

Imports Microsoft.Win32

Namespace TurningPoint
Partial Public Class frmSessionMgmt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the drop-down lists of the six grade boundaries from highest (txtScale5) to lowest
    ''' (txtScale0). Each list offers only values strictly between the boundary below and the one
    ''' above, so the boundaries stay in descending order. Each step reads the text of a list it has
    ''' just refilled, so the cascade must run top-down.
    ''' </summary>
    Private Sub ChangeScoreValues()
        Try
            Dim t As Integer
            ' Worked example: if txtScale4 reads 90, txtScale5 gets 100 down to 91. Then, with
            ' txtScale5 at 95 and txtScale3 at 80, txtScale4 gets 94 down to 81.
            t = CInt(txtScale4.Text)
            Dim y As Integer
            y = 100
            txtScale5.Items.Clear()
            Do While t < y
                txtScale5.Items.Add(y)
                y = y - 1
            Loop
            t = CInt(txtScale3.Text)
            y = CInt(CDbl(txtScale5.Text) - 1)
            txtScale4.Items.Clear()
            Do While t < y
                txtScale4.Items.Add(y)
                y = y - 1
            Loop
            t = CInt(txtScale2.Text)
            y = CInt(CDbl(txtScale4.Text) - 1)
            txtScale3.Items.Clear()
            Do While t < y
                txtScale3.Items.Add(y)
                y = y - 1
            Loop
            t = CInt(txtScale1.Text)
            y = CInt(CDbl(txtScale3.Text) - 1)
            txtScale2.Items.Clear()
            Do While t < y
                txtScale2.Items.Add(y)
                y = y - 1
            Loop
            t = CInt(txtScale0.Text)
            y = CInt(CDbl(txtScale2.Text) - 1)
            txtScale1.Items.Clear()
            Do While t < y
                txtScale1.Items.Add(y)
                y = y - 1
            Loop
            ' The lowest boundary has no list below it, so t = -1 lets its values run down to 0.
            t = -1
            y = CInt(CDbl(txtScale1.Text) - 1)
            txtScale0.Items.Clear()
            Do While t < y
                txtScale0.Items.Add(y)
                y = y - 1
            Loop
        Catch
        End Try
        ' This is set even when the rebuild stopped early.
        m_bChanged = True
    End Sub

    ''' <summary>
    ''' Every scale click rebuilds all six lists, not just the clicked one, because each range
    ''' depends on its neighbours.
    ''' </summary>
    Private Sub txtScale5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtScale5.Click
        ChangeScoreValues()
    End Sub

    Private Sub txtScale4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtScale4.Click
        ChangeScoreValues()
    End Sub

    Private Sub txtScale3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtScale3.Click
        ChangeScoreValues()
    End Sub

    Private Sub txtScale2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtScale2.Click
        ChangeScoreValues()
    End Sub

    Private Sub txtScale1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtScale1.Click
        ChangeScoreValues()
    End Sub

    Private Sub txtScale0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtScale0.Click
        ChangeScoreValues()
    End Sub

    Private Sub optDelFor_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optDelFor.CheckedChanged
        ' CheckedChanged also fires when the button is cleared, so work is done only for the
        ' button that became checked.
        If optDelFor.Checked Then
            m_tExport.DelimiterFormat = True
            pnlDelimiter.Enabled = True
            pnlFixed.Enabled = False
            If optDelimiter0.Checked Then
                m_tExport.Delimiter = ","
            End If
            If optDelimiter1.Checked Then
                m_tExport.Delimiter = ";"
            End If
            If optDelimiter2.Checked Then
                ' Chr(9) is a tab and Chr(32) is a space. The custom option takes txtDelimiter
                ' text as typed, with no check on length or content.
                m_tExport.Delimiter = Chr(9)
            End If
            If optDelimiter3.Checked Then
                m_tExport.Delimiter = Chr(32)
            End If
            If optDelimiter4.Checked Then
                m_tExport.Delimiter = txtDelimiter.Text
            End If
            ' Before data is loaded, only m_tExport is updated. The preview is rebuilt later, and
            ' DoEvents lets the form repaint after the rebuild.
            If m_bDataLoaded Then
                BuildExport(True)
                Application.DoEvents()
            End If
        End If
    End Sub
    Private Sub optFixWid_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optFixWid.CheckedChanged
        If optFixWid.Checked Then
            ' In fixed-width mode, the Delimiter field holds a run of spaces whose length grows
            ' with the option index, or the text of txtFixed.
            m_tExport.DelimiterFormat = False
            pnlFixed.Enabled = True
            pnlDelimiter.Enabled = False
            If optFixed0.Checked Then
                m_tExport.Delimiter = "     "
            End If
            If optFixed1.Checked Then
                m_tExport.Delimiter = "          "
            End If
            If optFixed2.Checked Then
                m_tExport.Delimiter = "               "
            End If
            If optFixed3.Checked Then
                m_tExport.Delimiter = "                    "
            End If
            If optFixed4.Checked Then
                m_tExport.Delimiter = txtFixed.Text
            End If
            If m_bDataLoaded Then
                BuildExport(True)
                Application.DoEvents()
            End If
        End If

    End Sub

    Private Sub lblEmailFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblEmailFile.Click
        Dim cView As ListView
        Dim sPath As String
        ' While m_bHold is set, the click is ignored.
        If m_bHold Then
        Else
            If optSessions.Checked Then
                cView = SessionView
                sPath = m_sMyDocs & "\Sessions\"
            Else
                cView = BackupView
                sPath = m_sMyDocs & "\Sessions\Backup\"
            End If
            ' The label turns blue and the UI is pumped for 200 ms as visible click feedback.
            ' Every exit path below restores black.
            lblEmailFile.ForeColor = Color.FromKnownColor(System.Drawing.KnownColor.Blue)
            Application.DoEvents()
            System.Threading.Thread.Sleep(200)
            ' Sending needs a non-blank address (after Trim) and at least one item in
            ' EmailSessionView. Otherwise a localized message is shown and nothing is sent.
            If Trim(TxtEmail.Text) = "" Then
                TPMessageBox(DISPLAYTEXT("lblEClkNoAdd"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                lblEmailFile.ForeColor = Color.Black
                Exit Sub
            Else
                If EmailSessionView.Items.Count = 0 Then
                    TPMessageBox(DISPLAYTEXT("lblEClkNoSess"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    lblEmailFile.ForeColor = Color.Black
                    Exit Sub
                Else
                    SendIt()
                End If
            End If
            lblEmailFile.ForeColor = Color.Black
        End If
    End Sub

    Private Sub ToolBar3_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar3.ButtonClick
        Dim l As Integer
        Dim bDel As Boolean = False
        ' The button's Tag picks the action: "Open Scheme" loads schemes, and any other button
        ' deletes the selected schemes.
        If e.Button.Tag = "Open Scheme" Then
            Call LoadSchemes()
        Else
            If SchemeView.SelectedItems.Count > 0 Then
                For l = 0 To SchemeView.SelectedItems.Count - 1
                    ' The scheme currently in use (m_sCurScheme) is never deleted. The user is
                    ' told instead.
                    If SchemeView.SelectedItems.Item(l).Text <> m_sCurScheme Then
                        ' The message box and DoEvents let other clicks run mid-delete.
                        ' m_bInDelete makes a re-entered delete beep and stop.
                        If m_bInDelete Then
                            Beep()
                            Exit Sub
                        End If
                        m_bInDelete = True
                        If TPMessageBox(DISPLAYTEXT("ExportDelWarn"), "TurningPoint", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                            ' The scheme file under the Export Schemes folder is passed to Recycle
                            ' only after a Yes answer. FillSchemes then refreshes the list.
                            Call Recycle(m_sMyDocs & "\Export Schemes\" & SchemeView.SelectedItems.Item(l).Text)
                            Application.DoEvents()
                            Call FillSchemes()
                        End If
                        m_bInDelete = False
                    Else
                        TPMessageBox(DISPLAYTEXT("TB3ClkCInUse"), DISPLAYTEXT("TB3ClkDataExp"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    End If
                Next l
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resets every export option, the grade scale and the load state to defaults. It also clears
    ''' the question/answer array and the participant-info flags.
    ''' </summary>
    Public Sub InitValues()
        Dim i As Integer
        m_lPartNum = 0
        m_sCurScheme = "none"
        m_iStepText(0) = DISPLAYTEXT("InitValsSel2Incl")
        m_iStepText(1) = DISPLAYTEXT("InitValsData")
        m_iStepText(2) = DISPLAYTEXT("InitValsOrderDelim")
        m_iStepText(3) = DISPLAYTEXT("InitValsFinalVerif")
        m_tScale.Max = 100
        m_bReLoadTotal = True
        optFixWid.Checked = True
        optFixed0.Checked = True
        optDelFor.Checked = True
        optDelimiter0.Checked = True
        optText0.Checked = True
        optJoin0.Checked = True
        m_dTotal = 0
        m_tExport.ScoreFormat = EXValType._ValsTotal
        m_tExport.DelimiterFormat = optDelFor.Checked
        m_tExport.Qualifier = """"
        m_tExport.JoinDelimiter = " "
        m_tExport.JustCorrect = False
        m_tExport.ShowAnswers = True
        m_tExport.HorizontalResults = True
        m_tExport.Questions = True
        m_tExport.Participants = True
        m_tExport.Responses = True
        m_tExport.CalculateType = CALCS.Correct
        m_bChanged = True ' forcing refresh later 
        m_bUseOrder = False
        m_bDataLoaded = False
        ' Default letter-grade lower bounds: a score of 85 out of 100 falls between BLow 80 and
        ' ALow 90.
        m_tScale.DLow = 60
        m_tScale.CLow = 70
        m_tScale.BLow = 80
        m_tScale.ALow = 90
        m_tScale.Max = 100
        m_tScale.TotalPoints = 100
        ' Only indices 1 to 19 are cleared. Index 0 is left unchanged.
        For i = 1 To 19
            m_bParticipantInfo(i) = False
        Next i
        m_tExInfo.QnALoaded = False
        m_tExInfo.PartLoaded = False
        m_tExInfo.ScoresLoaded = False
        ' Leaves m_tQnA with a single element at index 0.
        ReDim m_tQnA(0)
        Try
            ' Filled only when empty, so repeated InitValues calls add nothing. If an Add throws,
            ' the catch leaves the collection partly filled, and it is never refilled because it
            ' is no longer empty.
            If m_oHeaderDefs.Count = 0 Then
                m_oHeaderDefs.Add("firstname", DISPLAYTEXT("FName"))
                m_oHeaderDefs.Add("lastname", DISPLAYTEXT("LName"))
                m_oHeaderDefs.Add("weight", DISPLAYTEXT("VoteWeight"))
                m_oHeaderDefs.Add("company", DISPLAYTEXT("Co"))
                m_oHeaderDefs.Add("title", DISPLAYTEXT("title"))
                m_oHeaderDefs.Add("address1", DISPLAYTEXT("address1"))
                m_oHeaderDefs.Add("address2", DISPLAYTEXT("address2"))
                m_oHeaderDefs.Add("city", DISPLAYTEXT("City"))
                m_oHeaderDefs.Add("stateprovince", DISPLAYTEXT("stateprovince"))
                m_oHeaderDefs.Add("zippostalcode", DISPLAYTEXT("zippostalcode"))
                m_oHeaderDefs.Add("country", DISPLAYTEXT("Country"))
                m_oHeaderDefs.Add("phone", DISPLAYTEXT("phone1"))
                m_oHeaderDefs.Add("mobile", DISPLAYTEXT("mobile"))
                m_oHeaderDefs.Add("fax", DISPLAYTEXT("fax"))
                m_oHeaderDefs.Add("email", DISPLAYTEXT("email"))
                m_oHeaderDefs.Add("department", DISPLAYTEXT("department"))
                m_oHeaderDefs.Add("id", DISPLAYTEXT("id"))
                m_oHeaderDefs.Add("initialpoints", DISPLAYTEXT("FieldInitPts"))
                m_oHeaderDefs.Add("deviceid", DISPLAYTEXT("DevID"))
                m_oHeaderDefs.Add("userdata", DISPLAYTEXT("FieldUserData"))
                ' Both "id" and "studentid" pair with the same localized caption,
                ' DISPLAYTEXT("id").
                m_oHeaderDefs.Add("studentid", DISPLAYTEXT("id"))
            End If

            ' This holds the same pairs as m_oHeaderDefs, but with the arguments in opposite
            ' order, so captions and internal field names can be matched in either direction.
            If m_oHeaderFieldDefs.Count = 0 Then
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("DevID"), "deviceid")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("FName"), "firstname")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("LName"), "lastname")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("VoteWeight"), "weight")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("Co"), "company")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("title"), "title")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("address1"), "address1")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("address2"), "address2")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("City"), "city")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("stateprovince"), "stateprovince")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("zippostalcode"), "zippostalcode")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("Country"), "country")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("phone1"), "phone")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("mobile"), "mobile")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("fax"), "fax")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("email"), "email")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("department"), "department")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("id"), "id")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("FieldInitPts"), "initialpoints")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("FieldUserData"), "userdata")
                m_oHeaderFieldDefs.Add(DISPLAYTEXT("id"), "studentid")

            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The three qualifier handlers set a double quote, a single quote or nothing. Unlike the
    ''' format handlers, they do not test Checked, so they also run when their button is cleared.
    ''' </summary>
    Private Sub optText0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optText0.CheckedChanged
        m_tExport.Qualifier = """"
        If m_bDataLoaded Then
            BuildExport(True)
            Application.DoEvents()
        End If
    End Sub

    Private Sub optText1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optText1.CheckedChanged
        m_tExport.Qualifier = "'"
        If m_bDataLoaded Then
            BuildExport(True)
            Application.DoEvents()
        End If
    End Sub

    Private Sub optText2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optText2.CheckedChanged
        m_tExport.Qualifier = ""
        If m_bDataLoaded Then
            BuildExport(True)
            Application.DoEvents()
        End If
    End Sub

End Class
End Namespace
