// Stand-in for ZylGpsReceiver (ZylSoft.Gps.BaseGpsReceiver, GpsReceiver): reads NMEA 0183 sentences
// (GGA, RMC, GSA, GSV, with checksum) from a serial port for real through System.IO.Ports.SerialPort (see PortReader) and raises
// the position, speed, course and satellite events. DetectAllGps is PLAIN: it probes nothing and lists the
// serial ports present (see DetectAllGps). Written from the callers in NORMENIA (Gps.vb).
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using System.IO.Ports;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;

namespace ZylSoft.Gps
{
    public class BaseGpsReceiver : Component
    {
        /// <summary>Kept as given; this stand-in has nothing to unlock.</summary>
        public static string UnlockKey { get; set; }
    }

    /// <summary>
    /// A GPS receiver on a serial port. Port COMn opens the device named by the environment variable ZYLGPS_COMn
    /// when it is set (e.g. ZYLGPS_COM3=/dev/pts/4 or /dev/ttyUSB0), otherwise "COMn" on Windows and /dev/ttyS(n-1) elsewhere.
    /// Events are raised on the receiver's own reading thread.
    /// </summary>
    public class GpsReceiver : BaseGpsReceiver
    {
        private const int NoDataIdleMilliseconds = 5000;
        private const int ReconnectPauseMilliseconds = 1000;

        private readonly object _lock = new object();
        private readonly SerialCommPort _commPort;
        private readonly SerialBaudRate _baudRate;
        private PortReader _port;
        private Thread _reader;
        private volatile bool _running;

        // What the sentences said so far (touched only by the reading thread, and by Position under _lock).
        private double _latitude, _longitude, _pdop = -1, _hdop = -1, _speed = double.NaN, _course = double.NaN;
        private bool _hasPosition, _idle;
        private DateTime _date = DateTime.MinValue;
        private TimeSpan _time;
        private int _satelliteCount;
        private readonly Dictionary<string, List<Satellite>> _satellites = new Dictionary<string, List<Satellite>>();
        private readonly Dictionary<string, List<Satellite>> _gsvInProgress = new Dictionary<string, List<Satellite>>();

        public GpsReceiver() : this(SerialCommPort.COM1, SerialBaudRate.Baud4800) { }

        public GpsReceiver(SerialCommPort commPort, SerialBaudRate baudRate)
        {
            _commPort = commPort;
            _baudRate = baudRate;
        }

        /// <summary>Milliseconds the reading thread waits when no bytes are pending on the port.</summary>
        public int Interval { get; set; } = 100;

        /// <summary>When the port fails or goes away, keep trying to open it again until Close.</summary>
        public bool AutoReconnect { get; set; }

        public event EventHandler<DmsPositionEventArgs> Position2DChanged;
        public event EventHandler<ParamEventArgs> SpeedChanged;
        public event EventHandler<ParamEventArgs> CourseChanged;
        public event EventHandler SatellitesReceived;
        public event EventHandler<DmsPositionEventArgs> Idle;
        public event EventHandler<ConnectionEventArgs> Disconnected;
        public event EventHandler<DetectingEventArgs> Detecting;

        /// <summary>The latest position, fix time and satellites.</summary>
        public DmsPosition Position
        {
            get { lock (_lock) return Snapshot(); }
        }

        /// <summary>The device that port n stands for on this machine.</summary>
        internal static string GetPortName(SerialCommPort port)
        {
            int n = (int)port;
            string mapped = Environment.GetEnvironmentVariable("ZYLGPS_COM" + n);
            if (!string.IsNullOrEmpty(mapped))
                return mapped;
            return Path.DirectorySeparatorChar == '\\' ? "COM" + n : "/dev/ttyS" + (n - 1);
        }

        /// <summary>Opens the serial port (throws if it cannot) and starts reading sentences.</summary>
        public void Open()
        {
            if (_running) return;
            PortReader port = OpenPort();
            lock (_lock) _port = port;
            _running = true;
            _idle = false;
            _reader = new Thread(ReadLoop) { IsBackground = true, Name = "ZylSoft.Gps " + _commPort };
            _reader.Start();
        }

        public void Close()
        {
            _running = false;
            Thread reader = _reader;
            _reader = null;
            ClosePort();
            if (reader != null && reader != Thread.CurrentThread)
                reader.Join(2000);
        }

