// Stand-in host, command mode: a plain window that stands for the CAD system's graphic view. It
// lists the model; a click selects an object and is passed to the running command as a pick, a
// right click as the right mouse button. Selection, highlighting and the zoomed range are shown.
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Valnovex.SP3D.Common.Client;
using Valnovex.SP3D.Common.Client.Services;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;
using Valnovex.SP3D.Support.Middle;

namespace Valnovex.SP3D.StandIn.Host
{
    public class GraphicViewWindow : Form
    {
        private readonly TreeView model = new TreeView { Dock = DockStyle.Fill, HideSelection = false };
        private readonly Label state = new Label { Dock = DockStyle.Bottom, Height = 70, BorderStyle = BorderStyle.Fixed3D };
        private readonly Button run = new Button { Text = "Run Obdazo", Dock = DockStyle.Top, Height = 28 };
        private readonly Func<BaseGraphicCommand> createCommand;
        private BaseGraphicCommand command;
        private bool dirty = true;
        private string lastCommit = "";

        public GraphicViewWindow(string title, Func<BaseGraphicCommand> createCommand)
        {
            this.createCommand = createCommand;
            Text = "Graphic view (stand-in) - " + title;
            Size = new Size(520, 640);
            Controls.Add(model);
            Controls.Add(run);
            Controls.Add(state);
            run.Click += (s, e) => StartCommand();
            model.NodeMouseClick += OnNodeMouseClick;
            ModelEvents.ObjectChanged += o => dirty = true;
            ClientServiceProvider.SelectSet.SelectedObjects.Changed += () => dirty = true;
            GraphicViewHiliter.Changed += () => dirty = true;
            ClientServiceProvider.GraphicViewMgr.ActiveView.Camera.Changed += () => dirty = true;
            ClientServiceProvider.TransactionMgr.Committed += name => { lastCommit = name; dirty = true; };
            Application.Idle += (s, e) =>
            {
                // Under Mono a modal dialog that hides itself can leave this window disabled.
                if (!Enabled && !Application.OpenForms.Cast<Form>().Any(f => f.Visible && f.Modal)) Enabled = true;
                if (dirty) Redraw();
            };
        }

        public void StartCommand()
        {
            if (command != null && command.IsRunning) return;
            command = createCommand();
            command.Stopped += (s, e) => { run.Enabled = true; dirty = true; };
            run.Enabled = false;
            command.Start();
            dirty = true;
        }

        private void OnNodeMouseClick(object sender, TreeNodeMouseClickEventArgs e)
        {
            var picked = e.Node.Tag as BusinessObject;
            if (e.Button == MouseButtons.Left && picked != null)
            {
                var selected = ClientServiceProvider.SelectSet.SelectedObjects;
                if ((ModifierKeys & Keys.Control) == 0) selected.Clear();
                if (!selected.Contains(picked)) selected.Add(picked);
            }
            if (command != null && command.IsRunning)
                command.OnMouseDown(ClientServiceProvider.GraphicViewMgr.ActiveView, e.Button, picked);
        }

        private void Redraw()
        {
            dirty = false;
            var expanded = AllNodes(model.Nodes).Where(n => n.IsExpanded).Select(n => n.Tag).ToList();
            model.BeginUpdate();
            model.Nodes.Clear();
            var root = MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantModel.RootSystem;
            if (root != null) model.Nodes.Add(NodeOf(root));
            foreach (var n in AllNodes(model.Nodes).Where(n => expanded.Contains(n.Tag) || n.Level < 2)) n.Expand();
            var selected = ClientServiceProvider.SelectSet.SelectedObjects;
            var hilited = GraphicViewHiliter.All.SelectMany(h => h.HilitedObjects).ToList();
            foreach (var n in AllNodes(model.Nodes).Where(n => selected.Contains(n.Tag) || hilited.Contains(n.Tag))) n.EnsureVisible();
            model.EndUpdate();

            var camera = ClientServiceProvider.GraphicViewMgr.ActiveView.Camera;
            state.Text = "Selected: " + string.Join(", ", selected.Select(o => o.ToString())) + "\n" +
                         "Highlighted: " + string.Join(", ", hilited.Select(o => o.ToString())) + "\n" +
                         "Zoomed to: " + (camera.Low == null ? "-" : camera.Low + " - " + camera.High) + "\n" +
                         "Last commit: " + lastCommit + (command != null && command.IsRunning ? "   (command running)" : "");
        }

        private TreeNode NodeOf(BusinessObject o)
        {
            var node = new TreeNode(o + "  [" + o.GetType().Name + "]") { Tag = o };
            if (ClientServiceProvider.SelectSet.SelectedObjects.Contains(o)) node.NodeFont = new Font(model.Font, FontStyle.Bold);
            var hiliter = GraphicViewHiliter.All.FirstOrDefault(h => h.HilitedObjects.Contains(o));
            if (hiliter != null) node.BackColor = hiliter.Color;
            var system = o as ISystem;
            if (system != null)
                foreach (var child in system.SystemChildren.Cast<BusinessObject>().OrderBy(c => c.ToString())) node.Nodes.Add(NodeOf(child));
            var support = o as DesignSupport;
            if (support != null)
                foreach (var c in support.Components) node.Nodes.Add(NodeOf(c));
            var component = o as SupportComponent;
            if (component != null)
                foreach (var p in component.Ports) node.Nodes.Add(new TreeNode("port " + p.Name + " at " + p.Origin) { Tag = null });
            return node;
        }

        private static System.Collections.Generic.IEnumerable<TreeNode> AllNodes(TreeNodeCollection nodes)
        {
            foreach (TreeNode n in nodes)
            {
                yield return n;
                foreach (var c in AllNodes(n.Nodes)) yield return c;
            }
        }
    }

    public static class CommandMode
    {
        /// <summary>
        /// Runs command mode in a domain of its own. The CAD system is no .NET program, so a
        /// command it loads sees no entry assembly; in this domain it sees none either.
        /// </summary>
        public static int RunInCadDomain(string dataFile, string commandClass, string[] selectNames)
        {
            var domain = AppDomain.CreateDomain("CAD", null, AppDomain.CurrentDomain.SetupInformation);
            domain.SetData("args", new object[] { dataFile, commandClass, selectNames });
            domain.DoCallBack(RunFromDomainData);
            return 0;
        }

        private static void RunFromDomainData()
        {
            var a = (object[])AppDomain.CurrentDomain.GetData("args");
            Run((string)a[0], (string)a[1], (string[])a[2]);
        }

        /// <summary>
        /// Loads the data file, puts the named objects into the select set, shows the graphic view
        /// and starts the command class (by its full name) as the CAD system would.
        /// </summary>
        public static int Run(string dataFile, string commandClass, string[] selectNames)
        {
            ModelFile.Load(dataFile);
            var model = MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantModel;
            foreach (var name in selectNames)
                ClientServiceProvider.SelectSet.SelectedObjects.Add(model.AllObjects.First(o => o.Name == name));

            Application.EnableVisualStyles();
            Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException);
            Application.ThreadException += (s, e) => Console.Error.WriteLine("Unhandled in the command: " + e.Exception.Message);
            var type = Type.GetType(commandClass, true);
            var window = new GraphicViewWindow(System.IO.Path.GetFileName(dataFile), () => (BaseGraphicCommand)Activator.CreateInstance(type));
            window.Shown += (s, e) => window.StartCommand();
            Application.Run(window);
            return 0;
        }
    }
}
