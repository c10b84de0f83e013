// Stand-in for GpsShapeNET (ShapeFile, Shape and their attributes): reads and writes ESRI
// shapefiles (.shp/.shx/.dbf) record by record, handed on to NetTopologySuite.IO.Esri.Shapefile.
using System;
using System.Collections.Generic;
using NetTopologySuite.Geometries;
using NetTopologySuite.IO.Esri;
using NetTopologySuite.IO.Esri.Dbf;
using NetTopologySuite.IO.Esri.Dbf.Fields;
using NetTopologySuite.IO.Esri.Shapefiles.Readers;
using NetTopologySuite.IO.Esri.Shapefiles.Writers;

namespace GpsShapeNET
{
    /// <summary>
    /// Reads and writes shapefile records through the NetTopologySuite Esri shapefile reader and
    /// writer, chosen by Open. Read turns each record's geometry into parts of x, y, z, m nodes and
    /// its fields into an AttributeList. Write opens the writer on the first shape, taking the
    /// field layout from that shape's attributes or a single numbered ID field when it has none.
    /// Close still writes a file with an ID field when a write path and shape type were set but no
    /// shape was written.
    /// </summary>
    public enum FileMode
    {
        Read = 0,
        Write = 1
    }

    /// <summary>The ESRI shape type codes.</summary>
    public enum ShapeFileType
    {
        NullType = 0,
        PointType = 1,
        PolyLineType = 3,
        PolygonType = 5,
        MultipointType = 8,
        PointZType = 11,
        PolyLineZType = 13,
        PolygonZType = 15,
        MultipointZType = 18,
        /// <summary>The same code as MultipointZType: a multipoint with Z carries M too.</summary>
        MultiPointM4DType = 18,
        PointMType = 21,
        PolyLineMType = 23,
        PolygonMType = 25,
        MultiPointMType = 28
    }

    public enum FieldType
    {
        NoField = 0,
        StringField = 1,
        NumberField = 2,
        Logical = 3,
        DateField = 4
    }

    public class ShapeFile : IDisposable
    {
        private ShapefileReader mReader;
        private string mWritePath;
        private ShapefileWriter mWriter;
        private List<DbfField> mFields;
        private int mRecord;

        /// <summary>The type of the open file; for a new file, set it before the first Write.</summary>
        public ShapeFileType ShapeFileType { get; set; } = ShapeFileType.NullType;

        /// <summary>The datum (and grid, where known) named in the file's .prj, or Nothing.</summary>
        public GpsToolsNET.Position DatumGridTemplate { get; private set; }

        public void Open(string fileName, FileMode mode)
        {
            Close();
            if (mode == FileMode.Read)
            {
                mReader = Shapefile.OpenRead(fileName);
                ShapeFileType = (ShapeFileType)(int)mReader.ShapeType;
                DatumGridTemplate = Template(mReader.Projection);
            }
            else
            {
                mWritePath = fileName;
                mRecord = 0;
            }
        }

        /// <summary>The next record, or Nothing after the last.</summary>
        public Shape Read()
        {
            if (mReader == null) throw new InvalidOperationException("The shapefile is not open for reading.");
            if (!mReader.Read()) return null;
            var shape = new Shape();
            AddGeometry(shape, mReader.Geometry);
            for (int i = 0; i < mReader.Fields.Count; i++)
                shape.Attribute.Add(mReader.Fields[i]);
            return shape;
        }

        /// <summary>
        /// Writes the shape's nodes as one record (a point file takes each node as a record of its
        /// own). Without a ShapeFileType the first shape sets it: one node a point, more a line.
        /// </summary>
        public void Write(Shape shape)
        {
            if (mWritePath == null) throw new InvalidOperationException("The shapefile is not open for writing.");
            if (mWriter == null)
            {
                if (ShapeFileType == ShapeFileType.NullType)
                    ShapeFileType = shape.TotalNodes == 1 ? ShapeFileType.PointZType : ShapeFileType.PolyLineZType;
                mFields = new List<DbfField>();
                if (shape.Attribute.Count == 0) mFields.Add(new DbfNumericInt32Field("ID"));
                for (int i = 1; i <= shape.Attribute.Count; i++) mFields.Add(shape.Attribute.NewField(i));
                var options = new ShapefileWriterOptions((ShapeType)(int)ShapeFileType, mFields.ToArray());
                mWriter = Shapefile.OpenWrite(mWritePath, options);
            }
            var type = (ShapeType)(int)ShapeFileType;
            if (type.IsPoint())
            {
                foreach (Coordinate c in shape.Coordinates()) WriteRecord(new Point(c), shape);
            }
            else
            {
                WriteRecord(shape.ToGeometry(type), shape);
            }
        }

