/*
 * Represents one triangle of a planar triangulation: three vertex nodes, the three adjacent
 * triangles and a cached circumcircle center, with the geometry used to build and walk such a
 * mesh. Neighbor slot k stands for the edge from node k to node k+1, and slot 2 for the edge from
 * node 2 back to node 0; SetNeighbourTriang, both GetRefToNextNgbTriang overloads and
 * IsPntVisibleInsideThisAndNgb all use this pairing. CeckZeroSetTriangCrcCent fills the cached
 * center, so it must succeed before IsPntInsideTriangCirc reads the center; CalcAreaPlane calls it
 * itself. Neighbor links are one-sided, so callers set or clear both directions.
 */
using System;

namespace AreaCalculator
{
    class CTriangle
    {
        /// <summary>
        /// Flag kept only through IsPntOutsideTriang and SetTriangOutside; nothing in this class
        /// reads it for geometry.
        /// </summary>
        private bool m_bIsOutside;
        /// <summary>
        /// Integer kept only through GetTriangCross and SetTriangCross.
        /// </summary>
        private int m_ixCross;
        /// <summary>
        /// Vertices in order; the order fixes which edge each neighbor slot stands for and the sign
        /// of GetTriangArea.
        /// </summary>
        private CNode[] m_a3Node;
        /// <summary>
        /// Neighbor k lies across the edge from node k to node (k+1) mod 3; null means no triangle
        /// is linked across that edge.
        /// </summary>
        private CTriangle[] m_a3NgbTriang;
        /// <summary>
        /// Null until CeckZeroSetTriangCrcCent succeeds; a later degenerate check leaves the
        /// previous value in place.
        /// </summary>
        private CPoint2D m_pntTriangCircCent;

        public CTriangle()
        {
            m_bIsOutside = false;
            m_ixCross = 0;
            m_a3Node = new CNode[3];
            m_a3NgbTriang = new CTriangle[3];
            m_pntTriangCircCent = null;

        }
        /// <summary>
        /// Gives the copy its own arrays, but the copy refers to the same node, neighbor and
        /// circumcenter objects as cp.
        /// </summary>
        public CTriangle(CTriangle cp)
        {
            m_bIsOutside = cp.m_bIsOutside;
            m_ixCross = cp.m_ixCross;
            m_a3Node = new CNode[3];
            m_a3Node[0] = cp.m_a3Node[0];
            m_a3Node[1] = cp.m_a3Node[1];
            m_a3Node[2] = cp.m_a3Node[2];
            m_a3NgbTriang = new CTriangle[3];
            m_a3NgbTriang[0] = cp.m_a3NgbTriang[0];
            m_a3NgbTriang[1] = cp.m_a3NgbTriang[1];
            m_a3NgbTriang[2] = cp.m_a3NgbTriang[2];
            m_pntTriangCircCent = cp.m_pntTriangCircCent;
        }


        public bool IsPntOutsideTriang()
        {
            return m_bIsOutside;
        }
        public void SetTriangOutside(bool bIsOutside)
        {
            m_bIsOutside = bIsOutside;
        }
        public int GetTriangCross()
        {
            return m_ixCross;
        }
        public void SetTriangCross(int ixCross)
        {
            m_ixCross = ixCross;
        }
        public CNode GetNodeRef(int i)
        {
            return m_a3Node[i];
        }
        public CNode GetNodeRef0()
        {
            return m_a3Node[0];
        }
        public CNode GetNodeRef1()
        {
            return m_a3Node[1];
        }
        public CNode GetNodeRef2()
        {
            return m_a3Node[2];
        }
        public bool IsNullNodeRef0()
        {
            if (m_a3Node[0] != null) return false;
            return true;
        }
        public bool IsNullNodeRef1()
        {
            if (m_a3Node[1] != null) return false;
            return true;
        }
        public bool IsNullNodeRef2()
        {
            if (m_a3Node[2] != null) return false;
            return true;
        }

        public void SetNodeRef0(CNode rNode)
        {
            m_a3Node[0] = rNode;
        }
        public void SetNodeRef1(CNode rNode)
        {
            m_a3Node[1] = rNode;
        }
        public void SetNodeRef2(CNode rNode)
        {
            m_a3Node[2] = rNode;
        }

