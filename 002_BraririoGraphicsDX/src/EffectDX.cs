using Microsoft.DirectX.Direct3D;
using Microsoft.DirectX;

namespace Braririo.GraphicsDX
{
    /// <summary>
    /// effect wrapper
    /// </summary>
    public class EffectDX
    {
        /// <summary>
        /// The effect is not disposed by this class, so its owner must release it.
        /// </summary>
        private Effect mEffect;

        /// <summary>
        /// get the inner managed effect instance
        /// </summary>
        public Effect Effect
        {
            get { return mEffect; }
        }

        /// <summary>
        /// Tracks the current technique; it is set both by the constructor and by SetTechnique.
        /// </summary>
        private EffectHandle handle;

        /// <summary>
        /// create a effect from a shader file
        /// </summary>
        /// <param name="device">the device instance</param>
        /// <param name="pathFile">the effect file path</param>
        /// <param name="error">a variable to store the error after the compilation</param>
        public EffectDX(DeviceDX dev,string pathFile,out string error)
        {
            //create the effect
            mEffect = Effect.FromFile(dev.device, pathFile, null, null, "", ShaderFlags.None, null, out error);
            
            // With compile errors the effect may be null and no technique is chosen, so callers
            // must check error before using the effect.
            if (error != "")
                return;

            //get the first technique 
            handle = mEffect.GetTechnique(0);
            mEffect.Technique = handle;
           
        }

        /// <summary>
        /// create a simple effect
        /// </summary>
        /// <param name="device">device instance</param>
        /// <param name="pathFile">the file path</param>
        public EffectDX(DeviceDX dev,string pathFile)
        {
            //create the effect
            mEffect = Effect.FromFile(dev.device, pathFile, null, "", ShaderFlags.None, null);

            //get the first technique 
            handle = mEffect.GetTechnique(0);
            // The first technique is chosen without validation, so it may not run on the current
            // device.
            mEffect.Technique = handle;
        }

        /// <summary>
        /// update the parameter when modified
        /// </summary>
        public void UpdateParameter()
        {
            // Only needed between BeginPass and EndPass, to send parameter changes made inside a
            // pass.
            mEffect.CommitChanges();
        }

        #region handle method

        /// <summary>
        /// get a handle for a paramater by name , call begin to activate
        /// </summary>
        /// <param name="name">the name of the handle</param>
        /// <returns>a EffectHandle object</returns>
        public EffectHandle GetHandle(string name)
        {
            // A null parent looks the name up among the top-level parameters; an unknown name
            // gives no valid handle.
            return mEffect.GetParameter(null, name);
        }

        /// <summary>
        /// get a handle for a paramater by index , call begin to activate
        /// </summary>
        /// <param name="index">the index of the handle</param>
        /// <returns>a EffectHandle object</returns>
        public EffectHandle GetHandle(int index)
        {
            return mEffect.GetParameter(null, index);
        }

        /// <summary>
        /// get a handle by semantic name , call begin to activate
        /// </summary>
        /// <param name="name">the semantic name</param>
        /// <returns>a EffectHandle object</returns>
        public EffectHandle GetHandleBySemantic(string name)
        {
            return mEffect.GetParameterBySemantic(null, name);
        }

        /// <summary>
        /// get the description of current effect structure
        /// </summary>
        /// <returns>structure for describing current effect</returns>
        public EffectDescription GetDescription()
        {
            return mEffect.Description;
        }

        /// <summary>
        /// get the description of paramater
        /// </summary>
        /// <param name="handle">the handle of the paramater</param>
        /// <returns></returns>
        public ParameterDescription GetParameterDescription(EffectHandle handle)
        {
            return mEffect.GetParameterDescription(handle);
        }
        #endregion

        #region Technique method
        /// <summary>
        /// set the current technique to use
        /// </summary>
        /// <param name="technique">the technique handle</param>
        public void SetTechnique(EffectHandle technique)
        {
            handle = technique;
            // The stored handle and the effect's technique stay in step; changing the technique
            // inside Begin/End is not expected.
            mEffect.Technique = technique;
        }

        /// <summary>
        /// set the current technique to use
        /// </summary>
        /// <param name="name">the technique name</param>
        public void SetTechnique(string name)
        {
            handle = mEffect.GetTechnique(name);
            // An unknown name gives a handle that is not valid, and the effect rejects it when it
            // is set.
            SetTechnique(handle);
        }

        /// <summary>
        /// get a technique handle by name
        /// </summary>
        /// <param name="name">name of the technique</param>
        /// <returns></returns>
        public EffectHandle GetTechnique(string name)
        {
            return mEffect.GetTechnique(name);
        }

        /// <summary>
        /// get a technique handle by index
        /// </summary>
        /// <param name="index">index of the technique</param>
        /// <returns></returns>
        public EffectHandle GetTechnique(int index)
        {
            return mEffect.GetTechnique(index);
        }
        #endregion

        /// <summary>
        /// call before render
        /// </summary>
        public void Begin()
        {
            // FX.None means the effect saves and restores device state around Begin and End.
            mEffect.Begin(FX.None);
        }
        /// <summary>
        /// call after render
        /// </summary>
        public void End()
        {
            mEffect.End();
        }

        /// <summary>
        /// Pass indices run from 0 to the pass count returned by Begin minus 1, and each BeginPass
        /// needs a matching EndPass before End.
        /// </summary>
        public void BeginPass(int i)
        {
            mEffect.BeginPass(i);
        }

        public void EndPass()
        {
            mEffect.EndPass();
        }


        #region set paramater methods

        public void SetValue(EffectHandle handle, BaseTexture value)
        {
            mEffect.SetValue(handle, value);
        }
        public void SetValue(EffectHandle handle, bool value)
        {
            mEffect.SetValue(handle, value);
        }
        public void SetValue(EffectHandle handle, int value)
        {
            mEffect.SetValue(handle, value);
        }
        public void SetValue(EffectHandle handle, float value)
        {
            mEffect.SetValue(handle, value);
        }
        public void SetValue(EffectHandle handle, bool[] value)
        {
            mEffect.SetValue(handle, value);
        }
        public void SetValue(EffectHandle handle, int[] value)
        {
            mEffect.SetValue(handle, value);
        }
        public void SetValue(EffectHandle handle, float[] value)
        {
            mEffect.SetValue(handle, value);
        }
        public void SetValue(EffectHandle handle, Vector4 value)
        {
            mEffect.SetValue(handle, value);
        }
        public void SetValue(EffectHandle handle, Vector4[] value)
        {
            mEffect.SetValue(handle, value);
        }
        #endregion
    }
}
