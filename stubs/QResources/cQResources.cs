// Stand-in for the QResources icon library (QResources.cQResources). The program's own GPS
// icon artwork is not in this tree, so each built-in symbol is a plain placeholder square.
// Custom icons are read for real: from the bitmap strip the program names (square tiles side by
// side, magenta transparent) and from a folder of image files beside it.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Windows.Forms;

namespace QResources
{
    public class cQResources : IDisposable
    {
        // Built-in symbol names; key of each: "icons<size>x<size>.<name>.png".
        private static readonly string[] InternalNames =
        {
            "arrow", "boat", "bridge", "camp", "car", "church", "danger", "fish", "flag", "fuel",
            "geocache", "hotel", "house", "info", "parking", "photo", "pin", "restaurant", "star",
            "summit", "trailhead", "viewpoint", "water", "waypoint"
        };

        private static readonly string[] ImageExtensions = { ".bmp", ".png", ".gif", ".jpg", ".jpeg", ".ico" };

        // Custom icons by key (a file name with extension) as encoded image bytes, in load order.
        private readonly List<KeyValuePair<string, byte[]>> mCustom = new List<KeyValuePair<string, byte[]>>();

        /// <summary>The built-in icons at size x size pixels, or the custom icons for a size of -1.</summary>
        public ImageList GetIcons(int size)
        {
            var list = new ImageList { ColorDepth = ColorDepth.Depth32Bit };
            if (size == -1)
            {
                list.ImageSize = new Size(16, 16);
                foreach (var item in mCustom)
                {
                    Image image = Decode(item.Value);
                    if (image != null) list.Images.Add(item.Key, image);
                }
            }
            else
            {
                list.ImageSize = new Size(size, size);
                foreach (string name in InternalNames)
                    list.Images.Add(InternalKey(size, name), Placeholder(size));
            }
            return list;
        }

        /// <summary>The built-in icon of a key from GetIcons, drawn at size; Nothing for an unknown key.</summary>
        public Image GetInternalIconFromKey(int size, string key)
        {
            if (string.IsNullOrEmpty(key)) return null;
            string name = key;
            int firstDot = name.IndexOf('.');
            if (name.StartsWith("icons", StringComparison.OrdinalIgnoreCase) && firstDot > 0) name = name.Substring(firstDot + 1);
            if (name.EndsWith(".png", StringComparison.OrdinalIgnoreCase)) name = name.Substring(0, name.Length - 4);
            return GetInternalIconFromSymbolName(size, name);
        }

        /// <summary>The built-in icon of a symbol name (any case), drawn at size; Nothing for an unknown name.</summary>
        public Image GetInternalIconFromSymbolName(int size, string symbolName)
        {
            foreach (string name in InternalNames)
            {
                if (string.Equals(name, symbolName, StringComparison.OrdinalIgnoreCase)) return Placeholder(size);
            }
            return null;
        }

        public byte[] GetCustomIconBytesFromKey(string key)
        {
            foreach (var item in mCustom)
            {
                if (string.Equals(item.Key, key, StringComparison.OrdinalIgnoreCase)) return item.Value;
            }
            return null;
        }

        /// <summary>The custom icon whose key without its extension is the symbol name (any case).</summary>
        public byte[] GetCustomIconBytesFromSymbolName(string symbolName)
        {
            foreach (var item in mCustom)
            {
                if (string.Equals(Path.GetFileNameWithoutExtension(item.Key), symbolName, StringComparison.OrdinalIgnoreCase)) return item.Value;
            }
            return null;
        }

        /// <summary>
        /// Loads the custom icons: tile n of the strip at iconsPath becomes "Custom n.png", and each
        /// image file in the folder of the same name without extension is taken under its file name.
        /// A path that is a folder is read as that folder. Missing files leave the set empty.
        /// </summary>
        public void PrepareCustomIcons(string iconsPath)
        {
            mCustom.Clear();
            if (string.IsNullOrEmpty(iconsPath)) return;
            if (File.Exists(iconsPath)) LoadStrip(iconsPath);
            string folder = Directory.Exists(iconsPath) ? iconsPath : Path.Combine(Path.GetDirectoryName(iconsPath) ?? "", Path.GetFileNameWithoutExtension(iconsPath));
            if (Directory.Exists(folder))
            {
                var files = new List<string>(Directory.GetFiles(folder));
                files.Sort(StringComparer.OrdinalIgnoreCase);
                foreach (string file in files)
                {
                    if (Array.IndexOf(ImageExtensions, Path.GetExtension(file).ToLowerInvariant()) < 0) continue;
                    byte[] bytes = File.ReadAllBytes(file);
                    using (Image image = Decode(bytes))
                    {
                        if (image != null) mCustom.Add(new KeyValuePair<string, byte[]>(Path.GetFileName(file), bytes));
                    }
                }
            }
        }

        public void Dispose()
        {
            mCustom.Clear();
        }

        private void LoadStrip(string file)
        {
            using (var strip = new Bitmap(file))
            {
                int tile = strip.Height;
                if (tile <= 0) return;
                for (int n = 0; (n + 1) * tile <= strip.Width; n++)
                {
                    using (var icon = strip.Clone(new Rectangle(n * tile, 0, tile, tile), PixelFormat.Format32bppArgb))
                    using (var ms = new MemoryStream())
                    {
                        icon.MakeTransparent(Color.FromArgb(255, 0, 255));
                        icon.Save(ms, ImageFormat.Png);
                        mCustom.Add(new KeyValuePair<string, byte[]>("Custom " + n + ".png", ms.ToArray()));
                    }
                }
            }
        }

        private static string InternalKey(int size, string name)
        {
            return "icons" + size + "x" + size + "." + name + ".png";
        }

        private static Image Placeholder(int size)
        {
            if (size <= 0) size = 16;
            var bmp = new Bitmap(size, size, PixelFormat.Format32bppArgb);
            using (var g = Graphics.FromImage(bmp))
            using (var pen = new Pen(Color.Gray))
            {
                g.Clear(Color.WhiteSmoke);
                g.DrawRectangle(pen, 0, 0, size - 1, size - 1);
            }
            return bmp;
        }

        private static Image Decode(byte[] bytes)
        {
            try
            {
                using (var ms = new MemoryStream(bytes))
                using (var image = Image.FromStream(ms))
                {
                    return new Bitmap(image);
                }
            }
            catch (ArgumentException)
            {
                return null;
            }
        }
    }
}
