// Stand-in for ExifLibrary (ExifLibNet, namespace ExifLibrary): the tags and property types that
// Frm_NORMENIA.PhotoExifAndArchiving.vb writes into a JPEG (GPS position, altitude, date). Written from the callers in
// NORMENIA; tag numbers and value types follow the EXIF 2.2 standard.
using System;
using System.Collections.Generic;
using System.Text;

namespace ExifLibrary
{
    /// <summary>Tag = IFD * 100000 + EXIF tag number (IFD 1: primary image, 3: GPS).</summary>
    public enum ExifTag
    {
        DateTime = 100000 + 0x0132,
        GPSVersionID = 300000 + 0x0000,
        GPSLatitudeRef = 300000 + 0x0001,
        GPSLatitude = 300000 + 0x0002,
        GPSLongitudeRef = 300000 + 0x0003,
        GPSLongitude = 300000 + 0x0004,
        GPSAltitudeRef = 300000 + 0x0005,
        GPSAltitude = 300000 + 0x0006,
    }

    public static class MathEx
    {
        /// <summary>Unsigned rational number (EXIF RATIONAL).</summary>
        public struct UFraction32
        {
            public UFraction32(uint numerator, uint denominator)
            {
                Numerator = numerator;
                Denominator = denominator;
            }

            public UFraction32(uint value) : this(value, 1) { }

            /// <summary>Nearest fraction with a power-of-ten denominator (at most 10^6).</summary>
            public UFraction32(double value)
            {
                if (double.IsNaN(value) || value < 0 || value > uint.MaxValue)
                    throw new ArgumentOutOfRangeException(nameof(value));
                uint den = 1;
                while (den < 1000000 && Math.Abs(value * den - Math.Round(value * den)) > 1e-9
                       && value * den * 10 <= uint.MaxValue)
                    den *= 10;
                Numerator = (uint)Math.Round(value * den);
                Denominator = den;
            }

            public uint Numerator { get; }
            public uint Denominator { get; }
        }
    }

    public abstract class ExifProperty
    {
        protected ExifProperty(ExifTag tag)
        {
            Tag = tag;
        }

        public ExifTag Tag { get; }

        internal abstract ushort Type { get; }
        internal abstract uint Count { get; }
        internal abstract byte[] GetBytes(bool littleEndian);

        internal static byte[] UInt32(uint v, bool le)
        {
            byte[] b = BitConverter.GetBytes(v);
            if (BitConverter.IsLittleEndian != le) Array.Reverse(b);
            return b;
        }

        internal static byte[] Rationals(MathEx.UFraction32[] values, bool le)
        {
            var b = new List<byte>();
            foreach (MathEx.UFraction32 f in values ?? new MathEx.UFraction32[0])
            {
                b.AddRange(UInt32(f.Numerator, le));
                b.AddRange(UInt32(f.Denominator, le));
            }
            return b.ToArray();
        }
    }

    public class ExifAscii : ExifProperty
    {
        private readonly byte[] bytes;

        public ExifAscii(ExifTag tag, string value, Encoding encoding) : base(tag)
        {
            Value = value;
            var b = new List<byte>((encoding ?? Encoding.ASCII).GetBytes(value ?? ""));
            b.Add(0);
            bytes = b.ToArray();
        }

        public string Value { get; }
        internal override ushort Type => 2;
        internal override uint Count => (uint)bytes.Length;
        internal override byte[] GetBytes(bool le) => bytes;
    }

    public class ExifByte : ExifProperty
    {
        public ExifByte(ExifTag tag, byte value) : base(tag)
        {
            Value = value;
        }

        public byte Value { get; }
        internal override ushort Type => 1;
        internal override uint Count => 1;
        internal override byte[] GetBytes(bool le) => new[] { Value };
    }

    public class ExifByteArray : ExifProperty
    {
        public ExifByteArray(ExifTag tag, byte[] value) : base(tag)
        {
            Value = value ?? new byte[0];
        }

        public byte[] Value { get; }
        internal override ushort Type => 1;
        internal override uint Count => (uint)Value.Length;
        internal override byte[] GetBytes(bool le) => Value;
    }

    public class ExifUInt : ExifProperty
    {
        public ExifUInt(ExifTag tag, uint value) : base(tag)
        {
            Value = value;
        }

        public uint Value { get; }
        internal override ushort Type => 4;
        internal override uint Count => 1;
        internal override byte[] GetBytes(bool le) => UInt32(Value, le);
    }

    /// <summary>Date and time as EXIF ASCII "yyyy:MM:dd HH:mm:ss".</summary>
    public class ExifDateTime : ExifProperty
    {
        public ExifDateTime(ExifTag tag, DateTime value) : base(tag)
        {
            Value = value;
        }

        public DateTime Value { get; }
        internal override ushort Type => 2;
        internal override uint Count => 20;
        internal override byte[] GetBytes(bool le) =>
            Encoding.ASCII.GetBytes(Value.ToString("yyyy:MM:dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) + "\0");
    }

    /// <summary>Three rationals: degrees, minutes, seconds.</summary>
    public class GPSLatitudeLongitude : ExifProperty
    {
        public GPSLatitudeLongitude(ExifTag tag, MathEx.UFraction32[] value) : base(tag)
        {
            Value = value;
        }

        public MathEx.UFraction32[] Value { get; }
        internal override ushort Type => 5;
        internal override uint Count => (uint)(Value?.Length ?? 0);
        internal override byte[] GetBytes(bool le) => Rationals(Value, le);
    }

    /// <summary>Three rationals: hours, minutes, seconds.</summary>
    public class GPSTimeStamp : ExifProperty
    {
        public GPSTimeStamp(ExifTag tag, MathEx.UFraction32[] value) : base(tag)
        {
            Value = value;
        }

        public MathEx.UFraction32[] Value { get; }
        internal override ushort Type => 5;
        internal override uint Count => (uint)(Value?.Length ?? 0);
        internal override byte[] GetBytes(bool le) => Rationals(Value, le);
    }

    /// <summary>The properties set on an image, by tag; the tags already in the file count for ContainsKey.</summary>
    public class ExifPropertyCollection
    {
        private readonly ImageFile owner;
        internal readonly Dictionary<ExifTag, ExifProperty> Items = new Dictionary<ExifTag, ExifProperty>();

        internal ExifPropertyCollection(ImageFile owner)
        {
            this.owner = owner;
        }

        public bool ContainsKey(ExifTag tag) => Items.ContainsKey(tag) || owner.HasFileTag(tag);

        /// <summary>Sets the property (replacing one with the same tag).</summary>
        public void Add(ExifProperty item)
        {
            Items[item.Tag] = item;
        }

        public ExifProperty this[ExifTag tag]
        {
            get { return Items[tag]; }
            set { Items[tag] = value; }
        }
    }
}
