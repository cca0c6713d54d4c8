/*
 * Configures a serial receiver for "RF" devices and turns received packet bytes into receiver
 * events. The constructor sets the line parameters, creates a receive buffer and three lists, then
 * queries the device version. The Parse methods read fields at fixed byte offsets, and most return
 * the number of bytes consumed, or 0 when the command byte or length does not match. Key,
 * question, presentation, multi-digit and alpha packets raise an event at once. User data and the
 * two test-data kinds arrive as a series of packets gathered in a per-kind list of LargePacketData
 * keyed by device id: an opening packet starts an entry, data packets append to it, and a closing
 * packet raises the event and removes the entry.
 */
using System;
using System.Text;
using System.Runtime.InteropServices;
using System.Collections;

internal partial class RF : RIReceiver
{
    #region fields

    /// <summary>
    /// Value assigned to the base Type property in the constructor.
    /// </summary>
    private static string DeviceTypeRF = "RF";
    private CRecvBuffer recvBuff;

    /// <summary>
    /// Holds in-progress user-data transfers. The opening-packet branch removes any earlier entry
    /// for the same device id before adding, so each device has at most one entry here.
    /// </summary>
    private ArrayList pLicenseArray;
    /// <summary>
    /// In-progress multi-digit test transfers, with one entry per device id, managed the same way
    /// as pLicenseArray.
    /// </summary>
    private ArrayList pMultiDigitTestDataArray;
    /// <summary>
    /// In-progress single-digit test transfers, with one entry per device id, managed the same way
    /// as pLicenseArray.
    /// </summary>
    private ArrayList pSingleDigitTestDataArray;

    private int maxRetries;
    #endregion

    #region public members
    /// <summary>
    /// The base is built first, then the line settings, lists and an 8192-byte receive buffer.
    /// GetDeviceVersion runs last, so it already sees the configured settings.
    /// </summary>
    public RF(int device)
        : base(device, false)
    {
        maxRetries = 3;
        // Becomes true only after every step, including GetDeviceVersion, has returned. An
        // exception leaves it false.
        bool bInitFinished = false;
        try
        {
            this.Type = DeviceTypeRF;
            this.BaudRate = (uint)100000;
            this.DataBits = 8;
            this.StopBits = 0;
            this.Parity = 0;
            this.pLicenseArray = new ArrayList();
            this.pMultiDigitTestDataArray = new ArrayList();
            this.pSingleDigitTestDataArray = new ArrayList();
            this.recvBuff = new CRecvBuffer(8192);
            GetDeviceVersion();
            bInitFinished = true;
        }
        finally
        {
            // On a failed construction the base resources are released here, and the exception
            // still propagates to the caller.
            if (!bInitFinished)
            {
                base.Dispose(true);
            }
        } 
    }
	#endregion

    #region private members
    /// <summary>
    /// Empties the three transfer lists. RemoveRange(0, Count) on an empty list does nothing.
    /// </summary>
    private void DisposeArrayLists()
    {
        pLicenseArray.RemoveRange(0, pLicenseArray.Count);
        pMultiDigitTestDataArray.RemoveRange(0, pMultiDigitTestDataArray.Count);
        pSingleDigitTestDataArray.RemoveRange(0, pSingleDigitTestDataArray.Count);
    }
	#endregion

    #region overrides
    /// <summary>
    /// Ending a correct poll needs nothing beyond the ordinary poll end.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    protected override bool EndCorrectPollCommand()
    {
        return this.EndPollCommand();
    }

    /// <summary>
    /// Test commands finish the same way as a poll, through EndPollCommand.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    protected bool EndTestCommand()
    {
        return this.EndPollCommand();
    }

    /// <summary>
    /// Only records the mode. Nothing is sent to the device here.
    /// </summary>
    protected override void SetReceiveMode(int value)
    {
        this.receiveMode = value;
    }

    /// <summary>
    /// Widens each byte straight to a char, with no encoding, so byte values 0–255 become
    /// U+0000–U+00FF.
    /// </summary>
    unsafe private string BufferToString(Byte* buffer, int length)
    {
        int i;

        StringBuilder sb = new StringBuilder();

        for (i = 0; i < length; ++i)
            sb = sb.Append((char)(buffer[i]));

        return sb.ToString();
    }

