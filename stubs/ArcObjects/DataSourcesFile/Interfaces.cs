// Stand-in for ArcObjects (ESRI.ArcGIS.DataSourcesFile): coverage interfaces the add-in tests for.
namespace ESRI.ArcGIS.DataSourcesFile
{
    public enum esriFeatureClassTopology { esriFCTNone = 0, esriFCTExists = 1, esriFCTBuilt = 2 }
    public interface ICoverageFeatureClass
    {
        esriFeatureClassTopology Topology { get; }
    }
}
