/*
 * Represents a 2D point or vector with arithmetic operators, tolerance-based equality and
 * ordering, planar and haversine distances, and an in-place projection from longitude/latitude
 * degrees to UTM metres. The geographic methods read X as longitude and Y as latitude. Equality
 * and the < and > operators use ConstantValue.SmallValue as a tolerance, so == is not an exact
 * comparison. LLtoUTM overwrites the point's own coordinates, so a second call on the same point
 * would treat metres as degrees.
 */
using System;
using System.Drawing;

namespace AreaCalculator
{
  public class CPoint2D
  {
    private double m_dCoordinate_X;
    private double m_dCoordinate_Y;
    /// <summary>
    /// Per-instance table of reference ellipsoids, indexed by the ReferenceEllipsoid argument of
    /// LLtoUTM. Each entry's array position equals its id, so index 23 is WGS-84. Every point
    /// allocates its own copy of this table.
    /// </summary>
    public Ellipsoid[] ellipsoid = new Ellipsoid[24]
    {
      new Ellipsoid(-1, 0.0, 0.0, "Placeholder"),
      new Ellipsoid(1, 6377563.396, 0.00667054, "Airy"),
      new Ellipsoid(2, 6378160.0, 0.006694542, "Australian National"),
      new Ellipsoid(3, 6377397.155, 0.006674372, "Bessel 1841"),
      new Ellipsoid(4, 6377483.865, 0.006674372, "Bessel 1841 (Nambia)"),
      new Ellipsoid(5, 6378206.4, 0.006768658, "Clarke 1866"),
      new Ellipsoid(6, 6378249.145, 0.006803511, "Clarke 1880"),
      new Ellipsoid(7, 6377276.345, 0.006637847, "Everest"),
      new Ellipsoid(8, 6378166.0, 0.006693422, "Fischer 1960 (Mercury)"),
      new Ellipsoid(9, 6378150.0, 0.006693422, "Fischer 1968"),
      new Ellipsoid(10, 6378160.0, 0.006694605, "GRS 1967"),
      new Ellipsoid(11, 6378137.0, 0.00669438, "GRS 1980"),
      new Ellipsoid(12, 6378200.0, 0.006693422, "Helmert 1906"),
      new Ellipsoid(13, 6378270.0, 0.00672267, "Hough"),
      new Ellipsoid(14, 6378388.0, 0.00672267, "International"),
      new Ellipsoid(15, 6378245.0, 0.006693422, "Krassovsky"),
      new Ellipsoid(16, 6377340.189, 0.00667054, "Modified Airy"),
      new Ellipsoid(17, 6377304.063, 0.006637847, "Modified Everest"),
      new Ellipsoid(18, 6378155.0, 0.006693422, "Modified Fischer 1960"),
      new Ellipsoid(19, 6378160.0, 0.006694542, "South American 1969"),
      new Ellipsoid(20, 6378165.0, 0.006693422, "WGS 60"),
      new Ellipsoid(21, 6378145.0, 0.006694542, "WGS 66"),
      new Ellipsoid(22, 6378135.0, 0.006694318, "WGS-72"),
      new Ellipsoid(23, 6378137.0, 0.00669438, "WGS-84")
    };

    public CPoint2D()
    {
      this.m_dCoordinate_X = 0.0;
      this.m_dCoordinate_Y = 0.0;
    }

    public CPoint2D(double xCoordinate, double yCoordinate)
    {
      this.m_dCoordinate_X = xCoordinate;
      this.m_dCoordinate_Y = yCoordinate;
    }

    public CPoint2D(PointF cpy)
    {
      this.m_dCoordinate_X = cpy.X;
      this.m_dCoordinate_Y = cpy.Y;
    }

    public CPoint2D(CPoint2D cpy)
    {
      this.m_dCoordinate_X = cpy.m_dCoordinate_X;
      this.m_dCoordinate_Y = cpy.m_dCoordinate_Y;
    }

    public double X
    {
      get
      {
        return this.m_dCoordinate_X;
      }
      set
      {
        this.m_dCoordinate_X = value;
      }
    }

    public double Y
    {
      get
      {
        return this.m_dCoordinate_Y;
      }
      set
      {
        this.m_dCoordinate_Y = value;
      }
    }

