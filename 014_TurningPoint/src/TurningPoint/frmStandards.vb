Option Strict Off
Option Explicit On

Imports System.ComponentModel

Imports TurningPoint.Settings

Namespace TurningPoint
Partial Public Class frmStandards
    Inherits System.Windows.Forms.Form
    ' Members
    Private MYDOCS As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)

    Private sFilePath As String
    Private curSlide As String = ""
    Private curFile As String = ""
    Private iSSlide As Integer
    Private bModified As Boolean = False
    Private oldNodeIndex As Integer = -1
    Private bClosing As Boolean = False
    Private sStateFiles As ArrayList
    Private DefStands As String = ControlModule.m_oSettings.GetPath(TurningPointPaths.Standards)
    Private bStartSt As Boolean = False
    Private bStartSub As Boolean = False
    Private oGrades As ArrayList ' The ArrayList to hold all of the subjects, keyed by grade
    Public m_bLoadingStandards As Boolean = False
    Public m_bFirstActivation As Boolean = True
    Private ReadOnly bKey As Byte() = {0, 0, 0, 0, 0, 0, 0, 0}
    Private ReadOnly bIV As Byte() = {0, 0, 0, 0, 0, 0, 0, 0}
    Private DES As New DESEncryption(bKey, bIV)
    Private m_bBadStandardFilename As Boolean = False

#Region "Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Language.RTLAlignForm(Me)

        If Me.RightToLeft = Windows.Forms.RightToLeft.Yes Then
            tbrAddRemove.ImageList.Images(0) = Language.FlipImage(tbrAddRemove.ImageList.Images(0))
            tbrAddRemove.ImageList.Images(1) = Language.FlipImage(tbrAddRemove.ImageList.Images(1))
        End If

        SetFormText()
        Try
            ControlModule.FormatFormButtons(Me)
        Catch ex As Exception
        End Try

        'Add any initialization after the InitializeComponent() call

    End Sub
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)
    End Sub
    'Required by the Windows Form Designer

    Private oStateTypes As ArrayList
    Private bStartTop As Boolean = False
#End Region

End Class
End Namespace
