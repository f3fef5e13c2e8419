// Stand-in for ArcObjects (ESRI.ArcGIS.Geodatabase): the interfaces and enums the add-in uses.
using System.Runtime.CompilerServices;
using ESRI.ArcGIS.Geometry;
using ESRI.ArcGIS.esriSystem;

namespace ESRI.ArcGIS.Geodatabase
{
    /// <summary>
    /// Only some of the ArcObjects field types are declared here: blob, raster, GUID, global ID and
    /// XML fields are absent. The values that are given match ArcObjects.
    /// </summary>
    public enum esriFieldType
    {
        esriFieldTypeSmallInteger = 0, esriFieldTypeInteger = 1, esriFieldTypeSingle = 2, esriFieldTypeDouble = 3,
        esriFieldTypeString = 4, esriFieldTypeDate = 5, esriFieldTypeOID = 6, esriFieldTypeGeometry = 7
    }
    public enum esriFeatureType { esriFTSimple = 1 }
    public enum esriDatasetType { esriDTFeatureDataset = 4, esriDTFeatureClass = 5, esriDTTable = 10 }
    /// <summary>
    /// Index-intersects and relation tests are absent here, unlike ArcObjects, which also offers
    /// them. A filter can only ask for the relations listed.
    /// </summary>
    public enum esriSpatialRelEnum
    {
        esriSpatialRelUndefined = 0, esriSpatialRelIntersects = 1, esriSpatialRelEnvelopeIntersects = 2,
        esriSpatialRelTouches = 4, esriSpatialRelOverlaps = 5, esriSpatialRelCrosses = 6,
        esriSpatialRelWithin = 7, esriSpatialRelContains = 8
    }

    public interface IField
    {
        string Name { get; }
        string AliasName { get; }
        esriFieldType Type { get; }
        IGeometryDef GeometryDef { get; }
        int Length { get; }
    }
    public interface IFieldEdit : IField
    {
        string Name_2 { set; }
        string AliasName_2 { set; }
        esriFieldType Type_2 { set; }
        object DefaultValue_2 { set; }
        bool IsNullable_2 { set; }
        bool Editable_2 { set; }
        int Length_2 { set; }
        IGeometryDef GeometryDef_2 { set; }
    }
    public interface IFields
    {
        int FieldCount { get; }
        [IndexerName("Field")] IField this[int index] { get; }
        int FindField(string name);
    }
    public interface IFieldsEdit : IFields
    {
        void AddField(IField field);
    }
    public interface IGeometryDef
    {
        esriGeometryType GeometryType { get; }
    }
    public interface IGeometryDefEdit : IGeometryDef
    {
        esriGeometryType GeometryType_2 { set; }
        ISpatialReference SpatialReference_2 { set; }
        int GridCount_2 { set; }
        [IndexerName("GridSize_2")] double this[int index] { set; }
        int AvgNumPoints_2 { set; }
        bool HasM_2 { set; }
        bool HasZ_2 { set; }
    }

    public interface IQueryFilter
    {
        string WhereClause { get; set; }
    }
    public interface ISpatialFilter : IQueryFilter
    {
        IGeometry Geometry { get; set; }
        string GeometryField { get; set; }
        esriSpatialRelEnum SpatialRel { get; set; }
    }

    public interface IRow
    {
        [IndexerName("Value")] object this[int index] { get; set; }
        IFields Fields { get; }
        int OID { get; }
        void Store();
        void Delete();
    }
    public interface IFeatureBuffer
    {
        [IndexerName("Value")] object this[int index] { get; set; }
        IGeometry Shape { get; set; }
        IFields Fields { get; }
    }
    public interface IFeature : IRow
    {
        [IndexerName("Value")] new object this[int index] { get; set; }
        IGeometry Shape { get; set; }
    }
    public interface IFeatureEdit
    {
        void DeleteSet(ISet features);
    }

    public interface ICursor
    {
        IRow NextRow();
        int FindField(string name);
        IFields Fields { get; }
        void Flush();
    }
    public interface IFeatureCursor
    {
        IFeature NextFeature();
        int FindField(string name);
        IFields Fields { get; }
        void Flush();
    }
    public interface IEnumFeature
    {
        IFeature Next();
        void Reset();
    }

    public interface IClass
    {
        IFields Fields { get; }
        int FindField(string name);
    }
    public interface ITable : IClass
    {
        ICursor Search(IQueryFilter filter, bool recycling);
    }
    public interface IObjectClass : IClass
    {
        string AliasName { get; }
    }
    public interface IFeatureClass : IObjectClass
    {
        IFeatureCursor Search(IQueryFilter filter, bool recycling);
        esriGeometryType ShapeType { get; }
        string ShapeFieldName { get; }
        IFeature CreateFeature();
        IFeatureBuffer CreateFeatureBuffer();
    }

    public interface ISelectionSet
    {
        void Search(IQueryFilter filter, bool recycling, ref ICursor cursor);
        int Count { get; }
        void RemoveList(int count, ref int OIDList);   // managed callers pass one id
    }

    public interface IDataset
    {
        string Name { get; }
        IName FullName { get; }
        IWorkspace Workspace { get; }
        bool CanDelete();
        void Delete();
    }
    public interface IDatasetName
    {
        string Name { get; set; }
        IWorkspaceName WorkspaceName { get; set; }
    }
    public interface IFeatureClassName { }
    public interface IWorkspaceName
    {
        string PathName { get; set; }
        string WorkspaceFactoryProgID { get; set; }
    }

    public interface IWorkspace
    {
        string PathName { get; }
    }
    public interface IWorkspace2
    {
        bool NameExists(esriDatasetType type, string name);
    }
    public interface IWorkspaceEdit
    {
        void StartEditing(bool withUndoRedo);
        void StopEditing(bool saveEdits);
        bool IsBeingEdited();
        void StartEditOperation();
        void StopEditOperation();
        void AbortEditOperation();
    }
    public interface IWorkspaceFactory
    {
        IWorkspace OpenFromFile(string fileName, int hWnd);
    }
    public interface IFeatureWorkspace
    {
        IFeatureClass OpenFeatureClass(string name);
        /// <param name="clsid">a UID (or Nothing); not read</param>
        IFeatureClass CreateFeatureClass(string name, IFields fields, object clsid, object extClsid,
            esriFeatureType featureType, string shapeFieldName, string configKeyword);
    }
    public interface IFeatureDataset
    {
        IFeatureClass CreateFeatureClass(string name, IFields fields, object clsid, object extClsid,
            esriFeatureType featureType, string shapeFieldName, string configKeyword);
    }

    public interface IEnumFieldError { }
    public interface IFieldChecker
    {
        IWorkspace ValidateWorkspace { get; set; }
        void Validate(IFields fields, out IEnumFieldError error, out IFields fixedFields);
        void ValidateTableName(string tableName, out string fixedName);
    }
    public interface IObjectClassDescription
    {
        IFields RequiredFields { get; }
    }

    /// <summary>Display is the editor's IScreenDisplay (typed object so the two parts stay apart).</summary>
    public interface IInvalidArea
    {
        object Display { get; set; }
        void Add(object obj);
    }

    public interface IRasterDataset { }
    public interface IDomain { }
}