        public CTriangle GetNgbTriangRef(int i)
        {
            return m_a3NgbTriang[i];
        }
        public CTriangle GetNgbTriangRef0()
        {
            return m_a3NgbTriang[0];
        }
        public CTriangle GetNgbTriangRef1()
        {
            return m_a3NgbTriang[1];
        }
        public CTriangle GetNgbTriangRef2()
        {
            return m_a3NgbTriang[2];
        }
        public void SetNgbTriangRef0(CTriangle rTriang)
        {
            m_a3NgbTriang[0] = rTriang;
        }
        public void SetNgbTriangRef1(CTriangle rTriang)
        {
            m_a3NgbTriang[1] = rTriang;
        }
        public void SetNgbTriangRef2(CTriangle rTriang)
        {
            m_a3NgbTriang[2] = rTriang;
        }
        public void dSwap(ref double d1, ref double d2)
        {
            double d3 = d1;
            d1 = d2;
            d2 = d3;
        }
        public CPoint2D GetTriangCircCenter()
        {
            return m_pntTriangCircCent;
        }


        /// <summary>
        /// Uses area = a*b*c / (4R), with R the distance from node 0 to the circumcenter. Example:
        /// nodes (0,0), (0,2), (2,0) give center (1,1), R = √2, sides 2, 2√2 and 2, so 8√2 / (4√2)
        /// = 2. Returns 0 for a degenerate triangle, and the result is never negative, unlike
        /// GetTriangArea.
        /// </summary>
        public double CalcAreaPlane()
        {
            if (CeckZeroSetTriangCrcCent() == true) return 0.0;
            double fRadCentNodeRef0 = GetNodeRef0().DistanceTo(m_pntTriangCircCent);
            double fSideNode0Node1 = GetNodeRef0().DistanceTo(GetNodeRef1());
            double fSideNode1Node2 = GetNodeRef1().DistanceTo(GetNodeRef2());
            double fSideNode0Node2 = GetNodeRef0().DistanceTo(GetNodeRef2());
            return fSideNode0Node1 * fSideNode1Node2 * fSideNode0Node2 / (4 * fRadCentNodeRef0);
        }

        /// <summary>
        /// Applies L'Huilier's theorem: the side arcs from angleHaversine give the spherical excess
        /// E = 4·atan(√(tan(s/2)·tan((s−a)/2)·tan((s−b)/2)·tan((s−c)/2))) with s the half-sum, and
        /// E·R² with the mean Earth radius is the area.
        /// </summary>
        public double CalcAreaSphere()
        {
            double fAngl0To1 = GetNodeRef0().angleHaversine(GetNodeRef1());
            double fAngl1To2 = GetNodeRef1().angleHaversine(GetNodeRef2());
            double fAng0To2 = GetNodeRef0().angleHaversine(GetNodeRef2());
            double fAngleSemiSum = (fAngl0To1 + fAngl1To2 + fAng0To2) / 2;
            double fExpression = Math.Tan(fAngleSemiSum / 2) *
                                 Math.Tan((fAngleSemiSum - fAngl0To1) / 2) *
                                 Math.Tan((fAngleSemiSum - fAngl1To2) / 2) *
                                 Math.Tan((fAngleSemiSum - fAng0To2) / 2);
            return 4 * CNode.m_fEarthMeanRadius * Math.Atan(Math.Sqrt(fExpression)) * CNode.m_fEarthMeanRadius;
        }

