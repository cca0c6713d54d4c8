Imports Microsoft.VisualBasic
Imports System
Imports TurningPoint.LMS.API


Namespace TurningPoint.LMS.Services.Moodle

    ''' <summary>
    ''' Moodle student: the ILMSStudent fields plus a Username that is outside the interface. The
    ''' adapter builds one from each roster entry and from each session participant.
    ''' </summary>
    Public Class MoodleLMSStudent
        Implements ILMSStudent

        Private sId As String
        Private dId As String
        Private fName As String
        Private lName As String
        Private uname As String
        ''' <summary>
        ''' The score is kept as text. convertToStudentList stores the result of CalculatePoints
        ''' here through implicit conversion.
        ''' </summary>
        Private moodleScore As String

        ''' <summary>
        ''' Argument order is id, device ID, first name, last name, user name. Score is not set here
        ''' and stays Nothing until it is assigned.
        ''' </summary>
        Public Sub New(ByVal newId As String, ByVal newDeviceId As String, ByVal newFirstName As String, ByVal newLastName As String, ByVal username As String)
            sId = newId
            dId = newDeviceId
            fName = newFirstName
            lName = newLastName
            uname = username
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
        ''' Becomes the participant id attribute in MoodleHelper.createParticipantList.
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
                Return moodleScore
            End Get
            Set(ByVal Value As String)
                moodleScore = Value
            End Set
        End Property

        ''' <summary>
        ''' Not part of ILMSStudent, so code holding only the interface cannot reach it.
        ''' MoodleHelper writes it as the "Moodle Login Id" custom value.
        ''' </summary>
        Public Property Username As String
            Get
                Return uname
            End Get
            Set(value As String)
                uname = value
            End Set
        End Property
#End Region

    End Class

End Namespace
