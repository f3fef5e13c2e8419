// Stand-in for ArcObjects (ESRI.ArcGIS.Carto): a layer on a shapefile feature class, with its own
// selection; the layer also answers as the class's IDataset and ITable, as the add-in casts it so.
using System.Linq;
using ESRI.ArcGIS.DataSourcesFile;
using ESRI.ArcGIS.esriSystem;
using ESRI.ArcGIS.Geodatabase;
using ESRI.ArcGIS.Geometry;

namespace ESRI.ArcGIS.Carto
{
    /// <summary>
    /// A layer over one shapefile feature class. Its Draw does nothing, and Transparency and
    /// DisplayAnnotation are only stored, unlike the real FeatureLayer, which draws its features
    /// and applies both.
    /// </summary>
    public class FeatureLayer : IGeoFeatureLayer, IFeatureSelection, ILayerEffects, IDataset, ITable
    {
        IFeatureClass featureClass;
        IAnnotateLayerPropertiesCollection annotation;

        /// <summary>Host hook: a layer named after the shapefile at <paramref name="path"/> (Add Data, command line).</summary>
        public static FeatureLayer FromShapefile(string path)
        {
            path = ShapefileWorkspace.LocalPath(path);
            var ws = (IFeatureWorkspace)new ShapefileWorkspaceFactory().OpenFromFile(System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(path)), 0);
            var layer = new FeatureLayer { FeatureClass = ws.OpenFeatureClass(System.IO.Path.GetFileName(path)) };
            layer.Name = layer.FeatureClass.AliasName;
            return layer;
        }

        public string Name { get; set; }
        public bool Visible { get; set; } = true;
        public bool Selectable { get; set; } = true;
        public IFeatureClass FeatureClass
        {
            get { return featureClass; }
            // Only a shapefile feature class can be set here: any other class fails the cast,
            // while the real layer accepts any feature class. Each set also replaces the layer's
            // selection set.
            set { featureClass = value; SelectionSet = new Geodatabase.SelectionSet((ShapefileFeatureClass)value); }
        }
        Geodatabase.ShapefileFeatureClass Cls { get { return (ShapefileFeatureClass)featureClass; } }

        public IEnvelope AreaOfInterest { get { return Cls.Extent; } }
        public void Draw(esriDrawPhase drawPhase, Display.IDisplay display, ITrackCancel trackCancel) { }
        public IFeatureCursor Search(IQueryFilter queryFilter, bool recycling) { return featureClass.Search(queryFilter, recycling); }

        // IGeoFeatureLayer
        public IFeatureRenderer Renderer { get; set; }
        public UID RendererPropertyPageClassID { get; set; }
        public bool DisplayAnnotation { get; set; }
        public IAnnotateLayerPropertiesCollection AnnotationProperties { get { return annotation ?? (annotation = new AnnotateLayerPropertiesCollection()); } }

        // ILayerEffects
        public short Transparency { get; set; }

        // IFeatureSelection
        public ISelectionSet SelectionSet { get; set; }
        /// <summary>Host side: raised by SelectionChanged.</summary>
        public event System.EventHandler SelectionChangedEvent;
        public void SelectFeatures(IQueryFilter filter, esriSelectionResultEnum method, bool justOne)
        {
            var found = Cls.Select(filter).Select(f => f.OID);
            if (justOne) found = found.Take(1);
            var set = (Geodatabase.SelectionSet)SelectionSet;
            var old = set.OIDs.ToList();
            if (method == esriSelectionResultEnum.esriSelectionResultNew || method == esriSelectionResultEnum.esriSelectionResultAnd)
                foreach (var id in old) set.Remove(id);
            foreach (var id in found.ToList())
                switch (method)
                {
                    case esriSelectionResultEnum.esriSelectionResultSubtract: set.Remove(id); break;
                    case esriSelectionResultEnum.esriSelectionResultAnd: if (old.Contains(id)) set.Add(id); break;
                    case esriSelectionResultEnum.esriSelectionResultXOR: if (old.Contains(id)) set.Remove(id); else set.Add(id); break;
                    default: set.Add(id); break;
                }
        }
        public void SelectionChanged() { SelectionChangedEvent?.Invoke(this, System.EventArgs.Empty); }
        public void Clear() { SelectionSet = new Geodatabase.SelectionSet(Cls); }

        // IDataset and ITable of the layer's feature class
        string IDataset.Name { get { return Cls.Name; } }
        public IName FullName { get { return Cls.FullName; } }
        public IWorkspace Workspace { get { return Cls.Workspace; } }
        public bool CanDelete() { return Cls.CanDelete(); }
        public void Delete() { Cls.Delete(); }
        ICursor ITable.Search(IQueryFilter filter, bool recycling) { return ((ITable)Cls).Search(filter, recycling); }
        public IFields Fields { get { return Cls.Fields; } }
        public int FindField(string name) { return Cls.FindField(name); }
    }
}
