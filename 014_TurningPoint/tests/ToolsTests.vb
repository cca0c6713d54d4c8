Imports System.Reflection
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports Microsoft.Office.Interop
Imports PowerPointHost
Imports ReceiverSim
Imports TurningPoint.Tests.HandlerTests

''' <summary>
''' The stand-in servers (licence/roster, standards, update) with the data written here, and the
''' add-in's service settings pointed at them as PowerPoint's configuration would.
''' </summary>
Public Class ToolsFixture
    Inherits StandInServers
    Public ReadOnly Host As AddinHost = New HostFixture().Host
    ' The install folder the update's installer (009's InstallInfo.exe) is given as its parameter.
    Public Shared ReadOnly InstallPath As String = Path.Combine(Path.GetTempPath(), "tools-install-" & Guid.NewGuid().ToString("N"))
    Private Shared ReadOnly Installer As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "bin", "InstallInfo.exe"))
    Private Shared ReadOnly Data As XElement =
        <Servers>
            <LicenseManager privateKey="PLACEHOLDER_PRIVATE_KEY">
                <Faculty id="jsmith" password="teach123"/>
                <Class code="1001" name="Biology 101" faculty="jsmith">
                    <Student device="1A2B3C" firstName="Ann" lastName="Lee" email="alee@example.edu" studentId="S1001"/>
                </Class>
                <Class code="1002" name="Biology 201" faculty="jsmith">
                    <Student device="2B3C4D" firstName="Dan" lastName="Kim" email="dkim@example.edu" studentId="S2001"/>
                    <Student device="2B3C4E" firstName="Eve" lastName="Novak" email="enovak@example.edu" studentId="S2002"/>
                </Class>
            </LicenseManager>
            <Standards>
                <Set state="WY" file="WY_Science.xml">
                    <standards>
                        <TITLE>Content Standards</TITLE>
                        <SUBJECT code="SCI">Science</SUBJECT>
                        <YEAR>2010</YEAR>
                        <STANDARD>
                            <GRADE code="9">Grade 9</GRADE>
                            <TOPIC linkable="N"><![CDATA[Cell Biology]]>
                                <TOPIC linkable="Y" id="101" state_num="1.a"><![CDATA[Cells are enclosed by a membrane]]></TOPIC>
                            </TOPIC>
                        </STANDARD>
                    </standards>
                </Set>
            </Standards>
            <Updates>
                <Update product="TurningPoint" version="9.1.0.0" date="2024-05-02" file="TPSetup.exe"
                    parameters=<%= InstallPath %> releaseNotes="" source=<%= Installer %>/>
            </Updates>
        </Servers>

    Public Sub New()
        MyBase.New("toolstests", Data)
        Dim settings As Configuration.ApplicationSettingsBase = GetType(TurningPoint.Connect).Assembly.GetType("My.MySettings").GetProperty("Default").GetValue(Nothing)
        settings("TurningPoint_WSStandards_StandardsDownload") = Url & "/standardsdownload.asmx"
        settings("TurningPoint_TPUpdater_RequestUpdate") = Url & "/ttupdates/requestupdate.asmx"
    End Sub
End Class

