// Stand-in for ArcObjects (ESRI.ArcGIS.Geodatabase): a shapefile feature class held in memory (one per
// file, see DataSourcesFile.ShapefileWorkspace), its features, cursors, selection sets and where clauses.
// Files are read and written with NetTopologySuite.IO.Esri.Shapefile.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using ESRI.ArcGIS.DataSourcesFile;
using ESRI.ArcGIS.esriSystem;
using ESRI.ArcGIS.Geometry;
using NetTopologySuite.IO.Esri;
using NetTopologySuite.IO.Esri.Dbf.Fields;
using NetTopologySuite.IO.Esri.Shapefiles.Writers;
using Nts = NetTopologySuite.Geometries.Geometry;

namespace ESRI.ArcGIS.Geodatabase
{
    static class Hr
    {
        public const int E_POINTER = unchecked((int)0x80004003), E_FAIL = unchecked((int)0x80004005);
        public static COMException Err(int hr, string message) { return new COMException(message, hr); }
    }

    public class ShapefileFeatureClass : IFeatureClass, ITable, IDataset
    {
        internal readonly string ShpPath;
        internal readonly ShapefileWorkspace Ws;
        internal readonly Fields FieldList = new Fields();
        internal List<Feature> Rows = new List<Feature>();
        internal bool Dirty, Removed;
        int nextOid;

        /// <summary>A new class with the given fields (an OID field "FID" is put first); not yet written.</summary>
        internal ShapefileFeatureClass(ShapefileWorkspace ws, string shpPath, IFields fields)
        {
            Ws = ws; ShpPath = shpPath;
            FieldList.AddField(new Field { Name = "FID", Type = esriFieldType.esriFieldTypeOID });
            for (int i = 0; fields != null && i < fields.FieldCount; i++)
                if (fields[i].Type != esriFieldType.esriFieldTypeOID) FieldList.AddField(fields[i]);
            if (ShapeIndex < 0)
                FieldList.AddField(new Field { Name = "Shape", Type = esriFieldType.esriFieldTypeGeometry, GeometryDef = new GeometryDef() });
        }

        /// <summary>Reads an existing shapefile.</summary>
        internal static ShapefileFeatureClass Read(ShapefileWorkspace ws, string shpPath)
        {
            ShapefileFeatureClass c = null;
            using (var r = Shapefile.OpenRead(shpPath))
            {
                var st = r.ShapeType;
                var gt = st.IsPolygon() ? esriGeometryType.esriGeometryPolygon : st.IsPolyLine() ? esriGeometryType.esriGeometryPolyline
                       : st.IsMultiPoint() ? esriGeometryType.esriGeometryMultipoint : esriGeometryType.esriGeometryPoint;
                var fields = new Fields();
                fields.AddField(new Field { Name = "Shape", Type = esriFieldType.esriFieldTypeGeometry, GeometryDef = new GeometryDef { GeometryType = gt } });
                foreach (var d in r.Fields)
                    fields.AddField(new Field { Name = d.Name, Length = d.Length, Type = FromDbf(d) });
                c = new ShapefileFeatureClass(ws, shpPath, fields);
                c.Load(r);
            }
            return c;
        }

        void Load(NetTopologySuite.IO.Esri.Shapefiles.Readers.ShapefileReader r)
        {
            Rows = new List<Feature>(); nextOid = 0;
            while (r.Read(out bool deleted))
            {
                if (deleted) continue;
                var f = NewRow();
                f.Geom = r.Geometry == null || r.Geometry.IsEmpty ? null : r.Geometry;
                int k = 0;
                for (int i = 0; i < FieldList.FieldCount; i++)
                    if (i != 0 && i != ShapeIndex) f.Set(i, r.Fields[k++].Value);
                Rows.Add(f);
            }
        }

        /// <summary>Throws away the changes not yet written (an edit session stopped without saving).</summary>
        internal void Reload()
        {
            using (var r = Shapefile.OpenRead(ShpPath)) Load(r);
            Dirty = false;
        }

