Namespace TurningPoint
''' <summary>
''' Small bar shown over the slide show while a chart is sliced by an answer; lblDisplay tells
''' what the data is sliced by.
''' </summary>
Public Class frmDisplay
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblDisplay As New Label

    Public Sub New()
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        Me.ShowInTaskbar = False
        Me.TopMost = True
        Me.StartPosition = FormStartPosition.Manual
        Me.BackColor = Color.FromArgb(255, 128, 0)
        Me.Size = New Size(360, 28)
        Me.Location = New Point(Screen.PrimaryScreen.WorkingArea.Right - Me.Width - 8, Screen.PrimaryScreen.WorkingArea.Top + 8)
        lblDisplay.Dock = DockStyle.Fill
        lblDisplay.ForeColor = Color.White
        lblDisplay.TextAlign = ContentAlignment.MiddleCenter
        lblDisplay.Font = New Font("Arial", 10, FontStyle.Bold)
        Me.Controls.Add(lblDisplay)
    End Sub
End Class
End Namespace
