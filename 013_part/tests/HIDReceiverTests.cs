using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Threading;
using ReceiverSim;
using TurningHID;
using Xunit;

/// <summary>The HID receiver's report parsers, fed by the simulated receiver of stubs/Receiver.</summary>
public class HIDReceiverTests : IDisposable
{
    private readonly string sFolder = Path.Combine(Path.GetTempPath(), "hidt" + Guid.NewGuid().ToString("N").Substring(0, 8));
    private readonly SimulatedReceiver oSim;
    private readonly IHIDReceiver oRec;
    private readonly List<HIDResponseEventArgs> oEvents = new List<HIDResponseEventArgs>();

    public HIDReceiverTests()
    {
        oSim = new SimulatedReceiver(sFolder, "200001", "041", "2.3", TextWriter.Null);
        oSim.Start();
        oRec = HIDReceiverEnumeration.Connect(oSim.DevicePath);
        HIDResponseEventHandler Keep = (s, e) => { lock (oEvents) oEvents.Add(e); };
        oRec.OnAlphaData += Keep;
        oRec.OnResponse += Keep;
        oRec.OnUserData += Keep;
    }

    public void Dispose()
    {
        ((IDisposable)oRec).Dispose();
        oSim.Stop();
        Directory.Delete(sFolder, true);
    }

    private List<HIDResponseEventArgs> Events(int n)
    {
        DateTime dtEnd = DateTime.Now.AddSeconds(5);
        while (DateTime.Now < dtEnd)
        {
            lock (oEvents) if (oEvents.Count >= n) break;
            Thread.Sleep(20);
        }
        Thread.Sleep(200);
        lock (oEvents) return new List<HIDResponseEventArgs>(oEvents);
    }

    /// <summary>The reports of a large-packet transfer (essay, type 0x86) of Text.</summary>
    private static List<byte[]> EssayReports(string KeypadId, string Text, int ChecksumError)
    {
        byte[] Data = Encoding.ASCII.GetBytes(Text);
        List<byte[]> oReports = new List<byte[]>();
        byte[] r = SimulatedReceiver.NewReport(0x86, 24, KeypadId);
        SimulatedReceiver.Put(r, 11, Data.Length.ToString("0000") + "ESSAY001");
        oReports.Add(r);
        int iSum = 0;
        for (int n = 1; (n - 1) * 16 < Data.Length; n++)
        {
            r = SimulatedReceiver.NewReport(0x86, 28, KeypadId);
            r[10] = (byte)n;
            for (int i = 0; i < 16 && (n - 1) * 16 + i < Data.Length; i++)
                iSum += r[11 + i] = Data[(n - 1) * 16 + i];
            oReports.Add(r);
        }
        r = SimulatedReceiver.NewReport(0x86, 24, KeypadId);
        r[9] = 255;
        r[10] = 255;
        r[14] = (byte)(iSum + ChecksumError);
        oReports.Add(r);
        return oReports;
    }

    [Fact]
    public void Connect_ReadsSerialVersionChannel()
    {
        Assert.Equal("200001", oRec.GetSerialNumber());
        Assert.Equal("2.3", oRec.GetVersion());
        Assert.Equal("041", oRec.GetChannel());
    }

    [Fact]
    public void LargePacket_ArrivesWhole_ChecksumFailureFlagged()
    {
        oRec.AdvReceiveMode = 134;
        Assert.True(oRec.StartPolling());
        foreach (byte[] r in EssayReports("000041", "The quick brown fox jumps", 0))
            oSim.Send(r);
        foreach (byte[] r in EssayReports("000042", "Lost in the air", 1))
            oSim.Send(r);
        List<HIDResponseEventArgs> oGot = Events(2);
        Assert.Equal(2, oGot.Count);
        Assert.Equal("000041", oGot[0].DeviceId);
        Assert.Equal("The quick brown fox jumps", oGot[0].Response);
        Assert.Equal("ESSAY001", oGot[0].ControlNumber);
        Assert.Equal(0, oGot[0].Status);
        Assert.Equal(1, oGot[1].Status);
    }

    [Fact]
    public void UserData_MissingPartDropped_UnknownReportIgnored()
    {
        oRec.ReceiveMode = 3;
        Assert.True(oRec.StartPolling());
        List<byte[]> oReports = SimulatedReceiver.UserDataReports("000051", "Ann\tLee\tA long room number 1234");
        oReports.RemoveAt(2);
        foreach (byte[] r in oReports)
            oSim.Send(r);
        oSim.Send(SimulatedReceiver.NewReport(0x3F, 11, "000052"));
        oSim.Feed("000053 5");
        List<HIDResponseEventArgs> oGot = Events(1);
        Assert.Single(oGot);
        Assert.Equal("000053", oGot[0].DeviceId);
        Assert.Equal("5", oGot[0].Response);
    }
}
