' Write-only Boolean properties that show or hide groups of toolbar buttons. Each setter applies
' the same value to every button in its group. The default-points setter also rewrites its six
' captions from the current slide's point tags when showing them. That way, the revealed buttons
' display the values stored on the slide that is current at that moment.
Option Strict Off
Option Explicit On
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.Windows.Forms

Namespace TurningPoint
Partial Public Class ToolBarMenus

    ''' <summary>
    ''' Visibility is set before the Try, so those assignments are not guarded. Captions are
    ''' refreshed only when showing; hiding leaves the last captions in place. Any failure while
    ''' building captions is swallowed.
    ''' </summary>
    Public WriteOnly Property DefCorICorItemsVisible() As Boolean
        Set(ByVal value As Boolean)
            btnSetDefCorVal1.Visible = value
            btnSetDefCorVal2.Visible = value
            btnSetDefCorVal3.Visible = value
            btnSetDefICorVal1.Visible = value
            btnSetDefICorVal2.Visible = value
            btnSetDefICorVal3.Visible = value
            Try
                If value AndAlso Not ControlModule.m_oCurrentSlide Is Nothing Then
                    ' These are the fallbacks used when a slide has no readable tag: 100 for
                    ' correct and 0 for incorrect.
                    Dim dCorPoints As Double = CDbl("100")
                    Dim dIncorPoints As Double = CDbl("0")
                    If Not ControlModule.m_oCurrentSlide Is Nothing Then
                        ' If a tag does not parse as a number, its default above is kept and
                        ' the captions are still updated.
                        Try
                            ' The two tags are read in separate Try blocks, so a bad correct tag
                            ' does not stop the incorrect tag from being read.
                            dCorPoints = CDbl(ControlModule.m_oCurrentSlide.Tags("CorrectPointValue"))
                        Catch exC As Exception
                        End Try
                        Try
                            dIncorPoints = CDbl(ControlModule.m_oCurrentSlide.Tags("IncorrectPointValue"))
                        Catch exD As Exception
                        End Try
                    End If
                    ' Suppose the CorrectPointValue tag holds "5". Then each correct caption
                    ' becomes the display text followed by " (5)". With an unparsable tag, it ends
                    ' in " (100)".
                    btnSetDefCorVal1.Caption = ControlModule.DISPLAYTEXT("TBar-SetDefaultCor") & " (" & dCorPoints & ")"
                    btnSetDefCorVal2.Caption = ControlModule.DISPLAYTEXT("TBar-SetDefaultCor") & " (" & dCorPoints & ")"
                    btnSetDefCorVal3.Caption = ControlModule.DISPLAYTEXT("TBar-SetDefaultCor") & " (" & dCorPoints & ")"
                    btnSetDefICorVal1.Caption = ControlModule.DISPLAYTEXT("TBar-SetDefaultIncor") & " (" & dIncorPoints & ")"
                    btnSetDefICorVal2.Caption = ControlModule.DISPLAYTEXT("TBar-SetDefaultIncor") & " (" & dIncorPoints & ")"
                    btnSetDefICorVal3.Caption = ControlModule.DISPLAYTEXT("TBar-SetDefaultIncor") & " (" & dIncorPoints & ")"
                End If
            Catch e As Exception
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Each answer-value button has a second copy with the suffix 2, and both copies follow the
    ''' same value.
    ''' </summary>
    Public WriteOnly Property AnswerValueItemsVisible() As Boolean
        Set(ByVal value As Boolean)
            btnSetCorrect.Visible = value
            btnSetIncorrect.Visible = value
            btnSetPoints.Visible = value
            btnSetNoValue.Visible = value
            btnSetCorrect2.Visible = value
            btnSetIncorrect2.Visible = value
            btnSetPoints2.Visible = value
            btnSetNoValue2.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' The add and delete countdown sound buttons are always shown or hidden together.
    ''' </summary>
    Public WriteOnly Property CountdownSoundItemsVisible() As Boolean
        Set(ByVal value As Boolean)
            btnCountdownAddSound.Visible = value
            btnCountdownDeleteSound.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' The demographic, priority-ranking and multiple-response groups below each toggle four
    ''' buttons: a base button and copies numbered 1 to 3.
    ''' </summary>
    Public WriteOnly Property DemographicItemVisible() As Boolean
        Set(ByVal value As Boolean)
            btnDemographic.Visible = value
            btnDemographic1.Visible = value
            btnDemographic2.Visible = value
            btnDemographic3.Visible = value
        End Set
    End Property

    Public WriteOnly Property PriorityRankingItemVisible() As Boolean
        Set(ByVal value As Boolean)
            btnPR.Visible = value
            btnPR1.Visible = value
            btnPR2.Visible = value
            btnPR3.Visible = value
        End Set
    End Property

    Public WriteOnly Property MultipleResponseItemVisible() As Boolean
        Set(ByVal value As Boolean)
            btnMR.Visible = value
            btnMR1.Visible = value
            btnMR2.Visible = value
            btnMR3.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' The setter body is empty, so assigning this property changes no button.
    ''' </summary>
    Public WriteOnly Property NotDemoItemVisible() As Boolean
        Set(ByVal value As Boolean)
        End Set
    End Property

End Class
End Namespace
