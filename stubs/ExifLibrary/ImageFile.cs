// Stand-in for ExifLibrary (ExifLibNet, namespace ExifLibrary): ImageFile reads a JPEG, keeps all of
// its segments and re-writes its EXIF block (APP1, TIFF IFD0/Exif/Interop/GPS/IFD1 with thumbnail)
// with the properties set. Written from the callers in NORMENIA; the layout follows the JPEG and
// EXIF 2.2 standards. Offsets inside maker notes are copied as they are.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace ExifLibrary
{
    public class ImageFile
    {
        private const ushort ExifPointer = 0x8769, GpsPointer = 0x8825, InteropPointer = 0xA005;
        private const ushort ThumbOffset = 0x0201, ThumbLength = 0x0202;
        private static readonly int[] TypeSize = { 0, 1, 1, 2, 4, 8, 1, 1, 2, 4, 8, 4, 8 };

        private sealed class Entry
        {
            public ushort Type;
            public uint Count;
            public byte[] Data;
        }

        private sealed class Ifd : SortedDictionary<ushort, Entry> { }

        private readonly List<byte[]> segments = new List<byte[]>(); // whole marker segments before SOS
        private byte[] tail;                                          // from SOS to the end
        private int exifIndex = -1;                                   // index of the EXIF APP1 in segments
        private bool le = true;
        private Ifd ifd0 = new Ifd(), exif = new Ifd(), interop = new Ifd(), gps = new Ifd(), ifd1 = new Ifd();
        private byte[] thumbnail;

        private ImageFile()
        {
            Properties = new ExifPropertyCollection(this);
        }

        public ExifPropertyCollection Properties { get; }

        public static ImageFile FromFile(string filename)
        {
            var f = new ImageFile();
            f.ReadJpeg(File.ReadAllBytes(filename));
            return f;
        }

        public void Save(string filename)
        {
            foreach (ExifProperty p in Properties.Items.Values)
            {
                Ifd ifd = IfdOf(p.Tag);
                ushort id = (ushort)((int)p.Tag % 100000);
                byte[] data = p.GetBytes(le);
                if (data.Length == 0) ifd.Remove(id);
                else ifd[id] = new Entry { Type = p.Type, Count = p.Count, Data = data };
            }
            byte[] tiff = WriteTiff(true);
            if (tiff.Length + 8 > 65535) tiff = WriteTiff(false); // too big for one APP1: drop the thumbnail
            if (tiff.Length + 8 > 65535) throw new InvalidOperationException("EXIF data too large.");
            var app1 = new MemoryStream();
            int len = 2 + 6 + tiff.Length;
            app1.Write(new byte[] { 0xFF, 0xE1, (byte)(len >> 8), (byte)len }, 0, 4);
            app1.Write(Encoding.ASCII.GetBytes("Exif\0\0"), 0, 6);
            app1.Write(tiff, 0, tiff.Length);

            using (var fs = new FileStream(filename, FileMode.Create, FileAccess.Write))
            {
                fs.WriteByte(0xFF);
                fs.WriteByte(0xD8);
                int insertAt = exifIndex;
                if (insertAt < 0)
                    insertAt = segments.Count > 0 && segments[0][1] == 0xE0 ? 1 : 0; // after a JFIF APP0
                for (int i = 0; i <= segments.Count; i++)
                {
                    if (i == insertAt) app1.WriteTo(fs);
                    if (i < segments.Count && i != exifIndex) fs.Write(segments[i], 0, segments[i].Length);
                }
                fs.Write(tail, 0, tail.Length);
            }
        }

        internal bool HasFileTag(ExifTag tag) => IfdOf(tag).ContainsKey((ushort)((int)tag % 100000));

        private Ifd IfdOf(ExifTag tag)
        {
            switch ((int)tag / 100000)
            {
                case 1: return ifd0;
                case 2: return exif;
                case 3: return gps;
                default: throw new ArgumentException("Unknown tag " + tag);
            }
        }

        // ---- JPEG ----

        private void ReadJpeg(byte[] b)
        {
            if (b.Length < 4 || b[0] != 0xFF || b[1] != 0xD8)
                throw new NotSupportedException("Not a JPEG file.");
            int pos = 2;
            while (pos + 1 < b.Length)
            {
                if (b[pos] != 0xFF) throw new NotSupportedException("Corrupt JPEG file.");
                byte m = b[pos + 1];
                if (m == 0xFF) { pos++; continue; }
                if (m == 0xDA || m == 0xD9) break;
                if (m == 0x01 || (m >= 0xD0 && m <= 0xD7))
                {
                    segments.Add(new[] { (byte)0xFF, m });
                    pos += 2;
                    continue;
                }
                int len = (b[pos + 2] << 8) | b[pos + 3];
                if (pos + 2 + len > b.Length) throw new NotSupportedException("Corrupt JPEG file.");
                var seg = new byte[2 + len];
                Buffer.BlockCopy(b, pos, seg, 0, seg.Length);
                if (m == 0xE1 && exifIndex < 0 && len >= 8 + 6 && Encoding.ASCII.GetString(seg, 4, 6) == "Exif\0\0")
                {
                    exifIndex = segments.Count;
                    ReadTiff(seg, 10);
                }
                segments.Add(seg);
                pos += seg.Length;
            }
            tail = new byte[b.Length - pos];
            Buffer.BlockCopy(b, pos, tail, 0, tail.Length);
        }

        // ---- TIFF read ----

        private void ReadTiff(byte[] b, int t)
        {
            le = b[t] == (byte)'I';
            uint first = U32(b, t + 4);
            uint next;
            ifd0 = ReadIfd(b, t, first, out next);
            if (ifd0.TryGetValue(ExifPointer, out Entry e)) exif = ReadIfd(b, t, U32(e.Data, 0), out _);
            if (exif.TryGetValue(InteropPointer, out e)) interop = ReadIfd(b, t, U32(e.Data, 0), out _);
            if (ifd0.TryGetValue(GpsPointer, out e)) gps = ReadIfd(b, t, U32(e.Data, 0), out _);
            if (next != 0)
            {
                ifd1 = ReadIfd(b, t, next, out _);
                if (ifd1.TryGetValue(ThumbOffset, out Entry o) && ifd1.TryGetValue(ThumbLength, out Entry l))
                {
                    long start = t + (long)U32(o.Data, 0), n = U32(l.Data, 0);
                    if (start + n <= b.Length)
                    {
                        thumbnail = new byte[n];
                        Buffer.BlockCopy(b, (int)start, thumbnail, 0, (int)n);
                    }
                }
            }
        }

        private Ifd ReadIfd(byte[] b, int t, uint offset, out uint next)
        {
            var ifd = new Ifd();
            next = 0;
            long p = t + (long)offset;
            if (offset == 0 || p + 2 > b.Length) return ifd;
            int n = U16(b, (int)p);
            p += 2;
            for (int i = 0; i < n && p + 12 <= b.Length; i++, p += 12)
            {
                ushort tag = U16(b, (int)p), type = U16(b, (int)p + 2);
                uint count = U32(b, (int)p + 4);
                if (type == 0 || type >= TypeSize.Length) continue;
                long size = (long)count * TypeSize[type];
                long at = size <= 4 ? p + 8 : t + (long)U32(b, (int)p + 8);
                if (at + size > b.Length) continue;
                var data = new byte[size];
                Buffer.BlockCopy(b, (int)at, data, 0, (int)size);
                ifd[tag] = new Entry { Type = type, Count = count, Data = data };
            }
            if (p + 4 <= b.Length) next = U32(b, (int)p);
            return ifd;
        }

        // ---- TIFF write ----

        private byte[] WriteTiff(bool withThumbnail)
        {
            var w = new MemoryStream();
            w.Write(le ? new byte[] { 0x49, 0x49, 0x2A, 0x00 } : new byte[] { 0x4D, 0x4D, 0x00, 0x2A }, 0, 4);
            Put32(w, 8);

            SetPointer(exif, InteropPointer, interop.Count > 0);
            SetPointer(ifd0, ExifPointer, exif.Count > 0);
            SetPointer(ifd0, GpsPointer, gps.Count > 0);
            bool thumb = withThumbnail && ifd1.Count > 0;
            if (thumb && thumbnail != null) ifd1[ThumbLength] = LongEntry((uint)thumbnail.Length);
            else { ifd1.Remove(ThumbOffset); ifd1.Remove(ThumbLength); }

            var fix = new Dictionary<string, long>(); // name -> position of a LONG to patch
            long next0 = WriteIfd(w, ifd0, fix, "0");
            if (exif.Count > 0) { Patch(w, fix["0" + ExifPointer], w.Position); WriteIfd(w, exif, fix, "e"); }
            if (interop.Count > 0) { Patch(w, fix["e" + InteropPointer], w.Position); WriteIfd(w, interop, fix, "i"); }
            if (gps.Count > 0) { Patch(w, fix["0" + GpsPointer], w.Position); WriteIfd(w, gps, fix, "g"); }
            if (thumb)
            {
                Patch(w, next0, w.Position);
                WriteIfd(w, ifd1, fix, "1");
                if (thumbnail != null && fix.ContainsKey("1" + ThumbOffset))
                {
                    Patch(w, fix["1" + ThumbOffset], w.Position);
                    w.Write(thumbnail, 0, thumbnail.Length);
                }
            }
            return w.ToArray();
        }

        // Writes one IFD and its values; returns the position of its "next IFD" field (left 0).
        private long WriteIfd(MemoryStream w, Ifd ifd, Dictionary<string, long> fix, string name)
        {
            long start = w.Position;
            long dataAt = start + 2 + 12L * ifd.Count + 4;
            Put16(w, (ushort)ifd.Count);
            var later = new List<byte[]>();
            foreach (KeyValuePair<ushort, Entry> kv in ifd)
            {
                Entry e = kv.Value;
                Put16(w, kv.Key);
                Put16(w, e.Type);
                Put32(w, e.Count);
                if (kv.Key == ExifPointer || kv.Key == GpsPointer || kv.Key == InteropPointer || kv.Key == ThumbOffset)
                {
                    fix[name + kv.Key] = w.Position;
                    Put32(w, 0);
                }
                else if (e.Data.Length <= 4)
                {
                    w.Write(e.Data, 0, e.Data.Length);
                    w.Write(new byte[4 - e.Data.Length], 0, 4 - e.Data.Length);
                }
                else
                {
                    Put32(w, (uint)dataAt);
                    later.Add(e.Data);
                    dataAt += e.Data.Length + (e.Data.Length & 1);
                }
            }
            long next = w.Position;
            Put32(w, 0);
            foreach (byte[] d in later)
            {
                w.Write(d, 0, d.Length);
                if ((d.Length & 1) == 1) w.WriteByte(0);
            }
            return next;
        }

        private void SetPointer(Ifd ifd, ushort tag, bool present)
        {
            if (present) ifd[tag] = LongEntry(0);
            else ifd.Remove(tag);
        }

        private Entry LongEntry(uint v) => new Entry { Type = 4, Count = 1, Data = ExifProperty.UInt32(v, le) };

        private void Patch(MemoryStream w, long at, long value)
        {
            long keep = w.Position;
            w.Position = at;
            Put32(w, (uint)value);
            w.Position = keep;
        }

        private void Put16(Stream w, ushort v)
        {
            if (le) { w.WriteByte((byte)v); w.WriteByte((byte)(v >> 8)); }
            else { w.WriteByte((byte)(v >> 8)); w.WriteByte((byte)v); }
        }

        private void Put32(Stream w, uint v)
        {
            byte[] b = ExifProperty.UInt32(v, le);
            w.Write(b, 0, 4);
        }

        private ushort U16(byte[] b, int p) =>
            le ? (ushort)(b[p] | (b[p + 1] << 8)) : (ushort)((b[p] << 8) | b[p + 1]);

        private uint U32(byte[] b, int p) =>
            le ? (uint)(b[p] | (b[p + 1] << 8) | (b[p + 2] << 16) | (b[p + 3] << 24))
               : (uint)((b[p] << 24) | (b[p + 1] << 16) | (b[p + 2] << 8) | b[p + 3]);
    }
}
