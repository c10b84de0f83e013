using System;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using ReliefShading;
using Xunit;

// The console path: ReliefShading.exe FILE [MethodPrefix] [intensity] in a scratch folder.
public class ConsoleTests : IDisposable
{
    readonly string dir = Path.Combine(Path.GetTempPath(), "relief" + Guid.NewGuid().ToString("N"));
    readonly string oldDir = Environment.CurrentDirectory;

    public ConsoleTests() { Directory.CreateDirectory(dir); Environment.CurrentDirectory = dir; }

    public void Dispose() { Environment.CurrentDirectory = oldDir; Directory.Delete(dir, true); }

    // A cone 400 m high, its foot 8 cells from the top, on a 21 x 21 grid at 50 m from (400000, 299000) to (401000, 300000), written as 004's
    // DrawShadedRelief writes it: rows from north to south, x, y and z tab-separated.
    static string WriteCone(Func<int, string> line = null)
    {
        var lines = from r in Enumerable.Range(0, 21) from c in Enumerable.Range(0, 21)
                    let z = Math.Max(0, 400 - 50 * Math.Sqrt((c - 10) * (c - 10) + (r - 10) * (r - 10)))
                    select string.Format(CultureInfo.InvariantCulture, "{0}\t{1}\t{2}", 400000 + 50 * c, 300000 - 50 * r, z);
        File.WriteAllLines("cone.txt", lines.Select((l, i) => line?.Invoke(i) ?? l));
        return "cone.txt";
    }

    [Fact]
    public void ConeIsShadedOnItsSideAwayFromTheLight()
    {
        Program.Main(new[] { WriteCone(), "Igor", "1" });

        using (var png = new Bitmap("shading.png"))
        {
            Assert.Equal(new Size(19, 19), png.Size);
            int northWest = png.GetPixel(4, 4).A, southEast = png.GetPixel(14, 14).A;
            Assert.Equal(0, northWest);
            Assert.True(southEast > 100, "south-east flank alpha " + southEast);
            Assert.Equal(0, png.GetPixel(0, 0).A);   // level ground beyond the cone's foot
        }
        var bounds = File.ReadAllLines("shading_bounds.txt").Select(decimal.Parse);
        Assert.Equal(new decimal[] { 400050, 299050, 400950, 299950 }, bounds);
    }

    [Fact]
    public void MissingFileArgumentIsRefused()
    {
        Assert.Throws<ArgumentException>(() => Program.Main(new string[0]));
    }

    [Fact]
    public void MalformedLineStopsTheRunBeforeAnyOutput()
    {
        var file = WriteCone(i => i == 200 ? "400050 299500 12" : null);
        Assert.Throws<FormatException>(() => Program.Main(new[] { file }));
        Assert.False(File.Exists("shading.png"));
    }
}
