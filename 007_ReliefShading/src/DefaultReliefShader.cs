/*
 * Loads a UK DEM text file, shades it at a set intensity and returns the image with the grid
 * coordinates of its inner corner cells. GenerateReliefShading drives the flow: UKDemLoader builds
 * the raster, then DemProcessor renders it with the chosen shading method.
 */
using Brejc.DemLibrary;
using Brejc.DemLibrary.Shading;
using System.Drawing;
using Brejc.Geometry;

namespace ReliefShading {
	public class DefaultReliefShader : IReliefShader {
		private IShadingMethod shadingMethod = new IgorShadingMethod();
		/// <summary>
		/// Default intensity is 100/255, about 0.39; the two-argument constructor replaces both
		/// this and the shading method.
		/// </summary>
		private readonly double shadingIntensity = 100.0 / 255.0;

		public DefaultReliefShader() {
		}

		public DefaultReliefShader(Brejc.DemLibrary.Shading.IShadingMethod shadingMethod, double shadingIntensity) {
			this.shadingMethod = shadingMethod;
			this.shadingIntensity = shadingIntensity;
		}

		public IShadingMethod ShadingMethod {
			get {
				return this.shadingMethod;
			}
			set {
				this.shadingMethod = value;
			}
		}

		public ReliefShadingResult GenerateReliefShading(string demDataFileName) {
			ReliefShadingResult result = new ReliefShadingResult();
			UKRasterDem dem = LoadDem(demDataFileName);
			result.ShadedImage = this.GenerateShading(dem);
			// Corners are moved one cell inward: MinX 400000 with 50 m cells gives 400050, and the
			// right/top corner is moved down by the same step.
			result.LbPixelCoords = new Point2<decimal>(dem.OsGridBoundaries.MinX + dem.ResolutionInMeters, dem.OsGridBoundaries.MinY + dem.ResolutionInMeters);
			result.RtPixelCoords = new Point2<decimal>(dem.OsGridBoundaries.MaxX - dem.ResolutionInMeters, dem.OsGridBoundaries.MaxY - dem.ResolutionInMeters);
			return result;
		}

		private UKRasterDem LoadDem(string demDataFileName) {
			UKDemLoader loader = new UKDemLoader();
			return loader.LoadDem(demDataFileName);
		}

		private Image GenerateShading(IRasterDem dem) {
			ShadingParameters shadingParameters = new ShadingParameters();
			shadingParameters.ShadingIntensity = this.shadingIntensity;
			return DemProcessor.GenerateShadedReliefImage(dem, this.shadingMethod, shadingParameters);
		}
	}
}