        /// <summary>
        /// PLAIN stand-in of device detection: probes nothing. It lists the ports named "COMn" by the system and the
        /// ports mapped by ZYLGPS_COMn variables whose device exists, raises Detecting for each (Cancel stops the list),
        /// and reports each with baud rate minBaudRate.
        /// </summary>
        public Dictionary<SerialCommPort, SerialBaudRate> DetectAllGps(SerialBaudRate minBaudRate, SerialBaudRate maxBaudRate)
        {
            var ports = new SortedSet<int>();
            foreach (string name in SerialPort.GetPortNames())
            {
                Match m = Regex.Match(name, @"^COM(\d+)$", RegexOptions.IgnoreCase);
                if (m.Success) ports.Add(int.Parse(m.Groups[1].Value, CultureInfo.InvariantCulture));
            }
            foreach (DictionaryEntry v in Environment.GetEnvironmentVariables())
            {
                Match m = Regex.Match((string)v.Key, @"^ZYLGPS_COM(\d+)$");
                if (m.Success && File.Exists((string)v.Value)) ports.Add(int.Parse(m.Groups[1].Value, CultureInfo.InvariantCulture));
            }

            var found = new Dictionary<SerialCommPort, SerialBaudRate>();
            foreach (int n in ports)
            {
                var e = new DetectingEventArgs((SerialCommPort)n, minBaudRate);
                Detecting?.Invoke(this, e);
                if (e.Cancel) break;
                found[(SerialCommPort)n] = minBaudRate;
            }
            return found;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) Close();
            base.Dispose(disposing);
        }

        private PortReader OpenPort()
        {
            return PortReader.Open(GetPortName(_commPort), (int)_baudRate);
        }

        private void ClosePort()
        {
            PortReader port;
            lock (_lock) { port = _port; _port = null; }
            port?.Dispose();
        }

        private void ReadLoop()
        {
            var line = new StringBuilder();
            var buffer = new byte[4096];
            DateTime lastData = DateTime.UtcNow;
            while (_running)
            {
                PortReader port;
                lock (_lock) port = _port;
                if (port == null)
                {
                    if (!AutoReconnect) return;
                    Thread.Sleep(ReconnectPauseMilliseconds);
                    try
                    {
                        PortReader reopened = OpenPort();
                        lock (_lock) { if (_running) _port = reopened; else reopened.Dispose(); }
                        lastData = DateTime.UtcNow;
                    }
                    catch (Exception) { }
                    continue;
                }

                int n;
                try
                {
                    n = port.Read(buffer, Math.Max(10, Interval));
                }
                catch (Exception)
                {
                    if (!_running) return;
                    ClosePort();
                    line.Clear();
                    Disconnected?.Invoke(this, new ConnectionEventArgs());
                    continue;
                }

                if (n == 0)
                {
                    if (!_idle && (DateTime.UtcNow - lastData).TotalMilliseconds > NoDataIdleMilliseconds)
                        SetIdle();
                    continue;
                }
                lastData = DateTime.UtcNow;
                for (int i = 0; i < n; i++)
                {
                    char c = (char)buffer[i];
                    if (c == '\n' || c == '\r')
                    {
                        if (line.Length > 0) Sentence(line.ToString());
                        line.Clear();
                    }
                    else if (line.Length < 200)
                        line.Append(c);
                    else
                        line.Clear();
                }
            }
        }

        /// <summary>Checks one NMEA line and hands its fields on; lines with a wrong checksum are dropped.</summary>
        private void Sentence(string text)
        {
            int start = text.IndexOf('$');
            if (start < 0) return;
            text = text.Substring(start + 1);
            int star = text.IndexOf('*');
            if (star >= 0)
            {
                byte sum = 0;
                for (int i = 0; i < star; i++) sum ^= (byte)text[i];
                if (star + 3 > text.Length || !byte.TryParse(text.Substring(star + 1, 2), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out byte given) || given != sum)
                    return;
                text = text.Substring(0, star);
            }
            string[] f = text.Split(',');
            if (f[0].Length < 5) return;
            string talker = f[0].Substring(0, f[0].Length - 3);
            switch (f[0].Substring(f[0].Length - 3))
            {
                case "GGA": Gga(f); break;
                case "RMC": Rmc(f); break;
                case "GSA": Gsa(f); break;
                case "GSV": Gsv(talker, f); break;
            }
        }

        // $--GGA,hhmmss.ss,llll.ll,a,yyyyy.yy,a,quality,sats,hdop,alt,M,...
        private void Gga(string[] f)
        {
            if (f.Length < 8) return;
            int quality = Int(f[6], 0);
            if (quality == 0) { SetIdle(); return; }
            if (!Coordinates(f[2], f[3], f[4], f[5], out double lat, out double lon)) return;
            int sats = Int(f[7], -1);
            lock (_lock)
            {
                Time(f[1]);
                if (sats >= 0) _satelliteCount = sats;
            }
            SetPosition(lat, lon);
        }

