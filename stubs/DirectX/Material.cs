// Stand-in for the material and texture types of Managed DirectX (Microsoft.DirectX.Direct3D:
// ColorValue, Material, ExtendedMaterial, BaseTexture, Texture, TextureLoader). Textures are decoded
// into a bitmap for real; nothing is drawn with them.
using System;
using System.Drawing;
using System.IO;

namespace Microsoft.DirectX.Direct3D
{
    /// <summary>A colour as four floats.</summary>
    public struct ColorValue
    {
        public float Red;
        public float Green;
        public float Blue;
        public float Alpha;

        public ColorValue(float r, float g, float b, float a)
        {
            Red = r; Green = g; Blue = b; Alpha = a;
        }
    }

    public struct Material
    {
        public ColorValue DiffuseColor;
        public ColorValue AmbientColor;
        public ColorValue SpecularColor;
        public ColorValue EmissiveColor;
        public float SpecularSharpness;
    }

    public struct ExtendedMaterial
    {
        public Material Material3D { get; set; }
        public string TextureFilename { get; set; }
    }

    public abstract class BaseTexture : IDisposable
    {
        public abstract void Dispose();
    }

    /// <summary>A texture held as a bitmap.</summary>
    public class Texture : BaseTexture
    {
        private Bitmap image;

        internal Texture(Image source)
        {
            // A copy, so the texture no longer needs the file or stream it came from.
            image = new Bitmap(source);
        }

        public override void Dispose()
        {
            if (image != null) { image.Dispose(); image = null; }
        }
    }

    public static class TextureLoader
    {
        public static Texture FromFile(Device device, string srcFile)
        {
            using (Image img = Image.FromFile(srcFile)) return new Texture(img);
        }

        public static Texture FromStream(Device device, Stream stream)
        {
            using (Image img = Image.FromStream(stream)) return new Texture(img);
        }
    }
}
