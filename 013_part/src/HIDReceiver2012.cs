using System;
using System.Data;
using System.Text;
using System.Collections;
using System.Data.SqlClient;
using System.Threading;
using System.Collections.Generic;
using System.Runtime.InteropServices;

using System.IO;
using System.Diagnostics;

/// <summary>HID receiver v2012.x</summary>
public partial class HIDReceiver2012 : IHIDReceiver, IDisposable
{
    #region Members and Data
    /// <summary>A sorted list of the large packet messages being received</summary>
    private SortedList<String, PacketData> oLargePackets;
    /// <summary>A sorted list of the last times a large packet was sent, if an OTA abort was sent.</summary>
    private SortedList<String, DateTime> oLastLargeSend;
    /// <summary>The HIDReceiverEnumaration product id</summary>
    /// <see cref="HIDReceiverEnumeration.ProductId" />
    private int productId;
    /// <summary>The HID version used for OTA. This must match what the update file needs.</summary>
    private String HIDVersion;

    #region Boolean Members
    /// <summary>True when the HID Receiver acknowledged a message we sent</summary>
    private bool MessageProcessed;
    /// <summary>True if the system detected a HID disconnect</summary>
    private bool bIsPolling;
    /// <summary>True if this receiver is connected.</summary>
    private bool _Connected;
    /// <summary>Is the OTA running.</summary>
    private bool updatingFirmware;
    #endregion

    #region Typed Members
    /// <summary>The value of the pointer where the device is located.</summary>
    private unsafe sbyte* Path;
    #endregion

    #region Non Public Members
    /// <summary>True when the last response came from the receiver module, otherwise false.</summary>
    /// <remarks>Not Normally Used (2012)</remarks>
    private bool FirmwareResponse;

    /// <summary>True if a PK message was sent and the receiver was not locked.</summary>
    private bool PasskeySent;

    /// <summary>True iwhen the reader should use the multi answer parser, otherwise false.</summary>
    private bool _InMultiAnswerMode;

    /// <summary>The number of bytes in the IR buffer</summary>
    /// <remarks>
    /// Used because there is no way to determine when a legacy
    /// RI message is complete in polling mode. For example, if
    /// the bar code is 10 main bytes that is a two packet message.
    /// </remarks>
    private int IRBufferCount;

    /// <summary>The IR buffer to hold a RI message.</summary>
    /// <remarks>
    /// Used because there is no way to determine when a legacy
    /// RI message is complete in polling mode. For example, if
    /// the bar code is 10 main bytes that is a two packet message.
    /// </remarks>
    private byte[] IRBuffer;

    /// <summary>The response of the last command</summary>
    private byte[] CommandResponse;
    #endregion

    #region Thread Members
    /// <summary>Reads from the receiver</summary>
    private Thread MainThread;

    /// <summary>Writes to the receiver</summary>
    private Thread WriteThread;
    /// <summary>Updates the firmware in the receiver</summary>
    private Thread UpdateThread;
    /// <summary>Updates the HID firmware for new USB receivers</summary>
    private Thread OTAThread;
    #endregion

    #region Reference Data Type and Queue Members
    /// <summary>The numeric receiver version number, you need 3.0 to perform an OTA</summary>
    private double RIVersion = 0.0;
    /// <summary>The messages queue</summary>
    private Queue<byte[]> oMessages;
    #endregion

    #region Cryptography members
    /// <summary>The noise fignerprint for encryption.</summary>
    private UInt32 Noise1;
    #endregion

    #region Locks and Flags
    /// <summary>True when the send is processed, otherwise false</summary>
    private bool CommandSuccessful;
    /// <summary>True when the receiver is connected.</summary>
    private bool IsConnected;
    /// <summary>True when OTA is updating the receiver</summary>
    private bool OTAUpdating;
    /// <summary>True when an OTA is not complete, otherwise false</summary>
    private bool OTARunning = false;
    #endregion

    #region OTA Array Structures
    /// <summary>The index into the <see cref="FileImageIndex"/> list of the OTA.</summary>
    private int FileIndex = 0;
    /// <summary>The line number that needs to be sent next.</summary>
    /// <remarks>1. If the value is 0. 
    /// 2. The image index has not started.
    /// 3. The file has not been negotiated and buffered.
    /// 
    /// Do not alter <see cref="FileIndex"/>, only read it to map the
    /// file image index and use this list for position.</remarks>
    private List<int> LineIndex;
    /// <summary>Index into the image, to know the image position.</summary>
    /// <remarks>This will be sent to the receiver command, or is piggagbacked with a file.</remarks>
    private List<int> FileImageIndex;

    /// <summary>The array corrisonding to the FileImageIndex array.</summary>
    private List<byte[]> FileData;
    #endregion
    #endregion
    #region Constructor Syntax
    /// <summary>Instantiate a non HIDReceiver enumeration object.</summary>
    /// <param name="ReadHandle">The Read/Write Handle</param>
    /// <param name="WriteHandle">The Write Handle</param>
    /// <see cref="HIDReceiverEnumeration()" />
    public unsafe HIDReceiver2012(void* ReadHandle, void* WriteHandle)
    {
        // Do not read until the end of the response message for WWW goes to B540
        IRBufferCount = -1;
        // Do not make newer receivers fail because of the CRC value if false.
        _FailCRC = false;

        // Set the Read and Write Handle to a local scoped attribute, LP.
        LocalHIDReadHandle = ReadHandle;
        LocalHIDWriteHandle = WriteHandle;

        // Clear local data.
        serialNumber = "";
        Channel = "";
        Version = "";

        // Do not do OTA.
        updatingFirmware = false;

        // Default to receive duplicate data, no because it complicates the stack for little gain.
        AllowDuplicates = false;

        // Default to wait for ack, not here, in the methods that need it.
        _WaitingForAck = false;

        // Do not set to be zero based, users of the classes can set the zero based status.
        ZeroBased = false;

        // Instantiate the large packet object.
        oLargePackets = new SortedList<String, PacketData>();

        // Instantiate the last packet send object.
        oLastLargeSend = new SortedList<String, DateTime>();

        // Get the main thread going
        MainThread = new System.Threading.Thread(MessageReader);
        WriteThread = new System.Threading.Thread(MessageWriter);
        oMessages = new Queue<byte[]>();
        bIsPolling = false;
        _Connected = false;

        // Set the main thread to a background thread.
        MainThread.IsBackground = true;
        // Set the read (Main) thread the the highest priority to get complete 64 byte packets
        MainThread.Priority = System.Threading.ThreadPriority.Highest;
        // Start the Main Thread
        MainThread.Start();

        // Set the write thread as a background thread.
        WriteThread.IsBackground = true;
        // Set the write thread to the highest priority (too flooding messages to be safe)
        WriteThread.Priority = System.Threading.ThreadPriority.Highest;
        // Start the write (Send) thread
        WriteThread.Start();

        // Kill the first element of the XRMap, no real information will be there if we go from 0 - 31 or 1 - 32
        // instead of 32 - 63, which only matters for this reciever.
        XRMap = new char[0];

        // Create the new character array for NXT from the preexisting array.
        NXTMap = caXRMap;

        // Do not know what XP/Vista/Windows 7 version this is until the version number is xported.
        RIVersion = 0.0;

        // Instantiate the OTA array groups.
        LineIndex = new List<int>();
        FileImageIndex = new List<int>();
        FileData = new List<byte[]>();
    }
    
