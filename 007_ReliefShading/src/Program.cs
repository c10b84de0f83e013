/*
 * Command-line entry point. It takes a DEM file path, an optional shading method name and an
 * optional intensity, and runs DefaultReliefShader. It then writes shading.png and
 * shading_bounds.txt to the working directory.
 */
using System;
using Brejc.DemLibrary.Shading;
using System.IO;
using System.Globalization;
using System.Drawing.Imaging;

namespace ReliefShading {
	public class Program {
		public static void Main(string[] args) {
			if (args.Length < 1)
				throw new ArgumentException("Too few arguments");

			string demFileName = args[0];
			IShadingMethod shadingMethod = new IgorShadingMethod();
			double shadingIntensity = 100.0 / 255.0;
			// A name such as Igor becomes Brejc.DemLibrary.Shading.IgorShadingMethod and is looked
			// up case-insensitively in that library's assembly.
			if (args.Length >= 2) {
				// ShadingMethod class cannot be the param
				shadingMethod = (IShadingMethod)typeof(IgorShadingMethod).Assembly.CreateInstance("Brejc.DemLibrary.Shading." + args[1] + "ShadingMethod", true);
			}
			if (args.Length >= 3) {
				// Parsed with the invariant culture, so the value needs a dot separator, e.g. 0.5.
				shadingIntensity = Double.Parse(args[2], CultureInfo.InvariantCulture);
			}

			IReliefShader reliefShader = new DefaultReliefShader(shadingMethod, shadingIntensity);
			Console.Out.WriteLine("Generating shading...");
			using (var shadingResult = reliefShader.GenerateReliefShading(demFileName)) {
				Console.Out.WriteLine("Saving bitmap file...");
				shadingResult.ShadedImage.Save("shading.png", ImageFormat.Png);
				// Four lines in order: left X, bottom Y, right X, top Y, each ending in a newline.
				var boundariesFileText = string.Format(
					"{0}{1}{2}{1}{3}{1}{4}{1}",
					shadingResult.LbPixelCoords.X,
					Environment.NewLine,
					shadingResult.LbPixelCoords.Y,
					shadingResult.RtPixelCoords.X,
					shadingResult.RtPixelCoords.Y
				);
				File.WriteAllText("shading_bounds.txt", boundariesFileText);
			}
			Console.Out.WriteLine("DONE");
		}
	}
}
