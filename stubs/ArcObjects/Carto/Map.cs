// Stand-in for ArcObjects (ESRI.ArcGIS.Carto): the map (layers, feature selection, graphics container, view), group layers,
// elements, layer enumerations and the other Carto interfaces the add-in names.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using ESRI.ArcGIS.Geodatabase;
using ESRI.ArcGIS.Geometry;
using ESRI.ArcGIS.esriSystem;

namespace ESRI.ArcGIS.Carto
{
    /// <summary>
    /// The map, group layers and graphics container keep their contents in plain lists and draw
    /// nothing; most edits raise Changed so the host can redraw. Several calls skip parts of what
    /// the real classes do, as noted where they occur.
    /// </summary>
    public enum esriViewDrawPhase
    {
        esriViewNone = 0, esriViewBackground = 1, esriViewGeography = 2, esriViewGeoSelection = 4, esriViewGraphics = 8,
        esriViewGraphicSelection = 16, esriViewLabels = 32, esriViewForeground = 64
    }

    public interface ISelectionEnvironment { }
    public interface ISelection { }

    public interface IEnumLayer
    {
        void Reset();
        ILayer Next();
    }

    public interface IMap
    {
        string Name { get; set; }
        int LayerCount { get; }
        [IndexerName("Layer")] ILayer this[int index] { get; }
        IEnumLayer Layers(IUID uid = null, bool recursive = false);   // uid: an interface id the layers must have (Nothing: all)
        void AddLayer(ILayer layer);                                  // inserts at index 0, the top of the table of contents
        void DeleteLayer(ILayer layer);
        void SelectByShape(IGeometry shape, ISelectionEnvironment env, bool justOne);
        ISelection FeatureSelection { get; }                         // also IEnumFeature over the selected features of all layers
        void ClearSelection();
        ISpatialReference SpatialReference { get; set; }
    }

    public interface IActiveView
    {
        IMap FocusMap { get; }
        IGraphicsContainer GraphicsContainer { get; }
        IEnvelope Extent { get; set; }
        void Refresh();
        void PartialRefresh(esriViewDrawPhase phase, object data, IEnvelope envelope);
    }

    public interface IElement
    {
        IGeometry Geometry { get; set; }
    }
    public class Element : IElement { public IGeometry Geometry { get; set; } }
    public class MarkerElement : Element { }
    public class LineElement : Element { }
    public class PolygonElement : Element { }

    public interface IEnumElement
    {
        void Reset();
        IElement Next();
    }

    public interface IGraphicsContainer
    {
        void AddElement(IElement element, int zorder);
        void DeleteElement(IElement element);
        void DeleteAllElements();
        void Reset();
        IElement Next();
    }

    public interface IGraphicsContainerSelect
    {
        IEnumElement SelectedElements { get; }
        int ElementSelectionCount { get; }
        void SelectElement(IElement element);
        void UnselectElement(IElement element);
        void SelectAllElements();
        void UnselectAllElements();
    }

    public interface IStandaloneTable { string Name { get; set; } }
    public interface IStandaloneTableCollection
    {
        int StandaloneTableCount { get; }
        void AddStandaloneTable(IStandaloneTable table);
        void RemoveStandaloneTable(IStandaloneTable table);
    }

    public interface IRasterLayer : ILayer { }
    public interface IRasterCatalogLayer : ILayer { }

    public interface ICompositeLayer
    {
        int Count { get; }
        [IndexerName("Layer")] ILayer this[int index] { get; }
    }

    public interface IGroupLayer : ILayer
    {
        void Add(ILayer layer);
        void Delete(ILayer layer);
        void Clear();
    }

    class ListEnum<T> where T : class
    {
        readonly IList<T> items; int pos;
        public ListEnum(IList<T> items) { this.items = items; }
        public void Reset() => pos = 0;
        public T Next() => pos < items.Count ? items[pos++] : null;
    }
    class EnumLayer : ListEnum<ILayer>, IEnumLayer { public EnumLayer(IList<ILayer> l) : base(l) { } }
    class EnumElement : ListEnum<IElement>, IEnumElement { public EnumElement(IList<IElement> l) : base(l) { } }