    /// <summary>Creates a new instance of the HIDReceiver enumeration class, returning null if it fails to initialize</summary>
    /// <param name="IsNull">True for null only, otherwise false</param>
    /// <see cref="HIDReceiver()" />
    public unsafe HIDReceiver2012(bool IsNull)
    {
        // Do not read until the end of the response message for WWW goes to B540
        IRBufferCount = -1;

        // Do not make newer receivers fail because of the CRC value if false.
        FailCRC = false;

        // If the object is null, it does not need to be instantiated or made a higher priority.
        if (!IsNull)
        {
            // Set the current thread to a higher priority. 
            Module1.SetThreadPriority(Module1.GetCurrentThread(), 256);
            // Instantiate the large packets object.
            oLargePackets = new SortedList<String, PacketData>();
            // Unlocked.
            Locked = false;
        }
    }
    #endregion
    #region Member Methods

    #region Unlock Routine
    /// <summary>Unlocks the device if it encrypts data</summary>
    /// <returns>True when the action succeeded, otherwise false.</returns>
    public override bool Unlock()
    {
        WaitForAck(200);

        // Reset the flag.
        WaitingForAck = true;

        // Return the value from the function.
        return SendEncryptionPasskey();
    }
    #endregion

    #region Start Polling
    /// <summary>Start polling the receiver</summary>
    /// <returns>True if the polling started, otherwise false</returns>
    /// <remarks>
    /// <para>The API gets a message via its two threads running in the background.</para>
    /// <para>One thread can only read the receiver messages while the other can only 
    /// write messages.</para>
    /// </remarks>
    public override bool StartPolling()
    {
        // If the device is a legacy device.
        if (Legacy)
        {
            // Set polling to be true
            bIsPolling = true;
            // Return true as the presumed status.
            return true;
        }

        // End polling so that we can start a new setup polling sequence
        EndPolling();

        // Enter the polling mode.
        EnterCommandMode();

        // Check Polling mode
        if (AdvReceiveMode > 0)
        {
            // Start polling, and if RI set two more bits
            SetPollingMode((byte)AdvReceiveMode, true);
            // NOTE: setting p to 0x94 gives us RF response only when specifically asked for, so we always set it by default
            if (AdvReceiveMode == 0x61)
            {
                SetPollingMode(0x94, true);
            }
        }
        else
        {
            // Check the ReceiveMode mode for specific modes
            if ((ReceiveMode & 0x1) != 0)
            {
                // Set if we are to read the HID Version
                SetPollingMode(0x6b, true);
            }
            // Check for RI polling mode
            if ((ReceiveMode & 0x4) != 0)
            {
                // Start RI polling, and if RI set two more bits
                SetPollingMode(0x61, true);

                // NOTE: setting p to 0x94 gives us RF response only when specifically asked for, so we always set it by default
                if (AdvReceiveMode == 0x61)
                {
                    SetPollingMode(0x94, true);
                }
            }
            // Check for N polling mode
            if ((ReceiveMode & 0x80) != 0)
            {
                // Set to read direct mode
                SetPollingMode(0x6d, true);
            }
            // Check for multi answer polling
            if ((ReceiveMode & 0x8) != 0)
            {
                // Set for direct mode still
                SetPollingMode(0x6d, true);

                // Set the class boolean for multi answer processing .
                _InMultiAnswerMode = true;
            }
            else
            {
                // Reset to false.
                _InMultiAnswerMode = false;
            }
        }

        // Check for use of Zero Based Polling, set to send ZeroBased messages
        SetPollingMode(0x91, ZeroBased);
        // Check for use of Allow Duplicate Polling, set to allow duplicate polling
        SetPollingMode(0x92, AllowDuplicates);
        // Check for NXT polling, special cased off advanced mode
        if ((ReceiveMode & 0x100) != 0)
        {
            // Set the polling mode for NXT data
            SetPollingMode(0x74, true);
        }
        // Check for WWW polling (enhanced mode (standard).
        if ((ReceiveMode & 0x20) != 0)
        {
            // Set the WWW data polling
            SetPollingMode(0x70, true);
        }

        // Check for Enhaced Polling Mode
        if ((ReceiveMode & 0x2) != 0)
        {
            // Start polling the ID modules for data
            SetPollingMode(0x65, true);
        }
        // Check for presenter polling mode
        if ((ReceiveMode & 0x10) != 0)
        {
            // Start polling for the data
            SetPollingMode(0x71, true);
        }
        // Check for WWW polling mode
        if ((ReceiveMode & 0x10) != 0)
        {
            // Start polling for the data
            SetPollingMode(0x80, true);
        }
        // Return setting the receiver to data mode and send that result.
        return EnterDataMode();
    }
    #endregion

    #region ReadResponse

    public override unsafe bool ReadResponse(byte* CommandData)
    {
        int N;

        N = 0;
        do
        {
            CommandData[N] = CommandResponse[N];
            N += 1;
        } while (N < 65);
        return FirmwareResponse;
    }

    #endregion
    #region WaitForAck
    /// <summary>Wait for the message acknowledgement to be sent back from the receiver</summary>
    /// <param name="Timeout"></param>
    public override void WaitForAck(int Timeout)
    {
        DateTime dtEnd, dtNow;

        // Set the end time
        dtNow = DateTime.Now;
        dtEnd = dtNow.AddMilliseconds(Timeout);

        // In the future, do while true is infinite
        dtNow = DateTime.Now;
        if (dtEnd > dtNow)
        {
            while (_WaitingForAck)
            {
                // Let the thread release its lock
                Thread.Sleep(1);

                // Reset the date/time error trapper
                dtNow = DateTime.Now;
                if (dtEnd <= dtNow)
                {
                    break;
                }
            }
        }
    }
    #endregion
    #region AddMessage
    /// <summary>Add a message to the queue</summary>
    /// <param name="Data">The message to add</param>
    public override void AddMessage(byte[] Data)
    {
        // Add a message to the buffer
        oMessages.Enqueue(Data);
    }
    #endregion

    #region AddOTAUpdateImage(Int, Byte[])
    /// <summary>Add an OTA update file line to send queue</summary>
    /// <param name="Index">The line index.</param>
    /// <param name="Data">The line data.</param>
    /// <return>Whether the operation succeeded.</return>
    public override bool AddOTAUpdateImage(int Index, byte[] Data)
    {
        FileData.Add(Data);
        FileImageIndex.Add(Index);
        LineIndex.Add(0);

        // Return success.
        return true;
    }
    #endregion

