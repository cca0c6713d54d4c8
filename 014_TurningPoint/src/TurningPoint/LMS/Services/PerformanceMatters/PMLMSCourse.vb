Imports Microsoft.VisualBasic
Imports System
Imports TurningPoint.LMS.API

Namespace TurningPoint.LMS.Services.PerformanceMatters
    ''' <summary>
    ''' Performance Matters course: the ID and name that ILMSCourse needs, plus a building ID and a
    ''' student count that are outside the interface.
    ''' </summary>
    Public Class PMLMSCourse
        Implements API.ILMSCourse
        Private iId As String
        Private iName As String
        Private iBuildingId As String
        Private iStudentCount As Double

        ''' <summary>
        ''' The short form leaves BuildingID as Nothing and StudentCount as 0.
        ''' </summary>
        Public Sub New(ByVal newId As String, ByVal newName As String)
            iId = newId
            iName = newName
        End Sub

        ''' <summary>
        ''' The full form also sets the building ID and the student count; the count is kept as a
        ''' Double.
        ''' </summary>
        Public Sub New(ByVal newId As String, ByVal newName As String, ByVal newBid As String, ByVal newStudentCount As Double)
            iId = newId
            iName = newName
            iBuildingId = newBid
            iStudentCount = newStudentCount
        End Sub

#Region "Properties"
        Public Property Name() As String Implements ILMSCourse.Name
            Get
                Return Me.iName
            End Get

            Set(ByVal Value As String)
                iName = Value
            End Set
        End Property

        Public Property Id() As String Implements ILMSCourse.Id
            Get
                Return iId
            End Get
            Set(ByVal Value As String)
                iId = Value
            End Set
        End Property


        ''' <summary>
        ''' Not part of ILMSCourse, so callers must hold a PMLMSCourse to read it or the student
        ''' count.
        ''' </summary>
        Public Property BuildingID() As String
            Get
                Return iBuildingId
            End Get
            Set(ByVal Value As String)
                iBuildingId = Value
            End Set
        End Property

        Public Property StudentCount() As Double
            Get
                Return iStudentCount
            End Get
            Set(ByVal Value As Double)
                iStudentCount = Value
            End Set
        End Property
#End Region


    End Class
End Namespace
