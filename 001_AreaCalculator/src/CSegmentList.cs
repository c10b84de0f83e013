/*
 * A list of CSegment objects that can sum the signed angles its segments subtend at a given point.
 */
using System;

namespace AreaCalculator
{
  internal class CSegmentList : System.Collections.ArrayList
  {
    /// <summary>
    /// For a closed loop of segments circling the point, the sum is about plus or minus 2*pi;
    /// otherwise it is near 0. Every item must be a CSegment, or the cast throws.
    /// </summary>
    public double Angle(CPoint2D refPntIn)
    {
      double sum = 0.0;
      for (int index = 0; index < this.Count; ++index)
      {
        CSegment segment = (CSegment) this[index];
        CNode leftNodeRef = segment.GetLeftNodeRef();
        CNode rightNodeRef = segment.GetRightNodeRef();
        sum += this.Angle(refPntIn, leftNodeRef, rightNodeRef);
      }
      return sum;
    }

    /// <summary>
    /// Signed angle in radians from vector1 to vector2, within -pi..pi; a positive value means
    /// counter-clockwise.
    /// </summary>
    public double Angle(CPoint2D refPntIn0, CPoint2D refPntIn1, CPoint2D refPntIn2)
    {
      CPoint2D vector1 = refPntIn1 - refPntIn0;
      CPoint2D vector2 = refPntIn2 - refPntIn0;
      double cross = vector1.X * vector2.Y - vector2.X * vector1.Y;
      double dot = vector1.X * vector2.X + vector1.Y * vector2.Y;
      if (Math.Abs(cross) < 0.0 && Math.Abs(dot) < 0.0)
        return ConstantValue.PI_2;
      else
        return Math.Atan2(cross, dot);
    }
  }
}