    public override int ImageIndex
    {
        get
        {
            // Return the first index number.
            return FileIndex;
        }
    }
    /// <summary>
    /// Gets the value of the image index for an OTA.
    /// </summary>
    /// <param name="Index">The index</param>
    /// <value>The index value.</value>
    /// <remarks>
    /// <para>1. The image index has not started when the value is 0.</para>
    /// <para>2. The file has not been negotiated or buffered when the value is 0.</para>
    /// </remarks>
    public override int this[int Index]
    {
        get
        {
            // Check if the index exists.
            if (LineIndex.Count > Index)
            {
                // Return the proper value.
                return LineIndex[Index];
            }
            // Return the value.
            return 0;
        }
    }
    #endregion
    #region Helpers
    /// <summary>Builds the legacy polling, currently only RI message</summary>
    /// <param name="Buffer">The buffer</param>
    /// <param name="Length">Length of the message</param>
    private unsafe void BuildLegacyPollingMessage(byte* Buffer, int Length)
    {
        // Needed to decode the data
        int a, b, des, CurrentIdx;
        byte[] buffer;

        // Instatiate the buffer.
        if (IRBufferCount == -1)
        {
            // Instantiate the buffer
            IRBuffer = new byte[512];

            // Set the value to 0
            IRBufferCount = 0;
        }

        // Get an ASCII converstion mechanism
        System.Text.Encoding MyEncoding = System.Text.Encoding.ASCII;

        // Get each byte and move it into the full buffer for processing
        a = 0;
        des = Length - 2;
        if (a < des)
        {
            CurrentIdx = IRBufferCount;
            buffer = IRBuffer;
            do
            {
                // Store the next byte.
                buffer[CurrentIdx + a] = Buffer[a];

                // Check for the reset character, which discards the buffered message
                CurrentIdx = IRBufferCount;
                buffer = IRBuffer;
                if (buffer[CurrentIdx + a] == 33)
                {
                    IRBufferCount = 0;
                    return;
                }

                // Increment the counter, to either take the full length or go back into the smaller loop
                a = a + 1;
            } while (a < des);
        }

        // Adjust the packet size, last byte is always crlf, which gets taken away
        // Add the length of the message to the buffer count to get the total number of bytes in the message
        IRBufferCount = Length - 2 + IRBufferCount;
        // We will assume that is not suffixed properly, and peek at the next element
        CurrentIdx = IRBufferCount - 1;
        buffer = IRBuffer;

        // Check for a trailing space and drop it from the message
        if (buffer[CurrentIdx] == 32)
        {
            IRBufferCount = CurrentIdx;
        }

        // See if we are in csn or serial port mode for the message data
        if (buffer[0] != 36)
        {
            // CSN, so break the message option code and data up
            // Get the option code
            string oCode = MyEncoding.GetString(buffer, 0, 6);
            string oChannel = MyEncoding.GetString(IRBuffer, 6, 1);
            HIDResponseEventArgs Response = new HIDResponseEventArgs(serialNumber, oCode, oChannel);

            // Transform the event to the parent form
            ReceiverResponse(Response);
            IRBufferCount = 0;
        }
        else
        {
            // Serial Port Mode, calculate the number of byte values needed for the header info
            int iSize = Convert.ToInt32(MyEncoding.GetString(buffer, 10, 3));

            // Serial port mode, this detects all of the messages coming in for legacy messages
            if (IRBufferCount >= (((iSize - 1) / 10) * 11) + 24)
            {
                // All four legacy message types parsed here

                // Get the option code
                string oCode;
                string oName;
                string oMessage;

                oCode = MyEncoding.GetString(buffer, 7, 3);
                oName = MyEncoding.GetString(buffer, 1, 6);
                oMessage = MyEncoding.GetString(buffer, 13, IRBufferCount - 13);

                // More of a direct mode answer process
                HIDResponseEventArgs Response = new HIDResponseEventArgs(serialNumber, oName, oCode, oMessage, 0);

                // Transform the event to the parent form
                SingleDigitTestData(Response);
                IRBufferCount = 0;
            }
        }
    }
    /// <summary>Builds the 20 (non WWW) message</summary>
    /// <param name="Buffer">The buffer being processed</param>
    private unsafe void BuildStdPollingMessage(byte* Buffer)
    {
        // Needed to decode the data
        int i;
        byte[] TempNum;

        // Get an ASCII converstion mechanism
        System.Text.Encoding MyEncoding = System.Text.Encoding.ASCII;

        // Make a 6 byte long result
        TempNum = new byte[6];

        // Decode the option code
        i = 0;
        do
        {
            TempNum[i] = Buffer[i + 3];
            i = i + 1;
        } while (i < 6);

        // Method decoded
        string method = MyEncoding.GetString(TempNum, 0, 6);
        // Now, Get the value and offset, which is always the same
        TempNum[0] = Buffer[9];
        // Get the data bytes, which can be 4 or 5 depending on the mode of transfer (2012 specific)
        string value = MyEncoding.GetString(TempNum, 0, 1);

        // Create a new receiver response object
        HIDResponseEventArgs Response = new HIDResponseEventArgs(serialNumber, method, value);

        // Transform the event to the parent form
        ReceiverResponse(Response);
    }

    /// <summary>Builds the enhanced option code message</summary>
    private unsafe void BuildEnhStdPollingMessage(int Length, byte* Buffer)
    {
        // The storage areas for the data
        byte[] TempNum;
        int i;
        byte[] Data = new byte[15];
        TempNum = new byte[16];

        // Decode the option value
        i = 0;
        byte* bufEnhFeature = Buffer + 3;
        do
        {
            Data[i] = bufEnhFeature[i];
            i = i + 1;
        } while (i < 6);

        // Method decoded, enhanced option code
        string method = Encoding.ASCII.GetString(Data, 0, 6);
        i = 0;
        byte* BufEnhData = Buffer + 11;
        do
        {
            TempNum[i] = BufEnhData[i];
            i = i + 1;
        } while (i < 16);

        // Copy the raw data
        i = 0;
        do
        {
            Data[i] = TempNum[i];
            i = i + 1;
        } while (i < 15);
        // Decrypt the message if necessary
        if (oAES != null)
            TempNum = oAES.Decrypt(TempNum);

        // Interpret it based on the WWW or normal message usage
        string thedata = MakeString(TempNum, 0, 15, caNXTMap);
        HIDResponseEventArgs EnhResponse = new HIDResponseEventArgs(serialNumber, method, thedata);
        IDDataData(EnhResponse);

        // Parse as boolean
        if (Length == 0x84)
        {
            // Get the offset
            Data[0] = TempNum[15];
            // Get one byte, so that the value is just one instead of 8
            thedata = Encoding.ASCII.GetString(Data, 0, 1);
            HIDResponseEventArgs BoolResponse = new HIDResponseEventArgs(serialNumber, method, thedata);

            // Transform the event to the parent form
            ReceiverResponse(BoolResponse);
        }
    }

    /// <summary>Sets the byte buffer to the user area of the module.</summary>
    /// <param name="Buffer">The byte buffer.</param>
    private unsafe void BuildUserAreaMessage(byte* Buffer)
    {
        // Needed to decode the data
        int i;
        // The storage areas for the data
        byte[] TempNum = new byte[32];

        // Decode the option value
        i = 0;
        byte* BufferOffset = Buffer + 3;
        do
        {
            TempNum[i] = BufferOffset[i];
            i = i + 1;
        } while (i < 32);

        // Assume the user area is encoded with 0x30 to 0x5f registers
        UserArea = MakeString(TempNum, 0, 32, caXRMap);
    }

    /// <summary>Builds the version message for the receiver.</summary>
    /// <param name="Buffer">The buffer being processed</param>
    private unsafe void BuildVersionMessage(byte* Buffer)
    {
        // Make an appropriate long storage
        byte[] TempNum = new byte[3];

        // Translate the value
        TempNum[0] = Buffer[3];
        TempNum[1] = (byte) 46;
        TempNum[2] = Buffer[4];
        // Return the value where the position 1 is the bit number and position 2 is the value of the bit
        Version = Encoding.ASCII.GetString(TempNum, 0, 3);
    }

    /// <summary>Builds the HID version message.</summary>
    /// <param name="Buffer">THe buffer containing the data</param>
    private unsafe void BuildHIDVersionMessage(byte* Buffer)
    {
    }

