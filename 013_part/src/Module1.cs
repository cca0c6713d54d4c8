using System;
using System.Collections.Generic;
using System.Net.Sockets;
using System.Threading;

/// <summary>
/// The device calls of the HID receivers: open a receiver's device path, read and write its
/// 64-byte reports, close it, and the thread priority of the reader.
/// </summary>
/// <remarks>
/// On Windows the device path is opened with CreateFile and read with ReadFile. Here the device
/// path is a Unix-domain socket (the simulated receiver in stubs/Receiver makes one per receiver);
/// a handle is a number standing for the open device. Every report is 64 bytes on the wire; the
/// driver's buffers hold 65 bytes, byte 0 being the report ID (always 0), as ReadFile gives them.
/// </remarks>
public static class Module1
{
    /// <summary>The bytes of a report on the wire.</summary>
    public const int ReportSize = 64;

    private static readonly Dictionary<long, Socket> oDevices = new Dictionary<long, Socket>();
    private static long NextHandle = 1;

    /// <summary>Opens a device path for reading and writing reports.</summary>
    /// <returns>The handle, or null when the device cannot be opened.</returns>
    public static unsafe void* OpenDevice(string Path)
    {
        Socket oSocket = new Socket(AddressFamily.Unix, SocketType.Stream, ProtocolType.Unspecified);
        try
        {
            oSocket.Connect(new Mono.Unix.UnixEndPoint(Path));
        }
        catch (Exception)
        {
            oSocket.Close();
            return null;
        }
        lock (oDevices)
        {
            long Handle = NextHandle++;
            oDevices.Add(Handle, oSocket);
            return (void*)Handle;
        }
    }

    private static unsafe Socket Device(void* Handle)
    {
        Socket oSocket;
        lock (oDevices)
        {
            oDevices.TryGetValue((long)Handle, out oSocket);
        }
        return oSocket;
    }

    /// <summary>Reads one input report into Buffer (65 bytes: report ID 0, then 64 bytes).</summary>
    /// <returns>False when the device is closed or gone.</returns>
    public static unsafe bool ReadReport(void* Handle, byte* Buffer)
    {
        Socket oSocket = Device(Handle);
        if (oSocket == null)
            return false;
        byte[] Data = new byte[ReportSize];
        int Count = 0;
        try
        {
            while (Count < ReportSize)
            {
                int N = oSocket.Receive(Data, Count, ReportSize - Count, SocketFlags.None);
                if (N <= 0)
                    return false;
                Count += N;
            }
        }
        catch (Exception)
        {
            return false;
        }
        Buffer[0] = 0;
        for (int i = 0; i < ReportSize; i++)
            Buffer[i + 1] = Data[i];
        return true;
    }

    /// <summary>Writes one output report (65 bytes: report ID, then 64 bytes).</summary>
    public static unsafe bool WriteReport(void* Handle, byte[] Report)
    {
        Socket oSocket = Device(Handle);
        if (oSocket == null)
            return false;
        try
        {
            lock (oSocket)
            {
                oSocket.Send(Report, 1, ReportSize, SocketFlags.None);
            }
            return true;
        }
        catch (Exception)
        {
            return false;
        }
    }

    /// <summary>Closes a device handle; a read waiting on it returns false.</summary>
    public static unsafe void CloseDevice(void* Handle)
    {
        Socket oSocket;
        lock (oDevices)
        {
            if (!oDevices.TryGetValue((long)Handle, out oSocket))
                return;
            oDevices.Remove((long)Handle);
        }
        try
        {
            oSocket.Shutdown(SocketShutdown.Both);
        }
        catch (Exception)
        {
        }
        oSocket.Close();
    }

    /// <summary>Stands for the calling thread.</summary>
    public static IntPtr GetCurrentThread()
    {
        return IntPtr.Zero;
    }

    /// <summary>Raises (a priority above normal) or lowers the calling thread's priority.</summary>
    public static bool SetThreadPriority(IntPtr Thread, int Priority)
    {
        System.Threading.Thread.CurrentThread.Priority = Priority > 0 ? ThreadPriority.Highest : (Priority < 0 ? ThreadPriority.Lowest : ThreadPriority.Normal);
        return true;
    }
}