        /// <summary>Writes .shp, .shx and .dbf from the rows in memory.</summary>
        internal void Save()
        {
            var dbf = new List<DbfField>();
            var index = new List<int>();
            for (int i = 1; i < FieldList.FieldCount; i++)
            {
                if (i == ShapeIndex) continue;
                var f = FieldList[i];
                switch (f.Type)
                {
                    case esriFieldType.esriFieldTypeString: dbf.AddCharacterField(f.Name, f.Length > 0 ? Math.Min(f.Length, 254) : 254); break;
                    case esriFieldType.esriFieldTypeDouble: case esriFieldType.esriFieldTypeSingle: dbf.AddNumericDoubleField(f.Name); break;
                    case esriFieldType.esriFieldTypeDate: dbf.AddDateField(f.Name); break;
                    default: dbf.AddNumericInt32Field(f.Name); break;
                }
                index.Add(i);
            }
            var shapeType = ShapeType == esriGeometryType.esriGeometryPolygon ? NetTopologySuite.IO.Esri.ShapeType.Polygon
                : ShapeType == esriGeometryType.esriGeometryPolyline ? NetTopologySuite.IO.Esri.ShapeType.PolyLine
                : ShapeType == esriGeometryType.esriGeometryMultipoint ? NetTopologySuite.IO.Esri.ShapeType.MultiPoint
                : NetTopologySuite.IO.Esri.ShapeType.Point;
            var gf = Shapes.Factory;
            Nts empty = shapeType == NetTopologySuite.IO.Esri.ShapeType.Polygon ? gf.CreateMultiPolygon()
                : shapeType == NetTopologySuite.IO.Esri.ShapeType.PolyLine ? gf.CreateMultiLineString()
                : shapeType == NetTopologySuite.IO.Esri.ShapeType.MultiPoint ? (Nts)gf.CreateMultiPoint() : gf.CreatePoint();
            using (var w = Shapefile.OpenWrite(ShpPath, new ShapefileWriterOptions(shapeType, dbf.ToArray())))
                foreach (var row in Rows)
                {
                    w.Geometry = row.Geom ?? empty;
                    for (int k = 0; k < dbf.Count; k++)
                    {
                        var v = row.Values[index[k]];
                        dbf[k].Value = v is DBNull ? null : v is string s ? (s.Length > dbf[k].Length ? s.Substring(0, dbf[k].Length) : s) : v;
                    }
                    w.Write();
                }
            Dirty = false;
        }

        static esriFieldType FromDbf(DbfField d)
        {
            if (d is DbfCharacterField || d is DbfLogicalField) return esriFieldType.esriFieldTypeString;
            if (d is DbfDateField) return esriFieldType.esriFieldTypeDate;
            if (d is DbfNumericInt32Field || d is DbfNumericInt64Field || d.NumericScale == 0 && !(d is DbfFloatField)) return esriFieldType.esriFieldTypeInteger;
            return esriFieldType.esriFieldTypeDouble;
        }

        /// <summary>Called after a row changed: written at once, or when the edit session on the folder saves.</summary>
        internal void Changed()
        {
            if (Removed) return;
            if (Ws.IsBeingEdited()) Dirty = true; else Save();
        }

        internal void DeleteRows(IEnumerable<Feature> rows)
        {
            foreach (var f in rows.ToList()) { f.Deleted = true; Rows.Remove(f); }
            Changed();
        }

        internal Feature NewRow() { return new Feature(this, nextOid++); }

        /// <summary>An undo point for an edit operation: restores the rows and their values.</summary>
        internal Action Snapshot()
        {
            var rows = Rows.ToList(); var vals = rows.Select(f => (object[])f.Values.Clone()).ToList();
            var geoms = rows.Select(f => f.Geom?.Copy()).ToList(); int oid = nextOid;
            return () =>
            {
                for (int i = 0; i < rows.Count; i++) { rows[i].Values = vals[i]; rows[i].Geom = geoms[i]; rows[i].Deleted = false; }
                foreach (var f in Rows.Except(rows)) f.Deleted = true;
                Rows = rows; nextOid = oid;
            };
        }

