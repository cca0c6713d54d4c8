Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Xml
Imports TurningPoint.TPSessionLibrary

Namespace TurningPoint
Public Class frmPListDisplay
    Inherits System.Windows.Forms.Form

    Public m_iPageIndex As Integer = 1 'Initialize the starting page
    ''' <summary>
    ''' Counted once, when the form is constructed, as known plus unknown participants of the
    ''' current list; it drives the page count and the navigation buttons, not the rows drawn.
    ''' </summary>
    Public m_iNumParts As Integer = ControlModule.m_oData.m_oCurrentParticipantList.ParticipantCount + ControlModule.m_oData.m_oCurrentParticipantList.UnknownParticipantCount 'Set the current number of participants in the list to a class level variable
    Public m_iNumPages As Integer = 0
    Private bIsCycling As Boolean
    Private iTimerCount As Integer
    Private bIsChangingPage As Boolean = False

    Private Sub frmPListDisplay_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'This should prevent any flickering associate with making the dgvPListDisplay visible and invisible
        'Should it cause problems, remove it and try again.
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)

        If m_iNumParts > 0 Then
            ' Twenty participants fit on a page, so 45 gives 2.25, rounded up to 3 pages. With no
            ' participants the page count stays 0.
            m_iNumPages = Math.Ceiling(m_iNumParts / 20)

        End If

        Me.PopulateGrid()
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()

        Language.RTLAlignForm(Me) ' Mirror the form for RTL languages

        If ControlModule.m_bRightToLeft Then ' If the language is RTL, mirror the images
            btnBack.Image = Language.FlipImage(btnBack.Image)
            btnForward.Image = Language.FlipImage(btnForward.Image)
        End If
        SetFormText()
        Me.colFill.DefaultCellStyle.BackColor = SystemColors.ControlDark

        bIsCycling = False
        iTimerCount = 0
        Me.tmrPageChange.Interval = 1000
    End Sub

    Private Sub SetFormText()
        Me.Text = DISPLAYTEXT("PartListDisplay")
        Me.colName.HeaderText = DISPLAYTEXT("ColumnHeader1")
        Me.colName2.HeaderText = DISPLAYTEXT("ColumnHeader1")
        Me.colDevID.HeaderText = DISPLAYTEXT("plist-Device ID")
        Me.colDevID2.HeaderText = DISPLAYTEXT("plist-Device ID")
        SetToolTips()
    End Sub
    Private Sub SetToolTips()
        'Sets the tool tips of the move forward, move backward, and the play/pause buttons depending on the current state.
        PListToolTip.SetToolTip(Me.btnPlay, DISPLAYTEXT(If(bIsCycling, "TT-RegPause", "TT-RegCycle")))
        PListToolTip.SetToolTip(Me.btnForward, DISPLAYTEXT("TT-RegForward"))
        PListToolTip.SetToolTip(Me.btnBack, DISPLAYTEXT("TT-RegBack"))
    End Sub
    Private Sub PopulateGrid()
        Me.dgvPListDisplay.Rows.Clear()
        'Check if Anonymous participants are checked first and that the current form is visible
        If ControlModule.m_oToolBarMenus.ParticipantsIndex = 1 Then
            ' Index 1 is anonymous and index 2 is auto-learn. The message panel covers the grid
            ' and all navigation is disabled.
            Me.lblError.Text = DISPLAYTEXT("TBar-Anon")
            Me.dgvPListDisplay.Visible = False
            Me.Panel1.Visible = True
            Me.btnBack.Enabled = False
            Me.btnForward.Enabled = False
            Me.btnPlay.Enabled = False
            'Check if Auto-learn is selected
        ElseIf ControlModule.m_oToolBarMenus.ParticipantsIndex = 2 Then
            Me.lblError.Text = DISPLAYTEXT("Auto")
            Me.dgvPListDisplay.Visible = False
            Me.Panel1.Visible = True
            Me.btnBack.Enabled = False
            Me.btnForward.Enabled = False
            Me.btnPlay.Enabled = False
            'Check if an actual .TPL file is selected
        Else
            Dim Opened As Boolean = False
            Dim oPList As TPParticipantList
            'Check to see if it's a TPL file.
            If File.Exists(ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.Participants) & "\" & ControlModule.m_oToolBarMenus.ParticipantList & ".tpl") Then
                'If it is, set the Opened boolean to True
                Opened = True
                ' A .tpl file is preferred over a .tpp file of the same name.
                oPList = SilentOpenPList(ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.Participants) & "\" & ControlModule.m_oToolBarMenus.ParticipantList & ".tpl")
                'Check to see if it's a TPP file instead of a TPL file
            ElseIf File.Exists(ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.Participants) & "\" & ControlModule.m_oToolBarMenus.ParticipantList & ".tpp") Then
                'Set the Opened boolean to True as well
                Opened = True
                oPList = SilentOpenPList(ControlModule.m_oSettings.GetPath(Settings.TurningPointPaths.Participants) & "\" & ControlModule.m_oToolBarMenus.ParticipantList & ".tpp")
            End If

            If Opened Then
                Me.Panel1.Visible = False
                ' Each of the ten rows carries two participants, one in columns 0-1 and one in
                ' columns 3-4, with column 2 as the divider.
                Me.dgvPListDisplay.Rows.Add(10)
                'Call the procedure to align the formatting of the DataGridView
                Me.FormatDataGrid()

                Dim iStartIndex As Integer 'Declare the starting index for the loop below
                If Me.m_iPageIndex = 1 Then
                    iStartIndex = 0 'If we are looking at page one, set the starting position to zero
                Else
                    ' Page 3 starts at index 40.
                    iStartIndex = (Me.m_iPageIndex * 20) - 20 'Otherwise, set the starting position to a variable amount.
                    '              Ex. - Page 2 of 2 set the starting position to 20
                End If
                Dim x As Integer
                Dim y As Integer = 0 'Declare the counters for the loop below
                ' The outer loop runs twice, with y as 0 and then 3. The left column pair takes
                ' the first ten participants and the right pair the next ten, so the list reads
                ' down and then across.
                Do

                    x = 0 'Initialize x
                    Do
                        'Fill the next twenty slots with the participants starting at the starting index
                        If Not oPList Is Nothing Then
                            ' Once the list runs out the remaining cells are left blank, because
                            ' the rows were cleared at the top.
                            If iStartIndex < oPList.Count Then
                                dgvPListDisplay.Rows(x).Cells(y).Value = oPList.Participants(iStartIndex).FirstName & " " & oPList.Participants(iStartIndex).LastName
                                dgvPListDisplay.Rows(x).Cells(y + 1).Value = oPList.Participants(iStartIndex).DeviceID
                                iStartIndex += 1
                            End If
                        End If
                        x = x + 1
                    Loop Until x = 10 ' Do this for 10 rows
                    If y = 0 Then
                        y = 2
                    End If
                    y = y + 1
                Loop Until y = 4 ' For the first two sets of columns
                ' Twenty or fewer participants fit on one page, so paging and cycling are turned
                ' off.
                If m_iNumParts < 21 Then
                    Me.btnBack.Enabled = False
                    Me.btnForward.Enabled = False
                    Me.btnPlay.Enabled = False
                End If
                oPList = Nothing
            End If
        End If
    End Sub
    Private Function SilentOpenPList(ByVal FileName As String) As TPParticipantList
        Dim oDoc As New XmlDocument
        ' External DTDs and entities are not fetched while the file loads.
        oDoc.XmlResolver = Nothing
        Dim oPList As New TPParticipantList
        If File.Exists(FileName) Then
            Try
                oDoc.Load(FileName)
                oPList.Load(oDoc)
                Return oPList
            Catch ex As Exception
                ' Any load or parse failure yields Nothing, and PopulateGrid then shows empty
                ' rows.
                Return Nothing
            End Try
        Else
            Return Nothing
        End If
    End Function


    Private Sub frmPListDisplay_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.FormatDataGrid()
    End Sub

    Private Sub FormatDataGrid(Optional ByVal bFormatColumn As Boolean = True)
        Me.SuspendLayout()
        Try
            ' Column widths are skipped while a page is changing and are only recomputed on load
            ' and resize. The shares add up to 99%, so at a width of 910 the columns are 273, 173,
            ' 9, 273 and 173.
            If bFormatColumn AndAlso Not Me.bIsChangingPage Then
                'This code sets the width of all of the columns and rows in the dgvPListDisplay datagridview
                Me.colName.Width = (Me.dgvPListDisplay.Width * 0.3)
                Me.colName2.Width = (Me.dgvPListDisplay.Width * 0.3)
                Me.colFill.Width = (Me.dgvPListDisplay.Width * 0.01)
                Me.colDevID.Width = (Me.dgvPListDisplay.Width * 0.19)
                Me.colDevID2.Width = (Me.dgvPListDisplay.Width * 0.19)
            End If
        Catch ex As Exception
        End Try
        Try
            If (Not Me.dgvPListDisplay Is Nothing) AndAlso (Me.dgvPListDisplay.Rows.Count > 0) Then
                For Each oRow As DataGridViewRow In Me.dgvPListDisplay.Rows
                    ' A tenth of the space below the header, less 8 pixels, so the ten rows fill
                    ' the grid. A height of 472 with a 50-pixel header gives rows of 41.
                    oRow.Height = ((Me.dgvPListDisplay.Height - Me.dgvPListDisplay.ColumnHeadersHeight - 8) * 0.1)
                    Me.dgvPListDisplay.UpdateRowHeightInfo(oRow.Index, True)
                Next
            End If
        Catch ex As Exception
        End Try

        Me.ResumeLayout()
    End Sub

    Private Sub dgvPListDisplay_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvPListDisplay.SelectionChanged
        'Set the selected cell's color of the currently selected row to Control Dark
        If Not Me.dgvPListDisplay.CurrentRow Is Nothing Then
            ' Keeps the divider cell dark in the selected row so the selection highlight does not
            ' break the divider.
            Me.dgvPListDisplay.CurrentRow.Cells(2).Style.SelectionBackColor = SystemColors.ControlDark
        End If
    End Sub


    Private Sub btnForward_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnForward.Click
        ' FormatDataGrid, called through PopulateGrid, reads this flag so that it leaves the
        ' column widths alone during the page change.
        bIsChangingPage = True
        ChangePage(True)
        ' Resetting the count gives a full interval after a manual page turn while cycling.
        iTimerCount = 0
        bIsChangingPage = False
    End Sub

    Private Sub btnBack_Click1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        bIsChangingPage = True
        ChangePage(False)
        iTimerCount = 0
        bIsChangingPage = False
    End Sub

    Private Sub btnPlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPlay.Click
        ChangeTimerStatus()
    End Sub

    Private Sub ChangeTimerStatus()
        If bIsCycling = True Then
            'Stop the timer as the play button has already been clicked
            tmrPageChange.Stop()
            btnPlay.Image = My.Resources.CyclePlay
            PListToolTip.SetToolTip(Me.btnPlay, DISPLAYTEXT("TT-RegCycle"))
        Else
            'Begin cycling
            tmrPageChange.Start()
            btnPlay.Image = My.Resources.CyclePause
            PListToolTip.SetToolTip(Me.btnPlay, DISPLAYTEXT("TT-RegPause"))
        End If
        ' Flipped after the branch, so the branch reads the state from before the click.
        bIsCycling = Not bIsCycling
    End Sub

    Private Sub tmrPageChange_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrPageChange.Tick
        ' The tick is one second, and the page turns on the tick after the count reaches 15, so
        ' about every 16 seconds.
        If iTimerCount = 15 Then
            ChangePage(True)
            iTimerCount = 0
        Else
            iTimerCount = iTimerCount + 1
        End If
    End Sub

    Private Sub ChangePage(ByVal bMoveForward As Boolean)
        bIsChangingPage = True
        If bMoveForward Then
            'Go to the next page
            'Check if this is the last page.  If it is, we don't want to go to the next page
            If m_iPageIndex = m_iNumPages Then
                'Go back to the first page
                m_iPageIndex = 1
            Else
                m_iPageIndex = m_iPageIndex + 1 'Change the page number by one
            End If
            Me.PopulateGrid()
        Else
            'Go to the previous page
            'Check if we want to go below the first page
            If m_iPageIndex = 1 Then
                'Go to the last page
                m_iPageIndex = m_iNumPages
            Else
                m_iPageIndex = m_iPageIndex - 1 'Change the page number by one
            End If
            Me.PopulateGrid()
        End If
        bIsChangingPage = False
    End Sub
End Class
End Namespace
