using System;
using System.IO;

/// <summary>Finds the HID receivers and opens them.</summary>
/// <remarks>
/// The device paths are the receivers (Unix-domain sockets, *.hid) in the folder named by the
/// environment variable RECEIVER_HID_DIR; with no such folder no HID receiver is found.
/// </remarks>
public class HIDReceiverEnumeration
{
    /// <summary>The setting that names the folder of the device paths.</summary>
    public const string DeviceFolderSetting = "RECEIVER_HID_DIR";

    /// <summary>The device paths of the receivers attached now.</summary>
    public static string[] DevicePaths()
    {
        string sFolder = Environment.GetEnvironmentVariable(DeviceFolderSetting);
        if (String.IsNullOrEmpty(sFolder) || !Directory.Exists(sFolder))
            return new string[0];
        string[] sPaths = Directory.GetFiles(sFolder, "*.hid");
        Array.Sort(sPaths, StringComparer.Ordinal);
        return sPaths;
    }

    /// <summary>Opens the receiver on a device path.</summary>
    /// <returns>The receiver, or null when the path cannot be opened.</returns>
    public static unsafe IHIDReceiver Connect(string Path)
    {
        void* Handle = Module1.OpenDevice(Path);
        if (Handle == null)
            return null;
        return new HIDReceiver2012(Handle, Handle);
    }
}
