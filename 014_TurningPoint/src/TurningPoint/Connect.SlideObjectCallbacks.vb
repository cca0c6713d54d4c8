' Ribbon button callbacks for a PowerPoint add-in. Most handlers pass a fixed label to a shared
' worker, which turns it into a style value and walks the slides selected in the active window,
' and a progress form tracks the count. For each eligible slide, the worker hands it to a shared
' member object (m_oResponseReminders, m_oResponseTable or m_oCAIndicators) or to a new
' StatObjects, which adds a countdown, response counter, response grid or table, correct-answer
' indicator or statistic. Which slides are eligible depends on their "SlideGUID", "SlideType" and
' sometimes "PictureSlide" tags. Each worker shows any exception in a message box and closes the
' progress form in its Finally block. The settings, text message and device handlers delegate
' straight to other members without a loop.
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Core
Imports Extensibility
Imports LicenseManager
Imports System.Data.OleDb
Imports ContextTaskPane
Imports TurningPoint.ResponseReminders
Imports TurningPoint.RespCounterModule
Imports TurningPoint.ResponseTableModule

Namespace TurningPoint
Partial Public Class Connect

#Region "Countdowns"
    'Medium countdowns
    Public Sub controlBallDrop(ByVal control As Microsoft.Office.Core.IRibbonControl)
        ' Each handler in this region passes a label that must match a Case in CountdownButtons
        ' exactly; a label with no match leaves oStyle at the enum's zero value.
        Call CountdownButtons("Ball Drop")

    End Sub
    Public Sub controlLetter(ByVal control As Microsoft.Office.Core.IRibbonControl)
        Call CountdownButtons("Letter")

    End Sub
    Public Sub controlClock(ByVal control As Microsoft.Office.Core.IRibbonControl)
        Call CountdownButtons("Clock")

    End Sub
    Public Sub controlHourGlass(ByVal control As Microsoft.Office.Core.IRibbonControl)
        Call CountdownButtons("Hourglass")

    End Sub
    Public Sub controlTimer(ByVal control As Microsoft.Office.Core.IRibbonControl)
        Call CountdownButtons("Timer")

    End Sub
    Public Sub controlCandle(ByVal control As Microsoft.Office.Core.IRibbonControl)
        Call CountdownButtons("Candle")

    End Sub
    Public Sub controlSunset(ByVal control As Microsoft.Office.Core.IRibbonControl)
        Call CountdownButtons("Sunset")

    End Sub
    Public Sub controlNoVote(ByVal control As Microsoft.Office.Core.IRibbonControl)
        Call CountdownButtons("No Vote")

    End Sub
    Public Sub controlLogo(ByVal control As Microsoft.Office.Core.IRibbonControl)
        Call CountdownButtons("Logo")

    End Sub
    Public Sub controlSecondHand(ByVal control As Microsoft.Office.Core.IRibbonControl)
        Call CountdownButtons("Second Hand")

    End Sub
    Public Sub controlGemstone(ByVal control As Microsoft.Office.Core.IRibbonControl)
        Call CountdownButtons("Gemstone")

    End Sub
    ''' <summary>
    ''' Picks the CountdownStyle first and then visits the selected slides one at a time, so every
    ''' slide in one run gets the same style.
    ''' </summary>
    Public Sub CountdownButtons(ByVal sDescriptionText As String)
        'This function will handle all countdown ribbon menus
        Dim oStyle As CountdownStyle
        'Set the countdown style
        Select Case sDescriptionText
            'large
            Case "Ball Drop" : oStyle = CountdownStyle.Style_BallDrop
            Case "Letter" : oStyle = CountdownStyle.Style_Letter
            Case "Clock" : oStyle = CountdownStyle.Style_Clock
            Case "Hourglass" : oStyle = CountdownStyle.Style_Hourglass
            Case "Timer" : oStyle = CountdownStyle.Style_Timer
            Case "Candle" : oStyle = CountdownStyle.Style_Candle
            Case "Sunset" : oStyle = CountdownStyle.Style_Sunset
            Case "No Vote" : oStyle = CountdownStyle.Style_NoVote
            Case "Logo" : oStyle = CountdownStyle.Style_TurningPoint
            Case "Second Hand" : oStyle = CountdownStyle.Style_SecondHand
            Case "Gemstone" : oStyle = CountdownStyle.Style_Gemstone
        End Select
        ' With no presentation open, nothing happens and no progress form is shown.
        If PPApp.Presentations.Count > 0 Then
            Dim frm As New frmProgress
            Try
                ' counter starts at 1 and is written to the bar before each slide is handled, so
                ' with 3 selected slides Maximum is 3 and the bar reads 1, 2, 3, ending full on
                ' the last slide.
                Dim counter As Integer = 1
                frm.lblCaption.Text = DISPLAYTEXT("TBar-ProgressCDown")
                frm.PBar.Value = 0
                ' The selection is read again on every use rather than cached; if reading its
                ' SlideRange throws, the Catch shows the message and Finally still closes the
                ' form.
                frm.PBar.Maximum = PPApp.ActiveWindow.Selection.SlideRange.Count
                frm.Show()
                ' DoEvents lets the new form paint before the loop occupies the UI thread.
                System.Windows.Forms.Application.DoEvents()
                For i As Integer = 1 To PPApp.ActiveWindow.Selection.SlideRange.Count
                    frm.PBar.Value = counter
                    ' A missing tag reads as an empty string in PowerPoint, so slides that lack a
                    ' SlideGUID tag are skipped.
                    If Not PPApp.ActiveWindow.Selection.SlideRange(i).Tags("SlideGUID") = "" Then
                        Select Case PPApp.ActiveWindow.Selection.SlideRange(i).Tags("SlideType")
                            ' Only slide types Q, E, F and W receive a countdown; any other type,
                            ' or a missing type, is passed over without a message.
                            Case "Q", "E", "F", "W"
                                m_oResponseReminders.AddTranslatedCountdown(PPApp.ActiveWindow.Selection.SlideRange(i), oStyle)
                        End Select
                    End If
                    counter = counter + 1
                Next
            Catch ex As Exception
                ' An exception stops the loop at the failing slide; slides handled before it keep
                ' their countdowns, because nothing is undone.
                System.Windows.Forms.MessageBox.Show(ex.Message)
            Finally
                ' Finally runs whether the loop ends normally or by an exception, so the progress
                ' form never stays open.
                frm.Close()
                frm = Nothing
            End Try
        End If
    End Sub
