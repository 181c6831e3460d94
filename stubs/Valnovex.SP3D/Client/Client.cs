// Stand-in for the CAD system's client services (Valnovex.SP3D.Common.Client): the select set,
// transactions, the graphic view with its camera, hiliters, and the base of a custom command.
// The stand-in host shows their state; they keep it, nothing more.
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Valnovex.SP3D.Common.Middle;
using Valnovex.SP3D.Common.Middle.Services;

namespace Valnovex.SP3D.Common.Client.Services
{
    public class SelectSet
    {
        public SelectSet() { SelectedObjects = new BOCollection(); }
        public BOCollection SelectedObjects { get; private set; }
    }

    /// <summary>Commit keeps what was changed; Abort drops everything changed since the last commit.</summary>
    public class TransactionManager
    {
        public event Action<string> Committed;
        public void Commit(string name) { ModelEvents.Commit(); if (Committed != null) Committed(name); }
        public void Abort() { ModelEvents.Abort(); }
        public void Compute() { }
    }

    public class WorkingSet
    {
        public SP3DConnection ActiveConnection { get { return MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantModel; } }
    }

    /// <summary>The range of the model the view shows.</summary>
    public class Camera
    {
        public event Action Changed;
        public Position Low { get; private set; }
        public Position High { get; private set; }

        public void ZoomToWorldRange(Position low, Position high)
        {
            Low = new Position(low); High = new Position(high);
            if (Changed != null) Changed();
        }

        /// <summary>Factor above 1 zooms in, below 1 zooms out, about the centre of the range.</summary>
        public void Zoom(double factor)
        {
            Position c = new Position((Low.X + High.X) / 2, (Low.Y + High.Y) / 2, (Low.Z + High.Z) / 2);
            Func<Position, Position> scale = p => new Position(c.X + (p.X - c.X) / factor, c.Y + (p.Y - c.Y) / factor, c.Z + (p.Z - c.Z) / factor);
            ZoomToWorldRange(scale(Low), scale(High));
        }
    }

    public class GraphicView
    {
        public GraphicView() { Camera = new Camera(); }
        public Camera Camera { get; private set; }
    }

    public class GraphicViewManager
    {
        public GraphicViewManager() { ActiveView = new GraphicView(); }
        public GraphicView ActiveView { get; private set; }
    }

    public enum HiliterLinePattern { Solid, Dashed, Dotted, DashDot }

    /// <summary>Highlights its objects while it lives; every hiliter is listed in All.</summary>
    public class GraphicViewHiliter
    {
        public static readonly List<GraphicViewHiliter> All = new List<GraphicViewHiliter>();
        public static event Action Changed;

        public GraphicViewHiliter()
        {
            HilitedObjects = new BOCollection();
            HilitedObjects.Changed += OnChanged;
            All.Add(this);
        }

        public System.Drawing.Color Color { get; set; }
        public HiliterLinePattern LinePattern { get; set; }
        public int Weight { get; set; }
        public BOCollection HilitedObjects { get; private set; }

        private static void OnChanged() { if (Changed != null) Changed(); }
    }

    public static class ClientServiceProvider
    {
        public static SelectSet SelectSet { get; private set; }
        public static TransactionManager TransactionMgr { get; private set; }
        public static WorkingSet WorkingSet { get; private set; }
        public static GraphicViewManager GraphicViewMgr { get; private set; }

        static ClientServiceProvider() { Reset(); }

        /// <summary>Fresh client state (stand-in set-up).</summary>
        public static void Reset()
        {
            SelectSet = new SelectSet();
            TransactionMgr = new TransactionManager();
            WorkingSet = new WorkingSet();
            GraphicViewMgr = new GraphicViewManager();
            GraphicViewHiliter.All.Clear();
        }
    }
}

namespace Valnovex.SP3D.Common.Client
{
    using Valnovex.SP3D.Common.Client.Services;

    /// <summary>
    /// Base of a custom command. The host calls Start, then passes each mouse button pressed in
    /// the graphic view to OnMouseDown with the object under the pointer (Nothing on empty
    /// space). The command calls StopCommand when it is done.
    /// </summary>
    public abstract class BaseGraphicCommand
    {
        public event EventHandler Stopped;
        public bool IsRunning { get; private set; }

        public void Start() { IsRunning = true; OnStart(); }
        protected abstract void OnStart();
        public virtual void OnMouseDown(GraphicView view, MouseButtons button, BusinessObject pickedObject) { }
        protected virtual void OnStop() { }

        public void StopCommand()
        {
            if (!IsRunning) return;
            IsRunning = false;
            OnStop();
            if (Stopped != null) Stopped(this, EventArgs.Empty);
        }
    }
}
