// Stand-in for the receiver hardware: the keypads. Turns the lines given by the person running
// the simulated receiver into keypad entries:
//   KEYPADID ANSWER               a keypad entry (a key, or alpha / multi-digit text)
//   user KEYPADID FIRST LAST INFO  a user-data transfer (first name, last name, info)
//   garble user KEYPADID ...       the same transfer with its checksum spoiled in the air
//   raw HEX HEX ...                one report of up to 64 bytes, as given
//   wait MS                        a pause
// An entry waits until a driver polls the receiver in a mode that takes it.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Threading;

namespace ReceiverSim
{
    public abstract class KeypadSource
    {
        public readonly string SerialNumber;
        public readonly TextWriter Log;
        /// <summary>How long an entry waits for a driver to poll in a mode that takes it (ms).</summary>
        public int FeedTimeout = Timeout.Infinite;

        protected KeypadSource(string SerialNumber, TextWriter Log)
        {
            this.SerialNumber = SerialNumber;
            this.Log = Log ?? Console.Out;
        }

        public abstract void Start();
        public abstract void Stop();
        protected abstract bool Polling { get; }
        /// <summary>Sends one report (65 bytes, byte 0 the report ID) to the polling drivers.</summary>
        public abstract void Send(byte[] Report);
        /// <summary>Sends a keypad entry to the drivers polling in a mode that takes it; false if none does.</summary>
        protected abstract bool Entry(string KeypadId, string Answer);
        protected abstract List<byte[]> UserData(string KeypadId, string Text);

        /// <summary>Sends the reports of a user-data transfer to the drivers polling for user data; false if none does.</summary>
        protected abstract bool Transfer(List<byte[]> Reports);

        /// <summary>Sends bytes as given (a HID report from its byte 1 on).</summary>
        protected virtual void SendRaw(byte[] Bytes)
        {
            byte[] r = new byte[65];
            Array.Copy(Bytes, 0, r, 1, Bytes.Length);
            Send(r);
        }

        /// <summary>Letter keys A-J are sent as answer numbers: 1-9, 0 (zero based: 0-9).</summary>
        public static char KeyNumber(char Key, bool ZeroBased)
        {
            char c = Char.ToUpperInvariant(Key);
            if (c >= 'A' && c <= 'J')
                c = ZeroBased ? (char)('0' + (c - 'A')) : (c == 'J' ? '0' : (char)('1' + (c - 'A')));
            return c;
        }

        /// <summary>Spoils a transfer's checksum, as a radio error would.</summary>
        protected virtual void Garble(List<byte[]> Reports)
        {
            Reports[Reports.Count - 1][14] ^= 0x5A;
        }

        public static string KeypadId(string Id)
        {
            return Id.ToUpperInvariant().PadLeft(6, '0');
        }

        /// <summary>Handles one line of input.</summary>
        public void Feed(string Line)
        {
            Line = Line.Trim();
            if (Line.Length == 0 || Line.StartsWith("#"))
                return;
            string[] s = Line.Split(new char[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries);
            if (s[0] == "wait")
            {
                Thread.Sleep(Int32.Parse(s[1]));
                return;
            }
            if (s[0] == "raw")
            {
                if (!WaitFor(() => Polling, Line))
                    return;
                byte[] b = new byte[Math.Min(s.Length - 1, 64)];
                for (int i = 0; i < b.Length; i++)
                    b[i] = Byte.Parse(s[i + 1], NumberStyles.HexNumber);
                SendRaw(b);
                return;
            }
            bool bGarble = s[0] == "garble";
            if (bGarble)
                s = Array.ConvertAll(Line.Substring(6).Trim().Split(new char[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries), x => x);
            if (s[0] == "user" && s.Length >= 3)
            {
                string sText = s[2] + "\t" + (s.Length > 3 ? s[3] : "") + "\t" + (s.Length > 4 ? String.Join(" ", s, 4, s.Length - 4) : "");
                List<byte[]> oReports = UserData(KeypadId(s[1]), sText);
                if (bGarble)
                    Garble(oReports);
                if (!WaitFor(() => Transfer(oReports), Line))
                    return;
                Log.WriteLine("{0}: keypad {1} sent user data{2}", SerialNumber, KeypadId(s[1]), bGarble ? " (garbled)" : "");
                return;
            }
            if (s.Length >= 2)
                WaitFor(() => Entry(KeypadId(s[0]), String.Join(" ", s, 1, s.Length - 1)), Line);
        }

        /// <summary>Tries Send until a driver takes the entry, or FeedTimeout ends (then it is dropped).</summary>
        private bool WaitFor(Func<bool> Send, string Line)
        {
            DateTime dtEnd = FeedTimeout == Timeout.Infinite ? DateTime.MaxValue : DateTime.Now.AddMilliseconds(FeedTimeout);
            bool bLogged = false;
            while (!Send())
            {
                if (DateTime.Now > dtEnd)
                {
                    Log.WriteLine("{0}: not polled for, dropped: {1}", SerialNumber, Line);
                    return false;
                }
                if (!bLogged)
                    Log.WriteLine("{0}: waiting for a poll that takes it: {1}", SerialNumber, Line);
                bLogged = true;
                Thread.Sleep(20);
            }
            return true;
        }
    }
}