    /// <summary>
    /// Old key packets are 10 bytes long, with the key character at offset 8. Fewer than 10 bytes
    /// returns 0 and consumes nothing. A space means no key, so no event is raised, but the 10
    /// bytes are still consumed.
    /// </summary>
    unsafe private int ParseOldKeydataPacket(byte command, string deviceId, byte* buffer, int length)
    {
        if (length < 10)
            return 0;
        StringBuilder st = new StringBuilder();
        st = st.Append((char)(buffer[8]));
        string str = st.ToString();
        if (str != " ")
        {
            ResponseEventArgs ea = new ResponseEventArgs(base.SerialNumber, deviceId, str);
            this.ReceiverResponse(ea);
        }
        return 10;
    }

    /// <summary>
    /// Newer key packets are 11 bytes long, with the key at offset 9. It returns 11 whether or not
    /// the command and length matched and an event was raised.
    /// </summary>
    unsafe private int ParseKeydataPacket(byte command, string deviceId, byte* buffer, int length)
    {
        if (command == 0x6B && length >= 11) //RI_CMD_SEND_KEYDATA
        {
            StringBuilder st = new StringBuilder();
            st = st.Append((char)(buffer[9]));
            string str = st.ToString();
            if (str != " ")
            {
                ResponseEventArgs ea = new ResponseEventArgs(base.SerialNumber, deviceId, str);
                this.ReceiverResponse(ea);
            }
        }
        return 11;
    }

    /// <summary>
    /// User-data transfer for command 101. Bytes 9 and 10 select the packet role: both 0 opens,
    /// both 0xFF closes, and anything else is a data packet with sequence byte9*100+byte10. The
    /// return value is 24, 19 or 28 bytes consumed, or 0 when the command is not 101 or the packet
    /// is too short for its role.
    /// </summary>
    unsafe private int ParseUserData(byte command, string deviceId, byte* buffer, int length)
    {
        int r = 0;

        if (command == 101 && length >= 11)	// RI_CMD_SEND_USERDATA
        {
            int seq;
            byte b;

            StringBuilder st = new StringBuilder();
            for (int i = 0; i < 2; ++i)
                st.Append((char)(buffer[9 + i]));
            string controlNumber = st.ToString();

            byte first = buffer[9];//bCh
            b = buffer[10];//bCl
            // command1 is 0 only when both bytes are zero and 0xFFFF only when both are 0xFF, so
            // those two values pick the open and close branches.
            int command1 = (first << 8) + b;

            // Example: bytes 2 and 5 give seq 2*100+5 = 205. The pair 0xFF,0xFF is forced to
            // 65535.
            if ((first == 0xFF) && (b == 0xFF))
                seq = 65535;
            else
                seq = buffer[9] * 100 + b;
            LargePacketData pd;
            if (command1 == 0) // command.
            {
                // Opening packet: bytes 11–14 carry the total length as four hex characters, and
                // bytes 15–17 carry a three-character name.
                if (length >= 24)
                {
                    StringBuilder st1 = new StringBuilder();
                    int k;
                    unsafe
                    {
                        for (k = 0; k < 4; ++k)
                            st1.Append((char)(buffer[(11 + k)]));
                    }
                    string len = st1.ToString();

                    st1 = new StringBuilder();
                    unsafe
                    {
                        for (k = 0; k < 3; ++k)
                            st1.Append((char)(buffer[(15 + k)]));
                    }
                    string name = st1.ToString();

                    // Convert.ToInt16 with base 16 parses the hex length, so "00A0" gives 160.
                    // Text that is not hex throws FormatException out of this method.
                    pd = new LargePacketData(deviceId, name, System.Convert.ToInt16(len, 16));

                    int i;
                    // Drops any unfinished transfer from the same device, so a restart replaces it
                    // rather than adding a second entry.
                    for (i = 0; i < pLicenseArray.Count; ++i)
                    {
                        if ((this.pLicenseArray[i] as LargePacketData).SerialNumber == deviceId)
                        {
                            this.pLicenseArray.RemoveAt(i);
                            break;
                        }
                    }
                    this.pLicenseArray.Add(pd);
                    r = 24;
                }
            }
            else if (command1 == 0xFFFF) // close.
            {
                if (length >= 24)
                {
                    // Closing packet: its single data character is at offset 14.
                    st = new StringBuilder();
                    st.Append((char)(buffer[14]));
                    string data = st.ToString();
                    int i;
                    // Adds the final character to the device's entry and passes Add's result and
                    // the gathered Data to the UserData event. The entry is then removed. With no
                    // entry for the device, no event is raised, yet 19 is still returned.
                    for (i = 0; i < pLicenseArray.Count; ++i)
                    {
                        if ((this.pLicenseArray[i] as LargePacketData).SerialNumber == deviceId)
                        {
                            int result = ((LargePacketData)this.pLicenseArray[i]).Add((byte)seq, data);
                            UserDataEventArgs ea = new UserDataEventArgs(base.SerialNumber, deviceId, (this.pLicenseArray[i] as LargePacketData).Data, result);
                            this.UserData(ea);
                            this.pLicenseArray.RemoveAt(i);
                            break;
                        }
                    }
                    r = 19;
                }
            }
            else
            {
                // Data packet: 16 characters from offsets 11–26 are added to the device's entry
                // under the byte-cast sequence. If the device has no entry, the data is dropped.
                if (length >= 28)
                {
                    string data = this.ExtractString(buffer, 11, 16);
                    int i;
                    for (i = 0; i < pLicenseArray.Count; ++i)
                    {
                        if ((this.pLicenseArray[i] as LargePacketData).SerialNumber == deviceId)
                        {
                            ((LargePacketData)this.pLicenseArray[i]).Add((byte)seq, data);
                            break;
                        }
                    }
                    r = 28;
                }
            }
        }
        return r;
    }

