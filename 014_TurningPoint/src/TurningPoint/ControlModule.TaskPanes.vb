Option Strict Off
Option Explicit On
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports TurningPoint.TPLimits
Imports System.Threading

Namespace TurningPoint
Partial Module ControlModule

#Region "Declares"

    'Added 3/4/2009 to store answer/participant task panes in a table for 2007 add-in
    'Must add a control class for each task pane instance; need to do this
    'so docked task panes don't disappear when presentation window/task is
    'changed

#End Region

#Region "TP 2007 TaskPane Creator subs"

    ''' <summary>
    ''' Panes are built only when m_bCreateTaskPane is set, a factory exists and the host reports
    ''' version 14. Any other case does nothing.
    ''' </summary>
    Public Sub CreateTaskPane(Optional ByVal sTPKey As String = "")
        If m_bCreateTaskPane Then
            Try
                If Not m_oCTPFactoryInst Is Nothing Then
                    If Val(PPApp.Version) = 14 Then

                        CTP = m_oCTPFactoryInst.CreateCTP("ContextTaskPane.TPActionPane", "TurningPoint 2008", Missing.Value)
                        m_oAnsTaskPane = CTP.ContentControl
                        'Note: For 2007, need to save the units to hashtables, keyed by presentation path
                        'so we don't lose these task panes when we change active presentations. 2003
                        'module level properties can be kept for just the actively displayed task pane.
                        If oAnsTaskPanes Is Nothing Then oAnsTaskPanes = New SortedList
                        ' SortedList.Add throws on a key that is already present. The catch below
                        ' shows the exception, and the later lists for that key are not filled.
                        oAnsTaskPanes.Add(sTPKey, m_oAnsTaskPane)
                        If oCTPPanes Is Nothing Then oCTPPanes = New SortedList
                        oCTPPanes.Add(sTPKey, CTP)

                        PTP = m_oCTPFactoryInst.CreateCTP("ContextTaskPane.PartTaskPane", "TurningPoint 2008 - " & DISPLAYTEXT("TaskPane-PartLists"), Missing.Value)
                        m_oPartTaskPane = PTP.ContentControl
                        If oPartTaskPanes Is Nothing Then oPartTaskPanes = New SortedList
                        oPartTaskPanes.Add(sTPKey, m_oPartTaskPane)
                        If oPTPPanes Is Nothing Then oPTPPanes = New SortedList
                        oPTPPanes.Add(sTPKey, PTP)
                        ' The four lists must hold the same keys, because RemoveTaskPane looks
                        ' each one up by sTPKey.
                        m_sCurrentTPKey = sTPKey

                        CTP.Width = 220
                        CTP.Visible = True
                        CTP.DockPositionRestrict = Microsoft.Office.Core.MsoCTPDockPositionRestrict.msoCTPDockPositionRestrictNoChange

                    End If
                End If
            Catch ex As Exception
                TPMessageBox(ex.ToString, "TurningPoint", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk, System.Windows.Forms.MessageBoxDefaultButton.Button1)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Each list is checked on its own, so a key present in only some lists still has those entries
    ''' removed. Any exception is swallowed and stops the remaining steps.
    ''' </summary>
    Public Sub RemoveTaskPane(ByVal sTPKey As String)

        Try
            ' This matches the version test in CreateTaskPane, so other versions register nothing
            ' here and remove nothing.
            If Val(PPApp.Version) = 14 Then
                Dim oAnsTaskPane As ContextTaskPane.TPActionPane
                If oAnsTaskPanes IsNot Nothing AndAlso oAnsTaskPanes.Contains(sTPKey) Then
                    oAnsTaskPane = oAnsTaskPanes(sTPKey)
                    oAnsTaskPane.Visible = False
                    oAnsTaskPane.Dispose()
                    oAnsTaskPane = Nothing
                    oAnsTaskPanes.Remove(sTPKey)
                End If
                Dim oPartTaskPane As ContextTaskPane.PartTaskPane
                If oPartTaskPanes IsNot Nothing AndAlso oPartTaskPanes.Contains(sTPKey) Then
                    oPartTaskPane = oPartTaskPanes(sTPKey)
                    oPartTaskPane.Visible = False
                    oPartTaskPane.Dispose()
                    oPartTaskPane = Nothing
                    oPartTaskPanes.Remove(sTPKey)
                End If
                Dim oCTP As Microsoft.Office.Core.CustomTaskPane
                If oCTPPanes IsNot Nothing AndAlso oCTPPanes.Contains(sTPKey) Then
                    oCTP = oCTPPanes(sTPKey)
                    oCTP.Visible = False
                    oCTP.Delete()
                    oCTPPanes.Remove(sTPKey)
                End If
                Dim oPTP As Microsoft.Office.Core.CustomTaskPane
                If oPTPPanes IsNot Nothing AndAlso oPTPPanes.Contains(sTPKey) Then
                    oPTP = oPTPPanes(sTPKey)
                    oPTP.Visible = False
                    oPTP.Delete()
                    oPTPPanes.Remove(sTPKey)
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Does nothing unless the show slide carries a non-empty SlideGUID tag. A missing
    ''' m_oCurrentShowSlide ends in the outer catch.
    ''' </summary>
    Public Sub RefreshSlide2007()
        'Somehow answer changes in light tables does not refresh
        'the text on a slide in a slide show, if using 2007.
        'This seems to be a bug in 2007, but can be solved by
        'switching to an alternate slide for a moment (can't refresh with
        'the current slide, even though it is changed)
        Try
            If m_oCurrentShowSlide.Tags.Item("SlideGUID") IsNot Nothing AndAlso m_oCurrentShowSlide.Tags.Item("SlideGUID") <> "" Then
                Dim oSlide As PowerPoint.Slide
                ' A blank slide is added at the end only as a temporary target for switching away
                ' and back.
                oSlide = PPApp.ActivePresentation.Slides.Add(PPApp.ActivePresentation.Slides.Count + 1, PowerPoint.PpSlideLayout.ppLayoutBlank)
                Try
                    PPApp.ActivePresentation.Windows(1).View.Slide = oSlide
                    System.Windows.Forms.Application.DoEvents()
                Catch ex As Exception
                End Try
                ' This is outside the inner Try so the temporary slide is deleted even when
                ' switching the view failed.
                oSlide.Delete()
                Try
                    PPApp.ActivePresentation.Windows(1).View.Slide = m_oCurrentShowSlide
                    ' The show window is activated again so focus returns to the slide show after
                    ' the view change.
                    PPApp.ActivePresentation.SlideShowWindow.Activate()
                    System.Windows.Forms.Application.DoEvents()
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Falls back to the primary screen when a secondary monitor is requested but only one screen
    ''' exists.
    ''' </summary>
    Public Function GetScreen() As System.Windows.Forms.Screen
        Dim oScreen As System.Windows.Forms.Screen

        If m_oSettings.PresentationSettings.UseSecondaryMonitor Then
            If System.Windows.Forms.Screen.AllScreens.Length > 1 Then
                oScreen = System.Windows.Forms.Screen.AllScreens(1)
            Else
                oScreen = System.Windows.Forms.Screen.PrimaryScreen()
            End If
        Else
            oScreen = System.Windows.Forms.Screen.PrimaryScreen()
        End If
        Return oScreen
    End Function

    ''' <summary>
    ''' Returns -1 when the file is open in PowerPoint or does not exist. Otherwise it returns 0
    ''' once the shell call has been made, whatever that call's outcome.
    ''' </summary>
    Public Function Recycle(ByRef sPath As String) As Integer
        ' DESCRIPTION :   This function deletes files.
        '                 They can go to the recycle bin
        '                 or can be completely deleted.
        ' PARAMETERS  :   sPath - file to delete
        Dim SHFileOp As SHFILEOPSTRUCT
        Dim tempPres As PowerPoint.Presentation

        'First check to see if the presentation is open (use total list of presentations)
        Dim i As Integer
        Dim Count As Integer = PPApp.Presentations.Count
        For i = 1 To Count
            tempPres = PPApp.Presentations(i)
            ' The path must match FullName exactly, so an open presentation is never passed to the
            ' shell.
            If tempPres.FullName = sPath Then
                Return -1
            End If
        Next

        'If not open, then ask user to verify deletion and delete if told to
        If Not (File.Exists(sPath)) Then
            TPMessageBox(DISPLAYTEXT("CtlMod-CouldNotFind") & " " & sPath & "." & vbCrLf & DISPLAYTEXT("CtlMod-VrfyPath"), "TurningPoint", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk, System.Windows.Forms.MessageBoxDefaultButton.Button1)
            Return -1
        End If
        With SHFileOp
            .wFunc = 3
            ' SHFileOperation reads pFrom as a list ending in two nulls, so one is appended here.
            .pFrom = sPath & vbNullChar
            .pTo = vbNullChar
            .fFlags = 80
            .lpszProgressTitle = DISPLAYTEXT("CtlMod-Sending") & " " & sPath & " " & DISPLAYTEXT("CtlMod-2RcyclBin")
        End With
        Try
            SHFileOperation(SHFileOp)
        Catch ex As Exception

        End Try

        Return 0
    End Function

    ''' <summary>
    ''' Strips leading "0" characters: "0042" gives "42". A string of only zeros, such as "000",
    ''' comes back unchanged, and an empty string comes back empty. Nothing throws on Nothing.
    ''' </summary>
    Public Function LTrimZeros(ByVal CurString As String) As String
        Dim nCounter As Integer
        For nCounter = 0 To CurString.Length - 1
            If CurString.Substring(nCounter, 1) <> "0" Then
                Return CurString.Substring(nCounter)
            End If
        Next
        Return CurString
    End Function

