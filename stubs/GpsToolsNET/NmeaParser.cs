// Stand-in for GpsToolsNET's NMEA parser (NmeaParser and the GpsFix, Movement, Quality and
// ComStatus it reports): reads NMEA 0183 sentences from a serial port on a background thread
// and keeps the latest position (GGA, RMC), movement (RMC, VTG) and precision (GSA, GGA).
// Ports are named by number (see ComPorts.cs).
using System;
using System.Globalization;
using System.IO;
using System.IO.Ports;
using System.Text;
using System.Threading;

namespace GpsToolsNET
{
    public class GpsFix
    {
        public Position Position { get; internal set; }
        public DateTime UTC { get; internal set; }
    }

    public class Movement
    {
        internal double MetresPerSecond;

        /// <summary>Speed in km/h (unit 0), m/s (unit 1), mph (unit 2) or knots (unit 3).</summary>
        public double Speed(int unit)
        {
            switch (unit)
            {
                case 1: return MetresPerSecond;
                case 2: return MetresPerSecond * 3600.0 / 1609.344;
                case 3: return MetresPerSecond * 3600.0 / 1852.0;
                default: return MetresPerSecond * 3.6;
            }
        }

        /// <summary>Course over ground, degrees from true north.</summary>
        public double Heading { get; internal set; }
    }

    public class Quality
    {
        public double PDOP { get; internal set; }
        public double HDOP { get; internal set; }
        public double VDOP { get; internal set; }
    }

    public class ComStatus
    {
        /// <summary>True when a sentence with a good checksum came in the last few seconds.</summary>
        public bool ValidNmea { get; internal set; }
        /// <summary>The open port's number, or -1 when no port is open.</summary>
        public int ComPort { get; internal set; }
        public int BaudRate { get; internal set; }
    }

    public class NmeaParser : IDisposable
    {
        private const double ValidSeconds = 5.0;

        private readonly object mLock = new object();
        private IDisposable mSource;          // the open SerialPort, or the stream of a device that is not a serial line
        private Thread mReader;
        private volatile bool mRunning;

        // Latest data, each with the (local clock) time it came in; MinValue: never.
        private double mLatitude, mLongitude, mAltitude;
        private bool mHasAltitude;
        private DateTime mPositionAt = DateTime.MinValue;
        private DateTime mGgaAt = DateTime.MinValue;
        private int mFixMode;                 // from GSA: 1 none, 2 2D, 3 3D
        private DateTime mFixModeAt = DateTime.MinValue;
        private TimeSpan mTimeOfDay;
        private DateTime mDate = DateTime.MinValue;
        private double mSpeed, mHeading;
        private DateTime mMovementAt = DateTime.MinValue;
        private double mPdop, mHdop, mVdop;
        private DateTime mQualityAt = DateTime.MinValue;
        private DateTime mValidAt = DateTime.MinValue;

        public int ComPort { get; set; } = 1;

        public int BaudRate { get; set; } = 4800;

        /// <summary>Kept for the callers; this parser raises no events and is always polled.</summary>
        public bool NoEvents { get; set; }

        /// <summary>The datum in which fixes are reported (receivers send WGS84).</summary>
        public Datum GpsDatum { get; set; } = Datum.WGS84;

        /// <summary>Opens (True) or closes (False) the port; opening throws when the port cannot be had.</summary>
        public bool PortEnabled
        {
            get { return mSource != null; }
            set
            {
                if (value == (mSource != null)) return;
                if (value) Open(); else Close();
            }
        }

        /// <summary>
        /// The latest position, or Nothing when there is none, it is older than maxAgeSeconds (0:
        /// any age), or the receiver's fix is below minFixMode (2: a 2D fix, 3: a 3D fix).
        /// </summary>
        public GpsFix GetGpsFix(int maxAgeSeconds, int minFixMode)
        {
            lock (mLock)
            {
                if (mPositionAt == DateTime.MinValue || TooOld(mPositionAt, maxAgeSeconds)) return null;
                int mode = (DateTime.Now - mFixModeAt).TotalSeconds <= ValidSeconds ? mFixMode : (mHasAltitude ? 3 : 2);
                if (mode < minFixMode) return null;
                double lat = mLatitude, lon = mLongitude;
                Position.Shift(Datum.WGS84, GpsDatum, ref lat, ref lon);
                var position = new Position { Datum = GpsDatum, Latitude = lat, Longitude = lon, AltitudeMetres = mAltitude };
                DateTime day = mDate != DateTime.MinValue ? mDate : DateTime.UtcNow.Date;
                return new GpsFix { Position = position, UTC = DateTime.SpecifyKind(day + mTimeOfDay, DateTimeKind.Utc) };
            }
        }

