Namespace TurningPoint
Partial Class frmSessionMgmt
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblCurScheme2 As System.Windows.Forms.Label

    Private AlphaChars As String = "ABCDEFGHIJ"
    Private m_oMergedQuestionDeviceIDLists As New List(Of List(Of String))
    Private m_bInitialized As Boolean = False
    Private m_lGPlist(32, 1) As Long

    Public Sub New(ByVal ButtonVal As Byte, Optional ByVal ReportsPath As String = "", Optional ByVal HasSessionData As Boolean = False)
        m_bInitialized = False
        TPSessionManagementOther.m_bDataLoaded = False
        TPSessionManagementOther.m_tResponses.Init()
        m_sCustomSaveLoc = ControlModule.m_oSettings.PresentationSettings.TPSavePath & "\TurningPoint"
        If Not System.IO.Directory.Exists(m_sCustomSaveLoc & "\Sessions") Then
            m_sCustomSaveLoc = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\TurningPoint"
        End If
        m_ButtonVal = ButtonVal
        m_ReportsExePath = ReportsPath
        m_HasSessionData = HasSessionData
        InitializeComponent()
        RealignButtons()
        Language.RTLAlignForm(Me)
        m_bInitialized = True
        Dim tTips As New System.Windows.Forms.ToolTip
        tTips.SetToolTip(BtnClearBkUpSession, CStr(ControlModule.DISPLAYTEXT("BtnClearBkUpSessionTTip")))
        tTips.SetToolTip(optSessions, CStr(ControlModule.DISPLAYTEXT("optSessionsTTip")))
        tTips.SetToolTip(optBackup, CStr(ControlModule.DISPLAYTEXT("optBackupTTip")))
    End Sub

    Private Sub RealignButtons()
        BtnExtractPPP.Top = BtnExtractSessionXML.Top
        BtnExtractPPP.Left = BtnExtractSessionXML.Left
        BtnExportSessionData.Top = BtnExtractSessionXML.Top
        BtnExportSessionData.Left = BtnExtractSessionXML.Left
        BtnMerge.Top = BtnExtractSessionXML.Top
        BtnMerge.Left = BtnExtractSessionXML.Left
        BtnExtractPartList.Top = BtnExtractSessionXML.Top
        BtnExtractPartList.Left = BtnExtractSessionXML.Left
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents pnlSessions As System.Windows.Forms.Panel
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents pnlSendSessionFiles As System.Windows.Forms.Panel
    Friend WithEvents pnlExportStep1 As System.Windows.Forms.Panel
    Friend WithEvents pnlExportStep2 As System.Windows.Forms.Panel
    Friend WithEvents pnlResults As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents pnlScore As System.Windows.Forms.Panel
End Class
End Namespace
