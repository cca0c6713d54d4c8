' Loads and saves response-device settings as a flat XML file, exposes poll state through
' properties, and answers a few queries about connected devices and their responses. GetRDSettings
' fills the shared m_oRDSettings structure, either with fixed defaults or from the per-user file,
' falling back to the common file. UpdateRDSettings writes the same element names back, always to
' the per-user path, so a saved file shadows the common one on the next load. The host name, IP
' and port properties prefer the live m_ovPadHost over stored fields when it exists. GetRFChannels
' ends polling on m_oGarmeNex before reading channels and calls ListenForUserData afterwards.
Imports System.IO
Imports System.Xml

Namespace TurningPoint
Partial Public Class ResponseDevices
#Region " ----  General Settings Variables"
	''' <summary>
	''' Shared settings structure: GetRDSettings fills it, UpdateRDSettings serialises it, and other
	''' code reads it directly because it is a public field.
	''' </summary>
	Public m_oRDSettings As TurningPoint.ResponseDevices.RDSettings
#End Region

#Region "   Feedback Variables"
	Public WithEvents m_oGarmeNex As PriteRo.PriteRo ' RF Receivers
	Public DeviceData As DeviceList ' All presentation devices (PRV, vPads, etc).
	''' <summary>
	''' NewPollItems returns this list itself rather than a copy, so callers can change its contents
	''' even though the property is read-only.
	''' </summary>
	Private _NewPollItems As List(Of NewPollItem)
#End Region

