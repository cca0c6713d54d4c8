Imports System.Windows.Forms

Namespace TurningPoint
Public Class frmPCardSync

    Public Shared ReadOnly Property ActiveSync() As frmPCardSync
        Get
            Return p_oActiveSync
        End Get
    End Property

    Public ReadOnly Property DeviceID() As String
        Get
            Return p_sDeviceID
        End Get
    End Property

    Private Shared p_oActiveSync As frmPCardSync = Nothing
    Private p_sDeviceID As String = ""

    ''' <summary>
    ''' sets the device id to sync with
    ''' </summary>
    ''' <param name="sDeviceID"></param>
    ''' <remarks></remarks>
    Public Sub SetDevice(ByVal sDeviceID As String)
        p_sDeviceID = sDeviceID
        Me.lblDevice.Text = DISPLAYTEXT("PCard-DetectedDevice").ToString().Replace("{1}", p_sDeviceID)
        ' Sync stays disabled until a device ID has arrived.
        Me.OK_Button.Enabled = True
    End Sub

    ''' <summary>
    ''' click button to sync
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' clears sync device
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ' Clearing also returns OK, so the caller can only tell a clear from a sync because
        ' DeviceID then equals the localized "none" text.
        p_sDeviceID = DISPLAYTEXT("PCCard-None")
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' cancel out of form
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Only the most recently constructed dialog is reachable through ActiveSync; a second
        ' instance replaces the first.
        p_oActiveSync = Me


        ' Add any initialization after the InitializeComponent() call.
        Me.OK_Button.Enabled = False
        ' Starts as the same "none" text that Clear sets, so a sync with no device pressed is
        ' indistinguishable from a clear.
        p_sDeviceID = DISPLAYTEXT("PCCard-None")

        Language.RTLAlignForm(Me)
        SetFormText()
    End Sub

    ''' <summary>
    ''' sets text on form
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetFormText()
        Me.lblChannel.Text = DISPLAYTEXT("Settings-Channels-Colon-Param").ToString().Replace("{1}", m_oResponseDevices.GetRFChannels())
        ' The "{1}" placeholder stays blank until SetDevice supplies an ID.
        Me.lblDevice.Text = DISPLAYTEXT("PCard-DetectedDevice").ToString().Replace("{1}", "")
        Me.lblDescription.Text = DISPLAYTEXT("PCard-Directions")
        Me.btnClear.Text = DISPLAYTEXT("PCard-ClearSync")
        Me.OK_Button.Text = DISPLAYTEXT("PCard-Sync")
        Me.Text = DISPLAYTEXT("PCard-SyncTitle")
    End Sub

    Private Sub frmPCardSync_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Reset here so ActiveSync never hands out a closed form.
        p_oActiveSync = Nothing
    End Sub
End Class
End Namespace
