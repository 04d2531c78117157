// Stand-in for the CAD host's frame window: a real Windows Forms window, whose Handle is the
// application's hwnd (dialog owner for the add-ins), showing the scene tree.
using System;
using System.Linq;
using System.Windows.Forms;
using HostScene;

namespace IronCADHost
{
    public class MainFrame : Form
    {
        private readonly SceneApp app;
        private readonly TreeView tree = new TreeView { Dock = DockStyle.Fill };
        private Timer exitTimer;

        public MainFrame(SceneApp app)
        {
            this.app = app;
            Text = "IronCAD host stand-in";
            // the add-ins centre their dialogs (up to 900 x 600) on the frame: it holds them
            Width = 1024; Height = 768;
            Controls.Add(tree);
            RefreshTree();
        }

        public void RefreshTree()
        {
            var doc = app.ActiveSceneDoc;
            Text = "IronCAD host stand-in - " + (doc?.Name ?? "");
            tree.BeginUpdate();
            tree.Nodes.Clear();
            if (doc != null)
            {
                var root = tree.Nodes.Add(doc.Name);
                foreach (var e in doc.Root.Children) Add(root.Nodes, e);
                root.ExpandAll();
            }
            tree.EndUpdate();
        }

        private static void Add(TreeNodeCollection nodes, SceneElement e)
        {
            var n = nodes.Add(e.Name + " [" + e.Id + "]" + (e.Suppressed ? " (suppressed)" : ""));
            foreach (var c in e.Children) Add(n.Nodes, c);
        }

        /// <summary>Closes the frame once no other window of the host is open.</summary>
        public void CloseWhenNoDialog()
        {
            exitTimer = new Timer { Interval = 200 };
            exitTimer.Tick += (s, e) =>
            {
                if (Application.OpenForms.Cast<Form>().Any(f => f != this && f.Visible)) return;
                exitTimer.Stop();
                Close();
            };
            exitTimer.Start();
        }
    }
}
