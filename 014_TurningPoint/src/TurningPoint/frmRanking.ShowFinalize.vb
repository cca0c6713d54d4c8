' Summarizes the ranking wizard's choices on its last page and then copies the presentation's
' final slide to produce the ranking slides. ShowFinalize fills the review labels from the radio
' buttons, check box and text boxes, estimates the number of slides, and relabels the next button
' as Finish. When InsertTimer ticks, it pastes copies of the active presentation's last slide and
' tags each one. It then passes control to FinishBuilding or FinishBuilding2008 depending on
' m_oCharts.UseExcelCharts, clears m_bOnHold and closes the form.
Option Explicit On 

Imports Microsoft.Office.Interop

Namespace TurningPoint
Partial Public Class frmRanking
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Upper end of the range shown on the review page as "1 to maxR".
    ''' </summary>
    Dim maxR As Integer
    ''' <summary>
    ''' Cleared just before the form closes, once slide building has finished.
    ''' </summary>
    Dim m_bOnHold As Boolean

    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents PBar As System.Windows.Forms.ProgressBar
    Friend WithEvents InsertTimer As System.Windows.Forms.Timer

    Public Sub ShowFinalize()
        If RadioButton1.Checked = True Then
            If CheckBox1.Checked = True Then
                Label25.Text = CStr(DISPLAYTEXT("Ranking-ReviewStdXYZ"))
            Else
                Label25.Text = CStr(DISPLAYTEXT("Ranking-ReviewStdXY"))
            End If
        Else
            Label25.Text = CStr(DISPLAYTEXT("Ranking-ReviewPaired"))
        End If
        If RadioButton3.Checked = True Then
            Label31.Text = CStr(DISPLAYTEXT("Ranking-ReviewCriteria"))
        Else
            Label31.Text = CStr(DISPLAYTEXT("Ranking-ReviewList"))
        End If

        Label30.Text = TextBox1.Text & "."
        ' An empty TextBox2 shows the none text rather than a lone period.
        If TextBox2.Text = "" Then
            Label29.Text = CStr(DISPLAYTEXT("Ranking-ReviewNone"))
        Else
            Label29.Text = TextBox2.Text & "."
        End If
        If CheckBox1.Checked = True Then
            Label28.Text = TextBox3.Text & "."
        Else
            Label28.Text = CStr(DISPLAYTEXT("Ranking-ReviewNone"))
        End If
        ' Paired mode hides the range labels, so Label26 is only seen in the other mode.
        If RadioButton2.Checked = True Then
            Label17.Visible = False
            Label26.Visible = False
        Else
            Label17.Visible = True
            Label26.Visible = True
        End If
        Label27.Text = CStr(ListView.Items.Count) & " " & DISPLAYTEXT("Ranking-ReviewList")
        Label26.Text = "1 " & (DISPLAYTEXT("Ranking-To")) & " " & maxR & "."
        Dim slidecount As Integer
        'get number of slides WILL CREATE based on choices
        If CheckBox1.Checked = True Then
            slidecount = 3
        Else
            slidecount = 2
        End If
        ' An empty TextBox2 overrides the check box and leaves one slide per item or pair.
        If TextBox2.Text = "" Then
            slidecount = 1
        End If
        If Not RadioButton2.Checked Then
            Label24.Text = DISPLAYTEXT("Ranking-WizardWillCreate1") & " " & (ListView.Items.Count * slidecount) & " " & DISPLAYTEXT("Ranking-WizardWillCreate2")
        Else
            ' Paired mode counts each unordered pair once, n(n-1)/2 times slidecount; for example,
            ' 4 items at three slides each gives 4*3*0.5*3 = 18, against 12 in standard mode.
            ' Because n(n-1) is always even, the result is a whole number.
            Label24.Text = DISPLAYTEXT("Ranking-WizardWillCreate1") & " " & ((ListView.Items.Count - 1) * 0.5 * ListView.Items.Count * slidecount) & " " & DISPLAYTEXT("Ranking-WizardWillCreate2")
        End If
        Panel4.Focus()
        btnNext.Text = CStr(DISPLAYTEXT("Finish"))
    End Sub


    Private Sub InsertTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles InsertTimer.Tick
        ' Stopping first keeps the DoEvents calls below from delivering another tick and starting
        ' the build again.
        InsertTimer.Stop()
        ' The last slide is copied to the clipboard once, and every paste in the loop reuses it.
        PPApp.ActivePresentation.Slides(PPApp.ActivePresentation.Slides.Count).Copy()

        Dim i As Integer
        Dim T As PowerPoint.SlideRange
        ' Starting at 2 adds PBar.Maximum-1 copies, so with the original there are PBar.Maximum
        ' slides; a maximum below 2 skips the loop.
        For i = 2 To PBar.Maximum
            T = PPApp.ActivePresentation.Slides.Paste(-1)
            T.Tags.Add("SlideOrder", "2")
            ' Each copy gets its own GUID, written as 32 uppercase hex characters without hyphens.
            T.Tags.Add("SlideGUID", System.Guid.NewGuid.ToString.ToUpper.Replace("-", ""))
            Application.DoEvents()
        Next i

        PPApp.ActivePresentation.Slides(PPApp.ActivePresentation.Slides.Count).Select()

        Application.DoEvents()
        If m_oCharts.UseExcelCharts = False Then
            FinishBuilding()
        Else
            FinishBuilding2008()
        End If
        m_bOnHold = False
        Me.Close()
    End Sub

End Class
End Namespace
