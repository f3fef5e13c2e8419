// Stand-in for ArcObjects (ESRI.ArcGIS.CartoUI): renderer property pages, reduced to their class ids.
using ESRI.ArcGIS.esriSystem;

namespace ESRI.ArcGIS.CartoUI
{
    public interface IRendererPropertyPage
    {
        UID ClassID { get; }
    }

    public class GraduatedColorPropertyPage : IRendererPropertyPage
    {
        public UID ClassID => new UID { Value = "esriCartoUI.GraduatedColorPropertyPage" };
    }

    public class UniqueValuePropertyPage : IRendererPropertyPage
    {
        public UID ClassID => new UID { Value = "esriCartoUI.UniqueValuePropertyPage" };
    }
}
