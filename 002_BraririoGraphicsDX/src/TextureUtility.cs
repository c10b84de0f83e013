using Microsoft.DirectX.Direct3D;
using Microsoft.DirectX;
using System.IO;

namespace Braririo.GraphicsDX
{
    /// <summary>
    /// directx texture simple management
    /// </summary>
    public class TextureUtility
    {
        /// <summary>
        /// create a texture from a filename
        /// </summary>
        /// <param name="filename"></param>
        /// <returns></returns>
        public static Texture CreateTextureFromFile(DeviceDX dev,string filename)
        {
            // The texture belongs to the device given here and is not valid on another device or
            // after that device is disposed.
            return TextureLoader.FromFile(dev.device,filename);
        }

        /// <summary>
        /// create a texture from a stream
        /// </summary>
        /// <param name="s"></param>
        /// <returns></returns>
        public static Texture CreateTextureFromStream(DeviceDX dev, Stream s)
        {
            // The stream is read from its current position, so the caller must position it at the
            // start of the image data.
            return TextureLoader.FromStream(dev.device, s);
        }
    }
}
