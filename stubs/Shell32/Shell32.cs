// Stand-in for the Windows Shell COM library (Shell32, "Microsoft Shell Controls And Automation"):
// the members FrmOpenMap.vb uses to read the target of a shortcut (.lnk): Shell.NameSpace, Folder.Items,
// FolderItem.GetLink, IShellLinkDual2.Target.Path. The .lnk file is read for real (MS-SHLLINK layout:
// header, LinkTargetIDList skipped, LinkInfo local/network path, else the relative path). Written from
// the callers in NORMENIA.
using System;
using System.IO;
using System.Text;

namespace Shell32
{
    public class Shell
    {
        /// <summary>The folder at the given path, or null when it does not exist.</summary>
        public Folder NameSpace(object vDir)
        {
            string path = Convert.ToString(vDir);
            return Directory.Exists(path) ? new Folder(path) : null;
        }
    }

    public class Folder
    {
        internal Folder(string path)
        {
            Path = path;
        }

        internal string Path { get; }

        public FolderItems Items() => new FolderItems(this);
    }

    public class FolderItems
    {
        private readonly Folder folder;

        internal FolderItems(Folder folder)
        {
            this.folder = folder;
        }

        /// <summary>The item of that name in the folder, or null when there is none.</summary>
        public FolderItem Item(object index)
        {
            string path = System.IO.Path.Combine(folder.Path, Convert.ToString(index));
            return File.Exists(path) || Directory.Exists(path) ? new FolderItem(path) : null;
        }
    }

    public class FolderItem
    {
        internal FolderItem(string path)
        {
            Path = path;
        }

        public string Path { get; }

        /// <summary>The shortcut object of this .lnk item; an item that is not a shortcut throws.</summary>
        public object GetLink
        {
            get
            {
                string target = ShellLinkObject.ReadTarget(Path);
                if (target == null) throw new InvalidOperationException("Not a shortcut: " + Path);
                return new ShellLinkObject(target);
            }
        }
    }

    public interface IShellLinkDual2
    {
        FolderItem Target { get; }
    }

    public class ShellLinkObject : IShellLinkDual2
    {
        private readonly string target;

        internal ShellLinkObject(string target)
        {
            this.target = target;
        }

        public FolderItem Target => new FolderItem(target);

        // Target path of a .lnk file; null when the file is not a shell link. "" when no path is stored.
        internal static string ReadTarget(string file)
        {
            byte[] b;
            try { b = File.ReadAllBytes(file); }
            catch (Exception) { return null; }
            try { return Parse(file, b); }
            catch (ArgumentException) { return ""; }   // a damaged link: no readable target
            catch (IndexOutOfRangeException) { return ""; }
        }

        private static string Parse(string file, byte[] b)
        {
            if (b.Length < 0x4C || BitConverter.ToUInt32(b, 0) != 0x4C
                || new Guid(Slice(b, 4, 16)) != new Guid("00021401-0000-0000-C000-000000000046"))
                return null;
            uint flags = BitConverter.ToUInt32(b, 0x14);
            bool unicode = (flags & 0x80) != 0;
            int p = 0x4C;
            if ((flags & 0x01) != 0) // HasLinkTargetIDList
                p += 2 + BitConverter.ToUInt16(b, p);
            if ((flags & 0x02) != 0 && p + 0x1C <= b.Length) // HasLinkInfo
            {
                int li = p;
                int size = BitConverter.ToInt32(b, li);
                string path = ReadLinkInfo(b, li);
                if (!string.IsNullOrEmpty(path)) return path;
                p += size;
            }
            // StringData: NAME, RELATIVE_PATH, ... (each present by its flag)
            if ((flags & 0x04) != 0) p = SkipString(b, p, unicode);
            if ((flags & 0x08) != 0 && p + 2 <= b.Length)
            {
                string rel = ReadCountedString(b, p, unicode);
                string dir = System.IO.Path.GetDirectoryName(file);
                return System.IO.Path.GetFullPath(System.IO.Path.Combine(dir, rel.Replace('\\', System.IO.Path.DirectorySeparatorChar)));
            }
            return "";
        }

        private static string ReadLinkInfo(byte[] b, int li)
        {
            int headerSize = BitConverter.ToInt32(b, li + 4);
            uint liFlags = BitConverter.ToUInt32(b, li + 8);
            int localBase = BitConverter.ToInt32(b, li + 0x10);
            int network = BitConverter.ToInt32(b, li + 0x14);
            int suffix = BitConverter.ToInt32(b, li + 0x18);
            bool uni = headerSize >= 0x24;
            string suffixText = uni && BitConverter.ToInt32(b, li + 0x20) != 0
                ? ReadZString(b, li + BitConverter.ToInt32(b, li + 0x20), true)
                : ReadZString(b, li + suffix, false);
            if ((liFlags & 0x01) != 0) // VolumeIDAndLocalBasePath
            {
                string basePath = uni && BitConverter.ToInt32(b, li + 0x1C) != 0
                    ? ReadZString(b, li + BitConverter.ToInt32(b, li + 0x1C), true)
                    : ReadZString(b, li + localBase, false);
                return basePath + suffixText;
            }
            if ((liFlags & 0x02) != 0) // CommonNetworkRelativeLinkAndPathSuffix
            {
                int n = li + network;
                int netNameOffset = BitConverter.ToInt32(b, n + 8);
                string net = netNameOffset > 0x14
                    ? ReadZString(b, n + BitConverter.ToInt32(b, n + 0x14), true)
                    : ReadZString(b, n + netNameOffset, false);
                return suffixText.Length == 0 ? net : net.TrimEnd('\\') + "\\" + suffixText;
            }
            return null;
        }

        private static byte[] Slice(byte[] b, int p, int n)
        {
            var r = new byte[n];
            Buffer.BlockCopy(b, p, r, 0, n);
            return r;
        }

        private static Encoding Ansi
        {
            get
            {
                try { return Encoding.GetEncoding(1252); }
                catch (Exception) { return Encoding.GetEncoding(28591); }
            }
        }

        private static string ReadZString(byte[] b, int p, bool unicode)
        {
            if (p < 0 || p >= b.Length) return "";
            int end = p;
            if (unicode)
            {
                while (end + 1 < b.Length && (b[end] != 0 || b[end + 1] != 0)) end += 2;
                return Encoding.Unicode.GetString(b, p, end - p);
            }
            while (end < b.Length && b[end] != 0) end++;
            return Ansi.GetString(b, p, end - p);
        }

        private static int SkipString(byte[] b, int p, bool unicode) =>
            p + 2 + BitConverter.ToUInt16(b, p) * (unicode ? 2 : 1);

        private static string ReadCountedString(byte[] b, int p, bool unicode)
        {
            int n = BitConverter.ToUInt16(b, p) * (unicode ? 2 : 1);
            n = Math.Min(n, b.Length - p - 2);
            return unicode ? Encoding.Unicode.GetString(b, p + 2, n) : Ansi.GetString(b, p + 2, n);
        }
    }
}
