using Microsoft.DirectX.Direct3D;
using Microsoft.DirectX;
using Braririo.GraphicsDX.MaterialType;

namespace Braririo.GraphicsDX
{
    /// <summary>
    /// generic mesh object for directx, MaterialT must implement MaterialContainer interface
    /// </summary>
    public class MeshDX<MaterialT> : MeshBase<Mesh,MaterialT>
        where MaterialT : MaterialContainer, new()
    {
        /// <summary>
        /// get the number of vertices of the mesh
        /// </summary>
        public int VertexCount
        {
            get
            {
                return myMesh.NumberVertices;
            }
        }

        /// <summary>
        /// get the number of face of the mesh
        /// </summary>
        public int FaceCount
        {
            get
            {
                return myMesh.NumberFaces;
            }
        }

        /// <summary>
        /// create empty mesh
        /// </summary>
        public MeshDX() { }

        /// <summary>
        /// create mesh with some external materials
        /// </summary>
        /// <param name="materialCount"></param>
        public MeshDX(int materialCount)
        {
            // Every slot starts as null and must be filled with SetMaterial before Draw, which
            // calls apply on each slot.
            materialList = new MaterialT[materialCount];
        }

        ~MeshDX()
        {
            // The catch also covers a mesh that was never assigned; a material list that was
            // never created is skipped.
            try { myMesh.Dispose(); }
            catch { }
            
            for (int i = 0; materialList != null && i < materialList.Length; i++)
            {
                // Each material is disposed separately, so one failure does not stop the rest.
                try { materialList[i].dispose(); }
                catch { }
            }
        }
    }
}
