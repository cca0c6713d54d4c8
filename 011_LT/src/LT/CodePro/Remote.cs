using System;
using System.Text;
using System.Net;
using System.Net.Sockets;
using System.Runtime.InteropServices;
using System.Threading;
using System.Diagnostics;

using static LT.CodePro.RIError;

namespace LT.CodePro
{
    /// <summary>
	/// Provides an API for ResponseCard(R) Remote receivers.
	/// </summary>
    internal class Remote : RIReceiver
    {
        //
        // Class variables
        //
        public static int defaultTimeout = 5000;
        static string DeviceTypeRemote = "Remote";
        private StringBuilder deviceId;

        private string strIPAddress;
        private int UDPPort;

        /// Holds the current index of the device ID being
        /// collected.
        private int deviceIdIndex;

        /// Holds the received response
        private StringBuilder response;

        /// Indicates if the device ID is completely collected.
        private bool deviceIdCollected;

        private int maxRetries;

        private Socket remote;
        private StateObject state;



        /// <summary>
        /// Constructor
        /// </summary>
        public Remote(int device, string strIPAddress, int udpPort) : base(device, true)
        {
            // Used as the expected value when checking StartRemoteServer's result.
            bool success = true;
            maxRetries = 3;

            // Both returns inside the try set this to true first, so the finally block disposes
            // the base receiver only when an exception escapes, not when the server start merely
            // returns false.
            bool e = false;
            try
            {
                Type = DeviceTypeRemote;
                deviceId = new StringBuilder(9);
                response = new StringBuilder(1);
                deviceIdIndex = 0;
                deviceIdCollected = false;
                this.strIPAddress = strIPAddress;
                UDPPort = udpPort;

                // When the server fails to start, LastError already holds the reason and
                // Description is left unset.
                if (StartRemoteServer() != success)
                {
                    e = true;
                    return;
                }

                Description = "ResponseCard(R) Remote Receiver";

                // Success
                e = true;
                return;
            }
            finally
            {
                if (!e)
                    base.Dispose(true);
            }
        }

        /// Class destructor
        protected override void Dispose(bool e)
        {
            if (e)
            {
                // Release managed resources
                if (remote != null && remote.Connected)
                {
                    // The exit command closes the socket only when the server acknowledges it with
                    // "x<EOF>".
                    CmdExit();
                }
            }

            // Free shared property state
            base.Dispose(e);
        }

        //
        // RIReceiver overrides
        //

        /// <summary>
        /// Prepares the device for reading responses.
        /// </summary>
        /// <param name="pollingMode">The polling mode</param>
        /// <returns>bool</returns>
        [return:MarshalAs(UnmanagedType.I1)]
        public override bool StartPolling(int pollingMode)
        {
            string command = "PS";

            // Commands are plain ASCII ending in "<EOF>"; for example continuous mode sends
            // "PS1<EOF>", and success is the exact reply "p<EOF>".
            if (pollingMode == OnDemandMode)
            {
                command += "0";
            }
            else if (pollingMode == ContinuousMode)
            {
                command += "1";
            }
            else if (pollingMode == XLMode)
            {
                command += "2";
            }
            else
            {
                // An unrecognized mode sends nothing to the server.
                return false;
            }

            command += "<EOF>";

            // Any other reply, including "Timeout" or "Socket Error" from SendCommand, counts as
            // failure.
            if (SendCommand(command) == "p<EOF>")
                return true;
            else
                return false;
        }


        /// <summary>
        /// Stops the device from reading responses.
        /// </summary>
        public override void EndPolling()
        {
            if (SendCommand("PE<EOF>") != "p<EOF>")
                LastError = SystemException;
        }

        /// <summary>
        /// Prepares the device to match responses or collect a device id only.
        /// This mode is used to collect device ids only or to perform a lookup
        /// and collection of device ids.
        /// </summary>
        /// <returns>bool</returns>
        [return:MarshalAs(UnmanagedType.I1)]
        public override bool StartMatching()
        {
            if (SendCommand("MS<EOF>") == "p<EOF>")
                return true;
            else
                return false;
        }

        /// <summary>
        /// Stops the device from performing a collection.
        /// </summary>
        public override void EndMatching()
        {
            if (SendCommand("ME<EOF>") != "p<EOF>")
                LastError = SystemException;
        }

