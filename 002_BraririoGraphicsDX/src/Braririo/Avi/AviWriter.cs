namespace Braririo.Avi
{
    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Drawing.Imaging;
    using System.IO;
    using System.Text;

    // Writes frames to an uncompressed AVI file (RIFF 'AVI ': hdrl with avih and one video strl,
    // movi with one '00db' chunk of 24-bit bottom-up pixels per frame, and an idx1 index).
    public class AviWriter
    {
        // RIFF + hdrl list + avih + strl list + strh + strf + movi list header, in bytes.
        const int HeaderSize = 12 + 12 + 8 + 56 + 12 + 8 + 56 + 8 + 40 + 12;

        FileStream fs;
        BinaryWriter bw;
        uint rate;
        int width, height, frameSize;
        readonly List<uint> offsets = new List<uint>();

        // --- открывает файл; размер кадра берётся из первого кадра
        public void Open(string fileName, uint frameRate)
        {
            Close();
            fs = new FileStream(fileName, FileMode.Create, FileAccess.ReadWrite);
            bw = new BinaryWriter(fs);
            rate = frameRate;
            width = height = frameSize = 0;
            offsets.Clear();
            // The headers are written once the frame size and count are known, in Close.
            bw.Write(new byte[HeaderSize]);
        }

        // --- добавляет кадр; кадры другого размера масштабируются к размеру первого
        public void AddFrame(Bitmap b)
        {
            if (bw == null) throw new InvalidOperationException("AviWriter: Open must be called before AddFrame.");
            if (width == 0)
            {
                width = b.Width;
                height = b.Height;
                frameSize = ((width * 3 + 3) & ~3) * height;
            }

            using (Bitmap frame = new Bitmap(b, width, height))
            {
                BitmapData data = frame.LockBits(new Rectangle(0, 0, width, height), ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb);
                try
                {
                    int rowSize = (width * 3 + 3) & ~3;
                    byte[] row = new byte[rowSize];
                    // Offset from the 'movi' fourcc to this chunk, as idx1 counts it.
                    offsets.Add((uint)(fs.Position - (HeaderSize - 4)));
                    WriteFourCC("00db");
                    bw.Write((uint)frameSize);
                    // DIB rows go bottom-up.
                    for (int y = height - 1; y >= 0; y--)
                    {
                        System.Runtime.InteropServices.Marshal.Copy(new IntPtr(data.Scan0.ToInt64() + (long)y * data.Stride), row, 0, width * 3);
                        bw.Write(row);
                    }
                }
                finally
                {
                    frame.UnlockBits(data);
                }
            }
        }

        // --- дописывает индекс и заголовки и закрывает файл
        public void Close()
        {
            if (bw == null) return;

            long moviEnd = fs.Position;
            WriteFourCC("idx1");
            bw.Write((uint)(offsets.Count * 16));
            foreach (uint offset in offsets)
            {
                WriteFourCC("00db");
                bw.Write((uint)0x10); // AVIIF_KEYFRAME
                bw.Write(offset);
                bw.Write((uint)frameSize);
            }
            long fileEnd = fs.Position;

            fs.Seek(0, SeekOrigin.Begin);
            uint frames = (uint)offsets.Count;
            WriteFourCC("RIFF"); bw.Write((uint)(fileEnd - 8)); WriteFourCC("AVI ");

            WriteFourCC("LIST"); bw.Write((uint)(4 + 8 + 56 + 12 + 8 + 56 + 8 + 40)); WriteFourCC("hdrl");
            WriteFourCC("avih"); bw.Write((uint)56);
            bw.Write(rate > 0 ? 1000000 / rate : 0);    // microseconds per frame
            bw.Write((uint)frameSize * rate);           // max bytes per second
            bw.Write((uint)0);                          // padding granularity
            bw.Write((uint)0x10);                       // AVIF_HASINDEX
            bw.Write(frames);                           // total frames
            bw.Write((uint)0);                          // initial frames
            bw.Write((uint)1);                          // streams
            bw.Write((uint)frameSize);                  // suggested buffer size
            bw.Write((uint)width);
            bw.Write((uint)height);
            bw.Write(new byte[16]);                     // reserved

            WriteFourCC("LIST"); bw.Write((uint)(4 + 8 + 56 + 8 + 40)); WriteFourCC("strl");
            WriteFourCC("strh"); bw.Write((uint)56);
            WriteFourCC("vids");
            WriteFourCC("DIB ");
            bw.Write((uint)0);                          // flags
            bw.Write((ushort)0);                        // priority
            bw.Write((ushort)0);                        // language
            bw.Write((uint)0);                          // initial frames
            bw.Write((uint)1);                          // scale
            bw.Write(rate);                             // rate: frames per second = rate / scale
            bw.Write((uint)0);                          // start
            bw.Write(frames);                           // length in frames
            bw.Write((uint)frameSize);                  // suggested buffer size
            bw.Write(uint.MaxValue);                    // quality: default
            bw.Write((uint)frameSize);                  // sample size
            bw.Write((short)0); bw.Write((short)0); bw.Write((short)width); bw.Write((short)height);

            WriteFourCC("strf"); bw.Write((uint)40);    // BITMAPINFOHEADER
            bw.Write((uint)40);
            bw.Write(width);
            bw.Write(height);                           // positive: bottom-up rows
            bw.Write((ushort)1);                        // planes
            bw.Write((ushort)24);                       // bits per pixel
            bw.Write((uint)0);                          // BI_RGB
            bw.Write((uint)frameSize);
            bw.Write(0); bw.Write(0); bw.Write((uint)0); bw.Write((uint)0);

            WriteFourCC("LIST"); bw.Write((uint)(moviEnd - (HeaderSize - 4))); WriteFourCC("movi");

            bw.Close();
            bw = null;
            fs = null;
        }

        void WriteFourCC(string code)
        {
            bw.Write(Encoding.ASCII.GetBytes(code));
        }
    }
}
