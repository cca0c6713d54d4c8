' Rebuilds the chart shape named "TPChart" on the slide at m_iCurSlideIndex of the active
' PowerPoint presentation from a timer tick, and can delete that shape from a slide. Each tick
' hides the chart and calls InsertChart to update it. The m_bUpdate flag splits the work over two
' ticks: the first restarts the timer, and the second restores the chart's layout and makes it
' visible again.
Option Explicit On 

Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop
Imports QPData
Imports Core = Microsoft.Office.Core
Imports TurningPoint.PowerPointApp
Imports Microsoft.VisualBasic
Imports System.Threading

Namespace TurningPoint
Partial Public Class Charts
    ''''''''' COMMON '''''''
    Dim m_sDebug() As String
    Dim m_iLastIndex As Integer

    Public ReadOnly Property UseExcelCharts() As Boolean
        Get
            Return False
        End Get
    End Property
    Private Sub tmrGraphUpdate_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrGraphUpdate.Tick
        ' The timer is stopped first so that DoEvents and the chart rebuild cannot fire another
        ' tick partway through an update.
        tmrGraphUpdate.Stop()
        ' The tick handler restores the culture at the end only when this returns True.
        Dim ChangeCulture As Boolean = SetCulture()
        If PPApp.Presentations.Count > 0 Then
            ' Skips the update when the stored index is past the last slide.
            If m_iCurSlideIndex <= PPApp.ActivePresentation.Slides.Count Then
                Try
                    PPApp.ActivePresentation.Slides(m_iCurSlideIndex).Shapes("TPChart").Visible = False
                    System.Windows.Forms.Application.DoEvents()
                    ' For charts tagged "Mac", each series' data labels and borders are reset
                    ' before the rebuild; a missing shape just lands in the Catch.
                    If PPApp.ActivePresentation.Slides(m_iCurSlideIndex).Shapes("TPChart").Tags("Mac") = "True" Then
                        Dim objSeries As Microsoft.Office.Interop.Graph.Series
                        For Each objSeries In PPApp.ActivePresentation.Slides(m_iCurSlideIndex).Shapes("TPChart").OLEFormat.Object.SeriesCollection
                            objSeries.DataLabels.Position = 4 'Graph.xlDataLabelsPositionInsideBase
                            objSeries.Border.LineStyle = -4142
                        Next
                    End If
                Catch ex As Exception
                End Try
                Try
                    ' A failed insert is ignored so that the two-tick flag logic still runs.
                    InsertChart(PPApp.ActivePresentation.Slides(m_iCurSlideIndex), True, TPChartType.Update, True, False, True, True, False)
                Catch ex As Exception

                End Try


                If m_bUpdate = True Then
                    Try
                        ' Rescales a Mac-tagged chart to its original size and moves it to left
                        ' 10, then drops the tag so this runs only once.
                        If PPApp.ActivePresentation.Slides(m_iCurSlideIndex).Shapes("TPChart").Tags("Mac") = "True" Then
                            PPApp.ActivePresentation.Slides(m_iCurSlideIndex).Shapes("TPChart").ScaleHeight(1, Core.MsoTriState.msoTrue)
                            PPApp.ActivePresentation.Slides(m_iCurSlideIndex).Shapes("TPChart").ScaleWidth(1, Core.MsoTriState.msoTrue)
                            PPApp.ActivePresentation.Slides(m_iCurSlideIndex).Shapes("TPChart").Left = 10
                            PPApp.ActivePresentation.Slides(m_iCurSlideIndex).Shapes("TPChart").Tags.Delete("Mac")
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        PPApp.ActivePresentation.Slides(m_iCurSlideIndex).Shapes("TPChart").Visible = True
                    Catch ex As Exception

                    End Try
                    m_bUpdate = False
                Else
                    ' On the first pass the timer runs again, and the next tick makes the chart
                    ' visible.
                    tmrGraphUpdate.Start()
                    m_bUpdate = True
                End If


            End If
        End If
        If ChangeCulture Then RestoreCulture()
    End Sub
    Sub RemoveChart(ByRef Curslide As PowerPoint.Slide)
        Dim chrt As PowerPoint.Shape
        Try
            ' Shapes("TPChart") throws when the slide has no such shape, so the Catch makes the
            ' call a no-op.
            chrt = Curslide.Shapes("TPChart")
            If chrt Is Nothing = False Then
                Curslide.Shapes("TPChart").Delete()
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
End Namespace