    public class GroupLayer : IGroupLayer, ICompositeLayer
    {
        readonly List<ILayer> layers = new List<ILayer>();
        public string Name { get; set; } = "New Group Layer";
        public bool Visible { get; set; } = true;
        public IEnvelope AreaOfInterest => Extents.Union(layers.Select(l => l.AreaOfInterest));
        public void Draw(esriDrawPhase drawPhase, Display.IDisplay display, ITrackCancel trackCancel)
        {
            foreach (var l in layers) l.Draw(drawPhase, display, trackCancel);
        }
        public void Add(ILayer layer) => layers.Add(layer);            // a group lists its layers in the order they were added
        public void Delete(ILayer layer) => layers.Remove(layer);
        public void Clear() => layers.Clear();
        public int Count => layers.Count;
        [IndexerName("Layer")] public ILayer this[int index] => layers[index];
        public override string ToString() => Name;
    }

    // The selected features of every feature layer, as ISelection/IEnumFeature.
    class MapSelection : ISelection, IEnumFeature
    {
        readonly List<IFeature> features = new List<IFeature>(); int pos;
        public MapSelection(IEnumerable<ILayer> layers)
        {
            foreach (var fs in layers.OfType<IFeatureSelection>())
            {
                ICursor cursor = null;
                fs.SelectionSet?.Search(null, false, ref cursor);
                for (var row = cursor?.NextRow(); row != null; row = cursor.NextRow())
                    if (row is IFeature f) features.Add(f);
            }
        }
        public void Reset() => pos = 0;
        public IFeature Next() => pos < features.Count ? features[pos++] : null;
    }

    // A data frame: its layers, its graphics and its view. The document's ActiveView, FocusMap and GraphicsContainer are this object.
    public class Map : IMap, IActiveView, IGraphicsContainer, IGraphicsContainerSelect, IStandaloneTableCollection
    {
        readonly List<ILayer> layers = new List<ILayer>();
        readonly List<IElement> elements = new List<IElement>();
        readonly List<IElement> selected = new List<IElement>();
        readonly List<IStandaloneTable> tables = new List<IStandaloneTable>();
        int nextElement;

        // Host side: raised whenever layers, graphics or the view change or get refreshed, so the host can redraw.
        public event EventHandler Changed;
        public void OnChanged() => Changed?.Invoke(this, EventArgs.Empty);

        public string Name { get; set; } = "Layers";
        public ISpatialReference SpatialReference { get; set; }
        public int LayerCount => layers.Count;
        [IndexerName("Layer")] public ILayer this[int index] => layers[index];

        public void AddLayer(ILayer layer) { layers.Insert(0, layer); OnChanged(); }

        public void DeleteLayer(ILayer layer)
        {
            if (!layers.Remove(layer))
                foreach (var g in layers.OfType<IGroupLayer>()) g.Delete(layer);
            OnChanged();
        }

        // Layers top to bottom; with recursive, the layers inside group layers follow their group.
        public IEnumerable<ILayer> AllLayers(bool recursive)
        {
            foreach (var l in layers)
            {
                yield return l;
                if (recursive && l is ICompositeLayer c)
                    foreach (var sub in Expand(c)) yield return sub;
            }
        }
        static IEnumerable<ILayer> Expand(ICompositeLayer c)
        {
            for (int i = 0; i < c.Count; i++)
            {
                yield return c[i];
                if (c[i] is ICompositeLayer inner) foreach (var sub in Expand(inner)) yield return sub;
            }
        }

        static readonly Dictionary<string, Type> layerIids = new Dictionary<string, Type>(StringComparer.OrdinalIgnoreCase)
        {
            { "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}", typeof(IGeoFeatureLayer) },
        };

        public IEnumLayer Layers(IUID uid = null, bool recursive = false)
        {
            Type want = null;
            // Only the IGeoFeatureLayer interface id is recognised. Any other uid leaves want
            // null, so every layer is returned, whereas the real Layers returns only the layers
            // that implement the given interface.
            if (uid != null) layerIids.TryGetValue(Convert.ToString(uid.Value), out want);
            return new EnumLayer(AllLayers(recursive).Where(l => want == null || want.IsInstanceOfType(l)).ToList());
        }

        // Selects, in every selectable feature layer, the features the shape intersects.
        public void SelectByShape(IGeometry shape, ISelectionEnvironment env, bool justOne) =>
            SelectByShape(shape, esriSelectionResultEnum.esriSelectionResultNew, justOne);

