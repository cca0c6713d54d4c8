/*
 * At startup, reads the file system name of the drive that holds the common application data
 * folder, and on NTFS makes sure an AlvaTra folder exists there and adds an access rule to it.
 * APPDATA carries that folder path from Main to SetACL, so SetACL only works after Main has filled
 * it. GetDriveInfo and GetInfo both fill fixed-size space buffers through GetVolumeInformation and
 * trim the name they get back; GetInfo takes the drive letter as an argument.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using System.IO;
using System.Security.AccessControl;
using System.Runtime.InteropServices;

namespace TPACE
{
    public class frmMain
    {
        [System.Runtime.InteropServices.DllImport("kernel32.dll", EntryPoint = "GetVolumeInformationA", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true)]
        private static extern int GetVolumeInformation([MarshalAs(UnmanagedType.VBByRefStr)] ref string PathName, [MarshalAs(UnmanagedType.VBByRefStr)] ref string VolumeNameBuffer, int VolumeNameSize, int VolumeSerialNumber, int MaximumComponentLength, int FileSystemFlags, [MarshalAs(UnmanagedType.VBByRefStr)] ref string FileSystemNameBuffer, int FileSystemNameSize);
        #region "Registry"
        #region "Fields"
        /// <summary>
        /// One-element array holding the AlvaTra folder path, or null when the volume is not NTFS.
        /// </summary>
        private static string[] APPDATA = new string[1];
        #endregion
        #region "STARTUP"
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [STAThread]
        public static void Main()
        { 
            // Val reads only the leading number, so "10.0.19045.0" yields 10.0 and "5.1.2600.0"
            // yields 5.1.
            double OSVersion = Conversion.Val(Environment.OSVersion.Version.ToString());
            string FileSystemName;
            if (OSVersion >= 5.0)
            {
                FileSystemName = GetDriveInfo();
                Console.WriteLine(FileSystemName);
            }
            else
            {
                FileSystemName = "";
            }
            // On a version below 5.0 the name is "", so this ordinal check fails and APPDATA[0]
            // becomes null.
            if (string.CompareOrdinal(FileSystemName, "NTFS") == 0)
            {
                APPDATA[0] = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\AlvaTra";
                if (!Directory.Exists(APPDATA[0]))
                {
                    Directory.CreateDirectory(APPDATA[0]);
                }
                // SetACL builds its DirectoryInfo from APPDATA[0], so it must run after the path
                // is set and the folder exists.
                SetACL();
            }
            else
            {
                APPDATA[0] = null;
            }
        }
        #endregion
        #region "File Info"
        public static string GetDriveInfo()
        {
            string FileSystemName;

            //Initialize Variables
            int VolumeSerialNumber = default;
            int MaxComponentLength = default;
            string DriveLetter = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
            try
            {
                //Get The drive letter
                DriveLetter = DriveLetter.Substring(0, 3) + @"\";
            }
            catch (Exception ex)
            {
                // Reached when the path is shorter than three characters and Substring throws.
                DriveLetter = @"C:\\";
            }
            int Flags = default;
            int ret = default;
            // The buffer lengths passed to the API are 256 and 10 characters.
            string VolumeName = Strings.Space(256);
            FileSystemName = Strings.Space(10);
            //Get the Volume information
            ret = GetVolumeInformation(ref DriveLetter, ref VolumeName, Strings.Len(VolumeName), VolumeSerialNumber, MaxComponentLength, Flags, ref FileSystemName, Strings.Len(FileSystemName));
            //Strip off trailing chars
            FileSystemName = FileSystemName.Trim();
            // Drops the final character of the trimmed name. If trimming leaves an empty string,
            // Remove throws ArgumentOutOfRangeException.
            FileSystemName = FileSystemName.Remove(FileSystemName.Length - 1, 1);
            Console.WriteLine(FileSystemName.Length);
            return FileSystemName;
        }

        /// <summary>
        /// The appended SDDL entry allows Everyone (WD) generic read and write, inherited by
        /// subfolders and files (CIOI). It is added after the folder's existing access entries.
        /// </summary>
        public static void SetACL() 
        {
            DirectoryInfo DI = new DirectoryInfo(APPDATA[0]);
            DirectorySecurity DS = DI.GetAccessControl();

            //Get the string form of the existing permissions...
            string securityDescriptorDDLForm = DS.GetSecurityDescriptorSddlForm(AccessControlSections.Access);

            //Add who you are enabling to, and what permissions, and where (CI = container inherit, OI = object inherit)
            DS.SetSecurityDescriptorSddlForm(securityDescriptorDDLForm + "(A;CIOI;GRGW;;;WD)", AccessControlSections.Access);

            //Set this as the new access control for the directory.
            DI.SetAccessControl(DS);
        }
        public static string GetInfo(string Drive)
        {
            string FileSystemName;
            int VolSerial = default;
            int MaxLength = default;
            int ret = default;
            string VolName = Strings.Space(256);
            FileSystemName = Strings.Space(10);
            // The verbatim string adds a colon and two backslashes, so "D" becomes "D:\\".
            Drive = Drive + @":\\";
            // Here the flags argument is ret, which is still 0.
            ret = GetVolumeInformation(ref Drive,ref VolName, Strings.Len(VolName), VolSerial, MaxLength, ret, ref FileSystemName, Strings.Len(FileSystemName));
            FileSystemName = FileSystemName.Trim();
            FileSystemName = FileSystemName.Remove(FileSystemName.Length - 1, 1);
            Console.WriteLine(FileSystemName.Length);
            return FileSystemName;
        }

    }

}
#endregion
#endregion
