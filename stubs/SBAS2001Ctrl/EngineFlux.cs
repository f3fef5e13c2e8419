// Stand-in for the engine control's Flux: an id, a label and a Q value.
using SBAS2001;

namespace SBAS2001Ctrl {
	public class EngineFlux : Flux {
		public EngineFlux(string id, string label) { Id = id; Label = label; }
		public string Id { get; }
		public string Label { get; }
		public double Qvalue { get; internal set; }
#pragma warning disable 67 // never raised: no caller needs it
		public event __Flux_ChangedEventHandler Changed;
#pragma warning restore 67
	}
}
