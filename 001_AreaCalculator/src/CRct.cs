/*
 * Axis-aligned rectangle stored as min and max corner points, with inclusive point containment and
 * an overlap test between two rectangles. Nothing here checks that min lies below max, so callers
 * must pass the corners in that order.
 */
namespace AreaCalculator
{
  public class CRct
  {
    private CPoint2D mvMin;
    private CPoint2D mvMax;

    public CRct()
    {
      this.mvMin = new CPoint2D();
      this.mvMax = new CPoint2D();
    }

    public CRct(double xmin, double ymin, double xmax, double ymax)
    {
      this.mvMin = new CPoint2D(xmin, ymin);
      this.mvMax = new CPoint2D(xmax, ymax);
    }

    /// <summary>
    /// Inclusive on all four edges, so a point exactly on the border counts as inside.
    /// </summary>
    public bool IsInside(CPoint2D vct)
    {
      if (vct.X <= this.mvMax.X && vct.X >= this.mvMin.X && (vct.Y <= this.mvMax.Y && vct.Y >= this.mvMin.Y))
        return true;
      else
        return false;
    }

    /// <summary>
    /// Reports overlap when any corner of either rectangle lies inside the other. The two later
    /// checks catch rectangles that cross like a plus sign with no corner inside the other.
    /// Rectangles whose edges only touch also count as overlapping.
    /// </summary>
    public bool IsOverlapping(CRct rec)
    {
      if (rec.IsInside(new CPoint2D(this.XMin(), this.YMin())) || rec.IsInside(new CPoint2D(this.XMax(), this.YMin())) || (rec.IsInside(new CPoint2D(this.XMin(), this.YMax())) || rec.IsInside(new CPoint2D(this.XMax(), this.YMax()))) || (this.IsInside(new CPoint2D(rec.XMin(), rec.YMin())) || this.IsInside(new CPoint2D(rec.XMax(), rec.YMin())) || (this.IsInside(new CPoint2D(rec.XMin(), rec.YMax())) || this.IsInside(new CPoint2D(rec.XMax(), rec.YMax())))))
        return true;
      if (rec.XMin() > this.XMin() && rec.XMax() < this.XMax() && (rec.YMin() < this.YMin() && rec.YMax() > this.YMax()))
        return true;
      if (rec.XMin() < this.XMin() && rec.XMax() > this.XMax() && (rec.YMin() > this.YMin() && rec.YMax() < this.YMax()))
        return true;
      else
        return false;
    }

    public CPoint2D Center()
    {
      return (this.mvMin + this.mvMax) / 2.0;
    }

    public CPoint2D VMin()
    {
      return this.mvMin;
    }

    public CPoint2D VMax()
    {
      return this.mvMax;
    }

    public double XMin()
    {
      return this.mvMin.X;
    }

    public double YMin()
    {
      return this.mvMin.Y;
    }

    public double XMax()
    {
      return this.mvMax.X;
    }

    public double YMax()
    {
      return this.mvMax.Y;
    }
  }
}
