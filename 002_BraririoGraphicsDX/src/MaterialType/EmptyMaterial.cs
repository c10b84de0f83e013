using Microsoft.DirectX.Direct3D;

namespace Braririo.GraphicsDX.MaterialType
{
    /// <summary>
    /// interface for material initial behavior
    /// </summary>
    public abstract class MaterialContainer
    {
        /// <summary>
        /// initialize the current material for the specific mesh
        /// </summary>
        /// <param name="dev"></param>
        /// <param name="mate"></param>
        /// <param name="texturePath"></param>
        public abstract void init(DeviceDX dev, ExtendedMaterial mate, string texturePath);

        /// <summary>
        /// apply enviroment variable
        /// </summary>
        /// <param name="dev"></param>
        public abstract void apply(DeviceDX dev);

        /// <summary>
        /// dispose material
        /// </summary>
        public abstract void dispose();
    }

    /// <summary>
    /// blank material
    /// </summary>
    public class EmptyMaterial : MaterialContainer
    {
        /// <summary>
        /// initialize the current material for the specific mesh
        /// </summary>
        /// <param name="dev"></param>
        /// <param name="mate"></param>
        /// <param name="texturePath"></param>
        public override void init(DeviceDX dev, ExtendedMaterial mate, string texturePath) { }

        /// <summary>
        /// apply enviroment variable
        /// </summary>
        /// <param name="dev"></param>
        public override void apply(DeviceDX dev) { }

        /// <summary>
        /// dispose material
        /// </summary>
        public override void dispose() { }



    }

}
