using System;

namespace TurningHID
{
    /// <summary>Raised for a keypad entry read from a HID receiver.</summary>
    public delegate void HIDResponseEventHandler(object sender, HIDResponseEventArgs e);

    /// <summary>The data of one keypad entry read from a HID receiver.</summary>
    public class HIDResponseEventArgs : EventArgs
    {
        /// <summary>The serial number of the receiver.</summary>
        public string SerialNumber;
        /// <summary>The keypad (device) ID.</summary>
        public string DeviceId;
        /// <summary>The answer or data.</summary>
        public string Response;
        /// <summary>The control number (test data).</summary>
        public string ControlNumber;
        /// <summary>0 when a multi-part message arrived whole, 1 when its checksum failed.</summary>
        public int Status;

        public HIDResponseEventArgs(string SerialNumber, string DeviceId, string Response)
        {
            this.SerialNumber = SerialNumber;
            this.DeviceId = DeviceId;
            this.Response = Response;
            ControlNumber = "";
        }

        public HIDResponseEventArgs(string SerialNumber, string DeviceId, string Response, string ControlNumber, int Status)
        {
            this.SerialNumber = SerialNumber;
            this.DeviceId = DeviceId;
            this.Response = Response;
            this.ControlNumber = ControlNumber;
            this.Status = Status;
        }
    }
}
