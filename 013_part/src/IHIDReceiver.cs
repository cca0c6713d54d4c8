using System;
using System.Security.Cryptography;
using System.Text;

/// <summary>
/// The base of the HID receivers (HIDReceiver2012 overrides its members): the receiver's
/// state, the events with their raise helpers, and the commands written to the device.
/// </summary>
/// <remarks>
/// Reports are 65-byte buffers: byte 0 is the report ID (0), byte 1 the command or message type.
/// A command (host to receiver) carries its arguments from byte 3 on, byte 2 is their count.
/// The receiver answers every command with an ACK (0x06) or NAK (0x15) report, or with the
/// report of the data asked for, which has the command's code in byte 1.
/// Commands: 'C' command mode, 'D' data mode (polling runs), 'P' mode on/off (polling mode),
/// 'E' end polling (all modes off), 'A' correct answers, 'S' serial number, 'V' version,
/// 'H' channel, 'c' set channel, 'U' user area, 'u' set user area, 'K' passkey,
/// 0x02 a message for the keypads (STX 'T' ... ETX, queued with AddMessage).
/// Keypad data reports carry the message type in byte 1 (the polling-mode code that asked
/// for them), the length in byte 2, the keypad ID in bytes 3-8 and the data from byte 9 on.
/// </remarks>
public abstract class IHIDReceiver
{
    #region Command codes
    public const byte ACK = 0x06;
    public const byte NAK = 0x15;
    public const byte CMD_MESSAGE = 0x02;
    public const byte CMD_COMMANDMODE = 0x43;
    public const byte CMD_DATAMODE = 0x44;
    public const byte CMD_POLLINGMODE = 0x50;
    public const byte CMD_ENDPOLLING = 0x45;
    public const byte CMD_CORRECTANSWERS = 0x41;
    public const byte CMD_SERIALNUMBER = 0x53;
    public const byte CMD_VERSION = 0x56;
    public const byte CMD_CHANNEL = 0x48;
    public const byte CMD_SETCHANNEL = 0x63;
    public const byte CMD_USERAREA = 0x55;
    public const byte CMD_SETUSERAREA = 0x75;
    public const byte CMD_PASSKEY = 0x4B;
    /// <summary>How long a command waits for its answer (ms).</summary>
    public const int CommandTimeout = 1000;
    #endregion

    #region Members
    /// <summary>The read handle of the device.</summary>
    protected unsafe void* LocalHIDReadHandle;
    /// <summary>The write handle of the device.</summary>
    protected unsafe void* LocalHIDWriteHandle;
    /// <summary>True once the device is closed.</summary>
    protected volatile bool Closed;
    /// <summary>True while a command waits for its answer.</summary>
    protected volatile bool _WaitingForAck;
    /// <summary>True when the last answer was not a NAK.</summary>
    protected volatile bool _Acknowledged;
    /// <summary>True to fail the multi-part checksums (test).</summary>
    protected bool _FailCRC;
    /// <summary>The receiver's serial number.</summary>
    protected string serialNumber;
    /// <summary>The decryption of the keypad data, when the receiver encrypts it.</summary>
    protected HIDCipher oAES;
    /// <summary>The character maps of the XR and NXT keypads (empty: raw values).</summary>
    public char[] XRMap = new char[0];
    public char[] NXTMap = new char[0];
    private readonly object oCommandLock = new object();
    #endregion

    #region Properties
    public string SerialNumber { get { return serialNumber; } }
    /// <summary>The RF channel as last read.</summary>
    public string Channel { get; protected set; }
    /// <summary>The firmware version as last read.</summary>
    public string Version { get; protected set; }
    /// <summary>The user area as last read.</summary>
    public string UserArea { get; protected set; }
    /// <summary>The receiver modes (GarmeNexs.ReceiverModes flags) used by StartPolling.</summary>
    public int ReceiveMode { get; set; }
    /// <summary>The advanced polling mode used by StartPolling (0 for none).</summary>
    public int AdvReceiveMode { get; set; }
    public bool ZeroBased { get; set; }
    public bool AllowDuplicates { get; set; }
    public bool Legacy { get; protected set; }
    /// <summary>True while the receiver refuses the passkey.</summary>
    public bool Locked { get; protected set; }
    /// <summary>The passkey sent by Unlock.</summary>
    public string Passkey { get; set; }
    public bool FailCRC { get { return _FailCRC; } set { _FailCRC = value; } }
    public bool WaitingForAck { get { return _WaitingForAck; } set { _WaitingForAck = value; } }
    protected char[] caXRMap { get { return XRMap; } }
    protected char[] caNXTMap { get { return NXTMap; } }
    #endregion

