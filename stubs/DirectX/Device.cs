// Stand-in for the Direct3D device of Managed DirectX (Microsoft.DirectX.Direct3D: Device,
// PresentParameters, Manager, the device's render, sampler, transform and light states, and the
// enums and exceptions that 002_BraririoGraphicsDX names). No renderer is rebuilt: the device keeps
// the states it is given, Clear paints its back buffer (a bitmap the size of the target window) in
// one colour, Present copies that bitmap onto the window, and GetBackBuffer hands it out to save.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;

namespace Microsoft.DirectX.Direct3D
{
    public enum DeviceType { Hardware = 1 }

    [Flags]
    public enum CreateFlags
    {
        FpuPreserve = 0x2,
        PureDevice = 0x10,
        SoftwareVertexProcessing = 0x20,
        HardwareVertexProcessing = 0x40,
    }

    public enum Format { X8R8G8B8 = 22 }

    public enum DepthFormat { D16 = 80 }

    public enum PresentInterval { Immediate = unchecked((int)0x80000000) }

    public enum SwapEffect { Discard = 1 }

    [Flags]
    public enum ClearFlags { Target = 1, ZBuffer = 2 }

    /// <summary>3 is the number 004_Zennoza passes for solid filling.</summary>
    public enum FillMode { Solid = 3 }

    /// <summary>2 is the number 004_Zennoza passes for linear filtering.</summary>
    public enum TextureFilter { Linear = 2 }

    public enum FogMode { None = 0, Linear = 3 }

    public enum LightType { Directional = 3 }

    public enum BackBufferType { Mono = 0 }

    /// <summary>Thrown while the device is lost.</summary>
    public class DeviceLostException : Exception
    {
        public DeviceLostException() : base("The device is lost.") { }
    }

    /// <summary>Thrown when the device is lost and can be reset.</summary>
    public class DeviceNotResetException : Exception
    {
        public DeviceNotResetException() : base("The device must be reset.") { }
    }

    public class PresentParameters
    {
        public int BackBufferCount { get; set; }
        public bool Windowed { get; set; }
        public Format BackBufferFormat { get; set; }
        public bool EnableAutoDepthStencil { get; set; }
        public DepthFormat AutoDepthStencilFormat { get; set; }
        public PresentInterval PresentationInterval { get; set; }
        public SwapEffect SwapEffect { get; set; }
        /// <summary>0 takes the client width of the target window.</summary>
        public int BackBufferWidth { get; set; }
        /// <summary>0 takes the client height of the target window.</summary>
        public int BackBufferHeight { get; set; }
    }

    public struct DeviceCaps
    {
        /// <summary>The stand-in has no hardware, so both are false.</summary>
        public bool SupportsHardwareTransformAndLight { get { return false; } }
        public bool SupportsPureDevice { get { return false; } }
    }

    public struct Caps
    {
        public DeviceCaps DeviceCaps { get { return new DeviceCaps(); } }
    }

    public class AdapterDetails
    {
        public string Description { get { return "Managed DirectX stand-in (no hardware renderer)"; } }
    }

    public class AdapterInformation
    {
        public AdapterDetails Information { get { return new AdapterDetails(); } }
    }

    public class AdapterListCollection
    {
        public AdapterInformation this[int index]
        {
            get
            {
                if (index != 0) throw new ArgumentOutOfRangeException("index", "The stand-in has one adapter.");
                return new AdapterInformation();
            }
        }
    }

    public static class Manager
    {
        public static AdapterListCollection Adapters { get { return new AdapterListCollection(); } }

        public static Caps GetDeviceCaps(int adapter, DeviceType deviceType)
        {
            return new Caps();
        }
    }

    public class RenderStateManager
    {
        public bool Lighting { get; set; }
        public bool ZBufferEnable { get; set; }
        public bool SpecularEnable { get; set; }
        public FillMode FillMode { get; set; } = FillMode.Solid;
        public bool FogEnable { get; set; }
        public FogMode FogTableMode { get; set; }
        public FogMode FogVertexMode { get; set; }
        public Color FogColor { get; set; }
        public float FogStart { get; set; }
        public float FogEnd { get; set; } = 1f;
    }

    public class Sampler
    {
        public TextureFilter MagFilter { get; set; }
        public TextureFilter MinFilter { get; set; }
    }

    public class SamplerStateManagerCollection
    {
        private readonly Dictionary<int, Sampler> samplers = new Dictionary<int, Sampler>();

        public Sampler this[int index]
        {
            get
            {
                Sampler s;
                if (!samplers.TryGetValue(index, out s)) { s = new Sampler(); samplers[index] = s; }
                return s;
            }
        }
    }

