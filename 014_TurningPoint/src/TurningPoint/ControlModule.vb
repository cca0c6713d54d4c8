Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Word = Microsoft.Office.Interop.Word
Imports System.Xml
Imports System.Drawing
Imports System.Windows.Forms
Imports LicenseManager
Imports TurningPoint.TPFileHandler
Imports TurningPoint.TPSessionLibrary

Imports ContextTaskPane
Imports QPData

Namespace TurningPoint
Partial Module ControlModule

#Region "declarations"

    ''' <summary>
    ''' Holds reference to RegistrationForm control
    ''' </summary>
    Public m_oRegistrationForm As frmRegistration
    ''' <summary>
    ''' The executing assembly's full four-part version string is appended as the id query value.
    ''' </summary>
    Public TurningTalkURL As Object = "http://feedback.example/index.cfm?id=" + System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString

    Private currentSession As TPSession

    ''' <summary>
    ''' Returns the TPSession for the current session
    ''' </summary>
    Public Function m_oSession(Optional ByVal reload As Boolean = False) As TPSessionLibrary.TPSession

        ' Reload only rereads when TPSession.xml exists. If it is missing, the previously loaded
        ' session is returned unchanged, and Nothing if none was ever loaded, so callers must
        ' handle Nothing.
        If reload = True Or currentSession Is Nothing Then
            With m_oSettings
                Dim currentSessionPath As String = .GetPath(Settings.TurningPointPaths.CurrentSession)

                Dim sessionFilePath As String = currentSessionPath & "\TPSession.xml"
                If TPFileCheck.CheckFileExists(sessionFilePath) = TPFileCheck.PathMsg.PathOK Then
                    ' A fresh object is built before LoadFile, so a reload never merges into the
                    ' old session's data.
                    currentSession = New TPSession
                    currentSession.LoadFile(sessionFilePath)
                End If
            End With
        End If
        Return currentSession
    End Function

    Public m_oM2MInfo As M2MInfo

    Public m_oDataSlicing As DataSlicing
    Public WithEvents PPApp As PowerPoint.Application

    ''' <summary>
    ''' Holds reference to RibbonUI used to force ribbon control updates
    ''' </summary>
    Public TPRibbon As IRibbonUI

    Public m_oCurrentSlide As PowerPoint.Slide
    ''' <summary>
    ''' -1 means no show slide is set; the getter then returns Nothing without touching PowerPoint.
    ''' </summary>
    Private iSlideIndex As Int32 = -1
    ''' <summary>
    ''' Only the slide index is stored, not the slide object. Each Get fetches the slide again from
    ''' the active presentation, so it returns whatever slide now sits at that position.
    ''' </summary>
    Public Property m_oCurrentShowSlide() As PowerPoint.Slide
        Get
            If iSlideIndex = -1 Then
                Return Nothing
            Else
                Return PPApp.ActivePresentation.Slides(iSlideIndex)
            End If
        End Get
        Set(ByVal Value As PowerPoint.Slide)
            If Value Is Nothing Then
                iSlideIndex = -1
            Else
                iSlideIndex = CType(Value, PowerPoint._Slide).SlideIndex
            End If
        End Set
    End Property


    Public m_oCurShowSlideInfo As TPSlideInfo

    Private m_oCurrentSelectionType As PowerPoint.PpSelectionType
    Private m_sCurSelShapeName As String
    Private m_oShape As PowerPoint.Shape
    Private m_oTextRange As PowerPoint.TextRange

    ''' <summary>
    ''' Holds current shape with event to Get info when deleting
    ''' </summary>
    Private m_oCurLastEvent As PowerPoint.Shape
    Private m_oCurBranchShape As PowerPoint.Shape
    Dim m_oEffects As New List(Of EffectItem)
    Public m_oAnimationProperties As New List(Of AnimationProperties)

    Public m_eLangSelection As LangSelection = LangSelection.English

    ''' <summary>
    ''' Boolean that determines if the current text direction is right to left (as in Arabic)
    ''' </summary>
    Public ReadOnly Property m_bRightToLeft() As Boolean
        Get
            ' Only Arabic gives True. Every other selection falls through and returns the default
            ' False.
            Select Case m_eLangSelection
                Case LangSelection.Arabic
                    Return True
            End Select
        End Get
    End Property

#End Region

#Region "structures"

    Public ButtonImages As Image

#End Region

#Region "arrays and data structures"

    Private m_aBuilds As New ArrayList
    'shows the current shapes on each of the 100 slides
    Private m_aCurrentShape(100) As String
    Private m_sNextShape As String
    Private m_iBuildCount As Int32 = 0
    Public DISPLAYTEXT As New Hashtable
    Private m_iLastCount As Integer
    Private m_aNewResponses As New List(Of NewResp)

#End Region

#Region "flags"
    ''' <summary>
    ''' Membervariable for indicating whether or not the clicker program has exited
    ''' </summary>
    Public m_bWSCExit As Boolean = False
    Public m_bDialogUp As Boolean = True
    Public m_iBranchSlide As Int32 = 0
