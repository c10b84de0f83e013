namespace AreaCalculator
{
  /// <summary>
  /// One vertex handed to the Engine: longitude/latitude in degrees for WGS84, easting/northing in
  /// metres for the national grid.
  /// </summary>
  public class Coordinate
  {
    private double m_dX;
    private double m_dY;

    public Coordinate(double x, double y)
    {
      this.m_dX = x;
      this.m_dY = y;
    }

    public double X
    {
      get
      {
        return this.m_dX;
      }
    }

    public double Y
    {
      get
      {
        return this.m_dY;
      }
    }
  }
}
