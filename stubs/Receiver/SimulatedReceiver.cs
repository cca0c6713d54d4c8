// Stand-in for the receiver hardware: a simulated USB HID keypad receiver.
// It stands where the device path of a real receiver would be (a Unix-domain socket
// <folder>/<serial>.hid, found by TurningHID through RECEIVER_HID_DIR), answers the driver's
// commands and sends 64-byte reports in the formats the HIDReceiver2012 parsers read, built
// from keypad entries given by the person running it. Its user area is blank and refuses
// writes: the receiver is not licensed.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace ReceiverSim
{
    public class SimulatedReceiver : KeypadSource
    {
        private readonly string sFolder;
        private string sChannel;
        private readonly string sVersion;
        private Socket oListener;
        private readonly List<Connection> oConnections = new List<Connection>();

        public string DevicePath { get { return Path.Combine(sFolder, SerialNumber + ".hid"); } }

        public SimulatedReceiver(string Folder, string SerialNumber, string Channel = "041", string Version = "2.3", TextWriter Log = null)
            : base(SerialNumber, Log)
        {
            sFolder = Folder;
            sChannel = Channel;
            sVersion = Version;
        }

        public override void Start()
        {
            Directory.CreateDirectory(sFolder);
            if (File.Exists(DevicePath))
                File.Delete(DevicePath);
            oListener = new Socket(AddressFamily.Unix, SocketType.Stream, ProtocolType.Unspecified);
            oListener.Bind(new Mono.Unix.UnixEndPoint(DevicePath));
            oListener.Listen(5);
            Thread oAccept = new Thread(AcceptLoop) { IsBackground = true };
            oAccept.Start();
            Log.WriteLine("HID receiver {0} (channel {1}, version {2}) at {3}", SerialNumber, sChannel, sVersion, DevicePath);
        }

        public override void Stop()
        {
            try { oListener.Close(); } catch (Exception) { }
            lock (oConnections)
            {
                foreach (Connection c in oConnections)
                    c.Close();
                oConnections.Clear();
            }
            try { File.Delete(DevicePath); } catch (Exception) { }
        }

        private void AcceptLoop()
        {
            while (true)
            {
                Socket oClient;
                try { oClient = oListener.Accept(); } catch (Exception) { return; }
                Connection c = new Connection(this, oClient);
                lock (oConnections) oConnections.Add(c);
                new Thread(c.Run) { IsBackground = true }.Start();
            }
        }

        protected override bool Polling
        {
            get { lock (oConnections) return oConnections.Exists(c => c.DataMode); }
        }

        /// <summary>Sends a report (65 bytes, byte 0 the report ID) to every driver polling.</summary>
        public override void Send(byte[] Report)
        {
            lock (oConnections)
                foreach (Connection c in oConnections)
                    if (c.DataMode)
                        c.Send(Report);
        }

        protected override bool Transfer(List<byte[]> Reports)
        {
            bool bSent = false;
            lock (oConnections)
                foreach (Connection c in oConnections)
                    if (c.DataMode && c.Polls(0x65))
                    {
                        foreach (byte[] r in Reports)
                            c.Send(r);
                        bSent = true;
                    }
            return bSent;
        }

        protected override bool Entry(string KeypadId, string Answer)
        {
            bool bTaken = false;
            lock (oConnections)
                foreach (Connection c in oConnections)
                    if (c.DataMode)
                        bTaken |= c.Entry(KeypadId, Answer);
            return bTaken;
        }

        /// <summary>The reports of a large-packet transfer (user data 0x65, essay 0x86): header, 16-byte parts, close with checksum.</summary>
        public static List<byte[]> UserDataReports(string KeypadId, string Text, byte Type = 0x65)
        {
            byte[] Data = Encoding.ASCII.GetBytes(Text);
            List<byte[]> oReports = new List<byte[]>();
            byte[] r = NewReport(Type, 24, KeypadId);
            Put(r, 11, Data.Length.ToString("0000"));
            oReports.Add(r);
            int iSum = 0;
            int iParts = (Data.Length + 15) / 16;
            for (int n = 1; n <= iParts; n++)
            {
                r = NewReport(Type, 28, KeypadId);
                r[9] = (byte)(n / 100);
                r[10] = (byte)(n % 100);
                for (int i = 0; i < 16 && (n - 1) * 16 + i < Data.Length; i++)
                {
                    r[11 + i] = Data[(n - 1) * 16 + i];
                    iSum += r[11 + i];
                }
                oReports.Add(r);
            }
            r = NewReport(Type, 24, KeypadId);
            r[9] = 255;
            r[10] = 255;
            r[14] = (byte)(iSum % 256);
            oReports.Add(r);
            return oReports;
        }

        protected override List<byte[]> UserData(string KeypadId, string Text)
        {
            return UserDataReports(KeypadId, Text);
        }

        /// <summary>A keypad data report: type, length, keypad ID in bytes 3-8.</summary>
        public static byte[] NewReport(byte Type, byte Length, string KeypadId)
        {
            byte[] r = new byte[65];
            r[1] = Type;
            r[2] = Length;
            Put(r, 3, KeypadId);
            return r;
        }

        public static void Put(byte[] r, int Offset, string Text)
        {
            byte[] b = Encoding.ASCII.GetBytes(Text);
            Array.Copy(b, 0, r, Offset, b.Length);
        }

        /// <summary>One driver that opened the device path.</summary>
        private class Connection
        {
            private readonly SimulatedReceiver oOwner;
            private readonly Socket oSocket;
            private readonly HashSet<byte> oModes = new HashSet<byte>();
            private readonly Dictionary<string, string> oLastAnswers = new Dictionary<string, string>();
            private bool bZeroBased;
            private bool bAllowDuplicates;
            private string sCorrect = "";
            public volatile bool DataMode;

            public Connection(SimulatedReceiver Owner, Socket Client)
            {
                oOwner = Owner;
                oSocket = Client;
            }

            public bool Polls(byte Mode)
            {
                lock (this) return oModes.Contains(Mode);
            }

            public void Close()
            {
                try { oSocket.Shutdown(SocketShutdown.Both); } catch (Exception) { }
                oSocket.Close();
            }

            public void Send(byte[] Report)
            {
                lock (oSocket)
                {
                    try { oSocket.Send(Report, 1, 64, SocketFlags.None); } catch (Exception) { DataMode = false; }
                }
            }

            public void Run()
            {
                byte[] r = new byte[65];
                while (true)
                {
                    int iCount = 0;
                    try
                    {
                        while (iCount < 64)
                        {
                            int n = oSocket.Receive(r, 1 + iCount, 64 - iCount, SocketFlags.None);
                            if (n <= 0) { Closed(); return; }
                            iCount += n;
                        }
                    }
                    catch (Exception) { Closed(); return; }
                    Command(r);
                }
            }

            private void Closed()
            {
                DataMode = false;
                lock (oOwner.oConnections) oOwner.oConnections.Remove(this);
            }

            private void Answer(byte Code)
            {
                byte[] a = new byte[65];
                a[1] = Code;
                Send(a);
            }

            private void Command(byte[] r)
            {
                string sArgs = Encoding.ASCII.GetString(r, 3, Math.Min((int)r[2], 62));
                byte[] a;
                switch (r[1])
                {
                    case 0x43: // command mode
                        DataMode = false;
                        Answer(0x06);
                        break;
                    case 0x44: // data mode
                        lock (this) oLastAnswers.Clear();
                        DataMode = true;
                        oOwner.Log.WriteLine("{0}: polling", oOwner.SerialNumber);
                        Answer(0x06);
                        break;
                    case 0x50: // polling mode on/off
                        lock (this)
                        {
                            if (r[3] == 0x91) bZeroBased = r[4] != 0;
                            else if (r[3] == 0x92) bAllowDuplicates = r[4] != 0;
                            else if (r[4] != 0) oModes.Add(r[3]);
                            else oModes.Remove(r[3]);
                        }
                        Answer(0x06);
                        break;
                    case 0x45: // end polling
                        DataMode = false;
                        lock (this) { oModes.Clear(); oLastAnswers.Clear(); }
                        oOwner.Log.WriteLine("{0}: polling ended", oOwner.SerialNumber);
                        Answer(0x06);
                        break;
                    case 0x41: // correct answers
                        sCorrect = sArgs.ToUpperInvariant();
                        Answer(0x06);
                        break;
                    case 0x53: // serial number
                        a = new byte[65]; a[1] = 0x53; a[2] = 9; Put(a, 3, oOwner.SerialNumber);
                        Send(a);
                        break;
                    case 0x56: // version
                        a = new byte[65]; a[1] = 0x56; a[2] = 5;
                        a[3] = (byte)oOwner.sVersion[0]; a[4] = (byte)oOwner.sVersion[oOwner.sVersion.Length - 1];
                        Send(a);
                        break;
                    case 0x48: // channel
                        a = new byte[65]; a[1] = 0x48; a[2] = 6; Put(a, 3, oOwner.sChannel);
                        Send(a);
                        break;
                    case 0x63: // set channel
                        oOwner.sChannel = sArgs.PadLeft(3, '0').Substring(0, 3);
                        oOwner.Log.WriteLine("{0}: channel {1}", oOwner.SerialNumber, oOwner.sChannel);
                        Answer(0x06);
                        break;
                    case 0x55: // user area: blank, not licensed
                        a = new byte[65]; a[1] = 0x55; a[2] = 35; Put(a, 3, new string(' ', 32));
                        Send(a);
                        break;
                    case 0x75: // set user area: refused, the user area stays unlicensed
                        oOwner.Log.WriteLine("{0}: user area write refused", oOwner.SerialNumber);
                        Answer(0x15);
                        break;
                    case 0x4B: // passkey
                        Answer(0x06);
                        break;
                    case 0x02: // a message for a keypad
                        oOwner.Log.WriteLine("{0}: message for keypad {1}, code {2}", oOwner.SerialNumber, Encoding.ASCII.GetString(r, 3, 6), r[9]);
                        Answer(0x06);
                        break;
                    default:
                        Answer(0x15);
                        break;
                }
            }

            /// <summary>A keypad entry, sent as the report(s) of the polling mode that asks for it; false if no mode does.</summary>
            public bool Entry(string KeypadId, string Answer)
            {
                byte[] r;
                List<byte[]> oReports = null;
                lock (this)
                {
                    bool bNumeric = Answer.Length > 0 && Answer.TrimStart('-').Replace(".", "").Replace("/", "").Length > 0
                        && Answer.TrimStart('-').Replace(".", "").Replace("/", "").TrimStart('0', '1', '2', '3', '4', '5', '6', '7', '8', '9').Length == 0;
                    if (Answer.Length == 1 && oModes.Contains(0x6B))
                    {
                        char c = KeyNumber(Answer[0], bZeroBased);
                        r = NewReport(0x6B, 11, KeypadId);
                        r[9] = (byte)c;
                        if (sCorrect.Length > 0)
                            oOwner.Log.WriteLine("{0}: keypad {1} shows {2}", oOwner.SerialNumber, KeypadId,
                                sCorrect.IndexOf(Char.ToUpperInvariant(Answer[0])) >= 0 || sCorrect.IndexOf(c) >= 0 ? "correct" : "incorrect");
                    }
                    else if (bNumeric && oModes.Contains(0x6D) && Answer.Length <= 16)
                    {
                        r = NewReport(0x6D, 27, KeypadId);
                        Put(r, 11, Answer.PadRight(16));
                    }
                    else if ((oModes.Contains(0x61) || bNumeric && oModes.Contains(0x78)) && Answer.Length <= 16)
                    {
                        // Alpha, and the numeric mode 0x78: an alpha data report.
                        r = NewReport(0x61, 27, KeypadId);
                        Put(r, 11, Answer.PadRight(16));
                    }
                    else if (oModes.Contains(0x86))
                    {
                        // Essay: a large-packet transfer.
                        oReports = UserDataReports(KeypadId, Answer, 0x86);
                        r = null;
                    }
                    else
                        return false;
                    string sKey = oReports != null ? Answer : Encoding.ASCII.GetString(r, 9, 18);
                    string sLast;
                    if (!bAllowDuplicates && oLastAnswers.TryGetValue(KeypadId, out sLast) && sLast == sKey)
                    {
                        oOwner.Log.WriteLine("{0}: keypad {1} duplicate dropped", oOwner.SerialNumber, KeypadId);
                        return true;
                    }
                    oLastAnswers[KeypadId] = sKey;
                }
                foreach (byte[] x in oReports ?? new List<byte[]> { r })
                    Send(x);
                return true;
            }
        }
    }
}
