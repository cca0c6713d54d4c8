Imports System.Net
Imports System.Reflection
Imports System.Threading
Imports ReceiverSim
Imports ZaltaRo

' Drives the activation wizard and the proxy dialog through their own controls. Message boxes are
' closed by a timer on the UI thread, which keeps their text; wizard steps run from a second timer
' while the wizard is shown modally. The receiver is one simulated (unlicensed) HID receiver.
Public Class ZaltaRoTests
    Implements IDisposable
    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "zaltaro-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly SimLog As New StringWriter
    Private ReadOnly Sim As SimulatedReceiver
    Private ReadOnly Messages As New List(Of String)
    Private WithEvents BoxCloser As New System.Windows.Forms.Timer With {.Interval = 100}

    Public Sub New()
        Directory.CreateDirectory(Dir)
        Environment.SetEnvironmentVariable("RECEIVER_HID_DIR", Path.Combine(Dir, "hid"))
        Environment.SetEnvironmentVariable("RECEIVER_SERIAL_DIR", Path.Combine(Dir, "none"))
        Sim = New SimulatedReceiver(Path.Combine(Dir, "hid"), "100001", "041", "2.3", TextWriter.Synchronized(SimLog))
        Sim.Start()
        VellaRiaOther.COMMONAPPDATA = Dir
        VellaRiaOther.m_ProxyInfo = New VellaRiaOther.ProxyInfo
        BoxCloser.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        BoxCloser.Stop()
        Sim.Stop()
        Directory.Delete(Dir, True)
    End Sub

    Private Sub BoxCloser_Tick(sender As Object, e As EventArgs) Handles BoxCloser.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType().Name = "MessageBoxForm" Then
                Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                f.Close()
            End If
        Next
    End Sub

    Private Shared Function Receivers() As PriteRo.PriteRo
        Dim oRI As New PriteRo.PriteRo
        oRI.Enumerate()
        Return oRI
    End Function

    ' Shows the wizard as ZaltaRo.ActivateLicense does and runs the steps one per tick on the
    ' open form; when the steps are done (or after 60 s) the wizard is closed.
    Private Function RunWizard(oActivation As Global.ZaltaRo.ZaltaRo, ParamArray steps As Action(Of frmActivate)()) As Boolean
        Dim oQueue As New Queue(Of Action(Of frmActivate))(steps)
        Dim dtEnd As Date = Now.AddSeconds(60)
        Dim oStepper As New System.Windows.Forms.Timer With {.Interval = 300}
        AddHandler oStepper.Tick, Sub()
                                      Dim f As frmActivate = Application.OpenForms.OfType(Of frmActivate).FirstOrDefault()
                                      If f Is Nothing OrElse Application.OpenForms.Cast(Of Form).Any(Function(x) x.GetType().Name = "MessageBoxForm") Then Return
                                      If oQueue.Count > 0 AndAlso Now < dtEnd Then
                                          oQueue.Dequeue()(f)
                                      Else
                                          f.Close()
                                      End If
                                  End Sub
        oStepper.Start()
        Try
            Return oActivation.ActivateLicense()
        Finally
            oStepper.Stop()
        End Try
    End Function

    Private Shared Sub FillIn(f As frmActivate, sCode As String)
        Dim s() As String = sCode.Split("-"c)
        f.txtLC1.Text = s(0) : f.txtLC2.Text = s(1) : f.txtLC3.Text = s(2) : f.txtLC4.Text = s(3)
        f.txtName.Text = "Pat Doe" : f.txtPhone.Text = "555 0100" : f.txtEmail.Text = "pat@example.org"
        f.txtOrg.Text = "School" : f.txtZip.Text = "12345" : f.txtCountry.Text = "US"
    End Sub

    <Fact>
    Public Sub ActivationIsRefusedOverTheWebAndByPhoneAndNothingIsWritten()
        Dim oRI As PriteRo.PriteRo = Receivers()
        Dim sBefore As String = oRI.UserArea(0)
        Dim oPanels As New List(Of String)
        Dim bResult As Boolean = RunWizard(New Global.ZaltaRo.ZaltaRo(oRI),
            Sub(f) f.optOnline.Checked = True,
            Sub(f) f.btnNext.PerformClick(),
            Sub(f) FillIn(f, "12A4-5678-90AB-C123"),
            Sub(f) f.btnNext.PerformClick(),
            Sub(f) oPanels.Add("web:" & f.pnlStep4.Visible & ":" & f.btnNext.Text),
            Sub(f) f.btnNext.PerformClick(),
            Sub(f) f.btnBack.PerformClick(),
            Sub(f) f.btnBack.PerformClick(),
            Sub(f) f.optPhone.Checked = True,
            Sub(f) f.btnNext.PerformClick(),
            Sub(f) f.btnNext.PerformClick(),
            Sub(f) oPanels.Add("phone:" & f.pnlStep5.Visible & ":" & f.lblCode.Text),
            Sub(f) f.txtActivation.Text = "0",
            Sub(f) f.btnNext.PerformClick(),
            Sub(f) f.btnCancel.PerformClick())

        Assert.False(bResult)
        Assert.Equal({"web:True:Finish", "phone:True:12A4-5678-90AB-C123"}, oPanels)
        Assert.Equal(3, Messages.Count)
        Assert.StartsWith("Unable to contact", Messages(0))
        Assert.StartsWith("Activation failed.", Messages(1))
        Assert.Equal("The Activation Code you entered is invalid.", Messages(2))
        Assert.Equal(sBefore, oRI.UserArea(0))
        Assert.DoesNotContain("user area write", SimLog.ToString())
        oRI.Close()
        Assert.False(File.Exists(Path.Combine(Dir, "user.xml")))
    End Sub

    <Fact>
    Public Sub WizardRefusesAWrongFormatCodeAndNeedsAReceiver()
        Dim sStep As String = ""
        RunWizard(New Global.ZaltaRo.ZaltaRo(Receivers()),
            Sub(f) f.btnNext.PerformClick(),
            Sub(f) FillIn(f, "ABCD-EFGH-IJKL-MNOP"),
            Sub(f) f.btnNext.PerformClick(),
            Sub(f) sStep = "step3:" & f.pnlStep3.Visible)
        Assert.Equal("step3:True", sStep)
        Assert.Single(Messages)
        Assert.Contains("License code is not valid", Messages(0))

        Messages.Clear()
        RunWizard(New Global.ZaltaRo.ZaltaRo(Nothing),
            Sub(f) f.btnNext.PerformClick(),
            Sub(f) sStep = "step1:" & f.pnlStep1.Visible)
        Assert.Equal("step1:True", sStep)
        Assert.Equal({"You must have a receiver plugged in before continuing"}, Messages)
    End Sub

    <Fact>
    Public Sub UnlicensedReceiversGiveTheUnlicensedValues()
        Dim oRI As PriteRo.PriteRo = Receivers()
        Dim oActivation As New Global.ZaltaRo.ZaltaRo(oRI)
        Assert.Equal(1, oRI.Count)
        Assert.Equal("5", oActivation.Capacity)
        Assert.Equal("NA", oActivation.LicenseCode)
        Assert.Equal("NA", oActivation.ExpirationDate)
        oRI.Close()
    End Sub

    <Fact>
    Public Sub ProxySettingsAreTestedSavedAndReloaded()
        Dim oRequests As New List(Of String)
        Dim iPort As Integer = FreePort()
        Dim oListener As New HttpListener
        oListener.Prefixes.Add("http://*:" & iPort & "/")
        oListener.Start()
        Dim oServer As New Thread(Sub()
                                      Try
                                          Do
                                              Dim ctx As HttpListenerContext = oListener.GetContext()
                                              SyncLock oRequests : oRequests.Add(ctx.Request.Url.Host) : End SyncLock
                                              Dim b() As Byte = Text.Encoding.UTF8.GetBytes("<html><title>ok</title></html>")
                                              ctx.Response.OutputStream.Write(b, 0, b.Length)
                                              ctx.Response.Close()
                                          Loop
                                      Catch ex As Exception
                                      End Try
                                  End Sub)
        oServer.IsBackground = True
        oServer.Start()
        Try
            Language.InitLanguage()
            Dim f As New frmProxySettings
            f.Show()
            f.radManual.Checked = True
            f.txtAddress.Text = "http://127.0.0.1"
            f.txtPort.Text = CStr(FreePort())      ' nothing listens there
            f.btnTest.PerformClick()
            f.txtPort.Text = CStr(iPort)
            f.chkAuth.Checked = True
            f.txtuser.Text = "pat" : f.txtpass.Text = "secret" : f.txtdomain.Text = "school"
            f.btnTest.PerformClick()
            f.btnDone.PerformClick()

            Assert.Equal({"Test Failed. Please check your proxy and internet settings and try again", "Test Completed Successfully."}, Messages)
            Assert.Equal({"www.vendor.example"}, oRequests)
            Assert.Equal("False", VellaRiaOther.m_ProxyInfo.gAutodetect)
            Assert.DoesNotContain("secret", VellaRiaOther.m_ProxyInfo.gAuth)

            Dim f2 As New frmProxySettings
            f2.Show()
            Assert.True(f2.radManual.Checked)
            Assert.Equal({"http://127.0.0.1", CStr(iPort), "pat", "secret", "school"}, {f2.txtAddress.Text, f2.txtPort.Text, f2.txtuser.Text, f2.txtpass.Text, f2.txtdomain.Text})
            f2.Close()
        Finally
            oListener.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub ProxySettingsAreFirstReadFromSettingsXml()
        File.WriteAllText(Path.Combine(Dir, "settings.xml"), "<settings><webproxy autodetect=""False"" port=""8080"" auth=""" &
                          VellaRiaOther.DES.Encrypt("pat||secret||school") & """>http://proxy.example</webproxy></settings>")
        Dim f As New frmProxySettings
        f.Show()
        Assert.True(f.radManual.Checked)
        Assert.True(f.chkAuth.Checked)
        Assert.Equal({"http://proxy.example", "8080", "pat", "secret", "school"}, {f.txtAddress.Text, f.txtPort.Text, f.txtuser.Text, f.txtpass.Text, f.txtdomain.Text})
        Assert.Equal("8080", VellaRiaOther.m_ProxyInfo.gPort)
        f.Close()
    End Sub

    ' A hand-edited language file with a comment among its strings is still read.
    <Fact>
    Public Sub LanguageFileWithACommentIsRead()
        Dim fAppData As FieldInfo = GetType(Language).GetField("APPDATA", BindingFlags.NonPublic Or BindingFlags.Static)
        Dim sAppData As String = CStr(fAppData.GetValue(Nothing))
        fAppData.SetValue(Nothing, Dir)
        File.WriteAllText(Path.Combine(Dir, "Language.xml"), "<Language Type=""French-EU""><activate><!-- edited --><String Key=""Next"">Suivant</String></activate></Language>")
        Try
            Language.InitLanguage()
            Assert.Equal({"French", "Suivant"}, {Language.m_eLangSelection.ToString, CStr(Language.DISPLAYTEXT("Next"))})
        Finally
            fAppData.SetValue(Nothing, sAppData)
            Language.m_eLangSelection = Language.LangSelection.English
            Language.InitLanguage()
        End Try
    End Sub

    Private Shared Function FreePort() As Integer
        Dim l As New Sockets.TcpListener(IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
    End Function
End Class