    /// <summary>
    /// Euclidean length via the dot-product operator: for (3, 4), 3*3 + 4*4 = 25, and the square
    /// root is 5.
    /// </summary>
    public double module()
    {
      return Math.Sqrt(this * this);
    }

    /// <summary>
    /// Unit vector in the same direction; a zero-length point divides 0 by 0 and yields NaN
    /// coordinates.
    /// </summary>
    public CPoint2D versor()
    {
      return this / this.module();
    }

    /// <summary>
    /// Both coordinate differences must be strictly below the tolerance, so a difference exactly
    /// equal to ConstantValue.SmallValue counts as a different point.
    /// </summary>
    public static bool SamePoints(CPoint2D Point1, CPoint2D Point2)
    {
      double diffX = Math.Abs(Point1.X - Point2.X);
      double diffY = Math.Abs(Point1.Y - Point2.Y);
      if (diffX < ConstantValue.SmallValue && diffY < ConstantValue.SmallValue)
        return true;
      else
        return false;
    }

    public bool EqualsPoint(CPoint2D newPoint)
    {
      return CPoint2D.SamePoints(this, newPoint);
    }

    /// <summary>
    /// This operator dereferences both sides, so comparing a point with null through == or !=
    /// throws; use ReferenceEquals or an is-null check for null tests.
    /// </summary>
    public static bool operator ==(CPoint2D Point1, CPoint2D Point2)
    {
      return CPoint2D.SamePoints(Point1, Point2);
    }

    public static bool operator !=(CPoint2D Point1, CPoint2D Point2)
    {
      return !CPoint2D.SamePoints(Point1, Point2);
    }

    /// <summary>
    /// Requires the exact same runtime type, so a CPoint2D never equals a CNode even at the same
    /// coordinates; matching types then fall back to the tolerance comparison.
    /// </summary>
    public override bool Equals(object obj)
    {
      if (obj == null || this.GetType() != obj.GetType())
        return false;
      else
        return this == (CPoint2D) obj;
    }

    /// <summary>
    /// Truncates each coordinate toward zero before XOR: (2.7, 5.1) gives 2 ^ 5 = 7.
    /// </summary>
    public override int GetHashCode()
    {
      return (int) this.X ^ (int) this.Y;
    }

    public static CPoint2D operator /(CPoint2D Point1, double comp)
    {
      return new CPoint2D(Point1.X / comp, Point1.Y / comp);
    }

    public static CPoint2D operator *(CPoint2D Point1, double comp)
    {
      return new CPoint2D(Point1.X * comp, Point1.Y * comp);
    }

    public static CPoint2D operator *(double comp, CPoint2D Point1)
    {
      return new CPoint2D(Point1.X * comp, Point1.Y * comp);
    }

    /// <summary>
    /// Dot product, not an element-wise product; module depends on this overload.
    /// </summary>
    public static double operator *(CPoint2D Point1, CPoint2D Point2)
    {
      return Point1.X * Point2.X + Point1.Y * Point2.Y;
    }

    public static CPoint2D operator +(CPoint2D Point1, CPoint2D Point2)
    {
      return new CPoint2D(Point1.X + Point2.X, Point1.Y + Point2.Y);
    }

    public static CPoint2D operator -(CPoint2D Point1, CPoint2D Point2)
    {
      return new CPoint2D(Point1.X - Point2.X, Point1.Y - Point2.Y);
    }

    /// <summary>
    /// Lexicographic order: X decides when the X values differ by more than the tolerance,
    /// otherwise Y decides. Points that are equal under == are neither &lt; nor &gt;.
    /// </summary>
    public static bool operator <(CPoint2D Point1, CPoint2D Point2)
    {
      if (Math.Abs(Point1.X - Point2.X) > ConstantValue.SmallValue)
      {
        if (Point1.X + ConstantValue.SmallValue < Point2.X)
          return true;
        else
          return false;
      }
      else if (Math.Abs(Point1.Y - Point2.Y) > ConstantValue.SmallValue)
      {
        if (Point1.Y + ConstantValue.SmallValue < Point2.Y)
          return true;
        else
          return false;
      }
      else
        return false;
    }

