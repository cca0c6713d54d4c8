using System;

namespace SelreTec
{
    /// <summary>A keypad response: the receiver's serial number, the keypad ID and the answer.</summary>
    public class ResponseEventArgs : EventArgs
    {
        public string SerialNumber;
        public string DeviceId;
        public string Response;
        /// <summary>The control number (XL mode only).</summary>
        public string ControlNumber = "";

        public ResponseEventArgs(string SerialNumber, string DeviceId, string Response)
        {
            this.SerialNumber = SerialNumber;
            this.DeviceId = DeviceId;
            this.Response = Response;
        }
    }

    /// <summary>A presentation command from a presenter keypad.</summary>
    public class PresentationEventArgs : ResponseEventArgs
    {
        public PresentationEventArgs(string SerialNumber, string DeviceId, string Command) : base(SerialNumber, DeviceId, Command) { }
    }

    /// <summary>A question from a keypad.</summary>
    public class QuestionsEventArgs : ResponseEventArgs
    {
        public QuestionsEventArgs(string SerialNumber, string DeviceId, string Question) : base(SerialNumber, DeviceId, Question) { }
    }

    /// <summary>A multi-digit entry.</summary>
    public class MultiDigitEventArgs : ResponseEventArgs
    {
        public MultiDigitEventArgs(string SerialNumber, string DeviceId, string Response) : base(SerialNumber, DeviceId, Response) { }
    }

    /// <summary>An alpha (text) entry.</summary>
    public class AlphaDataEventArgs : ResponseEventArgs
    {
        public AlphaDataEventArgs(string SerialNumber, string DeviceId, string Response) : base(SerialNumber, DeviceId, Response) { }
    }

    /// <summary>A multi-part user-data transfer; Status is what LargePacketData.Add gave for its close (0: checksum right).</summary>
    public class UserDataEventArgs : ResponseEventArgs
    {
        public string Data;
        public int Status;

        public UserDataEventArgs(string SerialNumber, string DeviceId, string Data, int Status) : base(SerialNumber, DeviceId, Data)
        {
            this.Data = Data;
            this.Status = Status;
        }
    }

    /// <summary>A multi-part test-data transfer with its control number.</summary>
    public class SingleDigitTestDataEventArgs : UserDataEventArgs
    {
        public SingleDigitTestDataEventArgs(string SerialNumber, string DeviceId, string ControlNumber, string Data, int Status) : base(SerialNumber, DeviceId, Data, Status)
        {
            this.ControlNumber = ControlNumber;
        }
    }

    /// <summary>A multi-part multi-digit test-data transfer with its control number.</summary>
    public class MultiDigitTestDataEventArgs : UserDataEventArgs
    {
        public MultiDigitTestDataEventArgs(string SerialNumber, string DeviceId, string ControlNumber, string Data, int Status) : base(SerialNumber, DeviceId, Data, Status)
        {
            this.ControlNumber = ControlNumber;
        }
    }
}
