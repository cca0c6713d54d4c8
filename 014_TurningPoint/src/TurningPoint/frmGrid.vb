' Shows a movable, semi-transparent grid of labelled cells, one per known participant or response
' device, and changes a cell's colour each time its device sends a different response. It pages
' through the list when there are more devices than cells fit. GetParticipantInfo builds
' m_oDeviceList and m_oDeviceHash (device ID to list index) step by step from the participant list
' and the response devices. SetCellSize measures one cell from the font and works out how many
' columns and rows fit, and DrawGrid sizes the form and lays out the oCells labels for one page.
' UpdateInfo fills those labels for a page, reloading and redrawing first when the source counts
' have changed, and is called by MarkResponse, the rotation timer, the paging buttons and
' CheckGrid; closing only hides the form unless KillGrid was called.
Namespace TurningPoint
Public Class frmGrid

    ''' <summary>
    ''' Set while the form is being resized by dragging an edge; MouseMove only drags the whole form
    ''' when this is False. STARTPOS is the cursor point the edge-resize helpers measure travel
    ''' from.
    ''' </summary>
    Private STARTRESIZE As Boolean = False
    Private STARTPOS As Point

    ''' <summary>
    ''' Cell width and height in pixels; SetCellSize replaces these starting values with the
    ''' measured size of sample text plus one pixel.
    ''' </summary>
    Private DEFAULTWIDTH As Integer = 180
    Private DEFAULTHEIGHT As Integer = 48
    ''' <summary>
    ''' Cell font size in points, held between 12 and 48 by SetFontSize.
    ''' </summary>
    Private m_sFont As Single = 14
    ''' <summary>
    ''' Gap in pixels between neighbouring cells, and between the outer cells and the form edge.
    ''' </summary>
    Private DEFAULTPAD As Integer = 6
    ''' <summary>
    ''' How many cell columns and rows fit in the available area; recomputed by SetCellSize each
    ''' time cells are measured.
    ''' </summary>
    Private MAXCOLS As Integer
    Private MAXROWS As Integer
    ''' <summary>
    ''' CELLCOUNT is the number of label cells on one page, at most MAXCOLS * MAXROWS; DEVICECOUNT
    ''' is the number of distinct IDs in m_oDeviceHash.
    ''' </summary>
    Private CELLCOUNT As Integer = 0
    Private DEVICECOUNT As Integer = 0
    Private LASTDEVICE As Integer
    ''' <summary>
    ''' Resume points for GetParticipantInfo: the device-ID index and participant index where the
    ''' next load continues scanning, so earlier entries are not read again.
    ''' </summary>
    Private iLASTDEVICECOUNT As Integer = 0
    Private iLASTPARTICIPANTCOUNT As Integer = 0

    ''' <summary>
    ''' Maps a device ID to its position in m_oDeviceList; the stored value is the hash count at
    ''' insertion, which is the list index the entry is appended at.
    ''' </summary>
    Private m_oDeviceHash As Hashtable = New Hashtable

    ''' <summary>
    ''' One label per cell on the current page, indexed from 0; cell k shows list entry
    ''' iStartingParticipant + k.
    ''' </summary>
    Private oCells() As System.Windows.Forms.Label

    ''' <summary>
    ''' Whether page rotation should run while the form is visible; set once the devices fill a
    ''' page.
    ''' </summary>
    Private m_bRotate As Boolean = False
    Private m_iRotation As Integer = 0
    ''' <summary>
    ''' Set only by KillGrid; while False, closing the form just hides it.
    ''' </summary>
    Private m_bKillGrid As Boolean = False
    Private m_oFore As Color
    ''' <summary>
    ''' Cell back colours: index 0 means no response, and 1 to 3 are cycled through as a device's
    ''' response changes.
    ''' </summary>
    Private m_oBack(3) As Color
    Private m_bName As Boolean
    Private m_bNumber As Boolean
    Private m_bID As Boolean
    ''' <summary>
    ''' When True, cells of devices that have answered are hidden so only non-responders show.
    ''' </summary>
    Private _NonResponders As Boolean = False
    ''' <summary>
    ''' Inclusive range of m_oDeviceList indices shown on the current page; iLastPage is the 1-based
    ''' number of that page, 0 before the first fill.
    ''' </summary>
    Private iStartingParticipant As Integer
    Private iEndingParticipant As Integer
    Private iLastPage As Integer = 0
    ''' <summary>
    ''' Positions of the first and last name columns in the participant header list, or -1 when not
    ''' found; for response devices they only decide whether names are added.
    ''' </summary>
    Private iFirstNameIndex As Integer = -1
    Private iLastNameIndex As Integer = -1
    Private m_oDeviceList As New List(Of CellInformation)
    ''' <summary>
    ''' When set, GetParticipantInfo sorts m_oDeviceList by DeviceID after each load.
    ''' </summary>
    Private bSorted As Boolean = False
    ''' <summary>
    ''' Set by the constructor that takes a size and location; it stops Load, and UpdateInfo's
    ''' message layout, from moving the form to the configured preset position.
    ''' </summary>
    Private bManualLocation As Boolean = False
    ''' <summary>
    ''' Entry count of m_oDeviceList after the last load, which NewDevices compares with the number
    ''' of response device IDs.
    ''' </summary>
    Private iDevices As Integer = 0

    ''' <summary>
    ''' Cursor offset from the form's top-left corner at mouse-down, so dragging keeps the same grab
    ''' point under the cursor.
    ''' </summary>
    Private MDX As Integer, MDY As Integer
    ''' <summary>
    ''' Current control panel opacity from 0 to 1, and the floor the fade timer stops at.
    ''' </summary>
    Private dFade As Double = 1
    Private dMinFade As Double = 0
    ''' <summary>
    ''' The panel's designer back colour, kept before the panel is made Transparent because
    ''' MakeTransparent builds the panel's TransparentColor from its RGB.
    ''' </summary>
    Private m_oPanelColor As Color

    ''' <summary>
    ''' One grid entry: the text shown in the cell, the ID it is keyed by, the last response
    ''' received and the index into m_oBack.
    ''' </summary>
    Private Class CellInformation
        Public Name As String
        Public DeviceID As String
        Public Response As String
        Public ColorIndex As Integer
    End Class

    Private Class Sorter
        Implements IComparer
        ''' <summary>
        ''' Orders entries by DeviceID using the language's string comparison; returns -1 when the
        ''' first ID sorts before the second and 1 otherwise, including for equal IDs.
        ''' </summary>
        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim oCell1 As CellInformation = CType(x, CellInformation)
            Dim oCell2 As CellInformation = CType(y, CellInformation)
            If oCell1.DeviceID < oCell2.DeviceID Then
                Return -1
            Else
                Return 1
            End If
        End Function
    End Class
    ''' <summary>
    ''' iLastParticipantChecked is how far SetCellSize has scanned m_oDeviceList for the longest
    ''' name; iDeviceIDLength is the longest trimmed name length seen, starting at 2 and never
    ''' lowered.
    ''' </summary>
    Private iLastParticipantChecked As Integer = 0
    Private iDeviceIDLength As Integer = 2

    Public Property NonResponders() As Boolean
        Get
            Return _NonResponders
        End Get
        Set(ByVal value As Boolean)
            _NonResponders = value
        End Set
    End Property

    ''' <summary>
    ''' Clamps the new size to 12..48 points, so 11 becomes 12 and 50 becomes 48, then stores it in
    ''' the presentation settings and rebuilds the grid at that size.
    ''' </summary>
    Public Sub SetFontSize(ByVal iNewSize As Single)
        m_sFont = iNewSize

        If m_sFont < 12 Then
            m_sFont = 12
        ElseIf m_sFont > 48 Then
            m_sFont = 48
        End If
        ' Resetting the scan point makes SetCellSize rescan every name and measure again with the
        ' new font.
        iLastParticipantChecked = 0
        lblFontSize.Text = Replace(CStr(DISPLAYTEXT("GridFontSizeLabel")), "{1}", CStr(m_sFont))
        m_oSettings.PresentationSettings.GridFontSize = CInt(m_sFont)
        ' DrawGrid resets every cell to the no-response colour, so CheckGrid then forces a refill
        ' of text and colours for the current page.
        SetCellSize()
        DrawGrid()
        CheckGrid()
        ValidatePosition()
    End Sub

    ''' <summary>
    ''' Fades the control panel and its buttons to a level from 0 to 1 by setting alpha values, and
    ''' shifts the text colours so they stay readable as the panel brightens.
    ''' </summary>
    Public Sub MakeTransparent(ByVal dPercent As Double)

        If dPercent > 1 Then
            dPercent = 1
        ElseIf dPercent < 0 Then
            dPercent = 0
        End If

        ' iOp is the alpha for the panel and button backgrounds; dOp scales the text shift. At 0.2
        ' these are 51 and 26, giving button text grey 102; at 1 they are 255 and 128, giving
        ' black button text and white, fully opaque label text.
        Dim iOp As Integer = CInt(255 * dPercent)
        Dim dOp As Integer = CInt(128 * dPercent)

        pnlControls.TransparentColor = System.Drawing.Color.FromArgb(CInt(255 * dPercent), m_oPanelColor.R, m_oPanelColor.G, m_oPanelColor.B)
        btnBack.BackColor = System.Drawing.Color.FromArgb(iOp, btnBack.BackColor.R, btnBack.BackColor.G, btnBack.BackColor.B)
        btnForward.BackColor = System.Drawing.Color.FromArgb(iOp, btnForward.BackColor.R, btnForward.BackColor.G, btnForward.BackColor.B)
        btnSmaller.BackColor = System.Drawing.Color.FromArgb(iOp, btnSmaller.BackColor.R, btnSmaller.BackColor.G, btnSmaller.BackColor.B)
        btnLarger.BackColor = System.Drawing.Color.FromArgb(iOp, btnLarger.BackColor.R, btnLarger.BackColor.G, btnLarger.BackColor.B)

        btnBack.ForeColor = System.Drawing.Color.FromArgb(255, 128 - dOp, 128 - dOp, 128 - dOp)
        btnForward.ForeColor = btnBack.ForeColor
        btnSmaller.ForeColor = System.Drawing.Color.FromArgb(255, 128 - dOp, 128 - dOp, 128 - dOp)
        btnLarger.ForeColor = btnSmaller.ForeColor
        lblFontSize.ForeColor = System.Drawing.Color.FromArgb(127 + dOp, 127 + dOp, 127 + dOp, 127 + dOp)
        lblRotate.ForeColor = lblFontSize.ForeColor
    End Sub

    ''' <summary>
    ''' Measures how big one cell must be for the current font and for what is shown, then works out
    ''' how many columns and rows of such cells fit.
    ''' </summary>
    Private Sub SetCellSize()
        Try
            Dim oScreen As Screen
            Dim lCount As Integer

            ' IDs only: the cell is sized to a run of "G" characters as long as the longest name,
            ' rescanning only entries added since the last check. With a longest ID of 4, "GGGG"
            ' is measured in bold Tahoma.
            If m_oSettings.PresentationSettings.DisplayDeviceID And Not m_oSettings.PresentationSettings.DisplayName Then
                If iLastParticipantChecked < m_oDeviceList.Count Then
                    For lCount = iLastParticipantChecked To m_oDeviceList.Count - 1
                        If m_oDeviceList(lCount).Name.Trim.Length > iDeviceIDLength Then iDeviceIDLength = m_oDeviceList(lCount).Name.Trim.Length
                    Next
                    iLastParticipantChecked = m_oDeviceList.Count
                    Dim g As Graphics = Me.CreateGraphics()
                    Dim oFont As New Font("Tahoma", m_sFont, FontStyle.Bold)
                    Dim oSizef As SizeF = g.MeasureString(StrDup(iDeviceIDLength, "G"), oFont, New PointF(0, 0), Nothing)
                    oFont.Dispose()
                    g.Dispose()
                    DEFAULTWIDTH = CInt(oSizef.Width + 1)
                    DEFAULTHEIGHT = CInt(oSizef.Height + 1)
                ElseIf iLastParticipantChecked = 0 Then
                    Dim g As Graphics = Me.CreateGraphics()
                    Dim oFont As New Font("Tahoma", m_sFont, FontStyle.Bold)
                    Dim oSizef As SizeF = g.MeasureString("GG", oFont, New PointF(0, 0), Nothing)
                    oFont.Dispose()
                    g.Dispose()
                    DEFAULTWIDTH = CInt(oSizef.Width + 1)
                    DEFAULTHEIGHT = CInt(oSizef.Height + 1)
                End If
            Else
                Dim g As Graphics = Me.CreateGraphics()
                Dim oFont As New Font("Tahoma", m_sFont, FontStyle.Bold)
                Dim oSizef As SizeF = g.MeasureString("Johnny Longname" + vbCrLf + "XXXXXX", oFont, New PointF(0, 0), Nothing)
                oFont.Dispose()
                g.Dispose()
                DEFAULTWIDTH = CInt(oSizef.Width + 1)
                DEFAULTHEIGHT = CInt(oSizef.Height + 1)
            End If

            oScreen = GetScreen

            ' Each cell takes its size plus one gap, with one extra gap at the edge. A 1920 by
            ' 1040 working area with 180 by 48 cells gives Int(1914 / 186) = 10 columns and
            ' Int(1034 / 54) = 19 rows.
            If m_oSettings.PresentationSettings.AutoSizeGrid Then
                MAXCOLS = CInt(Int((oScreen.WorkingArea.Width - DEFAULTPAD) / (DEFAULTWIDTH + DEFAULTPAD)))
                MAXROWS = CInt(Int((oScreen.WorkingArea.Height - DEFAULTPAD) / (DEFAULTHEIGHT + DEFAULTPAD)))
            Else
                ' The configured grid size is cut down to the working area and written back to the
                ' settings before it is divided into cells.
                Dim oSize As Size

                oSize = m_oSettings.PresentationSettings.GridSize

                If oSize.Width > oScreen.WorkingArea.Width Then
                    oSize.Width = oScreen.WorkingArea.Width
                End If

                If oSize.Height > oScreen.WorkingArea.Height Then
                    oSize.Height = oScreen.WorkingArea.Height
                End If

                m_oSettings.PresentationSettings.GridSize = oSize

                MAXCOLS = CInt(Int((oSize.Width - DEFAULTPAD) / (DEFAULTWIDTH + DEFAULTPAD)))
                MAXROWS = CInt(Int((oSize.Height - DEFAULTPAD) / (DEFAULTHEIGHT + DEFAULTPAD)))
            End If
        Catch oEX As Exception
            Application.DoEvents()
        End Try
    End Sub

    Rem When a response has been recieved, mark that device
    Public Sub MarkResponse(ByVal DeviceID As String, ByVal Response As String)
        ' Upper-cases the ID and, if it is not known yet, reloads through UpdateInfo so a newly
        ' seen device gets an entry before it is marked.
        DeviceID = UCase(DeviceID)
        If Not m_oDeviceHash.Contains(DeviceID) Then
            UpdateInfo(iLastPage)
        End If

        If m_oDeviceList.Count = 0 Then
            Exit Sub
        End If

        Dim i As Integer
        If m_oDeviceHash.Contains(DeviceID) Then
            i = CInt(m_oDeviceHash(DeviceID))
            ' Only a new or changed response advances the colour; resending the same answer leaves
            ' the cell as it is. ColorIndex starts at 0, so successive changes give 1, 2, 3, then
            ' 1 again.
            If m_oDeviceList(i).Response Is Nothing OrElse m_oDeviceList(i).Response <> Response Then
                m_oDeviceList(i).Response = Response

                If m_oDeviceList(i).ColorIndex < 3 Then
                    m_oDeviceList(i).ColorIndex += 1
                Else
                    m_oDeviceList(i).ColorIndex = 1
                End If

                ' A hidden form or an entry on another page is only updated in the list;
                ' UpdateInfo applies its colour when that page is filled. The cell index is the
                ' list index minus the page's first index.
                If (Me.Visible = True) Then
                    If i >= iStartingParticipant And i <= iEndingParticipant Then
                        If _NonResponders Then
                            oCells(i - iStartingParticipant).Visible = False
                        Else
                            oCells(i - iStartingParticipant).BackColor = m_oBack(m_oDeviceList(i).ColorIndex)
                        End If
                    End If
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Sizes the form to the cells one page needs and keeps it roughly centred on where it was. It
    ''' creates, reuses or drops label cells so there are exactly CELLCOUNT of them, laid out row by
    ''' row.
    ''' </summary>
    Private Sub DrawGrid()

        Dim NumberOfColumns As Integer
        Dim NumberOfRows As Integer
        Dim iTop, iLeft, iWidth, iHeight As Integer

        Dim oLastSize As Size = Me.Size
        Dim oLastPos As Point = Me.Location

        Me.SuspendLayout()
        Dim oScreen As Screen = GetScreen

        Rem new grid size to just fit what we need it to be (less than or equal to MAX COLS and ROWS)
        SetCellSize()

        ' Fewer devices than a full grid: the row count is the device count divided by the
        ' columns, rounded up, so 23 devices in 10 columns need 3 rows. Otherwise the grid is full
        ' and pages will rotate.
        If DEVICECOUNT < MAXCOLS * MAXROWS Then ' less devices than max
            NumberOfRows = CInt(Int(DEVICECOUNT / MAXCOLS))
            If DEVICECOUNT Mod MAXCOLS > 0 Then NumberOfRows += 1
            CELLCOUNT = DEVICECOUNT
        Else
            CELLCOUNT = MAXCOLS * MAXROWS
            NumberOfRows = MAXROWS
            m_bRotate = True
        End If

        If CELLCOUNT < MAXCOLS Then
            NumberOfColumns = CELLCOUNT
        Else
            NumberOfColumns = MAXCOLS

        End If

        ' Width is one cell plus a gap per column, one more gap and two pixels. Below the form's
        ' minimum width, the form stays at the minimum and iWidth becomes the left margin that
        ' centres the cells: 2 columns of 180 give 380, so a 500 minimum leaves a margin of 60.
        iWidth = (NumberOfColumns * (DEFAULTWIDTH + DEFAULTPAD)) + DEFAULTPAD + 2
        Rem we have to center it
        If iWidth < Me.MinimumSize.Width Then
            Me.Width = Me.MinimumSize.Width
            iWidth = CInt(((Me.Width - iWidth) / 2))
        Else
            Me.Width = iWidth
            iWidth = 0
        End If

        iHeight = (NumberOfRows * (DEFAULTHEIGHT + DEFAULTPAD)) + DEFAULTPAD
        If iHeight < Me.MinimumSize.Height Then
            Me.Height = Me.MinimumSize.Height
            iHeight = CInt(((Me.Height - iHeight) / 2))
        Else
            Me.Height = iHeight
            iHeight = 0
        End If

        Dim oNewLoc As New Point
        ' The new position shifts by half the size change so the centre stays put: X 100 growing
        ' from 400 to 500 wide moves to 50. Clamping to a screen edge applies only when the old
        ' form was not already beyond that edge, so a form dragged partly off screen stays there.
        oNewLoc.X = CInt(oLastPos.X - ((Me.Width - oLastSize.Width) / 2))
        If Not oLastPos.X < oScreen.Bounds.Left Then
            If oNewLoc.X < oScreen.Bounds.Left Then
                oNewLoc.X = oScreen.Bounds.Left
            End If
        End If
        If Not (oLastPos.X + oLastSize.Width) > (oScreen.Bounds.Left + oScreen.Bounds.Width) Then
            If (oNewLoc.X + Me.Width) > (oScreen.Bounds.Left + oScreen.Bounds.Width) Then
                oNewLoc.X = CInt((oScreen.Bounds.Left + oScreen.Bounds.Width) - Me.Width)
            End If
        End If

        oNewLoc.Y = CInt(oLastPos.Y - ((Me.Height - oLastSize.Height) / 2))
        If Not oLastPos.Y < oScreen.Bounds.Top Then
            If oNewLoc.Y < oScreen.Bounds.Top Then
                oNewLoc.Y = oScreen.Bounds.Top
            End If
        End If
        If Not (oLastPos.Y + oLastSize.Height) > (oScreen.Bounds.Top + oScreen.Bounds.Height) Then
            If (oNewLoc.Y + Me.Height) > (oScreen.Bounds.Top + oScreen.Bounds.Height) Then
                oNewLoc.Y = CInt((oScreen.Bounds.Top + oScreen.Bounds.Height) - Me.Height)
            End If
        End If

        Me.Location = oNewLoc

        ValidatePosition()

        iTop = DEFAULTPAD + iHeight
        iLeft = DEFAULTPAD + iWidth

        Rem Redim the cells to match the number of new cells to show
        If Not oCells Is Nothing AndAlso oCells.Length < CELLCOUNT - 1 Then
            Rem we've added more (we're bigger, so remove any overflow extra cells
            Dim iCount As Integer
            iCount = 0
            ' Takes controls named "cell..." off the form while the labels stay in oCells to be
            ' added back in the loop below; the index only advances when nothing was removed,
            ' because a removal shifts later controls down.
            Do While iCount < Me.Controls.Count - 1
                If Me.Controls.Item(iCount).Name.StartsWith("cell") Then
                    Me.Controls.RemoveAt(iCount)
                Else
                    iCount = iCount + 1
                End If
            Loop
        ElseIf Not oCells Is Nothing AndAlso oCells.Length > CELLCOUNT Then
            Rem we've removed some (we're smaller)
            Dim lCount As Integer
            ' Drops the surplus labels from the form and clears their slots before the array is
            ' shortened.
            For lCount = CELLCOUNT To oCells.Length - 1
                If Me.Controls.ContainsKey("cell" & lCount) Then
                    Me.Controls.RemoveByKey("cell" & lCount)
                End If
                oCells(lCount) = Nothing
            Next
        End If

        Rem redim cells to number of devices we need in total
        ReDim Preserve oCells(CELLCOUNT - 1)
        Dim iCou As Integer = 0
        Rem now create the new cells - it must already have a container, it doesn't if it doesn't exist or it was null
        For iCou = 0 To UBound(oCells)
            ' New labels get a "cell" name, which the removal steps above look up. The drag
            ' handlers are attached only to new labels, so a relayout does not stack duplicate
            ' handlers.
            Dim bNewCell As Boolean = oCells(iCou) Is Nothing
            If oCells(iCou) Is Nothing Then
                oCells(iCou) = New System.Windows.Forms.Label
                oCells(iCou).Name = "cell" & iCou
            End If
            oCells(iCou).BorderStyle = Windows.Forms.BorderStyle.FixedSingle
            oCells(iCou).Size = New Size(DEFAULTWIDTH, DEFAULTHEIGHT)
            oCells(iCou).Top = iTop
            oCells(iCou).Left = iLeft
            oCells(iCou).ForeColor = m_oFore
            oCells(iCou).BackColor = m_oBack(0)

            oCells(iCou).TextAlign = ContentAlignment.MiddleCenter
            oCells(iCou).Anchor = AnchorStyles.None
            ' The replaced font is disposed only for reused labels, whose font was created here on
            ' an earlier pass; a new label still has its default font.
            Dim oOldFont As Font = oCells(iCou).Font
            oCells(iCou).Font = New Font(oOldFont.Name, m_sFont, FontStyle.Bold)
            If Not bNewCell Then oOldFont.Dispose()
            If bNewCell Then
                AddHandler oCells(iCou).MouseDown, AddressOf Me.frmGrid_MouseDown
                AddHandler oCells(iCou).MouseMove, AddressOf Me.frmGrid_MouseMove
                AddHandler oCells(iCou).MouseUp, AddressOf Me.frmGrid_MouseUp
            End If
            Me.Controls.Add(oCells(iCou))
            REM check to see if we need to move to the next row
            If (iCou + 1) Mod NumberOfColumns = 0 Then
                iLeft = DEFAULTPAD + iWidth
                iTop += (DEFAULTHEIGHT + DEFAULTPAD)
            Else
                iLeft += (DEFAULTWIDTH + DEFAULTPAD)
            End If
        Next
        LASTDEVICE = CELLCOUNT
        Me.ResumeLayout()

    End Sub

    ''' <summary>
    ''' Adds entries to m_oDeviceList and m_oDeviceHash for participants and response devices not
    ''' seen before, resuming from the counts recorded by the previous call. Static bChecked limits
    ''' the error message box to the first failure for this form.
    ''' </summary>
    Private Sub GetParticipantInfo()
        Dim iCount As Integer
        Static bChecked As Boolean = False
        Try
            Dim oInfo As CellInformation
            Dim sText, data() As String
            Dim s As String
            Dim iDeviceStop As Integer = -1

            ' With nothing loaded yet, all lists and resume points are cleared so the load starts
            ' from the first participant and device.
            If DEVICECOUNT = 0 Then
                m_oDeviceHash.Clear()
                m_oDeviceList.Clear()
                iLASTDEVICECOUNT = 0
                iLASTPARTICIPANTCOUNT = 0
            End If
            If m_oData.m_oCurrentParticipantList.HasParticipants Then
                For iCount = iLASTPARTICIPANTCOUNT To m_oData.m_oCurrentParticipantList.ParticipantCount - 1
                    If Not m_oDeviceHash.Contains(m_oData.m_oCurrentParticipantList.GetParticipantInfo(iCount).ID) Then
                        oInfo = New CellInformation

                        ' Cell text is the ID, then on a new line the first name and " last name"
                        ' from the participant's user fields at the header positions found in the
                        ' constructor.
                        If m_oSettings.PresentationSettings.DisplayDeviceID Then
                            oInfo.Name = m_oData.m_oCurrentParticipantList.GetParticipantInfo(iCount).ID
                        End If

                        If m_oSettings.PresentationSettings.DisplayName Then
                            If Not Trim(oInfo.Name) = "" Then
                                oInfo.Name = oInfo.Name & vbCrLf
                            End If

                            If iFirstNameIndex <> -1 Then
                                sText = m_oData.m_oCurrentParticipantList.GetParticipantInfo(iCount).UserFields(iFirstNameIndex)
                                If Not sText Is Nothing Then
                                    oInfo.Name &= sText
                                End If
                            End If

                            If iLastNameIndex <> -1 Then
                                sText = m_oData.m_oCurrentParticipantList.GetParticipantInfo(iCount).UserFields(iLastNameIndex)
                                If Not sText Is Nothing Then
                                    oInfo.Name &= " " & sText
                                End If
                            End If

                        End If

                        oInfo.DeviceID = m_oData.m_oCurrentParticipantList.GetParticipantInfo(iCount).ID
                        ' The value stored is the list index the entry is about to take.
                        m_oDeviceHash.Add(oInfo.DeviceID, m_oDeviceHash.Count)
                        m_oDeviceList.Add(oInfo)
                    End If

                Next
            End If
            ' Response devices are scanned after participants, so a device ID already added as a
            ' participant is skipped.
            For iCount = iLASTDEVICECOUNT To m_oResponseDevices.DeviceData.DeviceIDs.Count - 1
                Try
                    If Not m_oDeviceHash.Contains(m_oResponseDevices.DeviceData.DeviceIDs(iCount)) Then
                        oInfo = New CellInformation
                        If m_oSettings.PresentationSettings.DisplayDeviceID Then oInfo.Name &= m_oResponseDevices.DeviceData.DeviceIDs(iCount)
                        ' When a device's info entry exists, user fields 1 and 2 supply the first
                        ' and last name, and only if there are more than two fields. When the info
                        ' entry is missing, the index is recorded and the counter set past the end
                        ' to leave the loop, so the next call retries from that device.
                        If m_oResponseDevices.DeviceData.DeviceInfoList.Count > iCount Then
                            Dim oDevice As ResponseDevices.DeviceInfo
                            oDevice = m_oResponseDevices.DeviceData.DeviceInfoList(iCount)
                            data = oDevice.UserFields
                            If Not data Is Nothing AndAlso data.Length > 2 Then

                                If Not Trim(oInfo.Name) = "" Then
                                    oInfo.Name &= vbCrLf
                                End If
                                If m_oSettings.PresentationSettings.DisplayName Then
                                    If iFirstNameIndex <> -1 Then
                                        s = data(1)
                                        If Not s Is Nothing Then
                                            oInfo.Name &= data(1)
                                        End If
                                    End If
                                    If iLastNameIndex <> -1 Then
                                        s = data(2)
                                        If Not s Is Nothing Then
                                            oInfo.Name = Trim(oInfo.Name & " " & s)
                                        End If
                                    End If
                                End If
                            End If
                            oInfo.DeviceID = m_oResponseDevices.DeviceData.DeviceIDs(iCount)

                            m_oDeviceHash.Add(oInfo.DeviceID, m_oDeviceHash.Count)
                            m_oDeviceList.Add(oInfo)

                        Else
                            iDeviceStop = iCount
                            iCount = m_oResponseDevices.DeviceData.DeviceIDs.Count + 100000
                        End If
                    End If
                Catch ex As Exception
                    If Not bChecked Then
                        MsgBox("Error #2 Data=" & iCount & ", " & iDevices & ", " & m_oResponseDevices.DeviceData.DeviceIDs.Count)
                        bChecked = True
                    End If
                End Try
            Next
            iDevices = m_oDeviceList.Count
            DEVICECOUNT = m_oDeviceHash.Count
            iLASTPARTICIPANTCOUNT = m_oData.m_oCurrentParticipantList.ParticipantCount
            ' The device resume point stops at the first device whose info was missing, or
            ' otherwise moves to the end of the list.
            If iDeviceStop >= 0 Then iLASTDEVICECOUNT = iDeviceStop Else iLASTDEVICECOUNT = m_oResponseDevices.DeviceData.DeviceIDs.Count
            If bSorted Then m_oDeviceList.Sort(New Sorter)
        Catch ex As Exception
            If Not bChecked Then
                MsgBox("Error #1 Data=" & iCount & ", " & iDevices & ", " & m_oResponseDevices.DeviceData.DeviceIDs.Count)
                bChecked = True
            End If
        End Try

    End Sub
    Private Sub SetMaxSizes()

    End Sub
    ''' <summary>
    ''' Builds a grid at a given size and location instead of the configured position. Colours come
    ''' from the current slide's colour scheme when scheme colours are on and a slide is present,
    ''' otherwise from the custom colour settings.
    ''' </summary>
    Public Sub New(ByVal oSize As Size, ByVal oLocation As Point)

        MyBase.New()
        InitializeComponent()

        If Not m_oCurrentShowSlide Is Nothing And m_oSettings.PresentationSettings.UseSchemeColors Then
            BackColor = System.Drawing.ColorTranslator.FromWin32(m_oCurrentShowSlide.ColorScheme.Colors(Microsoft.Office.Interop.PowerPoint.PpColorSchemeIndex.ppBackground).RGB)
            m_oFore = System.Drawing.ColorTranslator.FromWin32(m_oCurrentShowSlide.ColorScheme.Colors(Microsoft.Office.Interop.PowerPoint.PpColorSchemeIndex.ppForeground).RGB)

            m_oBack(0) = System.Drawing.ColorTranslator.FromWin32(m_oCurrentShowSlide.ColorScheme.Colors(Microsoft.Office.Interop.PowerPoint.PpColorSchemeIndex.ppFill).RGB)
            m_oBack(1) = System.Drawing.ColorTranslator.FromWin32(m_oCurrentShowSlide.ColorScheme.Colors(Microsoft.Office.Interop.PowerPoint.PpColorSchemeIndex.ppAccent1).RGB)
            m_oBack(2) = System.Drawing.ColorTranslator.FromWin32(m_oCurrentShowSlide.ColorScheme.Colors(Microsoft.Office.Interop.PowerPoint.PpColorSchemeIndex.ppAccent2).RGB)
            m_oBack(3) = System.Drawing.ColorTranslator.FromWin32(m_oCurrentShowSlide.ColorScheme.Colors(Microsoft.Office.Interop.PowerPoint.PpColorSchemeIndex.ppAccent3).RGB)

        Else
            Me.BackColor = m_oSettings.PresentationSettings.CustomGridBackColor
            m_oFore = m_oSettings.PresentationSettings.CustomCellForeColor

            m_oBack(0) = m_oSettings.PresentationSettings.CustomCellBackColor1
            m_oBack(1) = m_oSettings.PresentationSettings.CustomCellBackColor2
            m_oBack(2) = m_oSettings.PresentationSettings.CustomCellBackColor3
            m_oBack(3) = m_oSettings.PresentationSettings.CustomCellBackColor4
        End If

        ' Opacity is stored as a percentage, so 80 gives 0.8.
        Me.Opacity = m_oSettings.PresentationSettings.GridOpacity / 100

        m_bName = m_oSettings.PresentationSettings.DisplayName
        m_bID = m_oSettings.PresentationSettings.DisplayDeviceID

        Rem only do this if we're a new one
        bManualLocation = True
        Dim oScreen As Screen
        oScreen = GetScreen
        Me.Size = oSize
        Me.Location = oLocation
        If oSize.Width > oScreen.WorkingArea.Width Then oSize.Width = oScreen.WorkingArea.Width
        If oSize.Height > oScreen.WorkingArea.Height Then oSize.Height = oScreen.WorkingArea.Height
        ' Column and row counts here are computed from the passed size, clamped to the working
        ' area.
        MAXCOLS = CInt(Int((oSize.Width - DEFAULTPAD) / (DEFAULTWIDTH + DEFAULTPAD)))
        MAXROWS = CInt(Int((oSize.Height - DEFAULTPAD) / (DEFAULTHEIGHT + DEFAULTPAD)))

        If m_oData.m_oCurrentParticipantList.HasParticipants Then
            ' Name columns are looked up first by their localized header text, then by the English
            ' headers.
            iFirstNameIndex = m_oData.m_oCurrentParticipantList.HeaderIndex.IndexOf(CStr(DISPLAYTEXT("FieldFName")))
            iLastNameIndex = m_oData.m_oCurrentParticipantList.HeaderIndex.IndexOf(CStr(DISPLAYTEXT("FieldLName")))

            If iFirstNameIndex = -1 Then iFirstNameIndex = m_oData.m_oCurrentParticipantList.HeaderIndex.IndexOf("First Name")
            If iLastNameIndex = -1 Then iLastNameIndex = m_oData.m_oCurrentParticipantList.HeaderIndex.IndexOf("Last Name")
        End If

        Rem we will want to draw at whatever size is the max we have for responses/participants.  Go through responses to see if additional names are needed
        m_oDeviceHash.Clear()
        ' DEVICECOUNT is still 0 on a new form, so this load starts from empty lists.
        GetParticipantInfo()

        DrawGrid()

        ' The setting is in seconds; 5 gives a 5000 ms rotation interval.
        tmrRotate.Interval = m_oSettings.PresentationSettings.GridRotationInterval * 1000
    End Sub

    ''' <summary>
    ''' Returns True while the loaded entry count is below the number of response device IDs;
    ''' otherwise it sets iDevices to that number and returns False.
    ''' </summary>
    Public Function NewDevices() As Boolean
        If iDevices < m_oResponseDevices.DeviceData.DeviceIDs.Count Then
            Return True
        Else
            iDevices = m_oResponseDevices.DeviceData.DeviceIDs.Count
            Return False
        End If
    End Function
    ''' <summary>
    ''' Fills the cells with page iPage, reloading and redrawing first when the participant or
    ''' device counts differ from the last load. It returns early when the page is unchanged and
    ''' there was neither a reload nor a forced refresh.
    ''' </summary>
    Private Sub UpdateInfo(ByVal iPage As Integer, Optional ByVal bForceRefresh As Boolean = False)
        Dim lCount As Integer
        Dim bUpdate As Boolean = bForceRefresh

        ' For anonymous slides, or when the participants setting index is 1, the grid shows only a
        ' message, sized to its text plus 20 pixels each way.
        If m_oCurShowSlideInfo.Anonymous OrElse m_oToolBarMenus.ParticipantsIndex = 1 Then

            lblNoResponses.Text = CStr(DISPLAYTEXT("Settings-Anonymous"))
            lblNoResponses.Visible = True

            Dim g As Graphics = Me.CreateGraphics()
            Dim sz As SizeF = g.MeasureString(lblNoResponses.Text, lblNoResponses.Font)
            g.Dispose()
            Me.Width = CInt(sz.Width + 20)
            lblNoResponses.Width = Me.Width
            Me.Height = CInt(sz.Height + 20)
            lblNoResponses.Height = Me.Height

            ' A form given a location keeps it; otherwise it moves to the configured preset
            ' position.
            If bManualLocation Then
                ValidatePosition()
            Else
                RePosition()
            End If

            Exit Sub
        ElseIf m_oData.m_oCurrentParticipantList.ParticipantCount = 0 AndAlso m_oResponseDevices.DeviceData.DeviceIDs.Count = 0 Then

            lblNoResponses.Text = CStr(DISPLAYTEXT("GridMsg-NoDevices"))
            lblNoResponses.Visible = True

            Dim g As Graphics = Me.CreateGraphics()
            Dim sz As SizeF = g.MeasureString(lblNoResponses.Text, lblNoResponses.Font)
            g.Dispose()
            Me.Width = CInt(sz.Width + 20)
            lblNoResponses.Width = Me.Width
            Me.Height = CInt(sz.Height + 20)
            lblNoResponses.Height = Me.Height

            If bManualLocation Then
                ValidatePosition()
            Else
                RePosition()
            End If

            Exit Sub
        End If
        lblNoResponses.Visible = False

        If (iLASTPARTICIPANTCOUNT <> m_oData.m_oCurrentParticipantList.ParticipantCount OrElse iLASTDEVICECOUNT <> m_oResponseDevices.DeviceData.DeviceIDs.Count OrElse NewDevices()) Then
            GetParticipantInfo()
            DrawGrid()
            ValidatePosition()
            bUpdate = True
        End If

        ' A page below 1 means "before the first page" and selects the last page. With 25 devices
        ' and 10 cells this gives (25 - 1) \ 10 + 1 = 3, so going back from page 1 lands on page
        ' 3.
        If iPage < 1 Then iPage = ((DEVICECOUNT - 1) \ CELLCOUNT) + 1
        ' A start past the last entry wraps to page 1: with 25 devices at 10 cells per page, page
        ' 4 would start at 30, beyond 24, so page 1 is shown.
        iStartingParticipant = (iPage - 1) * CELLCOUNT
        If iStartingParticipant > DEVICECOUNT - 1 Then
            iPage = 1
            iStartingParticipant = 0
        End If

        If iPage <> iLastPage Then bUpdate = True
        If Not bUpdate Then Exit Sub

        ' The last page is cut short at the final entry. Any page that is filled turns rotation
        ' on, so devices added later can be paged to.
        iEndingParticipant = (iPage * CELLCOUNT) - 1
        If iEndingParticipant >= DEVICECOUNT Then
            iEndingParticipant = DEVICECOUNT - 1
        Else
            Rem we continue setting this incase users add participants later during show
            m_bRotate = True
            tmrRotate.Enabled = True
        End If

        ' In NonResponders mode, only entries with no recorded response are shown.
        For lCount = 0 To iEndingParticipant - iStartingParticipant
            oCells(lCount).Text = m_oDeviceList(lCount + iStartingParticipant).Name
            If _NonResponders Then
                If m_oDeviceList(lCount + iStartingParticipant).Response Is Nothing Then
                    oCells(lCount).Visible = True
                Else
                    oCells(lCount).Visible = False
                End If
            Else
                oCells(lCount).Visible = True
            End If
            oCells(lCount).BackColor = m_oBack(m_oDeviceList(lCount + iStartingParticipant).ColorIndex)
            oCells(lCount).Refresh()
        Next

        ' After the fill loop the counter is one past the last filled cell, so the rest of the
        ' page is hidden: with 25 devices at 10 per page, cells 5 to 9 are hidden on page 3.
        For lCount = lCount To CELLCOUNT - 1
            oCells(lCount).Visible = False
        Next
        iLastPage = iPage

    End Sub

    ''' <summary>
    ''' Builds the grid with the configured font, colours, opacity and size. It loads all entries,
    ''' lays out the cells and starts the control panel faint.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Call Language.RTLAlignForm(Me)

        m_sFont = m_oSettings.PresentationSettings.GridFontSize
        ' The cell is measured before the column and row counts below, which divide the area by
        ' the cell size.
        SetCellSize()
        Me.DoubleBuffered = True

        REM set colors for background, forecolor, and backcolor
        If Not m_oCurrentShowSlide Is Nothing And m_oSettings.PresentationSettings.UseSchemeColors Then
            BackColor = System.Drawing.ColorTranslator.FromWin32(m_oCurrentShowSlide.ColorScheme.Colors(Microsoft.Office.Interop.PowerPoint.PpColorSchemeIndex.ppBackground).RGB)
            m_oFore = System.Drawing.ColorTranslator.FromWin32(m_oCurrentShowSlide.ColorScheme.Colors(Microsoft.Office.Interop.PowerPoint.PpColorSchemeIndex.ppForeground).RGB)

            m_oBack(0) = System.Drawing.ColorTranslator.FromWin32(m_oCurrentShowSlide.ColorScheme.Colors(Microsoft.Office.Interop.PowerPoint.PpColorSchemeIndex.ppFill).RGB)
            m_oBack(1) = System.Drawing.ColorTranslator.FromWin32(m_oCurrentShowSlide.ColorScheme.Colors(Microsoft.Office.Interop.PowerPoint.PpColorSchemeIndex.ppAccent1).RGB)
            m_oBack(2) = System.Drawing.ColorTranslator.FromWin32(m_oCurrentShowSlide.ColorScheme.Colors(Microsoft.Office.Interop.PowerPoint.PpColorSchemeIndex.ppAccent2).RGB)
            m_oBack(3) = System.Drawing.ColorTranslator.FromWin32(m_oCurrentShowSlide.ColorScheme.Colors(Microsoft.Office.Interop.PowerPoint.PpColorSchemeIndex.ppAccent3).RGB)

        Else
            Me.BackColor = m_oSettings.PresentationSettings.CustomGridBackColor
            m_oFore = m_oSettings.PresentationSettings.CustomCellForeColor

            m_oBack(0) = m_oSettings.PresentationSettings.CustomCellBackColor1
            m_oBack(1) = m_oSettings.PresentationSettings.CustomCellBackColor2
            m_oBack(2) = m_oSettings.PresentationSettings.CustomCellBackColor3
            m_oBack(3) = m_oSettings.PresentationSettings.CustomCellBackColor4
        End If

        Me.Opacity = m_oSettings.PresentationSettings.GridOpacity / 100

        m_bName = m_oSettings.PresentationSettings.DisplayName
        m_bNumber = m_oSettings.PresentationSettings.DisplayDeviceNumber
        m_bID = m_oSettings.PresentationSettings.DisplayDeviceID

        Dim oScreen As Screen
        Dim oSize As Size
        oScreen = GetScreen

        ' Same area rules as SetCellSize: the whole working area when auto-sizing, otherwise the
        ' configured size cut to the working area and saved back.
        If m_oSettings.PresentationSettings.AutoSizeGrid Then
            MAXCOLS = CInt(Int((oScreen.WorkingArea.Width - DEFAULTPAD) / (DEFAULTWIDTH + DEFAULTPAD)))
            MAXROWS = CInt(Int((oScreen.WorkingArea.Height - DEFAULTPAD) / (DEFAULTHEIGHT + DEFAULTPAD)))
        Else

            oSize = m_oSettings.PresentationSettings.GridSize

            If oSize.Width > oScreen.WorkingArea.Width Then
                oSize.Width = oScreen.WorkingArea.Width
            End If

            If oSize.Height > oScreen.WorkingArea.Height Then
                oSize.Height = oScreen.WorkingArea.Height
            End If

            m_oSettings.PresentationSettings.GridSize = oSize

            MAXCOLS = CInt(Int((oSize.Width - DEFAULTPAD) / (DEFAULTWIDTH + DEFAULTPAD)))
            MAXROWS = CInt(Int((oSize.Height - DEFAULTPAD) / (DEFAULTHEIGHT + DEFAULTPAD)))
        End If

        If m_oData.m_oCurrentParticipantList.HasParticipants Then
            iFirstNameIndex = m_oData.m_oCurrentParticipantList.HeaderIndex.IndexOf(CStr(DISPLAYTEXT("FieldFName")))
            iLastNameIndex = m_oData.m_oCurrentParticipantList.HeaderIndex.IndexOf(CStr(DISPLAYTEXT("FieldLName")))

            If iFirstNameIndex = -1 Then iFirstNameIndex = m_oData.m_oCurrentParticipantList.HeaderIndex.IndexOf("First Name")
            If iLastNameIndex = -1 Then iLastNameIndex = m_oData.m_oCurrentParticipantList.HeaderIndex.IndexOf("Last Name")
        End If


        REM we will want to draw at whatever size is the max we have for responses/participants.  Go through responses to see if additional names are needed
        m_oDeviceHash.Clear()
        GetParticipantInfo()
        DrawGrid()

        ' The designer colour is kept before the panel becomes Transparent, because
        ' MakeTransparent uses its RGB.
        m_oPanelColor = pnlControls.BackColor

        pnlControls.BackColor = Color.Transparent

        lblRotate.Text = CStr(DISPLAYTEXT("GridRotate"))
        lblFontSize.Text = Replace(CStr(DISPLAYTEXT("GridFontSizeLabel")), "{1}", CStr(m_sFont))

        ' Starts the panel at 0.2 so it is faint until the cursor comes over the form.
        MakeTransparent(0.2)

        tmrRotate.Interval = m_oSettings.PresentationSettings.GridRotationInterval * 1000

    End Sub


    ''' <summary>
    ''' Plus and minus, on both the numeric keypad and the main keyboard, change the font by one
    ''' point.
    ''' </summary>
    Private Sub frmGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Add OrElse e.KeyCode = Keys.Oemplus Then
            SetFontSize(m_sFont + 1)
        ElseIf e.KeyCode = Keys.Subtract OrElse e.KeyCode = Keys.OemMinus Then
            SetFontSize(m_sFont - 1)
        End If
    End Sub

    Private Sub frmGrid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
Rem we disabled keypress event to set font size because it was causing problems resetting the backcolor on a response
Rem Basically, on first key press, it would resize the form which would steal the focus and generate
Rem a second key press.

        If e.KeyChar = "+" Then
        ElseIf e.KeyChar = "-" Then
        End If
    End Sub


    ''' <summary>
    ''' While the left button is held and no edge resize is under way, the form's corner follows the
    ''' cursor less the grab offset: grabbed at (30, 40) with the cursor at (500, 300), the form
    ''' moves to (470, 260).
    ''' </summary>
    Private Sub frmGrid_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If e.Button = MouseButtons.Left Then
            If Not STARTRESIZE Then

                Dim oNewLoc As Point = Control.MousePosition
                oNewLoc.Offset(MDX * -1, MDY * -1)
                Me.Location = oNewLoc

            End If
        End If
    End Sub

    ''' <summary>
    ''' Cells share this handler. For a cell, the cell's position is added to the click point to get
    ''' form coordinates, so dragging on a cell moves the form the same way.
    ''' </summary>
    Private Sub frmGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        If e.Button = MouseButtons.Left Then
            If sender.name = "frmGrid" Then
                'is the form
                MDX = e.X
                MDY = e.Y
            Else
                'is something else
                MDX = e.X + sender.left
                MDY = e.Y + sender.top
            End If
        End If

    End Sub

    Private Sub frmGrid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        If e.Button = MouseButtons.Left Then
            ValidatePosition()
        End If
    End Sub

    Private Sub ValidatePosition()
        Dim oScreen As Screen = GetScreen
    End Sub

    ''' <summary>
    ''' Edge-resize helpers driven by cursor travel from STARTPOS. MoveTop changes height and top by
    ''' the same amount in opposite directions, so the bottom edge stays in place: moving down 10
    ''' pixels makes the form 10 shorter and its top 10 lower.
    ''' </summary>
    Private Sub MoveTop(ByRef e As System.Windows.Forms.MouseEventArgs)
        If e.Y > STARTPOS.Y Then
            Me.Height = Me.Height - (e.Y - STARTPOS.Y)
            Me.Top = Me.Top + (e.Y - STARTPOS.Y)
        Else
            Me.Height = Me.Height + (STARTPOS.Y - e.Y)
            Me.Top = Me.Top - (STARTPOS.Y - e.Y)
        End If
    End Sub

    ''' <summary>
    ''' MoveBottom and MoveRight only change the size, which grows by the travel past STARTPOS.
    ''' </summary>
    Private Sub MoveBottom(ByRef e As System.Windows.Forms.MouseEventArgs)
        Me.Height = Me.Height - (STARTPOS.Y - e.Y)
    End Sub

    ''' <summary>
    ''' MoveLeft keeps the right edge fixed, the same way MoveTop keeps the bottom.
    ''' </summary>
    Private Sub MoveLeft(ByRef e As System.Windows.Forms.MouseEventArgs)
        If e.X > STARTPOS.X Then
            Me.Width = Me.Width - (e.X - STARTPOS.X)
            Me.Left = Me.Left + (e.X - STARTPOS.X)
        Else
            Me.Width = Me.Width + (STARTPOS.X - e.X)
            Me.Left = Me.Left - (STARTPOS.X - e.X)
        End If
    End Sub

    Private Sub MoveRight(ByRef e As System.Windows.Forms.MouseEventArgs)
        Me.Width = Me.Width - (STARTPOS.X - e.X)
    End Sub

    ''' <summary>
    ''' The flag is set first so the Closing handler allows the close instead of hiding the form.
    ''' </summary>
    Public Sub KillGrid()
        m_bKillGrid = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Moves to the next page; UpdateInfo wraps to page 1 after the last.
    ''' </summary>
    Private Sub tmrRotate_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrRotate.Tick
        UpdateInfo(iLastPage + 1)
    End Sub

    ''' <summary>
    ''' Refills the current page even when it has not changed.
    ''' </summary>
    Private Sub CheckGrid()
        UpdateInfo(iLastPage, True)
    End Sub

    ''' <summary>
    ''' Rotation is paused while hidden. On showing, the current page is refreshed and rotation
    ''' resumes only when m_bRotate has been set by a full page.
    ''' </summary>
    Private Sub frmGrid_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        If Not Me.Visible And tmrRotate.Enabled Then
            tmrRotate.Enabled = False
        ElseIf Me.Visible Then
            CheckGrid()
            tmrRotate.Enabled = m_bRotate
        End If
    End Sub

    ''' <summary>
    ''' Unless KillGrid asked for it, closing is cancelled and the form hidden, so its loaded
    ''' entries and responses are kept for the next show.
    ''' </summary>
    Private Sub frmGrid_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If Not m_bKillGrid Then
            e.Cancel = True
            Me.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Places the form at the preset position within the working area: top positions sit one pixel
    ''' below the show bar, side positions are 5 pixels in, and centred ones use half the
    ''' difference. A 400-pixel form on a 1920 area is centred at left 760.
    ''' </summary>
    Private Sub RePosition()
        Dim oScreen As Screen = GetScreen
        Select Case m_oSettings.PresentationSettings.GridPosition
            Case TPPresentationSettings.TPGridPosition.Top
                Me.Top = oScreen.WorkingArea.Top + m_oShowbar.Height + 1
                Me.Left = CInt(oScreen.WorkingArea.Left + (oScreen.WorkingArea.Width / 2) - (Me.Width / 2))
            Case TPPresentationSettings.TPGridPosition.Bottom
                Me.Top = oScreen.WorkingArea.Top + oScreen.WorkingArea.Height - Me.Height
                Me.Left = CInt(oScreen.WorkingArea.Left + (oScreen.WorkingArea.Width / 2) - (Me.Width / 2))
            Case TPPresentationSettings.TPGridPosition.Left
                Me.Top = CInt(oScreen.WorkingArea.Top + (oScreen.WorkingArea.Height / 2) - (Me.Height / 2))
                Me.Left = oScreen.WorkingArea.Left + 5
            Case TPPresentationSettings.TPGridPosition.Right
                Me.Top = CInt(oScreen.WorkingArea.Top + (oScreen.WorkingArea.Height / 2) - (Me.Height / 2))
                Me.Left = oScreen.WorkingArea.Left + (oScreen.WorkingArea.Width) - (Me.Width + 5)
            Case TPPresentationSettings.TPGridPosition.Center
                Me.Top = CInt(oScreen.WorkingArea.Top + (oScreen.WorkingArea.Height / 2) - (Me.Height / 2))
                Me.Left = CInt(oScreen.WorkingArea.Left + (oScreen.WorkingArea.Width / 2) - (Me.Width / 2))
            Case TPPresentationSettings.TPGridPosition.TopLeft
                Me.Top = oScreen.WorkingArea.Top + m_oShowbar.Height + 1
                Me.Left = oScreen.WorkingArea.Left + 5
            Case TPPresentationSettings.TPGridPosition.TopRight
                Me.Top = oScreen.WorkingArea.Top + m_oShowbar.Height + 1
                Me.Left = oScreen.WorkingArea.Left + (oScreen.WorkingArea.Width) - (Me.Width + 5)
            Case TPPresentationSettings.TPGridPosition.BottomLeft
                Me.Top = oScreen.WorkingArea.Top + oScreen.WorkingArea.Height - Me.Height
                Me.Left = oScreen.WorkingArea.Left + 5
            Case TPPresentationSettings.TPGridPosition.BottomRight
                Me.Top = oScreen.WorkingArea.Top + oScreen.WorkingArea.Height - Me.Height
                Me.Left = oScreen.WorkingArea.Left + (oScreen.WorkingArea.Width) - (Me.Width + 5)
        End Select

    End Sub

    Private Sub frmGrid_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A form given an explicit location is not moved on load.
        If bManualLocation Then Exit Sub
        RePosition()
    End Sub

    ''' <summary>
    ''' Hands activation back to the first slide show window when the cursor leaves; failures, such
    ''' as no window being open, are ignored.
    ''' </summary>
    Private Sub frmGrid_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseLeave
        Try
            If PPApp.SlideShowWindows.Count > 0 Then
                PPApp.SlideShowWindows(1).Activate()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the control panel fully opaque when the cursor enters a form whose panel was hidden.
    ''' </summary>
    Private Sub frmGrid_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        If pnlControls.Visible = False Then
            pnlControls.Visible = True
            dFade = 1
            MakeTransparent(1)
        End If
    End Sub

    ''' <summary>
    ''' Fades the control panel: full while the cursor is over it, otherwise 0.12 lower each tick.
    ''' The floor is 0.2 while the cursor is in the form and 0 outside it, and the panel is hidden
    ''' once it has reached 0 with the cursor outside.
    ''' </summary>
    Private Sub tmrPanel_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrPanel.Tick
        Dim oPoint As Point
        Dim oMenuLoc As Point
        Dim oMenuMaxLoc As Point

        If pnlControls.Visible Then
            If Me.Left < Cursor.Position.X And Me.Right > Cursor.Position.X And Me.Top < Cursor.Position.Y And Me.Bottom > Cursor.Position.Y Then
                Rem in the screen shot
                dMinFade = 0.2
            Else
                dMinFade = 0
                If dFade = 0 Then
                    Rem if we have totally faded, hide it
                    pnlControls.Visible = False
                End If
            End If
        Else
            dMinFade = 0.2
        End If

        If pnlControls.Visible Then
            Rem if it is visible, check to see where it is, and if the mouse is over it have it get bolder
            oMenuLoc = Me.PointToScreen(pnlControls.Location)
            oMenuMaxLoc = Me.PointToScreen(New Point(pnlControls.Right, pnlControls.Bottom))
            If oMenuLoc.X < Cursor.Position.X And oMenuMaxLoc.X > Cursor.Position.X And oMenuLoc.Y < Cursor.Position.Y And oMenuMaxLoc.Y > Cursor.Position.Y Then
                Rem mouse is in the picture
                dFade = 1
                MakeTransparent(dFade)
            Else
                ' The level is only applied while above the floor, so from 1 with a floor of 0.2
                ' the last drawn level is about 0.28 before the value is pinned to 0.2.
                dFade -= 0.12

                If dFade < dMinFade Then
                    dFade = dMinFade
                Else
                    MakeTransparent(dFade)
                End If
            End If
        End If

    End Sub

    Private Sub pnlControls_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlControls.MouseEnter
        MakeTransparent(1)
    End Sub

    ''' <summary>
    ''' The timer is restarted around the manual step so the next automatic rotation waits a full
    ''' interval.
    ''' </summary>
    Private Sub btnBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBack.Click
        tmrRotate.Stop()
        UpdateInfo(iLastPage - 1)
        tmrRotate.Start()
    End Sub

    Private Sub btnForward_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnForward.Click
        tmrRotate.Stop()
        UpdateInfo(iLastPage + 1)
        tmrRotate.Start()
    End Sub

    Private Sub btnSmaller_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSmaller.Click
        SetFontSize(m_sFont - 1)
    End Sub

    Private Sub btnLarger_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLarger.Click
        SetFontSize(m_sFont + 1)
    End Sub

    ''' <summary>
    ''' Keeps the control panel pinned to the bottom-left corner of the client area.
    ''' </summary>
    Private Sub frmGrid_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        pnlControls.Left = 0
        pnlControls.Top = ClientSize.Height - pnlControls.Height
    End Sub

    ''' <summary>
    ''' Widens the clip by a pixel on each side and clears it to white.
    ''' </summary>
    Private Sub frmGrid_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        e.Graphics.SetClip(New Rectangle(e.ClipRectangle.Left - 1, e.ClipRectangle.Top - 1, e.ClipRectangle.Width + 2, e.ClipRectangle.Height + 2))
        e.Graphics.Clear(Color.White)
    End Sub
End Class
End Namespace