        // $--RMC,hhmmss.ss,A,llll.ll,a,yyyyy.yy,a,knots,course,ddmmyy,...
        private void Rmc(string[] f)
        {
            if (f.Length < 10) return;
            if (f[2] != "A") { SetIdle(); return; }
            if (!Coordinates(f[3], f[4], f[5], f[6], out double lat, out double lon)) return;
            lock (_lock)
            {
                Time(f[1]);
                if (f[9].Length == 6 && DateTime.TryParseExact(f[9], "ddMMyy", CultureInfo.InvariantCulture, DateTimeStyles.None, out DateTime date))
                    _date = date;
            }
            SetPosition(lat, lon);
            if (double.TryParse(f[7], NumberStyles.Float, CultureInfo.InvariantCulture, out double knots))
            {
                double kmh = knots * 1.852;
                if (kmh != _speed) { _speed = kmh; SpeedChanged?.Invoke(this, new ParamEventArgs(kmh)); }
            }
            if (double.TryParse(f[8], NumberStyles.Float, CultureInfo.InvariantCulture, out double course) && course != _course)
            {
                _course = course;
                CourseChanged?.Invoke(this, new ParamEventArgs(course));
            }
        }

        // $--GSA,mode,fix,prn x12,pdop,hdop,vdop
        private void Gsa(string[] f)
        {
            if (f.Length < 16) return;
            lock (_lock)
            {
                _pdop = double.TryParse(f[15], NumberStyles.Float, CultureInfo.InvariantCulture, out double pdop) ? pdop : -1;
                _hdop = f.Length > 16 && double.TryParse(f[16], NumberStyles.Float, CultureInfo.InvariantCulture, out double hdop) ? hdop : -1;
            }
        }

        // $--GSV,total,number,in view,(prn,elevation,azimuth,snr) x up to 4
        private void Gsv(string talker, string[] f)
        {
            if (f.Length < 4) return;
            int total = Int(f[1], 0), number = Int(f[2], 0);
            if (total < 1 || number < 1) return;
            if (number == 1 || !_gsvInProgress.ContainsKey(talker))
                _gsvInProgress[talker] = new List<Satellite>();
            List<Satellite> list = _gsvInProgress[talker];
            for (int i = 4; i < f.Length; i += 4)
            {
                int prn = Int(f[i], -1);
                if (prn < 0) continue;
                list.Add(new Satellite(prn, Int(Field(f, i + 1), 0), Int(Field(f, i + 2), 0), Int(Field(f, i + 3), 0)));
            }
            if (number < total) return;
            _gsvInProgress.Remove(talker);
            lock (_lock) _satellites[talker] = list;
            SatellitesReceived?.Invoke(this, EventArgs.Empty);
        }

        private void SetPosition(double lat, double lon)
        {
            DmsPosition snapshot;
            lock (_lock)
            {
                bool changed = !_hasPosition || lat != _latitude || lon != _longitude;
                _latitude = lat;
                _longitude = lon;
                _hasPosition = true;
                _idle = false;
                if (!changed) return;
                snapshot = Snapshot();
            }
            Position2DChanged?.Invoke(this, new DmsPositionEventArgs(snapshot));
        }

        private void SetIdle()
        {
            DmsPosition snapshot;
            lock (_lock)
            {
                bool wasIdle = _idle;
                _idle = true;
                if (wasIdle) return;
                snapshot = Snapshot();
            }
            Idle?.Invoke(this, new DmsPositionEventArgs(snapshot));
        }

        private DmsPosition Snapshot()
        {
            DateTime date = _date == DateTime.MinValue ? DateTime.UtcNow.Date : _date;
            var sats = _satellites.Values.SelectMany(s => s).ToList();
            return new DmsPosition(_latitude, _longitude, _pdop, _hdop, DateTime.SpecifyKind(date + _time, DateTimeKind.Utc), sats.AsReadOnly(), _satelliteCount);
        }

        private void Time(string hhmmss)
        {
            if (hhmmss.Length >= 6
                && int.TryParse(hhmmss.Substring(0, 2), out int h) && int.TryParse(hhmmss.Substring(2, 2), out int m)
                && double.TryParse(hhmmss.Substring(4), NumberStyles.Float, CultureInfo.InvariantCulture, out double s))
                _time = new TimeSpan(h, m, 0) + TimeSpan.FromSeconds(s);
        }

        private static bool Coordinates(string lat, string ns, string lon, string ew, out double latitude, out double longitude)
        {
            latitude = longitude = 0;
            if (!Degrees(lat, out latitude) || !Degrees(lon, out longitude)) return false;
            if (ns == "S") latitude = -latitude;
            else if (ns != "N") return false;
            if (ew == "W") longitude = -longitude;
            else if (ew != "E") return false;
            return true;
        }

        // ddmm.mmmm / dddmm.mmmm to decimal degrees
        private static bool Degrees(string value, out double degrees)
        {
            degrees = 0;
            if (!double.TryParse(value, NumberStyles.Float, CultureInfo.InvariantCulture, out double v)) return false;
            double d = Math.Floor(v / 100);
            degrees = d + (v - d * 100) / 60;
            return true;
        }

        private static string Field(string[] f, int i) => i < f.Length ? f[i] : "";

        private static int Int(string s, int fallback)
        {
            return int.TryParse(s, NumberStyles.Integer, CultureInfo.InvariantCulture, out int v) ? v : fallback;
        }
    }
}