    /// <summary>Build the NXT Test message</summary>
    /// <param name="Buffer">The data for the message</param>
    /// <remarks>The packet contains a time component id in addition to the packet index for sorting purposes.</remarks>
    private unsafe void BuildNXTTestMessage(byte* Buffer)
    {
        // The storage areas for the data
        byte[] TempNum = new byte[16];
        int i;
        int nLength = 0;
        int nMultiplier;

        // Grab the code used to differentiate the time component
        i = 0;
        byte* bufOffset = Buffer + 3;
        do
        {
            TempNum[i] = bufOffset[i];
            i = i + 1;
        } while (i < 6);
        string sCode = Encoding.ASCII.GetString(TempNum, 0, 6);

        // Get the actual data.
        i = 0;
        byte* bufStuff = Buffer + 11;
        do
        {
            TempNum[i] = bufStuff[i];
            i = i + 1;
        } while (i < 16);

        // Decrypt the packet
        if (oAES != null)
            TempNum = oAES.Decrypt(TempNum);

        // The value
        nLength = 0;
        nMultiplier = 0;
        do
        {
            nLength = nLength * 10 + TempNum[nMultiplier + 2] - 48;
            nMultiplier = nMultiplier + 1;
        } while (nMultiplier < 6);
        // Unreal number
        if (nLength < 0)
            nLength = 0;
        else if (nLength > 999999)
            nLength = 0;

        // Now. Raise the event.
        NXTTestResponseEventArgs NXTResponse = new NXTTestResponseEventArgs(serialNumber, sCode, TempNum, Buffer[9], nLength);
        NXTTestMessage(NXTResponse);
    }

    /// <summary>Builds the block response</summary>
    /// <param name="Buffer">The data to interpret</param>
    /// <remarks>
    /// <para>No code position is included here. Only the data from the final byte is important.</para>
    /// </remarks>
    private unsafe void BuildNXTTestBlock(byte* Buffer)
    {
        // The storage areas for the data
        byte[] TempNum = new byte[16];
        int i;

        // Grab the code used to differentiate the time component
        i = 0;
        byte* bufOffset = Buffer + 3;
        do
        {
            TempNum[i] = bufOffset[i];
            i = i + 1;
        } while (i < 6);
        string sCode = Encoding.ASCII.GetString(TempNum, 0, 6);

        // Get the data.
        i = 0;
        byte* bufTestStuff = Buffer + 11;
        do
        {
            TempNum[i] = bufTestStuff[i];
            i = i + 1;
        } while (i < 16);

        // Encrypted?
        if (oAES != null)
            TempNum = oAES.Decrypt(TempNum);

        // Cast the event.
        NXTTestResponseEventArgs NXTResponse = new NXTTestResponseEventArgs(serialNumber, sCode, TempNum, TempNum[0]);
        NXTTestBlock(NXTResponse);
    }

    /// <summary>Build the NXT Test send</summary>
    /// <param name="Buffer">The data to interpret</param>
    /// <remarks>The packet contains a time component id in addition to the packet index for sorting purposes.</remarks>
    private unsafe void BuildNXTTestSend(byte* Buffer)
    {
        // The storage areas for the data
        byte[] TempNum = new byte[16];

        int i, ans;
        PacketData iPacket = null;

        byte[] iData;
        string strOut;

        // Need to get the status of the send
        int iLocation = (Buffer[9] * 256) + Buffer[10];

        // Grab the code used to differentiate the time component
        i = 0;
        do
        {
            TempNum[i] = Buffer[i + 3];
            i = i + 1;
        } while (i < 6);
        strOut = Encoding.ASCII.GetString(TempNum, 0, 6);

        // Does the object exist
        if (!oLargePackets.ContainsKey(strOut))
        {
            if (iLocation == 65535)
            {
                if (oLastLargeSend.ContainsKey(strOut) == true)
                {
                    // The send was already received, acknowledge it again.
                    iData = new byte[36];
                    iData[0] = CMD_MESSAGE;
                    iData[1] = (byte)'T';
                    for (i = 0; i <= 5; i++)
                    {
                        iData[i + 2] = (byte)strOut[i];
                    }
                    iData[8] = 118;
                    iData[9] = 1;
                    for (i = 0; i <= 24; i++)
                    {
                        iData[i + 10] = 32;
                    }
                    iData[35] = 3;
                    oMessages.Enqueue(iData);
                    return;
                }
            }
            else if (oLastLargeSend.ContainsKey(strOut) == true)
            {
                // A new send starts with the same code.
                oLastLargeSend.Remove(strOut);
            }

            iPacket = new PacketData();
            iPacket.Buffer = new byte[2048];
            iPacket.Length = 0;
            iPacket.FinalLength = 0;
            iPacket.PacketCount = -1;
            oLargePackets.Add(strOut, iPacket);
        }
        else
        {
            oLargePackets.TryGetValue(strOut, out iPacket);
        }

        // Check for initial value which means it's a count of the bytes for the total packet
        if (iLocation == 0)
        {
            iPacket.Length = 0;

            // Decrypt the packet
            if (oAES != null)
            {
                ans = 0;
                byte* bufStuff = Buffer + 11;
                do
                {
                    TempNum[ans] = bufStuff[ans];
                    ans += 1;
                } while (ans < 16);
                TempNum = oAES.Decrypt(TempNum);
            }
            else
            {
                ans = 0;
                byte* bufTmpNum2 = Buffer + 11;
                do
                {
                    TempNum[ans] = bufTmpNum2[ans];
                    ans = ans + 1;
                } while (ans < 12);
            }

            // Update the packet count group and message count
            iPacket.PacketCount = 0;
            
            // Replace characters.
            for (i = 0; i <= 3; i++)
            {
                char temp_int = (char) TempNum[i];
                if (temp_int >= 48 && temp_int < 59)
                {
                    TempNum[i] = (byte) (temp_int - 48);
                }
                else if (temp_int >= 65 && temp_int < 71)
                {
                    TempNum[i] = (byte) (temp_int - 55);
                }
                else
                {
                    TempNum[i] = 0;
                }
            }
            iPacket.FinalLength = (TempNum[0] * 16 + TempNum[1]) * 16 * 16 + TempNum[2] * 16 + TempNum[3];

            iPacket.Code = Encoding.ASCII.GetString(TempNum, 4, 6);
            iPacket.Buffer = new byte[iPacket.FinalLength + 16];
        }
        else if (iLocation == 65535)
        {
            // The checksum of the received data.
            int iComp = 0;

            if (iPacket.Length < iPacket.FinalLength)
            {
                iPacket.PacketCount = -1;
            }

            // Decrypt the packet
            if (oAES != null)
            {
                i = 0;
                byte* bufDecStuff = Buffer + 11;
                do
                {
                    TempNum[i] = bufDecStuff[i];
                    i = i + 1;
                } while (i < (16));
                TempNum = oAES.Decrypt(TempNum);
            }
            else
            {
                i = 0;
                byte* bufTmpNum3 = Buffer + 11;
                do
                {
                    TempNum[i] = bufTmpNum3[i];
                    i = i + 1;
                } while (i < (12));
            }

            // Calculate the checksum when the packet is complete.
            if (iPacket.PacketCount != -1)
            {
                for (i = 0; i < iPacket.FinalLength; i++)
                {
                    iComp = iPacket.Buffer[i] + iComp;
                }

                // Now mod it so that it works as a 256 byte packet checksum.
                iComp = iComp % 256;
            }

            // Only if the checksum matches.
            if ((iComp == (int) TempNum[3]) && iPacket.PacketCount != -1 && (!_FailCRC))
            {
                NXTTestResponseEventArgs NXTEvent = new NXTTestResponseEventArgs(serialNumber, strOut, iPacket.Buffer,
                (byte)0x01, iPacket.FinalLength);
                NXTTestSend(NXTEvent);

                // Send complete.
                iData = new byte[36];
                iData[0] = CMD_MESSAGE;
                iData[1] = (byte)'T';
                for (i = 0; i <= 5; i++)
                {
                    iData[i + 2] = (byte)strOut[i];
                }
                iData[8] = 118;
                iData[9] = 1;
                for (i = 0; i <= 24; i++)
                {
                    iData[i + 10] = 32;
                }
                iData[35] = 3;
                oMessages.Enqueue(iData);
                oLastLargeSend.Add(strOut, DateTime.Now);
            }
            else
            {
                // Send failure message.
                iData = new byte[36];
                iData[0] = CMD_MESSAGE;
                iData[1] = (byte)'T';
                for (i = 0; i <= 5; i++)
                {
                    iData[i + 2] = (byte)strOut[i];
                }
                iData[8] = 118;
                iData[9] = 0;
                for (i = 0; i <= 24; i++)
                {
                    iData[i + 10] = 32;
                }
                if (iComp > 6)
                {
                    iData[10] = (byte)iComp;
                }
                else
                {
                    iData[10] = 255;
                }
                iData[11] = (byte)(iPacket.PacketCount / 256 + 128);
                iData[12] = (byte)(iPacket.PacketCount % 256);
                iData[35] = 3;
                oMessages.Enqueue(iData);
            }
            
            oLargePackets.Remove(strOut);

        }
        else if (iPacket.Length <= iPacket.FinalLength)
        {
            // Check the last packet count
            ans = iPacket.PacketCount;
            if (ans > -1)
            {
                if (ans == iLocation - 1)
                {
                    iPacket.PacketCount = iLocation;

                    int bufOffset = 0;
                    i = 0;
                    byte* bufDec2 = Buffer + 11;
                    do
                    {
                        TempNum[i] = bufDec2[i];
                        i = i + 1;
                    } while (i < 16);
                    // Decrypt the packet
                    if (oAES != null)
                    {
                        TempNum = oAES.Decrypt(TempNum);
                    }
                    i = 0;
                    bufOffset = (iLocation * 16) - 16;
                    do
                    {
                        // Transfer over the buffer
                        iPacket.Buffer[bufOffset + i] = TempNum[i];
                        i = i + 1;
                    } while (i < 16);
                    iPacket.Length = iPacket.Length + 16;
                }
                else if (ans < iLocation)
                {
                    iPacket.PacketCount = -1;
                }
            }

        }
    }