        /// <summary>The rows of <paramref name="from"/> (default: all) that pass the filter's where clause and spatial test.</summary>
        internal List<Feature> Select(IQueryFilter filter, IEnumerable<Feature> from = null)
        {
            var rows = (from ?? Rows).Where(f => !f.Deleted);
            if (filter == null) return rows.ToList();
            var where = WhereClause.Parse(filter.WhereClause, FieldList);
            Func<Nts, bool> spatial = g => true;
            // The filter's GeometryField is never read in this stub; ArcObjects uses it to name
            // the shape field to test.
            if (filter is ISpatialFilter sf && sf.Geometry != null)
            {
                var q = Shapes.ToNts(sf.Geometry);
                switch (sf.SpatialRel)
                {
                    case esriSpatialRelEnum.esriSpatialRelEnvelopeIntersects: spatial = g => g != null && g.EnvelopeInternal.Intersects(q.EnvelopeInternal); break;
                    case esriSpatialRelEnum.esriSpatialRelTouches: spatial = g => g != null && g.Touches(q); break;
                    case esriSpatialRelEnum.esriSpatialRelOverlaps: spatial = g => g != null && g.Overlaps(q); break;
                    case esriSpatialRelEnum.esriSpatialRelCrosses: spatial = g => g != null && g.Crosses(q); break;
                    case esriSpatialRelEnum.esriSpatialRelWithin: spatial = g => g != null && g.Within(q); break;
                    case esriSpatialRelEnum.esriSpatialRelContains: spatial = g => g != null && g.Contains(q); break;
                    default: spatial = g => g != null && g.Intersects(q); break;
                }
            }
            return rows.Where(f => where(f) && spatial(f.Geom)).ToList();
        }

        internal IEnvelope Extent
        {
            get
            {
                var e = new NetTopologySuite.Geometries.Envelope();
                foreach (var f in Rows) if (f.Geom != null) e.ExpandToInclude(f.Geom.EnvelopeInternal);
                return e.IsNull ? new Geometry.Envelope() : new Geometry.Envelope(e.MinX, e.MinY, e.MaxX, e.MaxY);
            }
        }

        internal int ShapeIndex { get { return FieldList.List.FindIndex(f => f.Type == esriFieldType.esriFieldTypeGeometry); } }

        // IClass / IObjectClass / IFeatureClass / ITable
        public IFields Fields { get { return FieldList; } }
        public int FindField(string name) { return FieldList.FindField(name); }
        public string AliasName { get { return Name; } }
        public esriGeometryType ShapeType { get { return FieldList[ShapeIndex].GeometryDef?.GeometryType ?? esriGeometryType.esriGeometryNull; } }
        public string ShapeFieldName { get { return FieldList[ShapeIndex].Name; } }
        /// <summary>
        /// The recycling flag is ignored here. In ArcObjects, a recycling cursor hands back one
        /// reused row object on every NextFeature call. Here each row is its own Feature, and every
        /// cursor hands out that same object.
        /// </summary>
        public IFeatureCursor Search(IQueryFilter filter, bool recycling) { return new Cursor(this, Select(filter)); }
        ICursor ITable.Search(IQueryFilter filter, bool recycling) { return new Cursor(this, Select(filter)); }
        public IFeature CreateFeature() { var f = NewRow(); Rows.Add(f); return f; }
        public IFeatureBuffer CreateFeatureBuffer() { return new Feature(this, -1); }

        // IDataset
        public string Name { get { return System.IO.Path.GetFileNameWithoutExtension(ShpPath); } }
        public IName FullName { get { return new FeatureClassName { Name = Name, WorkspaceName = (IWorkspaceName)Ws.FullName }; } }
        public IWorkspace Workspace { get { return Ws; } }
        /// <summary>
        /// This stub always answers true; ArcObjects reports whether the dataset can actually be
        /// deleted at that moment.
        /// </summary>
        public bool CanDelete() { return true; }
        public void Delete() { Ws.DeleteClass(this); }
    }

    /// <summary>A row of a shapefile. Every cursor hands out the same object for a row, so a value set
    /// through one layer is seen through all; Store writes the file.</summary>
    public class Feature : IFeature, IFeatureBuffer, IFeatureEdit
    {
        internal readonly ShapefileFeatureClass Cls;
        internal object[] Values;
        internal Nts Geom;
        internal bool Deleted;

