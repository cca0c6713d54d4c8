' Defines the shared data shapes for the add-in's module: scoring records and their ordering,
' per-slide settings, data-slicing and branching lists, fill-in-the-blank response tallies,
' animation settings and a native file-operation record. DataSlicing and BranchesInfo grow their
' arrays by one element per Add call and keep a Count that always equals the array length.
' SetTaskPane and the priority-ranking handler tie the current presentation and slide to their
' task panes through PowerPoint tags. ConvertImage converts images between .NET and COM picture
' forms.
Option Strict Off
Option Explicit On
Imports System.Collections.Generic
Imports Microsoft.VisualBasic.ControlChars
Imports System.IO
Imports Microsoft.Office.Core
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Collections
Imports QPData
Imports ApplicationCheck
Imports Microsoft.Office.Interop.Word
Imports Microsoft.Office.Interop
Imports System.Reflection
Imports System.Data.OleDb
Imports TurningPoint
Namespace TurningPoint
Partial Module ControlModule

    ''' <summary>
    ''' Delegate types for methods that take one string or no argument. NotifyIsVisible is the only
    ''' one that returns a value, a Boolean.
    ''' </summary>
    Private Delegate Sub NotifyFilename(ByVal Filename As String)
    Private Delegate Sub NotifyActivate()
    Private Delegate Sub NotifyParameters(ByVal Parameters As String)
    Private Delegate Sub NotifylblVersion2(ByVal Version As String)
    Private Delegate Sub NotifylblSize2(ByVal Size As String)
    Private Delegate Function NotifyIsVisible() As Boolean
    Private Delegate Sub NotifylblDate(ByVal sDate As String)
    Private Delegate Sub NotifyDownloadPath(ByVal DownloadPath As String)
    Private Delegate Sub NotifyReleaseNotesPath(ByVal ReleasePath As String)
    Private Delegate Sub ThreadSafeError()

    '***Used with LIsearch.vb
    Public Enum BalloonLeftPoints
        ''' <summary>
        ''' Each value is 36 × (10 − balloon count), so it drops by 36 per added balloon: 1 balloon
        ''' gives 36 × 9 = 324, and 10 balloons give 0.
        ''' </summary>
        With1Balloons = 324
        With2Balloons = 288
        With3Balloons = 252
        With4Balloons = 216
        With5Balloons = 180
        With6Balloons = 144
        With7Balloons = 108
        With8Balloons = 72
        With9Balloons = 36
        With10Balloons = 0
    End Enum
    '***End Used with LIsearch.vb
    Structure ScoreBoard
        Public GroupName As String
        Public DeviceID As String
        Public Points As Double
        Public Time As Long
    End Structure

    ''' <summary>
    ''' Example with Sort: A (10 points, Time 50) and B (10 points, Time 30) order as A then B, and
    ''' a C with 12 points comes after both. A list sorted ascending therefore ends with the top
    ''' score, so rankings are read from the end.
    ''' </summary>
    Public Class ScoreBoardComparer
        Implements IComparer(Of ScoreBoard)

        ''' <summary>
        ''' Sorts ascending by Points, so the highest score ends up last. On equal Points the larger
        ''' Time comes first, and equal Time returns 0. If either Points is NaN, no
        ''' branch matches and the function returns the default 0.
        ''' </summary>
        Public Function Compare(ByVal x As ScoreBoard, ByVal y As ScoreBoard) As Integer Implements IComparer(Of ScoreBoard).Compare
            If x.Points > y.Points Then
                Return 1
            ElseIf x.Points = y.Points Then
                If x.Time > y.Time Then
                    Return -1
                ElseIf x.Time < y.Time Then
                    Return 1
                Else
                    Return 0
                End If
            ElseIf x.Points < y.Points Then
                Return -1
            End If
        End Function
    End Class
    'End of new stuff for Compare
    Public Enum LangSelection
        ''' <summary>
        ''' Numbering starts at 1, so an uninitialised LangSelection variable holds 0, which matches
        ''' no member.
        ''' </summary>
        English = 1
        Dutch = 2
        French = 3
        Japanese = 4
        Korean = 5
        Portuguese = 6
        Spanish = 7
        Czech = 8
        German = 9
        Russian = 10
        Arabic = 11
        Hungarian = 12
        Italian = 13
        Swedish = 14
        Danish = 15
    End Enum
    'for LISearch.vb
    Public Enum RaceType
        ''' <summary>
        ''' Horse is 0, so it is the value of any RaceType variable that was never assigned.
        ''' </summary>
        Horse = 0
        Balloon = 1
        Custom = 2
    End Enum
    'End for LISearch.vb
    Public Structure TPSlideInfo
        Dim HasCountdown, HasResponseCounter As Boolean
        Dim HasAnswerNow As Boolean
        Dim HasTable As Boolean
        Dim HasChart As Boolean
        Dim HasStatObject As Boolean 'replacing HasChart
        Dim ReviewOnly As Boolean  'for no sound as there is no device for that slide
        Dim Anonymous As Boolean
        Dim Gradeable As Boolean
        Dim ResponsesOnly As Boolean 'responses only slide until grading has completed.
        Dim AnswerPoints() As Double
        Dim CorrectAnswers() As Boolean
        Dim IncorrectAnswers() As Boolean
        Dim SpeedScoring As Boolean
        Dim ZeroBased As Boolean
        Dim NumericResponse As Boolean
        Dim TableName As String
        Dim CurrentFormat As String
        Dim SlideType As String
        Dim Keywords As String
        Dim RangeMin As String
        Dim RangeMax As String
        Dim NRCorrectAnswer As String
        Dim ResponseGrid As frmGrid
        Dim NumResponses As Short
        ''' <summary>
        ''' ReDim to upper bound 9 gives each answer array ten fresh elements, indexes 0 to 9, all
        ''' zero or False, and drops the previous contents. NumResponses resets to 1, not 0.
        ''' Gradeable, RangeMin, RangeMax and ResponseGrid are not touched and keep their previous
        ''' values.
        ''' </summary>
        Public Sub ClearInfo()
            ReDim AnswerPoints(9)
            ReDim CorrectAnswers(9)
            ReDim IncorrectAnswers(9)
            HasCountdown = False
            HasResponseCounter = False
            HasAnswerNow = False
            HasTable = False
            HasChart = False
            HasStatObject = False
            ReviewOnly = False
            TableName = ""
            CurrentFormat = ""
            SlideType = ""
            Keywords = ""
            NRCorrectAnswer = ""
            SpeedScoring = False
            ZeroBased = False
            Anonymous = False
            ResponsesOnly = False
            NumResponses = 1
            NumericResponse = False
        End Sub
    End Structure

    Structure M2MInfo
        Dim ElapsedTime As Integer
        Dim Counter As Integer
        Dim Denominator As Integer
        Dim Responses As String

        ''' <summary>
        ''' Returns every counter to zero and the response text to an empty string, so the record
        ''' can be reused for a new run.
        ''' </summary>
        Public Sub Clear()
            ElapsedTime = 0
            Denominator = 0
            Counter = 0
            Responses = ""
        End Sub
    End Structure


#Region "Begin CTP and PTP."
#End Region


    Structure DataSlicing
        Public Questions() As QuestionSlicing
        Public Count As Integer
        Public SelectedQuestion As Integer
        Public SelectedAnswer As Integer
        Public GroupIndex As Integer
        Public SelectedGroup As String
        ''' <summary>
        ''' The -1 selections mean nothing is chosen. Setting Questions to Nothing is valid because
        ''' the next Add's ReDim Preserve creates a new array from Nothing. GroupIndex is left
        ''' unchanged.
        ''' </summary>
        Public Sub Clear()
            Questions = Nothing
            Count = 0
            SelectedQuestion = -1
            SelectedAnswer = -1
            SelectedGroup = ""
        End Sub
        ''' <summary>
        ''' DataSlicing is a structure, so Add changes only the variable it is called on. Calling it
        ''' on a copy, such as a value returned from a function, leaves the original unchanged. Each
        ''' call copies the whole array to grow it by one.
        ''' </summary>
        Public Sub Add(ByVal SlideGUID As String, ByVal Question As String, ByVal Answers() As String, ByVal Responses As String, ByVal ZeroBased As Boolean, ByVal Priority As Boolean)
            ReDim Preserve Questions(Count)
            Questions(Count).SlideGUID = SlideGUID
            Questions(Count).Question = Question
            ' Empty answers are dropped and the rest are packed together. For example, {"A", "",
            ' "C"} is stored as {"A", "C"}. In VB a Nothing entry compares equal to "", so it is
            ' dropped too. If every entry is empty, no ReDim runs and Answers stays Nothing.
            If Not Answers Is Nothing Then
                Dim i As Integer
                Dim n As Integer = 0
                For i = 0 To UBound(Answers)
                    If Answers(i) <> "" Then
                        ReDim Preserve Questions(Count).Answers(n)
                        Questions(Count).Answers(n) = Answers(i)
                        n += 1
                    End If
                Next
            Else
                Questions(Count).Answers = Answers
            End If
            Questions(Count).Responses = Responses
            Questions(Count).ZeroBased = ZeroBased
            Questions(Count).Priority = Priority
            Count += 1
        End Sub
    End Structure


    Structure QuestionSlicing
        Public Question As String
        Public Answers() As String
        Public SlideGUID As String
        Public Responses As String
        Public ZeroBased As Boolean
        Public Priority As Boolean
    End Structure

    ' Branching between slides for side by side presentations
    Structure BranchInfo
        Dim Logical As Integer  ' And,Or,IF
        Dim Item As Integer  ' Chosen answer,Response group
        Dim Comparison As Integer  ' Per Answers,Overall
        Dim Condition As Integer ' Is,Is Not,Between,Outside,Greater Than
        Dim Branch As Integer 'Branch you go to
        Dim Branch2 As Integer  ' This is for between and outside
        Dim Value As Integer ' Value conditioned on
    End Structure

    Structure BranchesInfo
        Public Branches() As BranchInfo
        Public Count As Integer
        ''' <summary>
        ''' The parameter order (Value before Branch) differs from the field order, so callers must
        ''' pass Value as the fifth argument. As with DataSlicing.Add, each call copies the array to
        ''' add one element at index Count.
        ''' </summary>
        Public Sub AddBranch(ByVal Log As Integer, ByVal Item As Integer, ByVal Comp As Integer, ByVal Cond As Integer, ByVal Value As Integer, ByVal Branch As Integer, Optional ByVal Branch2 As Integer = 0)
            ReDim Preserve Branches(Count)
            Branches(Count).Logical = Log
            Branches(Count).Item = Item
            Branches(Count).Comparison = Comp
            Branches(Count).Condition = Cond
            Branches(Count).Value = Value
            Branches(Count).Branch = Branch
            Branches(Count).Branch2 = Branch2
            Count += 1
        End Sub
    End Structure


    Private Class FIBComparer
        Implements IComparer
        ''' <summary>
        ''' Orders by Frequency descending, then by Response ascending using culture-sensitive,
        ''' case-sensitive String.Compare. Example: frequencies 5 and 3 give a CompareTo result of
        ''' 1, which is negated to -1, so 5 comes first. Objects that are not FIBResponse make CType
        ''' throw InvalidCastException.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim f1 As FIBResponse = CType(x, FIBResponse)
            Dim f2 As FIBResponse = CType(y, FIBResponse)
            Dim FrequencyComp As Integer = f1.Frequency.CompareTo(f2.Frequency)
            If FrequencyComp = 0 Then
                Return String.Compare(f1.Response, f2.Response)
            Else
                Return FrequencyComp * -1
            End If
        End Function
    End Class

    Private Class FIBResponse
        Private _Response As String = ""
        Private _Frequency As Integer = 0

        Public Property Response() As String
            Get
                Return _Response
            End Get
            Set(ByVal Value As String)
                _Response = Value
            End Set
        End Property

        Public Property Frequency() As Integer
            Get
                Return _Frequency
            End Get
            Set(ByVal Value As Integer)
                _Frequency = Value
            End Set
        End Property

        Public Sub IncrementFrequency()
            _Frequency = _Frequency + 1
        End Sub

        ''' <summary>
        ''' Field initialisers run before this body, so a new response starts with Frequency 1 and
        ''' represents its first occurrence.
        ''' </summary>
        Public Sub New(ByVal Response As String)
            _Response = Response
            _Frequency = _Frequency + 1
        End Sub
    End Class

    Public Structure EffectItem
        Public ShapeName As String
        Public EffType As Integer
        Public EffBuildByLevel As Integer
        Public EffTriggerType As Integer
        Public Index As Integer
        ''' <summary>
        ''' Stores the shape name, effect settings and index given, field by field.
        ''' </summary>
        Public Sub New(ByVal ShapeNameVal As String, ByVal EffTypeVal As Integer, ByVal EffBuildByLevelVal As Integer, ByVal EffTriggerTypeVal As Integer, ByVal IndexVal As Integer)
            ShapeName = ShapeNameVal
            EffType = EffTypeVal
            EffBuildByLevel = EffBuildByLevelVal
            EffTriggerType = EffTriggerTypeVal
            Index = IndexVal
        End Sub
    End Structure

    Private Structure NewResp
        Public DeviceID As String
        Public Response As String
        ''' <summary>
        ''' Pairs a device ID with that device's response text.
        ''' </summary>
        Public Sub New(ByVal DeviceIDVal As String, ByVal ResponseVal As String)
            DeviceID = DeviceIDVal
            Response = ResponseVal
        End Sub
    End Structure

#Region "TurningLink Ribbon Task Pane (Answer)"

    ''' <summary>
    ''' Works only when the PowerPoint version parses to 14 through Val, which reads the leading
    ''' number, so "14.0" gives 14. It also needs m_bIgnoreActivate to be False. The presentation's
    ''' "taskpanekey" tag selects the panes from each of the four collections. A collection that is
    ''' Nothing or lacks the key leaves its current pane unchanged, while m_sCurrentTPKey is still
    ''' updated.
    ''' </summary>
    Public Sub SetTaskPane(ByRef Pres As PowerPoint.Presentation)
        Try
            If Val(PPApp.Version) = 14 Then
                If Not m_bIgnoreActivate Then
                    If Not oAnsTaskPanes Is Nothing Then
                        If oAnsTaskPanes.Contains(Pres.Tags("taskpanekey")) Then
                            m_oAnsTaskPane = oAnsTaskPanes.Item(Pres.Tags("taskpanekey"))
                        End If
                    End If
                    If Not oPartTaskPanes Is Nothing Then
                        If oPartTaskPanes.Contains(Pres.Tags("taskpanekey")) Then
                            m_oPartTaskPane = oPartTaskPanes.Item(Pres.Tags("taskpanekey"))
                        End If
                    End If