    /// <summary>Build the response to test the reading of a block into the unit.</summary>
    /// <param name="Buffer">The data being interpretted.</param>
    private unsafe void BuildNXTTestResponse(byte* Buffer)
    {
        // The storage areas for the data
        byte[] TempNum = new byte[16];
        int i;
        PacketData iPacket = null;
        string oCode;
        int iLocation = (Buffer[9] * 100) + Buffer[10];

        // Grab the code used to differentiate the time component
        i = 0;
        do
        {
            TempNum[i] = Buffer[3 + i];
            i = i + 1;
        } while (i < 6);
        string sCode = Encoding.ASCII.GetString(TempNum, 0, 6);

        if (Buffer[9] != 0 && Buffer[10] != 255)
        {
            i = 0;
            byte* bufData2 = Buffer + 11;
            do
            {
                TempNum[i] = bufData2[i];
                i = i + 1;
            } while (i < 16);

            // Decrypt
            if (oAES != null)
                TempNum = oAES.Decrypt(TempNum);

            // Let the user read the event
            NXTTestResponseEventArgs NXTEvent = new NXTTestResponseEventArgs(serialNumber, sCode, TempNum, Buffer[9], Buffer[10]);
            NXTTestResponse(NXTEvent);
        }
        else
        {
            if (!oLargePackets.ContainsKey(sCode))
            {
                iPacket = new PacketData();
                iPacket.Buffer = new byte[2048];
                iPacket.Length = 0;
                iPacket.FinalLength = 0;
                iPacket.Location = 0;
                iPacket.PacketCount = -1;
                oLargePackets.Add(sCode, iPacket);
            }
            else
            {
                oLargePackets.TryGetValue(sCode, out iPacket);
            }

            // See if the packet is the base number, (header message)
            if (iLocation == 0)
            {
                iPacket.Length = 0;

                // Make the buffer the new value
                i = 6;
                do
                {
                    TempNum[i] = Buffer[i + 3];
                    i = i + 1;
                } while (i < 16);

                // Decrypt
                if (oAES != null)
                    TempNum = oAES.Decrypt(TempNum);

                // Get the final length
                iPacket.PacketCount = 0;
                oCode = Encoding.ASCII.GetString(TempNum, 8, 4);
                iPacket.FinalLength = Convert.ToInt32(oCode);
                iPacket.Location = TempNum[12];
                iPacket.Buffer = new byte[iPacket.FinalLength + 16];
            }
            else if (iLocation == 25755)
            {
                // Check for an overflow.
                if (iPacket.Length < iPacket.FinalLength)
                {
                    iPacket.PacketCount = -1;
                }

                // Check the CRC data
                if (iPacket.PacketCount != -1)
                {
                    // Cast the data
                    i = 0;
                    do
                    {
                        TempNum[i] = Buffer[i];
                        i = i + 1;
                    } while (i < 16);

                    if (oAES != null)
                        oAES.Decrypt(TempNum);
                    string varData = Encoding.ASCII.GetString(iPacket.Buffer, 0, iPacket.FinalLength);
                    NXTTestResponseEventArgs NXTEvent = new NXTTestResponseEventArgs(serialNumber, sCode, iPacket.Buffer, (byte)0xf6, iPacket.Location);
                    NXTTestResponse(NXTEvent);
                    oLargePackets.Remove(sCode);
                }
            }
            else if (iPacket.Length <= iPacket.FinalLength)
            {
                // Check the last packet count
                int LastPacketCount = iPacket.PacketCount;
                if (LastPacketCount > -1)
                {
                    if (LastPacketCount == iLocation - 1)
                    {
                        iPacket.PacketCount = iLocation;
                        i = 0;
                        byte* bufData3 = Buffer + 11;
                        do
                        {
                            TempNum[i] = bufData3[i];
                            i = i + 1;
                        } while (i < 16);

                        // Decrypt
                        if (oAES != null)
                        {
                            TempNum = oAES.Decrypt(TempNum);
                        }

                        i = 0;
                        int bufOffset = iLocation * 16 - 16;
                        do
                        {
                            // Transfer over the buffer
                            iPacket.Buffer[bufOffset + i] = TempNum[i];
                            i = i + 1;
                        } while (i < 16);
                        iPacket.Length = iPacket.Length + 16;
                    }
                    else if (LastPacketCount < iLocation)
                    {
                        iPacket.PacketCount = -1;
                    }
                }
            }
        }
    }

