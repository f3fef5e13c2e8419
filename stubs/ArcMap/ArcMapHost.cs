// Stands in for ArcMap, the host program that loads the add-in: its start-up and the user's host actions,
// without a window, so the window and the add-in's tests run the same code.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Xml.Linq;
using ESRI.ArcGIS.ArcMapUI;
using ESRI.ArcGIS.Carto;
using ESRI.ArcGIS.Desktop.AddIns;
using ESRI.ArcGIS.Framework;
using ESRI.ArcGIS.Geodatabase;
using ESRI.ArcGIS.Geometry;

namespace ArcMap
{
    // One command the add-in declares in Config.esriaddinx, with the button object made from its class.
    public class AddInCommand
    {
        public string Id { get; internal set; }
        public string Caption { get; internal set; }
        public Button Button { get; internal set; }
    }

    public class ArcMapHost
    {
        static readonly XNamespace Ns = "http://schemas.esri.com/Desktop/AddIns";

        public MxApplication Application { get; } = new MxApplication();
        public MxDocument Document => Application.MxDocument;
        public Map Map => Document.Map;
        public AddInEntryPoint StartupObject { get; }
        public IList<AddInCommand> Commands { get; } = new List<AddInCommand>();

        // Starts as ArcMap does: application registered, the add-in's startup object initialised with it as hook,
        // one button per declared command, then the given shapefiles as layers (the first one on top).
        // addInFolder holds Config.esriaddinx and the library it names (default: the folder of this program).
        public ArcMapHost(string addInFolder = null, params string[] shapefiles)
        {
            AppROT.Register(Application);
            addInFolder = addInFolder ?? Path.GetDirectoryName(typeof(ArcMapHost).Assembly.Location);
            var addIn = XDocument.Load(Path.Combine(addInFolder, "Config.esriaddinx")).Root.Element(Ns + "AddIn");
            var library = (string)addIn.Attribute("library");
            var asm = AppDomain.CurrentDomain.GetAssemblies().FirstOrDefault(a => a.GetName().Name == Path.GetFileNameWithoutExtension(library))
                      ?? Assembly.LoadFrom(Path.Combine(addInFolder, library));
            StartupObject = (AddInEntryPoint)Activator.CreateInstance(asm.GetTypes().Single(t => t.IsDefined(typeof(StartupObjectAttribute), false)));
            StartupObject.Load(Application);
            foreach (var b in addIn.Descendants(Ns + "Commands").Elements(Ns + "Button"))
                Commands.Add(new AddInCommand
                {
                    Id = (string)b.Attribute("id"),
                    Caption = (string)b.Attribute("caption"),
                    Button = (Button)Activator.CreateInstance(asm.GetType((string)addIn.Attribute("namespace") + "." + (string)b.Attribute("class"), true))
                });
            AddData(shapefiles);
        }

        public void Shutdown()
        {
            StartupObject.Unload();
            AppROT.Unregister(Application);
        }

        // Adds each shapefile as a layer; the first path ends at the top of the table of contents.
        public void AddData(IEnumerable<string> paths)
        {
            foreach (var p in (paths ?? new string[0]).Reverse()) Application.AddShapefile(p);
            if (Map.Extent == null && Map.LayerCount > 0) Document.CommandBars.Find("{0830FB35-7EE6-11D0-87EC-080009EC732A}").Execute();   // Full Extent
        }

        public void StartEditing()
        {
            var layer = Document.SelectedLayer as IFeatureLayer ?? throw new InvalidOperationException("Select a feature layer in the table of contents first.");
            Application.Editor.StartEditing(((IDataset)layer.FeatureClass).Workspace);
        }

        public void StopEditing() => Application.Editor.StopEditing(true);

        // A POLYGON or LINESTRING graphic added to the focus map's graphics, and made the selected one.
        public IElement AddGraphic(string wkt)
        {
            var shape = Shapes.FromWkt(wkt);
            IElement element = shape is IPolygon ? new PolygonElement() : shape is IPolyline ? (IElement)new LineElement()
                : throw new ArgumentException("Only POLYGON or LINESTRING graphics can be drawn.");
            element.Geometry = shape;
            Map.AddElement(element, 0);
            Map.UnselectAllElements();
            Map.SelectElement(element);
            return element;
        }

        public void SelectAllGraphics() => Map.SelectAllElements();
        public void ClearGraphicSelection() => Map.UnselectAllElements();

        public void SelectLayer(ILayer layer)
        {
            Document.SelectedLayer = layer;
            Document.CurrentContentsView.SelectedItem = layer;
        }

        // Selects the features of the selected layer that match the where clause (empty: all); returns how many.
        public int SelectFeatures(string where)
        {
            var layer = Document.SelectedLayer as IFeatureSelection ?? throw new InvalidOperationException("Select a feature layer in the table of contents first.");
            layer.SelectFeatures(string.IsNullOrWhiteSpace(where) ? null : new QueryFilter { WhereClause = where }, esriSelectionResultEnum.esriSelectionResultNew, false);
            layer.SelectionChanged();
            Map.OnChanged();
            return layer.SelectionSet.Count;
        }

        public void ClearSelection() => Map.ClearSelection();

        // The selected-feature count of each feature layer, the graphics selected and the view's extent.
        public string Status
        {
            get
            {
                var counts = Map.AllLayers(true).OfType<IFeatureLayer>().Select(l => $"{l.Name}: {((IFeatureSelection)l).SelectionSet.Count} selected");
                var e = Map.Extent;
                return string.Join("; ", counts) + $"  |  Graphics: {Map.ElementSelectionCount} of {Map.Elements.Count} selected" + (e == null ? "  |  Extent: none" : $"  |  Extent: {e.XMin:G6}, {e.YMin:G6} – {e.XMax:G6}, {e.YMax:G6}");
            }
        }
    }
}