    #region Events
    public event HIDResponseEventHandler OnResponse;
    public event HIDResponseEventHandler OnAlphaData;
    public event HIDResponseEventHandler OnMultiDigitData;
    public event HIDResponseEventHandler OnQuestionData;
    public event HIDResponseEventHandler OnPresentationData;
    public event HIDResponseEventHandler OnUserData;
    public event HIDResponseEventHandler OnIDData;
    public event HIDResponseEventHandler OnSingleDigitTestData;
    public event HIDResponseEventHandler OnMultiDigitTestData;
    public event NXTTestResponseEventHandler OnNXTTestMessage;
    public event NXTTestResponseEventHandler OnNXTTestBlock;
    public event NXTTestResponseEventHandler OnNXTTestSend;
    public event NXTTestResponseEventHandler OnNXTTestResponse;

    private void Raise(HIDResponseEventHandler Handler, HIDResponseEventArgs e)
    {
        if (Handler != null)
            Handler(this, e);
    }

    private void Raise(NXTTestResponseEventHandler Handler, NXTTestResponseEventArgs e)
    {
        if (Handler != null)
            Handler(this, e);
    }

    protected virtual void ReceiverResponse(HIDResponseEventArgs e) { Raise(OnResponse, e); }
    protected virtual void AlphaDataData(HIDResponseEventArgs e) { Raise(OnAlphaData, e); }
    protected virtual void MultiDigitData(HIDResponseEventArgs e) { Raise(OnMultiDigitData, e); }
    protected virtual void QuestionDataData(HIDResponseEventArgs e) { Raise(OnQuestionData, e); }
    protected virtual void PresentationData(HIDResponseEventArgs e) { Raise(OnPresentationData, e); }
    protected virtual void UserDataData(HIDResponseEventArgs e) { Raise(OnUserData, e); }
    protected virtual void IDDataData(HIDResponseEventArgs e) { Raise(OnIDData, e); }
    protected virtual void SingleDigitTestData(HIDResponseEventArgs e) { Raise(OnSingleDigitTestData, e); }
    protected virtual void MultiDigitTestData(HIDResponseEventArgs e) { Raise(OnMultiDigitTestData, e); }
    protected virtual void NXTTestMessage(NXTTestResponseEventArgs e) { Raise(OnNXTTestMessage, e); }
    protected virtual void NXTTestBlock(NXTTestResponseEventArgs e) { Raise(OnNXTTestBlock, e); }
    protected virtual void NXTTestSend(NXTTestResponseEventArgs e) { Raise(OnNXTTestSend, e); }
    protected virtual void NXTTestResponse(NXTTestResponseEventArgs e) { Raise(OnNXTTestResponse, e); }
    #endregion

    #region Overridden members
    public abstract bool Unlock();
    public abstract bool StartPolling();
    public abstract unsafe bool ReadResponse(byte* CommandData);
    public abstract void WaitForAck(int Timeout);
    public abstract void AddMessage(byte[] Data);
    public abstract bool AddOTAUpdateImage(int Index, byte[] Data);
    public abstract int ImageIndex { get; }
    public abstract int this[int Index] { get; }
    #endregion

    #region Device access
    /// <summary>Writes Data (from byte 1 of the report on) and waits for the receiver's answer.</summary>
    /// <returns>True when the receiver answered and did not refuse.</returns>
    protected unsafe bool SendReport(byte[] Data)
    {
        byte[] Report = new byte[65];
        Array.Copy(Data, 0, Report, 1, Math.Min(Data.Length, 64));
        lock (oCommandLock)
        {
            _Acknowledged = false;
            _WaitingForAck = true;
            if (Closed || !Module1.WriteReport(LocalHIDWriteHandle, Report))
            {
                _WaitingForAck = false;
                return false;
            }
            WaitForAck(CommandTimeout);
            bool bAnswered = !_WaitingForAck;
            _WaitingForAck = false;
            return bAnswered && _Acknowledged;
        }
    }

    /// <summary>Sends a command with its arguments and waits for the answer.</summary>
    protected bool SendCommand(byte Command, params byte[] Args)
    {
        byte[] Data = new byte[2 + Args.Length];
        Data[0] = Command;
        Data[1] = (byte)Args.Length;
        Array.Copy(Args, 0, Data, 2, Args.Length);
        return SendReport(Data);
    }

