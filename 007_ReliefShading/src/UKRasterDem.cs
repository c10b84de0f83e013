/*
 * A float DEM with zero offsets that also carries the OS grid bounds and the cell size in metres,
 * which DefaultReliefShader reads to place the image.
 */
using System;

namespace ReliefShading {
	public class UKRasterDem : RasterFloatDem {
		private readonly decimal resolutionInMeters;
		private readonly Bounds2Decimal osGridBoundaries;

		public UKRasterDem(
			decimal resolutionInMeters,
			int lonResolution,
			int latResolution,
			Bounds2Decimal osGridBoundaries,
			int lonLength,
			int latLength
		) : base(lonResolution, latResolution, 0, 0, lonLength, latLength) {
			this.resolutionInMeters = resolutionInMeters;
			// Keeps the caller's instance, not a copy.
			this.osGridBoundaries = osGridBoundaries;
		}

		public Bounds2Decimal OsGridBoundaries {
			get {
				return this.osGridBoundaries;
			}
		}

		public Decimal ResolutionInMeters {
			get {
				return this.resolutionInMeters;
			}
		}
	}
}