    /// <summary>Builds Channel Message (Firmware revision 1.3)</summary>
    /// <param name="Buffer">The buffer</param>
    private unsafe void BuildChannelMessage(byte* Buffer)
    {
        // Make an appropriate long storage
        byte[] TempNum = new byte[3];

        // Translate the value
        TempNum[0] = Buffer[3];
        TempNum[1] = Buffer[4];
        TempNum[2] = Buffer[5];
        // Return the value where the position 1 is the bit number and position 2 is the value of the bit
        Channel = Encoding.ASCII.GetString(TempNum, 0, 3);
    }

    /// <summary>Builds the Alpha Data Message, B528</summary>
    /// <param name="Buffer">The buffer being processed</param>
    private unsafe void BuildAlphaDataMsg(byte* Buffer)
    {
        // Needed to decode the data
        int i;
        // The storage areas for the data
        byte[] TempNum = new byte[16];

        // Decode the option code, 6 bytes, get the option code
        i = 0;
        do
        {
            TempNum[i] = Buffer[i + 3];
            i = i + 1;
        } while (i < 6);
        string method = Encoding.ASCII.GetString(TempNum, 0, 6);
        // Skip over six, las 4 LLLL, get just 16 bytes
        i = 0;
        do
        {
            TempNum[i] = Buffer[i + 11];
            i = i + 1;
        } while (i < 16);

        // Now, Convert
        string answer = MakeString(TempNum, 0, 16, caXRMap);
        HIDResponseEventArgs Response = new HIDResponseEventArgs(serialNumber, method, answer);

        // Transform the event to the parent form
        AlphaDataData(Response);
    }

    /// <summary>Builds the Alpha Data NXT Message, B528</summary>
    /// <param name="Buffer">The buffer being processed</param>
    private unsafe void BuildAlphaDataNXTMsg(byte* Buffer)
    {
        // Needed to decode the data
        int i;
        // The storage areas for the data
        byte[] TempNum = new byte[16];

        // Decode the option code, 6 bytes, get the option code
        i = 0;
        do
        {
            TempNum[i] = Buffer[i + 3];
            i = i + 1;
        } while (i < 6);
        string method = Encoding.ASCII.GetString(TempNum, 0, 6);
        // Skip over six, las 4 LLLL, get just 16 bytes
        i = 0;
        do
        {
            TempNum[i] = Buffer[i + 11];
            i = i + 1;
        } while (i < 16);

        // Now, Convert
        string answer = MakeString(TempNum, 0, 16, caNXTMap);
        HIDResponseEventArgs Response = new HIDResponseEventArgs(serialNumber, method, answer);

        // Transform the event to the parent form
        AlphaDataData(Response);
    }

    /// <summary>Builds a presenter message for the instructor.</summary>
    /// <param name="Buffer">The buffer to build it from.</param>
    private unsafe void BuildPresenterMsg(byte* Buffer)
    {
        // Needed to decode the data
        int i;
        // The storage areas for the data
        byte[] TempNum = new byte[16];
        int raw_int;

        // Decode the option code, 6 bytes, get the option code
        i = 0;
        do
        {
            TempNum[i] = Buffer[i + 3];
            i = i + 1;
        } while (i < 6);
        string method = Encoding.ASCII.GetString(TempNum, 0, 6);

        raw_int = Buffer[26];
        if (raw_int < 32)
        {
            TempNum[0] = (byte) (raw_int + 48);
        }
        else
        {
            TempNum[0] = (byte)raw_int;
        }
        string answer = Encoding.ASCII.GetString(TempNum, 0, 1);
        HIDResponseEventArgs Response = new HIDResponseEventArgs(serialNumber, method, answer);

        // Transform the event to the parent form
        PresentationData(Response);
    }

    /// <summary>Builds the 18 byte Multi Digit message simply allowing a digit to be recorded from 0 - 16</summary>
    /// <param name="Buffer">The buffer being processed</param>
    private unsafe void BuildMultiDigitMsg(byte* Buffer)
    {
        // Needed to decode the data
        int i;
        // The storage areas for the data
        byte[] TempNum = new byte[16];

        // Decode the option code, 6 bytes, get the option code
        i = 0;
        do
        {
            TempNum[i] = Buffer[i + 3];
            i = i + 1;
        } while (i < 6);
        string method = Encoding.ASCII.GetString(TempNum, 0, 6);
        // Skip over six, las 4 LLLL, get just 16 bytes
        i = 0;
        do
        {
            TempNum[i] = Buffer[i + 11];
            i = i + 1;
        } while (i < 16);
        string value = Encoding.ASCII.GetString(TempNum, 0, 16);
        HIDResponseEventArgs Response = new HIDResponseEventArgs(serialNumber, method, value);

        // Transform the event to the parent form
        MultiDigitData(Response);
    }

    /// <summary>Builds the Question Data Message, B524</summary>
    /// <param name="Buffer">The buffer being processed</param>
    private unsafe void BuildQuestionDataMsg(byte* Buffer)
    {
        // Needed to decode the data
        int i;
        // The storage areas for the data
        byte[] TempNum = new byte[16];

        // Decode the option code, 6 bytes, get the option code
        i = 0;
        byte* BufferOffset = Buffer + 3;
        do
        {
            TempNum[i] = BufferOffset[i];
            i = i + 1;
        } while (i < 6);
        string method = Encoding.ASCII.GetString(TempNum, 0, 6);
        // Skip over six, las 4 LLLL, get just 16 bytes
        i = 0;
        byte* BufOffset = Buffer + 11;
        do
        {
            TempNum[i] = BufOffset[i];
            i = i + 1;
        } while (i < 16);

        // Assume XRMap should start at 0x50 when a NXT is not around.
        string answer = MakeString(TempNum, 0, 16, caXRMap);
        HIDResponseEventArgs Response = new HIDResponseEventArgs(serialNumber, method, answer);

        // Transform the event to the parent form
        QuestionDataData(Response);
    }