        /// <summary>The latest speed and heading, or Nothing (see GetGpsFix for maxAgeSeconds).</summary>
        public Movement GetMovement(int maxAgeSeconds)
        {
            lock (mLock)
            {
                if (mMovementAt == DateTime.MinValue || TooOld(mMovementAt, maxAgeSeconds)) return null;
                return new Movement { MetresPerSecond = mSpeed, Heading = mHeading };
            }
        }

        /// <summary>The latest dilutions of precision, or Nothing (see GetGpsFix for maxAgeSeconds).</summary>
        public Quality GetQuality(int maxAgeSeconds)
        {
            lock (mLock)
            {
                if (mQualityAt == DateTime.MinValue || TooOld(mQualityAt, maxAgeSeconds)) return null;
                return new Quality { PDOP = mPdop, HDOP = mHdop, VDOP = mVdop };
            }
        }

        public ComStatus GetComStatus()
        {
            lock (mLock)
            {
                bool open = mSource != null;
                return new ComStatus
                {
                    ValidNmea = open && (DateTime.Now - mValidAt).TotalSeconds <= ValidSeconds,
                    ComPort = open ? ComPort : -1,
                    BaudRate = BaudRate
                };
            }
        }

        public void Dispose()
        {
            Close();
        }

        private static bool TooOld(DateTime at, int maxAgeSeconds)
        {
            return maxAgeSeconds > 0 && (DateTime.Now - at).TotalSeconds > maxAgeSeconds;
        }

        private void Open()
        {
            string name = ComPorts.Name(ComPort);
            var port = new SerialPort(name, BaudRate, Parity.None, 8, StopBits.One)
            {
                NewLine = "\n",
                ReadTimeout = 500,
                Encoding = Encoding.ASCII
            };
            Func<string> readLine;
            try
            {
                port.Open();
                mSource = port;
                readLine = port.ReadLine;
            }
            catch (IOException) when (Environment.OSVersion.Platform == PlatformID.Unix && File.Exists(name))
            {
                // A device without serial-line controls (a pseudo-terminal or a pipe) is read as a
                // plain stream; the baud rate does not apply to it.
                port.Dispose();
                var reader = new StreamReader(new FileStream(name, FileMode.Open, FileAccess.Read, FileShare.ReadWrite), Encoding.ASCII);
                mSource = reader;
                readLine = () => reader.ReadLine() ?? throw new EndOfStreamException();
            }
            lock (mLock)
            {
                mPositionAt = mGgaAt = mFixModeAt = mMovementAt = mQualityAt = mValidAt = mDate = DateTime.MinValue;
            }
            mRunning = true;
            mReader = new Thread(() => ReadLoop(readLine)) { IsBackground = true, Name = "NMEA reader" };
            mReader.Start();
        }

        private void Close()
        {
            IDisposable source = mSource;
            if (source == null) return;
            mRunning = false;
            if (source is SerialPort) mReader?.Join(2000);
            mReader = null;
            mSource = null;
            source.Dispose();
        }

        private void ReadLoop(Func<string> readLine)
        {
            while (mRunning)
            {
                string line;
                try
                {
                    line = readLine();
                }
                catch (TimeoutException)
                {
                    continue;
                }
                catch (Exception ex) when (ex is IOException || ex is InvalidOperationException || ex is ObjectDisposedException)
                {
                    if (!mRunning) return;
                    Thread.Sleep(200);
                    continue;
                }
                Parse(line.Trim());
            }
        }

        /// <summary>Takes one sentence, "$ttSSS,...*hh"; one with a bad checksum is dropped.</summary>
        private void Parse(string sentence)
        {
            if (sentence.Length < 7 || sentence[0] != '$') return;
            string body = sentence.Substring(1);
            int star = body.IndexOf('*');
            if (star >= 0)
            {
                int sum = 0;
                for (int i = 0; i < star; i++) sum ^= body[i];
                int given;
                if (!int.TryParse(body.Substring(star + 1), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out given) || given != sum) return;
                body = body.Substring(0, star);
            }
            string[] f = body.Split(',');
            if (f[0].Length < 5) return;
            string type = f[0].Substring(f[0].Length - 3);
            lock (mLock)
            {
                mValidAt = DateTime.Now;
                switch (type)
                {
                    case "GGA": Gga(f); break;
                    case "RMC": Rmc(f); break;
                    case "GSA": Gsa(f); break;
                    case "VTG": Vtg(f); break;
                }
            }
        }

