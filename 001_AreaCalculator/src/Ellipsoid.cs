/*
 * Stores one reference ellipsoid's values, set once by the constructor and never changed
 * afterwards; only the equatorial radius and the eccentricity squared can be read back, while the
 * id and name stay private.
 */
namespace AreaCalculator
{
  /// <summary>
  /// Reference ellipsoid for LLtoUTM: equatorial radius in metres and first eccentricity squared.
  /// </summary>
  public class Ellipsoid
  {
    private int m_id;
    private string m_strName;
    private double m_dEquatorialRadius;
    private double m_dEccentricitySquared;

    /// <summary>
    /// The order is id, radius, eccentricity squared, then name, so callers passing arguments by
    /// position must keep it.
    /// </summary>
    public Ellipsoid(int id, double equatorialRadius, double eccSquared, string name)
    {
      this.m_id = id;
      this.m_dEquatorialRadius = equatorialRadius;
      this.m_dEccentricitySquared = eccSquared;
      this.m_strName = name;
    }

    public double EquatorialRadius
    {
      get
      {
        return this.m_dEquatorialRadius;
      }
    }

    public double eccentricitySquared
    {
      get
      {
        return this.m_dEccentricitySquared;
      }
    }
  }
}
