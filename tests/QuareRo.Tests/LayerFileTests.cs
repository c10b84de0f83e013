/*
 * Writes a project of layers, entities, points and typed attributes to a binary stream, reads it
 * back into the records and checks the copy, and checks that draw-type and style keys are unique.
 * Io holds either a writer or a reader, and each of its methods passes the same ref fields in one
 * fixed order, either writing their values or overwriting them from the stream. Project calls
 * Layer, Layer calls Ent, and Ent and Atrs walk their lists, so the nesting of counts and records
 * sets the byte layout.
 */
using System.Collections;
using System.IO;
using System.Linq;
using QuareRo;
using Xunit;
using static QuareRo.cLayers;

// An old project file in the field order that 004_Zennoza's cQuo1x.vb reads, written from the
// records and read back into them. Records are filled with the C# names (aBoolean ...), the reader
// tells attribute types apart by the names cQuo1x uses ([Boolean] ... Byte_Array).
public class LayerFileTests
{
    // Writes or reads every field in one order, so the writer and the reader cannot drift apart.
    sealed class Io
    {
        /// <summary>
        /// The constructor sets only one of w and r; W, true when the writer exists, picks the
        /// direction in every method.
        /// </summary>
        readonly BinaryWriter w; readonly BinaryReader r;
        public Io(Stream s, bool write) { if (write) w = new BinaryWriter(s); else r = new BinaryReader(s); }
        bool W => w != null;
        public void Flush() => w.Flush();
        public void S(ref string v) { if (W) w.Write(v ?? ""); else v = r.ReadString(); }
        public void I(ref int v) { if (W) w.Write(v); else v = r.ReadInt32(); }
        public void B(ref bool v) { if (W) w.Write(v); else v = r.ReadBoolean(); }
        public void D(ref double v) { if (W) w.Write(v); else v = r.ReadDouble(); }
        public void F(ref float v) { if (W) w.Write(v); else v = r.ReadSingle(); }
        /// <summary>
        /// The length goes first, with -1 standing for null, so null and an empty array stay apart:
        /// null writes just -1, {1, 2, 3} writes 3 then the three bytes, and a reader turns -1 back
        /// into null.
        /// </summary>
        public void Bytes(ref byte[] v) { int n = v?.Length ?? -1; I(ref n); if (!W) v = n > -1 ? r.ReadBytes(n) : null; else if (v != null) w.Write(v); }
        /// <summary>
        /// Pen fields go in the order Color, DashStyle, EndCap, Height, StartCap, Width, the two
        /// size fields as Single.
        /// </summary>
        public void Pen(ref sDrawPen p) { I(ref p.Color); I(ref p.DashStyle); I(ref p.EndCap); F(ref p.Height); I(ref p.StartCap); F(ref p.Width); }
        /// <summary>
        /// Writing unboxes d as the exact type the tag names, so an int stored under a Long tag
        /// throws InvalidCastException; a tag with no case writes and reads nothing.
        /// </summary>
        void Data(AtribType t, ref object d)
        {
            switch (t)
            {
                case AtribType.Boolean: if (W) w.Write((bool)d); else d = r.ReadBoolean(); break;
                case AtribType.Byte: if (W) w.Write((byte)d); else d = r.ReadByte(); break;
                case AtribType.Integer: if (W) w.Write((int)d); else d = r.ReadInt32(); break;
                case AtribType.Long: if (W) w.Write((long)d); else d = r.ReadInt64(); break;
                case AtribType.Single: if (W) w.Write((float)d); else d = r.ReadSingle(); break;
                case AtribType.Double: if (W) w.Write((double)d); else d = r.ReadDouble(); break;
                case AtribType.String: if (W) w.Write((string)d); else d = r.ReadString(); break;
                case AtribType.Byte_Array: var b = (byte[])d; Bytes(ref b); d = b; break;
            }
        }
        /// <summary>
        /// The count goes ahead of the records; on reading, the passed list is replaced by a new
        /// one and filled.
        /// </summary>
        public void Atrs(ref ArrayList list)
        {
            int n = list?.Count ?? 0; I(ref n);
            if (!W) list = new ArrayList();
            for (int k = 0; k < n; k++)
            {
                // When reading, a starts as a default struct and each field is filled through ref
                // before the copy is added; when writing, it is an unboxed copy of the stored
                // record.
                var a = W ? (sEntAttrib)list[k] : default;
                int t = (int)a.Type;
                // Type must come before Data, since Data picks its reader by that type.
                I(ref a.Id); S(ref a.Name); S(ref a.Tag); I(ref t); a.Type = (AtribType)t; Data(a.Type, ref a.Data);
                if (!W) list.Add(a);
            }
        }
        public void Ent(ref sEntities e)
        {
            I(ref e.eId); S(ref e.eName); S(ref e.eTag); S(ref e.eNote); S(ref e.eClickAction); S(ref e.eDrawType);
            B(ref e.eVisible); B(ref e.eLabelVisible); B(ref e.eDynaSizeEnabled); I(ref e.eDelEntIfPtsLess); F(ref e.dAngle);
            I(ref e.dBrush.Color1); I(ref e.dBrush.Color2); I(ref e.dBrush.Style);
            I(ref e.dBrushEx.Color1); I(ref e.dBrushEx.Color2); I(ref e.dBrushEx.Style); D(ref e.dDynaSizeMeters);
            Bytes(ref e.dImage); Pen(ref e.dPen); Pen(ref e.dPenEx); Pen(ref e.dPenEx2);
            // Enum fields pass through an int the same way.
            int pos = (int)e.dPosition; I(ref pos); e.dPosition = (DrawPosition)pos;
            S(ref e.dText.DrawFont.Name); F(ref e.dText.DrawFont.Size); I(ref e.dText.DrawFont.Style); S(ref e.dText.DrawText);
            I(ref e.lBackBrush.Color1); I(ref e.lBackBrush.Color2); I(ref e.lDrawAtrIndex); B(ref e.lDrawLabelId);
            S(ref e.lFont.Name); F(ref e.lFont.Size); I(ref e.lFont.Style); I(ref e.lFrontBrush.Color1); I(ref e.lFrontBrush.Color2);
            Pen(ref e.lPen); pos = (int)e.lPosition; I(ref pos); e.lPosition = (DrawPosition)pos;
            D(ref e.pWgsRect.X1); D(ref e.pWgsRect.Y1); D(ref e.pWgsRect.X2); D(ref e.pWgsRect.Y2);
            B(ref e.eAllowMapEdit); B(ref e.lLabelInCentroid); B(ref e.eClickable); B(ref e.eEditable);
            B(ref e.eSaveable); B(ref e.eExportable); B(ref e.ePrintable);
            D(ref e.pWgsCentroid.X); D(ref e.pWgsCentroid.Y); D(ref e.pWgsCentroid.Z);
            S(ref e.eStyle); S(ref e.eParam1); S(ref e.eParam2);
            Atrs(ref e.eAtr);
            // Only the WGS points are stored; on reading, pLocalPts comes back as an empty list.
            int n = e.pWgsPts?.Count ?? 0; I(ref n);
            if (!W) { e.pWgsPts = new ArrayList(); e.pLocalPts = new ArrayList(); }
            for (int k = 0; k < n; k++)
            {
                var p = W ? (sEntPoint)e.pWgsPts[k] : default;
                D(ref p.X); D(ref p.Y); D(ref p.Z); Atrs(ref p.pAtr);
                if (!W) e.pWgsPts.Add(p);
            }
        }
        public void Layer(ref sLayer l)
        {
            I(ref l.Id); S(ref l.Name); S(ref l.Tag); S(ref l.Note); S(ref l.PlugKey); Bytes(ref l.PlugImage);
            B(ref l.Clickable); B(ref l.Editable); B(ref l.Visible); B(ref l.LabelVisible); B(ref l.IsProject);
            B(ref l.VisibleRange.Enabled); D(ref l.VisibleRange.MinMetersPerPixel); D(ref l.VisibleRange.MaxMetersPerPixel);
            I(ref l.TransparentColor); B(ref l.pCanBeNormalWithoutPlug); B(ref l.pCanBeSaveable); B(ref l.pCanBeExportable);
            B(ref l.pChangeClickable); B(ref l.pChangeEditable); B(ref l.pChangeName); B(ref l.pChangeNote);
            S(ref l.pLayerActivationAction); S(ref l.pLayerActivationKey); S(ref l.pPlugNotExistAction);
            B(ref l.pChangeVisible); B(ref l.pChangeVisibleRange); B(ref l.pChangeLabelVisible); B(ref l.pCanBePrintable);
            S(ref l.Param1); S(ref l.Param2); I(ref l.EntCoordSysId);
            int n = l.Ent?.Count ?? 0; I(ref n);
            if (!W) l.Ent = new ArrayList();
            for (int k = 0; k < n; k++)
            {
                var e = W ? (sEntities)l.Ent[k] : default;
                Ent(ref e);
                if (!W) l.Ent.Add(e);
            }
        }
        // Header (name, version, created, note), layer count, entity count, then the layers.
        public void Project(ref sProjectHeader h, ArrayList layers)
        {
            S(ref h.Name); S(ref h.Version); S(ref h.Created); S(ref h.Note);
            // The entity count is always written as 0 and its read value is not used; on reading,
            // n is overwritten from the stream and each layer is appended to the given list, after
            // anything already in it.
            int n = layers.Count, ents = 0; I(ref n); I(ref ents);
            for (int k = 0; k < n; k++)
            {
                var l = W ? (sLayer)layers[k] : default;
                Layer(ref l);
                if (!W) layers.Add(l);
            }
        }
    }

