// Stand-in for the ArcGIS Mobile library (ESRI.ArcGIS.Mobile.Gps): GPS connections and the GPS
// display layer. Written from the callers in NORMENIA. SerialPortGpsConnection reads NMEA 0183
// sentences (GGA, RMC, GSA, GSV) from the serial port named by PortName (System.IO.Ports; under
// Mono a pseudo-terminal works) and raises GpsChanged with position, course, speed, fix status and
// satellites. Events are raised on the thread that called Open when it has a synchronization
// context (the UI thread), otherwise on the reading thread.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.IO.Ports;
using System.Linq;
using System.Threading;
using ESRI.ArcGIS.Mobile.FeatureCaching;
using ESRI.ArcGIS.Mobile.Geometries;

namespace ESRI.ArcGIS.Mobile.Gps
{
    public enum GpsFixStatus { Invalid = 0, GpsFix = 1 }
    public enum GpsChangeType { PositionChanged = 1 }
    public enum GpsBaudRate { Baud4800 = 4800, Baud9600 = 9600, Baud19200 = 19200, Baud38400 = 38400, Baud57600 = 57600, Baud115200 = 115200 }

    public class Satellite
    {
        public Satellite(int id, double elevation, double azimuth, double signalStrength)
        {
            Id = id; Elevation = elevation; Azimuth = azimuth; SignalStrength = signalStrength;
        }
        public int Id { get; }
        public double Elevation { get; }
        public double Azimuth { get; }
        public double SignalStrength { get; }
    }

    /// <summary>Base of GPS connections: holds the last fix and raises the change events. The base
    /// itself reads no device; derived classes feed it from OnOpen.</summary>
    public class GpsConnection : Component
    {
        SynchronizationContext _context;

        public event EventHandler GpsChanged;
        public event EventHandler GpsOpened;
        public event EventHandler GpsClosed;
        public event EventHandler GpsError;

        public bool IsOpen { get; private set; }
        public double Latitude { get; protected set; } = double.NaN;
        public double Longitude { get; protected set; } = double.NaN;
        public double Course { get; protected set; } = double.NaN;
        public double Speed { get; protected set; } = double.NaN;
        public DateTime DateTime { get; protected set; }
        public GpsFixStatus FixStatus { get; protected set; }
        public int FixSatelliteCount { get; protected set; }
        public double PositionDilutionOfPrecision { get; protected set; } = double.NaN;
        public double HorizontalDilutionOfPrecision { get; protected set; } = double.NaN;
        public GpsChangeType GpsChangeType { get; protected set; }
        public List<Satellite> SatellitesInView { get; } = new List<Satellite>();
        public List<Satellite> SatellitesUsedInFix { get; } = new List<Satellite>();

        public void Open()
        {
            if (IsOpen) return;
            _context = SynchronizationContext.Current;
            OnOpen();
            IsOpen = true;
            Raise(GpsOpened, EventArgs.Empty);
        }

        public void Close()
        {
            if (!IsOpen) return;
            IsOpen = false;
            OnClose();
            Raise(GpsClosed, EventArgs.Empty);
        }

        protected virtual void OnOpen() { }
        protected virtual void OnClose() { }

        protected void RaiseGpsChanged(EventArgs e) => Raise(GpsChanged, e);
        protected void RaiseGpsError(EventArgs e) => Raise(GpsError, e);

