' Places a small progress window five pixels in from the bottom-right of the primary screen's
' working area and paints an orange radial gradient over its lower half.
Namespace TurningPoint
Public Class frmProgress

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        RTLAlignForm(Me)

        'Add any initialization after the InitializeComponent() call

    End Sub


    Private Sub frmProgress_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim s As Screen = Screen.PrimaryScreen
        ' Top is measured from the working-area height alone.
        Me.Top = s.WorkingArea.Height - (Me.Height + 5)  ' screen height - form height
        Me.Left = s.WorkingArea.Width - (Me.Width + 5)  ' screen width - form width
    End Sub


    Private Sub frmProgress_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim colors() As Color = {Color.Empty}
        Try
            Using GP As New System.Drawing.Drawing2D.GraphicsPath
            ' On a 200x100 form the ellipse spans (-20,50) at 400x100, so only its upper curve
            ' shows along the bottom.
            GP.AddEllipse(-20, Me.Height \ 2, Me.Width * 2, Me.Height)
            Using PB As New System.Drawing.Drawing2D.PathGradientBrush(GP)
            ' The rim fades to pale orange around a deeper orange centre.
            colors(0) = Color.FromArgb(246, 172, 103)
            PB.SurroundColors = colors
            PB.CenterColor = Color.FromArgb(240, 118, 0)
            e.Graphics.FillPath(PB, GP)
            End Using
            End Using
        Catch ex As Exception
        End Try
    End Sub
End Class
End Namespace
