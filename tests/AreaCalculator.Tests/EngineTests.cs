/*
 * Checks Engine's polygon areas: metres on the national grid, lon/lat degrees on a sphere, a
 * concave outline, and input with too few distinct points. Poly turns a flat x, y list into
 * coordinates.
 */
using System;
using AreaCalculator;
using Xunit;

public class EngineTests
{
  private static Coordinate[] Poly(params double[] xy)
  {
    // Integer division drops an odd trailing value, so five numbers give two coordinates.
    Coordinate[] arr = new Coordinate[xy.Length / 2];
    for (int i = 0; i < arr.Length; i++)
      arr[i] = new Coordinate(xy[2 * i], xy[2 * i + 1]);
    return arr;
  }

  [Fact]
  public void SquareInNationalGridMetres()
  {
    double area = 0; Exception ex = null;
    Assert.True(new Engine().CalculateAreaNationalGrid(Poly(500000, 5000000, 500100, 5000000, 500100, 5000100, 500000, 5000100), ref area, ref ex));
    Assert.Equal(10000.0, area, 6);
  }

  [Fact]
  public void SmallWgs84CellOnTheSphere()
  {
    // As cArea hands it on: lon/lat degrees, outline not closed.
    double area = 0; Exception ex = null;
    Assert.True(new Engine().CalculateAreaWgs84(Poly(14.50, 46.05, 14.51, 46.05, 14.51, 46.06, 14.50, 46.06), ref area, ref ex));
    double r = 6371010, d2r = Math.PI / 180;
    // A lon/lat cell on a sphere of radius r covers r² · Δlon in radians · (sin lat2 − sin lat1);
    // here Δlon is 0.01 degrees.
    double expected = r * r * 0.01 * d2r * (Math.Sin(46.06 * d2r) - Math.Sin(46.05 * d2r));
    Assert.InRange(area, expected * 0.9999, expected * 1.0001);
  }

  [Fact]
  public void ConcavePolygonDropsTheNotch()
  {
    // L shape, given closed: 200 x 200 less the 100 x 100 notch.
    double area = 0; Exception ex = null;
    Assert.True(new Engine().CalculateAreaNationalGrid(Poly(0, 0, 200, 0, 200, 100, 100, 100, 100, 200, 0, 200, 0, 0), ref area, ref ex));
    Assert.Equal(30000.0, area, 6);
  }

  [Fact]
  public void FewerThanThreeDistinctPointsFails()
  {
    // Area starts at 5 so the test shows a failed call writes 0 back; the four points hold only
    // two distinct positions.
    double area = 5; Exception ex = null;
    Assert.False(new Engine().CalculateAreaWgs84(Poly(14.5, 46.0, 14.6, 46.1, 14.6, 46.1, 14.5, 46.0), ref area, ref ex));
    Assert.IsType<CGeoException>(ex);
    Assert.Equal(0.0, area);
  }
}
