// Stand-in for ArcObjects (ESRI.ArcGIS.esriSystem): UID, track cancel, draw phases. (ISet/SetClass and IName belong to the data part.)
namespace ESRI.ArcGIS.esriSystem
{
    public interface IUID
    {
        object Value { get; set; }
        int SubType { get; set; }
    }

    // A class id or ProgID held as a value; equal when Value (case-insensitive) and SubType match.
    public class UID : IUID
    {
        public object Value { get; set; }
        public int SubType { get; set; }
        public override string ToString() => System.Convert.ToString(Value);
        public static bool Same(IUID a, IUID b) =>
            a != null && b != null && a.SubType == b.SubType &&
            string.Equals(System.Convert.ToString(a.Value), System.Convert.ToString(b.Value), System.StringComparison.OrdinalIgnoreCase);
    }

    public class UIDClass : UID { }

    public interface ITrackCancel
    {
        bool Continue();
        void Cancel();
    }

    public class CancelTracker : ITrackCancel
    {
        bool cancelled;
        public bool Continue() => !cancelled;
        public void Cancel() => cancelled = true;
    }

    public interface IExtension
    {
        string Name { get; }
    }

    public enum esriDrawPhase { esriDPGeography = 1, esriDPAnnotation = 2, esriDPSelection = 4 }
}
