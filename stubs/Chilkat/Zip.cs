// Stand-in for the Chilkat .NET zip component (Chilkat.Zip, Chilkat.ZipEntry, Chilkat.StringArray),
// written from the calls the product makes, over System.IO.Compression. Only the called members.
// UnlockComponent takes the zip library's own unlock code: it is accepted and not used.
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Text.RegularExpressions;

namespace Chilkat
{
    public class StringArray
    {
        internal readonly List<string> Items = new List<string>();
        public void Append(string str) { Items.Add(str); }
        public void Clear() { Items.Clear(); }
        public int Count { get { return Items.Count; } }
        public string GetString(int index) { return Items[index]; }
    }

    public class ZipEntry
    {
        internal string SourcePath;   // file on disk, for an appended entry not yet written
        internal byte[] Data;         // contents, for an entry read from an opened archive
        public string FileName { get; set; }
    }

    public class Zip
    {
        private readonly List<ZipEntry> entries = new List<ZipEntry>();
        private readonly List<string> exclusions = new List<string>();

        public string FileName { get; set; }
        public string AppendFromDir { get; set; }
        public int NumEntries { get { return entries.Count; } }

        public bool UnlockComponent(string unlockCode) { return true; }

        public bool NewZip(string zipPath)
        {
            entries.Clear();
            FileName = zipPath;
            return true;
        }

        public bool OpenZip(string zipPath)
        {
            entries.Clear();
            FileName = zipPath;
            try
            {
                using (ZipArchive archive = ZipFile.OpenRead(LocalPath(zipPath)))
                {
                    foreach (ZipArchiveEntry e in archive.Entries)
                    {
                        if (e.FullName.EndsWith("/") || e.FullName.EndsWith("\\")) continue;
                        using (Stream s = e.Open())
                        using (MemoryStream m = new MemoryStream())
                        {
                            s.CopyTo(m);
                            entries.Add(new ZipEntry { FileName = e.FullName.Replace('\\', '/'), Data = m.ToArray() });
                        }
                    }
                }
                return true;
            }
            catch (Exception)
            {
                entries.Clear();
                return false;
            }
        }

        public ZipEntry GetEntryByIndex(int index)
        {
            return index >= 0 && index < entries.Count ? entries[index] : null;
        }

        public void SetExclusions(StringArray excludePatterns)
        {
            exclusions.Clear();
            exclusions.AddRange(excludePatterns.Items);
        }

        // Adds the files matched by a pattern ("dir\*", "*", or a folder). A relative pattern is taken
        // from AppendFromDir. Entry names are relative to the folder the pattern names.
        public bool AppendFiles(string filePattern, bool recurse)
        {
            string pattern = LocalPath(filePattern);
            if (!Path.IsPathRooted(pattern) && !string.IsNullOrEmpty(AppendFromDir))
                pattern = Path.Combine(LocalPath(AppendFromDir), pattern);
            string dir, mask;
            if (Directory.Exists(pattern)) { dir = pattern; mask = "*"; }
            else
            {
                dir = Path.GetDirectoryName(pattern);
                if (string.IsNullOrEmpty(dir)) dir = Directory.GetCurrentDirectory();
                mask = Path.GetFileName(pattern);
            }
            if (!Directory.Exists(dir)) return false;
            string root = Path.GetFullPath(dir).TrimEnd(Path.DirectorySeparatorChar) + Path.DirectorySeparatorChar;
            foreach (string file in Directory.GetFiles(dir, mask, recurse ? SearchOption.AllDirectories : SearchOption.TopDirectoryOnly))
            {
                string full = Path.GetFullPath(file);
                string name = full.Substring(root.Length).Replace(Path.DirectorySeparatorChar, '/');
                if (IsExcluded(name)) continue;
                entries.RemoveAll(e => string.Equals(e.FileName, name, StringComparison.OrdinalIgnoreCase));
                entries.Add(new ZipEntry { FileName = name, SourcePath = full });
            }
            return true;
        }

        public bool WriteZipAndClose()
        {
            string target = LocalPath(FileName);
            string folder = Path.GetDirectoryName(Path.GetFullPath(target));
            if (!Directory.Exists(folder)) Directory.CreateDirectory(folder);
            // Contents are read before the file is replaced, so an archive can be rewritten in place.
            List<KeyValuePair<string, byte[]>> items = new List<KeyValuePair<string, byte[]>>();
            foreach (ZipEntry e in entries)
                items.Add(new KeyValuePair<string, byte[]>(e.FileName, e.Data ?? File.ReadAllBytes(e.SourcePath)));
            using (FileStream fs = new FileStream(target, FileMode.Create, FileAccess.Write))
            using (ZipArchive archive = new ZipArchive(fs, ZipArchiveMode.Create))
            {
                foreach (var item in items)
                {
                    ZipArchiveEntry ze = archive.CreateEntry(item.Key, CompressionLevel.Optimal);
                    using (Stream s = ze.Open()) s.Write(item.Value, 0, item.Value.Length);
                }
            }
            CloseZip();
            return true;
        }

        // Extracts every entry under dirPath, keeping sub-folders and overwriting existing files.
        public bool Extract(string dirPath)
        {
            string root = LocalPath(dirPath);
            Directory.CreateDirectory(root);
            foreach (ZipEntry e in entries)
            {
                string target = Path.Combine(root, LocalPath(e.FileName));
                string folder = Path.GetDirectoryName(target);
                if (!string.IsNullOrEmpty(folder)) Directory.CreateDirectory(folder);
                if (e.Data != null) File.WriteAllBytes(target, e.Data);
                else File.Copy(e.SourcePath, target, true);
            }
            return true;
        }

        // Returns the number of files unzipped.
        public int Unzip(string dirPath)
        {
            Extract(dirPath);
            return entries.Count;
        }

        public bool CloseZip()
        {
            entries.Clear();
            return true;
        }

        private bool IsExcluded(string name)
        {
            string leaf = name.Substring(name.LastIndexOf('/') + 1);
            foreach (string p in exclusions)
            {
                string rx = "^" + Regex.Escape(p).Replace(@"\*", ".*").Replace(@"\?", ".") + "$";
                if (Regex.IsMatch(leaf, rx, RegexOptions.IgnoreCase) || Regex.IsMatch(name, rx, RegexOptions.IgnoreCase))
                    return true;
            }
            return false;
        }

        // The product writes Windows paths; on other systems the backslashes become the separator.
        private static string LocalPath(string path)
        {
            return Path.DirectorySeparatorChar == '\\' ? path : path.Replace('\\', Path.DirectorySeparatorChar);
        }
    }
}
