/*
 * Contract for turning a DEM file into a shaded image with bounds.
 */
using Brejc.DemLibrary.Shading;

namespace ReliefShading {
	public interface IReliefShader {
		IShadingMethod ShadingMethod { get; set; }
		ReliefShadingResult GenerateReliefShading(string demDataFileName);
	}
}
