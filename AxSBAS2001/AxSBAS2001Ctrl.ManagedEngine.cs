namespace AxSBAS2001
{
    using System;
    using System.IO;
    using System.Linq;
    using System.Reflection;

    /// <summary>
    /// Where no ActiveX control gets activated (Mono's AxHost never does), EndInit attaches a managed
    /// engine: the class whose GUID is this control's CLSID, found in the loaded assemblies, then in
    /// the .dll files beside this assembly. Its events feed the multicaster directly, in place of
    /// CreateSink (an AxHost.ConnectionPointCookie must never be created there).
    /// </summary>
    public partial class AxSBAS2001Ctrl : System.ComponentModel.ISupportInitialize
    {
        void System.ComponentModel.ISupportInitialize.EndInit()
        {
            base.EndInit();
            if ((this.ocx == null))
            {
                this.ocx = FindManagedEngine(new Guid("a411599e-7919-4254-8873-4de951ac207c"));
                SBAS2001.__SBAS2001Ctrl_Event source = this.ocx as SBAS2001.__SBAS2001Ctrl_Event;
                if ((source != null))
                {
                    this.eventMulticaster = new AxSBAS2001CtrlEventMulticaster(this);
                    source.FormCellPropsApplied += this.eventMulticaster.FormCellPropsApplied;
                    source.Applied += this.eventMulticaster.Applied;
                    source.FormSummaryApplied += this.eventMulticaster.FormSummaryApplied;
                    source.FormQPropsApplied += this.eventMulticaster.FormQPropsApplied;
                    source.BlinkFlux += this.eventMulticaster.BlinkFlux;
                }
            }
        }

        private static SBAS2001._SBAS2001Ctrl FindManagedEngine(Guid clsid)
        {
            string dir = Path.GetDirectoryName(new Uri(typeof(AxSBAS2001Ctrl).Assembly.CodeBase).LocalPath);
            var assemblies = AppDomain.CurrentDomain.GetAssemblies().Concat(
                Directory.GetFiles(dir, "*.dll").Select(f => { try { return Assembly.LoadFrom(f); } catch (Exception) { return null; } }));
            foreach (Assembly assembly in assemblies.Where(a => a != null && !a.IsDynamic))
            {
                Type[] types;
                try { types = assembly.GetTypes(); }
                catch (ReflectionTypeLoadException e) { types = e.Types.Where(t => t != null).ToArray(); }
                Type engine = types.FirstOrDefault(t => t.IsClass && !t.IsAbstract && !t.IsImport && t.GUID == clsid
                    && typeof(SBAS2001._SBAS2001Ctrl).IsAssignableFrom(t));
                if ((engine != null))
                {
                    return (SBAS2001._SBAS2001Ctrl)Activator.CreateInstance(engine);
                }
            }
            return null;
        }
    }
}
