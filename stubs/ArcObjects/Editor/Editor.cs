// Stand-in for ArcObjects (ESRI.ArcGIS.Editor): the editor extension with edit sessions on one workspace at a time.
using System;
using System.IO;
using System.Runtime.InteropServices;
using ESRI.ArcGIS.Carto;
using ESRI.ArcGIS.Display;
using ESRI.ArcGIS.Geodatabase;
using ESRI.ArcGIS.esriSystem;

namespace ESRI.ArcGIS.Editor
{
    public enum esriEditState { esriStateNotEditing = 0, esriStateEditing = 1, esriStateEditingUnfocused = 2 }

    public interface IEditor
    {
        esriEditState EditState { get; }
        IWorkspace EditWorkspace { get; }
        IMap Map { get; }
        IScreenDisplay Display { get; }
        void StartEditing(IWorkspace workspace);
        void StopEditing(bool saveChanges);
        void StartOperation();
        void StopOperation(string menuText);
        void AbortOperation();
    }

    public interface IEditLayers
    {
        IFeatureLayer CurrentLayer { get; }
        int CurrentSubtype { get; }
        bool IsEditable(IFeatureLayer layer);
        void SetCurrentLayer(IFeatureLayer layer, int subtype);
    }

    public class Editor : IEditor, IEditLayers, IExtension
    {
        const int E_FAIL = unchecked((int)0x80004005);
        readonly Func<IMap> focusMap;
        bool inOperation;

        public Editor(Func<IMap> focusMap, IScreenDisplay display) { this.focusMap = focusMap; Display = display; }

        public string Name => "ESRI Object Editor";
        public IMap Map => focusMap();
        public IScreenDisplay Display { get; }
        /// <summary>
        /// Only esriStateNotEditing or esriStateEditing is reported here; ArcMap also reports
        /// esriStateEditingUnfocused when the map being edited is not the focus map.
        /// </summary>
        public esriEditState EditState => EditWorkspace == null ? esriEditState.esriStateNotEditing : esriEditState.esriStateEditing;
        public IWorkspace EditWorkspace { get; private set; }
        public IFeatureLayer CurrentLayer { get; private set; }
        public int CurrentSubtype { get; private set; }

        // Host side: raised when a session starts or stops.
        public event EventHandler EditStateChanged;

        public void StartEditing(IWorkspace workspace)
        {
            if (EditWorkspace != null) throw new COMException("An edit session is already open.", E_FAIL);
            ((IWorkspaceEdit)workspace).StartEditing(true);
            EditWorkspace = workspace;
            EditStateChanged?.Invoke(this, EventArgs.Empty);
        }

        public void StopEditing(bool saveChanges)
        {
            if (EditWorkspace == null) return;
            if (inOperation) { if (saveChanges) StopOperation(""); else AbortOperation(); }
            ((IWorkspaceEdit)EditWorkspace).StopEditing(saveChanges);
            EditWorkspace = null;
            CurrentLayer = null;
            EditStateChanged?.Invoke(this, EventArgs.Empty);
        }

        public void StartOperation()
        {
            if (EditWorkspace == null || inOperation) throw new COMException("No edit session, or an operation is already open.", E_FAIL);
            ((IWorkspaceEdit)EditWorkspace).StartEditOperation();
            inOperation = true;
        }

        /// <summary>
        /// menuText is ignored here; in ArcMap it is the name the operation gets on the Edit menu's
        /// Undo and Redo items.
        /// </summary>
        public void StopOperation(string menuText)
        {
            if (!inOperation) return;
            ((IWorkspaceEdit)EditWorkspace).StopEditOperation();
            inOperation = false;
        }

        public void AbortOperation()
        {
            if (!inOperation) return;
            ((IWorkspaceEdit)EditWorkspace).AbortEditOperation();
            inOperation = false;
        }

        // A layer is editable when a session is open on the folder its feature class lives in.
        public bool IsEditable(IFeatureLayer layer) =>
            EditWorkspace != null && layer?.FeatureClass is IDataset ds && ds.Workspace != null &&
            string.Equals(Full(ds.Workspace.PathName), Full(EditWorkspace.PathName), StringComparison.OrdinalIgnoreCase);

        static string Full(string path) => Path.GetFullPath(path.Replace('\\', '/')).TrimEnd('/');

        public void SetCurrentLayer(IFeatureLayer layer, int subtype) { CurrentLayer = layer; CurrentSubtype = subtype; }
    }
}