#End Region

#Region "controls"

    Private m_sPresvPadBuffer As String = ""
    Private m_bPresenterIPSet As Boolean = False 'flag to store whether we've made a IP selection for vPad
    Private m_aPresenterCommands As New ArrayList 'array of presenter commands received
    Private m_oRDPresenterCommands As New List(Of Char) 'clicker specific presenter commands

    Public m_bEMConnected As Boolean = False
    Public m_sClassCode As String = ""
    Public m_iSecondShowIndex As Int32 = -1
    Public m_bLoadingSettings As Boolean = False
    Public m_bRISettings As Boolean = False
    Public m_bSuppressShowbar As Boolean = False
    Public m_bDontClosePolling As Boolean = False
    Public m_sTime As String = ""
    Public m_sIn As String = ""
    Public m_sSerialNumber As String
    Public m_bCountdownPreviouslyViewed As Boolean = False
    Public m_oUpdaterProc As New Process
    Public m_ofrmUpdateNotify2 As frmUpdateNotify2
    Public m_ofrmError As frmUpToDate
    Public m_bInOnStartupComplete As Boolean = False
    Public m_bInOnBeginShutdown As Boolean = False
    Public m_bFirstUpdateCheck As Boolean = True

    Public m_oSettings As New Settings
    Public m_ofrmSettings As frmSettings

    Public m_oToolBarMenus As New ToolBarMenus
    Public m_oMainForm As frmMain
    Public m_oDisplayBar As New frmDisplay
    Public WithEvents m_oResponseDevices As ResponseDevices

    Public WithEvents m_oKeySim As New KeySimData
    Public m_oShowbar As New frmShowBar
    Public m_oResponseReminders As New ResponseReminders
    Public m_oResponseTable As ResponseTable
    Public m_oStatObjects As New StatObjects
    Public m_oCAIndicators As New CAnsIndicator

    Public m_oSlides As New Slides

    Public m_oCharts As New Charts
    Public m_ofrmCountdown As frmCountdownCircle
    Public m_oData As New Data

    Public WithEvents m_oKeystrokes As New Keystrokes
    Private WithEvents m_oResponseTimer As New Timer
    Public WithEvents m_oPresenterTimer As New Timer
    Public m_oPartMon As New frmPartMonitor
    Public m_oFeedback As New frmFeedback
    Public m_oEMI As New LMWebService


    ' The settings (m_oSettings above) are read before this host exists: their port and switch are applied here.
    Public WithEvents vPadPresHost As New ResponseDevices.vPadUDP With {.LocalPort = m_oSettings.PresentationSettings.DefaultPort,
        .RemotePort = m_oSettings.PresentationSettings.DefaultPort, .AcceptData = m_oSettings.PresentationSettings.EnablePresentervPad,
        .Active = m_oSettings.PresentationSettings.EnablePresentervPad}
    Public m_frmMag As frmMagnify

#End Region