#End Region
#Region "Response Counters"
    'Medium response counters

    Public Sub controlFlagPole(ByVal control As Microsoft.Office.Core.IRibbonControl)
        ' Each handler in this region passes a label that must match a Case in RespCounterButtons
        ' exactly.
        Call RespCounterButtons("Flag Pole")

    End Sub
    Public Sub controlMeter(ByVal control As Microsoft.Office.Core.IRibbonControl)
        Call RespCounterButtons("Meter")

    End Sub
    Public Sub controlBubble(ByVal control As Microsoft.Office.Core.IRibbonControl)
        Call RespCounterButtons("Bubble")

    End Sub
    Public Sub controlGauge(ByVal control As Microsoft.Office.Core.IRibbonControl)
        Call RespCounterButtons("Gauge")

    End Sub
    Public Sub controlLiquid(ByVal control As Microsoft.Office.Core.IRibbonControl)
        Call RespCounterButtons("Liquid")

    End Sub
    Public Sub controlTube(ByVal control As Microsoft.Office.Core.IRibbonControl)
        Call RespCounterButtons("Tube")

    End Sub

    ''' <summary>
    ''' Same loop as CountdownButtons, but it adds response counters and first sets the shared
    ''' maximum they use.
    ''' </summary>
    Public Sub RespCounterButtons(ByVal sDescriptionText As String)
        Dim oStyle As RespCounterStyle

        'Set the response counter style
        Select Case sDescriptionText
            'large
            Case "Flag Pole" : oStyle = RespCounterStyle.Style_FlagPole
            Case "Meter" : oStyle = RespCounterStyle.Style_Meter
            Case "Bubble" : oStyle = RespCounterStyle.Style_Bubble
            Case "Gauge" : oStyle = RespCounterStyle.Style_Gauge
            Case "Liquid" : oStyle = RespCounterStyle.Style_Liquid
            Case "Tube" : oStyle = RespCounterStyle.Style_Tube
        End Select
        If PPApp.Presentations.Count > 0 Then
            ' Set once, before any counter is added, so every AddResponseCounter call in this run
            ' sees the same maximum; it is set even if no selected slide turns out to be eligible.
            m_oResponseReminders.ResponseCounterMax = ControlModule.GetRange(False)
            Dim frm As New frmProgress
            Try
                Dim counter As Integer = 1
                frm.lblCaption.Text = DISPLAYTEXT("TBar-ProgressRespCount")
                frm.PBar.Value = 0
                frm.PBar.Maximum = PPApp.ActiveWindow.Selection.SlideRange.Count
                frm.Show()
                System.Windows.Forms.Application.DoEvents()
                For i As Integer = 1 To PPApp.ActiveWindow.Selection.SlideRange.Count
                    frm.PBar.Value = counter
                    ' Slides are filtered the same way as for countdowns: a non-empty SlideGUID
                    ' and a type of Q, E, F or W.
                    If Not PPApp.ActiveWindow.Selection.SlideRange(i).Tags("SlideGUID") = "" Then
                        Select Case PPApp.ActiveWindow.Selection.SlideRange(i).Tags("SlideType")
                            Case "Q", "E", "F", "W"
                                m_oResponseReminders.AddResponseCounter(PPApp.ActiveWindow.Selection.SlideRange(i), oStyle)
                        End Select
                    End If
                    counter = counter + 1
                Next
            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show(ex.Message)
            Finally
                frm.Close()
                frm = Nothing
            End Try
        End If
    End Sub