    /// <summary>Called by the reader for the answer to a command.</summary>
    protected void CommandAnswered(bool Acknowledged)
    {
        _Acknowledged = Acknowledged;
        _WaitingForAck = false;
    }

    /// <summary>Closes the device; the reader and writer end.</summary>
    protected unsafe void CloseDevice()
    {
        if (Closed)
            return;
        Closed = true;
        Module1.CloseDevice(LocalHIDReadHandle);
        if (LocalHIDWriteHandle != LocalHIDReadHandle)
            Module1.CloseDevice(LocalHIDWriteHandle);
    }
    #endregion

    #region Commands
    public bool EnterCommandMode()
    {
        return SendCommand(CMD_COMMANDMODE);
    }

    public bool EnterDataMode()
    {
        return SendCommand(CMD_DATAMODE);
    }

    /// <summary>Turns one polling mode of the receiver on or off.</summary>
    public bool SetPollingMode(byte Mode, bool Value)
    {
        return SendCommand(CMD_POLLINGMODE, Mode, (byte)(Value ? 1 : 0));
    }

    /// <summary>Stops polling: every polling mode off, the receiver back in command mode.</summary>
    public virtual bool EndPolling()
    {
        return SendCommand(CMD_ENDPOLLING);
    }

    /// <summary>Polls with the correct answers, so the keypads show whether they were right.</summary>
    public bool StartCorrectPolling(char[] Answers)
    {
        EndPolling();
        if (!SendCommand(CMD_CORRECTANSWERS, Encoding.ASCII.GetBytes(Answers)))
            return false;
        return StartPolling();
    }

    public bool EndCorrectPolling()
    {
        bool bRet = EndPolling();
        SendCommand(CMD_CORRECTANSWERS);
        return bRet;
    }

    /// <summary>Reads the serial number from the receiver.</summary>
    public string GetSerialNumber()
    {
        SendCommand(CMD_SERIALNUMBER);
        return serialNumber;
    }

    public string GetVersion()
    {
        SendCommand(CMD_VERSION);
        return Version;
    }

    public string GetChannel()
    {
        SendCommand(CMD_CHANNEL);
        return Channel;
    }

    /// <summary>Sets the RF channel (up to three digits).</summary>
    public bool SetChannel(string Value)
    {
        string sChannel = Value.Trim().PadLeft(3, '0');
        if (!SendCommand(CMD_SETCHANNEL, Encoding.ASCII.GetBytes(sChannel.Substring(sChannel.Length - 3))))
            return false;
        Channel = sChannel.Substring(sChannel.Length - 3);
        return true;
    }

    public string GetUserArea()
    {
        SendCommand(CMD_USERAREA);
        return UserArea;
    }

    /// <summary>Writes the user area (32 characters, padded with spaces, through the XR map).</summary>
    public bool SetUserArea(string Value)
    {
        byte[] Data = new byte[32];
        string sValue = (Value ?? "").PadRight(32).Substring(0, 32);
        for (int i = 0; i < 32; i++)
        {
            int iCode = XRMap.Length == 0 ? -1 : Array.IndexOf(XRMap, sValue[i]);
            Data[i] = (byte)(iCode < 0 ? sValue[i] : iCode);
        }
        if (!SendCommand(CMD_SETUSERAREA, Data))
            return false;
        UserArea = sValue;
        return true;
    }

    /// <summary>Sends the passkey; the receiver is locked while it refuses it.</summary>
    protected bool SendEncryptionPasskey()
    {
        bool bRet = SendCommand(CMD_PASSKEY, Encoding.ASCII.GetBytes(Passkey ?? ""));
        Locked = !bRet;
        return bRet;
    }
    #endregion
}

/// <summary>Decrypts the 16-byte blocks of a receiver that encrypts its keypad data (AES).</summary>
public class HIDCipher
{
    private readonly ICryptoTransform oDecryptor;

    public HIDCipher(byte[] Key)
    {
        Aes oAes = Aes.Create();
        oAes.Mode = CipherMode.ECB;
        oAes.Padding = PaddingMode.None;
        oAes.Key = Key;
        oDecryptor = oAes.CreateDecryptor();
    }

    public byte[] Decrypt(byte[] Data)
    {
        return oDecryptor.TransformFinalBlock(Data, 0, Data.Length);
    }
}
