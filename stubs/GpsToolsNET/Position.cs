// Stand-in for GpsToolsNET's coordinate classes (Position, CustomGrid, CustomDatum and the Datum,
// Grid and Algorithm lists): a position given as latitude/longitude on a datum or as
// easting/northing on a grid, read back in either form. Projections and datum shifts are handed
// on to ProjNET.
using System;
using System.Collections.Generic;
using System.Globalization;
using ProjNet.CoordinateSystems;
using ProjNet.CoordinateSystems.Transformations;

namespace GpsToolsNET
{
    /// <summary>Holds the key the program sets; this stand-in checks no keys.</summary>
    public class License
    {
        public string LicenseKey { get; set; }
    }

    public enum Datum
    {
        WGS84 = 0,
        /// <summary>Latitude/longitude on WGS84, as most handheld receivers report it.</summary>
        LL84 = 1,
        EuropeanDatum1950 = 2,
        OrdnanceSurveyOfGreatBritain1936 = 3
    }

    public enum Grid
    {
        /// <summary>UTM on the position's datum, northern hemisphere.</summary>
        UTM_North = 1,
        /// <summary>UTM on the position's datum, southern hemisphere.</summary>
        UTM_South = 2,
        /// <summary>The Ordnance Survey National Grid on OSGB36.</summary>
        BritishNationalGrid = 3,
        /// <summary>The Irish Grid on the 1975 Irish datum.</summary>
        IrishNationalGrid = 4
    }

    public enum Algorithm
    {
        /// <summary>The transverse (Gauss-Krueger) form of the Mercator projection.</summary>
        Mercator = 0
    }

    /// <summary>An ellipsoid and its seven-parameter shift to WGS84 (position vector rotations).</summary>
    public class CustomDatum
    {
        public double SemiMajorAxis { get; set; } = 6378137.0;
        /// <summary>First eccentricity squared.</summary>
        public double E2 { get; set; } = 0.00669437999014;
        public double DeltaX { get; set; }
        public double DeltaY { get; set; }
        public double DeltaZ { get; set; }
        /// <summary>Rotations in arc-seconds.</summary>
        public double RotX { get; set; }
        public double RotY { get; set; }
        public double RotZ { get; set; }
        /// <summary>Scale difference as a fraction (17.1 ppm is 0.0000171).</summary>
        public double ScaleFactor { get; set; }
    }

    public class CustomGrid
    {
        public Algorithm Algorithm { get; set; } = Algorithm.Mercator;
        public CustomDatum CustomDatum { get; set; }
        public double FalseEasting { get; set; }
        public double FalseNorthing { get; set; }
        public double LongitudeOfOrigin { get; set; }
        public double ScaleFactor { get; set; } = 1.0;
    }

    /// <summary>
    /// A position set either as Latitude/Longitude (degrees on Datum) or as Easting/Northing (metres
    /// on the grid: CustomGrid when set, else Grid with Zone). The other form is worked out when it
    /// is read, with the settings in force then. An empty Zone is found from the longitude.
    /// </summary>
    public class Position
    {
        private bool mFromGrid;
        private double mLatitude, mLongitude, mEasting, mNorthing;
        private string mZone = "";

        public Datum Datum { get; set; } = Datum.WGS84;

        public Grid Grid { get; set; } = Grid.UTM_North;

        public CustomGrid CustomGrid { get; set; }

        /// <summary>Height in metres.</summary>
        internal double AltitudeMetres { get; set; }

        /// <summary>The height in metres (unit 0) or feet (unit 1).</summary>
        public double Altitude(int unit)
        {
            return unit == 1 ? AltitudeMetres / 0.3048 : AltitudeMetres;
        }

        public double Latitude
        {
            get { return mFromGrid ? ToGeographic()[1] : mLatitude; }
            set { mLatitude = value; mFromGrid = false; }
        }

        public double Longitude
        {
            get { return mFromGrid ? ToGeographic()[0] : mLongitude; }
            set { mLongitude = value; mFromGrid = false; }
        }

        public double LatitudeRads { get { return Latitude * Math.PI / 180.0; } }

        public double LongitudeRads { get { return Longitude * Math.PI / 180.0; } }

