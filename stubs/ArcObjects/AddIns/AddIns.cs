// Stand-in for ArcObjects (ESRI.ArcGIS.Desktop.AddIns): the add-in base classes the host program drives.
using System;

namespace ESRI.ArcGIS.Desktop.AddIns
{
    public abstract class Button
    {
        public bool Enabled { get; set; } = true;
        public bool Checked { get; set; }
        protected virtual void OnClick() { }
        protected virtual void OnUpdate() { }

        // Host side: a click on the toolbar button, and the periodic update that sets Enabled.
        public void Click() => OnClick();
        public bool Update() { OnUpdate(); return Enabled; }
    }

    public abstract class AddInEntryPoint
    {
        protected virtual bool Initialize(object hook) => true;
        protected virtual void Shutdown() { }

        // Host side: called once when the add-in loads (hook = the application) and when it unloads.
        public bool Load(object hook) => Initialize(hook);
        public void Unload() => Shutdown();
    }

    [AttributeUsage(AttributeTargets.Class)]
    public sealed class StartupObjectAttribute : Attribute { }
}