        /// <summary>
        /// Returns true for a degenerate triangle, with no center stored. Otherwise it intersects
        /// the perpendicular bisectors of sides AB and AC, stores the point and returns false.
        /// </summary>
        public bool CeckZeroSetTriangCrcCent()
        {
            double fAx, fAy, fBx, fBy, fCx, fCy, fXMid, fYMid, fXPerp, fYPerp, fXCenter, fYCenter;

            fAx = GetNodeRef0().X;
            fAy = GetNodeRef0().Y;
            fBx = GetNodeRef1().X;
            fBy = GetNodeRef1().Y;
            fCx = GetNodeRef2().X;
            fCy = GetNodeRef2().Y;


            // Each bisector slope divides by a y-difference to A, so a node sharing A's y is moved
            // out of A's place first.
            if (Math.Abs(fAy - fBy) < ConstantValue.SmallValue)
            {
                dSwap(ref fAx, ref fCx);
                dSwap(ref fAy, ref fCy);
            }
            else if (Math.Abs(fAy - fCy) < ConstantValue.SmallValue)
            {
                dSwap(ref fAx, ref fBx);
                dSwap(ref fAy, ref fBy);
            }


            // After the swap this still holds only when all three nodes lie on one horizontal
            // line.
            if (Math.Abs(fAy - fBy) < ConstantValue.SmallValue || Math.Abs(fAy - fCy) < ConstantValue.SmallValue)
            {
                return true;
            }
            // Slopes of the perpendicular bisectors; equal slopes mean parallel bisectors, which
            // happens for collinear nodes.
            double dSlope1 = (fAx - fBx) / (fBy - fAy);
            double dSlope2 = (fAx - fCx) / (fCy - fAy);
            if (Math.Abs(dSlope1 - dSlope2) < ConstantValue.SmallValue)
            {
                return true;
            }
            fXMid = fAx + (fBx - fAx) / 2;
            fYMid = fAy + (fBy - fAy) / 2;
            fXPerp = fAx + (fCx - fAx) / 2;
            fYPerp = fAy + (fCy - fAy) / 2;

            // Solves s1(x − xMid) + yMid = s2(x − xPerp) + yPerp for x. Example: A(0,2), B(0,0),
            // C(2,0) give s1 = 0 and s2 = 1, mids (0,1) and (1,1), so x = 1 and y = 1.
            fXCenter = (fYMid - fYPerp + dSlope2 * fXPerp - dSlope1 * fXMid) / (dSlope2 - dSlope1);
            fYCenter = dSlope1 * (fXCenter - fXMid) + fYMid;
            m_pntTriangCircCent = new CPoint2D(fXCenter, fYCenter);

            return false;
        }

        /// <summary>
        /// Compares squared distances built from the dot product, so no square root is needed; a
        /// point exactly on the circle counts as outside. Reads the cached center, which must
        /// already be set.
        /// </summary>
        public bool IsPntInsideTriangCirc(CPoint2D refPntIn)
        {
            CPoint2D refVectRad = GetTriangCircCenter() - GetNodeRef0();
            double fDistaceToCenter1 = refVectRad * refVectRad;
            refVectRad = GetTriangCircCenter() - refPntIn;
            double fDistaceToCenter2 = refVectRad * refVectRad;
            if (fDistaceToCenter2 < fDistaceToCenter1) return true;
            return false;
        }

        public CPoint2D GetTriangCenterPnt()
        {
            return (GetNodeRef0() + GetNodeRef1() + GetNodeRef2()) / 3;
        }


        /// <summary>
        /// The cross product of two sides is twice the signed area; below SmallValue the nodes
        /// count as collinear.
        /// </summary>
        public bool IstTriangNotEmpty()
        {
            CPoint2D refVectSide1 = GetNodeRef1() - GetNodeRef0();
            CPoint2D refVectSide2 = GetNodeRef2() - GetNodeRef0();
            double d = refVectSide1.X * refVectSide2.Y - refVectSide1.Y * refVectSide2.X;
            if (Math.Abs(d) < ConstantValue.SmallValue) return false;
            return true;
        }

        /// <summary>
        /// Signed: positive when the nodes run counter-clockwise and negative when they run
        /// clockwise.
        /// </summary>
        public double GetTriangArea()
        {
            CPoint2D refVectSide1 = GetNodeRef1() - GetNodeRef0();
            CPoint2D refVectSide2 = GetNodeRef2() - GetNodeRef0();
            double d = refVectSide1.X * refVectSide2.Y - refVectSide1.Y * refVectSide2.X;
            return 0.5 * d;
        }

