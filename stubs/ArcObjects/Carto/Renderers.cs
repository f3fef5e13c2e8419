// Stand-in for ArcObjects (ESRI.ArcGIS.Carto): feature renderers as plain objects that keep their classes.
// Indexed members (Break(i), Label(i), Symbol(i), Field(i)) are arrays, which the add-in indexes and assigns to element-wise.
using System.Collections.Generic;
using System.Linq;
using ESRI.ArcGIS.Display;

namespace ESRI.ArcGIS.Carto
{
    public interface ISimpleRenderer
    {
        ISymbol Symbol { get; set; }
        string Label { get; set; }
    }
    public class SimpleRenderer : ISimpleRenderer, IFeatureRenderer
    {
        public ISymbol Symbol { get; set; }
        public string Label { get; set; } = "";
        public string[] Labels => new[] { Label };
    }

    public interface IClassBreaksRenderer
    {
        string Field { get; set; }
        int BreakCount { get; set; }          // sizes Break, Label and Symbol
        double MinimumBreak { get; set; }
        double[] Break { get; }               // upper limit of each class
        string[] Label { get; }
        ISymbol[] Symbol { get; }
    }
    public interface IClassBreaksUIProperties
    {
        string ColorRamp { get; set; }
        bool ShowClassGaps { get; set; }
        double[] LowBreak { get; }            // the low break of each class shown in the properties dialog
    }

    public class ClassBreaksRenderer : IClassBreaksRenderer, IClassBreaksUIProperties, IFeatureRenderer
    {
        double[] uiBreaks = new double[0];
        public string Field { get; set; }
        public double MinimumBreak { get; set; }
        public double[] Break { get; private set; } = new double[0];
        public string[] Label { get; private set; } = new string[0];
        public ISymbol[] Symbol { get; private set; } = new ISymbol[0];
        public int BreakCount
        {
            get => Break.Length;
            set
            {
                var b = Break; var l = Label; var s = Symbol; var u = uiBreaks;
                System.Array.Resize(ref b, value); System.Array.Resize(ref l, value); System.Array.Resize(ref s, value); System.Array.Resize(ref u, value);
                Break = b; Label = l; Symbol = s; uiBreaks = u;
            }
        }
        public string ColorRamp { get; set; }
        public bool ShowClassGaps { get; set; }
        double[] IClassBreaksUIProperties.LowBreak => uiBreaks;
        public string[] Labels => Label.ToArray();
    }

    public interface IUniqueValueRenderer
    {
        int FieldCount { get; set; }          // sizes Field
        string[] Field { get; }
        int ValueCount { get; }
        void AddValue(string value, string heading, ISymbol symbol);
    }
    public class UniqueValueRenderer : IUniqueValueRenderer, IFeatureRenderer
    {
        readonly List<string> values = new List<string>();
        readonly Dictionary<string, ISymbol> symbols = new Dictionary<string, ISymbol>();
        public string[] Field { get; private set; } = new string[0];
        public int FieldCount { get => Field.Length; set { var f = Field; System.Array.Resize(ref f, value); Field = f; } }
        public int ValueCount => values.Count;
        /// <summary>
        /// The heading argument is ignored here; in ArcObjects it names the heading the value is
        /// grouped under in the renderer's legend.
        /// </summary>
        public void AddValue(string value, string heading, ISymbol symbol) { if (!symbols.ContainsKey(value)) values.Add(value); symbols[value] = symbol; }
        public string[] Labels => values.ToArray();
    }
}
