// Stand-in for ArcObjects (ESRI.ArcGIS.Geodatabase): fields, geometry definitions, filters, names and
// the field checker, as plain value objects.
using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using ESRI.ArcGIS.Geometry;
using ESRI.ArcGIS.esriSystem;

namespace ESRI.ArcGIS.Geodatabase
{
    public class Field : IFieldEdit
    {
        string alias;
        public string Name { get; set; }
        public string AliasName { get { return alias ?? Name; } set { alias = value; } }
        public esriFieldType Type { get; set; }
        public IGeometryDef GeometryDef { get; set; }
        public int Length { get; set; }
        public string Name_2 { set { Name = value; } }
        public string AliasName_2 { set { alias = value; } }
        public esriFieldType Type_2 { set { Type = value; } }
        /// <summary>
        /// DefaultValue_2, IsNullable_2 and Editable_2 drop their value in this stub, while in
        /// ArcObjects they set the field's default value, nullability and editability.
        /// </summary>
        public object DefaultValue_2 { set { } }
        public bool IsNullable_2 { set { } }
        public bool Editable_2 { set { } }
        public int Length_2 { set { Length = value; } }
        public IGeometryDef GeometryDef_2 { set { GeometryDef = value; } }
    }

    public class Fields : IFieldsEdit
    {
        internal readonly List<IField> List = new List<IField>();
        public int FieldCount { get { return List.Count; } }
        [IndexerName("Field")] public IField this[int index] { get { return List[index]; } }
        public void AddField(IField field) { List.Add(field); }
        /// <summary>Case-insensitive, -1 when missing.</summary>
        public int FindField(string name)
        {
            return List.FindIndex(f => string.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase));
        }
    }

    public class GeometryDef : IGeometryDefEdit
    {
        public esriGeometryType GeometryType { get; set; }
        public ISpatialReference SpatialReference { get; set; }
        public esriGeometryType GeometryType_2 { set { GeometryType = value; } }
        public ISpatialReference SpatialReference_2 { set { SpatialReference = value; } }
        /// <summary>
        /// Grid count and sizes, average point count and the M and Z flags are dropped here; in
        /// ArcObjects these setters store them on the geometry definition.
        /// </summary>
        public int GridCount_2 { set { } }
        [IndexerName("GridSize_2")] public double this[int index] { set { } }
        public int AvgNumPoints_2 { set { } }
        public bool HasM_2 { set { } }
        public bool HasZ_2 { set { } }
    }

    public class QueryFilter : IQueryFilter
    {
        public string WhereClause { get; set; }
    }

    public class SpatialFilter : QueryFilter, ISpatialFilter
    {
        public IGeometry Geometry { get; set; }
        public string GeometryField { get; set; }
        public esriSpatialRelEnum SpatialRel { get; set; }
    }

    public class WorkspaceName : IWorkspaceName, IName
    {
        public string PathName { get; set; }
        public string WorkspaceFactoryProgID { get; set; }
        public object Open() { return new DataSourcesFile.ShapefileWorkspaceFactory().OpenFromFile(PathName, 0); }
    }

    public class FeatureClassName : IDatasetName, IFeatureClassName, IName
    {
        public string Name { get; set; }
        public IWorkspaceName WorkspaceName { get; set; }
        public object Open() { return ((IFeatureWorkspace)((IName)WorkspaceName).Open()).OpenFeatureClass(Name); }
    }

    /// <summary>Shapefile names and fields need no fixing here: both come back as given.</summary>
    public class FieldChecker : IFieldChecker
    {
        public IWorkspace ValidateWorkspace { get; set; }
        public void Validate(IFields fields, out IEnumFieldError error, out IFields fixedFields) { error = null; fixedFields = fields; }
        public void ValidateTableName(string tableName, out string fixedName) { fixedName = tableName; }
    }

    public class ObjectClassDescription : IObjectClassDescription
    {
        public IFields RequiredFields
        {
            get
            {
                var f = new Fields();
                f.AddField(new Field { Name = "FID", Type = esriFieldType.esriFieldTypeOID });
                return f;
            }
        }
    }
}