        internal Feature(ShapefileFeatureClass cls, int oid)
        {
            Cls = cls; OID = oid;
            Values = new object[cls.FieldList.FieldCount];
            for (int i = 1; i < Values.Length; i++) if (i != cls.ShapeIndex) Set(i, null);
        }

        public int OID { get; private set; }
        public IFields Fields { get { return Cls.FieldList; } }

        /// <summary>Value(i): FID, the shape or an attribute. A bad index (FindField's -1) raises E_POINTER.</summary>
        [IndexerName("Value")]
        public object this[int index]
        {
            get
            {
                Check(index);
                return index == 0 ? OID : index == Cls.ShapeIndex ? (object)Shape : Values[index];
            }
            set
            {
                Check(index);
                if (index == Cls.ShapeIndex) Shape = value as IGeometry;
                else if (index != 0) Set(index, value);
            }
        }

        void Check(int index)
        {
            if (index < 0 || index >= Values.Length) throw Hr.Err(Hr.E_POINTER, "Invalid field index " + index + ".");
        }

        // Values kept as a shapefile keeps them: text never null (blank " "), numbers 0 when unset, dates may be null.
        internal void Set(int index, object v)
        {
            if (v is DBNull) v = null;
            var f = Cls.FieldList[index];
            switch (f.Type)
            {
                case esriFieldType.esriFieldTypeString:
                    var s = v == null ? "" : Convert.ToString(v);
                    Values[index] = s.Trim().Length == 0 ? " " : s.TrimEnd(); break;
                case esriFieldType.esriFieldTypeDouble: case esriFieldType.esriFieldTypeSingle:
                    Values[index] = v == null ? 0.0 : Convert.ToDouble(v); break;
                case esriFieldType.esriFieldTypeDate:
                    Values[index] = v == null ? (object)DBNull.Value : Convert.ToDateTime(v); break;
                default:
                    Values[index] = v == null ? 0 : Convert.ToInt32(v); break;
            }
        }

        public IGeometry Shape
        {
            get { return Shapes.FromNts(Geom); }
            set { Geom = Shapes.ToNts(value)?.Copy(); }
        }

        public void Store() { Cls.Changed(); }
        public void Delete() { Cls.DeleteRows(new[] { this }); }
        public void DeleteSet(ISet features)
        {
            var set = features as SetClass;
            Cls.DeleteRows(set == null ? new Feature[0] : set.Items.OfType<Feature>().Where(f => f.Cls == Cls && !f.Deleted));
        }
        public override string ToString() { return Cls.Name + " FID " + OID; }
    }

    /// <summary>A cursor over the rows a search found (taken when the search ran); both ICursor and IFeatureCursor.</summary>
    public class Cursor : ICursor, IFeatureCursor
    {
        readonly ShapefileFeatureClass cls;
        readonly List<Feature> rows;
        int pos;
        internal Cursor(ShapefileFeatureClass cls, List<Feature> rows) { this.cls = cls; this.rows = rows; }
        public IFeature NextFeature()
        {
            while (pos < rows.Count) { var f = rows[pos++]; if (!f.Deleted) return f; }
            return null;
        }
        public IRow NextRow() { return NextFeature(); }
        public int FindField(string name) { return cls.FindField(name); }
        public IFields Fields { get { return cls.Fields; } }
        /// <summary>
        /// The body is empty here; in ArcObjects, Flush writes the features an insert cursor has
        /// buffered.
        /// </summary>
        public void Flush() { }
    }

