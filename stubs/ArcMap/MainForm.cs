// Stands in for ArcMap, the host program that loads the add-in: the window with the add-in's toolbar,
// the table of contents (with each layer's renderer classes as its legend), the host actions and a status line.
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using ESRI.ArcGIS.Carto;

namespace ArcMap
{
    public class MainForm : Form
    {
        readonly ArcMapHost host;
        readonly TreeView toc = new TreeView { Dock = DockStyle.Fill, HideSelection = false };
        readonly ToolStripStatusLabel status = new ToolStripStatusLabel();
        readonly ToolStripTextBox wkt = new ToolStripTextBox { AutoSize = false, Width = 320, ToolTipText = "WKT: POLYGON ((x y, ...)) or LINESTRING (x y, ...)" };
        readonly ToolStripTextBox where = new ToolStripTextBox { AutoSize = false, Width = 200, ToolTipText = "Where clause (empty: all features)" };
        readonly Timer timer = new Timer { Interval = 500 };
        bool tocDirty = true;
        TreeNode selectedNode;

        public MainForm(string[] args)
        {
            Text = "ArcMap";
            Size = new Size(1200, 700);
            host = new ArcMapHost(null, args);
            host.Application.AddDataPrompt = () =>
            {
                using (var dlg = new OpenFileDialog { Filter = "Shapefiles (*.shp)|*.shp", Multiselect = true, Title = "Add Data" })
                    return dlg.ShowDialog(this) == DialogResult.OK ? dlg.FileNames : null;
            };

            var addIn = new ToolStrip { LayoutStyle = ToolStripLayoutStyle.Flow };
            foreach (var c in host.Commands)
            {
                var item = new ToolStripButton(c.Caption) { Tag = c, ToolTipText = c.Id };
                item.Click += (s, e) => Run(c.Button.Click);
                addIn.Items.Add(item);
            }

            var actions = new ToolStrip { LayoutStyle = ToolStripLayoutStyle.Flow };
            actions.Items.Add(Action("Add Data...", () => host.Application.Document.CommandBars.Find("esriArcMapUI.AddDataCommand").Execute()));
            actions.Items.Add(Action("Start Editing", host.StartEditing));
            actions.Items.Add(Action("Stop Editing", host.StopEditing));
            actions.Items.Add(new ToolStripSeparator());
            actions.Items.Add(wkt);
            actions.Items.Add(Action("Add Graphic", () => host.AddGraphic(wkt.Text)));
            actions.Items.Add(Action("Select All Graphics", host.SelectAllGraphics));
            actions.Items.Add(Action("Clear Graphic Selection", host.ClearGraphicSelection));
            actions.Items.Add(new ToolStripSeparator());
            actions.Items.Add(where);
            actions.Items.Add(Action("Select Features", () => host.SelectFeatures(where.Text)));
            actions.Items.Add(Action("Clear Selection", host.ClearSelection));

            var statusStrip = new StatusStrip();
            statusStrip.Items.Add(status);
            Controls.Add(toc);
            Controls.Add(actions);
            Controls.Add(addIn);
            Controls.Add(statusStrip);

            toc.AfterSelect += (s, e) => { if (e.Node.Tag is ILayer l && host.Document.SelectedLayer != l) host.SelectLayer(l); };
            host.Map.Changed += (s, e) => tocDirty = true;
            timer.Tick += (s, e) => Tick(addIn);
            timer.Start();
            FormClosed += (s, e) => { timer.Stop(); host.Shutdown(); };
        }

        ToolStripButton Action(string caption, Action action)
        {
            var b = new ToolStripButton(caption);
            b.Click += (s, e) => Run(action);
            return b;
        }

        void Run(Action action)
        {
            try { action(); }
            catch (Exception ex) { MessageBox.Show(this, ex.Message, "ArcMap", MessageBoxButtons.OK, MessageBoxIcon.Error); }
            tocDirty = true;
        }

        // Button states from the add-in's OnUpdate, the table of contents when the map changed, the status line.
        void Tick(ToolStrip addIn)
        {
            foreach (ToolStripButton b in addIn.Items) b.Enabled = ((AddInCommand)b.Tag).Button.Update();
            if (tocDirty)
            {
                tocDirty = false;
                toc.BeginUpdate();
                toc.SelectedNode = null;   // else Clear selects the next layer's node, and so that layer
                toc.Nodes.Clear();
                selectedNode = null;
                for (int i = 0; i < host.Map.LayerCount; i++) toc.Nodes.Add(Node(host.Map[i]));
                toc.ExpandAll();
                toc.SelectedNode = selectedNode;
                toc.EndUpdate();
            }
            status.Text = (host.Application.Editor.EditWorkspace != null ? "Editing  |  " : "") + host.Status;
        }

        TreeNode Node(ILayer layer)
        {
            var node = new TreeNode(layer.Name) { Tag = layer };
            if (layer is ICompositeLayer group)
                for (int i = 0; i < group.Count; i++) node.Nodes.Add(Node(group[i]));
            if (layer is IGeoFeatureLayer g && g.Renderer != null)
                foreach (var label in g.Renderer.Labels) node.Nodes.Add(new TreeNode(label));
            if (layer == host.Document.SelectedLayer) selectedNode = node;
            return node;
        }
    }
}