    public static bool operator >(CPoint2D Point1, CPoint2D Point2)
    {
      if (Math.Abs(Point1.X - Point2.X) > ConstantValue.SmallValue)
      {
        if (Point2.X + ConstantValue.SmallValue < Point1.X)
          return true;
        else
          return false;
      }
      else if (Math.Abs(Point1.Y - Point2.Y) > ConstantValue.SmallValue)
      {
        if (Point2.Y + ConstantValue.SmallValue < Point1.Y)
          return true;
        else
          return false;
      }
      else
        return false;
    }

    /// <summary>
    /// Planar Euclidean distance in the coordinate units, with no geographic correction.
    /// </summary>
    public double DistanceTo(CPoint2D point)
    {
      return Math.Sqrt((point.X - this.X) * (point.X - this.X) + (point.Y - this.Y) * (point.Y - this.Y));
    }

    /// <summary>
    /// Haversine central angle in radians between two points given in degrees, with X as longitude
    /// and Y as latitude. Multiply the result by a sphere radius to get a distance. Atan2(sqrt(d),
    /// sqrt(1-d)) equals asin(sqrt(d)).
    /// </summary>
    public double angleHaversine(CPoint2D point2)
    {
      double deltaLon = (point2.X - this.X) * ConstantValue.DEG_2_RAD;
      double deltaLat = (point2.Y - this.Y) * ConstantValue.DEG_2_RAD;
      double lat1 = this.Y * ConstantValue.DEG_2_RAD;
      double lat2 = point2.Y * ConstantValue.DEG_2_RAD;
      double sinHalfLat = Math.Sin(deltaLat / 2.0);
      double sinHalfLatSquared = sinHalfLat * sinHalfLat;
      double sinHalfLon = Math.Sin(deltaLon / 2.0);
      double d = sinHalfLatSquared + sinHalfLon * sinHalfLon * Math.Cos(lat1) * Math.Cos(lat2);
      return 2.0 * Math.Atan2(Math.Sqrt(d), Math.Sqrt(1.0 - d));
    }

