/*
 * Gives a material one Direct3D texture: init loads it by file name or Tex sets it, apply binds it
 * to stage 0 with the inherited material, and dispose releases it.
 */
namespace Braririo.GraphicsDX.MaterialType
{
    using Microsoft.DirectX.Direct3D;
    public class TexturedMaterial : UntexturedMaterial
    {
        // --- класс для работы с 3 мерными объектами с текстурными координатами
        Texture texture = null;

        // --- сеттер для текстуры
        public Texture Tex
        {
            get { return texture; }
            set { texture = value; }
        }
        public override void init(DeviceDX dev, ExtendedMaterial mate, string texturePath)
        {
            base.init(dev, mate, texturePath);

            // Without a texture file name the texture is left unchanged; otherwise the name is
            // joined to texturePath with a backslash when a path is given.
            if (mate.TextureFilename == null)
                return;

            // --- если указан путь для текстуры, учесть его
            if (texturePath == "")
                texture = TextureUtility.CreateTextureFromFile(dev, mate.TextureFilename);
            else
                texture = TextureUtility.CreateTextureFromFile(dev, texturePath+@"\"+mate.TextureFilename);
        }
        public override void apply(DeviceDX dev)
        {
            dev.device.SetTexture(0, texture);
            dev.device.Material = mate;
        }
        public override void dispose()
        {
            if (texture != null)
                texture.Dispose();
        }
    }

}
