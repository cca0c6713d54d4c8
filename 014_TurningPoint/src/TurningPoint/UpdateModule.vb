Namespace TurningPoint
''' <summary>
''' The update check (Tools > Check for Update, and once a little after start while the
''' CheckForUpdates setting is on). It runs on its own thread; the windows open on the thread of
''' the add-in's main window.
''' </summary>
Module UpdateModule

    Public Sub CheckForUpdates()
        ' The first check is the automatic one at start: it stays silent unless an update exists.
        Dim bAutomatic As Boolean = m_bFirstUpdateCheck
        m_bFirstUpdateCheck = False
        Dim sUpdate() As String = Nothing
        Dim bServerError As Boolean = False
        Try
            Dim oService As New TPUpdater.RequestUpdate
            sUpdate = oService.CallRequestUpdate("TurningPoint", System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString)
        Catch ex As Exception
            bServerError = True
        End Try
        If bAutomatic AndAlso (bServerError OrElse sUpdate Is Nothing OrElse sUpdate.Length < 7) Then Exit Sub

        m_oMainForm.Invoke(New MethodInvoker(Sub() ShowUpdateResult(sUpdate, bServerError)))
    End Sub

    Private Sub ShowUpdateResult(ByVal sUpdate() As String, ByVal bServerError As Boolean)
        If Not bServerError AndAlso sUpdate IsNot Nothing AndAlso sUpdate.Length >= 7 Then
            m_ofrmUpdateNotify2 = New frmUpdateNotify2
            With m_ofrmUpdateNotify2
                .NotifylblVersion2(sUpdate(0))
                .NotifylblDate(sUpdate(1))
                .NotifylblSize2(sUpdate(2))
                .NotifyDownloadPath(sUpdate(3))
                .NotifyFilename(sUpdate(4))
                .NotifyParameteres(sUpdate(5))
                .NotifyReleaseNotesPath(sUpdate(6))
                .ShowDialog()
            End With
            m_ofrmUpdateNotify2 = Nothing
        Else
            m_ofrmError = New frmUpToDate
            If bServerError Then m_ofrmError.ThreadSafeUpdate()
            m_ofrmError.ShowDialog()
            m_ofrmError = Nothing
        End If
    End Sub

End Module
End Namespace
