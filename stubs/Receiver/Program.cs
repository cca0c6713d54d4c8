// Stand-in for the receiver hardware: starts a simulated receiver and feeds it keypad entries
// from a file (then keeps running until stopped) or from standard input (until it ends).
//   mono ReceiverSim.exe [--serial] [--dir FOLDER] [--sn SERIAL] [--channel NNN] [FILE]
// A HID receiver, or with --serial a serial (FTDI) RF receiver. --dir defaults to
// $RECEIVER_HID_DIR (HID) or $RECEIVER_SERIAL_DIR (serial); the drivers find the receiver there.
using System;
using System.IO;
using System.Threading;

namespace ReceiverSim
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            string sFolder = null;
            string sSerial = "123456", sChannel = "041", sFile = null;
            bool bSerial = false;
            for (int i = 0; i < args.Length; i++)
            {
                switch (args[i])
                {
                    case "--serial": bSerial = true; break;
                    case "--dir": sFolder = args[++i]; break;
                    case "--sn": sSerial = args[++i]; break;
                    case "--channel": sChannel = args[++i]; break;
                    default: sFile = args[i]; break;
                }
            }
            if (sFolder == null)
                sFolder = Environment.GetEnvironmentVariable(bSerial ? "RECEIVER_SERIAL_DIR" : "RECEIVER_HID_DIR");
            if (String.IsNullOrEmpty(sFolder))
            {
                Console.Error.WriteLine("usage: ReceiverSim.exe [--serial] [--dir FOLDER] [--sn SERIAL] [--channel NNN] [FILE]  (FOLDER defaults to $RECEIVER_HID_DIR, or $RECEIVER_SERIAL_DIR with --serial)");
                return 2;
            }
            KeypadSource oReceiver = bSerial ? (KeypadSource)new SerialReceiver(sFolder, sSerial, sChannel) : new SimulatedReceiver(sFolder, sSerial, sChannel);
            oReceiver.Start();
            Console.Out.Flush();
            if (sFile != null)
            {
                foreach (string sLine in File.ReadAllLines(sFile))
                    oReceiver.Feed(sLine);
                Console.WriteLine("{0}: all entries sent", sSerial);
                Thread.Sleep(Timeout.Infinite);
            }
            string s;
            while ((s = Console.ReadLine()) != null)
                oReceiver.Feed(s);
            oReceiver.Stop();
            return 0;
        }
    }
}
