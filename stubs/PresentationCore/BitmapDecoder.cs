// Stand-in for WPF imaging in PresentationCore (System.Windows.Media.Imaging): the TIFF, PNG and JPEG
// decoders read the frame sizes from the file headers (no pixel decoding), and a TIFF frame's
// BitmapMetadata answers "/ifd/{ushort=N}" queries with the values of the file's own tags
// (e.g. GeoTIFF ModelPixelScale 33550 and ModelTiepoint 33922 as Double()). Written from the callers
// in NORMENIA (NORMENIA/RasterLayer.vb).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Globalization;
using System.IO;

namespace System.Windows.Media.Imaging
{
    public abstract class BitmapDecoder
    {
        private readonly ReadOnlyCollection<BitmapFrame> _frames;

        internal BitmapDecoder(Uri bitmapUri, BitmapCreateOptions createOptions, BitmapCacheOption cacheOption, string kind)
        {
            if (bitmapUri == null) throw new ArgumentNullException("bitmapUri");
            byte[] bytes = File.ReadAllBytes(ImageFiles.LocalPath(bitmapUri));
            List<BitmapFrame> frames;
            try
            {
                frames = kind == "TIFF" ? TiffFile.ReadFrames(bytes)
                       : kind == "PNG" ? ImageFiles.ReadPngFrame(bytes)
                       : ImageFiles.ReadJpegFrame(bytes);
            }
            catch (Exception ex) when (ex is IndexOutOfRangeException || ex is ArgumentException || ex is InvalidCastException)
            {
                frames = null;
            }
            if (frames == null || frames.Count == 0)
                throw new FileFormatException(bitmapUri, "The image is not a valid " + kind + " file.");
            _frames = new ReadOnlyCollection<BitmapFrame>(frames);
        }

        public ReadOnlyCollection<BitmapFrame> Frames { get { return _frames; } }
    }

    public sealed class TiffBitmapDecoder : BitmapDecoder
    {
        public TiffBitmapDecoder(Uri bitmapUri, BitmapCreateOptions createOptions, BitmapCacheOption cacheOption)
            : base(bitmapUri, createOptions, cacheOption, "TIFF") { }
    }

    public sealed class PngBitmapDecoder : BitmapDecoder
    {
        public PngBitmapDecoder(Uri bitmapUri, BitmapCreateOptions createOptions, BitmapCacheOption cacheOption)
            : base(bitmapUri, createOptions, cacheOption, "PNG") { }
    }

    public sealed class JpegBitmapDecoder : BitmapDecoder
    {
        public JpegBitmapDecoder(Uri bitmapUri, BitmapCreateOptions createOptions, BitmapCacheOption cacheOption)
            : base(bitmapUri, createOptions, cacheOption, "JPEG") { }
    }

    public sealed class BitmapFrame
    {
        internal BitmapFrame(int pixelWidth, int pixelHeight, BitmapMetadata metadata)
        {
            PixelWidth = pixelWidth;
            PixelHeight = pixelHeight;
            Metadata = metadata;
        }

        public int PixelWidth { get; private set; }
        public int PixelHeight { get; private set; }
        public BitmapMetadata Metadata { get; private set; }
    }

    /// <summary>
    /// Metadata of one frame. For TIFF the block is the frame's IFD (Location "/ifd"); it lists its
    /// tags as "/{ushort=N}" and GetQuery takes "/ifd/{ushort=N}" (or the relative "/{ushort=N}").
    /// Any other query, or a tag the file does not have, answers Nothing.
    /// </summary>
    public class BitmapMetadata : IEnumerable<string>
    {
        private readonly string _location;
        private readonly SortedDictionary<int, object> _tags;

        internal BitmapMetadata(string location, SortedDictionary<int, object> tags)
        {
            _location = location;
            _tags = tags ?? new SortedDictionary<int, object>();
        }

        public string Location { get { return _location; } }

