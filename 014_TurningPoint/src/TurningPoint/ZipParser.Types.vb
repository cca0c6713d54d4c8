' The ZipParser partial class holds a size-stepping helper, a routine that resets the slide record
' being built, and the structures that carry parsed question, answer, scoring and table data.
' ClearCurInfo puts CurSlideInfo back to its starting values, so calling it before filling the
' next slide keeps the previous slide's answers and text from carrying over.
Option Strict On
Option Explicit On

Imports System.Web.Services.Protocols
Imports System.text.RegularExpressions
Imports System.Security.Cryptography
Imports ChilkatDotNet

Namespace TurningPoint
Partial Public Class ZipParser
    ''' <summary>
    ''' Steps a size down a fixed ladder. For example, 16 falls in the "&lt; 17" branch and returns
    ''' 14, and 10 returns 9. Anything 45 or above returns 44, and anything below 10 returns 8, so
    ''' the result always lies between 8 and 44.
    ''' </summary>
    Private Function GetNextSize(ByVal CurSize As Integer) As Integer
        If CurSize < 10 Then : Return 8
        ElseIf CurSize < 11 Then : Return 9
        ElseIf CurSize < 13 Then : Return 10
        ElseIf CurSize < 15 Then : Return 12
        ElseIf CurSize < 17 Then : Return 14
        ElseIf CurSize < 19 Then : Return 16
        ElseIf CurSize < 21 Then : Return 18
        ElseIf CurSize < 25 Then : Return 20
        ElseIf CurSize < 29 Then : Return 24
        ElseIf CurSize < 33 Then : Return 28
        ElseIf CurSize < 37 Then : Return 32
        ElseIf CurSize < 41 Then : Return 36
        ElseIf CurSize < 45 Then : Return 40
        Else : Return 44
        End If
    End Function

#Region " non parsing methods for parser class "

    ''' <summary>
    ''' Gives each answer list a new ArrayList rather than clearing the old one, so copies of the
    ''' earlier slide keep their own data. AnswerConditions, AnsIDs, AnsImages, QuesImages,
    ''' HasAnsPics and bComplexAnswers are left untouched.
    ''' </summary>
    Private Sub ClearCurInfo()
        CurSlideInfo.AnsText = New ArrayList
        CurSlideInfo.AnsAlias = New ArrayList
        CurSlideInfo.AnsValue = New ArrayList
        CurSlideInfo.AnsFileName = New ArrayList
        CurSlideInfo.AnsInlineData = New ArrayList
        CurSlideInfo.AnswerCount = 0
        CurSlideInfo.QuesText = ""
        CurSlideInfo.QuesAlias = ""
        CurSlideInfo.QuesFileName = ""
        CurSlideInfo.QuesImagePos = ""
        CurSlideInfo.QID = ""
        CurSlideInfo.SType = ""
        CurSlideInfo.STopic = ""
        CurSlideInfo.STopicID = ""
        CurSlideInfo.MultiResponse = 1
        CurSlideInfo.bMultiReponse = False
        CurSlideInfo.StandardsString = ""
    End Sub


    Enum ParserFileType
        RespondusFile = 1
        D2LFile = 2
    End Enum

    Public Delegate Sub ParserStatusEventHandler()


#End Region

#Region " Structure s for use in the parser "

    ''' <summary>
    ''' TPSlide is a structure and is copied on assignment, but its ArrayList fields are references,
    ''' so a copy shares those lists until new ones are assigned.
    ''' </summary>
    Public Structure TPSlide
        Dim QuesText As String
        Dim QuesAlias As String
        Dim QuesFileName As String
        Dim QuesImagePos As String
        Dim QID As String
        Dim SType As String
        Dim STopic As String
        Dim STopicID As String
        Dim MultiResponse As Integer
        Dim bMultiReponse As Boolean
        Dim AnswerCount As Integer
        Dim AnsText As ArrayList
        Dim AnsAlias As ArrayList
        Dim AnsValue As ArrayList
        Dim AnsFileName As ArrayList
        Dim AnsInlineData As ArrayList
        Dim StandardsString As String
        Dim AnswerConditions() As TPResponseConditions
        Dim AnsIDs As ArrayList
        Dim AnsImages As ArrayList
        Dim QuesImages As ArrayList
        Dim HasAnsPics As Boolean
        Dim bComplexAnswers As Boolean
    End Structure

    Public Structure TPResponseConditions
        Dim TPPoints As Double
        Dim TPAnswers() As String
    End Structure

    ''' <summary>
    ''' Rows, like Cells below, starts as Nothing, because structure fields begin at their defaults.
    ''' </summary>
    Public Structure TPExamViewTable
        Dim Rows() As TPExamViewTableRow
        Dim RowCount As Integer
    End Structure

    Public Structure TPExamViewTableRow
        Dim Cells() As String
        Dim CellCount As Integer
    End Structure

    Public Structure fontDscp
        Dim name As String
        Dim number As Int32
    End Structure

#End Region


End Class

End Namespace
