Option Explicit On
Imports TurningPoint.LMS
Imports TurningPoint.TPSessionLibrary


Namespace TurningPoint
    Namespace LMS
        Namespace Common
            ' This Class might grow to be more universal in purpose.  Some of the language keys refer to
            ' message values and perhaps this should be merged with Messages
            Public Class ReportHelper
                Public Sub New()

                End Sub

        ''' <summary>
        '''   This creates a String (Report) wherein each question is listed with the correct answer
        '''   the participant response for that question.  Also, the report starts with some bit about how many
        '''   questions the participante got right / wrong.
        ''' </summary>
        ''' <param name="participant">A TPParticipant object</param>
        ''' <param name="session">A TPSessionObject</param>
        ''' <remarks>
        ''' This does not really do anything with respect to LMS Gradebooks.
        ''' </remarks>
        Public Function createGradeReport(ByVal participant As TPParticipant, ByVal session As TPSession) As String
            Dim response As String = ""
            Dim totalPoints As Integer
            Dim totalAllowedPoints As Integer
            Dim count As Integer = 0
            Dim padText As String = ""
            Dim ques As TPQuestion
            Dim ans As TPAnswer
            Dim corans As TPAnswer
            Dim correctAnswers As String = ""
            ' Numbers only the graded questions, starting at 1, so it can differ from the
            ' question's position in session.Questions.
            Dim questionID = 1
            For Each ques In session.Questions
                If (ques.IsGraded) Then
                    count = count + 1
                    totalAllowedPoints += ques.MaxPoints
                    padText &= questionID & ") " & ques.Text & vbCrLf
                    questionID = questionID + 1
                    For Each corans In ques.Answers
                        If (corans.IsCorrect) Then
                            ' Correct answer texts are joined with no separator. The list is
                            ' cleared after each question, so answers do not carry over.
                            correctAnswers = correctAnswers & corans.Text
                        End If
                    Next
                    padText &= Messages.getMessage("LMSServices-ReportCorrectAnswers") & correctAnswers & vbCrLf
                    padText &= Messages.getMessage("LMSServices-ReportUsersAnswers")
                    correctAnswers = ""
                    Dim rsp As TPResponse = participant.Responses(ques.Key)
                    ' With no response for this question, the "Your response(s): " line is left
                    ' empty.
                    If (rsp IsNot Nothing) Then
                        Dim responseText As String = rsp.Response
                        Dim charIndex As Integer = 0
                        ' Each character of the stored response is one selected answer, and Val
                        ' turns it into the lookup number. For example, "13" looks up answers 1
                        ' and 3, and a non-digit character gives 0.
                        While (charIndex < responseText.Length)
                            ans = ques.AnswerLookup(Val(responseText(charIndex)))
                            padText &= "(" & ans.Value & ") " & ans.Text & " (" & responseText(charIndex) & ") "
                            charIndex = charIndex + 1
                        End While
                    End If
                    padText &= vbCrLf & vbCrLf
                End If
            Next
            ' The numbers are converted to the String parameters implicitly. PercentCorrect is
            ' scaled by 100, so 0.75 reads as 75.
            response = response & Messages.getMessage("LMSServices-ReportUserGrade", participant.PercentCorrect * 100) & Messages.getMessage("LMSServices-ReportUserPoints", participant.CalculatePoints(), totalAllowedPoints) & vbCrLf
            response = response & Messages.getMessage("LMSServices-ReportUserCorrect", participant.TotalCorrect(), count) & vbCrLf & vbCrLf
            response = response & padText & vbCrLf
            Return response
        End Function

    End Class
End Namespace
End Namespace
End Namespace