        public double Easting
        {
            get { return mFromGrid ? mEasting : ToGrid()[0]; }
            set { mEasting = value; mFromGrid = true; }
        }

        public double Northing
        {
            get { return mFromGrid ? mNorthing : ToGrid()[1]; }
            set { mNorthing = value; mFromGrid = true; }
        }

        /// <summary>
        /// The UTM zone, e.g. "33T" (number and latitude band). Set it to fix the zone ("33" or
        /// "33T"); leave it empty to have it found from the longitude.
        /// </summary>
        public string Zone
        {
            get
            {
                if (mZone.Length > 0 || mFromGrid) return mZone;
                return AutoZone(mLatitude, mLongitude).ToString(CultureInfo.InvariantCulture) + Band(mLatitude);
            }
            set { mZone = (value ?? "").Trim(); }
        }

        private double[] ToGeographic()
        {
            return Transforms.Get(GridSystem(), Transforms.Geographic(Datum)).MathTransform.Transform(new[] { mEasting, mNorthing });
        }

        private double[] ToGrid()
        {
            return Transforms.Get(Transforms.Geographic(Datum), GridSystem()).MathTransform.Transform(new[] { mLongitude, mLatitude });
        }

        private string GridSystem()
        {
            if (CustomGrid != null) return Transforms.Custom(CustomGrid);
            switch (Grid)
            {
                case Grid.UTM_North:
                case Grid.UTM_South:
                    return Transforms.Utm(Datum, ZoneNumber(), Grid == Grid.UTM_North);
                case Grid.BritishNationalGrid:
                case Grid.IrishNationalGrid:
                    return Transforms.National(Grid);
                default:
                    throw new ArgumentOutOfRangeException("Grid", "Unknown grid " + (int)Grid + ".");
            }
        }

        private int ZoneNumber()
        {
            if (mZone.Length == 0)
            {
                if (mFromGrid) throw new InvalidOperationException("The UTM zone of the easting/northing is not set.");
                return AutoZone(mLatitude, mLongitude);
            }
            int digits = 0;
            while (digits < mZone.Length && char.IsDigit(mZone[digits])) digits++;
            int zone;
            if (digits == 0 || !int.TryParse(mZone.Substring(0, digits), out zone) || zone < 1 || zone > 60)
                throw new FormatException("Not a UTM zone: " + mZone);
            return zone;
        }

        // The standard UTM zone, with the Norway and Svalbard exceptions.
        private static int AutoZone(double lat, double lon)
        {
            double l = lon - 360.0 * Math.Floor((lon + 180.0) / 360.0);
            int zone = (int)Math.Floor((l + 180.0) / 6.0) + 1;
            if (zone > 60) zone = 60;
            if (lat >= 56 && lat < 64 && l >= 3 && l < 12) zone = 32;
            if (lat >= 72 && lat < 84)
            {
                if (l >= 0 && l < 9) zone = 31;
                else if (l >= 9 && l < 21) zone = 33;
                else if (l >= 21 && l < 33) zone = 35;
                else if (l >= 33 && l < 42) zone = 37;
            }
            return zone;
        }

        private static string Band(double lat)
        {
            const string bands = "CDEFGHJKLMNPQRSTUVWX";
            if (lat < -80 || lat > 84) return "";
            return bands[Math.Min(19, (int)Math.Floor((lat + 80) / 8))].ToString();
        }

        /// <summary>Latitude/longitude moved from one datum to another (degrees).</summary>
        internal static void Shift(Datum from, Datum to, ref double latitude, ref double longitude)
        {
            if (Transforms.Key(from) == Transforms.Key(to)) return;
            var r = Transforms.Get(Transforms.Geographic(from), Transforms.Geographic(to)).MathTransform.Transform(new[] { longitude, latitude });
            longitude = r[0];
            latitude = r[1];
        }
    }

    // Coordinate systems written as OGC WKT and read by ProjNET, with the transforms cached.
    internal static class Transforms
    {
        private static readonly CoordinateSystemFactory Systems = new CoordinateSystemFactory();
        private static readonly CoordinateTransformationFactory Factory = new CoordinateTransformationFactory();
        private static readonly Dictionary<string, ICoordinateTransformation> Cache = new Dictionary<string, ICoordinateTransformation>();

