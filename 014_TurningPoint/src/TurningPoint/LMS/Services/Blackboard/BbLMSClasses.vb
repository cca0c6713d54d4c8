' Plain data holders for Blackboard courses, institutions and students, each exposing its fields
' through the matching ILMS interface so shared LMS code can use them without the Blackboard
' types. Values arrive through the constructors and can be replaced by the setters; nothing is
' validated or trimmed, so Nothing and empty strings pass straight through.
Imports System
Imports TurningPoint
Imports TurningPoint.LMS.API


Namespace TurningPoint
    Namespace LMS
        Namespace Services
            Namespace Blackboard
                Public Class BbLMSCourse
                    Implements ILMSCourse

                    ''' <summary>
                    ''' Both are strings, so ids are kept exactly as given, with no numeric
                    ''' conversion.
                    ''' </summary>
                    Private iId As String
                    Private iName As String

                    Sub New(ByVal newId As String, ByVal newName As String)
                        iId = newId
                        iName = newName
                    End Sub

                    Public Property Name() As String Implements ILMSCourse.Name
                        Get
                            Return iName
                        End Get
                        Set(ByVal value As String)
                            iName = value
                        End Set
                    End Property

                    Public Property Id() As String Implements ILMSCourse.Id
                        Get
                            Return iId
                        End Get
                        Set(ByVal value As String)
                            iId = value
                        End Set
                    End Property

                End Class

                ''' <summary>
                ''' Same shape as BbLMSCourse but for ILMSInstitution; the two classes share no
                ''' base, so a change to one is not reflected in the other.
                ''' </summary>
                Public Class BbLMSInstitution
                    Implements ILMSInstitution
                    Private iId As String
                    Private iName As String

                    Sub New(ByVal newId As String, ByVal newName As String)
                        iId = newId
                        iName = newName
                    End Sub

                    Public Property Name() As String Implements ILMSInstitution.Name
                        Get
                            Return iName
                        End Get
                        Set(ByVal value As String)
                            iName = value
                        End Set
                    End Property

                    Public Property Id() As String Implements ILMSInstitution.Id
                        Get
                            Return iId
                        End Get
                        Set(ByVal value As String)
                            iId = value
                        End Set
                    End Property

                End Class

                ''' <summary>
                ''' BlackboardHelper.createParticipantList reads this back as BbLMSStudent: LastName
                ''' and FirstName become participant elements, Id fills the Blackboard User ID
                ''' custom field and DeviceId becomes the participant id attribute. Because that
                ''' loop declares its variable as BbLMSStudent, any other ILMSStudent implementation
                ''' in the list fails the conversion there.
                ''' </summary>
                Public Class BbLMSStudent
                    Implements ILMSStudent

                    ''' <summary>
                    ''' sId holds the LMS user id and dId the response device id; they are
                    ''' independent, so one may be set while the other is Nothing.
                    ''' </summary>
                    Private sId, dId As String
                    Private fName, lName As String
                    ''' <summary>
                    ''' bbRole and bbScore are not constructor parameters, so they stay Nothing
                    ''' until their setters are called.
                    ''' </summary>
                    Private bbRole As String
                    Private bbScore As String

                    Sub New(ByVal newId As String, ByVal newDeviceId As String, ByVal newFirstName As String, ByVal newLastName As String)
                        sId = newId
                        dId = newDeviceId
                        fName = newFirstName
                        lName = newLastName
                    End Sub

                    Public Property FirstName() As String Implements ILMSStudent.FirstName
                        Get
                            Return fName
                        End Get
                        Set(ByVal value As String)
                            fName = value
                        End Set
                    End Property

                    Public Property LastName() As String Implements ILMSStudent.LastName
                        Get
                            Return lName
                        End Get
                        Set(ByVal value As String)
                            lName = value
                        End Set
                    End Property


                    Public Property DeviceId() As String Implements ILMSStudent.DeviceId
                        Get
                            Return dId
                        End Get
                        Set(ByVal value As String)
                            dId = value
                        End Set
                    End Property

                    Public Property Id() As String Implements ILMSStudent.Id
                        Get
                            Return sId
                        End Get
                        Set(ByVal value As String)
                            sId = value
                        End Set
                    End Property

                    ''' <summary>
                    ''' Score is kept as text and never parsed here, so any string such as "87.5" is
                    ''' accepted and stored as is.
                    ''' </summary>
                    Public Property Score() As String Implements ILMSStudent.Score
                        Get
                            Return bbScore
                        End Get
                        Set(ByVal value As String)
                            bbScore = value
                        End Set
                    End Property

                    ''' <summary>
                    ''' Role is not part of ILMSStudent, so it can only be read or set through a
                    ''' BbLMSStudent reference.
                    ''' </summary>
                    Public Property Role() As String
                        Get
                            Return bbRole
                        End Get
                        Set(ByVal value As String)
                            bbRole = value
                        End Set
                    End Property

                End Class
            End Namespace
        End Namespace
    End Namespace
End Namespace
