Imports Microsoft.VisualBasic
Imports System
Imports TurningPoint.LMS.API

Namespace TurningPoint.LMS.Services.Moodle

    ''' <summary>
    ''' Name and ID pair for the single institution that getInstitutions returns, with both values
    ''' set to "Default". The adapter's service calls take only credentials and a course ID, so
    ''' these values are not passed on.
    ''' </summary>
    Public Class MoodleLMSInstitution
        Implements ILMSInstitution

        Private iId As String
        Private iName As String


        Public Sub New(ByVal newId As String, ByVal newName As String)
            iId = newId
            iName = newName
        End Sub


#Region "Properties"

        Public Property Name() As String Implements ILMSInstitution.Name
            Get
                Return Me.iName
            End Get

            Set(ByVal Value As String)
                iName = Value
            End Set
        End Property

        Public Property Id() As String Implements ILMSInstitution.Id
            Get
                Return iId
            End Get
            Set(ByVal Value As String)
                iId = Value
            End Set
        End Property
#End Region


    End Class

End Namespace