        /// <summary>
        /// Clears every slot that refers to refTriangIn, so a triangle linked in two slots loses
        /// both links.
        /// </summary>
        public void ClearNeighbrTriang(CTriangle refTriangIn)
        {
            if (refTriangIn == null) return;
            for (int i = 0; i < 3; i++)
            {
                if (refTriangIn == m_a3NgbTriang[i])
                {
                    m_a3NgbTriang[i] = null;
                }
            }
        }

        /// <summary>
        /// Removes the back-links from each neighbor to this triangle; this triangle's own slots
        /// stay unchanged.
        /// </summary>
        public void InvalidateNeighbTriang()
        {
            for (int i = 0; i < 3; i++)
            {
                if (m_a3NgbTriang[i] != null)
                {
                    m_a3NgbTriang[i].ClearNeighbrTriang(this);
                }
            }
        }


        /// <summary>
        /// Each of the three alternatives matches a neighbor edge that runs opposite to this
        /// triangle's edge, as it does when both triangles share one winding. If no edge matches,
        /// nothing is set, and only this side of the link is written.
        /// </summary>
        public void SetNeighbourTriang(CTriangle refTriangIn)
        {
            CTriangle refTriang = refTriangIn;
            if (refTriang.GetNodeRef1().Equals(this.GetNodeRef0()) && refTriang.GetNodeRef0().Equals(this.GetNodeRef1()) ||
                refTriang.GetNodeRef0().Equals(this.GetNodeRef0()) && refTriang.GetNodeRef2().Equals(this.GetNodeRef1()) ||
                refTriang.GetNodeRef2().Equals(this.GetNodeRef0()) && refTriang.GetNodeRef1().Equals(this.GetNodeRef1()))
            {
                this.SetNgbTriangRef0(refTriangIn);
            }
            else if (refTriang.GetNodeRef1().Equals(this.GetNodeRef1()) && refTriang.GetNodeRef0().Equals(this.GetNodeRef2()) ||
                     refTriang.GetNodeRef0().Equals(this.GetNodeRef1()) && refTriang.GetNodeRef2().Equals(this.GetNodeRef2()) ||
                     refTriang.GetNodeRef2().Equals(this.GetNodeRef1()) && refTriang.GetNodeRef1().Equals(this.GetNodeRef2()))
            {
                this.SetNgbTriangRef1(refTriangIn);
            }
            else if (refTriang.GetNodeRef1().Equals(this.GetNodeRef2()) && refTriang.GetNodeRef0().Equals(this.GetNodeRef0()) ||
                     refTriang.GetNodeRef0().Equals(this.GetNodeRef2()) && refTriang.GetNodeRef2().Equals(this.GetNodeRef0()) ||
                     refTriang.GetNodeRef2().Equals(this.GetNodeRef2()) && refTriang.GetNodeRef1().Equals(this.GetNodeRef0()))
            {
                this.SetNgbTriangRef2(refTriangIn);
            }
        }


