/*
 * An edge between two nodes that also records the triangle on each side. It holds plain references
 * and owns nothing, and every field may be null, as the default constructor leaves them.
 */
namespace AreaCalculator
{
  internal class CSegment
  {
    private CNode m_rNodeLeft;
    private CNode m_rNodeRight;
    private CTriangle m_rTriangUpper;
    private CTriangle m_rTriangLower;

    public CSegment()
    {
      this.m_rNodeLeft = this.m_rNodeRight = null;
      this.m_rTriangUpper = this.m_rTriangLower = null;
    }

    /// <summary>
    /// Copies the four references rather than the nodes or triangles, so both segments share the
    /// same objects.
    /// </summary>
    public CSegment(CSegment rSeg)
    {
      this.m_rNodeLeft = rSeg.m_rNodeLeft;
      this.m_rNodeRight = rSeg.m_rNodeRight;
      this.m_rTriangUpper = rSeg.m_rTriangUpper;
      this.m_rTriangLower = rSeg.m_rTriangLower;
    }

    /// <summary>
    /// The first node becomes the left node and the first triangle the upper one; this constructor
    /// imposes no coordinate-based ordering.
    /// </summary>
    public CSegment(CNode refiNode1, CNode refiNode2, CTriangle refTriang1, CTriangle refTriang2)
    {
      this.m_rNodeLeft = refiNode1;
      this.m_rNodeRight = refiNode2;
      this.m_rTriangUpper = refTriang1;
      this.m_rTriangLower = refTriang2;
    }

    public CNode GetLeftNodeRef()
    {
      return this.m_rNodeLeft;
    }

    public CNode GetRightNodeRef()
    {
      return this.m_rNodeRight;
    }

    public void SetLeftNodeRef(CNode rNode)
    {
      this.m_rNodeLeft = rNode;
    }

    public void SetRightNodeRef(CNode rNode)
    {
      this.m_rNodeRight = rNode;
    }

    public CTriangle GetUpperTriangRef()
    {
      return this.m_rTriangUpper;
    }

    public CTriangle GetLowperTriangRef()
    {
      return this.m_rTriangLower;
    }

    public void SetUpperTriangRef(CTriangle rTriang)
    {
      this.m_rTriangUpper = rTriang;
    }

    public void SetLowerTriangRef(CTriangle rTriang)
    {
      this.m_rTriangLower = rTriang;
    }
  }
}
