// Stand-in for the mesh of Managed DirectX (Microsoft.DirectX.Direct3D: BaseMesh, Mesh, MeshFlags,
// VertexElement and the vertex declaration enums, VertexFormats, LockFlags). The vertex and index
// buffers are real byte buffers laid out as the declaration says; locking copies them into an array
// of the caller's struct and unlocking writes the array back. Adjacency and vertex normals are
// computed from the buffers. DrawSubset draws nothing (no renderer is rebuilt).
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace Microsoft.DirectX.Direct3D
{
    [Flags]
    public enum MeshFlags
    {
        Use32Bit = 0x1,
        Managed = 0x220,
    }

    [Flags]
    public enum VertexFormats
    {
        Position = 0x2,
        Normal = 0x10,
        Texture1 = 0x100,
    }

    /// <summary>
    /// Only None exists in this stub, while the Managed DirectX enum also has members such as
    /// ReadOnly, Discard and NoOverwrite.
    /// </summary>
    public enum LockFlags { None = 0 }

    public enum DeclarationType { Float2 = 1, Float3 = 2, Unused = 17 }

    public enum DeclarationMethod { Default = 0 }

    public enum DeclarationUsage { Position = 0, Normal = 3, TextureCoordinate = 5 }

    public struct VertexElement
    {
        public short Stream;
        public short Offset;
        public DeclarationType DeclarationType;
        public DeclarationMethod DeclarationMethod;
        public DeclarationUsage DeclarationUsage;
        public byte UsageIndex;

        public VertexElement(short stream, short offset, DeclarationType declType, DeclarationMethod declMethod,
                             DeclarationUsage declUsage, byte usageIndex)
        {
            Stream = stream; Offset = offset; DeclarationType = declType;
            DeclarationMethod = declMethod; DeclarationUsage = declUsage; UsageIndex = usageIndex;
        }

        /// <summary>Closes a declaration.</summary>
        public static readonly VertexElement VertexDeclarationEnd =
            new VertexElement(0xFF, 0, DeclarationType.Unused, DeclarationMethod.Default, DeclarationUsage.Position, 0);

        internal int Size
        {
            get
            {
                switch (DeclarationType)
                {
                    case DeclarationType.Float2: return 8;
                    case DeclarationType.Float3: return 12;
                    default: return 0;
                }
            }
        }
    }

    public abstract class BaseMesh : IDisposable
    {
        private byte[] vertexData;
        private byte[] indexData;
        private readonly VertexElement[] declaration;
        private readonly int stride;
        private readonly bool use32Bit;
        private Array lockedVertices, lockedIndices;

        protected BaseMesh(int numFaces, int numVertices, MeshFlags options, VertexElement[] declaration)
        {
            this.declaration = declaration;
            foreach (VertexElement e in declaration)
                if (e.Stream != 0xFF) stride = Math.Max(stride, e.Offset + e.Size);
            use32Bit = (options & MeshFlags.Use32Bit) != 0;
            NumberFaces = numFaces;
            NumberVertices = numVertices;
            vertexData = new byte[numVertices * stride];
            indexData = new byte[numFaces * 3 * (use32Bit ? 4 : 2)];
        }

        public int NumberVertices { get; private set; }
        public int NumberFaces { get; private set; }

        /// <summary>
        /// This stub ignores flags and copies the byte buffer into a new array of the given type
        /// and ranks, while Managed DirectX passes the lock flags on to Direct3D's vertex buffer
        /// lock.
        /// </summary>
        public Array LockVertexBuffer(Type typeVertex, LockFlags flags, params int[] ranks)
        {
            lockedVertices = Lock(vertexData, typeVertex, ranks);
            return lockedVertices;
        }

        public void UnlockVertexBuffer()
        {
            Unlock(vertexData, lockedVertices);
            lockedVertices = null;
        }

        /// <summary>
        /// As with the vertex buffer, flags are ignored here, while Managed DirectX passes them on
        /// to Direct3D's index buffer lock.
        /// </summary>
        public Array LockIndexBuffer(Type typeIndex, LockFlags flags, params int[] ranks)
        {
            lockedIndices = Lock(indexData, typeIndex, ranks);
            return lockedIndices;
        }

        public void UnlockIndexBuffer()
        {
            Unlock(indexData, lockedIndices);
            lockedIndices = null;
        }

        private static Array Lock(byte[] buffer, Type type, int[] ranks)
        {
            Array a = Array.CreateInstance(type, ranks);
            GCHandle h = GCHandle.Alloc(a, GCHandleType.Pinned);
            try
            {
                int bytes = Math.Min(buffer.Length, a.Length * Marshal.SizeOf(type));
                Marshal.Copy(buffer, 0, h.AddrOfPinnedObject(), bytes);
            }
            finally { h.Free(); }
            return a;
        }

        private static void Unlock(byte[] buffer, Array a)
        {
            if (a == null) return;
            GCHandle h = GCHandle.Alloc(a, GCHandleType.Pinned);
            try
            {
                int bytes = Math.Min(buffer.Length, a.Length * Marshal.SizeOf(a.GetType().GetElementType()));
                Marshal.Copy(h.AddrOfPinnedObject(), buffer, 0, bytes);
            }
            finally { h.Free(); }
        }

        private int Index(int n)
        {
            return use32Bit ? BitConverter.ToInt32(indexData, n * 4) : BitConverter.ToUInt16(indexData, n * 2);
        }

        private int ElementOffset(DeclarationUsage usage)
        {
            foreach (VertexElement e in declaration)
                if (e.Stream != 0xFF && e.DeclarationUsage == usage && e.DeclarationType == DeclarationType.Float3)
                    return e.Offset;
            return -1;
        }

        private Vector3 ReadVector(int vertex, int offset)
        {
            int p = vertex * stride + offset;
            return new Vector3(BitConverter.ToSingle(vertexData, p), BitConverter.ToSingle(vertexData, p + 4),
                               BitConverter.ToSingle(vertexData, p + 8));
        }

        private void WriteVector(int vertex, int offset, Vector3 v)
        {
            int p = vertex * stride + offset;
            Buffer.BlockCopy(BitConverter.GetBytes(v.X), 0, vertexData, p, 4);
            Buffer.BlockCopy(BitConverter.GetBytes(v.Y), 0, vertexData, p + 4, 4);
            Buffer.BlockCopy(BitConverter.GetBytes(v.Z), 0, vertexData, p + 8, 4);
        }

        /// <summary>For every face, the faces across its three edges (-1 where there is none).
        /// Vertices whose positions lie within epsilon of each other count as one point.</summary>
        public void GenerateAdjacency(float epsilon, int[] adjacency)
        {
            int[] rep = PointRepresentatives(epsilon);
            var edges = new Dictionary<long, int>();
            for (int i = 0; i < NumberFaces * 3; i++) adjacency[i] = -1;
            for (int f = 0; f < NumberFaces; f++)
            {
                for (int e = 0; e < 3; e++)
                {
                    int a = rep[Index(f * 3 + e)], b = rep[Index(f * 3 + (e + 1) % 3)];
                    if (a == b) continue;
                    long key = (long)Math.Min(a, b) * NumberVertices + Math.Max(a, b);
                    int other;
                    if (edges.TryGetValue(key, out other))
                    {
                        adjacency[f * 3 + e] = other / 3;
                        adjacency[other] = f;
                        edges.Remove(key);
                    }
                    else
                    {
                        edges[key] = f * 3 + e;
                    }
                }
            }
        }

        private int[] PointRepresentatives(float epsilon)
        {
            int pos = ElementOffset(DeclarationUsage.Position);
            int[] rep = new int[NumberVertices];
            for (int v = 0; v < NumberVertices; v++) rep[v] = v;
            if (pos < 0) return rep;
            float cell = epsilon > 0 ? epsilon : 1e-6f;
            var grid = new Dictionary<Tuple<long, long, long>, List<int>>();
            for (int v = 0; v < NumberVertices; v++)
            {
                Vector3 p = ReadVector(v, pos);
                long cx = (long)Math.Floor(p.X / cell), cy = (long)Math.Floor(p.Y / cell), cz = (long)Math.Floor(p.Z / cell);
                bool found = false;
                for (long dx = -1; dx <= 1 && !found; dx++)
                    for (long dy = -1; dy <= 1 && !found; dy++)
                        for (long dz = -1; dz <= 1 && !found; dz++)
                        {
                            List<int> list;
                            if (!grid.TryGetValue(Tuple.Create(cx + dx, cy + dy, cz + dz), out list)) continue;
                            foreach (int w in list)
                            {
                                Vector3 q = ReadVector(w, pos);
                                if (Math.Abs(p.X - q.X) <= epsilon && Math.Abs(p.Y - q.Y) <= epsilon && Math.Abs(p.Z - q.Z) <= epsilon)
                                {
                                    rep[v] = w; found = true; break;
                                }
                            }
                        }
                if (!found)
                {
                    var key = Tuple.Create(cx, cy, cz);
                    List<int> list;
                    if (!grid.TryGetValue(key, out list)) grid[key] = list = new List<int>();
                    list.Add(v);
                }
            }
            return rep;
        }

        /// <summary>Sets each vertex normal to the area-weighted mean of the normals of the faces that
        /// use it (cross product of the first two edges, as the faces are wound). Adjacency is not
        /// needed for that: faces here share their vertices by index.</summary>
        public void ComputeNormals(int[] adjacency)
        {
            int pos = ElementOffset(DeclarationUsage.Position);
            int nor = ElementOffset(DeclarationUsage.Normal);
            if (pos < 0 || nor < 0) return;
            Vector3[] sum = new Vector3[NumberVertices];
            for (int f = 0; f < NumberFaces; f++)
            {
                int i0 = Index(f * 3), i1 = Index(f * 3 + 1), i2 = Index(f * 3 + 2);
                Vector3 p0 = ReadVector(i0, pos);
                Vector3 n = Vector3.Cross(Vector3.Subtract(ReadVector(i1, pos), p0), Vector3.Subtract(ReadVector(i2, pos), p0));
                foreach (int i in new[] { i0, i1, i2 })
                {
                    sum[i].X += n.X; sum[i].Y += n.Y; sum[i].Z += n.Z;
                }
            }
            for (int v = 0; v < NumberVertices; v++)
            {
                sum[v].Normalize();
                WriteVector(v, nor, sum[v]);
            }
        }

        /// <summary>Draws nothing: the stand-in has no renderer.</summary>
        public void DrawSubset(int attributeID) { }

        /// <summary>
        /// Here this only drops the two byte buffers, while the Managed DirectX mesh releases its
        /// Direct3D resources.
        /// </summary>
        public void Dispose()
        {
            vertexData = null;
            indexData = null;
        }
    }

    public class Mesh : BaseMesh
    {
        /// <summary>
        /// The device is ignored in this stub, while Managed DirectX creates the mesh and its
        /// buffers on that device.
        /// </summary>
        public Mesh(int numFaces, int numVertices, MeshFlags options, VertexElement[] declaration, Device device)
            : base(numFaces, numVertices, options, declaration)
        {
        }
    }
}