        public object GetQuery(string query)
        {
            if (query == null) throw new ArgumentNullException("query");
            string rest = query;
            if (_location != "/" && rest.StartsWith(_location + "/", StringComparison.OrdinalIgnoreCase))
                rest = rest.Substring(_location.Length);
            if (!rest.StartsWith("/{", StringComparison.Ordinal) || !rest.EndsWith("}", StringComparison.Ordinal))
                return null;
            string item = rest.Substring(2, rest.Length - 3);
            int eq = item.IndexOf('=');
            if (eq < 0) return null;
            string type = item.Substring(0, eq).Trim().ToLowerInvariant();
            if (type != "ushort" && type != "uint") return null;
            int tag;
            if (!int.TryParse(item.Substring(eq + 1).Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, out tag)) return null;
            object value;
            if (!_tags.TryGetValue(tag, out value)) return null;
            Array array = value as Array;
            return array != null ? array.Clone() : value;
        }

        public IEnumerator<string> GetEnumerator()
        {
            foreach (int tag in _tags.Keys)
                yield return "/{ushort=" + tag.ToString(CultureInfo.InvariantCulture) + "}";
        }

        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    internal static class ImageFiles
    {
        internal static string LocalPath(Uri uri)
        {
            if (!uri.IsAbsoluteUri || !uri.IsFile)
                throw new NotSupportedException("Only file URIs are supported: " + uri);
            return uri.LocalPath;
        }

        /// <summary>Width and height from the IHDR chunk.</summary>
        internal static List<BitmapFrame> ReadPngFrame(byte[] b)
        {
            byte[] signature = { 0x89, 0x50, 0x4E, 0x47, 0x0D, 0x0A, 0x1A, 0x0A };
            if (b.Length < 24) return null;
            for (int i = 0; i < 8; i++) if (b[i] != signature[i]) return null;
            if (b[12] != 'I' || b[13] != 'H' || b[14] != 'D' || b[15] != 'R') return null;
            int width = (b[16] << 24) | (b[17] << 16) | (b[18] << 8) | b[19];
            int height = (b[20] << 24) | (b[21] << 16) | (b[22] << 8) | b[23];
            if (width <= 0 || height <= 0) return null;
            return new List<BitmapFrame> { new BitmapFrame(width, height, new BitmapMetadata("/", null)) };
        }

        /// <summary>Width and height from the first start-of-frame marker (SOF0..SOF15, not DHT/JPG/DAC).</summary>
        internal static List<BitmapFrame> ReadJpegFrame(byte[] b)
        {
            if (b.Length < 4 || b[0] != 0xFF || b[1] != 0xD8) return null;
            int p = 2;
            while (p + 3 < b.Length)
            {
                if (b[p] != 0xFF) return null;
                byte marker = b[p + 1];
                if (marker == 0xFF) { p++; continue; }
                if (marker == 0x01 || (marker >= 0xD0 && marker <= 0xD7)) { p += 2; continue; }
                if (marker == 0xD9 || marker == 0xDA) return null;
                int length = (b[p + 2] << 8) | b[p + 3];
                if (marker >= 0xC0 && marker <= 0xCF && marker != 0xC4 && marker != 0xC8 && marker != 0xCC)
                {
                    int height = (b[p + 5] << 8) | b[p + 6];
                    int width = (b[p + 7] << 8) | b[p + 8];
                    if (width <= 0 || height <= 0) return null;
                    return new List<BitmapFrame> { new BitmapFrame(width, height, new BitmapMetadata("/", null)) };
                }
                p += 2 + length;
            }
            return null;
        }
    }

    /// <summary>Classic TIFF (not BigTIFF): one frame per IFD of the main chain, with all its tags.</summary>
    internal static class TiffFile
    {
        internal static List<BitmapFrame> ReadFrames(byte[] b)
        {
            if (b.Length < 8) return null;
            bool little;
            if (b[0] == 'I' && b[1] == 'I') little = true;
            else if (b[0] == 'M' && b[1] == 'M') little = false;
            else return null;
            if (U16(b, 2, little) != 42) return null;

            var frames = new List<BitmapFrame>();
            var seen = new HashSet<long>();
            long offset = U32(b, 4, little);
            while (offset != 0 && seen.Add(offset))
            {
                int count = U16(b, (int)offset, little);
                var tags = new SortedDictionary<int, object>();
                for (int i = 0; i < count; i++)
                {
                    int entry = (int)offset + 2 + i * 12;
                    int tag = U16(b, entry, little);
                    object value = ReadValue(b, entry, little);
                    if (value != null) tags[tag] = value;
                }
                object w, h;
                if (!tags.TryGetValue(256, out w) || !tags.TryGetValue(257, out h)) return null;
                frames.Add(new BitmapFrame(Convert.ToInt32(w), Convert.ToInt32(h), new BitmapMetadata("/ifd", tags)));
                offset = U32(b, (int)offset + 2 + count * 12, little);
            }
            return frames;
        }

