// Stand-in for ArcObjects (ESRI.ArcGIS.Carto): the layer interfaces FeatureLayer implements (contract between part 1 and part 2).
// Part 1 writes everything under Carto but FeatureLayer.cs; part 2 writes Geodatabase, Geometry, DataSourcesFile, GeoDatabaseUI
// and the esriSystem types tied to data (ISet/SetClass, IName). Part 1 writes esriSystem.UID/UIDClass/IUID/ITrackCancel/esriDrawPhase,
// Display.IDisplay/IScreenDisplay, and Carto.AnnotateLayerPropertiesCollection (a FeatureLayer can hand out `new AnnotateLayerPropertiesCollection()`).
using ESRI.ArcGIS.Geodatabase;
using ESRI.ArcGIS.Geometry;

namespace ESRI.ArcGIS.Carto
{
    public interface ILayer
    {
        string Name { get; set; }
        IEnvelope AreaOfInterest { get; }
        bool Visible { get; set; }
        void Draw(esriSystem.esriDrawPhase drawPhase, Display.IDisplay display, esriSystem.ITrackCancel trackCancel);
    }

    public interface IFeatureLayer : ILayer
    {
        IFeatureClass FeatureClass { get; set; }
        bool Selectable { get; set; }
        IFeatureCursor Search(IQueryFilter queryFilter, bool recycling);
    }

    public interface IFeatureRenderer
    {
        string[] Labels { get; }   // host side: the renderer's class labels, to show a legend
    }

    public interface IGeoFeatureLayer : IFeatureLayer
    {
        IFeatureRenderer Renderer { get; set; }
        esriSystem.UID RendererPropertyPageClassID { get; set; }
        bool DisplayAnnotation { get; set; }
        IAnnotateLayerPropertiesCollection AnnotationProperties { get; }
    }

    public enum esriSelectionResultEnum { esriSelectionResultNew = 0, esriSelectionResultAdd = 1, esriSelectionResultSubtract = 2, esriSelectionResultAnd = 3, esriSelectionResultXOR = 4 }

    public interface IFeatureSelection
    {
        // Replaces (New) / extends the layer's selection with the features the filter finds (a SpatialFilter too).
        void SelectFeatures(IQueryFilter filter, esriSelectionResultEnum method, bool justOne);
        void SelectionChanged();
        ISelectionSet SelectionSet { get; set; }
        void Clear();
    }

    public interface ILayerEffects
    {
        short Transparency { get; set; }
    }

    public interface IAnnotateLayerProperties { }
    public interface IElementCollection { }

    public interface IAnnotateLayerPropertiesCollection
    {
        int Count { get; }
        void QueryItem(int index, ref IAnnotateLayerProperties properties, ref IElementCollection placedElements, ref IElementCollection unplacedElements);
    }
}
