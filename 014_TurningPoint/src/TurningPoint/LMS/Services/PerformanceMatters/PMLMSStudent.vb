Imports Microsoft.VisualBasic
Imports System
Imports TurningPoint.LMS.API


Namespace TurningPoint.LMS.Services.PerformanceMatters
    ''' <summary>
    ''' Performance Matters student: the ILMSStudent fields plus a SIS ID. PMHelper writes Id and
    ''' SisId as the two custom values of each participant.
    ''' </summary>
    Public Class PMLMSStudent
        Implements ILMSStudent

        Private sId As String
        Private dId As String
        Private fName As String
        Private lName As String
        ''' <summary>
        ''' Holds the SIS ID, exposed as SisId. Id returns sId instead.
        ''' </summary>
        Private studentId As String
        Private iScore As String

        ''' <summary>
        ''' Argument order differs from MoodleLMSStudent: id, SIS ID, device ID, first name, last
        ''' name. Score is not set here and stays Nothing.
        ''' </summary>
        Public Sub New(ByVal newId As String, ByVal sisId As String, ByVal newDeviceId As String, ByVal newFirstName As String, ByVal newLastName As String)
            sId = newId
            studentId = sisId
            dId = newDeviceId
            fName = newFirstName
            lName = newLastName
        End Sub

#Region "Properties"

        Public Property FirstName() As String Implements ILMSStudent.FirstName
            Get
                Return fName
            End Get

            Set(ByVal Value As String)
                fName = Value
            End Set
        End Property

        Public Property LastName() As String Implements ILMSStudent.LastName
            Get
                Return lName
            End Get

            Set(ByVal Value As String)
                lName = Value
            End Set
        End Property

        ''' <summary>
        ''' Becomes the participant id attribute in PMHelper.createParticipantList.
        ''' </summary>
        Public Property DeviceId() As String Implements ILMSStudent.DeviceId
            Get
                Return dId
            End Get
            Set(ByVal Value As String)
                dId = Value
            End Set
        End Property

        Public Property Id() As String Implements ILMSStudent.Id
            Get
                Return sId
            End Get
            Set(ByVal Value As String)
                sId = Value
            End Set
        End Property


        Public Property Score() As String Implements ILMSStudent.Score
            Get
                Return iScore
            End Get
            Set(ByVal Value As String)
                iScore = Value
            End Set
        End Property


        ''' <summary>
        ''' Outside ILMSStudent, which is why PMHelper types its loop variable as PMLMSStudent.
        ''' </summary>
        Public Property SisId() As String
            Get
                Return studentId
            End Get
            Set(ByVal Value As String)
                studentId = Value
            End Set
        End Property
#End Region

    End Class

End Namespace
