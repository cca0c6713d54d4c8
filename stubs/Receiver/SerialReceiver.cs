// Stand-in for the receiver hardware: a simulated serial (FTDI) RF receiver.
// It stands behind the FTD2XX.dll stand-in (stubs/FTD2XX): a Unix-domain socket
// <folder>/<serial>.ser (found through RECEIVER_SERIAL_DIR) carries the bytes of its serial line.
// It answers the RF receiver's commands and sends the keypad entries given by the person running
// it as framed packets (STX, command, length, keypad ID, data, ETX) in the formats RF's parsers read.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace ReceiverSim
{
    public class SerialReceiver : KeypadSource
    {
        private readonly string sFolder;
        private string sChannel;
        private readonly string sVersion;
        private Socket oListener;
        private readonly List<Line> oLines = new List<Line>();

        public string DevicePath { get { return Path.Combine(sFolder, SerialNumber + ".ser"); } }

        public SerialReceiver(string Folder, string SerialNumber, string Channel = "041", string Version = "4.7", TextWriter Log = null)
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
            new Thread(AcceptLoop) { IsBackground = true }.Start();
            Log.WriteLine("serial RF receiver {0} (channel {1}, version {2}) at {3}", SerialNumber, sChannel, sVersion, DevicePath);
        }

        public override void Stop()
        {
            try { oListener.Close(); } catch (Exception) { }
            lock (oLines)
            {
                foreach (Line l in oLines)
                    l.Close();
                oLines.Clear();
            }
            try { File.Delete(DevicePath); } catch (Exception) { }
        }

        private void AcceptLoop()
        {
            while (true)
            {
                Socket oClient;
                try { oClient = oListener.Accept(); } catch (Exception) { return; }
                Line l = new Line(this, oClient);
                lock (oLines) oLines.Add(l);
                new Thread(l.Run) { IsBackground = true }.Start();
            }
        }

        protected override bool Polling
        {
            get { lock (oLines) return oLines.Exists(l => l.Polling); }
        }

        /// <summary>Sends bytes (a frame) to every driver polling.</summary>
        public override void Send(byte[] Frame)
        {
            lock (oLines)
                foreach (Line l in oLines)
                    if (l.Polling)
                        l.Send(Frame);
        }

        protected override void SendRaw(byte[] Bytes)
        {
            Send(Bytes);
        }

        protected override bool Transfer(List<byte[]> Frames)
        {
            bool bSent = false;
            lock (oLines)
                foreach (Line l in oLines)
                    if (l.Polling && (l.Modes & 2) != 0)
                    {
                        foreach (byte[] f in Frames)
                            l.Send(f);
                        bSent = true;
                    }
            return bSent;
        }

        protected override bool Entry(string KeypadId, string Answer)
        {
            bool bTaken = false;
            lock (oLines)
                foreach (Line l in oLines)
                    if (l.Polling)
                        bTaken |= l.Entry(KeypadId, Answer);
            return bTaken;
        }

        /// <summary>A frame: STX, command, length, keypad ID (bytes 3-8), room for data, ETX.</summary>
        public static byte[] NewFrame(byte Command, int Length, string KeypadId)
        {
            byte[] f = new byte[Length];
            f[0] = 2;
            f[1] = Command;
            f[2] = (byte)Length;
            if (KeypadId != null)
                SimulatedReceiver.Put(f, 3, KeypadId);
            f[Length - 1] = 3;
            return f;
        }

        /// <summary>A user-data transfer: opening frame (length in hex), 16-character parts, close with checksum.</summary>
        protected override List<byte[]> UserData(string KeypadId, string Text)
        {
            List<byte[]> oFrames = new List<byte[]>();
            string sPadded = Text.PadRight((Text.Length + 15) / 16 * 16);
            byte[] f = NewFrame(101, 24, KeypadId);
            SimulatedReceiver.Put(f, 11, Text.Length.ToString("X4") + "USR");
            oFrames.Add(f);
            int iSum = 0;
            for (int n = 1; (n - 1) * 16 < sPadded.Length; n++)
            {
                f = NewFrame(101, 28, KeypadId);
                f[9] = (byte)(n / 100);
                f[10] = (byte)(n % 100);
                SimulatedReceiver.Put(f, 11, sPadded.Substring((n - 1) * 16, 16));
                for (int i = 0; i < 16; i++)
                    iSum += f[11 + i];
                oFrames.Add(f);
            }
            f = NewFrame(101, 24, KeypadId);
            f[9] = 255;
            f[10] = 255;
            f[14] = (byte)(iSum % 256);
            oFrames.Add(f);
            return oFrames;
        }

        /// <summary>One driver that opened the serial line.</summary>
        private class Line
        {
            private readonly SerialReceiver oOwner;
            private readonly Socket oSocket;
            private int iModes;
            public int Modes { get { return iModes; } }
            private string sCorrect = "";
            public volatile bool Polling;

            public Line(SerialReceiver Owner, Socket Client)
            {
                oOwner = Owner;
                oSocket = Client;
            }

            public void Close()
            {
                try { oSocket.Shutdown(SocketShutdown.Both); } catch (Exception) { }
                oSocket.Close();
            }

            public void Send(byte[] Frame)
            {
                lock (oSocket)
                {
                    try { oSocket.Send(Frame); } catch (Exception) { Polling = false; }
                }
            }

            private bool Read(byte[] b, int Offset, int Count)
            {
                while (Count > 0)
                {
                    int n;
                    try { n = oSocket.Receive(b, Offset, Count, SocketFlags.None); } catch (Exception) { return false; }
                    if (n <= 0) return false;
                    Offset += n;
                    Count -= n;
                }
                return true;
            }

            public void Run()
            {
                byte[] b = new byte[256];
                while (true)
                {
                    if (!Read(b, 0, 1)) break;
                    if (b[0] != 2) continue;
                    if (!Read(b, 1, 2)) break;
                    // A message for the keypads (STX 'T' ID ... ETX) is 37 bytes; a command gives its length.
                    int iLength = b[1] == (byte)'T' ? 37 : b[2];
                    if (iLength < 4 || !Read(b, 3, iLength - 3)) break;
                    Command(b, iLength);
                }
                Polling = false;
                lock (oOwner.oLines) oOwner.oLines.Remove(this);
            }

            private void Answer(byte Code, string Data)
            {
                byte[] f = NewFrame(Code, 4 + Data.Length, null);
                SimulatedReceiver.Put(f, 3, Data);
                Send(f);
            }

            private void Command(byte[] b, int iLength)
            {
                string sArgs = Encoding.ASCII.GetString(b, 3, iLength - 4);
                switch ((char)b[1])
                {
                    case 'V': Answer(b[1], oOwner.sVersion); break;
                    case 'H': Answer(b[1], oOwner.sChannel); break;
                    case 'c':
                        oOwner.sChannel = sArgs;
                        oOwner.Log.WriteLine("{0}: channel {1}", oOwner.SerialNumber, sArgs);
                        Answer(6, "");
                        break;
                    case 'A':
                        sCorrect = sArgs.ToUpperInvariant();
                        Answer(6, "");
                        break;
                    case 'P':
                        iModes = (b[3] << 8) | b[4];
                        Polling = true;
                        oOwner.Log.WriteLine("{0}: polling", oOwner.SerialNumber);
                        Answer(6, "");
                        break;
                    case 'E':
                        Polling = false;
                        sCorrect = "";
                        oOwner.Log.WriteLine("{0}: polling ended", oOwner.SerialNumber);
                        Answer(6, "");
                        break;
                    case 'T':
                        oOwner.Log.WriteLine("{0}: message for keypad {1}, code {2}", oOwner.SerialNumber, Encoding.ASCII.GetString(b, 2, 6), b[8]);
                        Answer(6, "");
                        break;
                    default:
                        Answer(21, "");
                        break;
                }
            }

            /// <summary>A keypad entry as the packet of the receive mode that asks for it; false if no mode does.</summary>
            public bool Entry(string KeypadId, string Answer)
            {
                byte[] f;
                bool bNumeric = Answer.Length > 0 && Answer.TrimStart('-').Trim('0', '1', '2', '3', '4', '5', '6', '7', '8', '9', '.', '/').Length == 0;
                if (Answer.Length == 1 && (iModes & 1) != 0)
                {
                    f = NewFrame(0x6B, 11, KeypadId);
                    f[9] = (byte)KeyNumber(Answer[0], false);
                    if (sCorrect.Length > 0)
                        oOwner.Log.WriteLine("{0}: keypad {1} shows {2}", oOwner.SerialNumber, KeypadId,
                            sCorrect.IndexOf(Char.ToUpperInvariant(Answer[0])) >= 0 || sCorrect.IndexOf((char)f[9]) >= 0 ? "correct" : "incorrect");
                }
                else if (bNumeric && (iModes & 8) != 0 && Answer.Length <= 16)
                {
                    f = NewFrame(0x6D, 28, KeypadId);
                    SimulatedReceiver.Put(f, 11, Answer.PadRight(16));
                }
                else if ((iModes & 4) != 0 && Answer.Length <= 16)
                {
                    f = NewFrame(0x61, 28, KeypadId);
                    SimulatedReceiver.Put(f, 11, Answer.PadRight(16));
                }
                else
                    return false;
                Send(f);
                return true;
            }
        }
    }
}
