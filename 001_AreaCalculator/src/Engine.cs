/*
 * Turns an array of coordinates into a polygon area. Failure is reported through a false return
 * and an Exception in Ex rather than by throwing. The Wgs84 and NationalGrid wrappers differ only
 * in the bLonLat flag passed on to polygon initialisation.
 */
using System;

namespace AreaCalculator
{
  public class Engine
  {
    public bool CalculateAreaWgs84(Array Coordinates, ref double Result, ref Exception Ex)
    {
      return this.CalculateArea(Coordinates, ref Result, ref Ex, true);
    }

    public bool CalculateAreaNationalGrid(Array Coordinates, ref double Result, ref Exception Ex)
    {
      return this.CalculateArea(Coordinates, ref Result, ref Ex, false);
    }

    public bool CalculateArea(Array Coordinates, ref double Result, ref Exception Ex, bool bLonLat)
    {
      // Result is zeroed first, so every early false return leaves 0 in it.
      double area = 0.0;
      Result = area;
      CPolygon polygon = new CPolygon();
      polygon.Clear(false);
      if (!polygon.InitFromArrCoordinates(Coordinates, bLonLat, ref Ex))
        return false;
      if (!polygon.IsInit())
      {
        Ex = new Exception("Can not initialise input array");
        Ex.HelpLink = "http://msdn.microsoft.com";
        Ex.Source = "Area_Calculator";
        return false;
      }
      // The area comes only from triangulation; a polygon that already reports itself triangulated
      // returns true with an area of 0.
      if (!polygon.IsTriang())
      {
        try
        {
          if (!polygon.Triangulate(ref area))
          {
            Ex = new Exception("Can not do triangulation. Irregular input");
            Ex.HelpLink = "http://msdn.microsoft.com";
            Ex.Source = "Area_Calculator";
            return false;
          }
        }
        catch (Exception ex)
        {
          Ex = new Exception("Can not do triangulation. Irregular input " + ex.Message);
          Ex.HelpLink = "http://msdn.microsoft.com";
          Ex.Source = "Area_Calculator";
          return false;
        }
      }
      Result = area;
      return true;
    }
  }
}