    /// <summary>
    /// Question answer for command 113: a single character at offset 26. When an event is raised,
    /// the whole length is consumed. A space returns 0.
    /// </summary>
    unsafe private int ParseQuestionData(byte command, string deviceId, byte* buffer, int length)
    {
        int r = 0;

        if (command == 113 && length >= 27) // RI_CMD_SEND_QUESTION
        {
            StringBuilder st = new StringBuilder();
            st = st.Append((char)(buffer[26]));
            string str = st.ToString();
            if (str != " ")
            {
                QuestionsEventArgs ea = new QuestionsEventArgs(base.SerialNumber, deviceId, str);
                this.QuestionData(ea);
                r = length;
            }
        }
        return r;
    }

    /// <summary>
    /// Presentation data for command 0x70, laid out and returned exactly like ParseQuestionData.
    /// </summary>
    unsafe private int ParsePresentationData(byte command, string deviceId, byte* buffer, int length)
    {
        int r = 0;

        if (command == 0x70 && length >= 27)	// RI_CMD_SEND_PRESENTATION
        {
            StringBuilder st = new StringBuilder();
            st = st.Append((char)(buffer[26]));
            string str = st.ToString();
            if (str != " ")
            {
                PresentationEventArgs ea = new PresentationEventArgs(base.SerialNumber, deviceId, str);
                this.PresentationData(ea);
                r = length;
            }
        }
        return r;
    }

    /// <summary>
    /// Multi-digit answer for command 0x6D: a 16-character field at offsets 11–26, compared whole
    /// against a single space. When the event is raised, all of length is returned.
    /// </summary>
    unsafe private int ParseMultiDigitData(byte command, string deviceId, byte* buffer, int length)
    {
        int r = 0;

        int i;
        if (command == 0x6D && length >= 27) // RI_CMD_SEND_MULTIDIGITDATA
        {
            StringBuilder sd = new StringBuilder();
            for (i = 0; i < 16; ++i)
                sd = sd.Append((char)(buffer[(11 + i)]));
            string str = sd.ToString();
            if (str != " ")
            {
                MultiDigitEventArgs ea = new MultiDigitEventArgs(base.SerialNumber, deviceId, str);
                this.MultiDigitData(ea);
                r = length;
            }
        }
        return r;
    }

    /// <summary>
    /// Alpha answer for command 0x61, with the same 16-character layout and return rule as
    /// ParseMultiDigitData.
    /// </summary>
    unsafe private int ParseAlphaData(byte command, string deviceId, byte* buffer, int length)
    {
        int r = 0;

        int i;
        if (command == 0x61 && length >= 27) // RI_CMD_SEND_ALPHADATA
        {
            StringBuilder sd = new StringBuilder();
            for (i = 0; i < 16; ++i)
                sd = sd.Append((char)(buffer[(11 + i)]));
            string str = sd.ToString();
            if (str != " ")
            {
                AlphaDataEventArgs ea = new AlphaDataEventArgs(base.SerialNumber, deviceId, str);
                this.AlphaDataData(ea);
                r = length;
            }
        }
        return r;
    }

