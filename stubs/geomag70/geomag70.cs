// Stand-in for the geomag70 library (geomag70dll.geomag70): the magnetic declination for a date
// and place, from the spherical-harmonic coefficients of a model file. Two file layouts are read:
// the World Magnetic Model's (first line: epoch and name; then "n m g h dg dh" lines, ended by a
// line of 9s) and the multi-model layout (a header line per model: name, epoch, degrees of main
// field, secular variation and acceleration, year range, altitude range; then "n m g h dg dh").
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;

namespace geomag70dll
{
    public class geomag70
    {
        private const double EarthRadius = 6371.2;      // reference radius of the expansion, km
        private const double WgsA = 6378.137;           // WGS84 semi-major axis, km
        private const double WgsB = 6356.7523142;       // WGS84 semi-minor axis, km

        private sealed class Model
        {
            public double Epoch;
            public int MaxMain;
            public int MaxSecular;
            public double[,] G, H, GDot, HDot;
        }

        private readonly List<Model> mModels = new List<Model>();

        /// <summary>Whole degrees of the last declination (east positive); dmin holds the rest.</summary>
        public double ddeg { get; private set; }

        /// <summary>Minutes of the last declination, with the sign of the declination.</summary>
        public double dmin { get; private set; }

        /// <summary>Reads the coefficient file; throws when it holds no model.</summary>
        public void init(string cofPath)
        {
            mModels.Clear();
            Model current = null;
            foreach (string raw in File.ReadAllLines(cofPath))
            {
                string[] t = raw.Split(new[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries);
                if (t.Length == 0) continue;
                if (t[0].StartsWith("9999", StringComparison.Ordinal)) { current = null; continue; }
                int n, m;
                double epoch;
                if (current != null && t.Length >= 4 && int.TryParse(t[0], out n) && int.TryParse(t[1], out m))
                {
                    if (n < 1 || m < 0 || m > n) continue;
                    Grow(current, n);
                    current.G[n, m] = Num(t[2]);
                    current.H[n, m] = Num(t[3]);
                    if (t.Length >= 6)
                    {
                        current.GDot[n, m] = Num(t[4]);
                        current.HDot[n, m] = Num(t[5]);
                        if (current.GDot[n, m] != 0 || current.HDot[n, m] != 0) current.MaxSecular = Math.Max(current.MaxSecular, n);
                    }
                }
                else if (double.TryParse(t[0], NumberStyles.Float, CultureInfo.InvariantCulture, out epoch) && t.Length >= 2)
                {
                    // World Magnetic Model header: epoch first, name second.
                    current = NewModel(epoch);
                }
                else if (t.Length >= 2 && double.TryParse(t[1], NumberStyles.Float, CultureInfo.InvariantCulture, out epoch))
                {
                    // Multi-model header: name first, epoch second.
                    current = NewModel(epoch);
                }
            }
            mModels.RemoveAll(x => x.MaxMain == 0);
            if (mModels.Count == 0) throw new InvalidDataException("No magnetic model in " + cofPath);
            mModels.Sort((a, b) => a.Epoch.CompareTo(b.Epoch));
        }

        /// <summary>
        /// Computes the declination into ddeg and dmin. date: "yyyy,m,d" (any of , - / . between
        /// the parts) or a decimal year; coordSystem: "D" geodetic or "C" geocentric; altitude: a
        /// number after K (km), M (metres) or F (feet); latitude and longitude in decimal degrees.
        /// </summary>
        public void calculate(string date, string coordSystem, string altitude, string latitude, string longitude)
        {
            if (mModels.Count == 0) throw new InvalidOperationException("init has not read a model.");
            double year = DecimalYear(date);
            double altKm = AltitudeKm(altitude);
            double lat = Num(latitude), lon = Num(longitude);
            if (lat < -90 || lat > 90 || lon < -180 || lon > 360) throw new ArgumentOutOfRangeException("latitude", "Position out of range.");
            bool geodetic = !(coordSystem ?? "").Trim().StartsWith("C", StringComparison.OrdinalIgnoreCase);

            double[,] g, h;
            int nmax = Coefficients(year, out g, out h);

            double rlat = lat * Math.PI / 180, rlon = lon * Math.PI / 180;
            double slat = Math.Sin(rlat), clat = Math.Cos(rlat);
            double r = EarthRadius + altKm, cd = 1, sd = 0;
            if (geodetic)
            {
                // Geodetic latitude and height above the ellipsoid to geocentric radius and latitude.
                double a2 = WgsA * WgsA, b2 = WgsB * WgsB;
                double aa = a2 * clat * clat, bb = b2 * slat * slat, cc = aa + bb, dd = Math.Sqrt(cc);
                r = Math.Sqrt(altKm * (altKm + 2 * dd) + (a2 * aa + b2 * bb) / cc);
                cd = (altKm + dd) / r;
                sd = (a2 - b2) / dd * slat * clat / r;
                double s = slat * cd - clat * sd;
                clat = clat * cd + slat * sd;
                slat = s;
            }
            // Colatitude theta: cos(theta) = sin(latitude).
            double ct = slat, st = Math.Max(clat, 1e-10);

            var p = new double[nmax + 1, nmax + 1];
            var dp = new double[nmax + 1, nmax + 1];
            p[0, 0] = 1;
            double br = 0, bt = 0, bp = 0;
            for (int n = 1; n <= nmax; n++)
            {
                double ar = Math.Pow(EarthRadius / r, n + 2);
                for (int m = 0; m <= n; m++)
                {
                    // Gauss-normalised associated Legendre functions and their theta derivatives.
                    if (n == m)
                    {
                        p[n, m] = st * p[n - 1, m - 1];
                        dp[n, m] = st * dp[n - 1, m - 1] + ct * p[n - 1, m - 1];
                    }
                    else
                    {
                        double k = n > 1 ? ((n - 1) * (n - 1) - m * m) / (double)((2 * n - 1) * (2 * n - 3)) : 0;
                        p[n, m] = ct * p[n - 1, m] - (n > 1 ? k * p[n - 2, m] : 0);
                        dp[n, m] = ct * dp[n - 1, m] - st * p[n - 1, m] - (n > 1 ? k * dp[n - 2, m] : 0);
                    }
                    double schmidt = Schmidt(n, m);
                    double cm = Math.Cos(m * rlon), sm = Math.Sin(m * rlon);
                    double gs = g[n, m] * schmidt, hs = h[n, m] * schmidt;
                    double term = gs * cm + hs * sm;
                    br += ar * (n + 1) * term * p[n, m];
                    bt -= ar * term * dp[n, m];
                    bp -= ar * m * (-gs * sm + hs * cm) * p[n, m];
                }
            }
            bp /= st;

            double x = -bt, y = bp, z = -br;
            if (geodetic) x = x * cd + z * sd;   // back to the geodetic north direction

            double d = Math.Atan2(y, x) * 180 / Math.PI;
            ddeg = Math.Truncate(d);
            dmin = (d - ddeg) * 60;
        }

        // Sets the Gauss-to-Schmidt factor S(n, m).
        private static double Schmidt(int n, int m)
        {
            double s = 1;
            for (int i = 1; i <= n; i++) s *= (2.0 * i - 1) / i;
            for (int j = 1; j <= m; j++) s *= Math.Sqrt((n - j + 1) * (j == 1 ? 2.0 : 1.0) / (n + j));
            return s;
        }

        // The coefficients for a decimal year: the model with secular variation from its epoch on is
        // carried forward; between two models they are interpolated; before the first, the first.
        private int Coefficients(double year, out double[,] g, out double[,] h)
        {
            int i = 0;
            while (i + 1 < mModels.Count && mModels[i + 1].Epoch <= year) i++;
            Model a = mModels[i];
            int nmax = a.MaxMain;
            g = new double[nmax + 1, nmax + 1];
            h = new double[nmax + 1, nmax + 1];
            Model b = i + 1 < mModels.Count ? mModels[i + 1] : null;
            if (year < a.Epoch || (b == null) || a.MaxSecular > 0)
            {
                double dt = year - a.Epoch;
                if (year < a.Epoch && a.MaxSecular == 0) dt = 0;
                for (int n = 1; n <= nmax; n++)
                    for (int m = 0; m <= n; m++)
                    {
                        g[n, m] = a.G[n, m] + dt * a.GDot[n, m];
                        h[n, m] = a.H[n, m] + dt * a.HDot[n, m];
                    }
                return nmax;
            }
            double f = (year - a.Epoch) / (b.Epoch - a.Epoch);
            nmax = Math.Max(a.MaxMain, b.MaxMain);
            g = new double[nmax + 1, nmax + 1];
            h = new double[nmax + 1, nmax + 1];
            for (int n = 1; n <= nmax; n++)
                for (int m = 0; m <= n; m++)
                {
                    double ga = n <= a.MaxMain ? a.G[n, m] : 0, ha = n <= a.MaxMain ? a.H[n, m] : 0;
                    double gb = n <= b.MaxMain ? b.G[n, m] : 0, hb = n <= b.MaxMain ? b.H[n, m] : 0;
                    g[n, m] = ga + f * (gb - ga);
                    h[n, m] = ha + f * (hb - ha);
                }
            return nmax;
        }

        private Model NewModel(double epoch)
        {
            var model = new Model { Epoch = epoch };
            Grow(model, 0);
            mModels.Add(model);
            return model;
        }

        private static void Grow(Model model, int n)
        {
            if (model.G != null && model.G.GetLength(0) > n) { model.MaxMain = Math.Max(model.MaxMain, n); return; }
            int size = Math.Max(n + 1, 14);
            var g = new double[size, size]; var h = new double[size, size];
            var gd = new double[size, size]; var hd = new double[size, size];
            if (model.G != null)
            {
                for (int i = 0; i < model.G.GetLength(0); i++)
                    for (int j = 0; j < model.G.GetLength(1); j++)
                    {
                        g[i, j] = model.G[i, j]; h[i, j] = model.H[i, j];
                        gd[i, j] = model.GDot[i, j]; hd[i, j] = model.HDot[i, j];
                    }
            }
            model.G = g; model.H = h; model.GDot = gd; model.HDot = hd;
            model.MaxMain = Math.Max(model.MaxMain, n);
        }

        private static double DecimalYear(string date)
        {
            string[] parts = (date ?? "").Trim().Split(new[] { ',', '-', '/', '.', ' ' }, StringSplitOptions.RemoveEmptyEntries);
            if (parts.Length == 3)
            {
                var day = new DateTime(int.Parse(parts[0], CultureInfo.InvariantCulture), int.Parse(parts[1], CultureInfo.InvariantCulture), int.Parse(parts[2], CultureInfo.InvariantCulture));
                return day.Year + (day.DayOfYear - 1) / (double)(DateTime.IsLeapYear(day.Year) ? 366 : 365);
            }
            return Num(date);
        }

        private static double AltitudeKm(string altitude)
        {
            string s = (altitude ?? "").Trim();
            if (s.Length == 0) return 0;
            char unit = char.ToUpperInvariant(s[0]);
            if (unit == 'K') return Num(s.Substring(1));
            if (unit == 'M') return Num(s.Substring(1)) / 1000;
            if (unit == 'F') return Num(s.Substring(1)) * 0.0003048;
            return Num(s);
        }

        private static double Num(string s)
        {
            return double.Parse(s.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture);
        }
    }
}
