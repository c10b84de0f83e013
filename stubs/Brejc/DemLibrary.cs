// Stand-in for Brejc.DemLibrary: the raster elevation model base and the shaded-relief image
// generator that 007_ReliefShading calls. The hill-shade is computed here from the elevations.
using System;
using System.Drawing;
using System.Drawing.Imaging;
using Brejc.DemLibrary.Shading;
using Brejc.Geometry;

namespace Brejc.DemLibrary
{
    /// <summary>
    /// A grid of LonLength x LatLength elevations; x runs east, y runs north. The resolutions are
    /// cells per degree, the offsets the grid origin in cells.
    /// </summary>
    public interface IRasterDem
    {
        int LonResolution { get; }
        int LatResolution { get; }
        int LonOffset { get; }
        int LatOffset { get; }
        int LonLength { get; }
        int LatLength { get; }

        /// <summary>double.MinValue marks a cell without data.</summary>
        double GetElevation(int x, int y);
    }

    [Serializable]
    public abstract class RasterDemBase : IRasterDem, ICloneable
    {
        protected RasterDemBase(int lonResolution, int latResolution, int lonOffset, int latOffset, int lonLength, int latLength)
        {
            LonResolution = lonResolution;
            LatResolution = latResolution;
            LonOffset = lonOffset;
            LatOffset = latOffset;
            LonLength = lonLength;
            LatLength = latLength;
        }

        public int LonResolution { get; }
        public int LatResolution { get; }
        public int LonOffset { get; }
        public int LatOffset { get; }
        public int LonLength { get; }
        public int LatLength { get; }

        public abstract double GetElevation(int x, int y);

        public abstract void SetElevation(int x, int y, double elevation);

        public abstract object Clone();

        /// <summary>Copies every cell of a grid of the same size.</summary>
        public void CopyElevationPointsFrom(IRasterDem sourceDem)
        {
            for (int y = 0; y < LatLength; y++)
                for (int x = 0; x < LonLength; x++)
                    SetElevation(x, y, sourceDem.GetElevation(x, y));
        }
    }

    public class ShadingParameters
    {
        /// <summary>0..1: the opacity of the darkest shade.</summary>
        public double ShadingIntensity { get; set; }
    }

    public static class DemProcessor
    {
        // Metres in one degree of latitude on a sphere of radius 6360 km.
        private const double MetresPerDegree = 6360000.0 * 2 * Math.PI / 360;

        /// <summary>
        /// Hill-shades the grid as a black overlay whose opacity is the method's shade times the
        /// intensity, north up. The border cells have no full neighbourhood and are left out, so
        /// the image is (LonLength - 2) x (LatLength - 2) pixels and pixel (0, 0) is cell
        /// (1, LatLength - 2).
        /// </summary>
        public static Image GenerateShadedReliefImage(IRasterDem dem, IShadingMethod shadingMethod, ShadingParameters shadingParameters)
        {
            if (shadingMethod == null) throw new ArgumentNullException(nameof(shadingMethod));
            // Cells are taken as square on the ground, LatResolution of them to a degree of
            // latitude (a length that needs no latitude to be known).
            double cell = MetresPerDegree / dem.LatResolution;
            int width = dem.LonLength - 2, height = dem.LatLength - 2;
            var bitmap = new Bitmap(width, height, PixelFormat.Format32bppArgb);
            for (int row = 0; row < height; row++)
            {
                int y = dem.LatLength - 2 - row;
                for (int col = 0; col < width; col++)
                {
                    int x = col + 1;
                    double[] z = new double[9];
                    bool missing = false;
                    for (int k = 0; k < 9; k++)
                    {
                        z[k] = dem.GetElevation(x - 1 + k % 3, y + 1 - k / 3);
                        missing |= z[k] == double.MinValue;
                    }
                    if (missing)
                    {
                        bitmap.SetPixel(col, row, Color.Transparent);
                        continue;
                    }
                    // Horn's gradient over the 3x3 cells (z[0] north-west ... z[8] south-east).
                    double dzdx = ((z[2] + 2 * z[5] + z[8]) - (z[0] + 2 * z[3] + z[6])) / (8 * cell);
                    double dzdy = ((z[0] + 2 * z[1] + z[2]) - (z[6] + 2 * z[7] + z[8])) / (8 * cell);
                    double slope = Math.Atan(Math.Sqrt(dzdx * dzdx + dzdy * dzdy));
                    // The compass direction the slope faces (downhill), clockwise from north.
                    double aspect = Math.Atan2(-dzdx, -dzdy);
                    double shade = shadingMethod.CalculateShade(slope, aspect);
                    int alpha = (int)Math.Round(255 * Math.Max(0, Math.Min(1, shade * shadingParameters.ShadingIntensity)));
                    bitmap.SetPixel(col, row, Color.FromArgb(alpha, 0, 0, 0));
                }
            }
            return bitmap;
        }
    }
}

namespace Brejc.DemLibrary.Shading
{
    public interface IShadingMethod
    {
        /// <summary>
        /// The darkness (0 lit .. 1 darkest) of a surface with the given slope (radians from
        /// level) facing the given compass direction (radians clockwise from north).
        /// </summary>
        double CalculateShade(double slope, double aspect);
    }

    /// <summary>
    /// Light from the north-west; level ground and slopes facing the light stay clear, slopes
    /// turned away darken with their steepness and with how far they turn from the light.
    /// </summary>
    public class IgorShadingMethod : IShadingMethod
    {
        private const double LightAzimuth = 315;

        public double CalculateShade(double slope, double aspect)
        {
            double turn = Math.Abs(Math.IEEERemainder(aspect - GeometryUtils.Deg2Rad(LightAzimuth), 2 * Math.PI));
            return slope / (Math.PI / 2) * (turn / Math.PI);
        }
    }
}
