// Stand-in for ArcObjects (ESRI.ArcGIS.esriSystem): ISet/SetClass and IName, used with the data objects.
using System.Collections.Generic;

namespace ESRI.ArcGIS.esriSystem
{
    /// <summary>
    /// Unlike the ArcObjects ISet, this stub lacks Count, Find, Remove and RemoveAll.
    /// </summary>
    public interface ISet
    {
        void Add(object unk);
        void Reset();
        object Next();
    }

    public interface IName
    {
        object Open();
    }

    public class SetClass : ISet
    {
        readonly List<object> items = new List<object>();
        int pos;
        public void Add(object unk) { if (!items.Contains(unk)) items.Add(unk); }
        public void Reset() { pos = 0; }
        public object Next() { return pos < items.Count ? items[pos++] : null; }
        internal IEnumerable<object> Items { get { return items; } }
    }
}