        void Raise(EventHandler handler, EventArgs e)
        {
            if (handler == null) return;
            if (_context != null && SynchronizationContext.Current != _context) _context.Post(_ => handler(this, e), null);
            else handler(this, e);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) Close();
            base.Dispose(disposing);
        }
    }

    /// <summary>Reads NMEA 0183 from a serial port.</summary>
    public class SerialPortGpsConnection : GpsConnection
    {
        System.IO.Stream _stream;
        SerialPort _port;
        readonly Dictionary<int, Satellite> _gsv = new Dictionary<int, Satellite>();
        readonly HashSet<int> _used = new HashSet<int>();
        DateTime? _date; // UTC date of the last RMC sentence

        public string PortName { get; set; }
        public GpsBaudRate BaudRate { get; set; } = GpsBaudRate.Baud4800;
        /// <summary>The port the connection opened (PortName at the last Open).</summary>
        public string UsedPortName { get; private set; }

        protected override void OnOpen()
        {
            base.OnOpen();
            try
            {
                _port = new SerialPort(PortName, (int)BaudRate) { ReadTimeout = 1000 };
                _port.Open();
                _stream = _port.BaseStream;
            }
            catch (System.IO.IOException) when (System.IO.File.Exists(PortName))
            {
                // A pseudo-terminal has no modem lines, so Mono's SerialPort cannot open it: the
                // device is then read as a plain stream.
                _port = null;
                _stream = new System.IO.FileStream(PortName, System.IO.FileMode.Open, System.IO.FileAccess.Read);
            }
            UsedPortName = PortName;
            var stream = _stream;
            new Thread(() => Read(stream)) { IsBackground = true, Name = "NMEA " + PortName }.Start();
        }

        protected override void OnClose()
        {
            base.OnClose();
            var stream = _stream; var port = _port;
            _stream = null; _port = null;
            try { stream?.Dispose(); port?.Close(); } catch { }
        }

        void Read(System.IO.Stream stream)
        {
            var reader = new System.IO.StreamReader(stream, System.Text.Encoding.ASCII);
            while (ReferenceEquals(stream, _stream))
            {
                string line;
                try { line = reader.ReadLine(); }
                catch (TimeoutException) { continue; }
                catch (Exception)
                {
                    if (ReferenceEquals(stream, _stream)) RaiseGpsError(EventArgs.Empty);
                    return;
                }
                if (line == null) { Thread.Sleep(100); continue; }
                try { Parse(line.Trim()); } catch (FormatException) { } catch (IndexOutOfRangeException) { }
            }
        }

        /// <summary>Handles one NMEA sentence ("$GPGGA,..*hh"; any talker id).</summary>
        void Parse(string sentence)
        {
            if (sentence.Length < 7 || sentence[0] != '$') return;
            int star = sentence.IndexOf('*');
            string body = star > 0 ? sentence.Substring(1, star - 1) : sentence.Substring(1);
            if (star > 0 && star + 3 <= sentence.Length)
            {
                int sum = 0;
                foreach (char ch in body) sum ^= ch;
                if (!int.TryParse(sentence.Substring(star + 1, 2), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out int expected) || expected != sum) return;
            }
            var f = body.Split(',');
            switch (f[0].Length >= 5 ? f[0].Substring(f[0].Length - 3) : "")
            {
                case "GGA":
                    {
                        int quality = Int(f, 6);
                        if (quality > 0 && Angle(f, 2, f[3]) is double lat && Angle(f, 4, f[5]) is double lon)
                        {
                            Latitude = lat; Longitude = lon;
                            FixStatus = GpsFixStatus.GpsFix;
                            if (Time(f[1]) is TimeSpan t) DateTime = DateTime.SpecifyKind((_date ?? DateTime.UtcNow.Date) + t, DateTimeKind.Utc).ToLocalTime();
                        }
                        else FixStatus = GpsFixStatus.Invalid;
                        FixSatelliteCount = Int(f, 7);
                        GpsChangeType = GpsChangeType.PositionChanged;
                        RaiseGpsChanged(EventArgs.Empty);
                        break;
                    }
                case "RMC":
                    {
                        if (f.Length > 8 && f[2] == "A" && Angle(f, 3, f[4]) is double lat && Angle(f, 5, f[6]) is double lon)
                        {
                            Latitude = lat; Longitude = lon;
                            FixStatus = GpsFixStatus.GpsFix;
                            if (Dbl(f, 7) is double knots) Speed = knots * 1.852;
                            if (Dbl(f, 8) is double course) Course = course;
                            if (f.Length > 9 && Time(f[1]) is TimeSpan t && DateTime.TryParseExact(f[9], "ddMMyy", CultureInfo.InvariantCulture, DateTimeStyles.None, out var d))
                            {
                                _date = d;
                                DateTime = DateTime.SpecifyKind(d + t, DateTimeKind.Utc).ToLocalTime();
                            }
                        }
                        else if (f.Length > 2 && f[2] == "V") FixStatus = GpsFixStatus.Invalid;
                        GpsChangeType = GpsChangeType.PositionChanged;
                        RaiseGpsChanged(EventArgs.Empty);
                        break;
                    }
                case "GSA":
                    {
                        _used.Clear();
                        for (int i = 3; i <= 14 && i < f.Length; i++) if (Int(f, i) > 0) _used.Add(Int(f, i));
                        if (Dbl(f, 15) is double pdop) PositionDilutionOfPrecision = pdop;
                        if (Dbl(f, 16) is double hdop) HorizontalDilutionOfPrecision = hdop;
                        UpdateSatellites();
                        break;
                    }
                case "GSV":
                    {
                        if (Int(f, 2) == 1) _gsv.Clear();
                        for (int i = 4; i < f.Length; i += 4)
                        {
                            int prn = Int(f, i);
                            if (prn > 0) _gsv[prn] = new Satellite(prn, Dbl(f, i + 1) ?? 0, Dbl(f, i + 2) ?? 0, Dbl(f, i + 3) ?? 0);
                        }
                        if (Int(f, 2) == Int(f, 1)) { UpdateSatellites(); RaiseGpsChanged(EventArgs.Empty); }
                        break;
                    }
            }
        }

        void UpdateSatellites()
        {
            lock (SatellitesInView)
            {
                SatellitesInView.Clear();
                SatellitesInView.AddRange(_gsv.Values);
                SatellitesUsedInFix.Clear();
                SatellitesUsedInFix.AddRange(_gsv.Values.Where(s => _used.Contains(s.Id)));
            }
        }

        static int Int(string[] f, int i) => i < f.Length && int.TryParse(f[i], NumberStyles.Integer, CultureInfo.InvariantCulture, out int v) ? v : 0;
        static double? Dbl(string[] f, int i) => i < f.Length && double.TryParse(f[i], NumberStyles.Float, CultureInfo.InvariantCulture, out double v) ? v : (double?)null;

        /// <summary>NMEA (d)ddmm.mmmm plus hemisphere to signed decimal degrees.</summary>
        static double? Angle(string[] f, int i, string hemisphere)
        {
            if (!(Dbl(f, i) is double v)) return null;
            int deg = (int)(v / 100);
            double result = deg + (v - deg * 100) / 60;
            return hemisphere == "S" || hemisphere == "W" ? -result : result;
        }

        static TimeSpan? Time(string s) =>
            s.Length >= 6 && double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, out double v)
                ? new TimeSpan(0, (int)(v / 10000), (int)(v / 100) % 100, (int)v % 100, (int)Math.Round((v - Math.Floor(v)) * 1000))
                : (TimeSpan?)null;
    }

    /// <summary>Course arrow symbol of the GPS display.</summary>
    public class ArrowSymbol : SimpleMarkerSymbol
    {
        public ArrowSymbol() : base(System.Drawing.Color.Black, 1, System.Drawing.Color.Red, 16, SimpleMarkerStyle.Circle) { }
    }

    /// <summary>Shows the GPS position (and its trail) on the map.</summary>
    public class GpsDisplay : WinForms.MapGraphicLayer
    {
        GpsConnection _connection;
        WinForms.Map _map;
        readonly Queue<Coordinate> _trail = new Queue<Coordinate>();

        public GpsDisplay()
        {
            LocationSymbol.Symbols.Add(new SimpleMarkerSymbol(System.Drawing.Color.Black, 1, System.Drawing.Color.Red, 10, SimpleMarkerStyle.Circle));
            CourseSymbol.Symbols.Add(new ArrowSymbol());
        }

        public bool AutoPan { get; set; }
        public double CourseSpeedThreshold { get; set; }
        public bool ShowTrail { get; set; }
        public int TrailLength { get; set; } = 20;
        public CompositeSymbol LocationSymbol { get; } = new CompositeSymbol();
        public CompositeSymbol CourseSymbol { get; } = new CompositeSymbol();

        public GpsConnection GpsConnection
        {
            get => _connection;
            set
            {
                if (_connection != null) _connection.GpsChanged -= Connection_GpsChanged;
                _connection = value;
                if (_connection != null) _connection.GpsChanged += Connection_GpsChanged;
            }
        }

        /// <summary>The map the display draws on; setting it adds the display to the map's graphic layers.</summary>
        public new WinForms.Map Map
        {
            get => _map;
            set
            {
                if (_map != null) _map.MapGraphicLayers.Remove(this);
                _map = value;
                if (_map != null && !_map.MapGraphicLayers.Contains(this)) _map.MapGraphicLayers.Add(this);
            }
        }

        void Connection_GpsChanged(object sender, EventArgs e) => OnGpsChanged(sender, e);

        protected virtual void OnGpsChanged(object sender, EventArgs e)
        {
            var c = CurrentPosition();
            if (c != null)
            {
                _trail.Enqueue(c);
                while (_trail.Count > Math.Max(TrailLength, 0)) _trail.Dequeue();
                if (AutoPan && _map != null && !_map.Extent.Resize(0.5).Contains(c)) _map.CenterAt(c);
            }
            _map?.Invalidate();
        }

        Coordinate CurrentPosition()
        {
            if (_connection == null || _connection.FixStatus == GpsFixStatus.Invalid || _map?.SpatialReference == null) return null;
            if (double.IsNaN(_connection.Longitude) || double.IsNaN(_connection.Latitude)) return null;
            return _map.SpatialReference.FromGps(_connection.Longitude, _connection.Latitude);
        }

        /// <summary>Draws the trail of the last TrailLength positions.</summary>
        protected virtual void PaintTrail(MapSurface mapSurface)
        {
            if (!ShowTrail || _trail.Count < 2) return;
            using (var pen = new System.Drawing.Pen(System.Drawing.Color.Blue, 2)) mapSurface.DrawPolyline(pen, new CoordinateCollection(_trail));
        }

        protected override void Draw(MapSurface mapSurface)
        {
            base.Draw(mapSurface);
            PaintTrail(mapSurface);
            var c = CurrentPosition();
            if (c == null) return;
            var point = new Geometries.Point(c);
            if (!double.IsNaN(_connection.Speed) && _connection.Speed > CourseSpeedThreshold && !double.IsNaN(_connection.Course))
                foreach (var s in CourseSymbol) { if (s is IOrientableSymbol o) o.Angle = _connection.Course; s.Draw(mapSurface, point); }
            else LocationSymbol.Draw(mapSurface, point);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) { GpsConnection = null; Map = null; }
            base.Dispose(disposing);
        }
    }
}