    /// <summary>Builds the User Data Multi-part Message #2, B529</summary>
    /// <param name="Buffer">The buffer being processed</param>
    private unsafe void BuildUserDataMsg2(byte* Buffer, int Length, int StartIndex)
    {
        // Needed to decode the data
        int i;
        PacketData iPacket = null;
        byte[] TempNum = new byte[16];
        string FinalValue;
        int iLocation = (Buffer[9] * 100) + Buffer[10];

        // Decode the option code, 6 bytes, get the option code
        i = 0;
        do
        {
            TempNum[i] = Buffer[3 + i];
            i = i + 1;
        } while (i < 6);
        string method = Encoding.ASCII.GetString(TempNum, 0, 6);

        // Big decision making, is this a new packet, send, or in route
        if (!oLargePackets.ContainsKey(method))
        {
            iPacket = new PacketData();
            iPacket.Buffer = new byte[2048];
            iPacket.Length = 0;
            iPacket.FinalLength = 0;
            oLargePackets.Add(method, iPacket);
        }
        else
        {
            // Load the packet based off extended user data mode
            oLargePackets.TryGetValue(method, out iPacket);
        }

        if (iLocation == 0)
        {
            // Big packet start reading
            iPacket.Length = 0;

            // Make the buffer the new value
            i = 6;
            do
            {
                TempNum[i] = Buffer[i + 3];
                i = i + 1;
            } while (i < 16);

            // Data interpretation
            iPacket.PacketCount = 0;
            string oCode = Encoding.ASCII.GetString(TempNum, 8, 4);
            iPacket.FinalLength = Convert.ToInt32(oCode);
            iPacket.Buffer = new byte[iPacket.FinalLength + 16];
        }
        else if (iLocation == 25755)
        {
            // In xrusrxtd mode, check for the overflow
            int iCheckSum = 0;
            if (iPacket.Length < iPacket.FinalLength)
            {
                iPacket.PacketCount = -1;
            }

            // Check checksum
            if (iPacket.PacketCount != -1)
            {
                // Check the checksum
                i = 0;
                if (iPacket.Length > 0)
                {
                    byte[] iData = iPacket.Buffer;
                    do
                    {
                        iCheckSum = iData[i] + iCheckSum;
                        i = i + 1;
                    } while (i < iPacket.Length);
                }

                iCheckSum = iCheckSum % 256;
            }

            // Do the message stuff.
            if (iCheckSum == Buffer[14] && iPacket.PacketCount != -1 && (!_FailCRC))
            {

                // Process the data now. Get the data.
                i = 0;
                byte[] iData = iPacket.Buffer;

                int label;
                string label_data;

                // Assign all labels
                label = 0;
                label_data = "";
                StartIndex = 0;

                // Chop the stream
                string forename = label_data;
                string surname = label_data;
                string message = label_data;

                if (iPacket.FinalLength > 0)
                {
                    do
                    {
                        if (iData[i] == 9)
                        {
                            // Isolate the string into its proper categories.
                            if (label == 0)
                            {
                                forename = MakeString(iPacket.Buffer, StartIndex, i - StartIndex, caXRMap);
                            }
                            else if (label == 1)
                            {
                                surname = MakeString(iPacket.Buffer, StartIndex, i - StartIndex, caXRMap);
                            }
                            else if (label == 2)
                            {
                                // The type field is not used.
                                MakeString(iPacket.Buffer, StartIndex, i - StartIndex, caXRMap);
                            }
                            StartIndex = i + 1;
                            // Spot to start at
                            label = label + 1;
                        }
                        i = i + 1;
                    } while (i < iPacket.FinalLength);
                }

                // Make sure we get the last name in the message.
                message = MakeString(iPacket.Buffer, StartIndex, i - StartIndex, caXRMap);

                // Send back the message, \t will not work anywhere
                FinalValue = forename + "\t" + surname + "\t" + message;
                HIDResponseEventArgs Response = new HIDResponseEventArgs(serialNumber, method, FinalValue);

                // Transform the event to the parent form
                UserDataData(Response);
            }

            // Assume we are always deleting when we are done assuming the user is done
            oLargePackets.Remove(method);
        }
        else if (iPacket.Length < iPacket.FinalLength)
        {
            // Pop on the rest of the short packet
            i = 0;
            do
            {
                iPacket.Buffer[iPacket.Length + i] = Buffer[i + 11];

                i = i + 1;
            } while (i < 16);

            // Check the last packet count
            int LastPacketCount = iPacket.PacketCount;

            // if there is a packet in route then make sure the next one is added if not then trash the line
            if (LastPacketCount > -1)
            {
                int bufCalc = Buffer[9] * 255 + Buffer[10];
                if (LastPacketCount == bufCalc - 1)
                {
                    iPacket.PacketCount = bufCalc;
                }
                else if (LastPacketCount < iLocation)
                {
                    iPacket.PacketCount = -1;
                }
            }

            iPacket.Length = iPacket.Length + 16;
        }
        else
        {
            iPacket.PacketCount = -1;
        }
    }

    /// <summary>Builds the User Data Multi-part Message #1, B520</summary>
    /// <param name="Buffer">The buffer being processed</param>
    private unsafe void BuildSingleDataMsg(byte* Buffer, int Length, int StartIndex)
    {
        // Needed to decode the data
        int i;
        PacketData iPacket = null;
        string oCode;
        int iLocation = (Buffer[9] * 100) + Buffer[10];

        // Grab the code used to differentiate the time component
        byte[] iBuffer = new byte[24];
        i = 0;
        do
        {
            iBuffer[i] = Buffer[3 + i];
            i = i + 1;
        } while (i < 6);
        string sCode = Encoding.ASCII.GetString(iBuffer, 0, 6);

        // Big decision making, is this a new packet, send, or in route
        if (!oLargePackets.ContainsKey(sCode))
        {
            iPacket = new PacketData();
            iPacket.Buffer = new byte[2048];
            iPacket.Length = 0;
            iPacket.FinalLength = 0;
            oLargePackets.Add(sCode, iPacket);
        }
        else
        {
            // Load the packet based off extended user data mode
            oLargePackets.TryGetValue(sCode, out iPacket);
        }

        if (iLocation == 0)
        {
            // Big packet start reading
            iPacket.Length = 0;

            // Make the buffer the new value
            i = 6;
            do
            {
                iBuffer[i] = Buffer[i + 3];
                i = i + 1;
            } while (i < 20);

            iPacket.PacketCount = 0;
            oCode = Encoding.ASCII.GetString(iBuffer, 8, 4);
            iPacket.FinalLength = Convert.ToInt32(oCode);
            iPacket.Code = Encoding.ASCII.GetString(iBuffer, 12, 8);
            iPacket.Buffer = new byte[iPacket.FinalLength + 16];
        }
        else if (iLocation == 25755)
        {
            // In xrusrxtd mode, check for the overflow
            int iCheckSum = 0;
            oCode = "";

            // Check checksum
            if (iPacket.PacketCount != -1)
            {
                // Check the checksum
                i = 0;
                if (iPacket.Length > 0)
                {
                    byte[] iData = iPacket.Buffer;
                    do
                    {
                        iCheckSum = iData[i] + iCheckSum;
                        i = i + 1;
                    } while (i < iPacket.Length);
                }

                iCheckSum = iCheckSum % 256;
            }

            // Do the message stuff.
            if (iCheckSum == Buffer[14] && iPacket.PacketCount != -1 && (!_FailCRC))
            {
                oCode = Encoding.ASCII.GetString(iPacket.Buffer, 0, iPacket.FinalLength);
                HIDResponseEventArgs Response = new HIDResponseEventArgs(serialNumber, sCode, oCode, iPacket.Code, 0);

                SingleDigitTestData(Response);
            }

            // Assume we are always deleting when we are done assuming the user is done
            oLargePackets.Remove(sCode);
        }
        else if (iPacket.Length < iPacket.FinalLength)
        {
            i = 0;
            byte* bufEnd = Buffer + 11;
            do
            {
                // Pop on the rest of the short packet
                iPacket.Buffer[iPacket.Length + i] = bufEnd[i];
                i = i + 1;
            } while (i < 16);

            // Check the last packet count
            int LastPacketCount = iPacket.PacketCount;

            // If there is a packet in route then make sure the next one is added if not then trash the line
            if (LastPacketCount > -1)
            {
                int bufCalc = Buffer[9] * 255 + Buffer[10];
                if (LastPacketCount == (bufCalc - 1))
                {
                    iPacket.PacketCount = bufCalc;
                }
                else
                {
                    iPacket.PacketCount = -1;
                }
            }
            iPacket.Length = iPacket.Length + 16;
        }
        else
        {
            iPacket.PacketCount = -1;
        }

    }