        private const string Wgs84 = "DATUM[\"WGS_1984\",SPHEROID[\"WGS 84\",6378137,298.257223563],TOWGS84[0,0,0,0,0,0,0]]";
        private const string Ed50 = "DATUM[\"European_Datum_1950\",SPHEROID[\"International 1924\",6378388,297],TOWGS84[-87,-98,-121,0,0,0,0]]";
        private const string Osgb36 = "DATUM[\"OSGB_1936\",SPHEROID[\"Airy 1830\",6377563.396,299.3249646],TOWGS84[446.448,-125.157,542.06,0.15,0.247,0.842,-20.489]]";
        private const string Tm75 = "DATUM[\"Geodetic_Datum_of_1965\",SPHEROID[\"Airy Modified 1849\",6377340.189,299.3249646],TOWGS84[482.5,-130.6,564.6,-1.042,-0.214,-0.631,8.15]]";

        internal static string Key(Datum datum)
        {
            switch (datum)
            {
                case Datum.WGS84:
                case Datum.LL84: return Wgs84;
                case Datum.EuropeanDatum1950: return Ed50;
                case Datum.OrdnanceSurveyOfGreatBritain1936: return Osgb36;
                default: throw new ArgumentOutOfRangeException("Datum", "Unknown datum " + (int)datum + ".");
            }
        }

        internal static string Geographic(Datum datum)
        {
            return GeogCs(Key(datum));
        }

        internal static string Utm(Datum datum, int zone, bool north)
        {
            return Tm(GeogCs(Key(datum)), 0, zone * 6 - 183, 0.9996, 500000, north ? 0 : 10000000);
        }

        internal static string National(Grid grid)
        {
            if (grid == Grid.BritishNationalGrid) return Tm(GeogCs(Osgb36), 49, -2, 0.9996012717, 400000, -100000);
            return Tm(GeogCs(Tm75), 53.5, -8, 1.000035, 200000, 250000);
        }

        internal static string Custom(CustomGrid grid)
        {
            CustomDatum d = grid.CustomDatum ?? new CustomDatum();
            double flattening = 1 - Math.Sqrt(1 - d.E2);
            string datum = string.Format(CultureInfo.InvariantCulture,
                "DATUM[\"Custom\",SPHEROID[\"Custom\",{0:R},{1:R}],TOWGS84[{2:R},{3:R},{4:R},{5:R},{6:R},{7:R},{8:R}]]",
                d.SemiMajorAxis, flattening == 0 ? 0 : 1 / flattening, d.DeltaX, d.DeltaY, d.DeltaZ, d.RotX, d.RotY, d.RotZ, d.ScaleFactor * 1e6);
            return Tm(GeogCs(datum), 0, grid.LongitudeOfOrigin, grid.ScaleFactor, grid.FalseEasting, grid.FalseNorthing);
        }

        /// <summary>The transform between two systems given as WKT.</summary>
        internal static ICoordinateTransformation Get(string from, string to)
        {
            string key = from + "|" + to;
            lock (Cache)
            {
                ICoordinateTransformation t;
                if (!Cache.TryGetValue(key, out t))
                {
                    t = Factory.CreateFromCoordinateSystems(Systems.CreateFromWkt(from), Systems.CreateFromWkt(to));
                    Cache[key] = t;
                }
                return t;
            }
        }

        private static string GeogCs(string datum)
        {
            return "GEOGCS[\"Geographic\"," + datum + ",PRIMEM[\"Greenwich\",0],UNIT[\"degree\",0.0174532925199433]]";
        }

        private static string Tm(string geogcs, double latitudeOfOrigin, double centralMeridian, double scale, double falseEasting, double falseNorthing)
        {
            return string.Format(CultureInfo.InvariantCulture,
                "PROJCS[\"Grid\",{0},PROJECTION[\"Transverse_Mercator\"],PARAMETER[\"latitude_of_origin\",{1:R}],PARAMETER[\"central_meridian\",{2:R}],PARAMETER[\"scale_factor\",{3:R}],PARAMETER[\"false_easting\",{4:R}],PARAMETER[\"false_northing\",{5:R}],UNIT[\"metre\",1]]",
                geogcs, latitudeOfOrigin, centralMeridian, scale, falseEasting, falseNorthing);
        }
    }
}