        /// <summary>
        /// Measures P3 and P4 along the segment P1→P2 (projections) and across it (signed
        /// perpendicular distances), then interpolates where line P3P4 meets the segment's line.
        /// Example: P1(0,0), P2(4,0), P3(1,−1), P4(3,1) give projections 1 and 3 and distances −1
        /// and 1, so the crossing is at 2, inside (0,4): true. Touching an endpoint returns false.
        /// </summary>
        bool CheckCrossing(CPoint2D refPnt1, CPoint2D refPnt2, CPoint2D refPnt3, CPoint2D refPnt4)
        {
            CPoint2D refSegmVect = refPnt2 - refPnt1;
            CPoint2D refVect1 = refPnt3 - refPnt1;
            CPoint2D refVect2 = refPnt4 - refPnt1;
            double fProj1 = (refSegmVect * refVect1) / refSegmVect.module();
            double fProj2 = (refSegmVect * refVect2) / refSegmVect.module();
            double fVect12Prod1 = (refSegmVect.X * refVect1.Y - refSegmVect.Y * refVect1.X) / refSegmVect.module();
            double fVect12Prod2 = (refSegmVect.X * refVect2.Y - refSegmVect.Y * refVect2.X) / refSegmVect.module();
            if (Math.Abs(fVect12Prod2 - fVect12Prod1) < 0.0) return false;
            double fProj0 = fProj1 - ((fProj2 - fProj1) / (fVect12Prod2 - fVect12Prod1)) * fVect12Prod1;
            if (fProj0 > 0.0 && fProj0 < refSegmVect.module() && (fVect12Prod1 * fVect12Prod2 < 0.0))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Takes the vertex opposite the edge shared with refTriangToCheck and forms cross products
        /// of its two edge vectors with the vector to the point. It returns false only for that one
        /// strict sign pattern, and also when refTriangToCheck is not a neighbor. A point on that
        /// vertex gives 0/0, so the NaN comparisons fail and the result is true.
        /// </summary>
        public bool IsPntVisibleInsideThisAndNgb(CTriangle refTriangToCheck, CPoint2D refPntIn)
        {
            CPoint2D refTriangVect1 = null;
            CPoint2D refTriangVect2 = null;
            CPoint2D refTriangPntVect = null;
            if (refTriangToCheck.Equals(GetNgbTriangRef(0)))
            {
                refTriangVect1 = GetNodeRef0() - GetNodeRef2();
                refTriangVect2 = GetNodeRef1() - GetNodeRef2();
                refTriangPntVect = refPntIn - GetNodeRef2();
            }
            else if (refTriangToCheck.Equals(GetNgbTriangRef(1)))
            {
                refTriangVect1 = GetNodeRef1() - GetNodeRef0();
                refTriangVect2 = GetNodeRef2() - GetNodeRef0();
                refTriangPntVect = refPntIn - GetNodeRef0();
            }
            else if (refTriangToCheck.Equals(GetNgbTriangRef(2)))
            {
                refTriangVect1 = GetNodeRef2() - GetNodeRef1();
                refTriangVect2 = GetNodeRef0() - GetNodeRef1();
                refTriangPntVect = refPntIn - GetNodeRef1();
            }
            else
            {
                return false;
            }
            double fDescr1 = (refTriangVect1.X * refTriangPntVect.Y - refTriangVect1.Y * refTriangPntVect.X);
            double fDescr2 = (refTriangVect2.X * refTriangPntVect.Y - refTriangVect2.Y * refTriangPntVect.X);
            // Dividing by the point vector's length makes the SmallValue thresholds independent of
            // how far away the point is.
            fDescr1 = fDescr1 / refTriangPntVect.module();
            fDescr2 = fDescr2 / refTriangPntVect.module();
            if (fDescr2 > ConstantValue.SmallValue && fDescr1 < -ConstantValue.SmallValue)
            {
                return false;
            }

            return true;

        }

        /// <summary>
        /// Finds the neighbor to step into when walking toward refPntIn. For each linked edge,
        /// (−dy, dx) is the edge's left normal; a negative dot product with the vector from the
        /// edge midpoint to the point puts the point on the right side. Example: nodes (0,0),
        /// (2,0), (0,2) and point (1,−1) give normal (0,2) and vector (0,−1), so the dot is −2 and
        /// neighbor 0 is returned. Edges are tried in slot order, and null means no linked edge has
        /// the point on its right.
        /// </summary>
        public CTriangle GetRefToNextNgbTriang(CPoint2D refPntIn)
        {
            CPoint2D refTestTriangSide;
            CPoint2D refTestTriangNode2Pnt;
            if (GetNgbTriangRef(0) != null)
            {
                refTestTriangSide = GetNodeRef1() - GetNodeRef0();
                refTestTriangSide = new CPoint2D(-refTestTriangSide.Y, refTestTriangSide.X);
                refTestTriangNode2Pnt = (GetNodeRef1() + GetNodeRef0()) / 2;
                refTestTriangNode2Pnt = refPntIn - refTestTriangNode2Pnt;
                if (refTestTriangSide * refTestTriangNode2Pnt < 0.0) return GetNgbTriangRef(0);
            }
            if (GetNgbTriangRef(1) != null)
            {
                refTestTriangSide = GetNodeRef2() - GetNodeRef1();
                refTestTriangSide = new CPoint2D(-refTestTriangSide.Y, refTestTriangSide.X);
                refTestTriangNode2Pnt = (GetNodeRef2() + GetNodeRef1()) / 2;
                refTestTriangNode2Pnt = refPntIn - refTestTriangNode2Pnt;
                if (refTestTriangSide * refTestTriangNode2Pnt < 0.0) return GetNgbTriangRef(1);
            }
            if (GetNgbTriangRef(2) != null)
            {
                refTestTriangSide = GetNodeRef0() - GetNodeRef2();
                refTestTriangSide = new CPoint2D(-refTestTriangSide.Y, refTestTriangSide.X);
                refTestTriangNode2Pnt = (GetNodeRef0() + GetNodeRef2()) / 2;
                refTestTriangNode2Pnt = refPntIn - refTestTriangNode2Pnt;
                if (refTestTriangSide * refTestTriangNode2Pnt < 0.0) return GetNgbTriangRef(2);
            }
            return null;
        }

        /// <summary>
        /// Walks along a segment. With no previous triangle, it starts at the vertex equal to the
        /// segment's left node and tests only the opposite edge. Otherwise it tests every edge not
        /// shared with refTriangIn and returns the neighbor across the first edge the segment
        /// crosses.
        /// </summary>
        public CTriangle GetRefToNextNgbTriang(CSegment refSegmIn, CTriangle refTriangIn)
        {
            CPoint2D refSegmLeftNode = refSegmIn.GetLeftNodeRef();
            CPoint2D refSegmRightNode = refSegmIn.GetRightNodeRef();
            CPoint2D refPnt = null;
            CPoint2D refPnt1 = null;
            if (refTriangIn == null)
            {
                CTriangle refTriangRet;
                if (this.GetNodeRef0().Equals(refSegmIn.GetLeftNodeRef()))
                {
                    refPnt = GetNodeRef1();
                    refPnt1 = GetNodeRef2();
                    // The edge opposite node 0 runs from node 1 to node 2, which is slot 1; the
                    // next two branches follow the same pairing.
                    refTriangRet = GetNgbTriangRef(1);
                    // If the right node is a vertex of this triangle, the segment is already one
                    // of its edges, so there is nothing to cross.
                    if (this.GetNodeRef1().Equals(refSegmIn.GetRightNodeRef()) ||
                        this.GetNodeRef2().Equals(refSegmIn.GetRightNodeRef())) return null;
                }
                else if (this.GetNodeRef1().Equals(refSegmIn.GetLeftNodeRef()))
                {
                    refPnt = GetNodeRef2();
                    refPnt1 = GetNodeRef0();
                    refTriangRet = GetNgbTriangRef(2);
                    if (this.GetNodeRef2().Equals(refSegmIn.GetRightNodeRef()) ||
                        this.GetNodeRef0().Equals(refSegmIn.GetRightNodeRef())) return null;
                }
                else if (this.GetNodeRef2().Equals(refSegmIn.GetLeftNodeRef()))
                {
                    refPnt = GetNodeRef0();
                    refPnt1 = GetNodeRef1();
                    refTriangRet = GetNgbTriangRef(0);
                    if (this.GetNodeRef0().Equals(refSegmIn.GetRightNodeRef()) ||
                        this.GetNodeRef1().Equals(refSegmIn.GetRightNodeRef())) return null;
                }
                else
                {
                    // This overload expects to be called on a triangle that has the segment's left
                    // node as a vertex.
                    throw new CGeoException("GetRefToNextNgbTriang - seg: node not found");
                }

                if (CheckCrossing(refSegmLeftNode, refSegmRightNode, refPnt, refPnt1)) return refTriangRet;
                return null;

            }
            for (int i = 0; i < 3; i++)
            {
                // Skips the edge back to the triangle just left; unlinked edges are still tested
                // and can return null.
                if (!refTriangIn.Equals(this.GetNgbTriangRef(i)))
                {
                    int i1 = 0;
                    // Wraps the edge end so that i = 2 pairs node 2 with node 0.
                    if (i < 2) i1 = i + 1;
                    refPnt = this.GetNodeRef(i);
                    refPnt1 = this.GetNodeRef(i1);
                    if (CheckCrossing(refSegmLeftNode, refSegmRightNode, refPnt, refPnt1))
                        return this.GetNgbTriangRef(i);
                }
            }
            return null;
        }
    }
}