        /// <summary>
        /// Prepares the device for a correct poll.
        /// </summary>
        /// <returns>bool</returns>
        [return:MarshalAs(UnmanagedType.I1)]
        public override bool StartCorrectPoll(char[] answers)
        {
            int i;

            StringBuilder command = new StringBuilder();
            command.Append("CS");

            // Answers are sent as raw characters with no separator; for example 'A','C' gives
            // "CSAC;<EOF>".
            for (i = 0; i < answers.Length ; i++)
            {
                command.Append(answers[i]);
            }

            command.Append(";<EOF>");

            if (SendCommand(command.ToString()) == "p<EOF>")
                return true;
            else
                return false;
        }

        /// <summary>
        /// Stops the device from running a correct poll.
        /// </summary>
        public override void EndCorrectPoll()
        {
            EndPolling();
        }


        // Remote specific methods
        //

        //
        // SetDeviceChannel
        //

        /// <summary>
        /// Sets the device's channel number.
        /// </summary>
        /// <param name="value">String</param>
        [return:MarshalAs(UnmanagedType.I1)]
        protected override bool SetDeviceChannel(string value)
        {
            string strchan = null;

            // The channel is zero-padded to three digits: "7" becomes "007" and "42" becomes
            // "042"; longer values pass unchanged.
            if (value.Length == 1)
                strchan = "00";
            else if (value.Length == 2)
                strchan = "0";

            strchan += value;

            string strcmd = "H";
            strcmd += strchan;
            strcmd += ";<EOF>";

            if (SendCommand(strcmd) == "h<EOF>")
            {
                // The padded form is stored, so GetDeviceChannel reports "007" rather than "7".
                storedChannel = strchan;
                return true;
            }

            return false;
        }
        
        //
        // GetDeviceChannel
        //

        /// <summary>
        /// Gets the device's channel number.
        /// </summary>
        /// <returns>int</returns>
        protected override string GetDeviceChannel()
        {
            return storedChannel;
        }

        //
        // GetDeviceVersion
        //

        /// <summary>
        /// Gets the device's version.
        /// </summary>
        /// <returns>string</returns>
        protected override string GetDeviceVersion()
        {
            return storedVersion;
        }

        //
        // ReadUserArea
        //

        /// <summary>
        /// Reads the user area of the device.
        /// </summary>
        protected override string ReadUserArea()
        {
            string strResp;

            strResp = SendCommand("U<EOF>");

            // A reply starting with 'u' has its first two characters dropped and the rest is the
            // user-area text; "Timeout" and "Socket Error" fall through to "Undefined".
            if (strResp[0] == 'u')
            {
                return strResp.Remove(0, 2);
            }
            
            return "Undefined";
        }

        //
        // WriteUserArea
        //

        /// <summary>
        /// Writes to the user area of the device.
        /// </summary>
        /// <param name="value">string</param>
        [return:MarshalAs(UnmanagedType.I1)]
        protected override bool WriteUserArea(string value)
        {
            string strCmd;

            // The value is placed between semicolons, so a value containing ';' changes the field
            // layout the server sees.
            strCmd = "V;";
            strCmd += value;
            strCmd += ";<EOF>";

            if (SendCommand(strCmd) == "v<EOF>")
                return true;
            
            return false;
        }

        // Remote private helper functions
        //
        /// <summary>
        /// Establish a connection with the remote server and initialize the device into a usable state.
        /// </summary>
        /// <returns></returns>
        [return:MarshalAs(UnmanagedType.I1)]
        bool StartRemoteServer()
        {
            bool success = true;

            bool e;
            IPAddress ip = null;

            e = false;
            try
            {
                // A string that does not parse as an IP address is resolved through DNS and the
                // first address returned is used.
                ip = IPAddress.Parse(strIPAddress);
            }
            catch (Exception)
            {
                ip = Dns.GetHostEntry(strIPAddress).AddressList[0];
            }

            int port = UDPPort;
            IPEndPoint remoteEP = new IPEndPoint(ip, port);

            remote = new Socket(remoteEP.AddressFamily, SocketType.Stream, ProtocolType.Tcp);

            state = new StateObject();
            state.s = remote;
            state.server = this;

            // Must exist before Receive starts, because the receive callback signals it when a
            // command reply arrives.
            commandComplete = new AutoResetEvent(false);

            try
            {
                remote.Connect(remoteEP);

                if (remote.Connected)
                {
                    // The receive loop must be running before the first command, or SendCommand
                    // would wait for a reply that is never read.
                    Receive(state);

                    if (CmdInitialize())
                    {
                        // Initialize, Enumerate and ReadConfig run in this order and stop at the
                        // first failure.
                        if (CmdEnumerate() && CmdReadConfig(0))
                        {
                            e = true;
                        }
                    }
                    else
                    {
                        Debug.WriteLine("Initialization Failed");
                        LastError = RemoteInitFailed;
                    }
                }
                else
                {
                    Console.WriteLine("Winsock error: {0}", Convert.ToString(Marshal.GetLastWin32Error()));
                    LastError = RemoteConnectionFailed;
                }
            }
            catch (SocketException e2)
            {
                Debug.WriteLine(e2.ToString());
                LastError = RemoteConnectionFailed;
            }

            // LastError is cleared only after all three commands succeed; otherwise it keeps the
            // reason set above.
            if (e == success)
                LastError = NoError;

            return e;
        }