    /// <summary>
    /// Projects this point from longitude/latitude degrees to UTM easting/northing metres on the
    /// chosen ellipsoid and writes the zone (number plus latitude band letter) into UTMZone.
    /// ReferenceEllipsoid must be a valid index into the ellipsoid table, or the array access
    /// throws.
    /// </summary>
    public void LLtoUTM(int ReferenceEllipsoid, ref string UTMZone)
    {
      double lat = this.Y;
      double lon = this.X;
      double equatorialRadius = this.ellipsoid[ReferenceEllipsoid].EquatorialRadius;
      double eccentricitySquared = this.ellipsoid[ReferenceEllipsoid].eccentricitySquared;
      // Central-meridian scale factor of the UTM projection.
      double k0 = 0.9996;
      // Shifts longitudes of 180 and above back by 360; for example, 190 gives 370 - 360 - 180 =
      // -170.
      double lonTemp = lon + 180.0 - (int) ((lon + 180.0) / 360.0) * 360 - 180.0;
      double latRad = lat * ConstantValue.DEG_2_RAD;
      double lonRad = lonTemp * ConstantValue.DEG_2_RAD;
      // Regular 6-degree zones, numbered from 1 at -180. For example, lonTemp -3 gives
      // (int)(177/6) + 1 = 29 + 1 = 30.
      int zoneNumber = (int) ((lonTemp + 180.0) / 6.0) + 1;
      // Grid exceptions: between latitudes 56 and 64 the zone 32 is widened, and between 72 and 84
      // only zones 31, 33, 35 and 37 are used.
      if (lat >= 56.0 && lat < 64.0 && (lonTemp >= 3.0 && lonTemp < 12.0))
        zoneNumber = 32;
      if (lat >= 72.0 && lat < 84.0)
      {
        if (lonTemp >= 0.0 && lonTemp < 9.0)
          zoneNumber = 31;
        else if (lonTemp >= 9.0 && lonTemp < 21.0)
          zoneNumber = 33;
        else if (lonTemp >= 21.0 && lonTemp < 33.0)
          zoneNumber = 35;
        else if (lonTemp >= 33.0 && lonTemp < 42.0)
          zoneNumber = 37;
      }
      // Central meridian of the zone in degrees; zone 30 gives 29*6 - 180 + 3 = -3.
      double lonOrigin = (zoneNumber - 1) * 6 - 180 + 3;
      double lonOriginRad = lonOrigin * ConstantValue.DEG_2_RAD;
      UTMZone = zoneNumber.ToString() + this.UTMLetterDesignator(lat);
      // Transverse Mercator series terms: n is the prime-vertical radius of curvature, m is the
      // meridional arc from the equator, and a is the longitude offset from the central meridian
      // scaled by cos(lat).
      double eccPrimeSquared = eccentricitySquared / (1.0 - eccentricitySquared);
      double n = equatorialRadius / Math.Sqrt(1.0 - eccentricitySquared * Math.Sin(latRad) * Math.Sin(latRad));
      double t = Math.Tan(latRad) * Math.Tan(latRad);
      double c = eccPrimeSquared * Math.Cos(latRad) * Math.Cos(latRad);
      double a = Math.Cos(latRad) * (lonRad - lonOriginRad);
      double m = equatorialRadius * ((1.0 - eccentricitySquared / 4.0 - 3.0 * eccentricitySquared * eccentricitySquared / 64.0 - 5.0 * eccentricitySquared * eccentricitySquared * eccentricitySquared / 256.0) * latRad - (3.0 * eccentricitySquared / 8.0 + 3.0 * eccentricitySquared * eccentricitySquared / 32.0 + 45.0 * eccentricitySquared * eccentricitySquared * eccentricitySquared / 1024.0) * Math.Sin(2.0 * latRad) + (15.0 * eccentricitySquared * eccentricitySquared / 256.0 + 45.0 * eccentricitySquared * eccentricitySquared * eccentricitySquared / 1024.0) * Math.Sin(4.0 * latRad) - 35.0 * eccentricitySquared * eccentricitySquared * eccentricitySquared / 3072.0 * Math.Sin(6.0 * latRad));
      // Adding the 500000 false easting places the central meridian at easting 500000.
      double easting = k0 * n * (a + (1.0 - t + c) * a * a * a / 6.0 + (5.0 - 18.0 * t + t * t + 72.0 * c - 58.0 * eccPrimeSquared) * a * a * a * a * a / 120.0) + 500000.0;
      double northing = k0 * (m + n * Math.Tan(latRad) * (a * a / 2.0 + (5.0 - t + 9.0 * c + 4.0 * c * c) * a * a * a * a / 24.0 + (61.0 - 58.0 * t + t * t + 600.0 * c - 330.0 * eccPrimeSquared) * a * a * a * a * a * a / 720.0));
      // Southern-hemisphere points get a 10000000 false northing so that their northings stay
      // positive.
      if (lat < 0.0)
        northing += 10000000.0;
      // From here on, X and Y hold metres rather than degrees.
      this.X = easting;
      this.Y = northing;
    }

    private char UTMLetterDesignator(double Lat)
    {
      if (84.0 >= Lat && Lat >= 72.0)
        return 'X';
      if (72.0 > Lat && Lat >= 64.0)
        return 'W';
      if (64.0 > Lat && Lat >= 56.0)
        return 'V';
      if (56.0 > Lat && Lat >= 48.0)
        return 'U';
      if (48.0 > Lat && Lat >= 40.0)
        return 'T';
      if (40.0 > Lat && Lat >= 32.0)
        return 'S';
      if (32.0 > Lat && Lat >= 24.0)
        return 'R';
      if (24.0 > Lat && Lat >= 16.0)
        return 'Q';
      if (16.0 > Lat && Lat >= 8.0)
        return 'P';
      if (8.0 > Lat && Lat >= 0.0)
        return 'N';
      if (0.0 > Lat && Lat >= -8.0)
        return 'M';
      if (-8.0 > Lat && Lat >= -16.0)
        return 'L';
      if (-16.0 > Lat && Lat >= -24.0)
        return 'K';
      if (-24.0 > Lat && Lat >= -32.0)
        return 'J';
      if (-32.0 > Lat && Lat >= -40.0)
        return 'H';
      if (-40.0 > Lat && Lat >= -48.0)
        return 'G';
      if (-48.0 > Lat && Lat >= -56.0)
        return 'F';
      if (-56.0 > Lat && Lat >= -64.0)
        return 'E';
      if (-64.0 > Lat && Lat >= -72.0)
        return 'D';
      return -72.0 > Lat && Lat >= -80.0 ? 'C' : 'Z';
    }
  }
}
