using System;
using System.Text;
using System.Threading;

namespace LT.CodePro;

/// <summary>The constructor of the serial receivers, their receive thread and the FTDI EEPROM user area.</summary>
internal partial class RIReceiver
{
    const uint FT_OK = 0;
    const uint FT_LIST_BY_INDEX = 0x40000000;
    const uint FT_OPEN_BY_SERIAL_NUMBER = 1;
    const uint FT_OPEN_BY_DESCRIPTION = 2;
    const uint FT_EVENT_RXCHAR = 1;
    const uint FT_PURGE_RX = 1;
    const uint FT_PURGE_TX = 2;
    const uint WAIT_OBJECT_0 = 0;

    /// <summary>True once the line settings (baud rate, data bits ...) are set on the device.</summary>
    private bool lineConfigured;

    /// <summary>
    /// Opens FTDI device number device (a local receiver), reads its description, USB serial number
    /// and user area (serial number), creates the events and starts the receive thread. A remote
    /// receiver (isRemote) has its own connection: nothing is opened.
    /// </summary>
    protected unsafe RIReceiver(int device, bool isRemote)
    {
        this.deviceNumber = device;
        this.isRemote = isRemote;
        this.ftHandle = (void*)-1;
        this.deviceMode = Mode.Uninitialized;
        this.deviceState = State.Uninitialized;
        this.lastDeviceError = RIError.Success;
        this.readTimeout = 300;
        this.writeTimeout = 300;
        this.acceptKeypadUserData = true;
        if (isRemote)
        {
            this.deviceState = State.Idle;
            return;
        }

        void* handle;
        if (FT_Open(device, &handle) != FT_OK)
        {
            this.lastDeviceError = RIError.DeviceOpenFailed;
            throw new InvalidOperationException("FTDI device " + device + " cannot be opened");
        }
        this.ftHandle = handle;
        this.Description = ListDevice(device, FT_OPEN_BY_DESCRIPTION);
        this.USBSerialNumber = ListDevice(device, FT_OPEN_BY_SERIAL_NUMBER);
        FT_SetTimeouts(this.ftHandle, this.readTimeout, this.writeTimeout);
        FT_Purge(this.ftHandle, FT_PURGE_RX | FT_PURGE_TX);

        // Auto-reset: recvEvent and startEvent; manual reset: stopEvent, exitEvent, runningEvent.
        this.recvEvent = CreateEvent(null, 0, 0, null);
        this.startEvent = CreateEvent(null, 0, 0, null);
        this.stopEvent = CreateEvent(null, 1, 0, null);
        this.exitEvent = CreateEvent(null, 1, 0, null);
        this.runningEvent = CreateEvent(null, 1, 0, null);
        FT_SetEventNotification(this.ftHandle, FT_EVENT_RXCHAR, this.recvEvent);

        ReadSerialNumber();

        this.receiveThread = new Thread(ReceiveThread);
        this.receiveThread.IsBackground = true;
        this.receiveThread.Start();
        this.deviceState = State.Idle;
    }

    /// <summary>The description or serial number FT_ListDevices gives for a device.</summary>
    private unsafe string ListDevice(int device, uint what)
    {
        byte* buffer = stackalloc byte[64];
        buffer[0] = 0;
        if (FT_ListDevices((uint)device, buffer, FT_LIST_BY_INDEX | what) != FT_OK)
            return "";
        return new string((sbyte*)buffer);
    }

    /// <summary>Sets baud rate, data bits, stop bits and parity on the device (once).</summary>
    protected unsafe void ConfigureLine()
    {
        if (this.lineConfigured || this.isRemote)
            return;
        FT_SetBaudRate(this.ftHandle, this.baudRate);
        FT_SetDataCharacteristics(this.ftHandle, this.dataBits, this.stopBits, this.parity);
        this.lineConfigured = true;
    }

    /// <summary>
    /// The receive thread: waits for a start, sends the start command of the session's mode,
    /// signals runningEvent, hands the received data to ReceiveData until stopEvent, then sends
    /// the end command and is Idle again. exitEvent ends it and closes the device.
    /// </summary>
    private unsafe void ReceiveThread()
    {
        void** waitStart = stackalloc void*[2];
        void** waitRun = stackalloc void*[3];
        waitStart[0] = this.startEvent;
        waitStart[1] = this.exitEvent;
        waitRun[0] = this.stopEvent;
        waitRun[1] = this.exitEvent;
        waitRun[2] = this.recvEvent;
        try
        {
            while (WaitForMultipleObjects(2, waitStart, 0, uint.MaxValue) == WAIT_OBJECT_0)
            {
                ConfigureLine();
                bool started;
                if (this.deviceMode == Mode.CorrectPoll)
                    started = StartCorrectPollCommand(this.correctAnswers);
                else if (this.deviceMode == Mode.Matching)
                    started = StartMatchCommand();
                else
                    started = StartPollCommand(this.pollingMode);
                if (!started)
                {
                    this.lastDeviceError = RIError.DeviceIOError;
                    SetEvent(this.runningEvent);
                    ResetEvent(this.runningEvent);
                    continue;
                }
                this.lastDeviceError = RIError.Success;
                this.deviceState = State.Running;
                SetEvent(this.runningEvent);

                uint w;
                while ((w = WaitForMultipleObjects(3, waitRun, 0, 50)) != WAIT_OBJECT_0 && w != WAIT_OBJECT_0 + 1)
                    ReceiveData();

                if (this.deviceMode == Mode.CorrectPoll)
                    EndCorrectPollCommand();
                else if (this.deviceMode == Mode.Matching)
                    EndMatchCommand();
                else
                    EndPollCommand();
                ResetEvent(this.runningEvent);
                this.deviceState = State.Idle;
                if (w == WAIT_OBJECT_0 + 1)
                    break;
            }
        }
        finally
        {
            Close();
        }
    }

    /// <summary>Reads the user area from the FTDI chip's EEPROM.</summary>
    protected virtual unsafe string ReadUserArea()
    {
        byte* data = stackalloc byte[65];
        uint read = 0;
        if (FT_EE_UARead(this.ftHandle, data, 64, &read) != FT_OK)
            return "";
        data[read] = 0;
        return new string((sbyte*)data);
    }

    /// <summary>Writes the user area to the FTDI chip's EEPROM.</summary>
    protected virtual unsafe bool WriteUserArea(string value)
    {
        byte[] bytes = Encoding.ASCII.GetBytes(value);
        fixed (byte* data = bytes)
        {
            return FT_EE_UAWrite(this.ftHandle, data, (uint)bytes.Length) == FT_OK;
        }
    }
}
