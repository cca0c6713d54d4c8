using System;

using static LT.CodePro.RIError;
using static LT.CodePro.RIReceiver.PollingMode;

using System.Text;

namespace LT.CodePro
{
    /// <summary>
    /// Provides an API for ResponseCard(R) IR receivers.
    /// </summary>
    internal class IR : RIReceiver
    {
        static string DeviceTypeIR = "IR";

        /// Holds the received device ID characters.
        StringBuilder deviceId;

        /// Maintains the count of received response events in XL Mode.
        int testCount;

        /// Holds the current index of the device ID being collected.
        int deviceIdIndex;

        /// Indicates if the device ID is completely collected.
        bool deviceIdCollected;

        /// Holds the received response
        StringBuilder response;

        /// Holds the received control number, XL Mode only.
        StringBuilder controlNumber;

        /// Holds the current index of the device ID being collected.
        int controlNumberIndex;

        /// Indicates if the control number is completely collected.
        bool controlNumberCollected;

        /// Counts the number of times CRLF appears. Used to
        /// force the device thread to reset because of a lost
        /// communication state.
        int crlfpairs;

        /// Indicates that an XL Mode response is being received.
        bool xlmodeResponse;

        /// Defines the various IR receiver states used when
        /// collecting responses.
        enum RecvState
        {
            /// Device is waiting for the XL Mode start data
            /// Voter Test
            /// Test Count
            /// Response
            WaitStartSentinel,

            /// We're collecting device ID characters
            CollectDeviceId,

            /// Collect the control number, XL Mode only.
            CollectControlNumber,

            /// Collect the test count, XL mode only.
            CollectTestCount,

            /// Receive the multiple response formats
            CollectAnswers,

            /// We had to exit collection because of a loss of
            /// sync. We'll drain the communication stream until
            /// the next possible response message start sentinel.
            BitBucket
        }

        /// Current receive state
        RecvState recvState;

        /// Creates an instance of the IR ResponseCard(R) device. The IR class
        /// defines an API for retrieving responses made using ResponseCard(R) IR
        /// receivers. 
        /// 
        /// Constructor invokes the base RIReceiver constructor with the parameter
        /// overWatchThread set to false to indicate that this receiver does not need
        /// continuous polling to retrieve responses.
        public IR(int device) : base(device, false)
        {
            // The finally block below disposes the base receiver only when this flag never became
            // true, so an exception while configuring leaves no half-built device registered.
            bool success = false;
            try
            {
                // Set the device type
                Type = DeviceTypeIR;

                // Fixed communication parameters for IR type receivers

                BaudRate = 19200;
                DataBits = 8;
                StopBits = StopBits.One;
                Parity = Parity.None;

                // Allocate memory for collecting response and device id information
                deviceId = new StringBuilder(9);
                // A plain response is a single character; AddCharacter raises the event on the
                // first character collected in the answer state.
                response = new StringBuilder(1);
                controlNumber = new StringBuilder(3);

                // Setup our reentrancy flags for processing device id
                recvState = RecvState.WaitStartSentinel;

                // Success
                success = true;
            }
            finally
            {
                // Runs only when an exception escaped the try block; the normal path keeps the
                // receiver alive.
                if (!success) base.Dispose(true);
            }
        }

        /// Add a character to the current response buffer.
        private void AddCharacter(char value)
        {
            // States other than CollectDeviceId and CollectAnswers drop the character here, so
            // WaitStartSentinel and BitBucket consume input without storing it.
            switch (recvState)
            {
            // Collect the device id
            case RecvState.CollectDeviceId:
                // If the first character is a $, then the response is a test response.
                if (deviceId.Length == 0)
                {
                    // A leading '$' or '%' marks a message that is not a participant answer; the
                    // rest is drained in BitBucket instead of being read as an ID.
                    if (value == '$' || value == '%')
                    {
                        recvState = RecvState.BitBucket;
                        return;
                    }
                }

                // Append the id to the buffer
                deviceId.Append(value);

                // Check if we've collected 6 characters. If so,
                // proceed to collecting the response ID.
                if (deviceId.Length == 6)
                    recvState = RecvState.CollectAnswers;
                // The ID is exactly six characters; the seventh character is taken as the answer.
                break;

            case RecvState.CollectAnswers:
                // Add the value to the response buffer.
                response.Append(value);

                // Response received. Notify the client.
                ResponseEventArgs e = new ResponseEventArgs(SerialNumber, deviceId.ToString(), response.ToString());
                // The event carries copies made by ToString, so clearing the builders in
                // RecvStateReset afterwards does not change what the handler received.
                ReceiverResponse(e);

                // Reset to restart collecting the next device
                RecvStateReset();
                break;
            }
        }

        /// XL Mode state addition
        private void XLAddCharacter(char value)
        {
            // The extended format is six ID characters, three control-number characters, five
            // skipped test-count characters, then answer characters up to a carriage return.
            switch (recvState)
            {
                // Wait for device id
                case RecvState.CollectDeviceId:
                        deviceId.Append(value);

                        // Example: after "123456" the next three characters, such as "007", become
                        // the control number.
                        if (deviceId.Length == 6)
                        {
                            recvState = RecvState.CollectControlNumber;
                        }
                        break;

                // Wait for control number
                case RecvState.CollectControlNumber:

                    controlNumber.Append(value);
                    if (controlNumber.Length == 3)
                    {
                        recvState = RecvState.CollectTestCount;
                    }
                    break;

                case RecvState.CollectTestCount:
                    // The five test-count characters are counted and discarded, not stored;
                    // testCount is cleared in RecvStateReset.
                    if (++testCount == 5)
                    {
                        recvState = RecvState.CollectAnswers;
                    }
                    break;

                case RecvState.CollectAnswers:
                    // The carriage return ends the answer; an empty answer buffer still raises an
                    // event with an empty response.
                    if (value == '\r')
                    {
                        // Only the extended format sets ControlNumber on the event; plain
                        // responses leave it unset.
                        ResponseEventArgs e = new ResponseEventArgs(SerialNumber, deviceId.ToString(), response.ToString());
                        e.ControlNumber = controlNumber.ToString();
                        ReceiverResponse(e);

                        RecvStateReset();
                    }
                    else if (value != '\n' && value != '?' && value != ' ')
                    {
                        // Add the value to the response buffer.
                        response.Append(value);
                    }
                    break;

                default:
                    break;
            }
        }

        /// Reset the input data lookup sentinel.
        private void RecvStateReset()
        {
            // Wait for new data
            if (PollMode == XLMode)
            {
                // In the extended mode the next message must begin at a start sentinel, so
                // collection waits here rather than reading an ID straight away.
                recvState = RecvState.WaitStartSentinel;
            }
            else
            {
                // In the other modes the next character is taken as the first ID character.
                recvState = RecvState.CollectDeviceId;
            }

            // Clear the test count.
            testCount = 0;

            // Clear the response and device id buffers
            deviceId.Remove(0, deviceId.Length);
            // Clearing in place keeps the builders allocated in the constructor for reuse.
            response.Remove(0, response.Length);
            controlNumber.Remove(0, controlNumber.Length);
        }

        /// Class destructor
        protected override void Dispose(bool e)
        {
            // Free shared property state
            base.Dispose(e);
        }
    }
}