    /// <summary>
    /// Single-digit test transfer for command 0x74. It follows ParseUserData's open, data and close
    /// framing and byte counts, with two differences: the opening name is eight characters at
    /// offsets 15–22, and entries live in pSingleDigitTestDataArray.
    /// </summary>
    unsafe private int ParseSingleDigitTestData(byte command, string deviceId, byte* buffer, int length)
    {
        int r = 0;

        if (command == 0x74 && length >= 11) // RI_CMD_SEND_SINGLEDIGITTESTDATA
        {
            int seq;
            byte b;

            StringBuilder st = new StringBuilder();
            for (int i = 0; i < 2; ++i)
                st.Append((char)(buffer[9 + i]));
            string controlNumber = st.ToString();

            byte first = buffer[9];//bCh
            b = buffer[10];//bCl
            int command1 = (first << 8) + b;

            if ((first == 0xFF) && (b == 0xFF))
                seq = 65535;
            else
                seq = buffer[9] * 100 + b;
            LargePacketData pd;
            if (command1 == 0) // command.
            {
                if (length >= 24)
                {
                    StringBuilder st1 = new StringBuilder();
                    int k;
                    unsafe
                    {
                        for (k = 0; k < 4; ++k)
                            st1.Append((char)(buffer[(11 + k)]));
                    }
                    string len = st1.ToString();

                    st1 = new StringBuilder();
                    unsafe
                    {
                        for (k = 0; k < 8; ++k)
                            st1.Append((char)(buffer[(15 + k)]));
                    }
                    string name = st1.ToString();

                    // The hex length parse behaves as in ParseUserData, so "0010" gives 16, and
                    // text that is not hex throws FormatException.
                    pd = new LargePacketData(deviceId, name, System.Convert.ToInt16(len, 16));

                    int i;
                    // Replaces an unfinished single-digit test transfer from the same device.
                    for (i = 0; i < pSingleDigitTestDataArray.Count; ++i)
                    {
                        if ((this.pSingleDigitTestDataArray[i] as LargePacketData).SerialNumber == deviceId)
                        {
                            this.pSingleDigitTestDataArray.RemoveAt(i);
                            break;
                        }
                    }
                    this.pSingleDigitTestDataArray.Add(pd);
                    r = 24;
                }
            }
            else if (command1 == 0xFFFF) // close.
            {
                if (length >= 24)
                {
                    st = new StringBuilder();
                    st.Append((char)(buffer[14]));
                    string data = st.ToString();
                    int i;
                    for (i = 0; i < pSingleDigitTestDataArray.Count; ++i)
                    {
                        // The close event also carries the entry's ControlNumber, which
                        // ParseUserData's event does not.
                        if ((this.pSingleDigitTestDataArray[i] as LargePacketData).SerialNumber == deviceId)
                        {
                            int result = ((LargePacketData)this.pSingleDigitTestDataArray[i]).Add((byte)seq, data);
                            SingleDigitTestDataEventArgs ea = new SingleDigitTestDataEventArgs(base.SerialNumber, deviceId, (this.pSingleDigitTestDataArray[i] as LargePacketData).ControlNumber, (this.pSingleDigitTestDataArray[i] as LargePacketData).Data, result);
                            this.SingleDigitTestData(ea);
                            this.pSingleDigitTestDataArray.RemoveAt(i);
                            break;
                        }
                    }
                    r = 19;
                }
            }
            else
            {
                // Data packets for unknown devices are consumed (28 bytes) but not stored.
                if (length >= 28)
                {
                    string data = this.ExtractString(buffer, 11, 16);
                    int i;
                    for (i = 0; i < pSingleDigitTestDataArray.Count; ++i)
                    {
                        if ((this.pSingleDigitTestDataArray[i] as LargePacketData).SerialNumber == deviceId)
                        {
                            ((LargePacketData)this.pSingleDigitTestDataArray[i]).Add((byte)seq, data);
                            break;
                        }
                    }
                    r = 28;
                }
            }
        }
        return r;
    }

