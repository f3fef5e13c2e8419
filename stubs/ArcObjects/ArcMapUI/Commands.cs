// Stand-in for ArcObjects (ESRI.ArcGIS.ArcMapUI): the application's commands the add-in runs through ICommandBars.Find.
using System;
using System.Collections.Generic;
using System.Linq;
using ESRI.ArcGIS.Carto;
using ESRI.ArcGIS.Framework;
using ESRI.ArcGIS.Geometry;
using ESRI.ArcGIS.esriSystem;

namespace ESRI.ArcGIS.ArcMapUI
{
    /// <summary>
    /// Runs each registered id's action on the document's map. Find ignores noRecurse and noCreate.
    /// An id not registered here gives null, whereas the real ICommandBars.Find can reach any
    /// command the application has.
    /// </summary>
    class Command : ICommandItem
    {
        readonly Action run;
        public Command(string name, Action run) { Name = name; this.run = run; }
        public string Name { get; }
        public virtual esriCommandTypes Type => esriCommandTypes.esriCmdTypeCommand;
        public void Execute() => run();
    }

    // A toolbar: a command item that is also a command bar holding its own commands.
    class Toolbar : Command, ICommandBar
    {
        readonly Dictionary<string, ICommandItem> items;
        public Toolbar(string name, Dictionary<string, ICommandItem> items) : base(name, () => { }) { this.items = items; }
        public override esriCommandTypes Type => esriCommandTypes.esriCmdTypeToolbar;
        public ICommandItem Find(object identifier, bool noRecurse = false) =>
            items.TryGetValue(CommandBars.IdOf(identifier), out var c) ? c : null;
    }

    public class CommandBars : ICommandBars
    {
        readonly Dictionary<string, ICommandItem> commands = new Dictionary<string, ICommandItem>(StringComparer.OrdinalIgnoreCase);
        readonly MxApplication app;
        readonly MxDocument doc;

        internal CommandBars(MxApplication app, MxDocument doc)
        {
            this.app = app; this.doc = doc;
            commands["esriArcMapUI.AddDataCommand"] = new Command("Add Data", AddData);
            commands["{37C833F3-DBFD-11D1-AA7E-00C04FA37860}"] = new Command("Clear Selected Features", () => doc.Map.ClearSelection());
            commands["{18DF94D9-0F8A-11D2-94B1-080009EEBECB}"] = new Command("Copy Layer", () => doc.Clipboard = doc.CurrentContentsView.ContextItem as ILayer);
            commands["{A33D9407-7ED5-11D0-8D7C-0080C7A4557D}"] = new Command("Paste Layer", PasteLayer);
            commands["{57610895-4F78-11D2-AAAB-000000000000}"] = new Command("Select By Graphics", SelectByGraphics);
            commands["{AB073B49-DE5E-11D1-AA80-00C04FA37860}"] = new Command("Zoom To Selected Features", ZoomToSelected);
            commands["{0830FB35-7EE6-11D0-87EC-080009EC732A}"] = new Command("Full Extent", FullExtent);
            commands["esriArcMapUIStandardToolbar"] = new Toolbar("Standard", new Dictionary<string, ICommandItem>(StringComparer.OrdinalIgnoreCase)
            {
                { "esriControls.ControlsSelectAllCommand", new Command("Select All Elements", () => doc.Map.SelectAllElements()) }
            });
        }

        internal static string IdOf(object identifier) => Convert.ToString(identifier is IUID u ? u.Value : identifier) ?? "";

        public ICommandItem Find(object identifier, bool noRecurse = false, bool noCreate = false) =>
            commands.TryGetValue(IdOf(identifier), out var c) ? c : null;

        void AddData()
        {
            foreach (var path in app.AddDataPrompt?.Invoke() ?? new string[0]) app.AddShapefile(path);
        }

        // Pastes the copied feature layer as a new layer on the same feature class, at the top of the focus map.
        void PasteLayer()
        {
            if (!(doc.Clipboard is IFeatureLayer src)) return;
            // The pasted layer takes over only the feature class, name and renderer.
            // Selectability, transparency and label settings come from FeatureLayer defaults,
            // while a real paste keeps the copied layer's properties.
            IGeoFeatureLayer copy = new FeatureLayer();
            copy.FeatureClass = src.FeatureClass;
            copy.Name = src.Name;
            if (src is IGeoFeatureLayer g) copy.Renderer = g.Renderer;
            doc.Map.AddLayer(copy);
        }

        // Selects the features the selected graphics intersect: the first graphic starts a new selection, the others add to it.
        void SelectByGraphics()
        {
            var method = esriSelectionResultEnum.esriSelectionResultNew;
            var shapes = doc.Map.SelectedElements;
            for (var e = shapes.Next(); e != null; e = shapes.Next())
            {
                doc.Map.SelectByShape(e.Geometry, method, false);
                method = esriSelectionResultEnum.esriSelectionResultAdd;
            }
        }

        void ZoomToSelected()
        {
            var envelopes = new List<IEnvelope>();
            var features = (Geodatabase.IEnumFeature)doc.Map.FeatureSelection;
            for (var f = features.Next(); f != null; f = features.Next()) envelopes.Add(f.Shape?.Envelope);
            var extent = Extents.Union(envelopes);
            if (extent != null) doc.Map.Extent = extent;
            doc.Map.Refresh();
        }

        void FullExtent()
        {
            doc.Map.Extent = Extents.Union(doc.Map.AllLayers(false).Select(l => l.AreaOfInterest));
            doc.Map.Refresh();
        }
    }
}
