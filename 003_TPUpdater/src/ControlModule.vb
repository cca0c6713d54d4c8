''' <summary>
''' Reports whether any process named POWERPNT is running: one or more matches from the process list
''' give True, and none gives False.
''' </summary>
Module ControlModule

    Public ReadOnly Property PPTRunning()
        Get
            Dim bResult As Boolean = False
            Dim procs() As System.Diagnostics.Process

            procs = System.Diagnostics.Process.GetProcessesByName("POWERPNT")
            If (procs.Length > 0) Then
                bResult = True
            End If
            Return bResult
        End Get
    End Property

End Module
