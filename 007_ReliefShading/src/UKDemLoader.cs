/*
 * Reads a tab-separated text file of easting, northing and elevation lines into a UKRasterDem.
 * LoadDem runs three steps in fixed order: LoadBoundaryInfo finds the bounds and cell size,
 * CreateRaster sizes the raster from them, and LoadElevationData reopens the file to fill the
 * cells. All state lives in fields, so each call overwrites the previous one's.
 */
using System;
using ReliefShading;
using System.IO;
using Brejc.DemLibrary;
using Brejc.Geometry;
using System.Globalization;

namespace ReliefShading {
	public class UKDemLoader {
		private Bounds2Decimal boundaries;
		private UKRasterDem dem;
		private string demDataFileName;
		private decimal resolutionInMeters;

		public UKRasterDem LoadDem(string demDataFileName) {
			this.demDataFileName = demDataFileName;
			LoadBoundaryInfo();
			CreateRaster();
			LoadElevationData();
			return dem;
		}

		/// <summary>
		/// The first point gives MinX and MaxY, and the X step to the second point gives the cell
		/// size. The last line gives MaxX and MinY.
		/// </summary>
		private void LoadBoundaryInfo() {
			using (Stream reader = File.OpenRead(demDataFileName)) {
				long length = reader.Length;
				using (StreamReader streamReader = new StreamReader(reader)) {
					Point3<decimal> pt1 = ParseElevationLine(streamReader.ReadLine());
					Point3<decimal> pt2 = ParseElevationLine(streamReader.ReadLine());
					boundaries = new Bounds2Decimal();
					boundaries.MinX = pt1.X;
					boundaries.MaxY = pt1.Y;
					resolutionInMeters = pt2.X - pt1.X;
					long cursorPosition = Math.Min(1000, length);
					Point3<decimal> lastPt = ParseLastPoint(reader, streamReader, cursorPosition);
					boundaries.MaxX = lastPt.X;
					boundaries.MinY = lastPt.Y;
				}
			}
		}

		private Point3<decimal> ParseLastPoint(Stream stream, StreamReader reader, long cursorPosition) {
			string lastLine = null;
			// Starts at most 1000 bytes before the end and reads forward, keeping the final line.
			// A tail with no lines throws.
			stream.Seek(-cursorPosition, System.IO.SeekOrigin.End);
			while (true) {
				string line = reader.ReadLine();
				if (line == null) break;
				lastLine = line;
			}
			if (lastLine == null) {
				throw new InvalidOperationException();
			}
			return ParseElevationLine(lastLine);
		}

		private void CreateRaster() {
			decimal y = boundaries.Center.Y;
			decimal x = boundaries.Center.X;
			double lat = OSGridUtils.OSGridToLatLong((double)x, (double)y).Y;
			// Metres per degree on a 6360 km sphere: about 111003 along a meridian. At latitude
			// 54°, cosine scaling gives about 65246 along the parallel.
			double earthCircumInLatitude = 6360 * 1000 * 2 * Math.PI;
			double earthCircumAtLatitude = Math.Cos(GeometryUtils.Deg2Rad(lat)) * earthCircumInLatitude;
			double earthCircumDegreeInLatitude = earthCircumAtLatitude / 360;
			double earthCircumDegreeInLongitude = earthCircumInLatitude / 360;
			// Cell counts include both edges: X from 400000 to 410000 with 50 m cells gives 201
			// columns.
			dem = new UKRasterDem(
				resolutionInMeters,
				(int)earthCircumDegreeInLatitude,
				(int)earthCircumDegreeInLongitude,
				boundaries,
				(int)(boundaries.DeltaX / resolutionInMeters) + 1,
				(int)(boundaries.DeltaY / resolutionInMeters) + 1
			);
		}

		private void LoadElevationData() {
			using (Stream reader = File.OpenRead(this.demDataFileName)) {
				using (StreamReader streamReader = new StreamReader(reader)) {
					while (true) {
						string line = streamReader.ReadLine();
						if (line == null) break;
						Point3<decimal> pt = ParseElevationLine(line);
						try {
							// Row 0 is the southern edge. A point at MinX + 150 with 50 m cells
							// lands in column 3. Any exception from this call is printed and that
							// line is skipped.
							dem.SetElevation((int)((pt.X - boundaries.MinX) / resolutionInMeters), (int)((pt.Y - boundaries.MinY) / resolutionInMeters), (double)pt.Z);
						}
						catch (Exception exc) {
							Console.WriteLine(exc);
						}
					}
				}
			}
		}

		private Point3<decimal> ParseElevationLine(string line) {
			string[] lineParts = line.Split('\t');
			decimal x = decimal.Parse(lineParts[0], CultureInfo.InvariantCulture);
			decimal y = decimal.Parse(lineParts[1], CultureInfo.InvariantCulture);
			decimal z = decimal.Parse(lineParts[2], CultureInfo.InvariantCulture);
			return new Point3<decimal>(x, y, z);
		}
	}
}