    /// <summary>
    /// Each attribute's Name is derived from its id, e.g. id 8 gives "a8".
    /// </summary>
    static sEntAttrib Atr(int id, string tag, AtribType type, object data) =>
        new sEntAttrib { Id = id, Name = "a" + id, Tag = tag, Type = type, Data = data };

    [Fact]
    public void LayerFileReadsBackIntoTheRecords()
    {
        // One attribute of each of the eight value types, so every case of Data is written and
        // read.
        var atrs = new ArrayList {
            Atr(1, "#DATA#*|-|-|*b", AtribType.aBoolean, true), Atr(2, "", AtribType.aByte, (byte)7),
            Atr(3, "", AtribType.aInteger, -5), Atr(4, "", AtribType.aLong, 1L << 40),
            Atr(5, "", AtribType.aSingle, 1.5f), Atr(6, "", AtribType.aDouble, 2.25),
            Atr(7, "", AtribType.aString, "text"), Atr(8, "", AtribType.aByteArray, new byte[] { 1, 2, 3 }) };
        var pts = new ArrayList {
            new sEntPoint { X = 14.5, Y = 46.05, Z = 300, pAtr = new ArrayList { Atr(9, "note", AtribType.aString, "first") } },
            new sEntPoint { X = 14.6, Y = 46.1, Z = 310, pAtr = new ArrayList() } };
        var ent = new sEntities { eId = 3, eName = "Track", eDrawType = KEY_POINT_SEGMENT, eStyle = "", eParam1 = "1",
            dPen = new sDrawPen { Color = -16776961, Width = 2.5f }, lFont = new sDrawFont { Name = "Arial", Size = 8 },
            eAtr = atrs, pWgsPts = pts };
        var layer = new sLayer { Name = "Routes", PlugKey = KEY_PLUG_ROUTE, Visible = true, PlugImage = new byte[] { 9 },
            Ent = new ArrayList { ent } };
        var header = new sProjectHeader { Name = "p", Version = "1.0" };

        var file = new MemoryStream();
        var writer = new Io(file, true);
        writer.Project(ref header, new ArrayList { layer });
        // Flush before rewinding so every byte the writer holds reaches the stream.
        writer.Flush();
        file.Position = 0;
        var read = new ArrayList();
        var readHeader = default(sProjectHeader);
        new Io(file, false).Project(ref readHeader, read);

        // Reading stops exactly at the end of the stream, which shows the reader took the same
        // fields in the same order as the writer.
        Assert.Equal(file.Length, file.Position);
        var l = Assert.IsType<sLayer>(Assert.Single(read));
        Assert.Equal(KEY_PLUG_ROUTE, l.PlugKey);
        Assert.Equal(new byte[] { 9 }, l.PlugImage);
        var e = Assert.IsType<sEntities>(Assert.Single(l.Ent));
        Assert.Equal(KEY_POINT_SEGMENT, e.eDrawType);
        Assert.Equal(2.5f, e.dPen.Width);
        // Data values are compared in order as objects, so each must come back as the same boxed
        // type, e.g. (byte)7 as a byte rather than an int.
        Assert.Equal(atrs.Cast<sEntAttrib>().Select(a => a.Data), e.eAtr.Cast<sEntAttrib>().Select(a => a.Data));
        // An attribute created as aByteArray is expected to come back tagged Byte_Array, the name
        // the reader uses.
        Assert.Equal(AtribType.Byte_Array, ((sEntAttrib)e.eAtr[7]).Type);
        var p = (sEntPoint)e.pWgsPts[0];
        Assert.Equal(46.05, p.Y);
        Assert.Equal("first", ((sEntAttrib)p.pAtr[0]).Data);
    }

    [Fact]
    public void KeysOfOneFieldAreDistinct()
    {
        // cQuo1x picks the first Case that matches, so two equal keys in one field would convert
        // one kind of entity as another.
        var drawTypes = new[] { KEY_POINT_POINT, KEY_POINT_WPTS, KEY_POINT_SEGMENT, KEY_POINT_ROUTE, KEY_POINT_AREA,
            KEY_POINT_AREA_EX, KEY_POINT_RECTANGLE, KEY_POINT_ROUNDRECT, KEY_POINT_CIRCLE, KEY_POINT_ELLIPSE, KEY_POINT_POLYGON };
        var styles = new[] { KEY_STYLE_WPTS, KEY_STYLE_SEGMENT, KEY_STYLE_ROUTE, KEY_STYLE_AREA };
        // A duplicate would shrink the distinct count, e.g. 11 draw types with one repeat give 10.
        Assert.Equal(drawTypes.Length, drawTypes.Distinct().Count());
        Assert.Equal(styles.Length, styles.Distinct().Count());
        Assert.NotEqual(KEY_PLUG_ROUTE, KEY_PLUG_LANG);
    }
}
