' Holds one feedback message with its ID and creation time.
Namespace TurningPoint.TPSessionLibrary

    Public Class TPUserFeedback
        Public Time As DateTime = Now
        Public ID As String = ""
        Public Message As String = ""

        Friend Sub New()
        End Sub

    End Class

End Namespace
