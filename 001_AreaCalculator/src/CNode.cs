/*
 * A 2D point that also carries an integer index; two nodes are equal only when their coordinates
 * match within the base tolerance and their indices are identical.
 */
namespace AreaCalculator
{
  public class CNode : CPoint2D
  {
    public const double m_fEarthMeanRadius = ConstantValue.EARTH_RADIUS;
    private int m_ix;

    public CNode(CPoint2D vec, int ix)
      : base(vec)
    {
      this.m_ix = ix;
    }

    public CNode(double dx, double dy, int ix)
      : base(dx, dy)
    {
      this.m_ix = ix;
    }

    public int GetNodeIx()
    {
      return this.m_ix;
    }

    public void SetNodeIx(int nVal)
    {
      this.m_ix = nVal;
    }

    public override bool Equals(object obj)
    {
      if (obj == null || this.GetType() != obj.GetType())
        return false;
      else
        return base.Equals(obj) && this.m_ix == ((CNode)obj).m_ix;
    }

    /// <summary>
    /// Mixes the index into the coordinate-based hash, so nodes at the same spot with different
    /// indices usually hash apart.
    /// </summary>
    public override int GetHashCode()
    {
      return this.m_ix ^ base.GetHashCode();
    }
  }
}
