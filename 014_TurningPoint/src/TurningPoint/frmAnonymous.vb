Imports Microsoft.Office.Interop

Namespace TurningPoint
Public Class frmAnonymous
    ''' <summary>
    ''' Offset of the cursor inside the form, captured on a left-button press and subtracted from
    ''' the screen cursor position while dragging.
    ''' </summary>
    Private MDX As Integer
    Private MDY As Integer
    Private STARTPOS As Point
    ''' <summary>
    ''' True once SetPosition has snapped the form to a screen edge, so Paint and ChangeSize re-snap
    ''' it when its size changes; dragging clears it.
    ''' </summary>
    Private bLocked As Boolean = False
    ''' <summary>
    ''' The last snap targets passed to SetPosition, replayed when a locked form is resized.
    ''' </summary>
    Private eVert As eTopOrBottom = eTopOrBottom.Ignore
    Private eHorz As eLeftOrRight = eLeftOrRight.Ignore
    Private bBackgroundMode As Boolean = True
    Private sMessage As String = "Test Message"
    ''' <summary>
    ''' Font height in pixels for the message; ChangeSize clamps it to 24 through 96.
    ''' </summary>
    Private iSize As Integer = 36
    Public Sub New(ByVal NewMessage As String)
        ' The message is stored before the designer setup runs, so the first paint already has
        ' text to measure.
        sMessage = NewMessage
        InitializeComponent()
        Language.RTLAlignForm(Me)
    End Sub
    Private Sub frmLoginInfo_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ' Moves the form so the grab point stays under the cursor: pressed at (30,20) with the
        ' cursor at screen (500,400), the form goes to (470,380).
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim L As Point = MousePosition
            L.Offset(MDX * -1, MDY * -1)
            Me.Location = L
            bLocked = False
        End If
    End Sub
    Private Sub frmLoginInfo_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            MDX = e.X
            MDY = e.Y
        End If
    End Sub
    Private Sub frmLoginInfo_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None Then
                ValidatePosition()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Ignore makes SetPosition leave the horizontal position unchanged.
    ''' </summary>
    Public Enum eLeftOrRight
        Left
        Right
        Center
        Ignore
    End Enum
    ''' <summary>
    ''' Ignore makes SetPosition leave the vertical position unchanged.
    ''' </summary>
    Public Enum eTopOrBottom
        Top
        Bottom
        Ignore
    End Enum
    ''' <summary>
    ''' Snaps this Message Form to the given position on the screen that this form is on.
    ''' </summary>
    Public Sub SetPosition(ByVal Vertical As eTopOrBottom, ByVal Horizontal As eLeftOrRight)
        ' All edges come from the screen holding most of this form, so snapping works on any
        ' monitor.
        Dim Scr As Screen = Screen.FromControl(Me)

        Select Case Vertical
            Case eTopOrBottom.Top
                Me.Top = Scr.Bounds.Top
            Case eTopOrBottom.Bottom
                Me.Top = Scr.Bounds.Bottom - Me.Height
                ' When the login-info form is visible and docked bottom-centre, this form stacks
                ' above it; with screen bottom 1080, login height 50 and this form 64 high, Top
                ' becomes 1016 - 50 = 966.
                If Not (m_oShowbar.m_ofrmLoginInfo Is Nothing) AndAlso m_oShowbar.m_ofrmLoginInfo.Visible Then
                    If (m_oShowbar.m_ofrmLoginInfo.Top + m_oShowbar.m_ofrmLoginInfo.Height) = Scr.Bounds.Bottom Then
                        If m_oShowbar.m_ofrmLoginInfo.Left = CInt((Scr.Bounds.Left + Scr.Bounds.Right - m_oShowbar.m_ofrmLoginInfo.Width) / 2) Then
                            Me.Top = Me.Top - m_oShowbar.m_ofrmLoginInfo.Height
                        End If
                    End If
                End If
        End Select
        Select Case Horizontal
            Case eLeftOrRight.Left
                Me.Left = Scr.Bounds.Left
            Case eLeftOrRight.Right
                Me.Left = Scr.Bounds.Right - Me.Width
            Case eLeftOrRight.Center
                ' Centres on the screen, e.g. bounds 0 to 1920 and width 320 give Left = 800.
                Me.Left = CInt((Scr.Bounds.Left + Scr.Bounds.Right - Me.Width) / 2)
        End Select
        ' Remembering the targets lets a later size change put the form back against the same
        ' edges.
        bLocked = True
        eVert = Vertical
        eHorz = Horizontal
    End Sub
    Private Sub ValidatePosition()
    End Sub
    Private Sub MoveTop(ByRef e As System.Windows.Forms.MouseEventArgs)
        If e.Y > STARTPOS.Y Then
            Me.Height = Me.Height - (e.Y - STARTPOS.Y)
            Me.Top = Me.Top + (e.Y - STARTPOS.Y)
        Else
            Me.Height = Me.Height + (STARTPOS.Y - e.Y)
            Me.Top = Me.Top - (STARTPOS.Y - e.Y)
        End If
    End Sub
    Private Sub MoveBottom(ByRef e As System.Windows.Forms.MouseEventArgs)
        Me.Height = Me.Height - (STARTPOS.Y - e.Y)
    End Sub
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
    Private Sub frmAnonymous_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDoubleClick

    End Sub
    Private Property BackgroundMode() As Boolean
        Get
            Return bBackgroundMode
        End Get
        Set(ByVal value As Boolean)
            bBackgroundMode = value
            Me.Refresh()
            If bBackgroundMode Then

            End If
        End Set
    End Property
    Private Sub frmAnonymous_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseClick
        ' Hit areas match the grey squares drawn in Paint: 10 pixels from the top or left, and
        ' more than Width - 12 or Height - 12 for the far sides.
        If e.Location.Y < 10 Then
            If e.Location.X < 10 Then
                SetPosition(eTopOrBottom.Top, eLeftOrRight.Left)
            ElseIf e.Location.X > Me.Width - 12 Then
                SetPosition(eTopOrBottom.Top, eLeftOrRight.Right)
            ElseIf e.Location.X < (Me.Width / 2) + 5 Then
                If e.Location.X > (Me.Width / 2) - 5 Then
                    SetPosition(eTopOrBottom.Top, eLeftOrRight.Center)
                End If
            End If
        ElseIf e.Location.Y > Me.Height - 12 Then
            If e.Location.X < 10 Then
                SetPosition(eTopOrBottom.Bottom, eLeftOrRight.Left)
            ElseIf e.Location.X > Me.Width - 12 Then
                SetPosition(eTopOrBottom.Bottom, eLeftOrRight.Right)
            ElseIf e.Location.X < (Me.Width / 2) + 5 Then
                If e.Location.X > (Me.Width / 2) - 5 Then
                    SetPosition(eTopOrBottom.Bottom, eLeftOrRight.Center)
                End If
            End If
        End If
    End Sub
    Private Sub frmAnonymous_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        ' Focus lets the keyboard handler and the mouse wheel reach this form; leaving background
        ' mode repaints with the snap squares.
        Me.Focus()
        BackgroundMode = False
    End Sub
    Private Sub frmAnonymous_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseLeave
        BackgroundMode = True
        ' Hands activation back to the first running slide show window, or to the application
        ' itself when no show is running.
        If PPApp.SlideShowWindows.Count > 0 Then
            PPApp.SlideShowWindows(1).Activate()
        Else
            PPApp.Activate()
        End If
    End Sub
    Public Property Message() As String
        Get
            Return sMessage
        End Get
        Set(ByVal value As String)
            sMessage = value
            ' Repainting also resizes the form to the new text and hides it when the text is
            ' empty.
            Me.Refresh()
        End Set
    End Property
    Private Sub frmAnonymous_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim drawFont As New System.Drawing.Font("Tahoma", CSng(iSize), FontStyle.Regular, GraphicsUnit.Pixel)
        Dim bResize As Boolean = False
        Dim drawFormat As New System.Drawing.StringFormat()
        '--- Centre the description ---
        If sMessage Is Nothing OrElse Trim(sMessage) = "" Then
            ' An empty or whitespace-only message hides the form; the Is Nothing test comes first
            ' so Trim never sees a null.
            Me.Visible = False
        Else
            Me.Visible = True
        End If
        drawFormat.Alignment = StringAlignment.Center
        Dim sSize As SizeF = e.Graphics.MeasureString(sMessage, drawFont, New PointF(10, 10), drawFormat)
        If bLocked Then
            ' Only a locked form whose measured size differs from its current one needs
            ' re-snapping after drawing.
            If Not (Me.Height = sSize.Height + 20 And Me.Width = sSize.Width + 20) Then
                bResize = True
            End If
        End If
        ' Adds 10 pixels of padding on each side: text measuring 300 by 44 gives a 320 by 64 form.
        Me.Height = sSize.Height + 20
        Me.Width = sSize.Width + 20
        '--- Start with a blank form ---
        e.Graphics.Clear(Drawing.Color.White)
        If Not bBackgroundMode Then
            '--- Draw in the corner arrows ---
            e.Graphics.FillRectangle(Brushes.DarkGray, 0, 0, 10, 10)
            e.Graphics.FillRectangle(Brushes.DarkGray, 0, Me.Height - 12, 10, 10)
            e.Graphics.FillRectangle(Brushes.DarkGray, Me.Width - 12, 0, 10, 10)
            e.Graphics.FillRectangle(Brushes.DarkGray, Me.Width - 12, Me.Height - 12, 10, 10)
            e.Graphics.FillRectangle(Brushes.DarkGray, CInt((Me.Width / 2) - 5), 0, 10, 10)
            e.Graphics.FillRectangle(Brushes.DarkGray, CInt((Me.Width / 2) - 5), Me.Height - 12, 10, 10)
        End If
        ' With centre alignment the text is centred horizontally around this x position.
        e.Graphics.DrawString(Me.Message, drawFont, Brushes.Black, CInt((Me.Width / 2) - 5), 10, drawFormat)
        drawFont.Dispose()
        drawFormat.Dispose()
        If bResize Then
            ' Runs after drawing so the new Height and Width are used when the form is snapped
            ' back to its edges.
            SetPosition(eVert, eHorz)
        End If
    End Sub

    Private Sub frmAnonymous_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseWheel
        ' A standard wheel notch reports 120, so each notch changes the font size by one pixel.
        iSize = iSize + (e.Delta / 120)
        ChangeSize()
    End Sub
    Private Sub ChangeSize()
        ' The clamp happens here, so any caller may overshoot the range first.
        If iSize < 24 Then iSize = 24
        If iSize > 96 Then iSize = 96
        ' Refresh triggers Paint, which measures the text at the new size and resizes the form
        ' before any re-snap.
        Me.Refresh()
        If bLocked Then
            SetPosition(eVert, eHorz)
        End If
    End Sub
#Region "Set CC Size from Keyboard"
    Private Sub frmAnonymous_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' Only "-" and "+" change the size, one pixel per press; other keys leave without
        ' repainting.
        If e.KeyChar = "-" Then
            iSize = iSize - 1
        ElseIf e.KeyChar = "+" Then
            iSize = iSize + 1
        Else
            Exit Sub
        End If
        ChangeSize()
    End Sub
#End Region
End Class
End Namespace
