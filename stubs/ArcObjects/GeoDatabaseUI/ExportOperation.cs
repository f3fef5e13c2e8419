// Stand-in for ArcObjects (ESRI.ArcGIS.GeoDatabaseUI): exporting a feature class to a new shapefile, and
// the calculator object the add-in creates.
using System.Linq;
using ESRI.ArcGIS.DataSourcesFile;
using ESRI.ArcGIS.esriSystem;
using ESRI.ArcGIS.Geodatabase;

namespace ESRI.ArcGIS.GeoDatabaseUI
{
    public class ExportOperation : IExportOperation
    {
        /// <summary>Writes a copy of the input's rows (those the filter or selection set give, else all) under the output name.</summary>
        public void ExportFeatureClass(IDatasetName inputDatasetName, IQueryFilter queryFilter, ISelectionSet selectionSet,
            IGeometryDef geometryDef, IFeatureClassName outputName, int hWnd)
        {
            var src = (ShapefileFeatureClass)((IName)inputDatasetName).Open();
            var outDs = (IDatasetName)outputName;
            var ws = (ShapefileWorkspace)((IName)outDs.WorkspaceName).Open();
            if (ws.NameExists(esriDatasetType.esriDTFeatureClass, outDs.Name))
                throw new System.Runtime.InteropServices.COMException("The output " + outDs.Name + " already exists.", -2147220987);
            var dst = (ShapefileFeatureClass)ws.CreateFeatureClass(outDs.Name, src.Fields, null, null, esriFeatureType.esriFTSimple, src.ShapeFieldName, "");
            ICursor cursor = null;
            if (selectionSet != null) selectionSet.Search(queryFilter, false, ref cursor);
            else cursor = ((ITable)src).Search(queryFilter, false);
            for (var row = (Feature)cursor.NextRow(); row != null; row = (Feature)cursor.NextRow())
            {
                var f = dst.NewRow();
                f.Values = (object[])row.Values.Clone();
                f.Geom = row.Geom?.Copy();
                dst.Rows.Add(f);
            }
            dst.Save();
        }
    }

    public class Calculator : ICalculator { }
}
