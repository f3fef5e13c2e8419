// Stand-in for ArcObjects (ESRI.ArcGIS.Framework): application, document and command interfaces, the process-wide
// table of running applications (AppROT) and the style gallery.
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using ESRI.ArcGIS.Display;
using ESRI.ArcGIS.esriSystem;

namespace ESRI.ArcGIS.Framework
{
    public interface IApplication
    {
        IDocument Document { get; }
        ICommandItem CurrentTool { get; set; }
        IExtension FindExtensionByCLSID(IUID extensionCLSID);
        IExtension FindExtensionByName(string extensionName);
    }

    public interface IDocument
    {
        ICommandBars CommandBars { get; }
    }

    public enum esriCommandTypes { esriCmdTypeCommand = 0, esriCmdTypeTool = 1, esriCmdTypeToolbar = 2, esriCmdTypeMenu = 3 }

    public interface ICommandItem
    {
        string Name { get; }
        esriCommandTypes Type { get; }
        void Execute();
    }

    public interface ICommandBar
    {
        ICommandItem Find(object identifier, bool noRecurse = false);
    }

    public interface ICommandBars
    {
        // identifier: a UID/IUID (or its string value). Nothing when no such command exists.
        ICommandItem Find(object identifier, bool noRecurse = false, bool noCreate = false);
    }

    public interface IDockableWindowManager { }

    public interface IAppROT
    {
        int Count { get; }
        [IndexerName("Item")] IApplication this[int index] { get; }
    }

    // Every `New AppROT` lists the applications the host registered in this process, in registration order.
    public class AppROT : IAppROT
    {
        static readonly List<IApplication> running = new List<IApplication>();

        public static void Register(IApplication app) { lock (running) if (!running.Contains(app)) running.Add(app); }
        public static void Unregister(IApplication app) { lock (running) running.Remove(app); }

        public int Count { get { lock (running) return running.Count; } }
        public IApplication this[int index] { get { lock (running) return running[index]; } }
    }

    // All galleries share one store (Display.StyleStore), so `New StyleGallery` sees what IMxDocument.StyleGallery holds.
    public class StyleGallery : IStyleGallery
    {
        public IEnumStyleGalleryItem this[string styleClass, object styleSet, string category] => StyleStore.Items(styleClass, styleSet, category);
        public void AddItem(IStyleGalleryItem item) => StyleStore.Add(item);
        public void RemoveItem(IStyleGalleryItem item) => StyleStore.Remove(item);
    }
}
