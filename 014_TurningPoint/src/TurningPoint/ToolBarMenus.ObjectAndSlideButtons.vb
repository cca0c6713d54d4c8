' Handles the TurningPoint toolbar buttons in PowerPoint through the shared PPApp, m_oSlides,
' m_oSettings and m_oResponseReminders objects. One routine fills the participant-list box from a
' folder, and another removes the old command bar. The answer-now, countdown and response-counter
' handlers all follow one pattern. Each maps the clicked button's DescriptionText to a style,
' shows a progress form sized to the selected slides, and adds the reminder to each selected slide
' whose tags mark it as a suitable slide. The remaining buttons open dialogs or insert chart
' slides through InsertNewSlide; the two comparison buttons then tag, fill and chart the new
' slide.
#If (DEBUG) Then
#Const CONFIG = "Debug"
#Else
#Const CONFIG = "Release"
#End If

Imports System.Runtime.InteropServices

Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Office = Microsoft.Office.Core

Namespace TurningPoint
Partial Public Class ToolBarMenus

#Region "Properties"


#End Region

#Region "Methods"

    ''' <summary>
    ''' Rebuilds cboPList in a fixed order: the anonymous and automatic entries first, then the
    ''' sorted names of the .tpp and .tpl files in the participants folder, without their
    ''' extensions. For example, "Class A.tpp" is listed as "Class A".
    ''' </summary>
    Public Sub FillParticipantLists()

        Dim MyArray As ArrayList = New ArrayList()
        Dim intLoop As Int32
        Dim strParticipantsList() As String

        cboPList.Clear()

        ' GetFiles returns full paths, so the extension test below runs on the whole path. An
        ' exception from a missing folder is not caught here.
        strParticipantsList = System.IO.Directory.GetFiles(ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.Participants))
        For intLoop = 0 To strParticipantsList.Length - 1
            ' Paths with no dot are skipped. LastIndexOf takes the last dot, so "a.b.tpp" is
            ' tested as ".tpp", and ToLower makes ".TPL" match too.
            If strParticipantsList(intLoop).LastIndexOf(".") <> -1 Then
                If strParticipantsList(intLoop).Substring(strParticipantsList(intLoop).LastIndexOf(".")).ToLower = ".tpp" OrElse strParticipantsList(intLoop).Substring(strParticipantsList(intLoop).LastIndexOf(".")).ToLower = ".tpl" Then
                    ' Keeps only the file name (no folder), still with its extension.
                    MyArray.Add(IO.Path.GetFileName(strParticipantsList(intLoop)))
                End If
            End If
        Next
        ' The sort runs on names that still carry their extensions, so the list order is set
        ' before the extensions are stripped below.
        MyArray.Sort()

        'Add the Anonymous List and the Automatic List.
        cboPList.AddItem(CStr(DISPLAYTEXT("TBar-Anon")))
        cboPList.AddItem(CStr(DISPLAYTEXT("Auto")))
        For intLoop = 0 To MyArray.Count - 1
            ' Items are late-bound Objects here. Length - 4 strips the extension, and this works
            ' because both accepted extensions are four characters long including the dot. A file
            ' whose stripped name equals one of the two fixed entries, such as "Auto.tpl", is not
            ' added, so that name never appears twice.
            If MyArray.Item(intLoop).substring(0, MyArray.Item(intLoop).length - 4) <> DISPLAYTEXT("TBar-Anon") Then
                If MyArray.Item(intLoop).substring(0, MyArray.Item(intLoop).length - 4) <> DISPLAYTEXT("Auto") Then
                    cboPList.AddItem(MyArray.Item(intLoop).substring(0, MyArray.Item(intLoop).length - 4))
                End If
            End If
        Next
        MyArray = Nothing
    End Sub

    ''' <summary>
    ''' Returns True when nothing had to be deleted and False when any exception occurs.
    ''' </summary>
    Public Function DeleteCommandbar() As Boolean
        Try
            ' Val reads the leading number of the version string, so "11.0" gives 11 and the
            ' "TurningPoint" bar is deleted. For 12 and above nothing is deleted and the result is
            ' still True.
            If Val(PPApp.Version) < 12 Then
                PPApp.CommandBars.Item("TurningPoint").Delete()
            End If
            DeleteCommandbar = True
        Catch
            DeleteCommandbar = False
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Any DescriptionText not listed below leaves iStyle at its enum default of zero, and that
    ''' value is still applied. This handler also accepts slide type "M", which the countdown and
    ''' counter handlers do not.
    ''' </summary>
    Public Sub AnswerNowButtons_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
        Dim iStyle As ResponseReminders.AnswerNowStyle

        Select Case Ctrl.DescriptionText
            Case "Bevel"
                iStyle = ResponseReminders.AnswerNowStyle.Style_Bevel
            Case "Left Explosion"
                iStyle = ResponseReminders.AnswerNowStyle.Style_LeftExplosion
            Case "Right Explosion"
                iStyle = ResponseReminders.AnswerNowStyle.Style_RightExplosion
            Case "Scroll"
                iStyle = ResponseReminders.AnswerNowStyle.Style_Scroll
            Case "Bolt"
                iStyle = ResponseReminders.AnswerNowStyle.Style_Bolt
            Case "Prompt"
                iStyle = ResponseReminders.AnswerNowStyle.Style_Prompt
            Case "Moon"
                iStyle = ResponseReminders.AnswerNowStyle.Style_Moon
            Case "Sun"
                iStyle = ResponseReminders.AnswerNowStyle.Style_Sun
            Case "Banner"
                iStyle = ResponseReminders.AnswerNowStyle.Style_Banner
            Case "Marquis"
                iStyle = ResponseReminders.AnswerNowStyle.Style_Marquis
            Case "Smiley"
                iStyle = ResponseReminders.AnswerNowStyle.Style_Smiley
            Case "Twilight"
                iStyle = ResponseReminders.AnswerNowStyle.Style_Twilight
        End Select

        ' With no open presentation, the click does nothing beyond resolving the style.
        If PPApp.Presentations.Count > 0 Then
            Dim oSlide As PowerPoint.Slide
            Dim frmProgress As New frmProgress
            Try
                Dim intProgress As Integer = 1
                frmProgress.lblCaption.Text = CStr(DISPLAYTEXT("TBar-ProgressAnsNow"))
                frmProgress.PBar.Value = 0
                ' Value runs from 1 up to the number of selected slides, so it never exceeds
                ' Maximum. Any exception from reading the selection or from the loop goes to the
                ' Catch block, which closes the progress form and shows the message.
                frmProgress.PBar.Maximum = PPApp.ActiveWindow.Selection.SlideRange.Count
                frmProgress.Show()
                ' Lets the progress form paint before the loop keeps the UI thread busy.
                System.Windows.Forms.Application.DoEvents()

                For Each oSlide In PPApp.ActiveWindow.Selection.SlideRange
                    frmProgress.PBar.Value = intProgress
                    ' PowerPoint returns an empty string for a missing tag, so slides without a
                    ' SlideGUID are skipped without raising an error.
                    If oSlide.Tags("SlideGUID") <> "" Then
                        Dim strType As String
                        strType = oSlide.Tags("SlideType")
                        If strType = "Q" OrElse strType = "E" OrElse strType = "F" OrElse strType = "M" OrElse strType = "W" Then
                            m_oResponseReminders.AddAnswerNow(oSlide, iStyle)
                        End If
                    End If
                    intProgress = intProgress + 1
                Next
                frmProgress.Close()
                frmProgress = Nothing
                ' oSlide still holds the last slide from the loop. It is Nothing if the selection
                ' was empty.
                ReleaseCOMObjects(oSlide)

            Catch ex As Exception
                If frmProgress IsNot Nothing Then frmProgress.Close()
                System.Windows.Forms.MessageBox.Show(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Works the same way as AnswerNowButtons_Click, but only slide types Q, E, F and W receive the
    ''' reminder, through AddTranslatedCountdown.
    ''' </summary>
    Public Sub CountdownButtons_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
        Dim iStyle As ResponseReminders.CountdownStyle

        Select Case Ctrl.DescriptionText
            Case "Ball Drop"
                iStyle = ResponseReminders.CountdownStyle.Style_BallDrop
            Case "Letter"
                iStyle = ResponseReminders.CountdownStyle.Style_Letter
            Case "Clock"
                iStyle = ResponseReminders.CountdownStyle.Style_Clock
            Case "Hourglass"
                iStyle = ResponseReminders.CountdownStyle.Style_Hourglass
            Case "Timer"
                iStyle = ResponseReminders.CountdownStyle.Style_Timer
            Case "Candle"
                iStyle = ResponseReminders.CountdownStyle.Style_Candle
            Case "Sunset"
                iStyle = ResponseReminders.CountdownStyle.Style_Sunset
            Case "No Vote"
                iStyle = ResponseReminders.CountdownStyle.Style_NoVote
            Case "Logo"
                iStyle = ResponseReminders.CountdownStyle.Style_TurningPoint
            Case "Second Hand"
                iStyle = ResponseReminders.CountdownStyle.Style_SecondHand
            Case "Gemstone"
                iStyle = ResponseReminders.CountdownStyle.Style_Gemstone
        End Select

        If PPApp.Presentations.Count > 0 Then
            Dim oSlide As PowerPoint.Slide
            Dim frmProgress As New frmProgress
            Try
                Dim intProgress As Integer = 1
                frmProgress.lblCaption.Text = CStr(DISPLAYTEXT("TBar-ProgressCDown"))
                frmProgress.PBar.Value = 0
                frmProgress.PBar.Maximum = PPApp.ActiveWindow.Selection.SlideRange.Count
                frmProgress.Show()
                System.Windows.Forms.Application.DoEvents()

                For Each oSlide In PPApp.ActiveWindow.Selection.SlideRange
                    frmProgress.PBar.Value = intProgress
                    If oSlide.Tags("SlideGUID") <> "" Then
                        Dim strType As String
                        strType = oSlide.Tags("SlideType")
                        If strType = "Q" OrElse strType = "E" OrElse strType = "F" OrElse strType = "W" Then
                            m_oResponseReminders.AddTranslatedCountdown(oSlide, iStyle)
                        End If
                    End If
                    intProgress = intProgress + 1
                Next
                frmProgress.Close()
                frmProgress = Nothing
                ReleaseCOMObjects(oSlide)

            Catch ex As Exception
                ' Writes the full exception, including the stack trace, to the console; the user
                ' sees only the message.
                Console.WriteLine(ex.ToString)
                If frmProgress IsNot Nothing Then frmProgress.Close()
                System.Windows.Forms.MessageBox.Show(ex.Message)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Works the same way as the other reminder handlers. In addition, the value from
    ''' GetRange(False) is stored as ResponseCounterMax once, before the loop, so every slide
    ''' handled in one click uses the same maximum.
    ''' </summary>
    Public Sub RespCounterButtons_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
        Dim iStyle As ResponseReminders.RespCounterStyle

        Select Case Ctrl.DescriptionText
            Case "Flag Pole"
                iStyle = ResponseReminders.RespCounterStyle.Style_FlagPole
            Case "Meter"
                iStyle = ResponseReminders.RespCounterStyle.Style_Meter
            Case "Bubble"
                iStyle = ResponseReminders.RespCounterStyle.Style_Bubble
            Case "Gauge"
                iStyle = ResponseReminders.RespCounterStyle.Style_Gauge
            Case "Liquid"
                iStyle = ResponseReminders.RespCounterStyle.Style_Liquid
            Case "Tube"
                iStyle = ResponseReminders.RespCounterStyle.Style_Tube
        End Select

        If PPApp.Presentations.Count > 0 Then
            Dim intRange As Integer = GetRange(False)
            Dim oSlide As PowerPoint.Slide
            m_oResponseReminders.ResponseCounterMax = intRange
            Dim frmProgress As New frmProgress
            Try
                Dim intProgress As Integer = 1
                frmProgress.lblCaption.Text = CStr(DISPLAYTEXT("TBar-ProgressRespCount"))
                frmProgress.PBar.Value = 0
                frmProgress.PBar.Maximum = PPApp.ActiveWindow.Selection.SlideRange.Count
                frmProgress.Show()
                System.Windows.Forms.Application.DoEvents()

                For Each oSlide In PPApp.ActiveWindow.Selection.SlideRange
                    frmProgress.PBar.Value = intProgress
                    If oSlide.Tags("SlideGUID") <> "" Then
                        Dim strType As String
                        strType = oSlide.Tags("SlideType")
                        If strType = "Q" OrElse strType = "E" OrElse strType = "F" OrElse strType = "W" Then
                            m_oResponseReminders.AddResponseCounter(oSlide, iStyle)
                        End If
                    End If
                    intProgress = intProgress + 1
                Next

                frmProgress.Close()
                frmProgress = Nothing
                ReleaseCOMObjects(oSlide)
            Catch ex As Exception
                If frmProgress IsNot Nothing Then frmProgress.Close()
                System.Windows.Forms.MessageBox.Show(ex.Message)
            End Try
        End If
    End Sub

    Public Sub btnRespDeviceWiz_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
        ' Ignored while m_bResettingSession or m_bWSCExit is set.
        If m_bResettingSession Or m_bWSCExit Then Exit Sub

        CheckSlideEdit(False)

        Dim ri As Boolean
        ' m_bRISettings stays True only while the modal settings dialog is open, and it is reset
        ' right after the dialog closes.
        m_bRISettings = True
        m_ofrmSettings = New frmSettings
        ri = m_oSettings.UpdateNotification
        m_ofrmSettings.ShowDialog()
        m_ofrmSettings = Nothing
        m_bRISettings = False

        'Check if the presenter timer needs reseting
        If Not m_oSettings.PresentationSettings.EnablePresentervPad And m_oSettings.RDPresenterID = "" Or m_oSettings.PresentationSettings.EnablePresentervPad Then
            ' And binds tighter than Or, so this runs when EnablePresentervPad is on, which turns
            ' the timer on, or when it is off and RDPresenterID is empty, which turns the timer
            ' off. When the pad is off but a presenter ID is set, the timer keeps its current
            ' state.
            m_oPresenterTimer.Enabled = m_oSettings.PresentationSettings.EnablePresentervPad
        End If
    End Sub

    ''' <summary>
    ''' Shows the info dialog modally and then drops the reference.
    ''' </summary>
    Public Sub btnUpgrade_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
        Dim ofrm As New frmTPInfo
        ofrm.ShowDialog()
        ofrm = Nothing
    End Sub

    ''' <summary>
    ''' All the plain insert buttons pass the same fixed arguments to InsertNewSlide, and only the
    ''' slide type differs.
    ''' </summary>
    Public Sub btnVertical_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
        m_oSlides.InsertNewSlide(Slides.TPSlideType.StdVertical, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub

    Public Sub btnHorizontal_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
        m_oSlides.InsertNewSlide(Slides.TPSlideType.StdHorizontal, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub

    ''' <summary>
    ''' Runs only if the dialog returns OK. The new slide is tagged with the chosen demographic and
    ''' slide GUIDs, filled, and then charted. If any step fails, the partly built slide is deleted.
    ''' </summary>
    Public Sub btnDemoCompare_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
        Dim intSlideNumber As Integer
        Dim ofrmDemoCompare As New frmDemoCompare
        ofrmDemoCompare.ShowDialog()
        If ofrmDemoCompare.DialogResult = System.Windows.Forms.DialogResult.OK Then
            Try
                ' The returned number indexes ActivePresentation.Slides and is used for every
                ' later step.
                intSlideNumber = m_oSlides.InsertNewSlide(Slides.TPSlideType.DemographicComparison, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
                PPApp.ActivePresentation.Slides(intSlideNumber).Tags.Add("DCDemoGUID", ofrmDemoCompare.DemoGUID)
                PPApp.ActivePresentation.Slides(intSlideNumber).Tags.Add("DCSlideGUID", ofrmDemoCompare.SlideGUID)
                ' An empty ValueFormat tag falls back to the presentation's ChartValueFormat. A
                ' value of "0" selects the count string, and any other value selects the percent
                ' string.
                Dim strType As String = PPApp.ActivePresentation.Slides(intSlideNumber).Tags("ValueFormat")
                Dim strCountorPercent As String
                If strType = "" Then strType = m_oSettings.PresentationSettings.ChartValueFormat
                ' The count string, percent string and title tags are read only after this call
                ' has run.
                FillDemoCompareSlide(PPApp.ActivePresentation.Slides(intSlideNumber), True)
                If strType = "0" Then
                    strCountorPercent = PPApp.ActivePresentation.Slides(intSlideNumber).Tags("DCCountString")
                Else
                    strCountorPercent = PPApp.ActivePresentation.Slides(intSlideNumber).Tags("DCPercentString")
                End If
                ' vbVerticalTab is PowerPoint's in-paragraph line break. It is removed so the title is
                ' passed as one line.
                m_oCharts.PopulateDemoCompareChart(PPApp.ActivePresentation.Slides(intSlideNumber).Shapes("TPChart"), PPApp.ActivePresentation.Slides(intSlideNumber).Tags("DCTitle").Replace(vbVerticalTab, ""), strCountorPercent, strType, True)
            Catch ex As Exception
                ' intSlideNumber stays 0 if InsertNewSlide threw before returning, and then
                ' nothing is deleted.
                If intSlideNumber > 0 Then PPApp.ActivePresentation.Slides(intSlideNumber).Delete()
                System.Windows.Forms.MessageBox.Show(ex.Message)
            End Try
        End If
        ofrmDemoCompare = Nothing
    End Sub

    ''' <summary>
    ''' Follows the same sequence as btnDemoCompare_Click, using the Comp and CL tags and
    ''' FillComparativeLinkSlide. CheckSlideEdit(True) runs first, and there is no Try block, so
    ''' errors pass to the caller.
    ''' </summary>
    Public Sub btnCompare_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
        CheckSlideEdit(True)
        Dim intSlideNumber As Integer
        Dim ofrmCompareSlide As New frmCompareSlide
        ofrmCompareSlide.ShowDialog()
        If ofrmCompareSlide.DialogResult = System.Windows.Forms.DialogResult.OK Then
            intSlideNumber = m_oSlides.InsertNewSlide(Slides.TPSlideType.ComparativeLink, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
            ' The two GUIDs chosen in the dialog are stored as tags before
            ' FillComparativeLinkSlide runs.
            PPApp.ActivePresentation.Slides(intSlideNumber).Tags.Add("CompSlideGUID", ofrmCompareSlide.SlideGUID)
            PPApp.ActivePresentation.Slides(intSlideNumber).Tags.Add("CompLinkToGUID", ofrmCompareSlide.LinkGUID)
            Dim strType As String = PPApp.ActivePresentation.Slides(intSlideNumber).Tags("ValueFormat")
            Dim strCountorPercent As String
            If strType = "" Then strType = m_oSettings.PresentationSettings.ChartValueFormat
            FillComparativeLinkSlide(PPApp.ActivePresentation.Slides(intSlideNumber), True)
            ' As above, "0" selects the count string, and any other format, including the settings
            ' fallback, selects the percent string.
            If strType = "0" Then
                strCountorPercent = PPApp.ActivePresentation.Slides(intSlideNumber).Tags("CompCountString")
            Else
                strCountorPercent = PPApp.ActivePresentation.Slides(intSlideNumber).Tags("CompPercentString")
            End If
            ' Line breaks (vbVerticalTab) are removed from the title before it is passed to the chart.
            m_oCharts.PopulateComparativeLinkChart(PPApp.ActivePresentation.Slides(intSlideNumber).Shapes("TPChart"), PPApp.ActivePresentation.Slides(intSlideNumber).Tags("CLTitle").Replace(vbVerticalTab, ""), strCountorPercent, strType, True)
        End If
        ofrmCompareSlide = Nothing
    End Sub

    ''' <summary>
    ''' Inserts a StdOffset slide with the shared default arguments.
    ''' </summary>
    Public Sub btnOffset_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
        m_oSlides.InsertNewSlide(Slides.TPSlideType.StdOffset, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub

    ''' <summary>
    ''' The 3D button inserts the StdPie type and not Std3DPie.
    ''' </summary>
    Public Sub btn3D_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
        m_oSlides.InsertNewSlide(Slides.TPSlideType.StdPie, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub

    ''' <summary>
    ''' The D3D button inserts the Std3DPie type.
    ''' </summary>
    Public Sub btnD3D_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean)
        m_oSlides.InsertNewSlide(Slides.TPSlideType.Std3DPie, 2, False, "", "", 0, Nothing, False, True, Nothing, 0, False, False, Nothing)
    End Sub
End Class
End Namespace
