// Stand-in for ArcObjects (ESRI.ArcGIS.DataSourcesFile): the shapefile workspace factory and a folder
// workspace. Process-wide caches: one workspace per folder, one in-memory feature class per .shp file,
// shared by every layer and cursor on it.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using ESRI.ArcGIS.esriSystem;
using ESRI.ArcGIS.Geodatabase;

namespace ESRI.ArcGIS.DataSourcesFile
{
    public class ShapefileWorkspaceFactory : IWorkspaceFactory
    {
        public IWorkspace OpenFromFile(string fileName, int hWnd) { return ShapefileWorkspace.Open(fileName); }
    }

    public class ShapefileWorkspace : IWorkspace, IWorkspace2, IFeatureWorkspace, IWorkspaceEdit, IDataset
    {
        static readonly Dictionary<string, ShapefileWorkspace> Workspaces = new Dictionary<string, ShapefileWorkspace>();
        static readonly Dictionary<string, ShapefileFeatureClass> Classes = new Dictionary<string, ShapefileFeatureClass>();
        // Hresults the add-in tests: a shapefile of that name exists / the name is not valid.
        internal const int AlreadyExists = -2147220653, InvalidName = -2147220655;

        bool editing;
        readonly List<Action> undo = new List<Action>();

        ShapefileWorkspace(string path) { PathName = path; }

        /// <summary>Windows paths as the add-in writes them ("\" separators) made local.</summary>
        public static string LocalPath(string path)
        {
            return Path.DirectorySeparatorChar == '/' ? path.Replace('\\', '/') : path;
        }

        internal static ShapefileWorkspace Open(string folder)
        {
            var full = Path.GetFullPath(LocalPath(folder ?? ""));
            if (full.Length > 1) full = full.TrimEnd(Path.DirectorySeparatorChar);
            if (!Directory.Exists(full)) throw new System.Runtime.InteropServices.COMException("Folder not found: " + folder, unchecked((int)0x80004005));
            if (!Workspaces.TryGetValue(full, out var ws)) Workspaces[full] = ws = new ShapefileWorkspace(full);
            return ws;
        }

        /// <summary>The .shp path of a name ("roads", "roads.shp" or a full path); an existing file matches case-insensitively.</summary>
        internal string ShpPath(string name)
        {
            name = LocalPath(name);
            if (name.EndsWith(".shp", StringComparison.OrdinalIgnoreCase)) name = name.Substring(0, name.Length - 4);
            var path = Path.Combine(PathName, name + ".shp");
            if (!File.Exists(path) && Directory.Exists(Path.GetDirectoryName(path)))
                path = Directory.GetFiles(Path.GetDirectoryName(path)).FirstOrDefault(f => string.Equals(f, path, StringComparison.OrdinalIgnoreCase)) ?? path;
            return path;
        }

        public string PathName { get; private set; }

        public IFeatureClass OpenFeatureClass(string name)
        {
            var path = ShpPath(name);
            if (Classes.TryGetValue(path, out var c)) return c;
            if (!File.Exists(path)) throw new System.Runtime.InteropServices.COMException("Cannot open feature class " + name, unchecked((int)0x80004005));
            return Classes[path] = ShapefileFeatureClass.Read(this, path);
        }

        public IFeatureClass CreateFeatureClass(string name, IFields fields, object clsid, object extClsid,
            esriFeatureType featureType, string shapeFieldName, string configKeyword)
        {
            var bare = Path.GetFileNameWithoutExtension(LocalPath(name ?? ""));
            if (bare.Length == 0 || name.IndexOfAny(":*?\"<>|".ToCharArray()) >= 0)
                throw new System.Runtime.InteropServices.COMException("Invalid shapefile name: " + name, InvalidName);
            var path = ShpPath(name);
            if (File.Exists(path) || Classes.ContainsKey(path))
                throw new System.Runtime.InteropServices.COMException("A shapefile named " + name + " already exists.", AlreadyExists);
            var c = new ShapefileFeatureClass(this, path, fields);
            c.Save();
            return Classes[path] = c;
        }

        /// <summary>
        /// The dataset type is ignored here and only a .shp file of that name is looked for,
        /// whereas ArcObjects checks the name against the dataset type asked for.
        /// </summary>
        public bool NameExists(esriDatasetType type, string name) { return File.Exists(ShpPath(name)); }

        internal void DeleteClass(ShapefileFeatureClass c)
        {
            var stem = c.ShpPath.Substring(0, c.ShpPath.Length - 4);
            foreach (var ext in new[] { ".shp", ".shx", ".dbf", ".prj", ".cpg", ".sbn", ".sbx", ".shp.xml" })
                if (File.Exists(stem + ext)) File.Delete(stem + ext);
            Classes.Remove(c.ShpPath);
            c.Removed = true;
            foreach (var f in c.Rows) f.Deleted = true;
            c.Rows.Clear();
        }

        IEnumerable<ShapefileFeatureClass> Mine() { return Classes.Values.Where(c => c.Ws == this).ToList(); }

        // IWorkspaceEdit: while a session is open, Store/Delete only mark the class; StopEditing(true) writes it,
        // StopEditing(false) reads the file again. An edit operation can be aborted back to its start.
        public void StartEditing(bool withUndoRedo) { editing = true; }
        public void StopEditing(bool saveEdits)
        {
            foreach (var c in Mine().Where(c => c.Dirty)) if (saveEdits) c.Save(); else c.Reload();
            editing = false; undo.Clear();
        }
        public bool IsBeingEdited() { return editing; }
        public void StartEditOperation() { undo.Clear(); undo.AddRange(Mine().Select(c => c.Snapshot())); }
        public void StopEditOperation() { undo.Clear(); }
        public void AbortEditOperation() { foreach (var u in undo) u(); undo.Clear(); }

        // IDataset
        public string Name { get { return Path.GetFileName(PathName); } }
        public IName FullName { get { return new WorkspaceName { PathName = PathName, WorkspaceFactoryProgID = "esriDataSourcesFile.ShapefileWorkspaceFactory" }; } }
        public IWorkspace Workspace { get { return this; } }
        public bool CanDelete() { return false; }
        public void Delete() { throw new NotSupportedException("ShapefileWorkspace.Delete"); }
    }
}