''' <summary>
''' The Tools jobs in the running host, from the ribbon (or Connect's callbacks that no
''' ribbon control names), answered as a user would: host commands and the forms' own controls
''' from a timer (HandlerTests.Drive).
''' </summary>
Public Class ToolsTests
    Implements IClassFixture(Of ToolsFixture)
    Private ReadOnly Fx As ToolsFixture
    Private ReadOnly Host As AddinHost

    Public Sub New(f As ToolsFixture)
        Fx = f
        Host = f.Host
        Host.Execute("new")
    End Sub

    ''' <summary>The newest open modal window (the host's "dialog").</summary>
    Private Shared Function Top() As Form
        Return Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible AndAlso f.Modal)
    End Function

    ''' <summary>True when the newest modal window has this name or title.</summary>
    Private Shared Function TopIs(nameOrTitle As String) As Boolean
        Dim t As Form = Top()
        Return t IsNot Nothing AndAlso (t.Name = nameOrTitle OrElse t.Text = nameOrTitle)
    End Function

    Private Function Run(ParamArray commands() As String) As Boolean
        For Each c As String In commands
            Host.Execute(c)
        Next
        Return True
    End Function

    <Fact>
    Public Sub StandardsDownloadedListedAndAssignedToSlides()
        Dim folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "AlvaTra", "Standards")
        Dim userData As String = GetType(TurningPoint.Connect).Assembly.GetType("TurningPoint.TPSessionManagementOther").GetField("USERAPPDATA").GetValue(Nothing)
        Dim downloaded As String = Path.Combine(folder, "WY_Science.xml")
        File.Delete(downloaded)
        Host.Execute("press FourAnswer")
        Host.Execute("press FourAnswer")
        Try
            Drive(Sub() Host.Press("Standards"),
                  Function() Dialog("frmStandards") IsNot Nothing AndAlso Run("click dialog Add/Remove"),
                  Function() Dialog("StandardsSelection") IsNot Nothing AndAlso Run("click dialog Wyoming", "click dialog Done"),
                  Function()
                      If Not TopIs("frmStandards") Then Return False
                      Run("set dialog cboState WY - Wyoming")
                      Assert.Equal("SCI - Science 2010", Ctl(Top(), "cboSubject").Text)
                      Assert.Equal("9 - Grade 9", Ctl(Top(), "cboGrade").Text)
                      Return Run("set dialog tvwStans 1.a - Cells are enclosed by a membrane", "click dialog Add the selected standard", "click dialog Done")
                  End Function)
            Assert.True(File.Exists(downloaded))
            For Each s As PowerPoint.Slide In Host.App.ActivePresentation.Slides
                Assert.Equal("1.a - Cells are enclosed by a membrane" & Module_("m_oSettings").DEL3 & "101", s.Tags("TPStandards"))
            Next
            Assert.Equal("WY - Wyoming", XDocument.Load(Path.Combine(userData, "Standards.xml")).Root.Element("DefaultState").Value)
        Finally
            File.Delete(downloaded)
        End Try
    End Sub

    ''' <summary>A slide's standard whose name only contains the chosen one's does not keep it off that slide.</summary>
    <Fact>
    Public Sub StandardsDoneAddsAStandardWhoseNameIsPartOfASlidesStandard()
        Dim downloaded As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "AlvaTra", "Standards", "WY_Science.xml")
        Dim settings As Object = Module_("m_oSettings")
        Dim before As String = "1.a - Cells are enclosed by a membrane and a wall" & settings.DEL3 & "NA"
        File.Delete(downloaded)
        Host.Execute("press FourAnswer")
        Dim slide As PowerPoint.Slide = Host.App.ActivePresentation.Slides(1)
        slide.Tags.Add("TPStandards", before)
        Try
            Drive(Sub() Host.Press("Standards"),
                  Function() Dialog("frmStandards") IsNot Nothing AndAlso Run("click dialog Add/Remove"),
                  Function() Dialog("StandardsSelection") IsNot Nothing AndAlso Run("click dialog Wyoming", "click dialog Done"),
                  Function() TopIs("frmStandards") AndAlso Run("set dialog cboState WY - Wyoming", "set dialog tvwStans 1.a - Cells are enclosed by a membrane", "click dialog Add the selected standard", "click dialog Done"))
            Assert.Equal(before & settings.DEL1 & "1.a - Cells are enclosed by a membrane" & settings.DEL3 & "101", slide.Tags("TPStandards"))
        Finally
            File.Delete(downloaded)
        End Try
    End Sub

    <Fact>
    Public Sub UpdateDownloadedAndInstalledByTPUpdater()
        Dim info As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Northwind Devices", "DraleZa", "Common", "info.xml")
        Dim clicked As Boolean = False
        Try
            ' The check runs on its own thread; its window opens on the host's.
            Drive(Sub()
                      Host.Press("CheckForUpdate")
                      Pump(Function() clicked AndAlso Dialog("frmUpdateNotify2") Is Nothing)
                  End Sub,
                  Function()
                      If Dialog("frmUpdateNotify2") Is Nothing Then Return False
                      Assert.Equal("9.1.0.0", Ctl(Top(), "lblversion2").Text)
                      clicked = Run("click dialog btnUpdate")
                      Return clicked
                  End Function)
            ' TPUpdater (003) runs the downloaded installer with the update's parameters.
            Pump(Function() File.Exists(info) AndAlso File.ReadAllText(info).Contains(ToolsFixture.InstallPath))
            Assert.Contains("<installpath>" & ToolsFixture.InstallPath & "</installpath>", File.ReadAllText(info))
        Finally
            Try
                Module_("m_oUpdaterProc").Kill()
            Catch ex As Exception
            End Try
        End Try
    End Sub

    <Fact>
    Public Sub EnterpriseManagerImportsTheClassRoster()
        Dim tpl As String = Path.Combine(Path.GetTempPath(), "em-" & Guid.NewGuid().ToString("N") & ".tpl")
        Dim refused As String = Nothing
        Drive(Sub() Host.Press("controlEnterpriseManager"),
              Function()
                  If Dialog("frmEntMan") Is Nothing Then Return False
                  Run("set dialog server " & Fx.Url, "set dialog uname jsmith", "set dialog pass wrong", "click dialog Next")
                  refused = Ctl(Top(), "lblBad").Text
                  Return Run("set dialog pass teach123", "click dialog Next", "set dialog cboList 1002 Biology 201", "click dialog Finish")
              End Function,
              Function()
                  If Dialog("DialogForm") Is Nothing Then Return False
                  All(Top()).OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = tpl
                  Return Run("click dialog Save")
              End Function,
              Function() AnswerBox("OK"))
        Try
            Assert.Equal(Module_("DISPLAYTEXT")("EntMan-ConnectFail"), refused)
            Assert.Equal({"2B3C4D Kim Dan", "2B3C4E Novak Eve"},
                         XDocument.Load(tpl).Descendants("participant").Select(Function(p) p.@id & " " & p.<lastname>.Value & " " & p.<firstname>.Value))
            ' Device ID heads the columns: loading a list puts the participant's ID in the first one.
            Assert.Equal({"Device ID", "Last Name", "First Name"}, XDocument.Load(tpl).Descendants("item").Select(Function(i) i.Value))
        Finally
            File.Delete(tpl)
        End Try
    End Sub

    <Fact>
    Public Sub ParticipantListToggleShowsAndHidesThePane()
        Dim pane = Host.TaskPanes.Panes.Last(Function(p) p.ContentControl.GetType().Name = "PartTaskPane")
        Dim shown As Boolean = pane.Visible
        Host.Press("controlParticipantList")
        Assert.Equal(Not shown, pane.Visible)
        Host.Press("controlParticipantList")
        Assert.Equal(shown, pane.Visible)
    End Sub

    <Fact>
    Public Sub ResponseDeviceWizardOpensTheSettings()
        Drive(Sub() Host.Press("controlResponseDeviceWizard"), Function() Dialog("frmSettings") IsNot Nothing AndAlso Run("click dialog Done"))
    End Sub

    ''' <summary>The log-in encrypts with the form's all-zero DES key: it ends in the code's own message.</summary>
    <Fact>
    Public Sub ZalveFenLoginEndsInTheCodesMessage()
        Dim message As String = Nothing
        Drive(Sub() Host.Press("controlZalveFen"),
              Function() Dialog("frmZalveFen") IsNot Nothing AndAlso
                  Run("set dialog txtServer " & Fx.Url, "set dialog txtUsername jsmith", "set dialog txtPassword teach123", "click dialog Login", "click dialog Cancel"),
              Function()
                  If Dialog("MessageBoxForm") Is Nothing Then Return False
                  message = Top().GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Top())
                  Return AnswerBox("OK")
              End Function)
        Assert.Equal(Module_("DISPLAYTEXT")("VntPnt-NotFound"), message)
    End Sub

    ''' <summary>
    ''' A rule built in the Conditional Branching window (majority for "No" on slide 1 goes to slide
    ''' 3): with the keypads' majority for No the show goes from slide 1 to slide 3.
    ''' </summary>
    <Fact>
    Public Sub ConditionalBranchingRuleSendsTheShowToItsSlide()
        Host.Execute("press YesNo")
        Host.Execute("press FourAnswer")
        Host.Execute("press FourAnswer")
        Drive(Sub() Host.Press("ConditionalBranching"),
              Function() Dialog("frmBranchingRules") IsNot Nothing AndAlso Run("set dialog cboSlides 1 Do you agree?", "click dialog Add"),
              Function() TopIs("Condition") AndAlso Run("set dialog ListBox Majority Rules", "click dialog OK"),
              Function() TopIs("frmBranchingRules") AndAlso Run("click dialog Majority Rules"),
              Function() TopIs("Compound Condition") AndAlso Run("click dialog Selected Answer"),
              Function() TopIs("Answer Selection") AndAlso Run("set dialog ListView 2 No", "click dialog OK"),
              Function() TopIs("Compound Condition") AndAlso Run("click dialog OK"),
              Function() TopIs("frmBranchingRules") AndAlso Run("click dialog Slide Selection"),
              Function() TopIs("Slide Selection") AndAlso Run("set dialog ListView 3 Make a selection", "click dialog OK"),
              Function() TopIs("frmBranchingRules") AndAlso Run("click dialog bOK"))

        Dim sim As SimulatedReceiver = PollingTests.StartReceiver()
        Dim devices As TurningPoint.ResponseDevices = Module_("m_oResponseDevices")
        Try
            Host.Execute("show start")
            For Each entry As String In {"A1B2C3 2", "A1B2C4 2", "A1B2C5 1"}
                sim.Feed(entry)
            Next
            Dim slide As PowerPoint.Slide = Host.App.ActivePresentation.Slides(1)
            Pump(Function() devices.DeviceData.ResponseCount = 3)
            Host.Execute("show next")
            Assert.Equal("1" & vbTab & "2", slide.Tags("ChartStringStd"))
            Host.Execute("show next")
            Assert.Equal(3, Host.App.SlideShowWindows(1).View.Slide.SlideIndex)
        Finally
            PollingTests.StopReceiver(Host, sim)
        End Try
    End Sub

    ''' <summary>
    ''' OK with a rule that lacks its answer shows the message and keeps the window open; nothing
    ''' is saved.
    ''' </summary>
    <Fact>
    Public Sub ConditionalBranchingOkKeepsARuleWithoutItsAnswer()
        Host.Execute("press YesNo")
        Host.Execute("press FourAnswer")
        Dim slide As PowerPoint.Slide = Host.App.ActivePresentation.Slides(1)
        Drive(Sub() Host.Press("ConditionalBranching"),
              Function() Dialog("frmBranchingRules") IsNot Nothing AndAlso Run("set dialog cboSlides 1 Do you agree?", "click dialog Add"),
              Function() TopIs("Condition") AndAlso Run("set dialog ListBox Majority Rules", "click dialog OK"),
              Function() TopIs("frmBranchingRules") AndAlso Run("click dialog Slide Selection"),
              Function() TopIs("Slide Selection") AndAlso Run("set dialog ListView 2 Make a selection", "click dialog OK"),
              Function() TopIs("frmBranchingRules") AndAlso Run("click dialog bOK"),
              Function() AnswerBox("OK"),
              Function() TopIs("frmBranchingRules") AndAlso Run("click dialog bCancel"))
        Assert.Equal("", slide.Tags("Branches"))
    End Sub

    ''' <summary>
    ''' A saved percentage rule, loaded with its slide, passes the check: OK closes the window and
    ''' writes the rule back unchanged.
    ''' </summary>
    <Fact>
    Public Sub ConditionalBranchingOkKeepsASavedPercentageRule()
        Host.Execute("press YesNo")
        Host.Execute("press FourAnswer")
        Dim slide As PowerPoint.Slide = Host.App.ActivePresentation.Slides(1)
        slide.Tags.Add("Branches", "0,2,1,2,50,2,0,Percentage of Responses")
        Drive(Sub() Host.Press("ConditionalBranching"),
              Function() Dialog("frmBranchingRules") IsNot Nothing AndAlso Run("set dialog cboSlides 1 Do you agree?", "click dialog bOK"))
        Assert.Null(Dialog("frmBranchingRules"))
        Assert.Equal("0,2,1,2,50,2,0,Percentage of Responses", slide.Tags("Branches"))
    End Sub
End Class