#Region "living constants"

    ''' <summary>
    ''' Display the contents of a URL in the Internet browser
    ''' </summary>
    ''' <param name="URL"></param>
    Public Sub DisplayURL(ByRef URL As String)
        Try
            ' Process.Start on a URL opens it through the shell's registered handler, normally the
            ' default browser. Any failure shows the localized URLCouldNotBeOpened text.
            Process.Start(URL)
        Catch ex As Exception
            TPMessageBox(DISPLAYTEXT("URLCouldNotBeOpened"), "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub


    Public m_iLastIndex As Integer = 0


#End Region

#Region "file receiving"

    Public m_oFWatcher As FileSystemWatcher
    Public m_oSessionWatcher As FileSystemWatcher


#End Region

#Region "variables and parameters"
    Public m_iCurSlideIndex As Integer = 0
    ''' <summary>
    ''' Height of a shape on the question slide
    ''' </summary>
    Public m_dShapeHeight As Double
    ''' <summary>
    ''' Width of a shape on the question slide
    ''' </summary>
    Public m_dShapeWidth As Double
    ''' <summary>
    ''' Top of a shape on the question slide
    ''' </summary>
    Public m_dShapeTop As Double
    ''' <summary>
    ''' Left of a shape on the question slide
    ''' </summary>
    Public m_dShapeLeft As Double
    Public m_bResettingSession As Boolean = False
    Public m_sUserFeedbackSMTP As String
    Public m_sSelectedPList As String
    Public m_sSelectedInputSource As String
    Public oAnsTaskPanes As SortedList 'used by control module to determine if a CTP exists
    Public oPartTaskPanes As SortedList
    Public oCTPPanes As SortedList ' used only for saving operations to delete all existing custom taskpanes
    Public oPTPPanes As SortedList
    Public m_oCTPFactoryInst As ICTPFactory
    Public m_sCurrentTPKey As String = ""

    Public m_bCreateTaskPane As Boolean = True
    Public m_bIgnoreActivate As Boolean = False

    Public WithEvents m_oAnsTaskPane As TPActionPane
    Public CTP As Microsoft.Office.Core.CustomTaskPane
    Public WithEvents m_oPartTaskPane As ContextTaskPane.PartTaskPane
    Public PTP As Microsoft.Office.Core.CustomTaskPane
    Public m_bFusionChartsDisplayed As Boolean = False
    Public m_bTogglingChart As Boolean = False
    Public m_bRestoringPresSettings As Boolean = False
    Public m_ofrmAuthenticate As frmAuthentication
    Public m_bQuestionPoint As Boolean = False
    Public m_sChartColors As String
    Public m_sCorrectAnsInd As String '(*)


    ''' <summary>
    ''' Boolean used to decide whether or not to show presenter commands menu
    ''' </summary>
    Public m_bShowPresenterMenu As Boolean = False
    Public WithEvents m_oUpdatesTimer As Timer
    Public oUpdateThread As System.Threading.Thread
    Public m_bContinuingSession As Boolean = False
    Public m_bParsing As Boolean = False
    Public m_oOriginalCulture As System.Globalization.CultureInfo
    ' Array used to hold previous scores for same-session "compare scores"
    Public m_sPreviousScores(,) As String
    Public m_eRaceType As RaceType
    Public m_bRaceStarted As Boolean = False
    Public m_bRacingGameWon As Boolean = False

#End Region

#Region "paths and files"

    Public m_bInsertFinishLineSlide As Boolean = False
    Public m_bFinishLineSlideInserted As Boolean = False
    ''' <summary>
    ''' This initializer calls m_oSettings, so it depends on m_oSettings being declared and
    ''' constructed earlier in this file. Moving it above that field would leave m_oSettings unset
    ''' when this runs.
    ''' </summary>
    Public IMAGESPATH As String = m_oSettings.GetPath(Settings.TurningPointPaths.ApplicationPath) & "\Images"

#End Region

    Private m_dPrevSlideMaxPoints As Double = 0.0
    Private m_iMVPIndex As Integer
    Private m_iCurTeamIndex As Integer

#Region "external functions"

    Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As Long) As Long
    Private Declare Function LockWindowUpdate Lib "user32" (ByVal hwndLock As Long) As Long
    Private Declare Function UpdateWindow Lib "user32" (ByVal hwnd As Long) As Long
    Private Declare Function SHFileOperation Lib "shell32.dll" Alias "SHFileOperationA" (ByRef lpFileOp As SHFILEOPSTRUCT) As Integer
    ''' <summary>
    ''' This blocks the calling thread for the given number of milliseconds. On the UI thread it
    ''' freezes the add-in for that time.
    ''' </summary>
    Public Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)
    Private Const FO_DELETE As Short = &H3
    Private Const FOF_ALLOWUNDO As Short = &H40
    Private Const FOF_NOCONFIRMATION As Short = &H10

