/// <summary>A multi-part (large packet) message being received from one keypad.</summary>
public class PacketData
{
    /// <summary>The data received so far.</summary>
    public byte[] Buffer;
    /// <summary>The number of data bytes received so far.</summary>
    public int Length;
    /// <summary>The length the header announced.</summary>
    public int FinalLength;
    /// <summary>The number of the last part received in order, -1 once a part was missed.</summary>
    public int PacketCount;
    /// <summary>The control code of the message.</summary>
    public string Code;
    /// <summary>The location byte of the header.</summary>
    public int Location;
}
