// Stand-in for ArcObjects (ESRI.ArcGIS.ArcMapUI): the map application, its document and the table of contents view.
using System;
using ESRI.ArcGIS.Carto;
using ESRI.ArcGIS.Display;
using ESRI.ArcGIS.Framework;
using ESRI.ArcGIS.esriSystem;

namespace ESRI.ArcGIS.ArcMapUI
{
    public interface IMxApplication
    {
        IAppDisplay Display { get; }
    }

    public interface IContentsView
    {
        object SelectedItem { get; set; }
        object ContextItem { get; set; }
    }
    public class ContentsView : IContentsView
    {
        public object SelectedItem { get; set; }
        public object ContextItem { get; set; }
    }

    public interface IDocumentEvents_Event { }

    public interface IMxDocument
    {
        IMap FocusMap { get; }
        IActiveView ActiveView { get; }
        IActiveView ActivatedView { get; }
        ILayer SelectedLayer { get; }
        IContentsView CurrentContentsView { get; }
        IStyleGallery StyleGallery { get; }
        void UpdateContents();
    }

    public class MxDocument : IDocument, IMxDocument
    {
        readonly Map map = new Map();
        ILayer selectedLayer;

        public MxDocument(MxApplication app) { CommandBars = new CommandBars(app, this); }

        public Map Map => map;
        public IMap FocusMap => map;
        public IActiveView ActiveView => map;
        public IActiveView ActivatedView => map;
        public IContentsView CurrentContentsView { get; } = new ContentsView();
        public IStyleGallery StyleGallery { get; } = new StyleGallery();
        public ICommandBars CommandBars { get; }
        public void UpdateContents() => map.OnChanged();

        // Host side: selecting a layer in the table of contents sets this and the contents view's SelectedItem.
        public ILayer SelectedLayer
        {
            get => selectedLayer;
            set { selectedLayer = value; CurrentContentsView.SelectedItem = value; }
        }

        // The layer cut or copied to the clipboard by the copy command.
        internal ILayer Clipboard { get; set; }
    }

    // The map application: IApplication and IMxApplication, with its document, display and editor extension.
    public class MxApplication : IApplication, IMxApplication
    {
        public MxApplication()
        {
            MxDocument = new MxDocument(this);
            var display = new AppDisplay();
            Display = display;
            Editor = new Editor.Editor(() => MxDocument.FocusMap, display);
        }

        public MxDocument MxDocument { get; }
        public IDocument Document => MxDocument;
        public IAppDisplay Display { get; }
        public Editor.Editor Editor { get; }
        public ICommandItem CurrentTool { get; set; }

        // Host side: the Add Data command asks this for the shapefile paths to add (null or empty: the user cancelled).
        public Func<string[]> AddDataPrompt { get; set; }

        public IExtension FindExtensionByName(string extensionName) =>
            string.Equals(extensionName, Editor.Name, StringComparison.OrdinalIgnoreCase) ? Editor : null;

        public IExtension FindExtensionByCLSID(IUID extensionCLSID)
        {
            var id = Convert.ToString(extensionCLSID?.Value);
            return string.Equals(id, "esriEditor.Editor", StringComparison.OrdinalIgnoreCase) ? Editor : null;
        }

        // Host side (and Add Data): opens a shapefile as a feature layer named after the file and adds it at the top of the focus map.
        public IFeatureLayer AddShapefile(string path)
        {
            var layer = FeatureLayer.FromShapefile(path);
            MxDocument.FocusMap.AddLayer(layer);
            return layer;
        }
    }
}
