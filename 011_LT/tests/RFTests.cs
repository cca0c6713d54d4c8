using System;
using System.Collections.Generic;
using System.IO;
using System.Threading;
using ReceiverSim;
using SelreTec;
using Xunit;

/// <summary>The RF receiver on the FTD2XX stand-in, fed by the simulated serial receiver.</summary>
public class RFTests : IDisposable
{
    private readonly string sFolder = Path.Combine(Path.GetTempPath(), "ser" + Guid.NewGuid().ToString("N").Substring(0, 8));
    private readonly SerialReceiver oSim;
    private readonly RF oRF;
    private readonly List<string> oEvents = new List<string>();

    public RFTests()
    {
        Environment.SetEnvironmentVariable("RECEIVER_SERIAL_DIR", sFolder);
        oSim = new SerialReceiver(sFolder, "300001", "041", "4.7", TextWriter.Null);
        oSim.FeedTimeout = 5000;
        oSim.Start();
        oRF = new RF(0);
        oRF.OnReceiverResponse += (s, e) => Keep("Response " + e.DeviceId + " " + e.Response);
        oRF.OnUserData += (s, e) => Keep("UserData " + e.DeviceId + " " + e.Status + " " + e.Data.TrimEnd());
    }

    private void Keep(string s)
    {
        lock (oEvents) oEvents.Add(s);
    }

    private List<string> Events(int n, int Seconds = 5)
    {
        DateTime dtEnd = DateTime.Now.AddSeconds(Seconds);
        while (DateTime.Now < dtEnd)
        {
            lock (oEvents) if (oEvents.Count >= n) break;
            Thread.Sleep(20);
        }
        Thread.Sleep(200);
        lock (oEvents) return new List<string>(oEvents);
    }

    public void Dispose()
    {
        oRF.Dispose();
        oSim.Stop();
        Directory.Delete(sFolder, true);
    }

    [Fact]
    public void Open_ReadsSerialNumberDescriptionVersionChannel()
    {
        Assert.Equal("300001", oRF.SerialNumber);
        Assert.Equal("ResponseCard(R) RF Receiver", oRF.Description);
        Assert.Equal("4.7", oRF.Version);
        Assert.Equal("041", oRF.Channel);
        oRF.Channel = "12";
        Assert.Equal("012", oRF.Channel);
        // The user area is write-protected: the receiver stays unlicensed
        oRF.UserArea = "300001 00010 V1/";
        Assert.Equal("300001 ", oRF.UserArea);
    }

    [Fact]
    public void Poll_KeypadResponses_EndPollingStops()
    {
        oRF.ReceiveMode = 1;
        Assert.True(oRF.StartPolling(0));
        Assert.Equal("n/a", oRF.Channel);
        // A frame whose length byte came through as zero is dropped; the next frames still arrive
        oSim.Send(new byte[] { 2, 0x6B, 0, 3 });
        oSim.Feed("000001 1");
        oSim.Feed("000002 B");
        oSim.Feed("000003 0");
        Assert.Equal(new[] { "Response 000001 1", "Response 000002 2", "Response 000003 0" }, Events(3).ToArray());
        oRF.EndPolling();
        oSim.FeedTimeout = 300;
        oSim.Feed("000004 4");
        Assert.Equal(3, Events(4, 1).Count);
        Assert.Equal("041", oRF.Channel);
    }

    [Fact]
    public void UserData_ArrivesWhole_ChecksumChecked()
    {
        oRF.ReceiveMode = 2;
        Assert.True(oRF.StartPolling(0));
        oSim.Feed("user 000011 Ann Lee Room 12 and a long line");
        oSim.Feed("garble user 000012 Bob Ray Lost");
        Assert.Equal(new[] { "UserData 000011 0 Ann\tLee\tRoom 12 and a long line", "UserData 000012 2 Bob\tRay\tLost" }, Events(2).ToArray());
    }
}
