/*
 * Builds a triangulation of the area enclosed by one or more closed polygons, with triangles and
 * their neighbour links held in this grid. InitFromPolyPoly turns a flat point list into shared
 * CNode objects and one loop of CSegment edges per closed polygon. GenerateTriangulation then runs
 * a fixed sequence: a two-triangle box around all nodes, insertion of each node by removing the
 * triangles whose circumcircle holds it and fanning new triangles around the hole, edge flips that
 * bring polygon segments into the mesh, an even-odd count that flags triangles whose center lies
 * outside the polygons, and removal of those triangles and the box corners. Throughout, neighbour
 * i of a triangle lies across the edge from node i to node i+1 (mod 3), and NewFace,
 * InsertPointIntoMesh and SwapTriangles all keep to that convention. Callers read the result
 * through GetNumberTrinagles and GetTriangleRefAt.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;

namespace AreaCalculator
{
    /// <summary>
    /// Call InitFromPolyPoly before GenerateTriangulation, because the bounding box and the
    /// inserted points both come from the nodes and segments that InitFromPolyPoly fills in.
    /// </summary>
    internal class CGrid
    {
        /// <summary>
        /// Every distinct input node, plus the four box corners between InitialiseTriangulation and
        /// RemoveOuterTriangles; the box is sized from this list.
        /// </summary>
        ArrayList                       m_arrlBoundaryNodeRef;
        /// <summary>
        /// Current triangles of the mesh; insertion, flips and outer-triangle removal all edit this
        /// list in place, so indexes into it are only valid until the next change.
        /// </summary>
        ArrayList                       m_arrlResltTriangles;
        /// <summary>
        /// One CSegmentList per closed input polygon, each an ordered loop of boundary segments
        /// whose right node is the next segment's left node.
        /// </summary>
        ArrayList                       m_arrlSegmentArrLst;

        /// <summary>
        /// Counts calls to InsertPointIntoMesh on this grid and is returned by it.
        /// </summary>
        int                             numMesh;
        /// <summary>
        /// Corners of the enlarged bounding box, created in InitialiseTriangulation and cleared
        /// again in RemoveOuterTriangles.
        /// </summary>
        CNode                           m_refNodeBound1;
        CNode                           m_refNodeBound2;
        CNode                           m_refNodeBound3;
        CNode                           m_refNodeBound4;

        /// <summary>
        /// Bounding box already enlarged on every side by two thirds of the nodes' extent, as
        /// computed in InitialiseTriangulation.
        /// </summary>
        public RectangleF               m_rcBox;

        public CGrid()
        {
            this.m_arrlBoundaryNodeRef = new ArrayList();
            this.m_arrlResltTriangles = new System.Collections.ArrayList();
            this.m_arrlSegmentArrLst = new System.Collections.ArrayList();
            this.m_refNodeBound1 = this.m_refNodeBound2 = this.m_refNodeBound3 = this.m_refNodeBound4 = null;
        }

        /// <summary>
        /// Returns its argument, so a caller can add a node and assign it in one expression.
        /// </summary>
        CNode InsertBoundaryNodeRef(CNode refNode)
        {
            m_arrlBoundaryNodeRef.Add(refNode);
            return refNode;
        }

        CTriangle InsertTriangle(CTriangle triang)
        {
            m_arrlResltTriangles.Add(triang);
            return triang;
        }

        void RemoveTriangle(CTriangle triang)
        {
            m_arrlResltTriangles.Remove(triang);
        }

        /// <summary>
        /// An index outside 0..count-1 is ignored instead of throwing.
        /// </summary>
        void RemoveTriangle(int ix)
        {
            if (GetNumberTrinagles() > ix && ix >= 0)
                m_arrlResltTriangles.RemoveAt(ix);
        }

        /// <summary>
        /// Returns null for any index at or past the count; a negative index reaches the ArrayList
        /// indexer, which throws.
        /// </summary>
        public CTriangle GetTriangleRefAt(int i)
        {
            if (GetNumberTrinagles() > i)
                return (CTriangle)m_arrlResltTriangles[i];
            return null;
        }

        public int GetNumberTrinagles()
        {
            return m_arrlResltTriangles.Count;
        }

        /// <summary>
        /// Runs the triangulation steps in the order they depend on each other: the box and point
        /// insertion must exist before edges can be recovered, and the inside/outside flags must be
        /// set before outer triangles are removed. Any exception is written to Trace and turned
        /// into a false return, leaving the grid in whatever partial state it reached.
        /// </summary>
        public bool GenerateTriangulation()
        {
            try
            {
                DateTime time1 = DateTime.Now;
                DateTime time = DateTime.Now;

                InitialiseTriangulation();

                TimeSpan elapsedInterval = DateTime.Now - time;

                time = DateTime.Now;
                CheckBoundaryIntegrity();
                elapsedInterval = DateTime.Now - time;
                FlagOuterTriangles();
                RemoveOuterTriangles();

                elapsedInterval = DateTime.Now - time1;

                return true;
            }
            catch (Exception ex)
            {
                Trace.WriteLine(ex.Message + ex.StackTrace);

                return false;
            }
        }

        /// <summary>
        /// arrlPnt2Dtab holds all polygons back to back and arrIntTabSz gives each polygon's point
        /// count, so polygon i starts at the sum of the earlier counts. Example: sizes {5, 4} mean
        /// points 0..4 form the first polygon and 5..8 the second.
        /// </summary>
        public void InitFromPolyPoly(ArrayList arrlPnt2Dtab, int[] arrIntTabSz)
        {
            int i, ix, ict = 0;
            CSegmentList listRef;
            CNode nodeRef;
            CSegment refSeg;
            CNode nFirst, nPrev, nCurr;

            CPoint2D p0, p1, pFirst = null;
            CPoint2D pDiff = new CPoint2D();
            // Maps a point to its CNode so that a point used twice, inside one polygon or across
            // polygons, becomes one shared node; lookups depend on how CPoint2D compares and
            // hashes.
            Hashtable pHash = new Hashtable();
            ict = 0;
            for (i = 0; i < arrIntTabSz.Length; i++)
            {
                p0 = (CPoint2D)arrlPnt2Dtab[ict];
                p1 = (CPoint2D)arrlPnt2Dtab[ict + arrIntTabSz[i] - 1];
                pDiff = p1 - p0;
                // Only polygons whose last point lies within SmallValue of their first point are
                // turned into segment loops; any other polygon adds nothing but still advances
                // ict.
                if (pDiff.module() < ConstantValue.SmallValue)
                {
                    ix = m_arrlSegmentArrLst.Add(new CSegmentList());
                    listRef = (CSegmentList)m_arrlSegmentArrLst[ix];
                    if (pHash.ContainsKey(p0))
                        nFirst = nPrev = nCurr = (CNode)pHash[p0];
                    else
                    {
                        // The second CNode argument is the point's index in the flat input list;
                        // the box corners later use -1 to -4 there.
                        nodeRef = new CNode(p0, ict);
                        nFirst = nPrev = nCurr = InsertBoundaryNodeRef(nodeRef);
                        pHash.Add(new CPoint2D(p0), nCurr);
                    }
                    // pFirst keeps the loop's start so the last input point can be recognised as
                    // the repeated closing point.
                    pFirst = nFirst;
                    for (ix = 1; ix < arrIntTabSz[i]; ix++)
                    {
                        p0 = nPrev;
                        p1 = (CPoint2D)arrlPnt2Dtab[ict + ix];
                        pDiff = p1 - p0;
                        // Points within SmallValue of the previous node are dropped, so no
                        // zero-length segment is created.
                        if (pDiff.module() > ConstantValue.SmallValue)
                        {
                            // The final input point is skipped when it repeats the start, because
                            // the closing segment is added separately after this loop.
                            if (ix != arrIntTabSz[i] - 1 || (p1 - pFirst).module() > ConstantValue.SmallValue)
                            {
                                if (pHash.ContainsKey(p1))
                                {
                                    nCurr = (CNode)pHash[p1];
                                    nodeRef = nCurr;
                                }
                                else
                                {
                                    nodeRef = new CNode(p1, ict + ix);
                                    nCurr = InsertBoundaryNodeRef(nodeRef);
                                    pHash.Add(new CPoint2D(p1), nCurr);
                                }
                                refSeg = new CSegment(nPrev, nCurr, null, null);
                                listRef.Add(refSeg);
                                nPrev = nCurr;
                            }
                        }
                    }
                    // Closes the loop from the last kept node back to the first, unless they
                    // coincide. Example: a square given as A,B,C,D,A yields A-B, B-C, C-D inside
                    // the loop and D-A here.
                    p0 = nPrev;
                    p1 = nFirst;
                    pDiff = p1 - p0;
                    if (pDiff.module() > ConstantValue.SmallValue)
                    {
                        refSeg = new CSegment(nPrev, nFirst, null, null);
                        listRef.Add(refSeg);
                    }
                }
                // ict moves to the start of the next polygon whether or not this one was closed.
                ict += arrIntTabSz[i];
            }

            for (i = 0; i < m_arrlSegmentArrLst.Count; i++)
            {
                listRef = (CSegmentList)m_arrlSegmentArrLst[i];
                ix = 0;
                CSegment pSegRef = (CSegment)listRef[0];
                nFirst = pSegRef.GetLeftNodeRef();
                CNode pSLRef0 = pSegRef.GetRightNodeRef();
                ix++;
                for (; ix < listRef.Count; ix++)
                {
                    pSegRef = (CSegment)listRef[ix];
                    CNode pSLRef = pSegRef.GetRightNodeRef();
                    p0 = pSegRef.GetLeftNodeRef();
                    p1 = pSegRef.GetRightNodeRef();
                    pDiff = p1 - p0;
                    if (pDiff.module() < ConstantValue.SmallValue) break;
                }
            }
        }

        /// <summary>
        /// Builds the segment for edge i of the triangle: 0 is node0 to node1, 1 is node1 to node2,
        /// 2 is node2 to node0. The triangle is stored as the upper side and its neighbour i as the
        /// lower side, which is how neighbour indexes map to edges across this class. Any i outside
        /// 0..2 gives null.
        /// </summary>
        public CSegment NewFace(int i, CTriangle refTriangToCheck)
        {
            CSegment aFace = new CSegment();
            switch (i)
            {
                case 0:
                    aFace.SetLeftNodeRef(refTriangToCheck.GetNodeRef0());
                    aFace.SetRightNodeRef(refTriangToCheck.GetNodeRef1());
                    if (refTriangToCheck != null)
                    {
                        aFace.SetUpperTriangRef(refTriangToCheck);
                        aFace.SetLowerTriangRef(refTriangToCheck.GetNgbTriangRef(0));
                    }
                    break;
                case 1:
                    aFace.SetLeftNodeRef(refTriangToCheck.GetNodeRef1());
                    aFace.SetRightNodeRef(refTriangToCheck.GetNodeRef2());
                    if (refTriangToCheck != null)
                    {
                        aFace.SetUpperTriangRef(refTriangToCheck);
                        aFace.SetLowerTriangRef(refTriangToCheck.GetNgbTriangRef(1));
                    }
                    break;
                case 2:
                    aFace.SetLeftNodeRef(refTriangToCheck.GetNodeRef2());
                    aFace.SetRightNodeRef(refTriangToCheck.GetNodeRef0());
                    if (refTriangToCheck != null)
                    {
                        aFace.SetUpperTriangRef(refTriangToCheck);
                        aFace.SetLowerTriangRef(refTriangToCheck.GetNgbTriangRef(2));
                    }
                    break;
                default:
                    return null;
            }
            return aFace;
        }

        /// <summary>
        /// Recursive cavity search for inserting refPntIn. A triangle whose circumcircle does not
        /// hold the point stays and the call returns false; otherwise the triangle is removed and
        /// true is returned. Edges between two removed triangles are dropped, while edges toward a
        /// triangle that stays, toward no neighbour, or toward a neighbour that is skipped are
        /// added to refInArrLstSegmRef, so the list ends up as the boundary of the hole around the
        /// point.
        /// </summary>
        public bool CheckNeighb(CTriangle refTriangToCheck, ArrayList refInArrLstSegmRef, CPoint2D refPntIn, CTriangle refInNgbTriang)
        {
            CTriangle refTriangNgbCurr;
            if (!refTriangToCheck.IsPntInsideTriangCirc(refPntIn))
            {
                return false;
            }

            CTriangle refTriangNgb;
            for (int i = 0; i < 3; i++)
            {
                // Skips the edge back to the triangle the recursion came from; that edge is
                // handled by the caller's frame.
                if (refInNgbTriang != null && refTriangToCheck.GetNgbTriangRef(i) == refInNgbTriang) continue;
                CSegment pSeg = NewFace(i, refTriangToCheck);
                refTriangNgb = refTriangToCheck.GetNgbTriangRef(i);
                bool bCond = false;
                // A neighbour whose IsPntOutsideTriang reports true is handled as if there were no
                // neighbour, so the search does not spread into it.
                if (refTriangNgb != null && refTriangNgb.IsPntOutsideTriang())
                {
                    refTriangNgb = null;
                }
                if (refTriangNgb != null)
                {
                    refTriangNgbCurr = refTriangNgb;
                    bCond = refTriangNgbCurr.IsPntVisibleInsideThisAndNgb(refTriangToCheck, refPntIn);
                }

                if (refTriangNgb != null && bCond != false)
                {
                    // The neighbour is searched only when IsPntVisibleInsideThisAndNgb allows it;
                    // if that neighbour stays, the shared edge borders the hole.
                    if (!CheckNeighb(refTriangNgb, refInArrLstSegmRef, refPntIn, refTriangToCheck))
                    {
                        refInArrLstSegmRef.Add(pSeg);
                        // The upper side is cleared because this triangle is about to be removed;
                        // the lower side still names the triangle that stays, which
                        // InsertPointIntoMesh uses as the new triangle's outer neighbour.
                        pSeg.SetUpperTriangRef(null);
                    }
                }
                else
                {
                    refInArrLstSegmRef.Add(pSeg);
                    pSeg.SetUpperTriangRef(null);
                }
            }

            refTriangNgbCurr = refTriangToCheck;
            // The triangle's neighbour links are invalidated before it leaves the list, after all
            // three edges have been read through them.
            refTriangNgbCurr.InvalidateNeighbTriang();
            RemoveTriangle(refTriangToCheck);

            return true;
        }

        /// <summary>
        /// Inserts one node into the mesh. First it walks from triangle 0 toward the point by
        /// repeatedly taking the neighbour that GetRefToNextNgbTriang names, stopping when it
        /// returns null. From that triangle CheckNeighb removes the cavity and returns its boundary
        /// edges, which are ordered into a loop and each joined to the new node as a new triangle.
        /// Returns the insert count, or -1 when CeckZeroSetTriangCrcCent reports true for a new
        /// triangle; by then the cavity is already removed and any earlier new triangles remain.
        /// </summary>
        public int InsertPointIntoMesh(CNode refNodeIn)
        {
            numMesh++;
            CTriangle refTriang;
            CTriangle refTriang2;
            CTriangle refTriangCurrent;
            CTriangle refTriangNext = null;

            CPoint2D refPntIn = new CPoint2D(refNodeIn);

            refTriangCurrent = GetTriangleRefAt(0);
            while (true)
            {
                refTriangNext = refTriangCurrent.GetRefToNextNgbTriang(refPntIn);

                if (refTriangNext == null)
                    break;
                refTriangCurrent = refTriangNext;
            }

            ArrayList pLst = new ArrayList();
            // The return value is not checked; pLst is expected to hold the hole boundary after
            // this call.
            CheckNeighb(refTriangCurrent, pLst, refPntIn, null);

            CTriangle refInsertedTriangFirst = null;

            CTriangle refInsertedTriangLast = null;
            // Sorts the boundary edges into a chain, working backward from the last one: each pass
            // finds the edge whose right node equals the current edge's left node and moves it
            // just before the current edge. Example: [A,B,C] with B ending where C starts: B is
            // removed and reinserted at index 1, then A, which ends where B starts, is moved to
            // index 0, giving A,B,C with each right node equal to the next left node. The loop
            // only advances when such an edge is found.
            int i1 = pLst.Count - 1;
            CSegment testSeg = (CSegment)pLst[i1];
            CSegment testSegNxt;
            do
            {
                for (int i2 = 0; i2 < pLst.Count; i2++)
                {
                    testSegNxt = (CSegment)pLst[i2];

                    if ((CPoint2D)testSeg.GetLeftNodeRef() == (CPoint2D)testSegNxt.GetRightNodeRef())
                    {
                        pLst.RemoveAt(i2);
                        pLst.Insert(--i1, testSegNxt);
                        testSeg = (CSegment)pLst[i1];
                        break;
                    }
                }
            } while (i1 > 0);

            refInsertedTriangFirst = null;
            refInsertedTriangLast = null;
            for (int i2 = 0; i2 < pLst.Count; i2++)
            {
                testSeg = (CSegment)pLst[i2];
                // The new triangle is left node, right node, inserted node, so its edge 0 is the
                // boundary edge and neighbour 0 is the triangle that stayed on the far side.
                refTriang2 = testSeg.GetLowperTriangRef();
                refTriang = new CTriangle();
                refTriang.SetNodeRef0(testSeg.GetLeftNodeRef());
                refTriang.SetNodeRef1(testSeg.GetRightNodeRef());
                refTriang.SetNodeRef2(refNodeIn);

                refTriang.SetNgbTriangRef0(refTriang2);
                // CeckZeroSetTriangCrcCent is called before the triangle enters the list; a true
                // result ends the insertion with -1.
                if (refTriang.CeckZeroSetTriangCrcCent())
                {
                    return -1;
                }
                refTriangCurrent = InsertTriangle(refTriang);

                // Lets the surviving outer triangle link back to the new triangle in place of the
                // removed one.
                if (refTriang2 != null)
                    refTriang2.SetNeighbourTriang(refTriangCurrent);

                if(refInsertedTriangFirst == null)
                {
                    refInsertedTriangFirst = refTriangCurrent;
                }

                // Consecutive new triangles share the edge from the inserted node to the shared
                // chain node: that is edge 2 of the current triangle and edge 1 of the previous
                // one, so the links are set in that pairing.
                if (refInsertedTriangLast != null)
                {
                    refTriangCurrent.SetNgbTriangRef2(refInsertedTriangLast);
                    refInsertedTriangLast.SetNgbTriangRef1(refTriangCurrent);
                }

                refInsertedTriangLast = refTriangCurrent;
            }
            // Links the last new triangle to the first, closing the fan around the inserted node.
            if (refInsertedTriangLast != null && refInsertedTriangFirst != null)
            {
                refInsertedTriangFirst.SetNgbTriangRef2(refInsertedTriangLast);
                refInsertedTriangLast.SetNgbTriangRef1(refInsertedTriangFirst);
            }

            pLst.Clear();

            return numMesh;
        }

        /// <summary>
        /// Finds the extent of every node gathered so far, enlarges it by two thirds on every side,
        /// and covers it with two triangles. Each boundary node is then inserted once, so the mesh
        /// is built only from polygon nodes plus the four corners.
        /// </summary>
        public void InitialiseTriangulation()
        {
            CNode nodeRef;
            CPoint2D p2dMin = null, p2dMax = null;
            CPoint2D p2d;
            CTriangle refTriang;
            CTriangle refTriang2;

            bool bFirstPnt = true;
            int i;
            for (i = 0; i < m_arrlBoundaryNodeRef.Count; i++)
            {
                p2d = (CPoint2D)m_arrlBoundaryNodeRef[i];
                if (bFirstPnt)
                {
                    p2dMin = new CPoint2D(p2d);
                    p2dMax = new CPoint2D(p2d);
                    bFirstPnt = false;
                }
                else
                {
                    if (p2d.X > p2dMax.X) p2dMax.X = p2d.X;
                    if (p2d.Y > p2dMax.Y) p2dMax.Y = p2d.Y;
                    if (p2d.X < p2dMin.X) p2dMin.X = p2d.X;
                    if (p2d.Y < p2dMin.Y) p2dMin.Y = p2d.Y;
                }
            }
            // The margin is the extent divided by 1.5 in each axis. Example: x from 0 to 3 gives a
            // margin of 2, so the box runs from -2 to 5.
            p2d = new CPoint2D((p2dMax - p2dMin) / 1.5);
            p2dMax += p2d;
            p2dMin -= p2d;

            m_rcBox = new RectangleF((float)p2dMin.X, (float)p2dMin.Y, (float)(p2dMax.X - p2dMin.X), (float)(p2dMax.Y - p2dMin.Y));

            // Corners go min-min, max-min, max-max, min-max, and the two triangles split the box
            // along the diagonal from corner 3 to corner 1.
            m_refNodeBound1 = new CNode(p2dMin, -1);
            m_refNodeBound2 = new CNode(p2dMax.X, p2dMin.Y, -2);
            m_refNodeBound3 = new CNode(p2dMax, -3);
            m_refNodeBound4 = new CNode(p2dMin.X, p2dMax.Y, -4);

            InsertBoundaryNodeRef(m_refNodeBound1);
            InsertBoundaryNodeRef(m_refNodeBound2);
            InsertBoundaryNodeRef(m_refNodeBound3);
            InsertBoundaryNodeRef(m_refNodeBound4);

            refTriang = new CTriangle();
            refTriang.SetNodeRef0(m_refNodeBound1);
            refTriang.SetNodeRef1(m_refNodeBound2);
            refTriang.SetNodeRef2(m_refNodeBound3);
            InsertTriangle(refTriang);

            refTriang2 = new CTriangle();
            refTriang2.SetNodeRef0(m_refNodeBound3);
            refTriang2.SetNodeRef1(m_refNodeBound4);
            refTriang2.SetNodeRef2(m_refNodeBound1);
            InsertTriangle(refTriang2);

            // That diagonal is edge 2 of both triangles (corner 3 to corner 1 in the first, corner
            // 1 to corner 3 in the second), so each names the other as neighbour 2.
            refTriang.SetNgbTriangRef2(refTriang2);
            refTriang2.SetNgbTriangRef2(refTriang);
            refTriang.CeckZeroSetTriangCrcCent();
            refTriang2.CeckZeroSetTriangCrcCent();

            int j;
            CSegmentList refSL;
            CSegment refSeg;

            Hashtable pMarked = new Hashtable();

            // Every node in a closed loop is the right end of some segment, so inserting right
            // nodes covers all of them; pMarked stops a node shared by several segments or
            // polygons from being inserted twice.
            for (i = 0; i < m_arrlSegmentArrLst.Count; i++)
            {
                refSL = (CSegmentList)m_arrlSegmentArrLst[i];
                for (j = 0; j < refSL.Count; j++)
                {
                    refSeg = (CSegment)refSL[j];
                    nodeRef = refSeg.GetRightNodeRef();
                    if (!pMarked.ContainsKey(nodeRef))
                    {
                        InsertPointIntoMesh(nodeRef);
                        pMarked.Add(nodeRef, 0);
                    }
                }
            }
        }

        /// <summary>
        /// Even-odd test of the point against all boundary loops: a horizontal ray from the point
        /// toward larger x is counted each time it crosses a segment, and an odd count means
        /// inside, returned as false. Example: a point in the middle of a square crosses only the
        /// right edge, count 1, so it is inside.
        /// </summary>
        public bool IsPntOutsideTriang(CPoint2D refPntIn)
        {
            CSegmentList refSL;
            CSegment refSeg;
            CPoint2D pLeft, pRight;
            double x;

            int i, j, iCntLeft = 0;

            for (j = 0; j < m_arrlSegmentArrLst.Count; j++)
            {
                refSL = (CSegmentList)m_arrlSegmentArrLst[j];
                for (i = 0; i < refSL.Count; i++)
                {
                    refSeg = (CSegment)refSL[i];
                    pLeft = refSeg.GetLeftNodeRef();
                    pRight = refSeg.GetRightNodeRef();
                    // One end strictly above and the other at or below the point's y makes the
                    // test half-open, so a ray through a shared vertex counts one of its two
                    // segments, not both; horizontal segments never pass.
                    if ((pLeft.Y > refPntIn.Y && pRight.Y <= refPntIn.Y) ||
                        (pRight.Y > refPntIn.Y && pLeft.Y <= refPntIn.Y))
                    {
                        // x is where the segment meets the horizontal line through the point, by
                        // linear interpolation between its ends.
                        x = (pRight.X - pLeft.X) * (refPntIn.Y - pLeft.Y) / (pRight.Y - pLeft.Y) + pLeft.X;
                        if (x > refPntIn.X)
                            iCntLeft++;
                    }
                }
            }
            if (iCntLeft % 2 == 1)
                return false;
            return true;
        }

        /// <summary>
        /// Applies the same even-odd crossing count as IsPntOutsideTriang to each triangle's center
        /// point and stores the result as the triangle's outside flag. Triangles are indexed by
        /// center y so that each segment only needs to test triangles whose center y lies within
        /// its own y range.
        /// </summary>
        public void FlagOuterTriangles()
        {
            CSegmentList refSL;
            CSegment refSeg;
            CTriangle refTriang;

            CPoint2D pLeft, pRight, pntTriCenter;

            double x, ylower, yupper;
            int i, j;
            SortedMultiMap<double, CTriangle> sortedTrian = new SortedMultiMap<double, CTriangle>();
            
            // The crossing counter of every triangle is reset to 0 before counting, so repeated
            // calls do not add up.
            for (i = 0; i < GetNumberTrinagles(); i++)
            {
                refTriang = GetTriangleRefAt(i);
                pntTriCenter = refTriang.GetTriangCenterPnt();
                refTriang.SetTriangCross(0);
                sortedTrian.Add(pntTriCenter.Y, refTriang);
            }

            IList<CTriangle> valueList;
            for (i = 0; i < m_arrlSegmentArrLst.Count; i++)
            {
                refSL = (CSegmentList)m_arrlSegmentArrLst[i];
                for (j = 0; j < refSL.Count; j++)
                {
                    refSeg = (CSegment)refSL[j];
                    pLeft = refSeg.GetLeftNodeRef();
                    pRight = refSeg.GetRightNodeRef();

                    if (pLeft.Y > pRight.Y)
                    {
                        ylower = pRight.Y;
                        yupper = pLeft.Y;
                    }
                    else
                    {
                        ylower = pLeft.Y;
                        yupper = pRight.Y;
                    }
                    bool bFire = false;
                    bool bMet = false;
                    // bFire is set at the first key within the segment's y range, and the first
                    // key after that range sets bMet and ends the scan; this early stop relies on
                    // the map enumerating keys in ascending order.
                    foreach (var valueSet in sortedTrian)
                    {
                        if (valueSet.Key >= ylower && valueSet.Key <= yupper)
                        {
                            valueList = sortedTrian[valueSet.Key];
                            foreach (CTriangle triang in valueList)
                            {
                                if (bFire == false )
                                    bFire = true;
                                pntTriCenter = triang.GetTriangCenterPnt();

                                if ((pLeft.Y > pntTriCenter.Y && pRight.Y <= pntTriCenter.Y) ||
                                    (pRight.Y > pntTriCenter.Y && pLeft.Y <= pntTriCenter.Y))
                                {

                                    // A crossing is counted only when the segment passes strictly
                                    // to the right of the center, matching the ray toward larger
                                    // x.
                                    x = (pRight.X - pLeft.X) * (pntTriCenter.Y - pLeft.Y) / (pRight.Y - pLeft.Y) +
                                        pLeft.X;

                                    if (x > pntTriCenter.X)
                                        triang.SetTriangCross(triang.GetTriangCross() + 1);
                                }
                            }
                            continue;
                        }
                        else if (bFire == true )
                        {
                            bMet = true;
                        }
                        if (bMet == true)
                            break;
                    }
                }
            }

            for (i = 0; i < GetNumberTrinagles(); i++)
            {
                refTriang = GetTriangleRefAt(i);
                // Odd crossing count means the center is inside the polygons, so the triangle is
                // kept; even, including zero, marks it outside.
                if (refTriang.GetTriangCross() % 2 == 1)   
                    refTriang.SetTriangOutside(false);
                else
                 refTriang.SetTriangOutside(true);
                 
            }
        }

        /// <summary>
        /// Removes each triangle whose outside flag is set, then takes the four box corners out of
        /// the node list and clears their fields.
        /// </summary>
        public void RemoveOuterTriangles()
        {
            CTriangle refTriang;
            CTriangle refTriangToUnmark = null;

            int j = 0;
            for (int i = 0; i < GetNumberTrinagles(); i++)
            {
                refTriang = GetTriangleRefAt(i);
                // Removal is delayed by one step: the triangle flagged in the previous pass is
                // removed after the current one has been fetched. That removal shifts the current
                // triangle down one place, and i-- makes the next pass look at the following one.
                // Example: with [T0,T1,T2] and T0 flagged, pass 1 fetches T1, removes T0, and i
                // becomes 0, so pass 2 fetches T2 at index 1.
                if (refTriangToUnmark != null)
                {
                    refTriangToUnmark.InvalidateNeighbTriang();
                    RemoveTriangle(refTriangToUnmark);
                    i--;
                    refTriangToUnmark = null;
                }
                if (refTriang.IsPntOutsideTriang())
                {
                    refTriangToUnmark = refTriang;
                }
                j++;
            }

            // The last flagged triangle has no following pass, so it is removed here.
            if (refTriangToUnmark != null)
            {
                refTriangToUnmark.InvalidateNeighbTriang();
                RemoveTriangle(refTriangToUnmark);
                refTriangToUnmark = null;
            }

            // remove bounding nodes
            m_arrlBoundaryNodeRef.Remove(m_refNodeBound1);
            m_arrlBoundaryNodeRef.Remove(m_refNodeBound2);
            m_arrlBoundaryNodeRef.Remove(m_refNodeBound3);
            m_arrlBoundaryNodeRef.Remove(m_refNodeBound4);

            // Clearing the fields leaves the grid with no box corners until
            // InitialiseTriangulation runs again.
            m_refNodeBound1 = null;
            m_refNodeBound2 = null;
            m_refNodeBound3 = null;
            m_refNodeBound4 = null;
        }

        /// <summary>
        /// Tests whether flipping the shared edge of two triangles is acceptable by running
        /// SwapTriangles with bgo false on new CTriangle objects built from the inputs, so that
        /// neighbours' references are not changed. The flip is accepted only when both results pass
        /// IstTriangNotEmpty and neither has a negative GetTriangArea.
        /// </summary>
        public bool CheckSwapTriangles(CTriangle refTriangIn1, CTriangle refTriangIn2)
        {
            bool bResult = false;
            CTriangle triang1 = new CTriangle(refTriangIn1);
            CTriangle triang2 = new CTriangle(refTriangIn2);
            SwapTriangles(triang1, triang2, false);
            if (triang1.IstTriangNotEmpty() && triang2.IstTriangNotEmpty())
            {
                if (triang1.GetTriangArea() >= 0 && triang2.GetTriangArea() >= 0)
                    bResult = true;
            }
            if (bResult == false)
                return false;

            return true;
        }

        /// <summary>
        /// Flips the edge shared by two triangles. The branches find which edge of refTriangIn2
        /// runs opposite to an edge of refTriangIn1 and rename the corners so that n0 and n2 are
        /// the shared edge, n1 is the corner of refTriangIn2 off that edge and n3 is the corner of
        /// refTriangIn1 off it. Afterwards the triangles are (n1,n3,n0) and (n3,n1,n2), sharing the
        /// new edge n1-n3 as edge 0. With no shared edge nothing changes.
        /// </summary>
        public void SwapTriangles(CTriangle refTriangIn1, CTriangle refTriangIn2, bool bgo)
        {
            CNode n0 = null;
            CNode n1 = null;
            CNode n2 = null;
            CNode n3 = null;

            CTriangle ngb0Triang2 = null;
            CTriangle ngb2Triang2 = null;
            CTriangle ngb0Triang1 = null;

            CTriangle ngb2Triang1 = null;
            CTriangle ngb0Center2 = null;
            CTriangle ngb0Center1 = null;

            // Nine branches cover each of the three edges of refTriangIn1 against each of the
            // three edges of refTriangIn2. Example: here refTriangIn2's edge 0 runs from
            // refTriangIn1's node1 to its node0, so n0=refTriangIn1.node0, n2=refTriangIn1.node1
            // and n3=refTriangIn1.node2.
            if ((CPoint2D)refTriangIn2.GetNodeRef1() == (CPoint2D)refTriangIn1.GetNodeRef0() &&
                (CPoint2D)refTriangIn2.GetNodeRef0() == (CPoint2D)refTriangIn1.GetNodeRef1())
            {
                n0 = refTriangIn2.GetNodeRef1();
                n1 = refTriangIn2.GetNodeRef2();
                n2 = refTriangIn2.GetNodeRef0();
                n3 = refTriangIn1.GetNodeRef2();

                // ngb0Center1/2 are each triangle's neighbour across the shared edge, ngb0Triang2
                // is refTriangIn2's neighbour across n0-n1 (it moves to refTriangIn1), and
                // ngb0Triang1 is refTriangIn1's neighbour across n2-n3 (it moves to refTriangIn2);
                // the ngb2 values stay with their triangles.
                ngb0Triang2 = refTriangIn2.GetNgbTriangRef1();
                ngb2Triang2 = refTriangIn2.GetNgbTriangRef2();
                ngb0Triang1 = refTriangIn1.GetNgbTriangRef1();
                ngb2Triang1 = refTriangIn1.GetNgbTriangRef2();
                ngb0Center2 = refTriangIn2.GetNgbTriangRef0();
                ngb0Center1 = refTriangIn1.GetNgbTriangRef0();

            }
            else if ((CPoint2D)refTriangIn2.GetNodeRef0() == (CPoint2D)refTriangIn1.GetNodeRef0() &&
                     (CPoint2D)refTriangIn2.GetNodeRef2() == (CPoint2D)refTriangIn1.GetNodeRef1())
            {
                n0 = refTriangIn2.GetNodeRef0();
                n1 = refTriangIn2.GetNodeRef1();
                n2 = refTriangIn2.GetNodeRef2();
                n3 = refTriangIn1.GetNodeRef2();


                ngb0Triang2 = refTriangIn2.GetNgbTriangRef0();
                ngb2Triang2 = refTriangIn2.GetNgbTriangRef1();
                ngb0Triang1 = refTriangIn1.GetNgbTriangRef1();
                ngb2Triang1 = refTriangIn1.GetNgbTriangRef2();
                ngb0Center2 = refTriangIn2.GetNgbTriangRef2();
                ngb0Center1 = refTriangIn1.GetNgbTriangRef0();
            }
            else if ((CPoint2D)refTriangIn2.GetNodeRef2() == (CPoint2D)refTriangIn1.GetNodeRef0() &&
                     (CPoint2D)refTriangIn2.GetNodeRef1() == (CPoint2D)refTriangIn1.GetNodeRef1())
            {
                n0 = refTriangIn2.GetNodeRef2();
                n1 = refTriangIn2.GetNodeRef0();
                n2 = refTriangIn2.GetNodeRef1();
                n3 = refTriangIn1.GetNodeRef2();

                ngb0Triang2 = refTriangIn2.GetNgbTriangRef2();
                ngb2Triang2 = refTriangIn2.GetNgbTriangRef0();
                ngb0Triang1 = refTriangIn1.GetNgbTriangRef1();
                ngb2Triang1 = refTriangIn1.GetNgbTriangRef2();
                ngb0Center2 = refTriangIn2.GetNgbTriangRef1();
                ngb0Center1 = refTriangIn1.GetNgbTriangRef0();
            }
            else if ((CPoint2D)refTriangIn2.GetNodeRef1() == (CPoint2D)refTriangIn1.GetNodeRef2() &&
                     (CPoint2D)refTriangIn2.GetNodeRef0() == (CPoint2D)refTriangIn1.GetNodeRef0())
            {
                n0 = refTriangIn2.GetNodeRef1();
                n1 = refTriangIn2.GetNodeRef2();
                n2 = refTriangIn2.GetNodeRef0();
                n3 = refTriangIn1.GetNodeRef1();

                ngb0Triang2 = refTriangIn2.GetNgbTriangRef1();
                ngb2Triang2 = refTriangIn2.GetNgbTriangRef2();
                ngb0Triang1 = refTriangIn1.GetNgbTriangRef0();
                ngb2Triang1 = refTriangIn1.GetNgbTriangRef1();
                ngb0Center2 = refTriangIn2.GetNgbTriangRef0();
                ngb0Center1 = refTriangIn1.GetNgbTriangRef2();
            }
            else if ((CPoint2D)refTriangIn2.GetNodeRef0() == (CPoint2D)refTriangIn1.GetNodeRef2() &&
                     (CPoint2D)refTriangIn2.GetNodeRef2() == (CPoint2D)refTriangIn1.GetNodeRef0())
            {
                n0 = refTriangIn2.GetNodeRef0();
                n1 = refTriangIn2.GetNodeRef1();
                n2 = refTriangIn2.GetNodeRef2();
                n3 = refTriangIn1.GetNodeRef1();

                ngb0Triang2 = refTriangIn2.GetNgbTriangRef0();
                ngb2Triang2 = refTriangIn2.GetNgbTriangRef1();
                ngb0Triang1 = refTriangIn1.GetNgbTriangRef0();
                ngb2Triang1 = refTriangIn1.GetNgbTriangRef1();
                ngb0Center2 = refTriangIn2.GetNgbTriangRef2();
                ngb0Center1 = refTriangIn1.GetNgbTriangRef2();
            }
            else if ((CPoint2D)refTriangIn2.GetNodeRef2() == (CPoint2D)refTriangIn1.GetNodeRef2() &&
                     (CPoint2D)refTriangIn2.GetNodeRef1() == (CPoint2D)refTriangIn1.GetNodeRef0())
            {
                n0 = refTriangIn2.GetNodeRef2();
                n1 = refTriangIn2.GetNodeRef0();
                n2 = refTriangIn2.GetNodeRef1();
                n3 = refTriangIn1.GetNodeRef1();

                ngb0Triang2 = refTriangIn2.GetNgbTriangRef2();
                ngb2Triang2 = refTriangIn2.GetNgbTriangRef0();
                ngb0Triang1 = refTriangIn1.GetNgbTriangRef0();
                ngb2Triang1 = refTriangIn1.GetNgbTriangRef1();
                ngb0Center2 = refTriangIn2.GetNgbTriangRef1();
                ngb0Center1 = refTriangIn1.GetNgbTriangRef2();
            }
            else if ((CPoint2D)refTriangIn2.GetNodeRef1() == (CPoint2D)refTriangIn1.GetNodeRef1() &&
                     (CPoint2D)refTriangIn2.GetNodeRef0() == (CPoint2D)refTriangIn1.GetNodeRef2())
            {
                n0 = refTriangIn2.GetNodeRef1();
                n1 = refTriangIn2.GetNodeRef2();
                n2 = refTriangIn2.GetNodeRef0();
                n3 = refTriangIn1.GetNodeRef0();

                ngb0Triang2 = refTriangIn2.GetNgbTriangRef1();
                ngb2Triang2 = refTriangIn2.GetNgbTriangRef2();
                ngb0Triang1 = refTriangIn1.GetNgbTriangRef2();
                ngb2Triang1 = refTriangIn1.GetNgbTriangRef0();
                ngb0Center2 = refTriangIn2.GetNgbTriangRef0();
                ngb0Center1 = refTriangIn1.GetNgbTriangRef1();

            }
            else if ((CPoint2D)refTriangIn2.GetNodeRef0() == (CPoint2D)refTriangIn1.GetNodeRef1() &&
                     (CPoint2D)refTriangIn2.GetNodeRef2() == (CPoint2D)refTriangIn1.GetNodeRef2())
            {
                n0 = refTriangIn2.GetNodeRef0();
                n1 = refTriangIn2.GetNodeRef1();
                n2 = refTriangIn2.GetNodeRef2();
                n3 = refTriangIn1.GetNodeRef0();

                ngb0Triang2 = refTriangIn2.GetNgbTriangRef0();
                ngb2Triang2 = refTriangIn2.GetNgbTriangRef1();
                ngb0Triang1 = refTriangIn1.GetNgbTriangRef2();
                ngb2Triang1 = refTriangIn1.GetNgbTriangRef0();
                ngb0Center2 = refTriangIn2.GetNgbTriangRef2();
                ngb0Center1 = refTriangIn1.GetNgbTriangRef1();
            }
            else if ((CPoint2D)refTriangIn2.GetNodeRef2() == (CPoint2D)refTriangIn1.GetNodeRef1() && 
                     (CPoint2D)refTriangIn2.GetNodeRef1() == (CPoint2D)refTriangIn1.GetNodeRef2())
            {
                n0 = refTriangIn2.GetNodeRef2();
                n1 = refTriangIn2.GetNodeRef0();
                n2 = refTriangIn2.GetNodeRef1();
                n3 = refTriangIn1.GetNodeRef0();

                ngb0Triang2 = refTriangIn2.GetNgbTriangRef2();
                ngb2Triang2 = refTriangIn2.GetNgbTriangRef0();
                ngb0Triang1 = refTriangIn1.GetNgbTriangRef2();
                ngb2Triang1 = refTriangIn1.GetNgbTriangRef0();
                ngb0Center2 = refTriangIn2.GetNgbTriangRef1();
                ngb0Center1 = refTriangIn1.GetNgbTriangRef1();
            }
            else
            {
                return;
            }

            // 1 ctriangle       
            refTriangIn1.SetNodeRef0(n1);
            refTriangIn1.SetNodeRef1(n3);
            refTriangIn1.SetNodeRef2(n0);

            // New edge 0 is the flipped diagonal, edge 1 (n3 to n0) keeps refTriangIn1's old
            // neighbour, and edge 2 (n0 to n1) takes the neighbour that came from refTriangIn2.
            refTriangIn1.SetNgbTriangRef0(ngb0Center1);
            refTriangIn1.SetNgbTriangRef1(ngb2Triang1);
            refTriangIn1.SetNgbTriangRef2(ngb0Triang2);


            // 2 ctriangle 
            refTriangIn2.SetNodeRef0(n3);
            refTriangIn2.SetNodeRef1(n1);
            refTriangIn2.SetNodeRef2(n2);

            // Mirror of the settings above: edge 1 (n1 to n2) keeps refTriangIn2's own neighbour
            // and edge 2 (n2 to n3) takes the neighbour that came from refTriangIn1.
            refTriangIn2.SetNgbTriangRef0(ngb0Center2);
            refTriangIn2.SetNgbTriangRef1(ngb2Triang2);
            refTriangIn2.SetNgbTriangRef2(ngb0Triang1);

            // change pointers in neighbours
            if (bgo)
            {
                // The two outer neighbours that changed sides still point at their old triangle.
                // ngb0Center1 is refTriangIn1's neighbour across the old shared edge, so a match
                // on it is redirected to ngb0Center2, and the reverse is done for ngb0Triang1.
                if (ngb0Triang2 != null)
                {
                    if (ngb0Triang2.GetNgbTriangRef0() == ngb0Center1)
                        ngb0Triang2.SetNgbTriangRef0(ngb0Center2);
                    else if (ngb0Triang2.GetNgbTriangRef1() == ngb0Center1)
                        ngb0Triang2.SetNgbTriangRef1(ngb0Center2);
                    else if (ngb0Triang2.GetNgbTriangRef2() == ngb0Center1)
                        ngb0Triang2.SetNgbTriangRef2(ngb0Center2);
                    else
                    {
                        // If none of ngb0Triang2's three references matches, the method returns
                        // here and ngb0Triang1 is not updated.
                        return;
                    }
                }
                if (ngb0Triang1 != null)
                {
                    if (ngb0Triang1.GetNgbTriangRef0() == ngb0Center2)
                    {
                        ngb0Triang1.SetNgbTriangRef0(ngb0Center1);
                        // Only the first matching reference is replaced.
                        return;
                    }
                    if (ngb0Triang1.GetNgbTriangRef1() == ngb0Center2)
                    {
                        ngb0Triang1.SetNgbTriangRef1(ngb0Center1);
                        return;
                    }
                    if (ngb0Triang1.GetNgbTriangRef2() == ngb0Center2)
                        ngb0Triang1.SetNgbTriangRef2(ngb0Center1);
                }
            }
        }

        /// <summary>
        /// Makes the polygon segments appear as triangle edges by flipping the edges that cross
        /// them. A node-to-triangles map finds whether a segment already has a triangle holding
        /// both its ends. If not, the code walks along the segment through crossed triangle pairs
        /// and flips acceptable pairs, stepping back along a stack of visited triangles after each
        /// flip, until no crossed pair is found. A return inside the loop ends the work for all
        /// remaining segments.
        /// </summary>
        public void CheckBoundaryIntegrity()
        {
            int i;
            int j;
            CSegmentList refSL;
            CSegment refSeg;
            CPoint2D p1, p2;
            CTriangle refTriang = null;
            CTriangle refTriangUp = null;
            CTriangle refTriangLo;
            bool bCntrTriangSeg;
            bool bCondFire;
            int ii, jj;
            ArrayList pCqCtri = new ArrayList();
            MultiMap<CNode, CTriangle> pCtriHash = new MultiMap<CNode, CTriangle>();
            IList<CTriangle> lstTr1;
            IList<CTriangle> lstTr2;
            int szz = 0;

            for (j = 0; j < m_arrlSegmentArrLst.Count; j++)
            {
                refSL = (CSegmentList)m_arrlSegmentArrLst[j];
                szz += refSL.Count;
            }

            // Each triangle is listed under each of its three nodes, so the triangles around a
            // node can be found without scanning the whole mesh.
            for (j = 0; j < GetNumberTrinagles(); j++)
            {
                refTriang = GetTriangleRefAt(j);
                for (jj = 0; jj < 3; jj++)
                {
                    pCtriHash.Add(refTriang.GetNodeRef(jj), refTriang);
                }
            }
         
            
            int iOuterSurfaceEdges = 0;
            int iOuterSurfaceIntersected = 0;
            for (ii = 0; ii < m_arrlSegmentArrLst.Count; ii++)
            {
                refSL = (CSegmentList)m_arrlSegmentArrLst[ii];
                for (jj = 0; jj < refSL.Count; jj++)
                {
                    refSeg = (CSegment)refSL[jj];
                    iOuterSurfaceEdges++;
                    lstTr1 = pCtriHash[refSeg.GetLeftNodeRef()];
                    lstTr2 = pCtriHash[refSeg.GetRightNodeRef()];

                    bCntrTriangSeg = false;
                    // A triangle that appears under both ends of the segment contains the segment
                    // as an edge, so that segment needs no flips.
                    foreach (CTriangle ctr1 in lstTr1)
                    {
                        // pCqCtri collects the triangles around the left node that were checked;
                        // when no triangle holds both ends it holds all of them and supplies the
                        // starting triangle for the walk.
                        pCqCtri.Insert(0, ctr1);
                        foreach (CTriangle ctr2 in lstTr2)
                        {
                            if (ctr1 == ctr2)
                            {
                                bCntrTriangSeg = true;
                                break;
                            }
                        }
                        if (bCntrTriangSeg) break;
                    }
                    if (bCntrTriangSeg)
                    {
                        pCqCtri.Clear();
                        continue;
                    }

                    iOuterSurfaceIntersected++;
                    p1 = refSeg.GetLeftNodeRef();
                    p2 = refSeg.GetRightNodeRef();

                    bCondFire = false;
                    // The walk starts at the first triangle around the left node for which
                    // GetRefToNextNgbTriang names a neighbour along the segment; refTriangUp is
                    // that neighbour.
                    for (i = 0; i < pCqCtri.Count; i++)
                    {
                        refTriang = (CTriangle)pCqCtri[i];
                        if ((refTriangUp = refTriang.GetRefToNextNgbTriang(refSeg, null)) != null)
                        {
                            bCondFire = true;
                            break;
                        }
                    }
                    // With no such triangle, the method returns and any later segments are not
                    // processed.
                    if (!bCondFire)
                        return;
                    CTriangle ref1 = null, ref2 = null;
                    Stack cstack = new Stack();
                    int iAvoidLoop = 0;
                    do
                    {
                        iAvoidLoop++;
                        while (true)
                        {
                            // The walk moves forward along the segment until it finds a pair that
                            // CheckSwapTriangles accepts and that differs from the pair flipped
                            // last time, pushing each triangle it leaves onto cstack.
                            if (CheckSwapTriangles(refTriang, refTriangUp) &&
                                (refTriang != ref1 || refTriangUp != ref2))
                            {
                                break;
                            }
                            cstack.Push(refTriang);
                            CTriangle refTriangNext = refTriangUp.GetRefToNextNgbTriang(refSeg, refTriang);
                            refTriang = refTriangUp;
                            refTriangUp = refTriangNext;
                        }
                        // Remembers the pair about to be flipped, so the next search does not stop
                        // on that same pair.
                        ref1 = refTriang;
                        ref2 = refTriangUp;

                        // remove to correct hash
                        int iSeg;
                        for (iSeg = 0; iSeg < 3; iSeg++)
                        {
                            CNode n = refTriang.GetNodeRef(iSeg);
                            lstTr1 = pCtriHash[n];
                            foreach (CTriangle ctr in lstTr1)
                            {
                                if (ctr == refTriang)
                                {
                                    if (lstTr1.Count > 1)
                                        lstTr1.RemoveAt(lstTr1.IndexOf(ctr));
                                    else
                                        pCtriHash.Remove(n);
                                    // Once one match is removed the foreach stops, so the list is
                                    // not enumerated further after it changed; a triangle that is
                                    // the only one under a node removes the whole key.
                                    break;
                                }
                            }
                            n = refTriangUp.GetNodeRef(iSeg);
                            lstTr1 = pCtriHash[n];
                            foreach (CTriangle ctr in lstTr1)
                            {
                                if (ctr == refTriangUp)
                                {
                                    if (lstTr1.Count > 1)
                                        lstTr1.RemoveAt(lstTr1.IndexOf(ctr));
                                    else
                                        pCtriHash.Remove(n);
                                    break;
                                }
                            }
                        }

                        // The map entries were taken out above because the flip changes the nodes
                        // of both triangles; if the check now fails, the method returns before
                        // re-adding them.
                        if (!CheckSwapTriangles(refTriang, refTriangUp))
                        {
                            return;
                        }
                        // bgo true also redirects the outer neighbours, so the mesh stays linked
                        // after the flip.
                        SwapTriangles(refTriang, refTriangUp, true);

                        // re-add CTriangle in hash
                        for (iSeg = 0; iSeg < 3; iSeg++)
                        {
                            pCtriHash.Add(refTriang.GetNodeRef(iSeg), refTriang);
                            pCtriHash.Add(refTriangUp.GetNodeRef(iSeg), refTriangUp);
                        }


                        // After a flip the walk steps back to the last triangle left behind and
                        // recomputes which neighbour the segment now leads into, because the flip
                        // changed the triangles ahead of it.
                        if (cstack.Count > 0)
                        {
                            refTriang = (CTriangle)cstack.Peek();
                            cstack.Pop();
                            if (cstack.Count > 0)
                                refTriangUp = refTriang.GetRefToNextNgbTriang(refSeg, (CTriangle)cstack.Peek());
                            else
                                refTriangUp = refTriang.GetRefToNextNgbTriang(refSeg, null);
                        }
                        else
                        {
                            // With an empty stack, the next pair starts from whichever of the two
                            // flipped triangles still has a neighbour along the segment; the
                            // second check wins when both do.
                            CTriangle rf1 = null;
                            CTriangle rf2 = null;
                            {
                                if ((refTriangLo = refTriang.GetRefToNextNgbTriang(refSeg, null)) != null)
                                {
                                    rf1 = refTriang;
                                    rf2 = refTriangLo;
                                }
                                if ((refTriangLo = refTriangUp.GetRefToNextNgbTriang(refSeg, null)) != null)
                                {
                                    rf1 = refTriangUp;
                                    rf2 = refTriangLo;
                                }
                            }
                            refTriang = rf1;
                            refTriangUp = rf2;
                        }
                        // No crossed pair remains, so this segment is finished.
                        if (refTriang == null)
                            break;
                    }
                    while (refTriangUp != null);
                    pCqCtri.Clear();
                }
            }
        }
    }
}
