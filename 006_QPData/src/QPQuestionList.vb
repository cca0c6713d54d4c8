Imports System.Xml

''' <summary>
''' The questions and question groups read from a bundle's questionlist, in file order.
''' </summary>
Public Class QPQuestionList
    Private _Questions As New List(Of QPQuestion)
    Private _Groups As New List(Of QPQuestionGroup)

    Public Sub AddQuestion(ByVal Question As QPQuestion)
        _Questions.Add(Question)
    End Sub

    Public Sub AddQuestionGroup(ByVal Group As QPQuestionGroup)
        _Groups.Add(Group)
    End Sub

    Public ReadOnly Property QuestionCount() As Integer
        Get
            Return _Questions.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As QPQuestion
        Get
            Return _Questions(Index)
        End Get
    End Property
End Class

''' <summary>
''' A question group of the questionlist; questions name it by their groupid.
''' </summary>
Public Class QPQuestionGroup
    Private _ID As Guid
    Private _Name As String = ""

    Public Sub New(ByVal oRoot As XmlNode)
        If Not (oRoot.Attributes("id") Is Nothing) Then _ID = New Guid(oRoot.Attributes("id").Value)
        If Not (oRoot.Attributes("name") Is Nothing) Then _Name = oRoot.Attributes("name").Value
    End Sub

    Public ReadOnly Property ID() As Guid
        Get
            Return _ID
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return _Name
        End Get
    End Property
End Class

Public Enum QuestionType
    Unknown
    MultiChoice
    ShortAnswer
    Essay
    Matching
    Numeric
End Enum

Public Enum AnswerBulletType
    NumericZeroBased
    NumericOneBased
    AlphaUpper
    AlphaLower
    RomanUpper
    RomanLower
End Enum