    public class Transforms
    {
        public Matrix View { get; set; } = Matrix.Identity;
        public Matrix Projection { get; set; } = Matrix.Identity;
    }

    public class Light
    {
        public LightType Type { get; set; }
        public Vector3 Direction { get; set; }
        public Color Diffuse { get; set; }
        public Color Specular { get; set; }
        public bool Enabled { get; set; }

        /// <summary>The stand-in keeps the values as they are set, so there is nothing to commit.</summary>
        public void Update() { }
    }

    public class LightsCollection
    {
        private readonly Dictionary<int, Light> lights = new Dictionary<int, Light>();

        public Light this[int index]
        {
            get
            {
                Light l;
                if (!lights.TryGetValue(index, out l)) { l = new Light(); lights[index] = l; }
                return l;
            }
        }
    }

    /// <summary>A copy of the back buffer.</summary>
    public class Surface : IDisposable
    {
        internal Bitmap Image;

        internal Surface(Bitmap image) { Image = image; }

        public void Dispose()
        {
            if (Image != null) { Image.Dispose(); Image = null; }
        }
    }

    public enum ImageFileFormat { Bmp = 0, Jpg = 1, Png = 3 }

    public static class SurfaceLoader
    {
        public static void Save(string destFile, ImageFileFormat destFormat, Surface srcSurface)
        {
            ImageFormat f;
            switch (destFormat)
            {
                case ImageFileFormat.Bmp: f = ImageFormat.Bmp; break;
                case ImageFileFormat.Jpg: f = ImageFormat.Jpeg; break;
                case ImageFileFormat.Png: f = ImageFormat.Png; break;
                default: throw new NotSupportedException("Image file format " + destFormat + " is not supported.");
            }
            srcSurface.Image.Save(destFile, f);
        }
    }

    public class Device : IDisposable
    {
        private readonly Control target;
        private Bitmap backBuffer;
        private readonly BaseTexture[] textures = new BaseTexture[8];

        public Device(int adapter, DeviceType deviceType, IntPtr renderWindowHandle, CreateFlags behaviorFlags,
                      PresentParameters presentationParameters)
        {
            target = Control.FromHandle(renderWindowHandle) ?? Control.FromChildHandle(renderWindowHandle);
            if (target == null)
                throw new ArgumentException("No window of this program has the handle " + renderWindowHandle + ".");
            Reset(presentationParameters);
        }

        public RenderStateManager RenderState { get; private set; }
        public SamplerStateManagerCollection SamplerState { get; private set; }
        public Transforms Transform { get; private set; }
        public LightsCollection Lights { get; private set; }
        public Material Material { get; set; }
        public bool Disposed { get; private set; }

        /// <summary>Builds a new back buffer (0 width or height takes the window's client size) and
        /// sets every state back to its default.</summary>
        public void Reset(PresentParameters p)
        {
            int w = p.BackBufferWidth > 0 ? p.BackBufferWidth : Math.Max(1, target.ClientSize.Width);
            int h = p.BackBufferHeight > 0 ? p.BackBufferHeight : Math.Max(1, target.ClientSize.Height);
            if (backBuffer != null) backBuffer.Dispose();
            backBuffer = new Bitmap(w, h, PixelFormat.Format32bppRgb);
            RenderState = new RenderStateManager();
            SamplerState = new SamplerStateManagerCollection();
            Transform = new Transforms();
            Lights = new LightsCollection();
            Material = new Material();
            Array.Clear(textures, 0, textures.Length);
        }

        public void SetTexture(int stage, BaseTexture texture)
        {
            textures[stage] = texture;
        }

        /// <summary>Paints the back buffer in one colour when the target is cleared; there is no
        /// depth buffer to clear.</summary>
        public void Clear(ClearFlags flags, Color color, float zdepth, int stencil)
        {
            if ((flags & ClearFlags.Target) == 0) return;
            using (Graphics g = Graphics.FromImage(backBuffer)) g.Clear(color);
        }

        public void BeginScene() { }

        public void EndScene() { }

        /// <summary>Copies the back buffer onto the target window.</summary>
        public void Present()
        {
            if (target.IsDisposed || !target.IsHandleCreated) return;
            using (Graphics g = target.CreateGraphics()) g.DrawImageUnscaled(backBuffer, 0, 0);
        }

        /// <summary>The stand-in device is never lost.</summary>
        public void TestCooperativeLevel() { }

        public Surface GetBackBuffer(int swapChain, int backBuffer, BackBufferType backBufferType)
        {
            return new Surface(new Bitmap(this.backBuffer));
        }

        public void Dispose()
        {
            if (backBuffer != null) { backBuffer.Dispose(); backBuffer = null; }
            Disposed = true;
        }
    }
}