        void Receive(StateObject state)
        {
            try
            {
                AsyncCallback RemoteCallback = new AsyncCallback(RecvCallback);
                // The callback restarts this receive after each chunk, keeping a single read
                // outstanding on the socket.
                state.s.BeginReceive(state.buffer, 
                    0, 
                    state.BufferSize, 
                    SocketFlags.None, 
                    RemoteCallback, 
                    state);
            }
            catch (Exception e)
            {
                Console.WriteLine(e.ToString());
            }
        }


        /// <summary>
        /// Sends a command to the remote server.
        /// </summary>
        /// <param name="command">The command string plus EOF tag.</param>
        /// <returns>string</returns>
        string SendCommand(string command)
        {
            Debug.Write("SendCommand()");
            Debug.WriteLine(command);
            string value;

            byte[] data = null;
            try
            {
                data = System.Text.Encoding.ASCII.GetBytes(command);
                // Clears a signal left by a reply that arrived after an earlier wait ended.
                commandComplete.Reset();
                //This does the actual writing.
                remote.Send(data);
            }
            catch (SocketException)
            {
                // A send failure returns this text instead of throwing, so callers that compare
                // against an expected reply see a failure.
                return "Socket Error";
            }

            value = "Timeout";
            // Waits up to defaultTimeout milliseconds, 5000 by default; the event resets itself,
            // so each reply releases one waiting command.
            if (commandComplete.WaitOne(defaultTimeout,false))
            {
                // The response field is written by the receive callback before it signals, so it
                // holds the reply to the most recent command.
                value = commandResponse;
                Debug.Write("response = ");
                Debug.WriteLine(value);
            }

            return value;
        }

        /// <summary>
        /// Handles received commands from the remote server.
        /// </summary>
        /// <param name="data">Data to parse, including the EOF tag.</param>
        void ParseReceive(string data)
        {
            // Lowercase letters acknowledge commands and release the waiting sender; 'd' carries a
            // participant answer and releases no one.
            switch (data[0])
            {
                case 'c':
                case 'e':
                case 'h':
                case 'i':
                case 'm':
                case 'p':
                case 'r':
                case 'u':
                case 'v':
                case 'x':
                    commandResponse = data;
                    commandComplete.Set();
                    break;
                case 'd':
                    OnRespData(data);
                    break;
                case 'z':
                    OnRespError(data);
                    // An error reply also releases the waiting sender, which reads the error reply.
                    commandResponse = data;
                    commandComplete.Set();
                    break;
                default:
                    Debug.Write("Unknown Command");
                    Debug.WriteLine(data);
                    LastError = RemoteConnectionFailed;
                    break;
            }
        }

        //
        // Called on arrival of 'd' command from server.
        //
        private void OnRespData(string data)
        {
            Debug.Write("OnRespData()");
            Debug.WriteLine(data);

            string strMessage;
            char[] delimiter = new char[] {';'};

            // Example: "d42;R1;A<EOF>" becomes "42;R1;A<EOF>" and splits into id "42", device "R1"
            // and response "A<EOF>"; the tag stays on the last field.
            strMessage = data.Remove(0, 1);

            System.Collections.IEnumerator strs = strMessage.Split(delimiter).GetEnumerator();

            strs.MoveNext();
            string id = (string)strs.Current;
            strs.MoveNext();
            string device = (string)strs.Current;
            strs.MoveNext();
            string resp = (string)strs.Current;

            // Actually notify UI of Response
            ResponseEventArgs re = new ResponseEventArgs(id, device, resp);
            ReceiverResponse(re);
        }

        //
        // Called on arrival of 'z' command from server.
        //
        private void OnRespError(string data)
        {
            Debug.Write("OnRespError()");
            Debug.WriteLine(data);

            // No conversion problem should exist.
            LastError = (RIError)(data[1] - '0');
        }


        /// <summary>
        /// Sends the Initialize command to server.
        /// </summary>
        /// <returns>bool</returns>
        [return:MarshalAs(UnmanagedType.I1)]
        bool CmdInitialize()
        {
            if (SendCommand("I<EOF>") == "i<EOF>")
                return true;
            else
                return false;
        }