#End Region
#Region "Response Tables"
    Public Sub controlFixedTable(ByVal control As Microsoft.Office.Core.IRibbonControl)
        ' The label is only compared against "TBar-Rotating" in AddResponseTable; any other text
        ' gives the fixed, range-list form.
        Call AddResponseTable("TBar-Fixed")

    End Sub
    Public Sub controlRotatingTable(ByVal control As Microsoft.Office.Core.IRibbonControl)
        Call AddResponseTable("TBar-Rotating")

    End Sub

    ''' <summary>
    ''' Unlike the countdown and counter workers, this loop does not check SlideGUID; the SlideType
    ''' tag alone decides.
    ''' </summary>
    Public Sub AddResponseGrid()
        'This macro will add the response grid/tile objects
        If PPApp.Presentations.Count > 0 Then
            Dim frm As New frmProgress
            Try
                Dim counter As Integer = 1
                ' This caption key is shared with AddTransNonResponseGrid and AddResponseTable, so
                ' all three show the same progress text.
                frm.lblCaption.Text = DISPLAYTEXT("TBar-ProgessAddRGrid")
                frm.PBar.Value = 0
                frm.PBar.Maximum = PPApp.ActiveWindow.Selection.SlideRange.Count
                frm.Show()
                System.Windows.Forms.Application.DoEvents()
                For i As Integer = 1 To PPApp.ActiveWindow.Selection.SlideRange.Count
                    frm.PBar.Value = counter
                    ' A slide without a SlideType tag reads as empty and matches no case.
                    Select Case PPApp.ActiveWindow.Selection.SlideRange(i).Tags("SlideType")
                        Case "Q", "E", "F", "W"
                            m_oResponseTable.AddTransRespGrid(PPApp.ActiveWindow.Selection.SlideRange(i))
                    End Select
                    counter = counter + 1
                Next
            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show(ex.Message)
            Finally
                frm.Close()
                frm = Nothing
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Same selection loop and type filter as AddResponseGrid, but it calls
    ''' m_oResponseTable.AddTransNonResponseGrid for each eligible slide.
    ''' </summary>
    Public Sub AddTransNonResponseGrid()
        'This procedure will add transparent tiles/objects capable of calling content slides
        'that were built dynamically - Not the response grid!!!
        If PPApp.Presentations.Count > 0 Then
            Dim frm As New frmProgress
            Try
                Dim counter As Integer = 1
                frm.lblCaption.Text = DISPLAYTEXT("TBar-ProgessAddRGrid")
                frm.PBar.Value = 0
                frm.PBar.Maximum = PPApp.ActiveWindow.Selection.SlideRange.Count
                frm.Show()
                System.Windows.Forms.Application.DoEvents()
                For i As Integer = 1 To PPApp.ActiveWindow.Selection.SlideRange.Count
                    frm.PBar.Value = counter
                    ' As in AddResponseGrid, there is no SlideGUID test here.
                    Select Case PPApp.ActiveWindow.Selection.SlideRange(i).Tags("SlideType")
                        Case "Q", "E", "F", "W"
                            m_oResponseTable.AddTransNonResponseGrid(PPApp.ActiveWindow.Selection.SlideRange(i))
                    End Select
                    counter = counter + 1
                Next
            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show(ex.Message)
            Finally
                frm.Close()
                frm = Nothing
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Adds a response table to each Q, E, F or W slide in the selection, in fixed or rotating form
    ''' according to the label.
    ''' </summary>
    Public Sub AddResponseTable(ByVal sDescriptionText As String)
        If PPApp.Presentations.Count > 0 Then
            Dim bRangeList As Boolean = True
            ' For example, "TBar-Fixed" keeps bRangeList True and "TBar-Rotating" sets it False;
            ' the flag is passed unchanged to every AddRespTable call.
            If sDescriptionText = "TBar-Rotating" Then bRangeList = False
            Dim frm As New frmProgress
            Try
                Dim counter As Integer = 1
                frm.lblCaption.Text = DISPLAYTEXT("TBar-ProgessAddRGrid")
                frm.PBar.Value = 0
                frm.PBar.Maximum = PPApp.ActiveWindow.Selection.SlideRange.Count
                frm.Show()
                System.Windows.Forms.Application.DoEvents()
                For i As Integer = 1 To PPApp.ActiveWindow.Selection.SlideRange.Count
                    frm.PBar.Value = counter
                    Select Case PPApp.ActiveWindow.Selection.SlideRange(i).Tags("SlideType")
                        Case "Q", "E", "F", "W"
                            m_oResponseTable.AddRespTable(PPApp.ActiveWindow.Selection.SlideRange(i), bRangeList)
                    End Select
                    counter = counter + 1
                Next
            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show(ex.Message)
            Finally
                frm.Close()
                frm = Nothing
            End Try
        End If
    End Sub

