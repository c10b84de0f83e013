/*
 * Switches the wrapped device to fixed-function lighting and sets one light slot as a directional
 * light whose diffuse and specular colors match.
 */
using System;
using Microsoft.DirectX;
using Microsoft.DirectX.Direct3D;
using System.Drawing;

namespace Braririo.GraphicsDX
{
    public class DirectXShortCut
    {
        public static void SetDirectionalLight(DeviceDX dev,Vector3 light,bool specularEnable,Color color,int index)
        {
            //set lighting
            dev.device.RenderState.Lighting = true;
            dev.device.RenderState.SpecularEnable = specularEnable;

            dev.device.Lights[index].Type = LightType.Directional;
            Vector3 vec = light;
            // The direction becomes a unit vector; for example, (0,-2,0) becomes (0,-1,0).
            vec.Normalize();
            dev.device.Lights[index].Direction = vec;
            dev.device.Lights[index].Diffuse = color;
            dev.device.Lights[index].Specular = color;
            dev.device.Lights[index].Enabled = true;
            // Commits this slot's settings to the device.
            dev.device.Lights[index].Update();
        }
    }
}