#Region "Begin CTP and PTP."

                    If Not oCTPPanes Is Nothing Then
                        If oCTPPanes.Contains(Pres.Tags("taskpanekey")) Then
                            CTP = oCTPPanes.Item(Pres.Tags("taskpanekey"))
                        End If
                    End If

                    If Not oPTPPanes Is Nothing Then
                        If oPTPPanes.Contains(Pres.Tags("taskpanekey")) Then
                            PTP = oPTPPanes.Item(Pres.Tags("taskpanekey"))
                        End If
                    End If

#End Region


                    m_sCurrentTPKey = Pres.Tags("taskpanekey")
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

#End Region



#Region "ROI Catches"
    ''' <summary>
    ''' Stores the new ranking as text in the current slide's "PriorityRanking" tag. When no slide
    ''' is current, the change is not recorded anywhere.
    ''' </summary>
    Private Sub m_oAnsTaskPane_PriorityRankingChanged(ByVal e As ContextTaskPane.TPActionPane.PriorityRankingEventArgs) Handles m_oAnsTaskPane.PriorityRankingChanged
        If m_oCurrentSlide IsNot Nothing Then
            m_oCurrentSlide.Tags.Add("PriorityRanking", e.Ranking.ToString)
        End If
    End Sub

#End Region

    Public Structure AnimationEffectParam
        Public Direction As Microsoft.Office.Interop.PowerPoint.MsoAnimDirection
    End Structure

    Public Structure AnimationTiming
        Public Accelerate As Single
        Public AutoReverse As Microsoft.Office.Core.MsoTriState
        Public Decelerate As Single
        Public Duration As Single
        Public RepeatCount As Integer
        Public RepeatDuration As Single
        Public Restart As Microsoft.Office.Interop.PowerPoint.MsoAnimEffectRestart
        Public RewindAtEnd As Microsoft.Office.Core.MsoTriState
        Public SmoothEnd As Microsoft.Office.Core.MsoTriState
        Public SmoothStart As Microsoft.Office.Core.MsoTriState
        Public Speed As Single
        Public TriggerDelayTime As Single
        Public TriggerType As Microsoft.Office.Interop.PowerPoint.MsoAnimTriggerType
    End Structure
    Public Structure AnimationSoundEffect
        Public Name As String
        Public Type As Microsoft.Office.Interop.PowerPoint.PpSoundEffectType
    End Structure
    Structure AnimationBehavior
        Public ToColorRGB As Integer
        Public ToColorScheme As Microsoft.Office.Interop.PowerPoint.PpColorSchemeIndex
        Public FromColorRGB As Integer
    End Structure
    ''' <summary>
    ''' Groups the timing, direction, sound and colour settings of one animation effect. The grouped
    ''' members are structures, so reading one gives a copy, and changes must be written back
    ''' through the field.
    ''' </summary>
    Public Class AnimationProperties
        Public iEffectsShapeID As Integer
        Public bExit As Microsoft.Office.Core.MsoTriState
        Public oTiming As ControlModule.AnimationTiming
        Public oEffectParam As ControlModule.AnimationEffectParam
        Public oSoundEffect As ControlModule.AnimationSoundEffect
        Public oBehavior As ControlModule.AnimationBehavior
    End Class

    ''' <summary>
    ''' Sequential layout keeps the fields in declaration order, so the record matches the Win32
    ''' SHFILEOPSTRUCT layout when marshalled to native code.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
        Private Structure SHFILEOPSTRUCT
        Public hwnd As IntPtr                 'Window handle to the dialog box for displaying information about the status of the file operation.
        Public wFunc As Integer               'Value that indicates which file operation to perform.
        Public pFrom As String                'Pointer to the name of the source file or directory.
        Public pTo As String                  'Pointer to the name of the destination file or directory.
        Public fFlags As Short                'Controls various details of this operation.
        Public fAnyOperationsAborted As Boolean 'When the function returns, this member contains TRUE if any file operations were aborted before they were completed; otherwise, FALSE.
        Public hNameMappings As Integer             'When the function returns, this member contains a handle to a name mapping object that contains the old and new names of the renamed files.
        Public lpszProgressTitle As String      'Address of a string to use as the title of a progress dialog box.
    End Structure
End Module

''' <summary>
''' Inherits AxHost only to reach its protected shared converters GetIPictureFromPicture and
''' GetPictureFromIPicture. The two public shared wrappers need no instance.
''' </summary>
Public Class ConvertImage
    Inherits System.Windows.Forms.AxHost

    Public Sub New()
        ' AxHost's constructor requires a class-ID string, so one is passed here.
        MyBase.New("59EE46BA-677D-4d20-BF10-8D8067CB8B33")
    End Sub

    ''' <summary>
    ''' Wraps a .NET image as a COM IPictureDisp, the picture form COM interfaces use.
    ''' </summary>
    Public Shared Function ImageToIPicture(ByVal Image As Drawing.Image) As stdole.IPictureDisp
        Return GetIPictureFromPicture(Image)
    End Function

    ''' <summary>
    ''' Converts a COM IPictureDisp back into a .NET Drawing.Image.
    ''' </summary>
    Public Shared Function IPictureToImage(ByVal Image As stdole.IPictureDisp) As Drawing.Image
        Return GetPictureFromIPicture(Image)
    End Function
End Class
End Namespace
