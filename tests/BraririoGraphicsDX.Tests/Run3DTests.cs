// Tests of Braririo.Run3D.Main as 004_Zennoza's frm3DView drives it. The device needs a window
// handle, so these run under an X display (xvfb-run).
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Braririo.Run3D;
using Xunit;

public class Run3DTests : IDisposable
{
    readonly string dir = Path.Combine(Path.GetTempPath(), "b3d_" + Guid.NewGuid().ToString("N"));
    readonly Form form = new Form { ClientSize = new Size(64, 48) };
    readonly Main main = new Main();

    public Run3DTests()
    {
        Directory.CreateDirectory(dir);
    }

    public void Dispose()
    {
        main.Dispose();
        form.Dispose();
        Directory.Delete(dir, true);
    }

    // A 6 x 6 grid of 16-bit heights (AltType "short", rows from the top edge) over 0..60 at
    // resolution 10: 900 in the top-left corner, 600 at row 2 column 3, row*10+col elsewhere.
    string WriteDmt()
    {
        string file = Path.Combine(dir, "area.dmt");
        using (var w = new BinaryWriter(File.Create(file)))
            for (int r = 0; r < 6; r++)
                for (int c = 0; c < 6; c++)
                    w.Write((short)(r == 0 && c == 0 ? 900 : r == 2 && c == 3 ? 600 : r * 10 + c));
        return file;
    }

    static MemoryStream Texture()
    {
        var ms = new MemoryStream();
        using (var b = new Bitmap(8, 8)) b.Save(ms, System.Drawing.Imaging.ImageFormat.Bmp);
        ms.Seek(0, SeekOrigin.Begin);
        return ms;
    }

    // Init, LoadDmt and LoadTerrain over the inner 4 x 4 samples (10..50), then one render.
    void OpenView()
    {
        string err = "";
        Assert.True(main.Init(form.Handle, ref err), err);
        Assert.True(main.LoadDmt(0, 0, 60, 60, 6, 6, 10, "short", WriteDmt(), ref err), err);
        Assert.True(main.SetViewProperties(3, 2, ref err), err);
        using (var tex = Texture())
            Assert.True(main.LoadTerrain(10, 10, 50, 50, tex, ref err), err);
        Assert.True(main.Render(1f, ref err), err);
    }

    [Fact]
    public void LoadTerrainReadsHeightsOfTheRequestedWindowOnly()
    {
        OpenView();
        Assert.Equal(4, main.rawX);
        Assert.Equal(4, main.rawZ);
        // 900 lies outside the window; 600 is the highest sample inside it.
        Assert.Equal(600f, main.max_alt);
        string err = "";
        // A window deeper than wide (3 x 4 samples) loads too: each row of vertices is 3 long.
        using (var tex = Texture())
            Assert.True(main.LoadTerrain(10, 10, 40, 50, tex, ref err), err);
        Assert.Equal(3, main.rawX);
        Assert.Equal(4, main.rawZ);
        Assert.True(main.CloseDmt(ref err), err);
    }

    [Fact]
    public void LoadDmtReportsAMissingFile()
    {
        string err = "";
        Assert.False(main.LoadDmt(0, 0, 60, 60, 6, 6, 10, "short", Path.Combine(dir, "none.dmt"), ref err));
        Assert.Contains("LoadDmt", err);
    }

    [Fact]
    public void CameraMovesAndReportsHeadingAltitudeAndPitch()
    {
        OpenView();
        // The camera starts at the highest point (600 / alt_scale 60 = 10 units), facing north.
        Assert.Equal(600.0, main.Get2dCameraAltitude(), 3);
        Assert.Equal(0.0, main.Get2dCameraDirection(true), 3);

        main.MoveCameraPosition("Q", 1);      // up 2 units = 120
        main.MoveCameraView(50, 40);          // 50/5 = 10 degrees right; 40/5/4 = 2 degrees up
        string err = "";
        Assert.True(main.Render(1f, ref err), err);

        Assert.Equal(720.0, main.Get2dCameraAltitude(), 3);
        Assert.Equal(10.0, main.Get2dCameraDirection(true), 3);
        Assert.Equal(2.0, main.Get2dCameraPitch(), 3);

        // Facing east on the map, a step right (2 units of 10 m) goes 20 m south.
        main.MoveCameraView(400, 0);
        Assert.True(main.Render(1f, ref err), err);
        double x0 = 0, y0 = 0, x1 = 0, y1 = 0;
        main.Get2dCameraPosition(ref x0, ref y0);
        main.MoveCameraPosition("D", 1);
        Assert.True(main.Render(1f, ref err), err);
        main.Get2dCameraPosition(ref x1, ref y1);
        Assert.Equal(x0, x1, 3);
        Assert.Equal(y0 - 20, y1, 3);
    }

    [Fact]
    public void SaveToBmpFileWritesTheRenderedView()
    {
        main.bgndColor = Color.FromArgb(10, 20, 30);
        OpenView();
        string file = Path.Combine(dir, "view.bmp");
        main.SaveToBmpFile(file);
        using (var b = new Bitmap(file))
        {
            Assert.Equal(form.ClientSize, b.Size);
            Assert.Equal(Color.FromArgb(10, 20, 30).ToArgb(), b.GetPixel(5, 5).ToArgb());
        }
    }

    [Fact]
    public void RecordingWritesAnAviWithOneFramePerImage()
    {
        string err = "";
        Assert.True(main.Init(form.Handle, ref err), err);
        string file = Path.Combine(dir, "rec.avi");
        main.StartRecording(file, 25);
        for (int i = 0; i < 3; i++)
            using (var b = new Bitmap(16, 8)) main.ImageToRecording(b);
        main.StopRecording();

        byte[] avi = File.ReadAllBytes(file);
        Assert.Equal("RIFF", System.Text.Encoding.ASCII.GetString(avi, 0, 4));
        Assert.Equal(avi.Length - 8, BitConverter.ToInt32(avi, 4));
        Assert.Equal("avih", System.Text.Encoding.ASCII.GetString(avi, 24, 4));
        Assert.Equal(3, BitConverter.ToInt32(avi, 48));     // avih total frames
        Assert.Equal(16, BitConverter.ToInt32(avi, 64));    // avih width
        Assert.Equal(3, BitConverter.ToInt32(avi, 140));    // strh length
    }
}