    /// <summary>
    /// Multi-digit test transfer for command 0x78, identical in framing to ParseSingleDigitTestData
    /// except that it uses pMultiDigitTestDataArray and raises MultiDigitTestData.
    /// </summary>
    unsafe private int ParseMultiDigitTestData(byte command, string deviceId, byte* buffer, int length)
    {
        int r = 0;

        if (command == 0x78 && length >= 11) // RI_CMD_SEND_MULTIDIGITTESTDATA
        {
            int seq;
            byte b;

            StringBuilder st = new StringBuilder();
            for (int i = 0; i < 2; ++i)
                st.Append((char)(buffer[9 + i]));
            string controlNumber = st.ToString();


            byte first = buffer[9];//bCh
            b = buffer[10];//bCl
            int command1 = (first << 8) + b;

            if ((first == 0xFF) && (b == 0xFF))
                seq = 65535;
            else
                seq = buffer[9] * 100 + b;
            LargePacketData pd;
            if (command1 == 0) // command.
            {
                if (length >= 24)
                {
                    StringBuilder st1 = new StringBuilder();
                    int k;
                    unsafe
                    {
                        for (k = 0; k < 4; ++k)
                            st1.Append((char)(buffer[(11 + k)]));
                    }
                    string len = st1.ToString();

                    st1 = new StringBuilder();
                    unsafe
                    {
                        for (k = 0; k < 8; ++k)
                            st1.Append((char)(buffer[(15 + k)]));
                    }
                    string name = st1.ToString();

                    pd = new LargePacketData(deviceId, name, System.Convert.ToInt16(len, 16));

                    int i;
                    // Keeps at most one open multi-digit test transfer per device.
                    for (i = 0; i < pMultiDigitTestDataArray.Count; ++i)
                    {
                        if ((this.pMultiDigitTestDataArray[i] as LargePacketData).SerialNumber == deviceId)
                        {
                            this.pMultiDigitTestDataArray.RemoveAt(i);
                            break;
                        }
                    }
                    this.pMultiDigitTestDataArray.Add(pd);
                    r = 24;
                }
            }
            else if (command1 == 0xFFFF) // close.
            {
                if (length >= 24)
                {
                    st = new StringBuilder();
                    st.Append((char)(buffer[14]));
                    string data = st.ToString();
                    int i;
                    for (i = 0; i < pMultiDigitTestDataArray.Count; ++i)
                    {
                        // Raises the event with Add's result, then removes the entry, so a later
                        // data packet from this device finds no entry until a new opening packet
                        // arrives.
                        if ((this.pMultiDigitTestDataArray[i] as LargePacketData).SerialNumber == deviceId)
                        {
                            int result = ((LargePacketData)this.pMultiDigitTestDataArray[i]).Add((byte)seq, data);
                            MultiDigitTestDataEventArgs ea = new MultiDigitTestDataEventArgs(base.SerialNumber, deviceId, (this.pMultiDigitTestDataArray[i] as LargePacketData).ControlNumber, (this.pMultiDigitTestDataArray[i] as LargePacketData).Data, result);
                            this.MultiDigitTestData(ea);
                            this.pMultiDigitTestDataArray.RemoveAt(i);
                            break;
                        }
                    }
                    r = 19;
                }
            }
            else
            {
                if (length >= 28)
                {
                    string data = this.ExtractString(buffer, 11, 16);
                    int i;
                    for (i = 0; i < pMultiDigitTestDataArray.Count; ++i)
                    {
                        if ((this.pMultiDigitTestDataArray[i] as LargePacketData).SerialNumber == deviceId)
                        {
                            ((LargePacketData)this.pMultiDigitTestDataArray[i]).Add((byte)seq, data);
                            break;
                        }
                    }
                    r = 28;
                }
            }
        }
        return r;
    }

    /// <summary>
    /// Reads count bytes starting at startpos and widens each one to a char, with no bounds check
    /// against the packet length. Callers check length beforehand, for example length &gt;= 28
    /// before reading offsets 11–26.
    /// </summary>
    unsafe private string ExtractString(Byte* buffer, int startpos, int count)
    {
        int i;

        StringBuilder sb = new StringBuilder();

        for (i = 0; i < count; ++i)
            sb.Append((char)(buffer[startpos + i]));

        return sb.ToString();
    }

    /// <summary>
    /// With disposing true, the lists are cleared inside try so that base.Dispose(true) still runs
    /// if clearing throws. The false path leaves the managed lists untouched and only releases the
    /// base.
    /// </summary>
    protected override void Dispose([MarshalAs(UnmanagedType.U1)]bool disposing)
    {
        if (disposing)
        {
            try
            {
                DisposeArrayLists();
            }
            finally
            {
                base.Dispose(true);
            }
        }
        else
        {
            base.Dispose(false);
        }
    }
    #endregion
}
