' Holds question scoring data: TPScoringInfo keeps a question's point settings, TPAnswer is one
' answer whose points follow its value type, and TPStandard pairs a GUID with text. Correct or
' Incorrect answers read points from their question's ScoringInfo on every read, while setting
' Points switches an answer to an explicit value.
Imports System

Namespace TurningPoint.TPSessionLibrary
    Public Class TPScoringInfo
        ''' <summary>
        ''' Points reads Correct and Incorrect again on each call, so edits here reach existing
        ''' answers.
        ''' </summary>
        Public Correct As Double = 100
        Public Incorrect As Double = 0
        Public DefaultScore As Double = 0
        Public SpeedScoring As Boolean = False
        Public KeywordValueType As eValueType = eValueType.NoValue
        Public KeywordValue As Double = 0

    End Class
    Public Class TPAnswer
        Private _ValueType As eValueType
        Private dPoints As Double
        Private oQuestion As TPQuestion
        ''' <summary>
        ''' Stays -1 until MatchIndex is set.
        ''' </summary>
        Private iMatch As Integer = -1
        Public Text As String
        Public TextAlias As String
        Public Property MatchIndex() As Integer
            Get
                Return iMatch
            End Get
            Set(ByVal Value As Integer)
                iMatch = Value
            End Set
        End Property
        ''' <summary>
        ''' Value keeps the last stored points, so Correct then Value leaves 100 under the defaults.
        ''' Setting Correct or Incorrect needs the question.
        ''' </summary>
        Public Property ValueType() As eValueType
            Get
                Return _ValueType
            End Get
            Set(ByVal Value As eValueType)
                _ValueType = Value
                Select Case _ValueType
                    Case eValueType.Correct
                        dPoints = oQuestion.ScoringInfo.Correct
                    Case eValueType.Incorrect
                        dPoints = oQuestion.ScoringInfo.Incorrect
                    Case eValueType.NoValue
                        dPoints = 0
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Correct, Incorrect and NoValue are recomputed on each read; only Value returns the
        ''' stored figure.
        ''' </summary>
        Public Property Points() As Double
            Get
                Select Case _ValueType
                    Case eValueType.Correct
                        dPoints = oQuestion.ScoringInfo.Correct
                    Case eValueType.Incorrect
                        dPoints = oQuestion.ScoringInfo.Incorrect
                    Case eValueType.NoValue
                        dPoints = 0
                End Select
                Return dPoints
            End Get
            Set(ByVal Value As Double)
                Me._ValueType = eValueType.Value
                dPoints = Value
            End Set
        End Property
        ''' <summary>
        ''' An Incorrect answer never counts as correct, even when the Incorrect score is positive.
        ''' </summary>
        Public ReadOnly Property IsCorrect() As Boolean
            Get
                If _ValueType = eValueType.Correct Then Return True
                If _ValueType = eValueType.Value AndAlso dPoints > 0 Then Return True
                Return False
            End Get
        End Property
        Public Function Value() As String
            Select Case _ValueType
                Case eValueType.Correct
                    Value = "Correct"
                Case eValueType.Incorrect
                    Value = "Incorrect"
                Case eValueType.Value
                    Value = CStr(Points)
                Case eValueType.NoValue
                    Value = "No Value"
                Case Else
                    Value = "ERROR"
            End Select
        End Function
        ''' <summary>
        ''' Points = 0 works before oQuestion is assigned because the setter never reads it; the
        ''' last line resets the type from Value to NoValue.
        ''' </summary>
        Public Sub New(ByVal Question As TPQuestion, ByVal sAnswer As String)
            Me.Text = sAnswer
            Me.TextAlias = sAnswer
            Points = 0
            oQuestion = Question
            _ValueType = eValueType.NoValue
        End Sub
    End Class

    Public Class TPStandard
        Public GUID As Guid
        Public Text As String
        Sub New(ByVal oGUID As Guid, ByVal sText As String)
            Me.GUID = oGUID
            Me.Text = sText
        End Sub
    End Class

End Namespace
