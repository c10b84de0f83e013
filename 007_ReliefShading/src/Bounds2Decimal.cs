/*
 * Mutable axis-aligned rectangle in decimal grid coordinates. UKDemLoader fills its edges, and the
 * raster keeps that same instance, so later setter calls change what the DEM reports.
 */
using System;
using Brejc.Geometry;

namespace ReliefShading {
	public class Bounds2Decimal {
		private decimal minX;
		private decimal minY;
		private decimal maxX;
		private decimal maxY;

		/// <summary>
		/// Midpoint of each axis, e.g. X from 400000 to 410000 gives 405000.
		/// </summary>
		public Point2<decimal> Center {
			get {
				return new Point2<decimal>((this.minX + this.maxX) / 2m, (this.minY + this.maxY) / 2m);
			}
		}

		public Decimal DeltaX {
			get {
				return this.maxX - this.minX;
			}
		}

		public Decimal DeltaY {
			get {
				return this.maxY - this.minY;
			}
		}

		public Decimal MinX {
			get {
				return this.minX;
			}
			set {
				this.minX = value;
			}
		}

		public Decimal MinY {
			get {
				return this.minY;
			}
			set {
				this.minY = value;
			}
		}

		public Decimal MaxX {
			get {
				return this.maxX;
			}
			set {
				this.maxX = value;
			}
		}

		public Decimal MaxY {
			get {
				return this.maxY;
			}
			set {
				this.maxY = value;
			}
		}
	}

}
