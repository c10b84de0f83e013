/*
 * Holds elevations as single-precision floats in one row-major array. The double no-data marker is
 * translated to and from a float marker so that it survives the narrower type.
 */
using System;
using Brejc.DemLibrary;

namespace ReliefShading {
	[Serializable]
	public class RasterFloatDem : RasterDemBase {
		private float[] data;

		public RasterFloatDem(int lonResolution, int latResolution, int lonOffset, int latOffset, int lonLength, int latLength)
			: base(lonResolution, latResolution, lonOffset, latOffset, lonLength, latLength) {
			this.data = new float[base.LonLength * base.LatLength];
		}

		public static RasterFloatDem FromRasterDem(IRasterDem sourceDem) {
			RasterFloatDem newDem = new RasterFloatDem(sourceDem.LonResolution, sourceDem.LatResolution, sourceDem.LonOffset, sourceDem.LatOffset, sourceDem.LonLength, sourceDem.LatLength);
			newDem.CopyElevationPointsFrom(sourceDem);
			return newDem;
		}

		public override double GetElevation(int x, int y) {
			// Cell (x, y) sits at x + y * LonLength, e.g. (3, 2) with 201 columns is index 405.
			float elevation = this.data[x + y * base.LonLength];
			if (elevation != float.MinValue) {
				return elevation;
			}
			else {
				return double.MinValue;
			}
		}

		public override void SetElevation(int x, int y, double elevation) {
			float elevationFloat;
			// Casting double.MinValue to float would give negative infinity, so the no-data value
			// is stored as float.MinValue instead.
			if (elevation == double.MinValue) {
				elevationFloat = float.MinValue;
			}
			else {
				elevationFloat = (float)elevation;
			}
			this.data[x + y * base.LonLength] = elevationFloat;
		}

		public override object Clone() {
			RasterFloatDem clone = new RasterFloatDem(base.LonResolution, base.LatResolution, base.LonOffset, base.LatOffset, base.LonLength, base.LatLength);
			// The clone gets its own copy of the array, so writes to either DEM leave the other
			// unchanged.
			clone.data = (float[])this.data.Clone();
			return clone;
		}
	}
}
