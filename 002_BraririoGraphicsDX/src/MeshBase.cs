using Microsoft.DirectX.Direct3D;
using Microsoft.DirectX;
using Braririo.GraphicsDX.MaterialType;

namespace Braririo.GraphicsDX
{
    /// <summary>
    /// a raw mesh description for ensure minimum code for inheritance
    /// </summary>
    /// <typeparam name="MeshT">type off the mesh , mesh or effectivemesh</typeparam>
    /// <typeparam name="MaterialT">imply you in the uv mapping type</typeparam>
    public abstract class MeshBase<MeshT,MaterialT>
        where MeshT : BaseMesh
        where MaterialT:MaterialContainer,new()
    {
        /// <summary>
        /// inner mesh storage
        /// </summary>
        protected MeshT myMesh;

        /// <summary>
        /// resident material list
        /// </summary>
        protected MaterialT[] materialList;

        /// <summary>
        /// adjacency storage
        /// </summary>
        protected int[] adia;

        /// <summary>
        /// get the inner mesh object
        /// </summary>
        public MeshT MyMesh
        {
            // Draw and the buffer methods need a mesh assigned here or by a derived class first.
            get { return myMesh; }
            set { myMesh = value; }
        }

        /// <summary>
        /// get the list of material attached to the mesh
        /// </summary>
        public int numMaterial
        {
            get 
            {
                // Throws if materialList was never created, for example after the parameterless
                // MeshDX constructor.
                return materialList.Length;
            }
        }

        /// <summary>
        /// get the material at a specific index
        /// </summary>
        /// <param name="index"></param>
        /// <returns></returns>
        public MaterialT GetMaterial(int index)
        {
            return materialList[index];
        }

        /// <summary>
        /// set the material at a specific index
        /// </summary>
        /// <param name="index"></param>
        /// <param name="material"></param>
        public void SetMaterial(int index,MaterialT material)
        {
            materialList[index] = material;
        }

        #region mesh manipulation

        /// <summary>
        /// lock the vertex buffer for writing
        /// </summary>
        /// <typeparam name="K"></typeparam>
        /// <returns></returns>
        public K[] LockVertexBuffer<K>() where K : struct
        {
            // The array length is the vertex count, so K must have the same size as the vertex
            // stride of the mesh.
            return (K[])myMesh.LockVertexBuffer(typeof(K), 0, new int[]{myMesh.NumberVertices});
        }

        /// <summary>
        /// unlock writing
        /// </summary>
        public void UnlockVertexBuffer() { myMesh.UnlockVertexBuffer(); }


        /// <summary>
        /// lock the index buffer for writing
        /// </summary>
        /// <typeparam name="K"></typeparam>
        /// <returns></returns>
        public K[] LockIndexBuffer<K>() where K : struct
        {
            // Three indices per face, so K must match the index size of the mesh, short for 16-bit
            // or int for 32-bit.
            return (K[])myMesh.LockIndexBuffer(typeof(K), 0, new int[] { myMesh.NumberFaces * 3 });
        }

        /// <summary>
        /// unlock the index buffer after locking
        /// </summary>
        public void UnlockIndexBuffer() { MyMesh.UnlockIndexBuffer(); }

        /// <summary>
        /// generate adiacency from normals
        /// </summary>
        public void GenerateAdiacency()
        {
            // Three neighbour entries per face, as the adjacency call expects.
            adia = new int[myMesh.NumberFaces * 3];
            // Vertices within 0.001 of each other count as the same point when faces are linked.
            myMesh.GenerateAdjacency(0.001f, adia);
        }

        /// <summary>
        /// compute the normal of the surface from normals
        /// </summary>
        public void ComputeNormal()
        {
            GenerateAdiacency();
            // Adjacency is rebuilt every time, so the normals follow the current geometry.
            myMesh.ComputeNormals(adia);
        }
        #endregion

        /// <summary>
        /// draw the mesh into the current device
        /// </summary>
        /// <param name="dev"></param>
        public void Draw(DeviceDX dev)
        {
            //split the draw by the material attached
            for (int i = 0; i < materialList.Length; i++)
            {
                // Each subset takes its attribute id from the material index, so the list must
                // follow the attribute table of the mesh.
                materialList[i].apply(dev);
                myMesh.DrawSubset(i);
            }
        }
    }
}