#Region "2007 Add-In App Event Subs"

    ''' <summary>
    ''' There is no error handling here. If the slide has no shape named "TPAnswers", or no shape
    ''' named "AnswersAlias" when AutoUpdateAliases is set, the error reaches the caller.
    ''' </summary>
    Private Sub UpdateTags()
        'unique to 2007, had to add placeholder shape tags
        'because the textbox date was not being deleted with slides
        'cut from one presentation and pasted into another
        Dim saLines() As String

        saLines = Split(m_oCurrentSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Text, vbCrLf)
        m_oCurrentSlide.Shapes.Item("TPAnswers").Tags.Add("AnswerText", m_oCurrentSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Text)
        If m_oCurrentSlide.Tags.Item("AutoUpdateAliases") <> "" Then
            m_oCurrentSlide.Shapes.Item("AnswersAlias").Tags.Add("AnswerText", m_oCurrentSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Text)
        End If
    End Sub

    Private Sub PPApp_PresentationSave(ByVal Pres As PowerPoint.Presentation) Handles PPApp.PresentationSave
    End Sub

    Public Sub PPApp_SlideSelectionChanged(ByVal SldRange As PowerPoint.SlideRange) Handles PPApp.SlideSelectionChanged
        'note that the selection can be different than the active slide!
        'not an issue if you keyed the event trigger off of the active slide's deletion
        'note that the argument for the active slide change event is slide, as opposed
        'to SlideRange for selectionchanged.
        Try
            ' Login slides are updated only when exactly one slide is selected. ResetCombos still
            ' runs for any selection.
            If SldRange.Count = 1 AndAlso SldRange.Item(1).Tags.Item("SlideType") = "V" Then
                UpdateLoginSlide(SldRange.Item(1))
            End If
            If Not (m_oAnsTaskPane Is Nothing) Then
                m_oAnsTaskPane.ResetCombos()
            End If
            If SldRange.Count = 1 Then
                CheckAnswerValues(SldRange.Item(1))
            End If

        Catch ex As Exception

        End Try

    End Sub

    'Removed SlideShowAfterNext because it simply calls this sub
    Private Sub PPApp_SlideShowOnNext(ByVal Wn As PowerPoint.SlideShowWindow) Handles PPApp.SlideShowOnNext
        'ONLY DO ALL THIS IF THERE IS A VOTE LAUNCHED AN A COUNTDOWN TIMER ON!
        If Val(PPApp.Version) > 11 Then
            'Only perform these on next actions if the timers are on to
            'lessen the burden if timers are off
            If m_oResponseReminders.m_oTimer.Enabled Or m_oResponseTable.m_oRotateTimer.Enabled Then
                PPApp_SlideShowNextBuild(Wn)
            End If

        End If
    End Sub

    Private Sub ResetZeroBasedWagerBullets(ByRef oSlide As PowerPoint.Slide)

        'If wagering on an option slide with 0 based answer counting enabled, we must
        'renumber each bullet starting from zero
        Dim iWagerSelectCount As Integer
        ' Paragraphs(-1) takes the whole text range, so the loop runs once per answer paragraph.
        For iWagerSelectCount = 1 To oSlide.Shapes.Item("TPAnswers").TextFrame.TextRange.Paragraphs(-1).Count
            ' 47 + 1 = 48 is the character code for "0", so the first bullet shows 0, the second
            ' 1, and ten paragraphs reach 57 ("9").
            oSlide.Shapes("TPAnswers").TextFrame.TextRange.Paragraphs(iWagerSelectCount).ParagraphFormat.Bullet.Character = 47 + iWagerSelectCount
        Next iWagerSelectCount

    End Sub

#End Region

End Module
End Namespace
