// Stand-in for the engine control's Cell: values, placement/removal entries, flux links, collapsed cells.
using System.Collections.Generic;
using System.Linq;
using SBAS2001;

namespace SBAS2001Ctrl {
	public class EngineCell : Cell {
		internal readonly List<double> Placements = new List<double>(), Removals = new List<double>();
		internal readonly List<EngineFlux> Sinks = new List<EngineFlux>(), Sources = new List<EngineFlux>();
		internal readonly List<EngineCell> Children = new List<EngineCell>();
		internal EngineCell Parent;

		public EngineCell(string id, string label) { Id = id; Label = label; }
		public string Id { get; }
		public string Label { get; }
		public double dv { get; internal set; }
		public double Placement => Placements.Sum();
		public double Removal => Removals.Sum();
		public bool IsParentCell => Children.Count > 0;
		public bool IsCollapsedCell => Parent != null;

		// sources − sinks − dv + placement − removal; a parent cell sums its collapsed cells.
		public double Residual => IsParentCell ? Children.Sum(c => c.Residual)
			: Sources.Sum(f => f.Qvalue) - Sinks.Sum(f => f.Qvalue) - dv + Placement - Removal;

		public void AddPlacement() { Placements.Add(0); }
		public void AddRemoval() { Removals.Add(0); }

		// A flux leaving the cell; linking it again keeps one link.
		public bool AddSinkFlux(Flux flux) => Link(flux as EngineFlux, Sinks, Sources);
		// A flux entering the cell.
		public bool AddSourceFlux(Flux flux) => Link(flux as EngineFlux, Sources, Sinks);

		static bool Link(EngineFlux f, List<EngineFlux> to, List<EngineFlux> other) {
			if (f == null) return false;
			other.Remove(f);
			if (!to.Contains(f)) to.Add(f);
			return true;
		}

		// A new total lands on the last entry, adding one if there is none.
		internal static void SetTotal(List<double> entries, double total) {
			if (entries.Count == 0) entries.Add(0);
			entries[entries.Count - 1] += total - entries.Sum();
		}

		public override string ToString() => Id;

#pragma warning disable 67 // never raised: no caller needs it
		public event __Cell_BlinkFluxEventHandler BlinkFlux;
#pragma warning restore 67
	}
}
