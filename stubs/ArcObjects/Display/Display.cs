// Stand-in for ArcObjects (ESRI.ArcGIS.Display): displays, colours, colour ramps, symbols and the style gallery interfaces,
// kept as plain objects holding what is set.
using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using ESRI.ArcGIS.esriSystem;

namespace ESRI.ArcGIS.Display
{
    public interface IDisplay { }
    public interface IScreenDisplay : IDisplay { ITrackCancel CancelTracker { get; } }
    public interface IAppDisplay { }

    // The application's display: there is no map picture, so drawing on it does nothing.
    public class AppDisplay : IAppDisplay, IScreenDisplay
    {
        public ITrackCancel CancelTracker { get; } = new CancelTracker();
    }

    public interface IColor
    {
        int RGB { get; set; }              // red in the low byte
        byte Transparency { get; set; }
    }
    public interface IRgbColor : IColor
    {
        int Red { get; set; }
        int Green { get; set; }
        int Blue { get; set; }
    }

    public class RgbColor : IRgbColor
    {
        public int RGB { get; set; }
        public byte Transparency { get; set; } = 255;
        public int Red { get => RGB & 0xFF; set => RGB = (RGB & 0xFFFF00) | (value & 0xFF); }
        public int Green { get => (RGB >> 8) & 0xFF; set => RGB = (RGB & 0xFF00FF) | ((value & 0xFF) << 8); }
        public int Blue { get => (RGB >> 16) & 0xFF; set => RGB = (RGB & 0x00FFFF) | ((value & 0xFF) << 16); }
        public override string ToString() => $"RGB({Red},{Green},{Blue})";
    }

    public interface IEnumColors
    {
        void Reset();
        IColor Next();
    }

    class EnumColors : IEnumColors
    {
        readonly IList<IColor> colors; int pos;
        public EnumColors(IList<IColor> colors) { this.colors = colors; }
        public void Reset() => pos = 0;
        public IColor Next() => pos < colors.Count ? colors[pos++] : null;
    }

    public enum esriColorRampAlgorithm { esriHSVAlgorithm = 0, esriCIELabAlgorithm = 1, esriLabLChAlgorithm = 2 }

    public interface IColorRamp
    {
        int Size { get; set; }
        IEnumColors Colors { get; }
        void CreateRamp(ref bool ok);
    }
    public interface IAlgorithmicColorRamp : IColorRamp
    {
        esriColorRampAlgorithm Algorithm { get; set; }
        IColor FromColor { get; set; }
        IColor ToColor { get; set; }
    }

    // Colours from FromColor to ToColor in Size even steps; every algorithm steps through hue, saturation and value.
    public class AlgorithmicColorRamp : IAlgorithmicColorRamp
    {
        readonly List<IColor> colors = new List<IColor>();
        /// <summary>
        /// Algorithm is stored but never read: CreateRamp interpolates in HSV whatever is set,
        /// whereas ArcObjects interpolates in CIELab or LabLCh space when those algorithms are
        /// chosen.
        /// </summary>
        public esriColorRampAlgorithm Algorithm { get; set; }
        public IColor FromColor { get; set; }
        public IColor ToColor { get; set; }
        public int Size { get; set; }
        public IEnumColors Colors => new EnumColors(colors);

        public void CreateRamp(ref bool ok)
        {
            colors.Clear();
            ok = FromColor != null && ToColor != null && Size > 0;
            if (!ok) return;
            var a = ToHsv(FromColor.RGB); var b = ToHsv(ToColor.RGB);
            double dh = b[0] - a[0];
            if (dh > 180) dh -= 360; else if (dh < -180) dh += 360;   // the short way round the hue circle
            for (int i = 0; i < Size; i++)
            {
                double t = Size == 1 ? 0 : (double)i / (Size - 1);
                double h = (a[0] + dh * t + 360) % 360;
                colors.Add(new RgbColor
                {
                    RGB = FromHsv(h, a[1] + (b[1] - a[1]) * t, a[2] + (b[2] - a[2]) * t),
                    Transparency = (byte)Math.Round(FromColor.Transparency + (ToColor.Transparency - FromColor.Transparency) * t)
                });
            }
        }

        static double[] ToHsv(int rgb)
        {
            double r = (rgb & 0xFF) / 255.0, g = ((rgb >> 8) & 0xFF) / 255.0, b = ((rgb >> 16) & 0xFF) / 255.0;
            double max = Math.Max(r, Math.Max(g, b)), min = Math.Min(r, Math.Min(g, b)), d = max - min, h = 0;
            if (d > 0) h = max == r ? 60 * (((g - b) / d + 6) % 6) : max == g ? 60 * ((b - r) / d + 2) : 60 * ((r - g) / d + 4);
            return new[] { h, max == 0 ? 0 : d / max, max };
        }

        static int FromHsv(double h, double s, double v)
        {
            double c = v * s, x = c * (1 - Math.Abs(h / 60 % 2 - 1)), m = v - c;
            double[] p = h < 60 ? new[] { c, x, 0 } : h < 120 ? new[] { x, c, 0 } : h < 180 ? new[] { 0, c, x }
                       : h < 240 ? new[] { 0, x, c } : h < 300 ? new[] { x, 0, c } : new[] { c, 0, x };
            int R = (int)Math.Round((p[0] + m) * 255), G = (int)Math.Round((p[1] + m) * 255), B = (int)Math.Round((p[2] + m) * 255);
            return R | (G << 8) | (B << 16);
        }
    }