        // $GPGGA,time,lat,N,lon,E,quality,satellites,hdop,altitude,M,...
        private void Gga(string[] f)
        {
            if (f.Length < 10) return;
            int quality;
            if (!int.TryParse(f[6], out quality) || quality == 0) return;
            double lat, lon;
            if (!Angle(f[2], f[3], out lat) || !Angle(f[4], f[5], out lon)) return;
            Time(f[1]);
            mLatitude = lat;
            mLongitude = lon;
            mHasAltitude = Number(f[9], out mAltitude);
            if (!mHasAltitude) mAltitude = 0;
            mPositionAt = mGgaAt = DateTime.Now;
            double hdop;
            if (Number(f[8], out hdop) && (DateTime.Now - mQualityAt).TotalSeconds > ValidSeconds)
            {
                // Without GSA only the horizontal dilution is known; the others are taken as equal.
                mPdop = mHdop = mVdop = hdop;
                mQualityAt = DateTime.Now;
            }
        }

        // $GPRMC,time,status,lat,N,lon,E,knots,course,ddmmyy,...
        private void Rmc(string[] f)
        {
            if (f.Length < 10 || f[2] != "A") return;
            double lat, lon;
            if (!Angle(f[3], f[4], out lat) || !Angle(f[5], f[6], out lon)) return;
            Time(f[1]);
            if (f[9].Length == 6)
            {
                int dd, mm, yy;
                if (int.TryParse(f[9].Substring(0, 2), out dd) && int.TryParse(f[9].Substring(2, 2), out mm) && int.TryParse(f[9].Substring(4, 2), out yy))
                {
                    int year = yy < 80 ? 2000 + yy : 1900 + yy;
                    if (mm >= 1 && mm <= 12 && dd >= 1 && dd <= DateTime.DaysInMonth(year, mm)) mDate = new DateTime(year, mm, dd);
                }
            }
            if ((DateTime.Now - mGgaAt).TotalSeconds > ValidSeconds)
            {
                // GGA gives the height too, so RMC moves the position only when no GGA came with it.
                mLatitude = lat;
                mLongitude = lon;
                mPositionAt = DateTime.Now;
            }
            double knots, course;
            if (Number(f[7], out knots))
            {
                mSpeed = knots * 1852.0 / 3600.0;
                if (Number(f[8], out course)) mHeading = course;
                mMovementAt = DateTime.Now;
            }
        }

        // $GPGSA,mode,fix(1-3),12 satellite ids,pdop,hdop,vdop
        private void Gsa(string[] f)
        {
            if (f.Length < 18) return;
            int mode;
            if (int.TryParse(f[2], out mode))
            {
                mFixMode = mode;
                mFixModeAt = DateTime.Now;
            }
            double p, h, v;
            if (Number(f[15], out p) && Number(f[16], out h) && Number(f[17], out v))
            {
                mPdop = p; mHdop = h; mVdop = v;
                mQualityAt = DateTime.Now;
            }
        }

        // $GPVTG,course,T,course,M,knots,N,km/h,K
        private void Vtg(string[] f)
        {
            if (f.Length < 9) return;
            double kmh, course;
            if (!Number(f[7], out kmh)) return;
            mSpeed = kmh / 3.6;
            if (Number(f[1], out course)) mHeading = course;
            mMovementAt = DateTime.Now;
        }

        private void Time(string hhmmss)
        {
            double seconds;
            if (hhmmss.Length >= 6 && Number(hhmmss.Substring(4), out seconds))
            {
                int hh, mm;
                if (int.TryParse(hhmmss.Substring(0, 2), out hh) && int.TryParse(hhmmss.Substring(2, 2), out mm))
                    mTimeOfDay = new TimeSpan(hh, mm, 0) + TimeSpan.FromSeconds(seconds);
            }
        }

        // "ddmm.mmmm" or "dddmm.mmmm" with a hemisphere letter, to signed degrees.
        private static bool Angle(string value, string hemisphere, out double degrees)
        {
            degrees = 0;
            double raw;
            if (!Number(value, out raw)) return false;
            double whole = Math.Floor(raw / 100.0);
            degrees = whole + (raw - whole * 100.0) / 60.0;
            if (hemisphere == "S" || hemisphere == "W") degrees = -degrees;
            return true;
        }

        private static bool Number(string s, out double value)
        {
            return double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, out value);
        }
    }
}
