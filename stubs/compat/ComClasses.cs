// Stand-ins for the COM classes cydeTo reaches through CreateObject, found here by their ProgId:
// Scripting.FileSystemObject (files, drives), WScript.Shell (RegRead) and CDO.Message, which writes
// each message as a file into a "mail" folder in the system temp folder instead of reaching an
// SMTP server.
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using Microsoft.Win32;

namespace Scripting
{
    [ComVisible(true), ProgId("Scripting.FileSystemObject")]
    public class FileSystemObject
    {
        static string Local(string path) { return path.Replace('\\', Path.DirectorySeparatorChar); }

        public bool FileExists(string path) { return File.Exists(Local(path)); }

        // mode 1 reads, 2 writes (truncating), 8 appends; create makes a missing file.
        public TextStream OpenTextFile(string path, int mode = 1, bool create = false, int format = 0)
        {
            path = Local(path);
            if (mode == 1)
                return new TextStream(new StreamReader(path), null);
            if (!create && !File.Exists(path))
                throw new FileNotFoundException("File not found", path);
            return new TextStream(null, new StreamWriter(path, mode == 8));
        }

        public string GetAbsolutePathName(string path) { return Path.GetFullPath(Local(path)); }

        public string GetDriveName(string path)
        {
            // Path.GetPathRoot keeps the trailing separator, such as C:\ on Windows or / on Unix,
            // whereas FileSystemObject.GetDriveName answers just C: without it.
            return Path.GetPathRoot(Local(path));
        }

        public Drive GetDrive(string name) { return new Drive(name); }
    }

    public class TextStream
    {
        readonly StreamReader reader;
        readonly StreamWriter writer;

        public TextStream(StreamReader reader, StreamWriter writer) { this.reader = reader; this.writer = writer; }

        public bool AtEndOfStream { get { return reader.EndOfStream; } }
        public string ReadLine() { return reader.ReadLine(); }
        public void WriteLine(string text = "") { writer.WriteLine(text); }
        public void Close() { if (reader != null) reader.Close(); if (writer != null) writer.Close(); }
    }

    public class Drive
    {
        [StructLayout(LayoutKind.Sequential)]
        struct StatVfs
        {
            public ulong bsize, frsize, blocks, bfree, bavail, files, ffree, favail, fsid, flag, namemax;
            [MarshalAs(UnmanagedType.ByValArray, SizeConst = 6)] public int[] spare;
        }

        [DllImport("libc", SetLastError = true)]
        static extern int statvfs(string path, out StatVfs buf);

        readonly string root;

        public Drive(string root) { this.root = root; }

        // The volume's serial: the file system id that statvfs reports, as a signed 32-bit value.
        public int SerialNumber
        {
            get
            {
                StatVfs buf;
                if (statvfs(root, out buf) != 0)
                    throw new IOException("statvfs failed for " + root);
                return unchecked((int)buf.fsid);
            }
        }

        // 2 is a fixed drive, 3 a network drive, 4 a CD-ROM, 0 unknown.
        public int DriveType
        {
            get
            {
                foreach (var d in DriveInfo.GetDrives())
                    if (d.Name == root)
                        switch (d.DriveType)
                        {
                            case System.IO.DriveType.Fixed: return 2;
                            case System.IO.DriveType.Removable: return 1;
                            case System.IO.DriveType.Network: return 3;
                            case System.IO.DriveType.CDRom: return 4;
                            case System.IO.DriveType.Ram: return 5;
                        }
                return 0;
            }
        }
    }
}

namespace IWshRuntimeLibrary
{
    [ComVisible(true), ProgId("WScript.Shell")]
    public class WshShell
    {
        // "HKEY_LOCAL_MACHINE\SOFTWARE\key\value" reads that value from the registry.
        public object RegRead(string name)
        {
            int cut = name.LastIndexOf('\\');
            // Registry.GetValue accepts only full root names such as HKEY_LOCAL_MACHINE, while the
            // real WScript.Shell RegRead also accepts short forms such as HKLM.
            object value = Registry.GetValue(name.Substring(0, cut), name.Substring(cut + 1), null);
            if (value == null)
                throw new ArgumentException("Unable to open registry key " + name);
            return value;
        }
    }
}

namespace CDO
{
    public class Fields
    {
        readonly Dictionary<string, object> items = new Dictionary<string, object>();
        public object this[string name]
        {
            get { object v; return items.TryGetValue(name, out v) ? v : null; }
            set { items[name] = value; }
        }
        /// <summary>
        /// Update is empty here because the indexer stores each value at once, whereas in CDO,
        /// changes made to a Fields collection take effect only on Update.
        /// </summary>
        public void Update() { }
        public IEnumerable<KeyValuePair<string, object>> All { get { return items; } }
    }

    public class Configuration
    {
        public Fields Fields { get; private set; }
        public Configuration() { Fields = new Fields(); }
    }

    [ComVisible(true), ProgId("CDO.Message")]
    public class Message
    {
        public string Subject { get; set; }
        public string From { get; set; }
        public string To { get; set; }
        public string TextBody { get; set; }
        public Configuration Configuration { get; private set; }

        public Message() { Configuration = new Configuration(); }

        // Writes the composed message into %TEMP%/mail and answers 0 for success.
        public int Send()
        {
            string folder = Path.Combine(Path.GetTempPath(), "mail");
            Directory.CreateDirectory(folder);
            var text = new StringBuilder();
            text.AppendLine("From: " + From).AppendLine("To: " + To).AppendLine("Subject: " + Subject);
            foreach (var f in Configuration.Fields.All)
                if (!f.Key.EndsWith("sendpassword"))
                    text.AppendLine("X-" + f.Key.Substring(f.Key.LastIndexOf('/') + 1) + ": " + f.Value);
            text.AppendLine().Append(TextBody);
            File.WriteAllText(Path.Combine(folder, DateTime.Now.ToString("yyyyMMdd-HHmmss-fff") + ".eml"), text.ToString());
            return 0;
        }
    }
}
