Namespace TurningPoint
Public Class frmMain

    Public Sub New()
        InitializeComponent()
        Language.RTLAlignForm(Me)
    End Sub

#Region ""

    ''' <summary>
    ''' Timer that moves the device check out of the message handler; WndProc starts it, and it is
    ''' stopped on its first tick or when the form closes.
    ''' </summary>
    Private WithEvents oUSBTimer As New System.Windows.Forms.Timer

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            ' For message 537 the check is scheduled 200 ms later instead of running here; every
            ' message, this one included, still reaches the base handler below.
            Case 537
                oUSBTimer.Interval = 200
                oUSBTimer.Start()
        End Select
        MyBase.WndProc(m)
    End Sub

    Private Sub oUSBTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles oUSBTimer.Tick
        ' Stopping before the check makes each start of the timer produce a single tick.
        oUSBTimer.Stop()
        ' The shared response-devices flag is set only when a change is reported; nothing in this
        ' form clears it.
        If ReceiverDetection.DevicesChanged() Then
            ControlModule.m_oResponseDevices.m_bDevicesNeedUpdated = True
        End If
    End Sub

    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        oUSBTimer.Stop()
    End Sub

#End Region

#Region "Form Events"

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        lblVersion.Text = DISPLAYTEXT("version") & "  " & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString()

        ' Only a License value of exactly "NA" shows the unlicensed text; any other value shows
        ' the licence label followed by the user.
        If (m_oSettings.License = "NA") Then
            lblLicensed.Text = DISPLAYTEXT("unlicensed")
        Else
            lblLicensed.Text = DISPLAYTEXT("license") & "  " & m_oSettings.User
        End If

        lblLegal.Text = DISPLAYTEXT("protect")
        lblCopyright.Text = DISPLAYTEXT("copyright")

        ' Called once at load with its result ignored, before any timer tick can run.
        ReceiverDetection.DevicesChanged()

    End Sub

    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The gradient's end point depends on Me.Width, so the whole form is repainted on every
        ' resize.
        Me.Invalidate()
    End Sub

    Private Sub frmMain_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Try
            Dim oFillBrush As System.Drawing.Brush
            ' In right-to-left layout the two colours are swapped, mirroring the gradient's
            ' direction.
            If Me.RightToLeft = Windows.Forms.RightToLeft.Yes Then
                oFillBrush = New Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(Me.Width, 0), Color.FromArgb(240, 118, 0), Color.FromArgb(246, 172, 103))
            Else
                oFillBrush = New Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(Me.Width, 0), Color.FromArgb(246, 172, 103), Color.FromArgb(240, 118, 0))
            End If
            e.Graphics.FillRectangle(oFillBrush, Me.ClientRectangle)
            oFillBrush.Dispose()

        Catch ex As Exception
        End Try

    End Sub

    Private Sub lblLegal_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblLegal.Paint
    End Sub

#End Region

End Class
End Namespace
