Option Strict Off
Option Explicit On
Imports Microsoft.Office.Core
Imports System.Windows
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Graph

Namespace TurningPoint
Partial Public Class ToolBarMenus

#Region "Private Variables/Properties"


    ' Comparison Slide

    'For branching slide

    'For blackboard

    'For sakai

    'For LMS.
    'For VntgPnt.

    'For Stacked Ranking Slide
    'For Demo Compare Slide

    'For TurningPoint Response Rating System

    'For TurningPoint Response Rating System

    'For Horse Race Slide
    'For Balloon Race Slide
    'For TurningTalk
    'For PList Display


    ''' <summary>
    ''' This holds a live COM reference to a shape. If that shape is deleted from its slide, calls
    ''' made through this field fail rather than finding Nothing here.
    ''' </summary>
    Private m_oCustomCI As PowerPoint.Shape

    'This variable holds a flag  that is set whenever the Powerpoint is 
    'is being updated by a slide batch insert.
    ''' <summary>
    ''' This form field is Public and not WithEvents, so any code can replace it, and none of the
    ''' form's events reach handlers in this class through Handles.
    ''' </summary>
    Public frmTurningTalk As frmTurningTalk

    Private oProcess As System.Diagnostics.Process

    Private oSlde As PowerPoint.Slide
    Private bBull As Boolean

#End Region


End Class
End Namespace
