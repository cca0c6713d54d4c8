using System;

using static LT.CodePro.RIError;
using static LT.CodePro.RIReceiver.PollingMode;

using System.Text;

namespace LT.CodePro
{
    /// <summary>
    /// Provides an API for ResponseCard(R) PGM-Pod Transmitters
    /// </summary>
    internal class PGMPod : RIReceiver
    {
        static string DeviceTypePod = "PGMPod";

        /// Holds the received device ID characters.
        StringBuilder deviceId;

        /// Holds the current index of the device ID being collected.
        int deviceIdIndex;

        /// Indicates if the device ID is completely collected.
        bool deviceIdCollected;

        int maxRetries;

        /// <summary>
        /// Creates an instance of the PGMPod ResponseCard(R) device. The PGMPod class
        /// defines an API for retrieving responses made using ResponseCard(R) Wired Transmitter
        /// interfaces.
        /// 
        /// The constructor invoke the base RIReceiver constructor with the parameter
        /// overWatchThread set to false to indicate that this receiver does not need
        /// continuous polling to retrieve responses.
        /// </summary>
        public PGMPod(int device) : base(device, false)
        {
            // Set before the try block, so it holds even when construction fails.
            maxRetries = 3;

            // The finally block disposes the base receiver only if this flag is still false, which
            // happens only when an exception escapes configuration.
            bool success = false;
            try
            {
                // Set the device type
                Type = DeviceTypePod;

                // Fixed communication parameters for Pod type transmitters

                BaudRate = 100000;
                DataBits = 8;
                StopBits = StopBits.One;
                Parity = Parity.None;

                // Allocate memory for collecting response and device id information
                deviceId = new StringBuilder(9);
                deviceIdIndex = 0;
                deviceIdCollected = false;

                // Success
                success = true;
            }
            finally
            {
                // Only an exception path reaches this with the flag false.
                if (!success) base.Dispose(true);
            }
        }

        /// Class destructor
        protected override void Dispose(bool e)
        {
            // Free shared property state
            base.Dispose(e);
        }
    }
}
