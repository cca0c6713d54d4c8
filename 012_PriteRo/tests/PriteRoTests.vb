Imports PriteRo.PriteRo
Imports ReceiverSim

''' <summary>PriteRo with the simulated receivers of stubs/Receiver: two HID and one serial (through stubs/FTD2XX).</summary>
Public Class PriteRoTests
    Implements IDisposable

    Private ReadOnly sFolder As String = Path.Combine(Path.GetTempPath(), "hid" & Guid.NewGuid().ToString("N").Substring(0, 8))
    Private ReadOnly oSims As New List(Of SimulatedReceiver)
    Private ReadOnly oSer As SerialReceiver
    Private ReadOnly oRI As Global.PriteRo.PriteRo
    Private ReadOnly oEvents As New List(Of String)

    Public Sub New()
        Environment.SetEnvironmentVariable("RECEIVER_HID_DIR", sFolder)
        For Each sSerial As String In {"100001", "100002"}
            Dim oSim As New SimulatedReceiver(sFolder, sSerial, "041", "2.3", TextWriter.Null)
            oSim.FeedTimeout = 5000
            oSim.Start()
            oSims.Add(oSim)
        Next
        Environment.SetEnvironmentVariable("RECEIVER_SERIAL_DIR", sFolder & "-ser")
        oSer = New SerialReceiver(sFolder & "-ser", "300001", "041", "4.7", TextWriter.Null)
        oSer.FeedTimeout = 5000
        oSer.Start()
        oRI = New Global.PriteRo.PriteRo
        AddHandler oRI.Response, Sub(s, e) Record("Response", e)
        AddHandler oRI.AlphaData, Sub(s, e) Record("AlphaData", e)
        AddHandler oRI.MultiDigitData, Sub(s, e) Record("MultiDigitData", e)
        AddHandler oRI.UserData, Sub(s, e) Record("UserData", e)
    End Sub

    Private Sub Record(ByVal sEvent As String, ByVal e As TTDeviceDataArgs)
        SyncLock oEvents
            oEvents.Add(sEvent & " " & e.SerialNumber & " " & e.DeviceID & " " & e.Response)
        End SyncLock
    End Sub

    ''' <summary>Waits until n events arrived (or the seconds passed) and returns them.</summary>
    Private Function Events(ByVal n As Integer, Optional ByVal iSeconds As Integer = 5) As List(Of String)
        Dim dtEnd As DateTime = DateTime.Now.AddSeconds(iSeconds)
        Do While DateTime.Now < dtEnd
            SyncLock oEvents
                If oEvents.Count >= n Then Exit Do
            End SyncLock
            Threading.Thread.Sleep(20)
        Loop
        Threading.Thread.Sleep(200)
        SyncLock oEvents
            Return New List(Of String)(oEvents)
        End SyncLock
    End Function

    ''' <summary>Sets the receive mode of every receiver, as the add-in does.</summary>
    Private Sub SetModes(ByVal iMode As Integer)
        For i As Integer = 0 To oRI.Count - 1
            oRI.ReceiveMode(i) = iMode
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        oRI.Close()
        For Each oSim As SimulatedReceiver In oSims
            oSim.Stop()
        Next
        oSer.Stop()
        Directory.Delete(sFolder, True)
        Directory.Delete(sFolder & "-ser", True)
    End Sub

    <Fact>
    Public Sub Enumerate_FindsReceiversAndReadsThem()
        ' The serial receiver comes first, then the HID receivers
        Assert.Equal(3, oRI.Enumerate())
        Assert.Equal(3, oRI.Count)
        Assert.Equal({"300001", "100001", "100002"}, {oRI.SerialNumber(0), oRI.SerialNumber(1), oRI.SerialNumber(2)})
        Assert.Equal({"RF", "RF"}, {oRI.Type(0), oRI.Type(1)})
        Assert.Equal({"4.7", "2.3"}, {oRI.Version(0), oRI.Version(1)})
        Assert.Equal({"041", "041"}, {oRI.Channel(0), oRI.Channel(1)})
        oRI.Channel(0) = "12"
        oRI.Channel(2) = "7"
        Assert.Equal({"012", "007"}, {oRI.Channel(0), oRI.Channel(2)})
        ' The simulated receivers are not licensed: user areas without a licence that refuse writes
        Assert.Equal({"300001 ", ""}, {oRI.UserArea(0), oRI.UserArea(1)})
        Assert.False(oRI.SetUserArea(0, "300001 00010 V1/ ", ""))
        Assert.False(oRI.SetUserArea(1, "100001 00010 V1/ ", ""))
    End Sub

    <Fact>
    Public Sub Poll_ResponsesFromThreeKeypads_DuplicatesDropped_EndPollingStops()
        oRI.Enumerate()
        SetModes(GarmeNexs.ReceiverModes.KeyData)
        oRI.StartPolling(GarmeNexs.ReceiverModes.KeyData)
        oSims(0).Feed("A1B2C3 1")
        oSims(0).Feed("A1B2C4 B")
        oSims(0).Feed("A1B2C4 B")
        oSims(1).Feed("A1B2C5 0")
        oSer.Feed("A1B2C8 4")
        Dim oGot As List(Of String) = Events(4)
        Assert.Equal(4, oGot.Count)
        Assert.Contains("Response 300001 A1B2C8 4", oGot)
        Assert.Contains("Response 100001 A1B2C3 1", oGot)
        Assert.Contains("Response 100001 A1B2C4 2", oGot)
        Assert.Contains("Response 100002 A1B2C5 0", oGot)
        oRI.EndPolling()
        oSims(0).FeedTimeout = 300
        oSims(0).Feed("A1B2C6 3")
        Assert.Equal(4, Events(5, 1).Count)
    End Sub

    <Fact>
    Public Sub Poll_ZeroBasedAndDuplicatesAllowed()
        oRI.Enumerate()
        oRI.ZeroBased = True
        oRI.AllowDuplicates = True
        SetModes(GarmeNexs.ReceiverModes.KeyData)
        oRI.StartPolling(GarmeNexs.ReceiverModes.KeyData)
        oSims(0).Feed("000011 B")
        oSims(0).Feed("000011 B")
        Assert.Equal({"Response 100001 000011 1", "Response 100001 000011 1"}, Events(2).ToArray())
    End Sub

    <Fact>
    Public Sub Poll_AlphaAndMultiDigitEntries()
        oRI.Enumerate()
        SetModes(GarmeNexs.ReceiverModes.AlphaData)
        oRI.StartPolling(GarmeNexs.ReceiverModes.AlphaData)
        oSims(0).Feed("000021 PARIS")
        Assert.Equal({"AlphaData 100001 000021 PARIS"}, Events(1).ToArray())
        SetModes(GarmeNexs.ReceiverModes.MultiDigitData)
        oRI.StartPolling(GarmeNexs.ReceiverModes.MultiDigitData)
        oSims(0).Feed("000022 3.14")
        Assert.Equal("MultiDigitData 100001 000022 3.14", Events(2)(1))
    End Sub

    <Fact>
    Public Sub CorrectPoll_UserDataSplitByTabs_GarbledTransferDropped()
        oRI.Enumerate()
        SetModes(GarmeNexs.ReceiverModes.KeyData Or GarmeNexs.ReceiverModes.UserData)
        oRI.StartCorrectPoll("2".ToCharArray())
        oSims(0).Feed("garble user 000031 Bad Packet lost")
        oSims(0).Feed("user 000032 Ann Lee Room 12")
        oSims(0).Feed("000033 2")
        oSer.Feed("garble user 000035 Bad Packet lost")
        oSer.Feed("user 000034 Sue Kim Lab 3")
        Dim oGot As List(Of String) = Events(3)
        Assert.Equal({"UserData 100001 000032 Ann" & vbTab & "Lee" & vbTab & "Room 12", "Response 100001 000033 2", "UserData 300001 000034 Sue" & vbTab & "Kim" & vbTab & "Lab 3"}.OrderBy(Function(x) x), oGot.OrderBy(Function(x) x))
    End Sub
End Class