#End Region
#Region "Correct answer buttons"

    Public Sub controlRectangle(ByVal control As Microsoft.Office.Core.IRibbonControl)
        ' Each handler in this region passes a label that must match a Case in CorrectAnswer
        ' exactly.
        Call CorrectAnswer("Rectangle")

    End Sub
    Public Sub controlCheckmark(ByVal control As Microsoft.Office.Core.IRibbonControl)
        Call CorrectAnswer("Checkmark")

    End Sub
    Public Sub controlSmileyFace(ByVal control As Microsoft.Office.Core.IRibbonControl)
        Call CorrectAnswer("Smiley Face")

    End Sub
    Public Sub controlStar(ByVal control As Microsoft.Office.Core.IRibbonControl)
        Call CorrectAnswer("Star")

    End Sub
    Public Sub controlArrow(ByVal control As Microsoft.Office.Core.IRibbonControl)
        Call CorrectAnswer("Arrow")

    End Sub
    Public Sub controlBlinkingRectangle(ByVal control As Microsoft.Office.Core.IRibbonControl)
        Call CorrectAnswer("Blinking Rectangle")

    End Sub
    Public Sub controlCustomIndicator(ByVal control As Microsoft.Office.Core.IRibbonControl)
        Call CorrectAnswer("Custom")

    End Sub
    ''' <summary>
    ''' The indicator choice sits inside the Try, so the Custom file prompt happens before the
    ''' progress form appears, and a failure in the prompt is reported like any loop error.
    ''' </summary>
    Private Sub CorrectAnswer(ByVal sDescriptionText As String)
        If PPApp.Presentations.Count > 0 Then
            Dim frm As New frmProgress
            Try
                Dim counter As Integer = 1
                Dim oCAIndicator As CAnsIndicator.CAIndicator
                Dim sImageFile As String
                'Set the correct answer indicatore style
                Select Case sDescriptionText
                    'large
                    Case "Rectangle" : oCAIndicator = CAnsIndicator.CAIndicator.Rectangle
                    Case "Checkmark" : oCAIndicator = CAnsIndicator.CAIndicator.CheckMark
                    Case "Smiley Face" : oCAIndicator = CAnsIndicator.CAIndicator.Smiley
                    Case "Star" : oCAIndicator = CAnsIndicator.CAIndicator.Star
                    Case "Arrow" : oCAIndicator = CAnsIndicator.CAIndicator.Arrow
                    Case "Blinking Rectangle" : oCAIndicator = CAnsIndicator.CAIndicator.RectBlink
                    Case "Custom"
                        ' Only the Custom choice asks for a file, and the dialog opens in the
                        ' user's Documents folder.
                        Dim popen As New OpenFileDialog
                        popen.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                        popen.Filter = DISPLAYTEXT("TBar-ImageFiles") & "(*.bmp;*.jpg;*.gif;*.png;*.jpeg)|*.bmp;*.jpg;*.gif;*.png;*.jpeg"
                        popen.FilterIndex = 1
                        ' Cancelling leaves the Sub from inside the Try, so Finally still runs and
                        ' closes the progress form, which was never shown.
                        If popen.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
                        Try
                        Catch ex As Exception

                        End Try
                        ' sImageFile is assigned only on this path; for the built-in indicators it
                        ' stays Nothing when passed to AddIndicator.
                        sImageFile = popen.FileName
                        popen = Nothing
                        oCAIndicator = CAnsIndicator.CAIndicator.Custom
                End Select
                frm.lblCaption.Text = DISPLAYTEXT("TBar-ProgressAddCAInd")
                frm.PBar.Value = 0
                frm.PBar.Maximum = PPApp.ActiveWindow.Selection.SlideRange.Count
                frm.Show()
                System.Windows.Forms.Application.DoEvents()
                For i As Integer = 1 To PPApp.ActiveWindow.Selection.SlideRange.Count
                    frm.PBar.Value = counter
                    ' A slide qualifies only if it has a SlideGUID and its PictureSlide tag is not
                    ' "True"; both tags are read on every pass because And does not short-circuit.
                    If Not PPApp.ActiveWindow.Selection.SlideRange(i).Tags("SlideGUID") = "" And Not PPApp.ActiveWindow.Selection.SlideRange(i).Tags("PictureSlide") = "True" Then
                        ' Only question slides (type Q) get an indicator, unlike the Q, E, F and W
                        ' set used by the other workers.
                        Select Case PPApp.ActiveWindow.Selection.SlideRange(i).Tags("SlideType")
                            Case "Q" : m_oCAIndicators.AddIndicator(PPApp.ActiveWindow.Selection.SlideRange(i), oCAIndicator, sImageFile, False)
                        End Select
                    End If
                    counter = counter + 1
                Next
            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show(ex.Message)
            Finally
                frm.Close()
                frm = Nothing
            End Try
        End If
    End Sub
