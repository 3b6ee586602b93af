// Stand-in for ZylGpsReceiver (ZylSoft.Gps): enums, event arguments and position data used by Gps.vb.
// Written from the callers in NORMENIA.
using System;
using System.Collections.Generic;
using System.ComponentModel;

namespace ZylSoft.Gps
{
    /// <summary>Serial port number n stands for "COMn" (see GpsReceiver.GetPortName for the device it opens).</summary>
    public enum SerialCommPort
    {
        COM1 = 1, COM2, COM3, COM4, COM5, COM6, COM7, COM8, COM9, COM10,
        COM11, COM12, COM13, COM14, COM15, COM16, COM17, COM18, COM19, COM20,
        COM21, COM22, COM23, COM24, COM25, COM26, COM27, COM28, COM29, COM30,
        COM31, COM32, COM33, COM34, COM35, COM36, COM37, COM38, COM39, COM40,
        COM41, COM42, COM43, COM44, COM45, COM46, COM47, COM48, COM49, COM50,
        COM51, COM52, COM53, COM54, COM55, COM56, COM57, COM58, COM59, COM60,
        COM61, COM62, COM63, COM64,
    }

    /// <summary>Baud rates; each value is the rate itself (the code converts them to and from numbers).</summary>
    public enum SerialBaudRate
    {
        Baud4800 = 4800,
        Baud9600 = 9600,
        Baud14400 = 14400,
        Baud19200 = 19200,
        Baud38400 = 38400,
        Baud57600 = 57600,
        Baud115200 = 115200,
    }

    /// <summary>One satellite in view, as reported by GSV sentences.</summary>
    public class Satellite
    {
        public Satellite(int pseudoRandomCode, int elevation, int azimuth, int signalToNoiseRatio)
        {
            PseudoRandomCode = pseudoRandomCode;
            Elevation = elevation;
            Azimuth = azimuth;
            SignalToNoiseRatio = signalToNoiseRatio;
        }

        public int PseudoRandomCode { get; }
        /// <summary>Degrees above the horizon.</summary>
        public int Elevation { get; }
        /// <summary>Degrees from true north.</summary>
        public int Azimuth { get; }
        /// <summary>dB-Hz; 0 when the satellite is not tracked.</summary>
        public int SignalToNoiseRatio { get; }
    }

    /// <summary>A snapshot of what the receiver knows: position, fix time, dilution, satellites.</summary>
    public class DmsPosition
    {
        internal DmsPosition(double latitude, double longitude, double pdop, double hdop, DateTime utcDateTime, IList<Satellite> satellites, int satelliteCount)
        {
            LatitudeAsDecimalDegrees = latitude;
            LongitudeAsDecimalDegrees = longitude;
            Pdop = pdop;
            Hdop = hdop;
            UtcDateTime = utcDateTime;
            Satellites = satellites;
            SatelliteCount = satelliteCount;
        }

        /// <summary>Degrees, negative south.</summary>
        public double LatitudeAsDecimalDegrees { get; }
        /// <summary>Degrees, negative west.</summary>
        public double LongitudeAsDecimalDegrees { get; }
        /// <summary>Position dilution of precision from GSA; -1 when not known.</summary>
        public double Pdop { get; }
        /// <summary>Horizontal dilution of precision from GSA; -1 when not known.</summary>
        public double Hdop { get; }
        /// <summary>Satellites in view (GSV).</summary>
        public IList<Satellite> Satellites { get; }
        /// <summary>Satellites used in the fix (GGA).</summary>
        public int SatelliteCount { get; }

        internal DateTime UtcDateTime { get; }

        /// <summary>Time of the fix (UTC from the receiver) in local time.</summary>
        public DateTime GetLocalDateTime()
        {
            return UtcDateTime.ToLocalTime();
        }
    }

    public class DmsPositionEventArgs : EventArgs
    {
        public DmsPositionEventArgs(DmsPosition position) { Position = position; }

        public DmsPosition Position { get; }
    }

    /// <summary>A changed value: speed in km/h (SpeedChanged) or course in degrees from true north (CourseChanged).</summary>
    public class ParamEventArgs : EventArgs
    {
        public ParamEventArgs(double value) { Value = value; }

        public double Value { get; }
    }

    public class ConnectionEventArgs : EventArgs
    {
    }

    /// <summary>Raised before each port is looked at by DetectAllGps; set Cancel to stop the search.</summary>
    public class DetectingEventArgs : CancelEventArgs
    {
        public DetectingEventArgs(SerialCommPort port, SerialBaudRate baudRate)
        {
            Port = port;
            BaudRate = baudRate;
        }

        public SerialCommPort Port { get; }
        public SerialBaudRate BaudRate { get; }
    }
}
