Option Explicit On
Option Strict On

Imports System.ComponentModel

Namespace TurningPoint.Util
''' <summary>
''' Base for background jobs: subclasses put the job in Work and read worker.CancellationPending
''' inside it, because Cancel only sends a request.
''' </summary>
Public MustInherit Class Worker

    ' Member variables  
    Private busy As Boolean = False

    ' Property with WithEvents allows us to trap  
    ' the events of the BackgroundWorker object.  
    Protected WithEvents worker As BackgroundWorker


    ' The sub-class must override this method.  
    Protected MustOverride Sub Work()


    ' Constructor  
    Public Sub New()

        ' Create a new BackgroundWorker object  
        worker = New BackgroundWorker
        ' Both flags must stay on, or ReportProgress and CancelAsync throw
        ' InvalidOperationException.
        worker.WorkerReportsProgress = True
        worker.WorkerSupportsCancellation = True

    End Sub


    ' Public interface  
    '_________________________________________________________________  
    ' Start an asynchronous operation  
    Public Sub Start()
        ' A call made while running or while a cancel is still pending is ignored.
        If Not (worker.IsBusy) _
          AndAlso Not (worker.CancellationPending) Then
            worker.RunWorkerAsync()
            busy = True
        End If
    End Sub


    ' Cancel an asychronous operation  
    Public Sub Cancel()

        If worker.IsBusy AndAlso Not (worker.CancellationPending) Then
            worker.CancelAsync()
        End If

    End Sub


    ' Return Busy property  
    Public ReadOnly Property IsBusy() As Boolean
        Get
            Return busy
        End Get
    End Property


    ' Work  
    '_________________________________________________________________  
    ' Do the actual work here by calling overridden Work() method  
    Private Sub OnDoWork(ByVal sender As Object, _
      ByVal e As DoWorkEventArgs) Handles worker.DoWork

        ' Runs on a pool thread, so it must not touch UI controls; an exception here reaches the
        ' completed event as e.Error.
        Work()

    End Sub


    ' Completed  
    '_________________________________________________________________  
    ' Set Busy property to false and raise event  
    Public Event WorkCompelted As RunWorkerCompletedEventHandler

    Private Sub OnRunWorkerCompleted(ByVal sender As Object, _
      ByVal e As RunWorkerCompletedEventArgs) _
      Handles worker.RunWorkerCompleted

        ' The flag is cleared only after handlers run, so they still see IsBusy as True.
        OnRunWorkerCompleted(e)
        busy = worker.IsBusy

    End Sub

    Protected Overridable Sub OnRunWorkerCompleted(ByVal e As RunWorkerCompletedEventArgs)

        RaiseEvent WorkCompelted(Me, e)

    End Sub


    ' Progress  
    '_________________________________________________________________  
    ' Raise ProgressChanged event  
    Public Event ProgressChanged As ProgressChangedEventHandler

    Private Sub OnProgressChanged(ByVal sender As Object, _
      ByVal e As ProgressChangedEventArgs) _
      Handles worker.ProgressChanged

        OnProgressChanged(e)

    End Sub

    Protected Overridable Sub OnProgressChanged(ByVal e As ProgressChangedEventArgs)

        RaiseEvent ProgressChanged(Me, e)

    End Sub

End Class
End Namespace