#End Region
#Region "Add statistics"
    'Adds statistic objects
    Public Sub controlMean(ByVal control As Microsoft.Office.Core.IRibbonControl)
        ' Each handler in this region passes a label that must match a Case in Stats exactly.
        Call Stats("Mean")

    End Sub
    Public Sub controlMedian(ByVal control As Microsoft.Office.Core.IRibbonControl)
        Call Stats("Median")

    End Sub
    Public Sub controlVariance(ByVal control As Microsoft.Office.Core.IRibbonControl)
        Call Stats("Variance")

    End Sub
    Public Sub controlStandardDeviation(ByVal control As Microsoft.Office.Core.IRibbonControl)
        Call Stats("StdDev")

    End Sub
    ''' <summary>
    ''' A new StatObjects is created on every call, even when no presentation is open, and it is
    ''' shared by every slide in the run.
    ''' </summary>
    Private Sub Stats(ByVal sDescriptionText As String)
        Dim oStatObject As New StatObjects
        If PPApp.Presentations.Count > 0 Then
            Dim frm As New frmProgress
            Try
                Dim counter As Integer = 1
                Dim oType As StatObjects.TPStatObjectType
                ' oType is chosen before the loop, so every qualifying slide in one run gets the
                ' same kind of statistic.
                Select Case sDescriptionText
                    Case "Mean" : oType = StatObjects.TPStatObjectType.Mean
                    Case "Median" : oType = StatObjects.TPStatObjectType.Median
                    Case "Variance" : oType = StatObjects.TPStatObjectType.Variance
                    Case "StdDev" : oType = StatObjects.TPStatObjectType.Stand_Dev
                End Select
                frm.lblCaption.Text = DISPLAYTEXT("Tbar-ProgressAddStats")
                frm.PBar.Value = 0
                frm.PBar.Maximum = PPApp.ActiveWindow.Selection.SlideRange.Count
                frm.Show()
                System.Windows.Forms.Application.DoEvents()
                For i As Integer = 1 To PPApp.ActiveWindow.Selection.SlideRange.Count
                    frm.PBar.Value = counter
                    ' Besides needing a SlideGUID, a slide must have the type Q to receive a
                    ' statistic.
                    If Not PPApp.ActiveWindow.Selection.SlideRange(i).Tags("SlideGUID") = "" Then
                        'Add Statistics to only Question slides
                        If PPApp.ActiveWindow.Selection.SlideRange(i).Tags("SlideType") = "Q" Then
                            oStatObject.AddStatObject(PPApp.ActiveWindow.Selection.SlideRange(i), oType)
                        End If
                    End If
                    counter = counter + 1
                Next
            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show(ex.Message)
            Finally
                frm.Close()
                frm = Nothing
            End Try
        End If
    End Sub
