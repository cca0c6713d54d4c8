using System;

/// <summary>Raised for an NXT test message, block, send or response.</summary>
public delegate void NXTTestResponseEventHandler(object sender, NXTTestResponseEventArgs e);

/// <summary>The data of an NXT test message read from a receiver.</summary>
public class NXTTestResponseEventArgs : EventArgs
{
    /// <summary>The serial number of the receiver.</summary>
    public string SerialNumber;
    /// <summary>The keypad (device) ID.</summary>
    public string DeviceId;
    /// <summary>The message data.</summary>
    public byte[] Data;
    /// <summary>The message code (block number, status or message type).</summary>
    public byte Code;
    /// <summary>The data length or position.</summary>
    public int Length;

    public NXTTestResponseEventArgs(string SerialNumber, string DeviceId, byte[] Data, byte Code)
        : this(SerialNumber, DeviceId, Data, Code, Data.Length)
    {
    }

    public NXTTestResponseEventArgs(string SerialNumber, string DeviceId, byte[] Data, byte Code, int Length)
    {
        this.SerialNumber = SerialNumber;
        this.DeviceId = DeviceId;
        this.Data = Data;
        this.Code = Code;
        this.Length = Length;
    }
}