    public interface ISymbol { }
    public interface ILineSymbol : ISymbol
    {
        IColor Color { get; set; }
        double Width { get; set; }
    }
    public enum esriSimpleLineStyle { esriSLSSolid = 0, esriSLSDash = 1, esriSLSDot = 2, esriSLSNull = 5 }
    public interface ISimpleLineSymbol : ILineSymbol { esriSimpleLineStyle Style { get; set; } }
    public class SimpleLineSymbol : ISimpleLineSymbol
    {
        public IColor Color { get; set; }
        public double Width { get; set; } = 1;
        public esriSimpleLineStyle Style { get; set; }
    }

    // A line symbol made of layers; Width and Color apply to every layer.
    public interface IMultiLayerLineSymbol : ILineSymbol
    {
        int LayerCount { get; }
        void AddLayer(ILineSymbol layer);
    }
    public class MultiLayerLineSymbol : IMultiLayerLineSymbol
    {
        readonly List<ILineSymbol> layers = new List<ILineSymbol>();
        IColor color; double width;
        public int LayerCount => layers.Count;
        public void AddLayer(ILineSymbol layer) => layers.Add(layer);
        public IColor Color { get => color; set { color = value; foreach (var l in layers) l.Color = value; } }
        public double Width { get => width; set { width = value; foreach (var l in layers) l.Width = value; } }
    }

    public interface IFillSymbol : ISymbol
    {
        IColor Color { get; set; }
        ILineSymbol Outline { get; set; }
    }
    public enum esriSimpleFillStyle { esriSFSSolid = 0, esriSFSNull = 1 }
    public interface ISimpleFillSymbol : IFillSymbol { esriSimpleFillStyle Style { get; set; } }
    public class SimpleFillSymbol : ISimpleFillSymbol
    {
        public IColor Color { get; set; }
        public ILineSymbol Outline { get; set; }
        public esriSimpleFillStyle Style { get; set; }
    }

    public interface IStyleGalleryItem
    {
        string Name { get; set; }
        object Item { get; set; }
        string Category { get; set; }
    }
    public class StyleGalleryItem : IStyleGalleryItem
    {
        public string Name { get; set; }
        public object Item { get; set; }
        public string Category { get; set; } = "";
        public string StyleSet { get; set; } = "";   // the style file the item comes from
    }

    public interface IEnumStyleGalleryItem
    {
        void Reset();
        IStyleGalleryItem Next();
    }
    class EnumStyleGalleryItem : IEnumStyleGalleryItem
    {
        readonly List<IStyleGalleryItem> items; int pos;
        public EnumStyleGalleryItem(List<IStyleGalleryItem> items) { this.items = items; }
        public void Reset() => pos = 0;
        public IStyleGalleryItem Next() => pos < items.Count ? items[pos++] : null;
    }

    public interface IStyleGallery
    {
        // Items of a class ("Line Symbols", "Color Ramps", …); an empty style set or category matches all.
        [IndexerName("Items")] IEnumStyleGalleryItem this[string styleClass, object styleSet, string category] { get; }
        void AddItem(IStyleGalleryItem item);
        void RemoveItem(IStyleGalleryItem item);
    }

    // The process-wide store behind every StyleGallery (Framework.StyleGallery and IMxDocument.StyleGallery).
    public static class StyleStore
    {
        static readonly List<IStyleGalleryItem> items = new List<IStyleGalleryItem>();

        /// <summary>
        /// Only one item is seeded, the Arrow at End line symbol of ESRI.Style, so searches find
        /// nothing else beyond what Add puts in; ArcMap's gallery lists every item of its loaded
        /// style files.
        /// </summary>
        static StyleStore()
        {
            var arrow = new MultiLayerLineSymbol();
            arrow.AddLayer(new SimpleLineSymbol());          // the line
            arrow.AddLayer(new SimpleLineSymbol());          // the arrow head at its end
            items.Add(new StyleGalleryItem { Name = "Arrow at End", Item = arrow, Category = "arrowend", StyleSet = "ESRI.Style" });
        }

        /// <summary>
        /// Only colour ramps, line symbols and fill symbols get a class name here; any other item,
        /// such as a marker symbol, has class "" and so matches only a search whose class is empty.
        /// </summary>
        static string ClassOf(object item) =>
            item is IColorRamp ? "Color Ramps" : item is ILineSymbol ? "Line Symbols" : item is IFillSymbol ? "Fill Symbols" : "";

        static bool Match(string want, string have) => string.IsNullOrEmpty(want) || string.Equals(want, have, StringComparison.OrdinalIgnoreCase);

        public static IEnumStyleGalleryItem Items(string styleClass, object styleSet, string category)
        {
            lock (items)
                return new EnumStyleGalleryItem(items.FindAll(i => Match(styleClass, ClassOf(i.Item)) &&
                    Match(Convert.ToString(styleSet), (i as StyleGalleryItem)?.StyleSet ?? "") && Match(category, i.Category)));
        }

        public static void Add(IStyleGalleryItem item) { lock (items) items.Add(item); }
        public static void Remove(IStyleGalleryItem item) { lock (items) items.Remove(item); }
    }
}
