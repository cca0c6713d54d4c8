Imports Extensibility
Imports Microsoft.Office.Core
Imports System.Runtime.InteropServices
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

Namespace TurningPoint
''' <summary>
''' The add-in's start as PowerPoint drives it: OnConnection hands over the application,
''' GetCustomUI and OnLoad build the ribbon, CTPFactoryAvailable hands over the task-pane factory
''' (the panes are made per presentation by CreateTaskPane), OnStartupComplete creates the response
''' devices, the response table, the main window and the update timer.
''' </summary>
<ComVisible(True), ProgId("TurningPoint.Connect")> _
Partial Public Class Connect

#Region "IDTExtensibility2"

    Public Sub OnConnection(ByVal Application As Object, ByVal ConnectMode As ext_ConnectMode, ByVal AddInInst As Object, ByRef custom As Array) Implements IDTExtensibility2.OnConnection
        m_oOriginalCulture = System.Threading.Thread.CurrentThread.CurrentCulture
        ' Assigning the WithEvents field joins ControlModule's PPApp handlers.
        PPApp = CType(Application, PowerPoint.Application)
        ' Loaded later from the COM add-ins dialog: PowerPoint sends no OnStartupComplete then.
        If ConnectMode <> ext_ConnectMode.ext_cm_Startup Then OnStartupComplete(custom)
    End Sub

    Public Sub OnStartupComplete(ByRef custom As Array) Implements IDTExtensibility2.OnStartupComplete
        m_bInOnStartupComplete = True
        Try
            ' A new user's settings.xml is made from the settings read at start; the setters keep it from then on.
            m_oSettings.UpdateSettings()
            m_oMainForm = New frmMain
            ' The window handle receives the device-change messages (USB receivers plugged in or out).
            m_oMainForm.CreateControl()
            Dim hMain As IntPtr = m_oMainForm.Handle

            m_oResponseDevices = New ResponseDevices
            m_oResponseTable = New ResponseTable
            ' A new empty session (as after a reset); Continue Session loads a saved one instead.
            m_oData.CreateSessionDocument(False)

            ' Versions before the ribbon get the command bar; all get the slide right-click items.
            If Val(PPApp.Version) < 12 Then
                m_oToolBarMenus.BuildCommandbar()
                m_oToolBarMenus.BuildRightClickItems()
            Else
                m_oToolBarMenus.BuildRightClickItems2008()
            End If
            m_oToolBarMenus.StartFileWatcher()

            m_oResponseDevices.ListenForUserData()
            m_oPresenterTimer.Enabled = m_oSettings.PresentationSettings.EnablePresentervPad

            ' The automatic update check runs once, a little after start.
            m_oUpdatesTimer = New Timer
            m_oUpdatesTimer.Interval = 10000
            m_bFirstUpdateCheck = m_oSettings.PresentationSettings.CheckForUpdates
            If m_bFirstUpdateCheck Then m_oUpdatesTimer.Start()
        Catch ex As Exception
            TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            m_bInOnStartupComplete = False
        End Try
    End Sub

    Public Sub OnAddInsUpdate(ByRef custom As Array) Implements IDTExtensibility2.OnAddInsUpdate
    End Sub

    Public Sub OnBeginShutdown(ByRef custom As Array) Implements IDTExtensibility2.OnBeginShutdown
        m_bInOnBeginShutdown = True
        Try
            ' Offers to save the session's responses and empties the current-session folder.
            CheckForSaveSession(True)
            If m_oUpdatesTimer IsNot Nothing Then m_oUpdatesTimer.Stop()
            m_oPresenterTimer.Enabled = False
            If m_oFWatcher IsNot Nothing Then m_oFWatcher.EnableRaisingEvents = False
            If m_oResponseDevices IsNot Nothing Then m_oResponseDevices.m_oGarmeNex.EndPolling() : m_oResponseDevices.oIPadPresHost.Shutdown()
            If Val(PPApp.Version) < 12 Then
                m_oToolBarMenus.DeleteCommandbar()
            Else
                m_oToolBarMenus.DeleteRightClickItems2008()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub OnDisconnection(ByVal RemoveMode As ext_DisconnectMode, ByRef custom As Array) Implements IDTExtensibility2.OnDisconnection
        If Not m_bInOnBeginShutdown Then OnBeginShutdown(custom)
        If m_oMainForm IsNot Nothing Then m_oMainForm.Dispose()
        CleanUp()
        PPApp = Nothing
    End Sub

#End Region

#Region "Ribbon and task panes"

    Public Function GetCustomUI(ByVal RibbonID As String) As String Implements IRibbonExtensibility.GetCustomUI
        Return CreateLanguageXML()
    End Function

    ''' <summary>The ribbon's onLoad: the ribbon object is kept to invalidate controls later.</summary>
    Public Sub OnLoad(ByVal ribbonUI As IRibbonUI)
        TPRibbon = ribbonUI
    End Sub

    Public Sub CTPFactoryAvailable(ByVal CTPFactoryInst As ICTPFactory) Implements ICustomTaskPaneConsumer.CTPFactoryAvailable
        m_oCTPFactoryInst = CTPFactoryInst
    End Sub

    ''' <summary>An image of My.Resources by its file name ("3DPieSlide.png" is the resource _3DPieSlide).</summary>
    Private Function GetResourceBitmap(ByVal sFileName As String) As Bitmap
        Dim sName As String = System.IO.Path.GetFileNameWithoutExtension(sFileName).Replace(" ", "_").Replace("-", "_")
        If Char.IsDigit(sName(0)) Then sName = "_" & sName
        Return CType(My.Resources.ResourceManager.GetObject(sName, My.Resources.Culture), Bitmap)
    End Function

#End Region

End Class
End Namespace
