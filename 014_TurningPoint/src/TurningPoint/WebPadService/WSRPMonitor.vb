Option Strict Off
Option Explicit On

' The completion delegates and the one completion-argument class that the RemotePoll monitor
' status client (WebStatus in Reference.vb) raises its events with.
Namespace TurningPoint.WSRPMonitor

    Public Delegate Sub SubmitStatusCompletedEventHandler(ByVal sender As Object, ByVal e As SubmitStatusCompletedEventArgs)

    Public Delegate Sub GetRemotePollStatusCompletedEventHandler(ByVal sender As Object, ByVal e As GetRemotePollStatusCompletedEventArgs)

    Public Delegate Sub GetRemotePollStatusBlindCompletedEventHandler(ByVal sender As Object, ByVal e As GetRemotePollStatusBlindCompletedEventArgs)

    Public Class GetRemotePollStatusBlindCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As RemotePollStatus()
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), RemotePollStatus())
            End Get
        End Property
    End Class

End Namespace