        public void Close()
        {
            if (mReader != null) mReader.Dispose();
            mReader = null;
            if (mWriter == null && mWritePath != null && ShapeFileType != ShapeFileType.NullType)
                mWriter = Shapefile.OpenWrite(mWritePath, new ShapefileWriterOptions((ShapeType)(int)ShapeFileType, new DbfNumericInt32Field("ID")));
            if (mWriter != null) mWriter.Dispose();
            mWriter = null;
            mWritePath = null;
        }

        public void Dispose()
        {
            Close();
        }

        private void WriteRecord(Geometry geometry, Shape shape)
        {
            mRecord++;
            mWriter.Geometry = geometry;
            if (shape.Attribute.Count == 0 && mFields.Count == 1 && mFields[0].Name == "ID")
            {
                mWriter.Fields[0].Value = mRecord;
            }
            else
            {
                for (int i = 1; i <= shape.Attribute.Count && i <= mFields.Count; i++)
                    mWriter.Fields[i - 1].Value = shape.Attribute.GetFieldByIndex(i).Value;
            }
            mWriter.Write();
        }

        private static void AddGeometry(Shape shape, Geometry geometry)
        {
            if (geometry == null || geometry.IsEmpty) return;
            if (geometry is Point || geometry is MultiPoint)
            {
                shape.AddPart(geometry.Coordinates);
            }
            else if (geometry is LineString line)
            {
                shape.AddPart(line.Coordinates);
            }
            else if (geometry is Polygon polygon)
            {
                shape.AddPart(polygon.ExteriorRing.Coordinates);
                foreach (var hole in polygon.InteriorRings) shape.AddPart(hole.Coordinates);
            }
            else if (geometry is GeometryCollection collection)
            {
                foreach (var part in collection.Geometries) AddGeometry(shape, part);
            }
        }

        private static GpsToolsNET.Position Template(string projection)
        {
            if (string.IsNullOrEmpty(projection)) return null;
            string p = projection.ToUpperInvariant();
            var position = new GpsToolsNET.Position();
            if (p.Contains("OSGB")) position.Datum = GpsToolsNET.Datum.OrdnanceSurveyOfGreatBritain1936;
            else if (p.Contains("EUROPEAN_1950") || p.Contains("EUROPEAN_DATUM_1950") || p.Contains("ED50")) position.Datum = GpsToolsNET.Datum.EuropeanDatum1950;
            else if (p.Contains("WGS_1984") || p.Contains("WGS84") || p.Contains("WGS 84")) position.Datum = GpsToolsNET.Datum.WGS84;
            else return null;
            if (p.Contains("BRITISH_NATIONAL_GRID")) position.Grid = GpsToolsNET.Grid.BritishNationalGrid;
            int utm = p.IndexOf("UTM_ZONE_", StringComparison.Ordinal);
            if (utm >= 0)
            {
                string zone = p.Substring(utm + 9);
                int digits = 0;
                while (digits < zone.Length && char.IsDigit(zone[digits])) digits++;
                if (digits > 0)
                {
                    position.Zone = zone.Substring(0, digits);
                    position.Grid = digits < zone.Length && zone[digits] == 'S' ? GpsToolsNET.Grid.UTM_South : GpsToolsNET.Grid.UTM_North;
                }
            }
            return position;
        }
    }

    public class Shape
    {
        private readonly List<List<double[]>> mParts = new List<List<double[]>>();   // x, y, z, m per node
        private int mPartIndex;
        private int mNodeIndex;

        public Shape()
        {
            Attribute = new AttributeList();
        }

        public AttributeList Attribute { get; private set; }

        /// <summary>Adds a node to the last part (to a first part on an empty shape).</summary>
        public void AddNode(double x, double y, double z, double m)
        {
            if (mParts.Count == 0) mParts.Add(new List<double[]>());
            mParts[mParts.Count - 1].Add(new[] { x, y, z, m });
        }

        public int PartCount { get { return mParts.Count; } }

        /// <summary>The part that NodeCount, NodeIndex and X/Y/Z refer to; setting it starts at its first node.</summary>
        public int PartIndex
        {
            get { return mPartIndex; }
            set
            {
                if (value < 0 || value >= mParts.Count) throw new ArgumentOutOfRangeException("PartIndex");
                mPartIndex = value;
                mNodeIndex = 0;
            }
        }

        public int NodeCount { get { return mParts.Count == 0 ? 0 : mParts[mPartIndex].Count; } }

        public int NodeIndex
        {
            get { return mNodeIndex; }
            set
            {
                if (value < 0 || value >= NodeCount) throw new ArgumentOutOfRangeException("NodeIndex");
                mNodeIndex = value;
            }
        }

        public double X { get { return Node()[0]; } }

        public double Y { get { return Node()[1]; } }

