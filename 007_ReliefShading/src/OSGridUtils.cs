using System;
using Brejc.Geometry;

namespace ReliefShading {
	/// <summary>
	/// Static helper that converts national-grid easting and northing to longitude and latitude in
	/// degrees.
	/// </summary>
	public sealed class OSGridUtils {
		public static Point2<double> OSGridToLatLong(double easting, double northing) {
			//The two main variables (easting & northing)
			double E = easting;
			double N = northing;
			//Some other values we need (Equatorial Radius and Polar Radius)
			double a = 6377563.396; //Equatorial Radius
			double b = 6356256.91; //Polar Radius
			//Some other values we need (The Central Meridian's Scale Factor and True Origin)
			double F0 = 0.9996012717;
			double lat0 = 49 * Math.PI / 180;
			double lon0 = -2 * Math.PI / 180;
			double N0 = -100000;
			double E0 = 400000;
			//Some other values we need (Intermediate Values)
			double e2 = 1.0 - (b * b) / (a * a);
			double n = (a - b) / (a + b);
			double n2 = n * n;
			double n3 = n * n * n;
			double lat = lat0;
			double M = 0.0;
			// Iterates latitude until the meridional arc M matches the northing to within 0.00001
			// m, starting from the true-origin latitude.
			do {
				// Each pass adds the remaining northing error, divided by the scaled equatorial
				// radius, as a latitude correction.
				lat = (N - N0 - M) / (a * F0) + lat;
				var Ma = (1.0 + n + (5.0 / 4.0) * n2 + (5.0 / 4.0) * n3) * (lat - lat0);
				var Mb = (3 * n + 3 * n * n + (21.0 / 8.0) * n3) * Math.Sin(lat - lat0) * Math.Cos(lat + lat0);
				var Mc = ((15.0 / 8.0) * n2 + (15.0 / 8.0) * n3) * Math.Sin(2.0 * (lat - lat0)) * Math.Cos(2.0 * (lat + lat0));
				var Md = (35.0 / 24.0) * n3 * Math.Sin(3 * (lat - lat0)) * Math.Cos(3 * (lat + lat0));
				M = b * F0 * (Ma - Mb + Mc - Md);
			} while (N - N0 - M >= 0.00001);
			//Now we have access to an accurate Northing we can begin work out Latitude and Longitude
			//Some more intermediate value calculations
			double cosLat = Math.Cos(lat);
			double sinLat = Math.Sin(lat);
			double nu = a * F0 / Math.Sqrt(1 - e2 * sinLat * sinLat);
			double rho = a * F0 * (1 - e2) / Math.Pow(1 - e2 * sinLat * sinLat, 1.5);
			double eta2 = nu / rho - 1;
			double tanLat = Math.Tan(lat);
			double tan2lat = tanLat * tanLat;
			double tan4lat = tan2lat * tan2lat;
			double tan6lat = tan4lat * tan2lat;
			double secLat = 1.0 / cosLat;
			double nu3 = nu * nu * nu;
			double nu5 = nu3 * nu * nu;
			double nu7 = nu5 * nu * nu;
			// Series coefficients for the latitude and longitude expansions in powers of the
			// distance from the central meridian.
			double VII = tanLat / (2 * rho * nu);
			double VIII = tanLat / (24 * rho * nu3) * (5 + 3 * tan2lat + eta2 - 9 * tan2lat * eta2);
			double IX = tanLat / (720 * rho * nu5) * (61 + 90 * tan2lat + 45 * tan4lat);
			double X = secLat / nu;
			double XI = secLat / (6 * nu3) * (nu / rho + 2 * tan2lat);
			double XII = secLat / (120 * nu5) * (5 + 28 * tan2lat + 24 * tan4lat);
			double XIIA = secLat / (5040 * nu7) * (61 + 662 * tan2lat + 1320 * tan4lat + 720 * tan6lat);
			//Finally we can output the Latitude and Longitude!
			double dE = (E - E0);
			double dE2 = dE * dE;
			double dE3 = dE2 * dE;
			double dE4 = dE2 * dE2;
			double dE5 = dE3 * dE2;
			double dE6 = dE4 * dE2;
			double dE7 = dE5 * dE2;
			lat = lat - VII * dE2 + VIII * dE4 - IX * dE6;
			double dLon = lon0 + X * dE - XI * dE3 + XII * dE5 - XIIA * dE7;
			// Returned as X = longitude and Y = latitude, both in degrees.
			return new Point2<double>(GeometryUtils.Rad2Deg(dLon), GeometryUtils.Rad2Deg(lat));
		}

		private OSGridUtils() {
		}
	}
}
