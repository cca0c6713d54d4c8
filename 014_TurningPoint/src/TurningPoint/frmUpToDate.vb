' Shows a fixed-size up-to-date notice whose checkbox mirrors the shared CheckForUpdates setting,
' which is loaded on construction and saved whenever the form closes.
Namespace TurningPoint
Public Class frmUpToDate

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SetFormText()
        ' Setting both limits to the designer size stops the user from resizing the window.
        Me.MinimumSize = Me.Size
        Me.MaximumSize = Me.Size
        chkAutoUpdate.Checked = m_oSettings.PresentationSettings.CheckForUpdates

    End Sub
    ''' <summary>
    ''' Works on the m_ofrmError instance, not this one, turning it into an error notice; it is
    ''' activated only if already visible.
    ''' </summary>
    Public Sub ThreadSafeUpdate()
        m_ofrmError.chkAutoUpdate.Visible = False
        m_ofrmError.lblHeader.Visible = False
        m_ofrmError.lblMessage.Text = DISPLAYTEXT("UpdateServerError")
        If m_ofrmError.Visible Then
            m_ofrmError.Activate()
        End If
    End Sub

    Private Sub SetFormText()
        Me.Text = "TurningPoint"
        lblHeader.Text = DISPLAYTEXT("TPUpToDate")
        lblMessage.Text = DISPLAYTEXT("TPUpToDateMessage")
        btnClose.Text = DISPLAYTEXT("Delete-Close")
        chkAutoUpdate.Text = DISPLAYTEXT("AutoUpdateFuture")
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub frmUpToDate_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' FormClosed fires for the close button and for any other way of closing, so the choice is
        ' saved either way.
        If chkAutoUpdate.Checked Then
            m_oSettings.PresentationSettings.CheckForUpdates = True
        Else
            m_oSettings.PresentationSettings.CheckForUpdates = False
        End If
    End Sub


End Class
End Namespace
