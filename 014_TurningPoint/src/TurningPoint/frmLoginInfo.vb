' Shows a text message in a white box that is sized to fit the text, and lets the user move it
' around the screen. Paint measures the message at the current pixel size, resizes the form to
' fit, and hides or shows the form depending on whether the text is blank. The user can drag the
' form, snap it to an edge by clicking the handle squares, change the text size with the wheel or
' the +/- keys, and hide it with a double-click. SetPosition records a snap in bLocked, eVert and
' eHorz, so Paint and ChangeSize can re-anchor the form after its size changes. Dragging clears
' that snap.
Option Strict Off
Imports System.Drawing.Drawing2D
Namespace TurningPoint
Public Class frmLoginInfo

    ''' <summary>
    ''' MDX and MDY hold the cursor's offset inside the form when the left button is pressed, so
    ''' MouseMove keeps the same grab point while dragging.
    ''' </summary>
    Dim MDX As Integer
    Dim MDY As Integer
    ''' <summary>
    ''' Reference point from which the Move* helpers measure how far the cursor has travelled.
    ''' </summary>
    Dim STARTPOS As Point
    ''' <summary>
    ''' True after SetPosition has snapped the form. Paint and ChangeSize then reapply eVert and
    ''' eHorz so a size change keeps the form anchored.
    ''' </summary>
    Dim bLocked As Boolean = False
    Dim eVert As eTopOrBottom = eTopOrBottom.Ignore
    Dim eHorz As eLeftOrRight = eLeftOrRight.Ignore

    Private Sub frmLoginInfo_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim oLoc As Point = MousePosition
            ' The new top-left corner is the screen cursor position minus the grab offset. For
            ' example, grabbed at (30,12) with the cursor at (500,300), the form moves to
            ' (470,288).
            oLoc.Offset(MDX * -1, MDY * -1)
            Me.Location = oLoc
            ' A manual drag cancels any snap, so later resizes no longer re-anchor the form.
            bLocked = False
        End If
    End Sub

    Private Sub frmLoginInfo_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            MDX = e.X
            MDY = e.Y
        End If
    End Sub

    Private Sub frmLoginInfo_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' The form is clamped back onto the screen only when it is borderless.
            If Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None Then
                ValidatePosition()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Aligns to the full screen bounds, not the working area. Ignore leaves that axis unchanged.
    ''' The choice is stored so later size changes can reapply it.
    ''' </summary>
    Public Sub SetPosition(ByVal Vertical As eTopOrBottom, ByVal Horizontal As eLeftOrRight)
        Dim oScreen As Screen = Screen.FromControl(Me)

        Select Case Vertical
            Case eTopOrBottom.Top
                Me.Top = oScreen.Bounds.Top
            Case eTopOrBottom.Bottom
                Me.Top = oScreen.Bounds.Bottom - Me.Height
        End Select

        Select Case Horizontal
            Case frmLoginInfo.eLeftOrRight.Left
                Me.Left = oScreen.Bounds.Left
            Case frmLoginInfo.eLeftOrRight.Right
                Me.Left = oScreen.Bounds.Right - Me.Width
            Case frmLoginInfo.eLeftOrRight.Center
                ' With bounds 0..1920 and a width of 400, Left = (0+1920-400)/2 = 760. Under
                ' Option Strict Off the division result is converted to Integer implicitly.
                Me.Left = (oScreen.Bounds.Left + oScreen.Bounds.Right - Me.Width) / 2
        End Select

        bLocked = True
        eVert = Vertical
        eHorz = Horizontal
    End Sub

    ''' <summary>
    ''' Keeps part of the form reachable. The top edge stays at least 20 px above WorkingArea.Height
    ''' and not above the working area's top. At least 20 px of the form stays right of the left
    ''' edge, and the left edge stays 20 px inside the right edge. For example, with left 0, width
    ''' 300 and Left -290, Left+Width = 10 &lt; 20, so Left becomes 0-300+20 = -280.
    ''' </summary>
    Private Sub ValidatePosition()
        Dim oScreen As Screen = GetScreen()
        If Me.Top > oScreen.WorkingArea.Height - 20 Then
            Me.Top = oScreen.WorkingArea.Height - 20
        End If

        If Me.Top < oScreen.WorkingArea.Top Then
            Me.Top = oScreen.WorkingArea.Top
        End If

        If Me.Left + Me.Width < oScreen.WorkingArea.Left + 20 Then
            Me.Left = oScreen.WorkingArea.Left - Me.Width + 20
        End If

        If Me.Left > oScreen.WorkingArea.Left + oScreen.WorkingArea.Width - 20 Then
            Me.Left = oScreen.WorkingArea.Left + oScreen.WorkingArea.Width - 20
        End If
    End Sub

    ''' <summary>
    ''' Moves the top edge with the cursor. Height and Top change by the same amount in both
    ''' branches, so the bottom edge stays fixed.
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
    ''' Height changes by the cursor's vertical travel from STARTPOS; the top edge does not move.
    ''' </summary>
    Private Sub MoveBottom(ByRef e As System.Windows.Forms.MouseEventArgs)
        Me.Height = Me.Height - (STARTPOS.Y - e.Y)
    End Sub

    ''' <summary>
    ''' The horizontal counterpart of MoveTop: Width and Left shift together, so the right edge
    ''' stays fixed.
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
    ''' Double-click hides the form, resets the menu item to its "show" text and repaints
    ''' m_ofrmAnonymous when it exists.
    ''' </summary>
    Private Sub frmLoginInfo_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDoubleClick
        If Not m_oShowbar Is Nothing Then
            m_oShowbar.mnuShowLoginInfo.Text = DISPLAYTEXT.Item("Showbar-ShowLoginInfo")
        End If
        Me.Visible = False
        If m_oShowbar IsNot Nothing AndAlso m_oShowbar.m_ofrmAnonymous IsNot Nothing Then
            m_oShowbar.m_ofrmAnonymous.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' False while the cursor is over the form, which makes Paint draw the snap handles. The setter
    ''' repaints so the handles appear or disappear at once.
    ''' </summary>
    Private bBackgroundMode As Boolean = True
    Private Property BackgroundMode() As Boolean
        Get
            Return bBackgroundMode
        End Get
        Set(ByVal value As Boolean)
            bBackgroundMode = value
            Me.Refresh()
            If bBackgroundMode = True Then
            End If
        End Set
    End Property

    ''' <summary>
    ''' The hit areas match the handle squares drawn in Paint: top row y&lt;10, bottom row
    ''' y&gt;Height-12, left x&lt;10, right x&gt;Width-12. Centre needs x within 5 px of the middle;
    ''' with a width of 400 that is 195&lt;x&lt;205.
    ''' </summary>
    Private Sub frmLoginInfo_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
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

    Private Sub frmLoginInfo_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        ' Focus is taken so the +/- keys reach KeyPress.
        Me.Focus()
        BackgroundMode = False
    End Sub

    Private Sub frmLoginInfo_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        BackgroundMode = True
        ' Hands activation back to PPApp: to the first slide show window when one exists (the
        ' collection is 1-based), otherwise to the application.
        If PPApp.SlideShowWindows.Count > 0 Then
            PPApp.SlideShowWindows(1).Activate()
        Else
            PPApp.Activate()
        End If
    End Sub

    Private sMessage As String = "Test Message"
    ''' <summary>
    ''' The setter repaints, and Paint then resizes the form to the new text or hides it if the text
    ''' is blank.
    ''' </summary>
    Public Property Message() As String
        Get
            Return sMessage
        End Get
        Set(ByVal value As String)
            sMessage = value
            Me.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Font size in pixels. ChangeSize keeps it between 24 and 96.
    ''' </summary>
    Private iSize As Integer = 36
    Private Sub frmLoginInfo_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim oFont As New Drawing.Font("Tahoma", iSize, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim bMove As Boolean = False

        Dim oStringformat As New StringFormat
        ' Blank or Nothing text hides the form and switches the menu item to "show". Any other
        ' text shows the form and switches it to "hide".
        If sMessage Is Nothing OrElse Trim(sMessage) = "" Then
            Me.Visible = False
            If Not m_oShowbar Is Nothing Then
                m_oShowbar.mnuShowLoginInfo.Text = DISPLAYTEXT.Item("Showbar-ShowLoginInfo")
            End If
        Else
            Me.Visible = True
            If Not m_oShowbar Is Nothing Then
                m_oShowbar.mnuShowLoginInfo.Text = DISPLAYTEXT.Item("Showbar-HideLoginInfo")

            End If

        End If

        oStringformat.Alignment = StringAlignment.Center

        ' bMove is decided before the resize: if the form is snapped and its size will change,
        ' SetPosition runs after drawing so a right- or bottom-anchored form stays on its edge.
        ' The form gets a 20 px margin around the text.
        Dim mySize As SizeF = e.Graphics.MeasureString(sMessage, oFont, New PointF(10, 10), oStringformat)
        If bLocked = True Then
            If Not (Me.Height = mySize.Height + 20 And Me.Width = mySize.Width + 20) Then
                bMove = True
            End If
        End If

        Me.Height = mySize.Height + 20
        Me.Width = mySize.Width + 20

        e.Graphics.Clear(Color.White)
        If bBackgroundMode = False Then
            ' The six handle squares at the corners and at top and bottom centre are the targets
            ' that MouseClick tests.
            e.Graphics.FillRectangle(Brushes.DarkGray, 0, 0, 10, 10)
            e.Graphics.FillRectangle(Brushes.DarkGray, 0, Me.Height - 12, 10, 10)
            e.Graphics.FillRectangle(Brushes.DarkGray, Me.Width - 12, 0, 10, 10)
            e.Graphics.FillRectangle(Brushes.DarkGray, Me.Width - 12, Me.Height - 12, 10, 10)
            e.Graphics.FillRectangle(Brushes.DarkGray, CInt((Me.Width / 2) - 5), 0, 10, 10)
            e.Graphics.FillRectangle(Brushes.DarkGray, CInt((Me.Width / 2) - 5), Me.Height - 12, 10, 10)
        End If
        ' With centred alignment the text is centred on the point 5 px left of the form's
        ' midpoint, 10 px from the top.
        e.Graphics.DrawString(Message, oFont, Brushes.Black, CInt((Me.Width / 2) - 5), 10, oStringformat)

        If bMove = True Then
            SetPosition(eVert, eHorz)
        End If
        oStringformat.Dispose()
        oFont.Dispose()
    End Sub

    Private Sub frmLoginInfo_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        ' Each wheel notch (Delta 120) changes the size by 1 px. Delta/120 is a Double that is
        ' converted implicitly.
        iSize = iSize + (e.Delta / 120)
        ChangeSize()
    End Sub

    ''' <summary>
    ''' Clamps iSize to 24..96, then repaints, which resizes the form. If snapped, the form is
    ''' re-anchored to its recorded edges.
    ''' </summary>
    Private Sub ChangeSize()
        If iSize < 24 Then
            iSize = 24
        ElseIf iSize > 96 Then
            iSize = 96
        End If
        Me.Refresh()
        If bLocked = True Then
            SetPosition(eVert, eHorz)
        End If
    End Sub

    Private Sub frmLoginInfo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If e.KeyChar = "-" Then
            iSize = iSize - 1
            ChangeSize()
        ElseIf e.KeyChar = "+" Then
            iSize = iSize + 1
            ChangeSize()
        End If
    End Sub

    Public Sub New(ByVal NewMessage As String)
        MyBase.New()
        ' The message is stored before InitializeComponent, so the first Paint already measures
        ' it.
        sMessage = NewMessage

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call.
        Language.RTLAlignForm(Me)

    End Sub

    ''' <summary>
    ''' Ignore tells SetPosition to leave that axis alone. It is also the value before any snap.
    ''' </summary>
    Enum eTopOrBottom
        Top
        Bottom
        Ignore
    End Enum

    Enum eLeftOrRight
        Left
        Right
        Center
        Ignore
    End Enum

End Class
End Namespace