#Region " --- Poll Settings Variables"
	''' <summary>
	''' These fields back read-only properties such as PollingOpen, Test, Registration,
	''' ResponsesAllowedPerDevice, AllowDuplicates and PollMode, so only code inside the class can
	''' change them.
	''' </summary>
	Private _PollingOpen As Boolean
	Private _Test As Boolean
	Private _PollTest As Boolean
	Private _Registration As Boolean
	Private _UseEnterpriseManager As Boolean
	Private _AllowAllvPads As Boolean
	Private _ResponsesAllowedPerDevice As Integer
	Private _AllowDuplicates As Boolean
	Private _LowAnswerNumber As Integer
	Private _HighAnswerNumber As Integer
	Private _ZeroBased As Boolean
	Private _PollMode As PollingMode
	Private _PollingStartTime As Long
	Private _PollingEndTime As Long
	''' <summary>
	''' While this is set, its own host name, address and port take precedence over the stored
	''' _LocalHost* values in the matching property getters.
	''' </summary>
	Public WithEvents m_ovPadHost As vPadHostAPI
	''' <summary>
	''' GetRDSettings pushes the port, name and AcceptData into this host only if it already exists
	''' when settings are loaded.
	''' </summary>
	Public WithEvents oIPadPresHost As iPhonePresenter
	Private _LocalHostName As String
	Private _LocalHostIP As String
	Private _LocalHostPort As Long
	Private _PresenterID As String
#End Region

#Region " --- Presenter Settings Variables"

#End Region

#Region " --- General Settings Methods"

	''' <summary>
	''' Decrypts the webpadpassword element on load and encrypts it on save, so a load only recovers
	''' a password written by a save that used an equivalent instance.
	''' </summary>
	Private DES As DESEncryption
	''' <summary>
	''' Folders probed for responsedevices.xml. The user folder wins when both hold the file, and it
	''' is the only folder UpdateRDSettings writes to.
	''' </summary>
	Private USERAPPDATA As String
	Private COMMONAPPDATA As String
	''' <summary>
	''' GetRDSettings reads settings from an XML file 
	''' under the All Users/User/Application Data/TurningPoint folder
	''' Constant variables, settings, etc. are specified here.
	''' </summary>
	Public Sub GetRDSettings(Optional ByVal DefaultSettings As Boolean = False)
		'Load device information from XML data file.
		Dim DataXML As New Xml.XmlDocument
		' Stays empty when neither folder holds the file. That skips both the default branch and
		' the parsing branch, leaving only what Initialize set.
		Dim XMLFileName As String = ""
		' Records whether an expecteddevices element was seen, so the fallback of 30 is applied
		' only when the file lacks that element.
		Dim ExpectedDevices As Boolean
		Dim SettingsimportCnt As Integer
		Dim SettingsLoad As XmlElement
		Dim ReceiverLoad As XmlElement
		Dim XMLAttr As XmlAttribute
		' Starts as Nothing and grows with ReDim Preserve while a locations element is scanned.
		' The later IsNot Nothing test relies on that starting value.
		Dim aryChannelNumbers() As String

		ExpectedDevices = False

		' Called first, so any setting that neither branch below touches keeps the value
		' Initialize leaves in it.
		m_oRDSettings.Initialize()

		If File.Exists(USERAPPDATA + "\responsedevices.xml") = True Then
			XMLFileName = USERAPPDATA + "\responsedevices.xml"
		ElseIf File.Exists(COMMONAPPDATA + "\responsedevices.xml") = True Then
			XMLFileName = COMMONAPPDATA + "\responsedevices.xml"
		End If

		If XMLFileName <> "" Then
			' DefaultSettings writes fixed values and ignores the file's contents, but it still
			' runs only when a file was found.
			If DefaultSettings = True Then
				m_oRDSettings.HostCompNameIP = "NA"
				m_oRDSettings.PortNumber = "1001"

				m_oRDSettings.ForceChannelChange = False

				' The ten receiver slots get channels five apart starting at 21: slot 0 gets 21,
				' slot 1 gets 26, and slot 9 gets 21 + 45 = 66.
				For SettingsimportCnt = 0 To 9
					m_oRDSettings.RecvChannel(SettingsimportCnt) = (21 + (5 * SettingsimportCnt)).ToString
					m_oRDSettings.RecvSerial(SettingsimportCnt) = ""
				Next

				m_oRDSettings.RPMonitorEnabled = False
				' The port defaults here match the fallbacks the parser uses when a stored port
				' falls outside 1025 to 65535.
				m_oRDSettings.RPMonitorPortNum = 2010

				m_oRDSettings.vPadEnabled = False
				m_oRDSettings.vPadPortNum = 1025

				m_oRDSettings.ExpectedDevices = 30
				m_oRDSettings.EnforceParticipantList = False

				m_oRDSettings.WebPadEnabled = False
				m_oRDSettings.WebPadURL = "http://www.webpoll.example"
				m_oRDSettings.WebPadUsername = ""
				m_oRDSettings.WebPadPassword = ""
				m_oRDSettings.WebPadSessionName = ""
				m_oRDSettings.WebPadPassword = ""
				m_oRDSettings.SMTPClient = ""
				m_oRDSettings.InvalidResponseNotification = False
			Else
				Try
					' Clearing the resolver keeps Load from fetching external DTDs or entities
					' that the file references.
					DataXML.XmlResolver = Nothing
					DataXML.Load(XMLFileName)

					' Each direct child of the root is matched by its exact, case-sensitive name.
					' Unknown names are ignored, and when a name repeats, the last occurrence
					' wins. A non-element child, such as an XML comment, fails the cast to
					' XmlElement and ends parsing through the Catch.
					For Each SettingsLoad In DataXML.DocumentElement.ChildNodes
						Select Case SettingsLoad.Name
							Case "forcechannelchange"
								' Boolean settings are assigned straight from the text through VB
								' conversion. Text other than True, False or a number throws
								' InvalidCastException, and the elements after it are not read.
								m_oRDSettings.ForceChannelChange = SettingsLoad.InnerText()
							Case "recv1channel"
								' Empty channel text leaves the slot as it was instead of blanking
								' it.
								If SettingsLoad.InnerText <> "" Then m_oRDSettings.RecvChannel(0) = SettingsLoad.InnerText
							Case "recv2channel"
								If SettingsLoad.InnerText <> "" Then m_oRDSettings.RecvChannel(1) = SettingsLoad.InnerText
							Case "recv3channel"
								If SettingsLoad.InnerText <> "" Then m_oRDSettings.RecvChannel(2) = SettingsLoad.InnerText
							Case "recv4channel"
								If SettingsLoad.InnerText <> "" Then m_oRDSettings.RecvChannel(3) = SettingsLoad.InnerText
							Case "recv5channel"
								If SettingsLoad.InnerText <> "" Then m_oRDSettings.RecvChannel(4) = SettingsLoad.InnerText
							Case "recv6channel"
								If SettingsLoad.InnerText <> "" Then m_oRDSettings.RecvChannel(5) = SettingsLoad.InnerText
							Case "recv7channel"
								If SettingsLoad.InnerText <> "" Then m_oRDSettings.RecvChannel(6) = SettingsLoad.InnerText
							Case "recv8channel"
								If SettingsLoad.InnerText <> "" Then m_oRDSettings.RecvChannel(7) = SettingsLoad.InnerText
							Case "recv9channel"
								If SettingsLoad.InnerText <> "" Then m_oRDSettings.RecvChannel(8) = SettingsLoad.InnerText
							Case "recv10channel"
								If SettingsLoad.InnerText <> "" Then m_oRDSettings.RecvChannel(9) = SettingsLoad.InnerText
							Case "vpadportnum"
								' Val reads the leading number, so "8080abc" gives 8080 and
								' non-numeric text gives 0. The check then resets anything outside
								' 1025 to 65535, including 0, to 1025.
								m_oRDSettings.vPadPortNum = Val(SettingsLoad.InnerText)
								If m_oRDSettings.vPadPortNum = "0" OrElse m_oRDSettings.vPadPortNum = "" OrElse Val(m_oRDSettings.vPadPortNum) < 1025 OrElse Val(m_oRDSettings.vPadPortNum) > 65535 Then
									m_oRDSettings.vPadPortNum = "1025"
								End If
							Case "vpadenabled"
								m_oRDSettings.vPadEnabled = SettingsLoad.InnerText
							Case "rpmonitorportnum"
								' Same range rule as vpadportnum, but with 2010 as the fallback,
								' so 80 or 70000 both become 2010.
								m_oRDSettings.RPMonitorPortNum = Val(SettingsLoad.InnerText)
								If m_oRDSettings.RPMonitorPortNum < 1025 OrElse m_oRDSettings.RPMonitorPortNum > 65535 Then
									m_oRDSettings.RPMonitorPortNum = "2010"
								End If
							Case "rpmonitorenabled"
								m_oRDSettings.RPMonitorEnabled = SettingsLoad.InnerText
							Case "expecteddevices"
								' Non-numeric text gives 0 through Val, and that 0 is kept; the
								' default of 30 applies only when the element is absent.
								m_oRDSettings.ExpectedDevices = Val(SettingsLoad.InnerText)
								ExpectedDevices = True
							Case "enforceparticipantlist"
								m_oRDSettings.EnforceParticipantList = SettingsLoad.InnerText
							Case "securevpad"
								m_oRDSettings.SecurevPad = SettingsLoad.InnerText
							Case "webpadenabled"
								m_oRDSettings.WebPadEnabled = SettingsLoad.InnerText
							Case "alwaysshowlogininfo"
								m_oRDSettings.AlwaysShowLoginInfo = SettingsLoad.InnerText
							Case "webpadusername"
								m_oRDSettings.WebPadUsername = SettingsLoad.InnerText
							Case "webpadpassword"
								' Holds the text that DES.Encrypt produced in UpdateRDSettings, so
								' it is reversed here before being stored.
								m_oRDSettings.WebPadPassword = DES.Decrypt(SettingsLoad.InnerText)
							Case "webpadsessionname"
								m_oRDSettings.WebPadSessionName = SettingsLoad.InnerText
							Case "webpadaccesscode"
								m_oRDSettings.WebPadAccessCode = SettingsLoad.InnerText
							Case "webpadurl"
								' Blank or whitespace-only text is skipped so the current URL
								' stays; any value that is used is trimmed first.
								If Trim(SettingsLoad.InnerText) <> "" Then m_oRDSettings.WebPadURL = Trim(SettingsLoad.InnerText)
							Case "webpadguestaccounttype"
								' Converting a string to an enum with CType goes through its
								' numeric underlying value. The element must therefore hold a
								' number, which is the form UpdateRDSettings writes; a member name
								' would throw.
								m_oRDSettings.GuestAccounts = CType(SettingsLoad.InnerText, GuestAccountType)
							Case "webpadlowbandwidth"
								m_oRDSettings.LowBandwidthMode = SettingsLoad.InnerText
							Case "eventuser"
								m_oRDSettings.EventUser = SettingsLoad.InnerText
							Case "locations"
								' The counter advances for every child, so the nth location child
								' lands at index n-1 whether or not it matches. Example: if the
								' 2nd and 3rd of three children are receivers, the array gets
								' bounds 0 to 2 and RecvChannel(1) and RecvChannel(2) are set.
								SettingsimportCnt = 0
								For Each ReceiverLoad In SettingsLoad
									' GetAttribute returns an empty string for a missing
									' attribute, so children without a matching description are
									' passed over rather than failing.
									If ReceiverLoad.GetAttribute("description").ToString = "ResponseCard(R) RF Receiver" Then
										ReDim Preserve aryChannelNumbers(SettingsimportCnt)
										aryChannelNumbers(SettingsimportCnt) = ReceiverLoad.GetAttribute("channel").ToString
									End If
									SettingsimportCnt += 1
								Next

								' Nothing here means no child matched. Indexes of children that
								' did not match hold Nothing, which VB compares equal to "", so
								' those slots keep their values.
								If aryChannelNumbers IsNot Nothing Then
									For SettingsimportCnt = 0 To UBound(aryChannelNumbers)
										If aryChannelNumbers(SettingsimportCnt) <> "" Then m_oRDSettings.RecvChannel(SettingsimportCnt) = aryChannelNumbers(SettingsimportCnt)
									Next
								End If
							Case "localport"
								' Writes the same field as vpadportnum but without the range
								' check, so whichever of the two elements comes later in the file
								' decides the value.
								m_oRDSettings.vPadPortNum = Val(SettingsLoad.InnerText)

							Case "smtpclient"
								m_oRDSettings.SMTPClient = SettingsLoad.InnerText
							Case "invalidresponsenotification"
								m_oRDSettings.InvalidResponseNotification = SettingsLoad.InnerText
							Case "agreedusers"
								m_oRDSettings.AgreedUsers = SettingsLoad.InnerText
							Case "ipadpresenterport"
								' Out-of-range values, including 0 from non-numeric text, fall
								' back to 6090, and an existing presenter host receives the port
								' immediately.
								m_oRDSettings.iPhonePresenterPort = Val(SettingsLoad.InnerText)
								If m_oRDSettings.iPhonePresenterPort < 1025 OrElse m_oRDSettings.iPhonePresenterPort > 65535 Then
									m_oRDSettings.iPhonePresenterPort = 6090
								End If
								If Not oIPadPresHost Is Nothing Then
									oIPadPresHost.LocalPort = m_oRDSettings.iPhonePresenterPort
								End If
							Case "bonjourname"
								m_oRDSettings.BonjourName = SettingsLoad.InnerText
								If Not oIPadPresHost Is Nothing Then
									oIPadPresHost.BonjourName = SettingsLoad.InnerText
								End If
							Case "enableipadpresenter"
								m_oRDSettings.EnableiPhonePresenter = SettingsLoad.InnerText
							Case "webproxy"
								' Proxy flags come from attributes and the address from the
								' element text. A missing use attribute yields "", which fails the
								' Boolean conversion and ends parsing through the Catch.
								m_oRDSettings.m_ProxyInfo.gUseProxy = CType(SettingsLoad.GetAttribute("use"), Boolean)
								m_oRDSettings.m_ProxyInfo.gAuth = SettingsLoad.GetAttribute("auth")
								m_oRDSettings.m_ProxyInfo.gAutodetect = SettingsLoad.GetAttribute("autodetect")
								m_oRDSettings.m_ProxyInfo.gPort = SettingsLoad.GetAttribute("port")
								m_oRDSettings.m_ProxyInfo.gAddress = SettingsLoad.InnerText

							Case "presentercardid"
								m_oRDSettings.PresenterCardID = SettingsLoad.InnerText

							Case "presentercardcustomkey1"
								m_oRDSettings.CustomKey1 = SettingsLoad.InnerText

							Case "presentercardcustomkey2"
								m_oRDSettings.CustomKey2 = SettingsLoad.InnerText

							Case "presentercardcustomkey3"
								m_oRDSettings.CustomKey3 = SettingsLoad.InnerText

						End Select
					Next
					' Runs only when every element was read without error. After an exception, the
					' host's AcceptData keeps its previous value.
					If Not oIPadPresHost Is Nothing Then
						oIPadPresHost.AcceptData = m_oRDSettings.EnableiPhonePresenter
					End If
				Catch ex As Exception
					' Any failure, from malformed XML to a bad conversion, is shown with the full
					' exception text. Loading stops at that element, and settings already read are
					' kept.
					TPMessageBox(ex.ToString, "TurningPoint", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
				End Try
				'defaults
				If ExpectedDevices = False Then
					' Also applies when a failure stopped parsing before the expecteddevices
					' element was reached.
					m_oRDSettings.ExpectedDevices = 30
				End If

				DataXML = Nothing
				SettingsLoad = Nothing
				ReceiverLoad = Nothing
				XMLAttr = Nothing
			End If
		End If
		DataXML = Nothing
		SettingsLoad = Nothing
		ReceiverLoad = Nothing
		XMLAttr = Nothing
	End Sub

	''' <summary>
	''' Shows the webpad presenter authentication dialog
	''' </summary>
	Public Sub ShowPresenterAuth()

		' A form is created if none exists, then disposed and cleared after the modal dialog
		' closes, so every call shows a fresh instance.
		If m_ofrmAuthenticate Is Nothing Then
			m_ofrmAuthenticate = New frmAuthentication
		End If
		m_ofrmAuthenticate.ShowDialog()
		m_ofrmAuthenticate.Dispose()
		m_ofrmAuthenticate = Nothing

	End Sub

	''' <summary>
	''' UpdateRDSettings writes updated settings to the XML file 
	''' under the All Users/User/Application Data/TurningPoint folder.
	''' </summary>
	Public Sub UpdateRDSettings()
		Dim DataXML As New Xml.XmlDocument
		Dim RootNode As XmlElement
		Dim Settings As XmlElement
		Dim XMLNode As XmlElement

		Dim xmlwriter As Xml.XmlTextWriter
		Dim SettingsCnt As Integer

		DataXML.PreserveWhitespace = False
		RootNode = DataXML.CreateElement("settings")
		DataXML.AppendChild(RootNode)

		DataXML = New Xml.XmlDocument
		DataXML.PreserveWhitespace = False

		' GetRDSettings reads the root's children without checking the root's name, so the child
		' element names below are what the two methods must agree on.
		RootNode = DataXML.CreateElement("settings")
		DataXML.AppendChild(RootNode)
		Settings = DataXML.CreateElement("forcechannelchange")
		Settings.InnerText = m_oRDSettings.ForceChannelChange
		RootNode.AppendChild(Settings)

		' Writes recv1channel through recv10channel from slots 0 to 9, the same name-to-slot
		' mapping that GetRDSettings reads back.
		For SettingsCnt = 0 To 9
			Settings = DataXML.CreateElement("recv" & (SettingsCnt + 1).ToString & "channel")
			Settings.InnerText = m_oRDSettings.RecvChannel(SettingsCnt)
			RootNode.AppendChild(Settings)
		Next

		Settings = DataXML.CreateElement("vpadportnum")
		' Values are written in their string forms. Booleans become True or False, which the
		' loader's conversions accept.
		Settings.InnerText = m_oRDSettings.vPadPortNum
		RootNode.AppendChild(Settings)

		Settings = DataXML.CreateElement("vpadenabled")
		Settings.InnerText = m_oRDSettings.vPadEnabled
		RootNode.AppendChild(Settings)

		Settings = DataXML.CreateElement("rpmonitorportnum")
		Settings.InnerText = m_oRDSettings.RPMonitorPortNum
		RootNode.AppendChild(Settings)

		Settings = DataXML.CreateElement("rpmonitorenabled")
		Settings.InnerText = m_oRDSettings.RPMonitorEnabled
		RootNode.AppendChild(Settings)

		Settings = DataXML.CreateElement("expecteddevices")
		Settings.InnerText = m_oRDSettings.ExpectedDevices
		RootNode.AppendChild(Settings)

		Settings = DataXML.CreateElement("enforceparticipantlist")
		Settings.InnerText = m_oRDSettings.EnforceParticipantList
		RootNode.AppendChild(Settings)

		Settings = DataXML.CreateElement("securevpad")
		Settings.InnerText = m_oRDSettings.SecurevPad
		RootNode.AppendChild(Settings)

		Settings = DataXML.CreateElement("webpadenabled")
		Settings.InnerText = m_oRDSettings.WebPadEnabled
		RootNode.AppendChild(Settings)

		Settings = DataXML.CreateElement("alwaysshowlogininfo")
		Settings.InnerText = m_oRDSettings.AlwaysShowLoginInfo
		RootNode.AppendChild(Settings)

		Settings = DataXML.CreateElement("webpadusername")
		Settings.InnerText = m_oRDSettings.WebPadUsername
		RootNode.AppendChild(Settings)

		Settings = DataXML.CreateElement("webpadpassword")
		' Only the password passes through DES before being written; GetRDSettings reverses it
		' with DES.Decrypt.
		Settings.InnerText = DES.Encrypt(m_oRDSettings.WebPadPassword)
		RootNode.AppendChild(Settings)

		Settings = DataXML.CreateElement("webpadsessionname")
		Settings.InnerText = m_oRDSettings.WebPadSessionName
		RootNode.AppendChild(Settings)

		Settings = DataXML.CreateElement("webpadaccesscode")
		Settings.InnerText = m_oRDSettings.WebPadAccessCode
		RootNode.AppendChild(Settings)

		Settings = DataXML.CreateElement("webpadurl")
		Settings.InnerText = m_oRDSettings.WebPadURL
		RootNode.AppendChild(Settings)

		Settings = DataXML.CreateElement("webpadguestaccounttype")
		' The enum is written as its numeric string, which is the form the loader's CType back to
		' GuestAccountType accepts.
		Settings.InnerText = m_oRDSettings.GuestAccounts
		RootNode.AppendChild(Settings)

		Settings = DataXML.CreateElement("webpadlowbandwidth")
		Settings.InnerText = m_oRDSettings.LowBandwidthMode
		RootNode.AppendChild(Settings)

		Settings = DataXML.CreateElement("eventuser")
		Settings.InnerText = m_oRDSettings.EventUser
		RootNode.AppendChild(Settings)

		Settings = DataXML.CreateElement("smtpclient")
		Settings.InnerText = m_oRDSettings.SMTPClient
		RootNode.AppendChild(Settings)

		Settings = DataXML.CreateElement("invalidresponsenotification")
		Settings.InnerText = m_oRDSettings.InvalidResponseNotification
		RootNode.AppendChild(Settings)

		Settings = DataXML.CreateElement("agreedusers")
		Settings.InnerText = m_oRDSettings.AgreedUsers
		RootNode.AppendChild(Settings)

		Settings = DataXML.CreateElement("ipadpresenterport")
		Settings.InnerText = m_oRDSettings.iPhonePresenterPort
		RootNode.AppendChild(Settings)

		Settings = DataXML.CreateElement("bonjourname")
		Settings.InnerText = m_oRDSettings.BonjourName
		RootNode.AppendChild(Settings)

		Settings = DataXML.CreateElement("enableipadpresenter")
		Settings.InnerText = m_oRDSettings.EnableiPhonePresenter
		RootNode.AppendChild(Settings)

		Settings = DataXML.CreateElement("rpmonitorport")
		Settings.InnerText = m_oRDSettings.iRPMonitorPort
		RootNode.AppendChild(Settings)

		Settings = DataXML.CreateElement("enablerpmonitor")
		Settings.InnerText = m_oRDSettings.EnableRPMonitor
		RootNode.AppendChild(Settings)

		Settings = DataXML.CreateElement("webproxy")
		Settings.InnerText = m_oRDSettings.m_ProxyInfo.gAddress
		' Attribute names match those GetRDSettings reads. use is written as True or False so that
		' the loader's Boolean conversion succeeds.
		Settings.SetAttribute("use", CType(m_oRDSettings.m_ProxyInfo.gUseProxy, String))
		Settings.SetAttribute("autodetect", m_oRDSettings.m_ProxyInfo.gAutodetect)
		Settings.SetAttribute("port", m_oRDSettings.m_ProxyInfo.gPort)
		Settings.SetAttribute("auth", m_oRDSettings.m_ProxyInfo.gAuth)
		RootNode.AppendChild(Settings)

		Settings = DataXML.CreateElement("presentercardid")
		Settings.InnerText = m_oRDSettings.PresenterCardID
		RootNode.AppendChild(Settings)

		Settings = DataXML.CreateElement("presentercardcustomkey1")
		Settings.InnerText = m_oRDSettings.CustomKey1
		RootNode.AppendChild(Settings)

		Settings = DataXML.CreateElement("presentercardcustomkey2")
		Settings.InnerText = m_oRDSettings.CustomKey2
		RootNode.AppendChild(Settings)

		Settings = DataXML.CreateElement("presentercardcustomkey3")
		Settings.InnerText = m_oRDSettings.CustomKey3
		RootNode.AppendChild(Settings)

		' Always overwrites the per-user file. With the encoding set to Nothing, XmlTextWriter
		' writes UTF-8.
		xmlwriter = New Xml.XmlTextWriter(USERAPPDATA + "\responsedevices.xml", Nothing)
		' No indentation is added, which is fine because the loader does not depend on whitespace
		' or layout.
		xmlwriter.Formatting = Xml.Formatting.None
		DataXML.Save(xmlwriter)
		xmlwriter.WriteEndDocument()
		xmlwriter.Close()

		xmlwriter = Nothing
		RootNode = Nothing
		Settings = Nothing
		XMLNode = Nothing

	End Sub

#End Region

#Region " --- Property Procedures"

	Public ReadOnly Property NewPollItems() As List(Of NewPollItem)
		Get
			Return _NewPollItems
		End Get
	End Property

	''' <summary>
	''' True if the poll was correctly setup and open
	''' </summary>
	Public ReadOnly Property PollingOpen() As Boolean
		Get
			Return _PollingOpen
		End Get
	End Property

	''' <summary>
	''' Boolean to set a testing env.
	''' </summary>
	Public ReadOnly Property Test() As Boolean
		Get
			Return _Test
		End Get
	End Property

	Public ReadOnly Property Registration() As Boolean
		Get
			Return _Registration
		End Get
	End Property


	''' <summary>
	''' Boolean to set a testing env.
	''' </summary>
	Public Property PollingTest() As Boolean
		Get
			Return _PollTest
		End Get
		Set(ByVal value As Boolean)
			_PollTest = value
		End Set
	End Property


	Public Property UseEnterpriseManager() As Boolean
		Get
			Return _UseEnterpriseManager
		End Get
		Set(ByVal value As Boolean)
			_UseEnterpriseManager = value
		End Set
	End Property

	Public Property AllowAllvPads() As Boolean
		Get
			Return _AllowAllvPads
		End Get
		Set(ByVal value As Boolean)
			_AllowAllvPads = value
		End Set
	End Property

	Public ReadOnly Property ResponsesAllowedPerDevice() As Integer
		Get
			Return _ResponsesAllowedPerDevice
		End Get
	End Property

	Public ReadOnly Property AllowDuplicates() As Boolean
		Get
			Return _AllowDuplicates
		End Get
	End Property

	''' <summary>
	''' Low answer value for clickers.
	''' 0 or 1 depending on ZeroBased property.
	''' </summary>
	Public Property LowAnswerNumber() As Integer
		Get
			Return _LowAnswerNumber
		End Get
		Set(ByVal value As Integer)
			' Stored exactly as given; the setter does not consult ZeroBased or HighAnswerNumber.
			_LowAnswerNumber = value
		End Set
	End Property

	''' <summary>
	''' The highest answer number for the clickers.
	''' Can be 1-12, 1-10, 1-9, 1-8, 1-7, and so on.
	''' </summary>
	Public Property HighAnswerNumber() As Integer
		Get
			Return _HighAnswerNumber
		End Get
		Set(ByVal value As Integer)
			_HighAnswerNumber = value
		End Set
	End Property

	''' <summary>
	''' Returns the total number of responses received.
	''' </summary>
	Public ReadOnly Property ResponseCount() As Integer
		Get
			' Delegates to DeviceData, which must be assigned before this property is read.
			Return DeviceData.ResponseCount
		End Get
	End Property

	''' <summary>
	''' ZeroBased poll?
	''' </summary>
	Public Property ZeroBased() As Boolean
		Get
			Return _ZeroBased
		End Get
		Set(ByVal value As Boolean)
			_ZeroBased = value
		End Set
	End Property

	''' <summary>
	''' PollMode. vPadCustom, vPadDiscRush, vPadDiscRushWithTime
	''' </summary>
	Public ReadOnly Property PollMode() As PollingMode
		Get
			Return _PollMode
		End Get
	End Property

	''' <summary>
	''' Polling start time (Not received time)
	''' </summary>
	Public ReadOnly Property PollingStartTime() As Long
		Get
			Return _PollingStartTime
		End Get
	End Property

	''' <summary>
	''' Polling End time
	''' </summary>
	Public ReadOnly Property PollingEndTime() As Long
		Get
			Return _PollingEndTime
		End Get
	End Property

	''' <summary>
	''' Server HostName.
	''' </summary>
	Public Property LocalHostName() As String
		Get
            ' The live host's value wins. Setting the property only changes the fallback, which is
            ' used while m_ovPadHost is Nothing.
            If Not m_ovPadHost Is Nothing Then
                Return m_ovPadHost.LocalHost
            Else
                Return _LocalHostName
            End If
		End Get
		Set(ByVal value As String)
			_LocalHostName = value
		End Set
	End Property

	''' <summary>
	'''  Server IP.
	''' </summary>
	Public Property LocalHostIP() As String
		Get
            Dim sIPAddress As String
            If Not m_ovPadHost Is Nothing Then
                sIPAddress = m_ovPadHost.LocalAddress()
            Else
                sIPAddress = _LocalHostIP
            End If

            ' Nothing, or any string shorter than six characters such as "1.2.3", is returned as
            ' "", so callers get either an empty string or a longer address.
            If sIPAddress Is Nothing OrElse sIPAddress.Length < 6 Then
                Return ""
            Else
                Return sIPAddress
            End If

		End Get
		Set(ByVal value As String)
			_LocalHostIP = value
		End Set
	End Property

	''' <summary>
	''' Server Port
	''' </summary>
	Public Property LocalHostPort() As Long
		Get
            ' Same precedence as LocalHostName: the host's port is used while m_ovPadHost exists,
            ' and the stored port is only a fallback.
            If Not m_ovPadHost Is Nothing Then
                Return m_ovPadHost.LocalPort
            Else
                Return _LocalHostPort
            End If
		End Get
		Set(ByVal value As Long)
			_LocalHostPort = value
		End Set
	End Property

	Public Property PresenterID() As String
		Get
			Return _PresenterID
		End Get
		Set(ByVal value As String)
			_PresenterID = value
		End Set
	End Property

#End Region

#Region " --- Poll Methods"

	Public Function GetResponses() As String
		' Delegates to DeviceData; the format of the returned string is decided there.
		Return DeviceData.GetResponses
	End Function

	''' <summary>
	''' GetM2MMeanResponse returns the Mean for M2M responses
	''' </summary>
	Public Function GetM2MMeanResponse() As Double
		Dim i As Integer
		' Five counters for answers 1 to 5, where an answer's index is its value minus one.
		' Numeric responses are expected to fall in that range.
		Dim aryAnswers(4) As Integer
		Dim iSum As Integer
		Dim iCnt As Integer

		' get the number of times each answer was chosen
		For i = 0 To DeviceData.DeviceInfoList.Count - 1
			With DeviceData.DeviceInfoList(i)
				' Only numeric last responses are counted. For example, Val("3") - 1 selects index
				' 2.
				If IsNumeric(.LastResponse) Then
					aryAnswers(Val(.LastResponse) - 1) += 1
					iCnt += 1
				End If
			End With
		Next

		' Now determine the mean
		' take the number of times each answer was chosen, multiply by the answer's value, and then total the results
		For i = 1 To 5
			' Weighted sum: counts of 4, 0, 0, 0, 1 give 4*1 + 1*5 = 9.
			iSum += aryAnswers(i - 1) * i
		Next i

		' calculate the mean based on the number of possible responses
		If iCnt > 0 Then
			' The sum is divided by the number of numeric responses and rounded to two places,
			' with halves rounded away from zero. For example, 9/5 gives 1.8, and responses 2, 3,
			' 3 give 8/3, which rounds to 2.67.
			Return Math.Round(iSum / iCnt, 2, MidpointRounding.AwayFromZero)
		Else
			' With no numeric responses the result is 0 instead of a division by zero.
			Return 0
		End If
	End Function

	''' <summary>
	''' Returns the number of RF receivers connnected
	''' </summary>
	Public Function GetRFCount() As Integer
		Dim iCnt As Integer
		Dim iRFCount As Integer = 0

		' Counts entries whose Type is exactly "RF"; other types are ignored, and an empty
		' collection gives 0.
		For iCnt = 0 To m_oGarmeNex.Count - 1
			If m_oGarmeNex.Type(iCnt) = "RF" Then
				iRFCount += 1
			End If
		Next
		Return iRFCount
	End Function


	''' <summary>
	''' Returns a comma delimited list of channels for RF Receivers
	''' </summary>
	Public Function GetRFChannels() As String
		Dim iRecCount As Integer = 0
		Dim iCnt As Integer
		Dim sAllChannels As String

		' Polling is ended before the channels are read and ListenForUserData is called at the
		' end, so calling this during a poll interrupts it.
		m_oGarmeNex.EndPolling()

		For iCnt = 0 To m_oGarmeNex.Count - 1
			If m_oGarmeNex.Type(iCnt) = "RF" Then
				' Adding 100 and keeping the last two digits zero-pads the channel: 5 becomes 105
				' and then "05", while 41 stays "41". A channel of 100 or more keeps only its last
				' two digits, so 123 gives "23".
				sAllChannels = sAllChannels & Right((Val(m_oGarmeNex.Channel(iCnt)) + 100).ToString, 2) & ","
			End If
		Next

		' Stays Nothing when there are no RF entries, so the caller gets Nothing rather than "".
		' Otherwise the trailing comma is removed, turning "05,41," into "05,41".
		If Not sAllChannels Is Nothing Then
			If sAllChannels.Contains(",") Then
				sAllChannels = sAllChannels.Substring(0, sAllChannels.Length - 1)
			End If
		End If

		ListenForUserData()
		Return sAllChannels

	End Function

#End Region
End Class
End Namespace
