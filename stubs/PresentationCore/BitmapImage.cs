// Stand-in for WPF imaging in PresentationCore (System.Windows.Media.Imaging, System.Windows.Media):
// BitmapImage decodes a file (TIFF, PNG, JPEG, whatever GDI+ reads) for real with System.Drawing
// (libgdiplus under Mono), optionally scaled to DecodePixelWidth/Height, and CopyPixels gives the
// pixels as Bgr24 (opaque sources) or Bgra32 (sources with alpha). Written from the callers in
// NORMENIA (NORMENIA/RasterLayer.vb).
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.IO;
using System.Runtime.InteropServices;

namespace System.Windows.Media
{
    /// <summary>The pixel layout of a decoded image; only Bgr24 and Bgra32 are produced here.</summary>
    public struct PixelFormat
    {
        private readonly string _name;
        private readonly int _bitsPerPixel;

        internal PixelFormat(string name, int bitsPerPixel)
        {
            _name = name;
            _bitsPerPixel = bitsPerPixel;
        }

        internal static readonly PixelFormat Bgr24 = new PixelFormat("Bgr24", 24);
        internal static readonly PixelFormat Bgra32 = new PixelFormat("Bgra32", 32);

        public int BitsPerPixel { get { return _bitsPerPixel; } }

        public override string ToString() { return _name ?? "Default"; }
    }
}

namespace System.Windows.Media.Imaging
{
    public enum BitmapCreateOptions
    {
        None = 0,
    }

    public enum BitmapCacheOption
    {
        None = 2,
    }

    public class BitmapImage : ISupportInitialize
    {
        private bool _initializing;
        private bool _initialized;
        private bool _frozen;
        private Uri _uriSource;
        private int _decodePixelWidth;
        private int _decodePixelHeight;
        private BitmapCacheOption _cacheOption = BitmapCacheOption.None;

        private byte[] _pixels;          // tightly packed rows, top-down
        private int _pixelWidth;
        private int _pixelHeight;
        private PixelFormat _format;

        public BitmapImage() { }

        public Uri UriSource
        {
            get { return _uriSource; }
            set { CheckWritable(); _uriSource = value; }
        }

        public int DecodePixelWidth
        {
            get { return _decodePixelWidth; }
            set
            {
                CheckWritable();
                if (value < 0) throw new ArgumentOutOfRangeException("value");
                _decodePixelWidth = value;
            }
        }

        public int DecodePixelHeight
        {
            get { return _decodePixelHeight; }
            set
            {
                CheckWritable();
                if (value < 0) throw new ArgumentOutOfRangeException("value");
                _decodePixelHeight = value;
            }
        }

        public BitmapCacheOption CacheOption
        {
            get { return _cacheOption; }
            set { CheckWritable(); _cacheOption = value; }
        }

        /// <summary>Width of the decoded image in pixels.</summary>
        public int PixelWidth { get { return _pixelWidth; } }

        /// <summary>Height of the decoded image in pixels.</summary>
        public int PixelHeight { get { return _pixelHeight; } }

        public PixelFormat Format { get { return _format; } }

        public void BeginInit()
        {
            CheckWritable();
            if (_initializing || _initialized)
                throw new InvalidOperationException("Cannot set the initializing state more than once.");
            _initializing = true;
        }

        public void EndInit()
        {
            CheckWritable();
            if (!_initializing)
                throw new InvalidOperationException("Must call BeginInit before EndInit.");
            if (_uriSource == null)
                throw new InvalidOperationException("Property 'UriSource' or property 'StreamSource' must be set.");
            _initializing = false;
            _initialized = true;
            Decode(ImageFiles.LocalPath(_uriSource));
        }

        public void Freeze()
        {
            _frozen = true;
        }

