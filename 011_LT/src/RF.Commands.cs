using System;
using System.Text;
using System.Threading;
using System.Runtime.InteropServices;

/// <summary>
/// The RF receiver's commands and the hand-over of its packets to the parsers.
/// </summary>
/// <remarks>
/// Every packet on the serial line is framed: STX (2), command, frame length (STX to ETX
/// inclusive), data, ETX (3); the old key packet (command 100) is always 10 bytes. Keypad
/// packets carry the keypad ID in bytes 3-8. Commands to the receiver: 'V' version, 'H' channel,
/// 'c' set channel (3 digits), 'P' start polling (receive-mode flags high and low byte, polling
/// mode), 'A' correct answers (then polling as 'P'), 'E' end polling; messages for the keypads
/// (STX 'T' ... ETX) go out as given. The receiver answers a command with the frame of its data
/// (same command byte) or an ACK (6) / NAK (21) frame.
/// </remarks>
internal partial class RF
{
    const byte STX = 2;
    const byte ETX = 3;
    const byte ACK = 6;
    const byte NAK = 21;

    private readonly object commandLock = new object();
    private string version;

    /// <summary>Writes bytes to the receiver.</summary>
    private unsafe bool Write(byte[] data)
    {
        ConfigureLine();
        uint written = 0;
        fixed (byte* p = data)
        {
            return FT_Write(ftHandle, p, (uint)data.Length, &written) == 0 && written == data.Length;
        }
    }

    /// <summary>Reads what the receiver sent into the receive buffer.</summary>
    private unsafe int ReadAvailable()
    {
        uint rx = 0, tx = 0, ev = 0;
        if (FT_GetStatus(ftHandle, &rx, &tx, &ev) != 0 || rx == 0)
            return 0;
        byte* data = stackalloc byte[1024];
        uint got = 0;
        if (rx > 1024)
            rx = 1024;
        if (FT_Read(ftHandle, data, rx, &got) != 0)
            return 0;
        return recvBuff.Append(data, (int)got);
    }

    /// <summary>Sends a command frame and waits for the receiver's answer (Idle only).</summary>
    /// <returns>The answer frame, or null when none came or the receiver refused.</returns>
    private unsafe byte[] Command(byte command, byte[] args)
    {
        byte[] frame = new byte[args.Length + 4];
        frame[0] = STX;
        frame[1] = command;
        frame[2] = (byte)frame.Length;
        Array.Copy(args, 0, frame, 3, args.Length);
        frame[frame.Length - 1] = ETX;
        lock (commandLock)
        {
            for (int retry = 0; retry < maxRetries; retry++)
            {
                if (!Write(frame))
                    continue;
                DateTime end = DateTime.Now.AddMilliseconds(1000);
                byte* packet = stackalloc byte[300];
                while (DateTime.Now < end)
                {
                    ReadAvailable();
                    int length = 300;
                    while (recvBuff.GetPacket(packet, &length))
                    {
                        if (packet[1] == command || packet[1] == ACK)
                        {
                            byte[] answer = new byte[length];
                            Marshal.Copy((IntPtr)packet, answer, 0, length);
                            return answer;
                        }
                        if (packet[1] == NAK)
                            return null;
                        ParsePacket(packet, length);
                        length = 300;
                    }
                    Thread.Sleep(5);
                }
            }
        }
        return null;
    }

    /// <summary>Hands each whole packet in the receive buffer to its parser.</summary>
    protected override unsafe int ReceiveData()
    {
        int read = ReadAvailable();
        byte* packet = stackalloc byte[300];
        int length = 300;
        while (recvBuff.GetPacket(packet, &length))
        {
            ParsePacket(packet, length);
            length = 300;
        }
        return read;
    }

    /// <summary>Calls the parser of the packet's command; other packets (answers) are dropped.</summary>
    private unsafe void ParsePacket(byte* packet, int length)
    {
        byte command = packet[1];
        if (command == 100)
        {
            ParseOldKeydataPacket(command, ExtractString(packet, 2, 6), packet, length);
            return;
        }
        if (length < 9)
            return;
        string deviceId = ExtractString(packet, 3, 6);
        switch (command)
        {
            case 0x6B: ParseKeydataPacket(command, deviceId, packet, length); break;
            case 101: if (AcceptKeypadUserData) ParseUserData(command, deviceId, packet, length); break;
            case 113: ParseQuestionData(command, deviceId, packet, length); break;
            case 0x70: ParsePresentationData(command, deviceId, packet, length); break;
            case 0x6D: ParseMultiDigitData(command, deviceId, packet, length); break;
            case 0x61: ParseAlphaData(command, deviceId, packet, length); break;
            case 0x74: ParseSingleDigitTestData(command, deviceId, packet, length); break;
            case 0x78: ParseMultiDigitTestData(command, deviceId, packet, length); break;
        }
    }

    /// <summary>Sends a message for the keypads (STX 'T' ... ETX) as it is.</summary>
    public bool SendMessage(byte[] message)
    {
        lock (commandLock)
        {
            return Write(message);
        }
    }

    protected override string GetDeviceVersion()
    {
        byte[] answer = Command((byte)'V', new byte[0]);
        if (answer != null)
            version = Encoding.ASCII.GetString(answer, 3, answer.Length - 4);
        return version ?? "n/a";
    }

    protected override string GetDeviceChannel()
    {
        byte[] answer = Command((byte)'H', new byte[0]);
        return answer == null ? "n/a" : Encoding.ASCII.GetString(answer, 3, answer.Length - 4);
    }

    protected override bool SetDeviceChannel(string value)
    {
        string channel = value.Trim().PadLeft(3, '0');
        return Command((byte)'c', Encoding.ASCII.GetBytes(channel.Substring(channel.Length - 3))) != null;
    }

    private byte[] PollArgs(PollingMode mode)
    {
        return new byte[] { (byte)(receiveMode >> 8), (byte)receiveMode, (byte)mode };
    }

    protected override bool StartPollCommand(PollingMode mode)
    {
        return Command((byte)'P', PollArgs(mode)) != null;
    }

    protected override bool StartCorrectPollCommand(char[] answers)
    {
        if (Command((byte)'A', Encoding.ASCII.GetBytes(answers ?? new char[0])) == null)
            return false;
        return StartPollCommand(PollMode);
    }

    protected override bool EndPollCommand()
    {
        return Command((byte)'E', new byte[0]) != null;
    }
}
