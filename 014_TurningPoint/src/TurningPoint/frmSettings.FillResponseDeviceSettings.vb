' Rebuilds the response-device settings list view on each call. It clears every item and group,
' recreates the groups, and adds one row per setting; each row gets a localized caption, a group,
' a tag string, a Name and a value column filled by GetSettingValue. Before listing receivers, it
' reorders the shared receiver lists in m_oResponseDevices.m_oRDSettings in place, moving empty
' serial slots to the end and keeping RecvChannel, RecvType and RecvVersion aligned with them.
' Calling it therefore changes stored state as well as the display. The advanced flag decides
' whether empty receiver slots after the first are listed and whether the Force Channel Change,
' vPad and RemotePoll Monitor rows are added.
#Region "Imports"
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports System.Linq
Imports System.Threading
Imports System.Math
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data.OleDb
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop
Imports System.ComponentModel.Design
#End Region

Namespace TurningPoint
Partial Public Class frmSettings
    Inherits System.Windows.Forms.Form

#Region "Properties"


#End Region

#Region "Functions"

    ''' <summary>
    ''' With advanced True, every receiver slot from 1 to 10 gets a row even when empty. With False,
    ''' only filled slots and slot 1 are listed.
    ''' </summary>
    Public Sub FillResponseDeviceSettings(ByVal advanced As Boolean)
        Dim strDescription As String
        Dim ilvi As ListViewItem
        Dim intRD As Integer
        ' Acts as "add a row for this slot". It is False only for an empty slot other than slot 1
        ' when advanced is False.
        Dim blnEmptyAllowed As Boolean = True
        Dim intTab As Integer = 41

        ' Suspends repainting while the list is rebuilt; paired with EndUpdate at the end of the
        ' method.
        SettingsView.BeginUpdate()
        ' Items are cleared before groups and both are rebuilt from scratch, so repeated calls do
        ' not duplicate rows or groups. The group keys must be added again before any item looks
        ' them up with Groups(key).
        SettingsView.Items.Clear()
        SettingsView.Groups.Clear()

        ' Only the separator depends on the language: Russian captions read "ResponseCard -
        ' <text>", others "ResponseCard <text>".
        If m_eLangSelection = LangSelection.Russian Then
            SettingsView.Groups.Add("lvgChannels", "ResponseCard - " & DISPLAYTEXT.Item("Settings-Channels"))
            SettingsView.Groups.Add("lvgMisc", "ResponseCard - " & DISPLAYTEXT.Item("Settings-Misc"))
        Else
            SettingsView.Groups.Add("lvgChannels", "ResponseCard " & DISPLAYTEXT.Item("Settings-Channels"))
            SettingsView.Groups.Add("lvgMisc", "ResponseCard " & DISPLAYTEXT.Item("Settings-Misc"))
        End If
        SettingsView.Groups.Add("lvgSerialNumbers", "Receiver Serial Numbers")

        ' The reorder is skipped when there are no receivers. It indexes RecvChannel, RecvType and
        ' RecvVersion with RecvSerial's indices, so those lists must be at least as long as
        ' RecvSerial.
        If m_oResponseDevices.m_oRDSettings.RecvSerial.Count > 0 Then
            ' sort the array so that the empty slots are at the bottom
            Dim intOuterIndex As Integer
            Dim intinnerIndex As Integer = 0
            Dim strTemp As String

            ' Walks from the last slot to the first and moves each Nothing serial to the end by
            ' adjacent swaps, so filled slots keep their relative order. Example [A, Nothing, B]:
            ' slot 3 holds B and is skipped; slot 2 is Nothing, so the inner loop runs once,
            ' swapping indices 1 and 2 to give [A, B, Nothing]; slot 1 holds A and is skipped.
            For intOuterIndex = m_oResponseDevices.m_oRDSettings.RecvSerial.Count To 1 Step -1
                If m_oResponseDevices.m_oRDSettings.RecvSerial(intOuterIndex - 1) Is Nothing Then
                    strTemp = m_oResponseDevices.m_oRDSettings.RecvChannel(intOuterIndex - 1)
                    ' Swaps index i with i + 1 from the empty slot up to Count - 2. When the empty
                    ' slot is already last, this range is empty and nothing moves.
                    For intinnerIndex = intOuterIndex - 1 To m_oResponseDevices.m_oRDSettings.RecvSerial.Count - 2
                        ' Serial, channel, type and version are swapped in the same step, so each
                        ' index still describes a single receiver after the move.
                        strTemp = m_oResponseDevices.m_oRDSettings.RecvSerial(intinnerIndex)
                        m_oResponseDevices.m_oRDSettings.RecvSerial(intinnerIndex) = m_oResponseDevices.m_oRDSettings.RecvSerial(intinnerIndex + 1)
                        m_oResponseDevices.m_oRDSettings.RecvSerial(intinnerIndex + 1) = strTemp
                        strTemp = m_oResponseDevices.m_oRDSettings.RecvChannel(intinnerIndex)
                        m_oResponseDevices.m_oRDSettings.RecvChannel(intinnerIndex) = m_oResponseDevices.m_oRDSettings.RecvChannel(intinnerIndex + 1)
                        ' A channel of "NA" is not carried down. The lower slot takes
                        ' m_oGarmeNex.Channel at the upper index instead, so m_oGarmeNex.Channel
                        ' must be indexable up to Count - 2.
                        If strTemp = "NA" Then
                            m_oResponseDevices.m_oRDSettings.RecvChannel(intinnerIndex + 1) = m_oResponseDevices.m_oGarmeNex.Channel(intinnerIndex)
                        Else
                            m_oResponseDevices.m_oRDSettings.RecvChannel(intinnerIndex + 1) = strTemp
                        End If
                        strTemp = m_oResponseDevices.m_oRDSettings.RecvType(intinnerIndex)
                        m_oResponseDevices.m_oRDSettings.RecvType(intinnerIndex) = m_oResponseDevices.m_oRDSettings.RecvType(intinnerIndex + 1)
                        m_oResponseDevices.m_oRDSettings.RecvType(intinnerIndex + 1) = strTemp
                        strTemp = m_oResponseDevices.m_oRDSettings.RecvVersion(intinnerIndex)
                        m_oResponseDevices.m_oRDSettings.RecvVersion(intinnerIndex) = m_oResponseDevices.m_oRDSettings.RecvVersion(intinnerIndex + 1)
                        m_oResponseDevices.m_oRDSettings.RecvVersion(intinnerIndex + 1) = strTemp
                    Next
                End If
            Next
        End If
        blnEmptyAllowed = True
        ' Only the first ten slots are ever listed, whatever RecvSerial's count. After the
        ' reorder, filled slots come first, so the normal view shows the receivers in a run
        ' starting at slot 1.
        For intRD = 1 To 10

            ' Reset for every slot; without it, one skipped slot would suppress the rows of every
            ' later slot.
            blnEmptyAllowed = True

            '---------------
            '---CHANNELS----
            '---------------
            If m_oResponseDevices.m_oRDSettings.RecvSerial.Count >= intRD AndAlso m_oResponseDevices.m_oRDSettings.RecvSerial(intRD - 1) IsNot Nothing Then
                ' The version suffix is left off when the version is "n/a". For serial 12345 and
                ' version 2.1, the caption is the Setup-Receiver text followed by "12345 (v 2.1)";
                ' with "n/a" it ends at "12345".
                If m_oResponseDevices.m_oRDSettings.RecvVersion(intRD - 1) = "n/a" Then
                    strDescription = DISPLAYTEXT("Setup-Receiver") & " " & m_oResponseDevices.m_oRDSettings.RecvSerial(intRD - 1)

                Else
                    strDescription = DISPLAYTEXT("Setup-Receiver") & " " & m_oResponseDevices.m_oRDSettings.RecvSerial(intRD - 1) & " (v " & m_oResponseDevices.m_oRDSettings.RecvVersion(intRD - 1) & ")"
                End If
                ilvi = New ListViewItem(strDescription)
            ElseIf advanced OrElse intRD = 1 Then
                ' Slot 1 is listed as an empty row when it has no receiver, and in advanced mode
                ' so is every empty slot up to 10. The constructor text is replaced by the
                ' localized caption on the next line.
                ilvi = New ListViewItem("Empty")
                ilvi.Text = DISPLAYTEXT("Settings-Empty")
            Else
                ' No row for this slot. ilvi still refers to the previous slot's item, so the
                ' guard below is what keeps that item from being changed and added again.
                blnEmptyAllowed = False
            End If
            If blnEmptyAllowed Then
                ilvi.Group = SettingsView.Groups("lvgChannels")
                ilvi.Tag = "combo"
                ' Names run "Receiver1" to "Receiver10" and are passed to GetSettingValue, so the
                ' value shown belongs to the slot number, not to the receiver's serial that was
                ' moved into it.
                ilvi.Name = "Receiver" & CStr(intRD)


                ' The second column is filled from GetSettingValue with the row's Name and
                ' SettingTypes.PresentationSettings. Every row in this method gets its value the
                ' same way.
                ilvi.SubItems.Add(GetSettingValue(ilvi.Name, False, "", False, SettingTypes.PresentationSettings, False))

                ' Slot 1 is always black. Slots numbered above m_oGarmeNex.Count turn IndianRed,
                ' and the slots in between keep the list's default colour.
                If intRD = 1 Then
                    ilvi.ForeColor = Color.Black
                ElseIf intRD > m_oResponseDevices.m_oGarmeNex.Count Then
                    ilvi.ForeColor = Color.IndianRed
                End If

                ilvi.ToolTipText = DISPLAYTEXT.Item("RecvChannel")

                SettingsView.Items.Add(ilvi)
                intTab += 2
            End If


        Next

        ' Rows added only in advanced mode are drawn in IndianRed.
        If advanced Then
            '-----------------------------
            '---Force Channel Selection---
            '-----------------------------
            ilvi = New ListViewItem("Force Channel Change")
            ilvi.Text = DISPLAYTEXT.Item("Settings-ForceChannelChange")
            ilvi.Group = SettingsView.Groups("lvgMisc")
            ilvi.Tag = "combo"
            ilvi.Name = "Force Channel Change"
            ilvi.ForeColor = Color.IndianRed
            ilvi.ToolTipText = DISPLAYTEXT.Item("ForceChannelChangeDes")
            ilvi.SubItems.Add(GetSettingValue(ilvi.Name, False, "", False, SettingTypes.PresentationSettings, False))
            SettingsView.Items.Add(ilvi)

        End If

        ''----------------------------
        ''---Expected Devices------ QP PRO!!!!
        ''----------------------------
        ilvi = New ListViewItem("Expected Devices")
        ' Expected Devices, Enforce Participant List and Invalid Response Notification go into the
        ' Misc group in both modes. The text given to the constructor is replaced by the localized
        ' caption, and Name is what GetSettingValue receives.
        ilvi.Text = DISPLAYTEXT.Item("ExpectedDevices")
        ilvi.Group = SettingsView.Groups("lvgMisc")
        ilvi.Tag = "text"
        ilvi.Name = "Expected Devices"
        ilvi.ToolTipText = DISPLAYTEXT.Item("ExpectedDevicesDes")
        ilvi.SubItems.Add(GetSettingValue(ilvi.Name, False, "", False, SettingTypes.PresentationSettings, False))
        SettingsView.Items.Add(ilvi)

        '-----------------------------
        '---Enforce Participant List-
        '-----------------------------
        ilvi = New ListViewItem("Enforce Participant List")
        ilvi.Text = DISPLAYTEXT.Item("EnforcePartList")
        ilvi.Group = SettingsView.Groups("lvgMisc")
        ilvi.Tag = "combo"
        ilvi.Name = "Enforce Participant List"
        ilvi.ToolTipText = DISPLAYTEXT.Item("EnforcePartListDes")
        ilvi.SubItems.Add(GetSettingValue(ilvi.Name, False, "", False, SettingTypes.PresentationSettings, False))
        SettingsView.Items.Add(ilvi)

        '-------------------------------
        '---Invalid Response Notification
        '-------------------------------
        ilvi = New ListViewItem("Invalid Response Notification")
        ilvi.Text = DISPLAYTEXT.Item("InvalidResponseNotification")
        ilvi.Group = SettingsView.Groups("lvgMisc")
        ilvi.Tag = "combo"
        ilvi.Name = "Invalid Response Notification"
        ilvi.ToolTipText = DISPLAYTEXT.Item("InvalidResponseNotificationDes")
        ilvi.SubItems.Add(GetSettingValue(ilvi.Name, False, "", False, SettingTypes.PresentationSettings, False))
        SettingsView.Items.Add(ilvi)


        ' These groups are created after the receiver and Misc rows have been added. Every row
        ' from here on refers to one of these keys.
        SettingsView.Groups.Add("lvgPresenterCard", "PresenterCard")
        ' "{1}" in the localized YourIPAddress text is replaced with LocalHostIP, so three group
        ' headers show the local address after the product name.
        SettingsView.Groups.Add("lvgiPhonePresenter", "PresenterWare     " & DISPLAYTEXT.Item("YourIPAddress").ToString.Replace("{1}", m_oResponseDevices.LocalHostIP))
        SettingsView.Groups.Add("lvgvPad", "RemotePoll     " & DISPLAYTEXT.Item("YourIPAddress").ToString.Replace("{1}", m_oResponseDevices.LocalHostIP))
        SettingsView.Groups.Add("lvgRemotePollMonitor", "RemotePoll Monitor     " & DISPLAYTEXT.Item("YourIPAddress").ToString.Replace("{1}", m_oResponseDevices.LocalHostIP))
        SettingsView.Groups.Add("lvgWebPad", DISPLAYTEXT.Item("ResponseWareGroupName"))

        If advanced Then
            '--------------------------
            '---Enable vPad
            '--------------------------
            ilvi = New ListViewItem("Enable vPad")
            ilvi.Text = DISPLAYTEXT.Item("Settings-EnablevPad")
            ilvi.Group = SettingsView.Groups("lvgvPad")
            ilvi.Tag = "combo"
            ilvi.Name = "Enable vPad"
            ilvi.ToolTipText = DISPLAYTEXT.Item("vPadEnabled")
            ilvi.ForeColor = Color.IndianRed
            ilvi.SubItems.Add(GetSettingValue(ilvi.Name, False, "", False, SettingTypes.PresentationSettings, False))
            SettingsView.Items.Add(ilvi)


            '---------------------
            '---PORT NUMBER------
            '---------------------
            ilvi = New ListViewItem("Port Number")
            ilvi.Text = DISPLAYTEXT.Item("Settings-PortNum")
            ilvi.Group = SettingsView.Groups("lvgvPad")
            ilvi.Tag = "text"
            ' Caption and Name differ here: the caption is the localized Settings-PortNum text,
            ' while GetSettingValue is asked for "vPad Port Number".
            ilvi.Name = "vPad Port Number"
            ilvi.ToolTipText = DISPLAYTEXT.Item("vPadPortNumber")
            ilvi.ForeColor = Color.IndianRed
            ilvi.SubItems.Add(GetSettingValue(ilvi.Name, False, "", False, SettingTypes.PresentationSettings, False))
            SettingsView.Items.Add(ilvi)

        End If

        '---------------------------
        '---Always Show Login Info --- QP PRO!!
        '---------------------------
        ilvi = New ListViewItem("Always Show Login Info")
        ilvi.Text = DISPLAYTEXT.Item("Settings-AlwaysShowLoginInfo")
        ' Always Show Login Info is the only row put into the group headed by the localized
        ' ResponseWareGroupName text, and it is added in both modes.
        ilvi.Group = SettingsView.Groups("lvgWebPad")
        ilvi.Tag = "combo"
        ilvi.Name = "Always Show Login Info"
        ilvi.ToolTipText = DISPLAYTEXT.Item("AlwaysShowLoginInfo")

        ilvi.SubItems.Add(GetSettingValue(ilvi.Name, False, "", False, SettingTypes.PresentationSettings, False))
        SettingsView.Items.Add(ilvi)


        '--------------------------
        '---Enable iPhone/iPad Presenter
        '--------------------------
        ilvi = New ListViewItem("Enable iPhone Presenter")
        ilvi.Text = DISPLAYTEXT.Item("EnableiPadPresenter")
        ilvi.Group = SettingsView.Groups("lvgiPhonePresenter")
        ilvi.Tag = "combo"
        ilvi.Name = "Enable iPhone Presenter"
        ilvi.ToolTipText = DISPLAYTEXT.Item("EnableiPadPresenterDesc")
        ilvi.SubItems.Add(GetSettingValue(ilvi.Name, False, "", False, SettingTypes.PresentationSettings, False))
        SettingsView.Items.Add(ilvi)


        ' AndAlso keeps BonjourInstalled from being read when oIPadPresHost is Nothing. With
        ' Bonjour available, the port and name rows are tagged "text". Otherwise the same two rows
        ' are added with the "readonlytext" tag, and the name row takes its tooltip from
        ' BonjourNotInstalledDesc.
        If Not m_oResponseDevices.oIPadPresHost Is Nothing AndAlso m_oResponseDevices.oIPadPresHost.BonjourInstalled Then
            '---------------------
            '---PORT NUMBER------
            '---------------------
            ilvi = New ListViewItem("iPhone Presenter Port")
            ilvi.Text = DISPLAYTEXT.Item("IpadPresenterPort")
            ilvi.Group = SettingsView.Groups("lvgiPhonePresenter")
            ilvi.Tag = "text"
            ilvi.Name = "iPhone Presenter Port"
            ilvi.ToolTipText = DISPLAYTEXT.Item("IpadPresenterPortDesc")
            ilvi.SubItems.Add(GetSettingValue(ilvi.Name, False, "", False, SettingTypes.PresentationSettings, False))
            SettingsView.Items.Add(ilvi)

            '---------------------
            '---Bonjour Name------
            '---------------------
            ilvi = New ListViewItem("Bonjour Name")
            ilvi.Text = DISPLAYTEXT.Item("BonjourName")
            ilvi.Group = SettingsView.Groups("lvgiPhonePresenter")
            ilvi.Tag = "text"
            ilvi.Name = "Bonjour Name"
            ilvi.ToolTipText = DISPLAYTEXT.Item("BonjourNameDesc")
            ilvi.SubItems.Add(GetSettingValue(ilvi.Name, False, "", False, SettingTypes.PresentationSettings, False))
            SettingsView.Items.Add(ilvi)
        Else
            '---------------------
            '---PORT NUMBER------
            '---------------------
            ilvi = New ListViewItem("iPhone Presenter Port")
            ilvi.Text = DISPLAYTEXT.Item("IpadPresenterPort")
            ilvi.Group = SettingsView.Groups("lvgiPhonePresenter")
            ' Same Name as the editable port row, so GetSettingValue returns the same stored value
            ' whichever branch runs.
            ilvi.Tag = "readonlytext"
            ilvi.Name = "iPhone Presenter Port"
            ilvi.ToolTipText = DISPLAYTEXT.Item("IpadPresenterPortDesc")
            ilvi.SubItems.Add(GetSettingValue(ilvi.Name, False, "", False, SettingTypes.PresentationSettings, False))
            SettingsView.Items.Add(ilvi)

            '---------------------
            '---Bonjour Name------
            '---------------------
            ilvi = New ListViewItem("Bonjour Name")
            ilvi.Text = DISPLAYTEXT.Item("BonjourName")
            ilvi.Group = SettingsView.Groups("lvgiPhonePresenter")
            ilvi.Tag = "readonlytext"
            ilvi.Name = "Bonjour Name"
            ilvi.ToolTipText = DISPLAYTEXT.Item("BonjourNotInstalledDesc")
            ilvi.SubItems.Add(GetSettingValue(ilvi.Name, False, "", False, SettingTypes.PresentationSettings, False))
            SettingsView.Items.Add(ilvi)

        End If

        ' The RemotePoll Monitor enable and port rows exist only in advanced mode and are both
        ' drawn in IndianRed.
        If advanced Then
            '--------------------------
            '---Enable RP Monitor
            '--------------------------
            ilvi = New ListViewItem("Enable RemotePoll Monitor")
            ilvi.Text = DISPLAYTEXT.Item("EnableRPMonitor")
            ilvi.Group = SettingsView.Groups("lvgRemotePollMonitor")
            ilvi.Tag = "combo"
            ilvi.Name = "Enable RemotePoll Monitor"
            ilvi.ToolTipText = DISPLAYTEXT.Item("EnableRPMonitorDesc")
            ilvi.ForeColor = Color.IndianRed
            ilvi.SubItems.Add(GetSettingValue(ilvi.Name, False, "", False, SettingTypes.PresentationSettings, False))
            SettingsView.Items.Add(ilvi)


            '---------------------
            '---PORT NUMBER------
            '---------------------
            ilvi = New ListViewItem("RemotePoll Monitor Port")
            ilvi.Text = DISPLAYTEXT.Item("RPMonitorPort")
            ilvi.Group = SettingsView.Groups("lvgRemotePollMonitor")
            ilvi.Tag = "text"
            ilvi.Name = "RemotePoll Monitor Port"
            ilvi.ToolTipText = DISPLAYTEXT.Item("RPMonitorPortDesc")
            ilvi.ForeColor = Color.IndianRed
            ilvi.SubItems.Add(GetSettingValue(ilvi.Name, False, "", False, SettingTypes.PresentationSettings, False))
            SettingsView.Items.Add(ilvi)


        End If

        '------------------------------
        '---PresenterCard-PresenterCard
        '-----------------------------
        ilvi = New ListViewItem("PresenterCard")
        ilvi.Text = DISPLAYTEXT.Item("PCCard-ID")
        ilvi.Group = SettingsView.Groups("lvgPresenterCard")
        ' The PresenterCard ID row is the only one tagged "deviceidselect"; the three custom key
        ' rows below it use "combo".
        ilvi.Tag = "deviceidselect"
        ilvi.Name = "PresenterCard"
        ilvi.ToolTipText = DISPLAYTEXT.Item("PCCard-IDDesc")
        ilvi.SubItems.Add(GetSettingValue(ilvi.Name, False, "", False, SettingTypes.PresentationSettings, False))
        SettingsView.Items.Add(ilvi)


        '---------------------------------
        '---PresenterCard	-	CustomKey1
        '---------------------------------
        ilvi = New ListViewItem("PresenterCard CustomKey1")
        ilvi.Text = DISPLAYTEXT.Item("PCCard-CustomKey1")
        ilvi.Group = SettingsView.Groups("lvgPresenterCard")
        ilvi.Tag = "combo"
        ilvi.Name = "PresenterCard CustomKey1"
        ilvi.ToolTipText = DISPLAYTEXT.Item("PCCard-CustomKey1Desc")
        ilvi.SubItems.Add(GetSettingValue(ilvi.Name, False, "", False, SettingTypes.PresentationSettings, False))
        SettingsView.Items.Add(ilvi)


        '---------------------------------
        '---PresenterCard	-	CustomKey2
        '---------------------------------
        ilvi = New ListViewItem("PresenterCard CustomKey2")
        ilvi.Text = DISPLAYTEXT.Item("PCCard-CustomKey2")
        ilvi.Group = SettingsView.Groups("lvgPresenterCard")
        ilvi.Tag = "combo"
        ilvi.Name = "PresenterCard CustomKey2"
        ilvi.ToolTipText = DISPLAYTEXT.Item("PCCard-CustomKey2Desc")
        ilvi.SubItems.Add(GetSettingValue(ilvi.Name, False, "", False, SettingTypes.PresentationSettings, False))
        SettingsView.Items.Add(ilvi)


        '---------------------------------
        '---PresenterCard	-  CustomKey3
        '---------------------------------
        ilvi = New ListViewItem("PresenterCard CustomKey3")
        ilvi.Text = DISPLAYTEXT.Item("PCCard-CustomKey3")
        ilvi.Group = SettingsView.Groups("lvgPresenterCard")
        ilvi.Tag = "combo"
        ilvi.Name = "PresenterCard CustomKey3"
        ilvi.ToolTipText = DISPLAYTEXT.Item("PCCard-CustomKey3Desc")
        ilvi.SubItems.Add(GetSettingValue(ilvi.Name, False, "", False, SettingTypes.PresentationSettings, False))
        SettingsView.Items.Add(ilvi)


        ' Resumes painting, so the rebuilt list is drawn once rather than after every added row.
        SettingsView.EndUpdate()
        ' Processes pending window messages so the repaint happens before the method returns.
        ' Other queued event handlers can also run at this point.
        Application.DoEvents()
    End Sub

#End Region
End Class
End Namespace