        /// <summary>
        /// One value for count 1, an array otherwise: BYTE byte, ASCII String, SHORT UInt16, LONG UInt32,
        /// RATIONAL UInt64 (denominator in the high half), SBYTE SByte, UNDEFINED Byte(), SSHORT Int16,
        /// SLONG Int32, SRATIONAL Int64, FLOAT Single, DOUBLE Double.
        /// </summary>
        private static object ReadValue(byte[] b, int entry, bool little)
        {
            int type = U16(b, entry + 2, little);
            long count = U32(b, entry + 4, little);
            int[] sizes = { 0, 1, 1, 2, 4, 8, 1, 1, 2, 4, 8, 4, 8 };
            if (type < 1 || type > 12 || count < 1) return null;
            long total = count * sizes[type];
            long at = total <= 4 ? entry + 8 : U32(b, entry + 8, little);
            if (at + total > b.Length) return null;
            int n = (int)count, p = (int)at;

            switch (type)
            {
                case 2:
                {
                    int end = p;
                    while (end < p + n && b[end] != 0) end++;
                    return System.Text.Encoding.ASCII.GetString(b, p, end - p);
                }
                case 7:
                {
                    var raw = new byte[n];
                    Array.Copy(b, p, raw, 0, n);
                    return raw;
                }
            }

            Array values;
            switch (type)
            {
                case 1: values = new byte[n]; break;
                case 3: values = new ushort[n]; break;
                case 4: values = new uint[n]; break;
                case 5: values = new ulong[n]; break;
                case 6: values = new sbyte[n]; break;
                case 8: values = new short[n]; break;
                case 9: values = new int[n]; break;
                case 10: values = new long[n]; break;
                case 11: values = new float[n]; break;
                default: values = new double[n]; break;
            }
            for (int i = 0; i < n; i++)
            {
                int q = p + i * sizes[type];
                object v;
                switch (type)
                {
                    case 1: v = b[q]; break;
                    case 3: v = (ushort)U16(b, q, little); break;
                    case 4: v = U32(b, q, little); break;
                    case 5: v = ((ulong)U32(b, q + 4, little) << 32) | U32(b, q, little); break;
                    case 6: v = (sbyte)b[q]; break;
                    case 8: v = (short)U16(b, q, little); break;
                    case 9: v = (int)U32(b, q, little); break;
                    case 10: v = (long)(((ulong)U32(b, q + 4, little) << 32) | U32(b, q, little)); break;
                    case 11: v = BitConverter.ToSingle(Ordered(b, q, 4, little), 0); break;
                    default: v = BitConverter.ToDouble(Ordered(b, q, 8, little), 0); break;
                }
                values.SetValue(v, i);
            }
            return n == 1 ? values.GetValue(0) : values;
        }

        private static byte[] Ordered(byte[] b, int at, int size, bool little)
        {
            var part = new byte[size];
            Array.Copy(b, at, part, 0, size);
            if (little != BitConverter.IsLittleEndian) Array.Reverse(part);
            return part;
        }

        private static int U16(byte[] b, int at, bool little)
        {
            return little ? b[at] | (b[at + 1] << 8) : (b[at] << 8) | b[at + 1];
        }

        private static uint U32(byte[] b, int at, bool little)
        {
            return little
                ? (uint)(b[at] | (b[at + 1] << 8) | (b[at + 2] << 16) | (b[at + 3] << 24))
                : (uint)((b[at] << 24) | (b[at + 1] << 16) | (b[at + 2] << 8) | b[at + 3]);
        }
    }
}