        /// <summary>Copies the pixels of sourceRect (the whole image when it is empty) into buffer, row by row.</summary>
        public void CopyPixels(Int32Rect sourceRect, IntPtr buffer, int bufferSize, int stride)
        {
            if (_pixels == null) throw new InvalidOperationException("The image has not been decoded (EndInit was not called).");
            if (buffer == IntPtr.Zero) throw new ArgumentNullException("buffer");
            if (sourceRect.IsEmpty) sourceRect = new Int32Rect(0, 0, _pixelWidth, _pixelHeight);
            if (sourceRect.X < 0 || sourceRect.Y < 0 || sourceRect.Width < 0 || sourceRect.Height < 0
                || sourceRect.X + sourceRect.Width > _pixelWidth || sourceRect.Y + sourceRect.Height > _pixelHeight)
                throw new ArgumentOutOfRangeException("sourceRect");
            if (stride < 1) throw new ArgumentOutOfRangeException("stride", "Parameter must be greater than zero.");

            int bytesPerPixel = _format.BitsPerPixel / 8;
            int rowBytes = sourceRect.Width * bytesPerPixel;
            if (stride < rowBytes) throw new ArgumentOutOfRangeException("stride", "Parameter value cannot be less than " + rowBytes + ".");
            if (sourceRect.Width == 0 || sourceRect.Height == 0) return;
            long needed = (long)(sourceRect.Height - 1) * stride + rowBytes;
            if (bufferSize < needed) throw new ArgumentException("Buffer size is not sufficient.", "buffer");

            int sourceStride = _pixelWidth * bytesPerPixel;
            for (int row = 0; row < sourceRect.Height; row++)
            {
                int from = (sourceRect.Y + row) * sourceStride + sourceRect.X * bytesPerPixel;
                Marshal.Copy(_pixels, from, IntPtr.Add(buffer, row * stride), rowBytes);
            }
        }

        private void CheckWritable()
        {
            if (_frozen) throw new InvalidOperationException("Cannot set a property on object 'BitmapImage' because it is in a read-only state.");
        }

        private void Decode(string path)
        {
            byte[] bytes = File.ReadAllBytes(path);
            using (var stream = new MemoryStream(bytes))
            using (var image = new Bitmap(stream))
            {
                bool alpha = Image.IsAlphaPixelFormat(image.PixelFormat);
                System.Drawing.Imaging.PixelFormat gdiFormat = alpha
                    ? System.Drawing.Imaging.PixelFormat.Format32bppArgb
                    : System.Drawing.Imaging.PixelFormat.Format24bppRgb;
                _format = alpha ? PixelFormat.Bgra32 : PixelFormat.Bgr24;

                // Both decode sizes set: exactly that size. One set: the other follows the aspect ratio.
                int width = image.Width, height = image.Height;
                if (_decodePixelWidth > 0 && _decodePixelHeight > 0)
                {
                    width = _decodePixelWidth;
                    height = _decodePixelHeight;
                }
                else if (_decodePixelWidth > 0)
                {
                    width = _decodePixelWidth;
                    height = Math.Max(1, (int)Math.Round((double)image.Height * width / image.Width));
                }
                else if (_decodePixelHeight > 0)
                {
                    height = _decodePixelHeight;
                    width = Math.Max(1, (int)Math.Round((double)image.Width * height / image.Height));
                }

                if (width == image.Width && height == image.Height)
                {
                    ReadPixels(image, gdiFormat);
                }
                else
                {
                    using (var scaled = new Bitmap(width, height, gdiFormat))
                    {
                        using (Graphics g = Graphics.FromImage(scaled))
                        using (var attributes = new ImageAttributes())
                        {
                            attributes.SetWrapMode(WrapMode.TileFlipXY);
                            g.CompositingMode = CompositingMode.SourceCopy;
                            g.InterpolationMode = InterpolationMode.HighQualityBilinear;
                            g.PixelOffsetMode = PixelOffsetMode.Half;
                            g.DrawImage(image, new Rectangle(0, 0, width, height), 0, 0, image.Width, image.Height, GraphicsUnit.Pixel, attributes);
                        }
                        ReadPixels(scaled, gdiFormat);
                    }
                }
            }
        }

        private void ReadPixels(Bitmap bitmap, System.Drawing.Imaging.PixelFormat gdiFormat)
        {
            int bytesPerPixel = gdiFormat == System.Drawing.Imaging.PixelFormat.Format32bppArgb ? 4 : 3;
            int rowBytes = bitmap.Width * bytesPerPixel;
            var pixels = new byte[rowBytes * bitmap.Height];
            BitmapData data = bitmap.LockBits(new Rectangle(0, 0, bitmap.Width, bitmap.Height), ImageLockMode.ReadOnly, gdiFormat);
            try
            {
                for (int row = 0; row < bitmap.Height; row++)
                    Marshal.Copy(IntPtr.Add(data.Scan0, row * data.Stride), pixels, row * rowBytes, rowBytes);
            }
            finally
            {
                bitmap.UnlockBits(data);
            }
            _pixels = pixels;
            _pixelWidth = bitmap.Width;
            _pixelHeight = bitmap.Height;
        }
    }
}