        /// <summary>
        /// The overload taking an ISelectionEnvironment passes New here and ignores the
        /// environment, so every call from it replaces the selection. In the real Map, the
        /// selection environment decides how the result combines.
        /// </summary>
        public void SelectByShape(IGeometry shape, esriSelectionResultEnum method, bool justOne)
        {
            foreach (var fl in AllLayers(true).OfType<IFeatureLayer>().Where(l => l.Selectable).ToList())
            {
                var filter = new SpatialFilter { Geometry = shape, SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects, GeometryField = fl.FeatureClass?.ShapeFieldName };
                if (fl is IFeatureSelection fs) { fs.SelectFeatures(filter, method, justOne); fs.SelectionChanged(); }
            }
            OnChanged();
        }

        public ISelection FeatureSelection => new MapSelection(AllLayers(true));

        public void ClearSelection()
        {
            foreach (var fs in AllLayers(true).OfType<IFeatureSelection>()) fs.Clear();
            OnChanged();
        }

        // IActiveView
        public IMap FocusMap => this;
        public IGraphicsContainer GraphicsContainer => this;
        /// <summary>
        /// A plain stored value, null until set. The real view also fits the extent to the window's
        /// shape; this one does not.
        /// </summary>
        public IEnvelope Extent { get; set; }
        public void Refresh() => OnChanged();
        /// <summary>
        /// Redraws everything: phase, data and envelope are ignored. The real PartialRefresh limits
        /// the redraw to that phase and area.
        /// </summary>
        public void PartialRefresh(esriViewDrawPhase phase, object data, IEnvelope envelope) => OnChanged();

        // IGraphicsContainer / IGraphicsContainerSelect
        public IList<IElement> Elements => elements.AsReadOnly();
        public void AddElement(IElement element, int zorder) { elements.Add(element); OnChanged(); }
        public void DeleteElement(IElement element) { elements.Remove(element); selected.Remove(element); OnChanged(); }
        public void DeleteAllElements() { elements.Clear(); selected.Clear(); OnChanged(); }
        public void Reset() => nextElement = 0;
        public IElement Next() => nextElement < elements.Count ? elements[nextElement++] : null;
        public IEnumElement SelectedElements => new EnumElement(selected.ToList());
        public int ElementSelectionCount => selected.Count;
        public void SelectElement(IElement element) { if (elements.Contains(element) && !selected.Contains(element)) selected.Add(element); OnChanged(); }
        public void UnselectElement(IElement element) { selected.Remove(element); OnChanged(); }
        public void SelectAllElements() { selected.Clear(); selected.AddRange(elements); OnChanged(); }
        public void UnselectAllElements() { selected.Clear(); OnChanged(); }

        // IStandaloneTableCollection
        public int StandaloneTableCount => tables.Count;
        public void AddStandaloneTable(IStandaloneTable table) => tables.Add(table);
        public void RemoveStandaloneTable(IStandaloneTable table) => tables.Remove(table);
    }

    // Marks areas of the display for redrawing; with no map picture it only collects what it is given.
    public class InvalidArea : IInvalidArea
    {
        readonly List<object> items = new List<object>();
        public object Display { get; set; }
        public void Add(object obj) => items.Add(obj);
        public void Invalidate(short screenCache) => items.Clear();
    }

    static class Extents
    {
        // The envelope around all the given ones (Nothing when there are none).
        public static IEnvelope Union(IEnumerable<IEnvelope> envelopes)
        {
            IEnvelope u = null;
            foreach (var e in envelopes.Where(e => e != null && !e.IsEmpty))
                u = u == null ? new Envelope(e.XMin, e.YMin, e.XMax, e.YMax)
                  : new Envelope(Math.Min(u.XMin, e.XMin), Math.Min(u.YMin, e.YMin), Math.Max(u.XMax, e.XMax), Math.Max(u.YMax, e.YMax));
            return u;
        }
    }

    public class AnnotateLayerProperties : IAnnotateLayerProperties { }

    // A feature layer's label classes: one default class.
    public class AnnotateLayerPropertiesCollection : IAnnotateLayerPropertiesCollection
    {
        readonly List<IAnnotateLayerProperties> items = new List<IAnnotateLayerProperties> { new AnnotateLayerProperties() };
        public int Count => items.Count;
        public void QueryItem(int index, ref IAnnotateLayerProperties properties, ref IElementCollection placedElements, ref IElementCollection unplacedElements)
        {
            properties = index >= 0 && index < items.Count ? items[index] : null;
        }
    }
}
