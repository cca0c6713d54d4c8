' Shows a localized notice with a download link and a close button. Whenever the form closes by
' any route, a ticked do-not-show box switches off the presentation setting that controls this
' warning.
Namespace TurningPoint
Public Class frmFlashWarning

#Region "Variables"
    Private oWebPadHost As WebPadHost
#End Region

#Region "Initialization"
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        Language.RTLAlignForm(Me)

        ' Add any initialization after the InitializeComponent() call.
        SetFormText()

    End Sub
    Private Sub SetFormText()

        Me.Text = "TurningPoint"

        ' Captions come from DISPLAYTEXT lookups keyed by string; only the window title is fixed.
        btnClose.Text = DISPLAYTEXT("Delete-Close")
        Label1.Text = DISPLAYTEXT("Flash-RequireFlash")
        Label2.Text = DISPLAYTEXT("Flash-DownloadFlash")
        CheckBox1.Text = DISPLAYTEXT("Flash-DoNotShow")

    End Sub
#End Region


#Region "Controls"
    Private Sub frmFlashWarning_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' An unticked box leaves the setting untouched, so closing here never turns the warning
        ' back on.
        If CheckBox1.Checked Then
            m_oSettings.PresentationSettings.ShowFlashWarning = False
        End If
    End Sub
    Private Sub lnkAdobeFlashPlayer_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkAdobeFlashPlayer.LinkClicked
        lnkAdobeFlashPlayer.LinkVisited = True
        Try
            System.Diagnostics.Process.Start("http://get.adobe.com/flashplayer")
        Catch Ex As Exception
            ' If the default handler cannot open the address, this retries through the browser
            ' executable and ignores any failure.
            Try
                System.Diagnostics.Process.Start("IExplore", "http://get.adobe.com/flashplayer")
            Catch ex2 As Exception
            End Try
        End Try

    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
#End Region

End Class
End Namespace
