using System;
using Microsoft.DirectX;
using Microsoft.DirectX.Direct3D;
using System.Drawing;
using System.ComponentModel;

namespace Braririo.GraphicsDX
{
    /// <summary>
    /// device wrapper
    /// </summary>
    public class DeviceDX
    {
        private Device mDevice;
        private PresentParameters mPresent;

        public override string ToString()
        {
            // Only adapter 0 is reported, which is the same adapter the constructor creates the
            // device on.
            return Manager.Adapters[0].Information.Description;
        }

        /// <summary>
        /// get the inner device
        /// </summary>
        public Microsoft.DirectX.Direct3D.Device device
        {
            get 
            {
                return mDevice; ;
            }
        }


        /// <summary>
        /// create
        /// </summary>
        /// <param name="handle"></param>
        public DeviceDX(IntPtr handle)
        {
     
            //create a parameter structure
            mPresent = new PresentParameters();
            // One back buffer in a windowed swap chain; the device matches the desktop format, so
            // X8R8G8B8 assumes a 32-bit desktop.
            mPresent.BackBufferCount = 1;
            mPresent.Windowed = true;
            mPresent.BackBufferFormat = Format.X8R8G8B8;
            //set the surface format
            mPresent.EnableAutoDepthStencil = true;
            // A 16-bit depth buffer gives coarse depth precision when the far/near ratio is large,
            // such as 1000 to 1 in the camera.
            mPresent.AutoDepthStencilFormat = DepthFormat.D16;
            // Immediate presents without waiting for vertical sync, which can tear but does not
            // cap the frame rate.
            mPresent.PresentationInterval = PresentInterval.Immediate;//maxim fps
            // Discard leaves the back buffer contents undefined after Present, so every frame must
            // be fully redrawn.
            mPresent.SwapEffect = SwapEffect.Discard;
            //get the device caps
            Caps caps = Manager.GetDeviceCaps(0, DeviceType.Hardware);
            //check the pure device support
            if (caps.DeviceCaps.SupportsHardwareTransformAndLight)
            {
                // A pure device requires hardware vertex processing, so it is only requested
                // inside the hardware T&L branch.
                if (caps.DeviceCaps.SupportsPureDevice)
                    mDevice = new Device(0, DeviceType.Hardware, handle, CreateFlags.HardwareVertexProcessing | CreateFlags.PureDevice | CreateFlags.FpuPreserve, mPresent);
                else
                    mDevice = new Device(0, DeviceType.Hardware, handle, CreateFlags.HardwareVertexProcessing | CreateFlags.FpuPreserve, mPresent);
            }
            else //no hardware support , use software mode
            {
                // The device type stays Hardware; only vertex processing moves to the CPU when the
                // card lacks transform and lighting.
                mDevice = new Device(0, DeviceType.Hardware, handle, CreateFlags.SoftwareVertexProcessing | CreateFlags.FpuPreserve, mPresent);
            }

            //set the device infos
            InitDevice();
        }

        /// <summary>
        /// reseet the device
        /// </summary>
        public void Reset()
        {
            //force the size to be setted with the handle target size
            mPresent.BackBufferWidth = 0;
            // A width and height of zero make the windowed reset take the client size of the
            // target window, so a resized window gets a matching back buffer.
            mPresent.BackBufferHeight = 0;
            // Reset discards render states and sampler states, so InitDevice must run again
            // afterwards.
            mDevice.Reset(mPresent);
            
            //renitialize the device
            InitDevice();
        }

        /// <summary>
        /// Restores the device state that the constructor sets and that a reset clears; fog and
        /// lights set elsewhere are not restored here.
        /// </summary>
        private void InitDevice()
        {
            // Lighting starts off; SetDirectionalLight turns it back on.
            mDevice.RenderState.Lighting = false;
            mDevice.RenderState.ZBufferEnable = true;

            //set the filter systeme
            mDevice.SamplerState[0].MagFilter = TextureFilter.Linear;
            // Only sampler stage 0 is filtered; other stages keep their default filtering.
            mDevice.SamplerState[0].MinFilter = TextureFilter.Linear;
        }

        #region Device Manipulation

        /// <summary>
        /// set the view matrix
        /// </summary>
        /// <param name="cameraPosition"></param>
        /// <param name="cameraTarget"></param>
        /// <param name="cameraUp"></param>
        public void SetView(Vector3 cameraPosition, Vector3 cameraTarget, Vector3 cameraUp)
        {
            mDevice.Transform.View = Matrix.LookAtLH(cameraPosition, cameraTarget, cameraUp);

        }

        /// <summary>
        /// set the projection matrix
        /// </summary>
        /// <param name="fov"></param>
        /// <param name="ratio"></param>
        /// <param name="nearPlane"></param>
        /// <param name="farPlane"></param>
        public void SetProjection(float fov, float ratio, float nearPlane, float farPlane)
        {
            mDevice.Transform.Projection = Matrix.PerspectiveFovLH(fov, ratio, nearPlane, farPlane);

        }
        #endregion

        /// <summary>
        /// A finalizer runs on the finalizer thread, so the device can be disposed away from the
        /// thread that created it.
        /// </summary>
        ~DeviceDX()
        {
            if (mDevice == null) return;
            // The check keeps the finalizer from disposing a device that is already disposed.
            if (!mDevice.Disposed)
                mDevice.Dispose();
        }

        /// <summary>
        /// enable a linear fog
        /// </summary>
        /// <param name="color">the fog color</param>
        /// <param name="start">the fog start distance</param>
        /// <param name="end">the fog end distance</param>
        /// <param name="tableMode">use the table (pixel) fog instead of the vertex fog</param>
        public void SetLinearFog(Color color, float start, float end, bool tableMode)
        {
            // Only one fog mode is active at a time, so the unused mode is set to None in each
            // branch.
            mDevice.RenderState.FogEnable = true;
            if (tableMode)
            {
                mDevice.RenderState.FogTableMode = FogMode.Linear;
                mDevice.RenderState.FogVertexMode = FogMode.None;
            }
            else
            {
                mDevice.RenderState.FogVertexMode = FogMode.Linear;
                mDevice.RenderState.FogTableMode = FogMode.None;
            }
            mDevice.RenderState.FogColor = color;
            // Start and end are distances in the fog units the device uses, and the fog is linear
            // between them.
            mDevice.RenderState.FogStart = start;
            mDevice.RenderState.FogEnd = end;
        }

        /// <summary>
        /// disable the fog
        /// </summary>
        public void DisableFog()
        {
            mDevice.RenderState.FogEnable = false;
        }

    }
}
