Imports TurningPoint.LMS.API

Namespace TurningPoint.LMS.Services.WebCT
    ''' <summary>
    '''   A student entry as used for WebCT.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class WebCTLMSStudent
        Implements ILMSStudent

        ''' <summary>
        ''' dId and webctScore are not set by the constructor. DeviceId and Score stay Nothing until
        ''' assigned.
        ''' </summary>
        Dim sId As String
        Dim dId As String
        Dim fName As String
        Dim lName As String
        Dim wId As String
        Dim webctScore As String

        ''' <summary>
        ''' Creates a new LMS Student entry
        ''' </summary>
        ''' <param name="newId">student id</param>
        ''' <param name="newWId">webct student id</param>
        ''' <param name="newFirstName">first name</param>
        ''' <param name="newLastName">last name</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal newId As String, ByVal newWId As String, ByVal newFirstName As String, ByVal newLastName As String)
            sId = newId
            wId = newWId
            fName = newFirstName
            lName = newLastName
        End Sub

        ''' <summary>
        ''' Returns the student first name
        ''' </summary>
        ''' <remarks></remarks>
        Public Property FirstName() As String Implements ILMSStudent.FirstName
            Get
                Return fName
            End Get
            Set(ByVal value As String)
                fName = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the student last name
        ''' </summary>
        ''' <remarks></remarks>
        Public Property LastName() As String Implements ILMSStudent.LastName
            Get
                Return lName
            End Get
            Set(ByVal value As String)
                lName = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the device id
        ''' </summary>
        ''' <remarks></remarks>
        Public Property DeviceId() As String Implements ILMSStudent.DeviceId
            Get
                Return dId
            End Get
            Set(ByVal value As String)
                dId = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the student id
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Id() As String Implements ILMSStudent.Id
            Get
                Return sId
            End Get
            Set(ByVal value As String)
                sId = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the grade for this student for a particular item
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Score() As String Implements ILMSStudent.Score
            Get
                Return webctScore
            End Get
            Set(ByVal value As String)
                webctScore = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the webct student id
        ''' </summary>
        ''' <remarks></remarks>
        Public Property WebCTId() As String
            Get
                Return wId
            End Get
            Set(ByVal value As String)
                wId = value
            End Set
        End Property

    End Class

End Namespace
