using System;
using System.Drawing;
using Brejc.Geometry;

namespace ReliefShading {
	/// <summary>
	/// The shaded image and the grid coordinates of its left-bottom and right-top pixels.
	/// Disposing it disposes the image.
	/// </summary>
	public class ReliefShadingResult : IDisposable {
		public Image ShadedImage { get; set; }
		public Point2<decimal> LbPixelCoords { get; set; }
		public Point2<decimal> RtPixelCoords { get; set; }

		public void Dispose() {
			if (this.ShadedImage != null) {
				this.ShadedImage.Dispose();
				this.ShadedImage = null;
			}
		}
	}
}
