using Microsoft.DirectX.Direct3D;
using System.Drawing;
using System.ComponentModel;

namespace Braririo.GraphicsDX.MaterialType
{
    /// <summary>
    /// base untextured
    /// </summary>
    public class UntexturedMaterial : EmptyMaterial
    {
        protected Material mate;

        /// <summary>
        /// get or set the material structure for directx
        /// </summary>
        [Browsable(false)]
        public Material Mate
        {
            get { return mate; }
            set { mate = value; }
        }

        /// <summary>
        /// set the diffuse color of the mesh
        /// </summary>
        /// <param name="value"></param>
        public void SetDiffuse(Color value)
        {
            // Color channels are 0 to 255 bytes but are passed unscaled, while the getters
            // multiply by 255. A color set here does not round-trip: red 255 becomes 255.0 in the
            // material and comes back as 65025.
            mate.DiffuseColor = new ColorValue(value.R, value.G, value.B, value.A);
        }
        /// <summary>
        /// get the diffuse color of the mesh
        /// </summary>
        /// <returns></returns>
        public Color GetDiffuse()
        {
            // Alpha is dropped, so the returned color is always opaque.
            return Color.FromArgb((int)(mate.DiffuseColor.Red * 255), (int)(mate.DiffuseColor.Green * 255), (int)(mate.DiffuseColor.Blue * 255));
        }

        /// <summary>
        /// set the specular color of the mesh
        /// </summary>
        /// <param name="value"></param>
        public void SetSpecular(Color value)
        {
            mate.SpecularColor = new ColorValue(value.R, value.G, value.B, value.A);
        }
        /// <summary>
        /// get the specular color of the mesh
        /// </summary>
        /// <returns></returns>
        public Color GetSpecular()
        {
            return Color.FromArgb((int)(mate.SpecularColor.Red * 255), (int)(mate.SpecularColor.Green * 255), (int)(mate.SpecularColor.Blue * 255));
        }

        /// <summary>
        /// set the ambient light
        /// </summary>
        /// <param name="value"></param>
        public void SetAmbient(Color value)
        {
            mate.AmbientColor = new ColorValue(value.R, value.G, value.B, value.A);
        }

        /// <summary>
        /// get the ambient color of the mesh
        /// </summary>
        /// <returns></returns>
        public Color GetAmbient()
        {
            return Color.FromArgb((int)(mate.AmbientColor.Red * 255), (int)(mate.AmbientColor.Green * 255), (int)(mate.AmbientColor.Blue * 255));
        }

        /// <summary>
        /// set the emissive color of the mesh
        /// </summary>
        /// <param name="value"></param>
        public void SetEmissive(Color value)
        {
            mate.EmissiveColor = new ColorValue(value.R, value.G, value.B, value.A);
        }

        /// <summary>
        /// get the emissive color of the mesh
        /// </summary>
        /// <returns></returns>
        public Color GetEmissive()
        {
            return Color.FromArgb((int)(mate.EmissiveColor.Red * 255), (int)(mate.EmissiveColor.Green * 255), (int)(mate.EmissiveColor.Blue * 255));
        }

        /// <summary>
        /// set glossines 
        /// </summary>
        /// <param name="value"></param>
        public void SetPower(float value)
        {
            // Larger values give a smaller, sharper highlight; it only shows when specular
            // lighting is enabled on the device.
            mate.SpecularSharpness = value;
        }
        /// <summary>
        /// get glossines
        /// </summary>
        /// <returns></returns>
        public float GetPower()
        {
            return mate.SpecularSharpness;
        }

        /// <summary>
        /// initialize the current material for the specific mesh
        /// </summary>
        /// <param name="dev"></param>
        /// <param name="mate"></param>
        /// <param name="texturePath"></param>
        public override void init(DeviceDX dev, ExtendedMaterial mate, string texturePath)
        {
            base.init(dev, mate, texturePath);
            // Only the Material3D part of the extended material is kept; its texture file name and
            // texturePath are ignored.
            this.mate = mate.Material3D;
            // Ambient is copied from diffuse so that ambient light tints the mesh with the same
            // color as its diffuse light.
            this.mate.AmbientColor = this.mate.DiffuseColor;
        }

        /// <summary>
        /// apply material to the device
        /// </summary>
        /// <param name="dev"></param>
        public override void apply(DeviceDX dev)
        {
            // The material only affects rendering while device lighting is enabled.
            dev.device.Material = mate;
        }

        public override void dispose()
        {
        }
    }
}