        /// <summary>The node's height; 0 for shapes without Z.</summary>
        public double Z { get { return Node()[2]; } }

        internal int TotalNodes
        {
            get
            {
                int n = 0;
                foreach (var part in mParts) n += part.Count;
                return n;
            }
        }

        private double[] Node()
        {
            if (mParts.Count == 0) throw new InvalidOperationException("The shape has no nodes.");
            return mParts[mPartIndex][mNodeIndex];
        }

        internal void AddPart(Coordinate[] coordinates)
        {
            var part = new List<double[]>();
            foreach (Coordinate c in coordinates)
                part.Add(new[] { c.X, c.Y, double.IsNaN(c.Z) ? 0 : c.Z, double.IsNaN(c.M) ? 0 : c.M });
            mParts.Add(part);
        }

        internal IEnumerable<Coordinate> Coordinates()
        {
            foreach (var part in mParts)
                foreach (double[] n in part)
                    yield return new CoordinateZM(n[0], n[1], n[2], n[3]);
        }

        internal Geometry ToGeometry(ShapeType type)
        {
            var factory = NetTopologySuite.NtsGeometryServices.Instance.CreateGeometryFactory();
            var parts = new List<Coordinate[]>();
            foreach (var part in mParts)
            {
                var coordinates = new List<Coordinate>();
                foreach (double[] n in part) coordinates.Add(new CoordinateZM(n[0], n[1], n[2], n[3]));
                if (type.IsPolygon() && coordinates.Count > 0 && !coordinates[0].Equals2D(coordinates[coordinates.Count - 1]))
                    coordinates.Add(coordinates[0].Copy());
                parts.Add(coordinates.ToArray());
            }
            if (type.IsMultiPoint())
            {
                var all = new List<Coordinate>();
                foreach (var p in parts) all.AddRange(p);
                return factory.CreateMultiPointFromCoords(all.ToArray());
            }
            if (type.IsPolygon())
            {
                var rings = parts.ConvertAll(p => factory.CreateLinearRing(p));
                return factory.CreatePolygon(rings[0], rings.GetRange(1, rings.Count - 1).ToArray());
            }
            var lines = parts.ConvertAll(p => factory.CreateLineString(p));
            return lines.Count == 1 ? (Geometry)lines[0] : factory.CreateMultiLineString(lines.ToArray());
        }
    }

    /// <summary>A record's attribute values; columns are numbered from 1.</summary>
    public class AttributeList
    {
        private readonly List<FieldValue> mFields = new List<FieldValue>();

        public int Count { get { return mFields.Count; } }

        public string GetColumnNameByIndex(int index)
        {
            return mFields[index - 1].Name;
        }

        public FieldValue GetFieldByIndex(int index)
        {
            return mFields[index - 1];
        }

        internal void Add(DbfField field)
        {
            mFields.Add(new FieldValue(field.Name, field.FieldType, field.Length, field.NumericScale, field.IsNull ? null : field.Value));
        }

        internal DbfField NewField(int index)
        {
            FieldValue f = mFields[index - 1];
            switch (f.FieldType)
            {
                case FieldType.NumberField: return new DbfNumericDoubleField(f.Name, Math.Max(f.Length, 1), f.Scale);
                case FieldType.Logical: return new DbfLogicalField(f.Name);
                case FieldType.DateField: return new DbfDateField(f.Name);
                default: return new DbfCharacterField(f.Name, Math.Max(f.Length, 1));
            }
        }
    }

    public class FieldValue
    {
        internal FieldValue(string name, DbfType type, int length, int scale, object value)
        {
            Name = name;
            Length = length;
            Scale = scale;
            Value = value;
            switch (type)
            {
                case DbfType.Character: FieldType = FieldType.StringField; break;
                case DbfType.Numeric:
                case DbfType.Float: FieldType = FieldType.NumberField; break;
                case DbfType.Logical: FieldType = FieldType.Logical; break;
                case DbfType.Date: FieldType = FieldType.DateField; break;
                default: FieldType = FieldType.NoField; break;
            }
        }

        internal string Name { get; private set; }
        internal int Length { get; private set; }
        internal int Scale { get; private set; }
        internal object Value { get; private set; }

        public FieldType FieldType { get; private set; }

        public string StringField { get { return Value == null ? "" : Convert.ToString(Value, System.Globalization.CultureInfo.InvariantCulture); } }

        public double NumberField { get { return Value == null ? 0 : Convert.ToDouble(Value, System.Globalization.CultureInfo.InvariantCulture); } }

        public bool LogicalField { get { return Value != null && Convert.ToBoolean(Value); } }

        public DateTime DateField { get { return Value == null ? DateTime.MinValue : Convert.ToDateTime(Value); } }
    }
}