#End Region

    Private m_bAlreadyHitChart As Boolean = False
    Public m_oContinuedSession As Boolean = False
    Public m_sSessionName As String = ""


    ''' <summary>
    ''' Errors from releasing are swallowed, for example when o is Nothing or not a COM object.
    ''' Because o is ByRef, the caller's variable is always left as Nothing.
    ''' </summary>
    Public Sub ReleaseCOMObjects(ByRef o As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(o)
        Catch
            'nothing
        Finally
            o = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Closes the Graph server of a chart opened for editing. Nothing happens when the chart was
    ''' never opened, and a failing Quit is swallowed.
    ''' </summary>
    Public Sub CloseGraph(ByVal oChart As Graph.Chart)
        If oChart IsNot Nothing Then
            Try
                oChart.Application.Quit()
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' COM references are released before the module objects are cleared. m_oCurrentShowSlide needs
    ''' PPApp and an active presentation at this point, because reading it fetches the slide.
    ''' </summary>
    Public Sub CleanUp()

        ' Release COM objects.  Fixes memory leak.
        ReleaseCOMObjects(m_oCurrentSlide)
        ' Passing the property ByRef reads it first, which fetches the slide, and then writes
        ' Nothing back through the setter. That write resets the stored index to -1.
        ReleaseCOMObjects(m_oCurrentShowSlide)
        ReleaseCOMObjects(m_oShape)
        ReleaseCOMObjects(m_oTextRange)
        ReleaseCOMObjects(m_oCurLastEvent)

        'set all our refs to nothing - otherwise we error out when the application closes...
        m_oShowbar = Nothing
        m_oSlides = Nothing
        m_oCharts = Nothing
        m_oKeystrokes = Nothing
        m_oSettings = Nothing
        m_oToolBarMenus = Nothing
        m_oResponseReminders = Nothing
        m_oMainForm = Nothing

    End Sub

    Public Sub m_oUpdatesTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_oUpdatesTimer.Tick
        ' The timer is stopped first so it fires only once. Otherwise each tick would start
        ' another update thread.
        m_oUpdatesTimer.Stop()
        ' The update check runs off the UI thread so PowerPoint is not blocked while it runs.
        oUpdateThread = New Threading.Thread(AddressOf CheckForUpdates)
        oUpdateThread.Start()
    End Sub

    ''' <summary>
    ''' This returns True only when the culture was actually switched to the Office UI language. It
    ''' returns False when the culture already matches or when any step fails, for example PPApp is
    ''' Nothing or the language ID has no matching culture; the culture is then left as it was.
    ''' </summary>
    Public Function SetCulture() As Boolean
        Try
            If System.Threading.Thread.CurrentThread.CurrentCulture.LCID <> New System.Globalization.CultureInfo(PPApp.LanguageSettings.LanguageID(Microsoft.Office.Core.MsoAppLanguageID.msoLanguageIDUI)).LCID Then
                System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo(PPApp.LanguageSettings.LanguageID(Microsoft.Office.Core.MsoAppLanguageID.msoLanguageIDUI))
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' m_oOriginalCulture must be captured before this is called. If it is Nothing, the error is
    ''' caught and the result is False.
    ''' </summary>
    Public Function RestoreCulture() As Boolean
        Try
            If System.Threading.Thread.CurrentThread.CurrentCulture.LCID <> m_oOriginalCulture.LCID Then
                System.Threading.Thread.CurrentThread.CurrentCulture = m_oOriginalCulture
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try

    End Function        'used for saving, to prevent decimal seperator, thus xml file, errors

End Module
End Namespace
