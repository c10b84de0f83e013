using System;
using System.Collections;

namespace AreaCalculator
{
    /// <summary>
    /// One closed outline filled from the caller's coordinates. Triangulate meshes it through
    /// CGrid and sums the triangles' areas: on the sphere for lon/lat degrees, on the plane for
    /// national-grid metres.
    /// </summary>
    internal class CPolygon
    {
        private ArrayList m_arrlPoints;
        private bool m_bLonLat;
        private bool m_bInit;
        private bool m_bTriang;
        private CGrid m_grid;

        public CPolygon()
        {
            this.m_arrlPoints = new ArrayList();
            this.Clear(false);
        }

        /// <summary>
        /// Drops the triangulation; the points stay only when bKeepPoints is true.
        /// </summary>
        public void Clear(bool bKeepPoints)
        {
            this.m_grid = null;
            this.m_bTriang = false;
            if (bKeepPoints)
                return;
            this.m_arrlPoints.Clear();
            this.m_bInit = false;
        }

        public bool IsInit()
        {
            return this.m_bInit;
        }

        public bool IsTriang()
        {
            return this.m_bTriang;
        }

        /// <summary>
        /// Takes an array of Coordinate (X = longitude, Y = latitude when bLonLat). The outline is
        /// closed here by repeating the first point, as CGrid takes closed outlines only. Returns
        /// false and sets Ex when the array holds fewer than three distinct points.
        /// </summary>
        public bool InitFromArrCoordinates(Array arrCoordinates, bool bLonLat, ref Exception Ex)
        {
            this.Clear(false);
            this.m_bLonLat = bLonLat;
            ArrayList arrlDistinct = new ArrayList();
            try
            {
                foreach (Coordinate crd in arrCoordinates)
                {
                    CPoint2D pnt = new CPoint2D(crd.X, crd.Y);
                    this.m_arrlPoints.Add(pnt);
                    bool bSeen = false;
                    foreach (CPoint2D pntDistinct in arrlDistinct)
                    {
                        if (CPoint2D.SamePoints(pnt, pntDistinct))
                        {
                            bSeen = true;
                            break;
                        }
                    }
                    if (!bSeen)
                        arrlDistinct.Add(pnt);
                }
            }
            catch (Exception ex)
            {
                this.m_arrlPoints.Clear();
                Ex = new CGeoException("Can not read input array", ex);
                return false;
            }
            if (arrlDistinct.Count < 3)
            {
                this.m_arrlPoints.Clear();
                Ex = new CGeoException("Polygon needs at least three distinct points");
                return false;
            }
            CPoint2D pntFirst = (CPoint2D)this.m_arrlPoints[0];
            if (!CPoint2D.SamePoints(pntFirst, (CPoint2D)this.m_arrlPoints[this.m_arrlPoints.Count - 1]))
                this.m_arrlPoints.Add(new CPoint2D(pntFirst));
            this.m_bInit = true;
            return true;
        }

        /// <summary>
        /// Returns false when CGrid fails or leaves no triangle inside the outline.
        /// </summary>
        public bool Triangulate(ref double area)
        {
            area = 0.0;
            if (!this.m_bInit)
                return false;
            this.m_grid = new CGrid();
            this.m_grid.InitFromPolyPoly(this.m_arrlPoints, new int[] { this.m_arrlPoints.Count });
            if (!this.m_grid.GenerateTriangulation() || this.m_grid.GetNumberTrinagles() == 0)
                return false;
            for (int i = 0; i < this.m_grid.GetNumberTrinagles(); i++)
            {
                CTriangle refTriang = this.m_grid.GetTriangleRefAt(i);
                area += this.m_bLonLat ? refTriang.CalcAreaSphere() : refTriang.CalcAreaPlane();
            }
            this.m_bTriang = true;
            return true;
        }
    }
}