        /// <summary>
        /// Sends the Enumerate command to server.
        /// </summary>
        /// <returns>bool</returns>
        [return:MarshalAs(UnmanagedType.I1)]
        bool CmdEnumerate()
        {
            if (SendCommand("E<EOF>") == "e<EOF>")
                return true;
            else
                return false;
        }

        /// <summary>
        /// Sends the Read Config command to server.
        /// </summary>
        /// <param name="device">Device to read configuration for.</param>
        /// <returns>bool</returns>
        [return:MarshalAs(UnmanagedType.I1)]
        bool CmdReadConfig(int device)
        {
            string resp;
            string strCmd = "R0<EOF>";
            char[] delims = new char[] {';'};
            System.Collections.IEnumerator strs;

            resp = SendCommand(strCmd);

            if (resp[0] == 'r')
            {
                int value;

                // A single digit after 'r' is read as the device count; it is computed but not
                // used afterwards.
                value = resp[1] - '0'; //Number of devices connected.
                
                // Drops the 'r' and the count digit, leaving eight semicolon-separated fields read
                // in a fixed order.
                resp = resp.Remove(0,2);

                strs = resp.Split(delims).GetEnumerator();

                // Get remote type and serial number
                strs.MoveNext();
                Type = (string)strs.Current;
                strs.MoveNext();
                USBSerialNumber = (string)strs.Current;

                // get simple receiver availability
                strs.MoveNext();
                SerialNumber = (string)strs.Current;

                // get POD availability
                strs.MoveNext();
                Manufacturer = (string)strs.Current;

                // Get IR availability
                strs.MoveNext();
                ManufacturerId = (string)strs.Current;

                // Get remote description
                strs.MoveNext();
                Description = (string)strs.Current;

                // Get remote channel
                strs.MoveNext();
                storedChannel = (string)strs.Current;
                
                // Get remote firmware version
                strs.MoveNext();
                storedVersion = (string)strs.Current;

                return true;
            }

            return false;
        }

        /// <summary>
        /// Sends the exit message to server.
        /// </summary>
        /// <returns></returns>
        [return:MarshalAs(UnmanagedType.I1)]
        bool CmdExit()
        {
            if (SendCommand("X<EOF>") == "x<EOF>")
            {
                remote.Close();
                return true;
            }
            else
            {
                return false;
            }
        }

        //
        // State Object
        //
        private class StateObject
        {
            public Socket s;
            public int BufferSize;
            public byte[] buffer;
            public StringBuilder sb;
            public Remote server;

            public StateObject()
            {
                // BufferSize must match the array length, since it is the count passed to
                // BeginReceive.
                BufferSize = 1024;
                buffer = new Byte[1024];
                sb = new StringBuilder();        
            }
        }

        //
        // RecvCallback
        //
        public static void RecvCallback(IAsyncResult ar)
        {
            int ptr;
            string strData;
            StateObject state = (StateObject)ar.AsyncState;
            Socket handler = state.s;

            try
            {
                int bytesRead = handler.EndReceive(ar);

                if (bytesRead > 0)
                {
                    // Bytes are buffered until a full "<EOF>"-terminated message is present, since
                    // one read can hold part of a message or several messages.
                    state.sb.Append(Encoding.ASCII.GetString(state.buffer, 0, bytesRead));

                    strData = state.sb.ToString();

                    while (strData.Length > 0)
                    {
                        if (strData.IndexOf("<EOF>") > -1)
                        {
                            // Adding 5 keeps the whole "<EOF>" tag in the message passed to
                            // ParseReceive.
                            ptr = strData.IndexOf("<EOF>") + 5;
                            string message = strData.Substring(0, ptr);
                            state.server.ParseReceive(message);
                            strData = strData.Remove(0, ptr);  //Remove leftmost EOF+4 chars
                            // The processed text is removed from the builder as well, so only an
                            // incomplete trailing message carries over to the next read.
                            state.sb = state.sb.Remove(0,ptr); //Remove processed data
                            if (strData.Length != 0)
                                Debug.WriteLine("More than One Packet");
                        }
                        else
                        {
                            // Remove(0) empties the local copy to end the loop; the partial
                            // message stays in the builder until more data arrives.
                            strData = strData.Remove(0);
                        }
                    }

                    // Receiving restarts only after data arrives; a zero-byte read, meaning the
                    // peer closed, ends the loop.
                    state.server.Receive(state);
                }
            }
            catch (Exception e)
            {
                Console.WriteLine(e.ToString());
            }
        }

        private AutoResetEvent commandComplete;
        private string commandResponse;

        private string storedVersion;
        private string storedChannel;

    }
}