#End Region
#Region "Text Message Poll"
    Public Sub controlTextMessage(ByVal control As Microsoft.Office.Core.IRibbonControl)
        ' Passes Nothing and False instead of a real sender, so the called handler must not rely
        ' on them.
        m_oToolBarMenus.TextMessage_Click(Nothing, False)

    End Sub
#End Region
#Region "Settings"
    Public Sub controlEnableSettingsPane(ByVal control As Microsoft.Office.Core.IRibbonControl)
        'If using PPT 2007 we will only have one task pane type. If PPT 2010 we may have more than one.
        Dim pptVersion As Double = Val(PPApp.Version)
        Dim currentTP As Microsoft.Office.Core.CustomTaskPane
        If pptVersion = 12 Then
            ' This only ever makes the pane visible; it never hides it.
            If CTP.Visible = False Then
                CTP.Visible = True
            End If
        ElseIf pptVersion >= 14 Then
            ' The pane is looked up by the active presentation's "taskpanekey" tag; if the
            ' collection is Nothing or lacks that key, no pane is shown. AndAlso keeps Contains
            ' from running on a Nothing collection.
            If oCTPPanes IsNot Nothing AndAlso oCTPPanes.Contains(PPApp.ActivePresentation.Tags("taskpanekey")) Then
                currentTP = oCTPPanes(PPApp.ActivePresentation.Tags("taskpanekey"))
                currentTP.Visible = True
            End If
        End If
    End Sub

    Public Sub controlSettings(ByVal control As Microsoft.Office.Core.IRibbonControl)
        ' Delegates to the settings button handler with placeholder arguments, in the same way as
        ' the text message handler.
        m_oToolBarMenus.btnSettings_Click(Nothing, False)
    End Sub
#End Region
#Region "AcceptDevice"
    Public Sub controlAcceptDevice(ByVal control As Microsoft.Office.Core.IRibbonControl)
        ' Delegates directly to m_oResponseDevices, with no presentation check or progress form.
        m_oResponseDevices.ShowPresenterAuth()
    End Sub

#End Region

End Class
End Namespace
