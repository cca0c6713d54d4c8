' An about dialog that shows localized version, language and capacity details and offers close and
' feedback buttons. The constructor runs the designer setup first, then applies right-to-left
' alignment and localized labels, and finally composes the info text from the running assembly's
' version and the response-device settings.
Namespace TurningPoint
Public Class frmTPInfo

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub


    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Language.RTLAlignForm(Me)

        ' The label and button captions come from DISPLAYTEXT lookups, so this must run after
        ' InitializeComponent has created the controls.
        Call Me.SetFormText()

        Dim Capacity As String
        Dim txt As String
        txt = IIf(ControlModule.m_oResponseDevices.m_oRDSettings.LabEnabled, ControlModule.DISPLAYTEXT("TPInfo-CompEnabled"), ControlModule.DISPLAYTEXT("TPInfo-CompDisabled"))
        ' A capacity equal to Int32.MaxValue is shown as the localized unlimited text, while any
        ' other value, such as 500, is shown as "500". IIf evaluates both branches either way.
        Capacity = IIf(ControlModule.m_oResponseDevices.m_oRDSettings.Capacity = Int32.MaxValue, ControlModule.DISPLAYTEXT("TPInfo-Unlimited"), ControlModule.m_oResponseDevices.m_oRDSettings.Capacity.ToString)

        Me.Text = ControlModule.DISPLAYTEXT("tpinfo")

        txtInfo.Text = ControlModule.DISPLAYTEXT("version") & " " & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString & vbCrLf & _
                             ControlModule.DISPLAYTEXT("Language-Colon") & " " & ControlModule.DISPLAYTEXT("CurLanguage") & vbCrLf & _
                             ControlModule.DISPLAYTEXT("Capacity-Colon") & " " & Capacity & vbCrLf _
                              & vbCrLf & vbCrLf & _
                             ControlModule.DISPLAYTEXT("protect") & vbCrLf & _
                             ControlModule.DISPLAYTEXT("copyright")
    End Sub

    'For obvious reasons various
    'visual/tabindexes/colors/etc were skipped
    Private Sub SetFormText()
        Me.btnFeedback.Text = ControlModule.DISPLAYTEXT("Feedback-Feedback")
        Me.btnClose.Text = ControlModule.DISPLAYTEXT("Delete-Close")
        Me.lblPreRelease.Text = ControlModule.DISPLAYTEXT("PreRelease")
    End Sub
    Private Sub btnFeedback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFeedback.Click
        ' The feedback dialog is modal, and it is disposed once ShowDialog returns, because
        ' closing a form shown with ShowDialog does not dispose it.
        Dim dlg As New frmUserFeedback(False)
        dlg.ShowDialog()
        dlg.Dispose()
        dlg = Nothing
    End Sub
End Class
End Namespace