    /// <summary>Builds a multi-part packet message</summary>
    /// <param name="Length">The message type, used to choose the event to raise</param>
    /// <param name="Buffer">The buffer being processed</param>
    /// <param name="StartIndex">The start index, if we are instantiating the message the length is set to 0</param>
    /// <param name="MessageID">The message identifier</param>
    private unsafe void BuildLargePacketMsg(int Length, byte* Buffer, int StartIndex, int MessageID)
    {
        // Needed to decode the data
        int i;
        PacketData iPacket = null;
        byte[] iBuffer;
        string answer;
        string oCode;
        string sCode;
        int iLocation = (Buffer[9] * 100) + Buffer[10];

        // Grab the code used to differentiate the time component
        iBuffer = new byte[24];
        i = 0;
        do
        {
            iBuffer[i] = Buffer[3 + i];
            i = i + 1;
        } while (i < 6);
        sCode = Encoding.ASCII.GetString( iBuffer, 0, 6);

        // Big decision making, is this a new packet, send, or in route
        if (!oLargePackets.ContainsKey(sCode))
        {
            iPacket = new PacketData();
            iPacket.Buffer = new byte[2048];
            iPacket.Length = 0;
            iPacket.FinalLength = 0;
            oLargePackets.Add(sCode, iPacket);
        }
        else
        {
            // Load the packet based off extended user data mode
            oLargePackets.TryGetValue(sCode, out iPacket);
        }

        if (iLocation == 0)
        {
            // Big packet start reading
            iPacket.Length = 0;

            // Make the buffer the new value
            i = 6;
            do
            {
                iBuffer[i] = Buffer[i + 3];
                i = i + 1;
            } while (i < 20);

            iPacket.PacketCount = 0;
            oCode = Encoding.ASCII.GetString(iBuffer, 8, 4);
            iPacket.FinalLength = Convert.ToInt32(oCode);
            iPacket.Code = Encoding.ASCII.GetString(iBuffer, 12, 8);
            iPacket.Buffer = new byte[iPacket.FinalLength + 16];
        }
        else if (iLocation == 25755)
        {
            // In xrusrxtd mode, check for the overflow 
            int iCheckSum = 0;
            if (iPacket.Length < iPacket.FinalLength)
            {
                iPacket.PacketCount = -1;
            }

            // Check checksum
            if (iPacket.PacketCount != -1)
            {
                // Check the checksum
                i = 0;
                int iTemp = iPacket.FinalLength;
                if (0 < iTemp)
                {
                    byte[] iData = iPacket.Buffer;
                    do
                    {
                        iCheckSum = iData[i] + iCheckSum;
                        i = i + 1;
                    } while (i < iTemp);
                }

                iCheckSum = iCheckSum % 256;
            }

            i = 0;
            do
            {
                iBuffer[i] = Buffer[i];
                i = i + 1;
            } while (i < 24);
            // Summary
            answer = MakeString(iPacket.Buffer, 0, iPacket.FinalLength, caNXTMap);
            int iRetVal;

            if ( (iCheckSum == Buffer[14]) && iPacket.PacketCount != -1 && (!_FailCRC))
            {
                iRetVal = 0;
            }
            else
            {
                iRetVal = 1;
            }
            HIDResponseEventArgs Response = new HIDResponseEventArgs(serialNumber, sCode, answer, iPacket.Code, iRetVal);

            // Switch
            switch (Length)
            {
                // Fire the event for Multi-Digit mode (only 0 or 1 byte issue)
                case 0x6D:
                    MultiDigitTestData(Response);
                    break;
                // Fire the event for Question Data
                case 0x80:
                    QuestionDataData(Response);
                    break;
                // Fire the event for Alpha Data
                case 0x86:
                    AlphaDataData(Response);
                    break;
            }

            // Assume we are always deleting when we are done assuming the user is done
            oLargePackets.Remove(sCode);
        }
        else if ((iPacket.Length <= iPacket.FinalLength))
        {
            // Check the last packet count
            int LastPacketCount = iPacket.PacketCount;
            if (LastPacketCount > -1)
            {
                if (LastPacketCount == iLocation - 1)
                {
                    iPacket.PacketCount = iLocation;
                    i = 0;
                    byte* bufData = Buffer + 11;
                    int bufOffset = iLocation * 16 - 16;
                    do
                    {
                        // Transfer over the buffer
                        iPacket.Buffer[bufOffset + i] = bufData[i];
                        i = i + 1;
                    } while (i < 16);
                    iPacket.Length = iPacket.Length + 16;
                }
                else if ((LastPacketCount < iLocation))
                {
                    iPacket.PacketCount = -1;
                }
            }
        }
        else
        {
            iPacket.PacketCount = -1;
        }
    }
    #endregion

    #region Data Reduction Helpers
    /// <summary>Convert the long packet back to a normal packet</summary>
    /// <param name="Buffer">Buffer to shrink</param>
    /// <param name="Length">Module length</param>
    /// <remarks>Pop off the header and the end stuff</remarks>
    private unsafe byte[] GetNetBytes(byte* Buffer, int Length)
    {
        // The local value
        int i;
        byte[] oRet = new byte[Length];

        // Don't copy the first two bytes
        i = 0;
        if (0 < Length)
        {
            byte* bufSubBuffer = Buffer + 2;
            do
            {
                oRet[i] = bufSubBuffer[i];
                i = i + 1;
            } while (i < Length);
        }
        return oRet;
    }

    /// <summary>Convert the long packet back to a normal packet</summary>
    /// <param name="Buffer">Buffer to shrink</param>
    /// <param name="Length">Module length</param>
    /// <remarks>Pop off the header and the end stuff</remarks>
    private unsafe byte[] CopyNetBytes(byte* Buffer, int Length)
    {
        // The local value
        int i;
        byte[] oRet = new byte[Length];

        // Don't copy the first two bytes
        i = 0;
        if (0 < Length)
        {
            byte* bufSubBuffer = Buffer + 2;
            do
            {
                oRet[i] = bufSubBuffer[i];
                i = i + 1;
            } while (i < Length);
        }
        return oRet;
    }

    /// <summary>Makes a string using the given character map</summary>
    /// <param name="Data">The data array to use</param>
    /// <param name="iStart">The start index</param>
    /// <param name="iCount">How many characters to process</param>
    /// <returns>A string object</returns>
    private string MakeString(byte[] Data, int iStart, int iCount, char[] Map)
    {
        int i;

        // The character array to use.
        char[] oRet = new char[iCount];

        if (Map.Length == 0)
        {
            // No character map, use the raw values.
            i = 0;
            if (0 < iCount)
            {
                do
                {
                    oRet[i] = Convert.ToChar(Data[i + iStart]);
                    i = i + 1;
                } while (i < iCount);
            }
        }
        else
        {
            // Translate through the character map
            i = 0;
            if (0 < iCount)
            {
                do
                {
                    oRet[i] = Map[(int)Data[i + iStart]];
                    i = i + 1;
                } while (i < iCount);
            }
        }
        return new string(oRet);
    }
    #endregion
    #region Dispose Synax

    /// <summary>clean up resources on garbage collection</summary>
    protected virtual void Dispose(bool disposing)
    {
        // Release the receiver resources.
        if (disposing)
        {
            CloseDevice();
        }
    }

    /// <summary>
    /// Dispose of the unmanaged resources
    /// </summary>
    public void Dispose()
    {
        // Close the used devices
        Dispose(true);
        // Assure data is nullfied and no other processing touches it
        GC.SuppressFinalize(this);
    }
    #endregion
}
