using Microsoft.DirectX.Direct3D;
using Microsoft.DirectX;
using System.Runtime.InteropServices;

namespace Braririo.GraphicsDX
{
    /// <summary>
    /// vertex structure
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 1, CharSet = CharSet.Ansi)]  
    public struct VertexS
    {
        /// <summary>
        /// position vector
        /// </summary>
        public Vector3 position;
        /// <summary>
        /// normal vector
        /// </summary>
        public Vector3 normal;
        /// <summary>
        /// texture coord
        /// </summary>
        public Vector2 texture0;

        /// <summary>
        /// vertex format
        /// </summary>
        public static VertexFormats Format
        {
            get
            {
                // This format carries position, normal and one texture coordinate set, so it
                // describes the 32-byte struct.
                return VertexFormats.Position | VertexFormats.Normal | VertexFormats.Texture1;
            }
        }

        /// <summary>
        /// create a vertex
        /// </summary>
        /// <param name="x">x coord</param>
        /// <param name="y">y coord</param>
        /// <param name="z">z coord</param>
        /// <param name="nx">normal x coord</param>
        /// <param name="ny">normal y coord</param>
        /// <param name="nz">normal z coord</param>
        /// <param name="tu">texture coord x</param>
        /// <param name="tv">texture coord y</param>
        public VertexS(float x,float y,float z,float nx,float ny,float nz,float tu,float tv)
        {
            // With Pack = 1 the layout is 12 bytes of position, 12 of normal and 8 of texture
            // coordinate, 32 bytes in all.
            position = new Vector3(x,y,z);
            normal=new Vector3(nx,ny,nz);
            texture0 = new Vector2(tu,tv);
        }

        /// <summary>
        /// get vertex element for managed vertex decl
        /// </summary>
        public static VertexElement[] GetVertexElements
        {
            get
            { 
                // Offsets 0, 12 and 24 match the field order of the struct, so reordering the
                // fields means updating these offsets.
                return new VertexElement[] {  new VertexElement(0, 0, DeclarationType.Float3, DeclarationMethod.Default, DeclarationUsage.Position, 0),
													new VertexElement(0, 12, DeclarationType.Float3, DeclarationMethod.Default, DeclarationUsage.Normal, 0),
													new VertexElement(0, 24, DeclarationType.Float2, DeclarationMethod.Default, DeclarationUsage.TextureCoordinate, 0),
													VertexElement.VertexDeclarationEnd  };
            }
        }


    }
}