    /// <summary>The selected rows (by FID) of one layer on a feature class.</summary>
    public class SelectionSet : ISelectionSet
    {
        internal readonly ShapefileFeatureClass Cls;
        readonly SortedSet<int> ids = new SortedSet<int>();
        public SelectionSet(ShapefileFeatureClass cls) { Cls = cls; }
        IEnumerable<Feature> Live() { return Cls.Rows.Where(f => ids.Contains(f.OID)); }
        public void Search(IQueryFilter filter, bool recycling, ref ICursor cursor) { cursor = new Cursor(Cls, Cls.Select(filter, Live())); }
        public int Count { get { return Live().Count(); } }
        public void Add(int oid) { ids.Add(oid); }
        public void Remove(int oid) { ids.Remove(oid); }
        /// <summary>
        /// The count is ignored here, so only the single id passed is removed; ArcObjects removes
        /// count ids read from the array that starts at OIDList.
        /// </summary>
        public void RemoveList(int count, ref int OIDList) { ids.Remove(OIDList); }
        public IEnumerable<int> OIDs { get { return Live().Select(f => f.OID).ToList(); } }
    }

    /// <summary>The where clauses the add-in writes: Field op literal ('text' with '' escaping, or a number),
    /// joined by AND / OR / NOT and parentheses. Text compares without trailing blanks, so a blank " " equals ''.</summary>
    static class WhereClause
    {
        /// <summary>
        /// Only this small SQL subset parses: LIKE, IN, IS NULL, arithmetic and functions throw
        /// E_FAIL here. ArcObjects' shapefile SQL accepts them.
        /// </summary>
        static readonly Regex Token = new Regex(@"\s*('(?:[^']|'')*'|""[^""]*""|<>|!=|<=|>=|=|<|>|\(|\)|-?\d+(?:\.\d+)?|[A-Za-z_][A-Za-z0-9_]*)");

        public static Func<Feature, bool> Parse(string clause, Fields fields)
        {
            if (string.IsNullOrWhiteSpace(clause)) return f => true;
            var tokens = new List<string>();
            int at = 0;
            for (Match m = Token.Match(clause); m.Success && m.Index == at; m = m.NextMatch()) { tokens.Add(m.Groups[1].Value); at = m.Index + m.Length; }
            if (clause.Substring(at).Trim().Length > 0) throw Bad(clause);
            int pos = 0;
            Func<string> peek = () => pos < tokens.Count ? tokens[pos] : "";
            Func<string, bool> take = t => { if (string.Equals(peek(), t, StringComparison.OrdinalIgnoreCase)) { pos++; return true; } return false; };
            Func<Func<Feature, bool>> or = null;
            Func<Func<Feature, bool>> prim = null;
            prim = () =>
            {
                if (take("NOT")) { var p = prim(); return f => !p(f); }
                if (take("(")) { var e = or(); if (!take(")")) throw Bad(clause); return e; }
                var name = peek().Trim('"'); pos++;
                int idx = fields.FindField(name);
                var op = peek(); pos++;
                var lit = peek(); pos++;
                if (idx < 0 || !Regex.IsMatch(op, "^(=|<>|!=|<|>|<=|>=)$") || lit.Length == 0) throw Bad(clause);
                Func<int, bool> test = c => op == "=" ? c == 0 : op == "<>" || op == "!=" ? c != 0 : op == "<" ? c < 0 : op == ">" ? c > 0 : op == "<=" ? c <= 0 : c >= 0;
                if (lit[0] == '\'')
                {
                    var text = lit.Substring(1, lit.Length - 2).Replace("''", "'").TrimEnd();
                    return f => test(string.CompareOrdinal(Convert.ToString(f.Values[idx] ?? "").TrimEnd(), text));
                }
                if (!double.TryParse(lit, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out double num)) throw Bad(clause);
                return f => { var v = f[idx]; return !(v is DBNull) && test(Convert.ToDouble(v).CompareTo(num)); };
            };
            Func<Func<Feature, bool>> and = () =>
            {
                var l = prim();
                while (take("AND")) { var a = l; var r = prim(); l = f => a(f) && r(f); }
                return l;
            };
            or = () =>
            {
                var l = and();
                while (take("OR")) { var a = l; var r = and(); l = f => a(f) || r(f); }
                return l;
            };
            var result = or();
            if (pos != tokens.Count) throw Bad(clause);
            return result;
        }

        static COMException Bad(string clause) { return Hr.Err(Hr.E_FAIL, "An invalid SQL statement was used: " + clause); }
    }
}
