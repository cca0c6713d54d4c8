Namespace TurningPoint.LMS.Services.PerformanceMatters
    ''' <summary>
    ''' Gradebook descriptor that also carries a test event ID and a test subject.
    ''' </summary>
    Public Class PMLMSGradebookDescriptor
        Inherits LMSGradebookDescriptor

        Dim _testEventId As String
        Dim _testSubject As String

        ''' <summary>
        ''' Passes Nothing as the base's third argument and leaves TestEventId and TestSubject as
        ''' Nothing.
        ''' </summary>
        Public Sub New(ByVal name As String, ByVal maxValue As String)
            MyBase.New(name, maxValue, Nothing)
        End Sub

        ''' <summary>
        ''' Argument order is id, event ID, name, subject, max. The test name becomes the base name,
        ''' and testId becomes the base's third argument.
        ''' </summary>
        Public Sub New(ByVal testId As String, ByVal testEventId As String, ByVal testName As String, ByVal testSubject As String, ByVal maxValue As String)
            MyBase.New(testName, maxValue, testId)
            _testEventId = testEventId
            _testSubject = testSubject
        End Sub

        Public ReadOnly Property TestEventId As String
            Get
                Return _testEventId
            End Get
        End Property

        Public ReadOnly Property TestSubject As String
            Get
                Return _testSubject
            End Get
        End Property
    End Class
End Namespace
