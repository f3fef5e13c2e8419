// Stand-in for ArcObjects (ESRI.ArcGIS.GeoDatabaseUI): interfaces the add-in uses.
using ESRI.ArcGIS.Geodatabase;

namespace ESRI.ArcGIS.GeoDatabaseUI
{
    public interface IExportOperation
    {
        void ExportFeatureClass(IDatasetName inputDatasetName, IQueryFilter queryFilter, ISelectionSet selectionSet,
            IGeometryDef geometryDef, IFeatureClassName outputName, int hWnd);
    }
    public interface ICalculator { }
}
