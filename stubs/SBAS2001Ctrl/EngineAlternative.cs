// Stand-in for the engine control's Alternative: a set of cells and fluxes under an id in braces.
using System;
using System.Collections.Generic;
using SBAS2001;

namespace SBAS2001Ctrl {
	public class EngineAlternative : Alternative {
		internal readonly Dictionary<string, EngineCell> Cells = new Dictionary<string, EngineCell>();
		internal readonly Dictionary<string, EngineFlux> Fluxes = new Dictionary<string, EngineFlux>();

		public EngineAlternative(string id, string label) { Id = id; Label = label; }
		public string Id { get; }
		public string Label { get; set; }

		internal static string NewId() => Guid.NewGuid().ToString("B").ToUpperInvariant();
		internal EngineCell FindCell(string id) => id != null && Cells.TryGetValue(id, out var c) ? c : null;
		internal EngineFlux FindFlux(string id) => id != null && Fluxes.TryGetValue(id, out var f) ? f : null;

		public Cell GetCell(string Id) => FindCell(Id);
		public Flux GetFlux(string Id) => FindFlux(Id);

		public string CreateCell(string Label, ref bool success) {
			var c = new EngineCell(NewId(), Label);
			Cells.Add(c.Id, c);
			success = true;
			return c.Id;
		}

		public string CreateFlux(string Label, ref bool success) {
			var f = new EngineFlux(NewId(), Label);
			Fluxes.Add(f.Id, f);
			success = true;
			return f.Id;
		}

		// Removing a parent cell frees its collapsed cells.
		public bool RemoveCell(string Id) {
			var c = FindCell(Id);
			if (c == null) return false;
			foreach (var child in c.Children) child.Parent = null;
			c.Parent?.Children.Remove(c);
			return Cells.Remove(Id);
		}

		public bool RemoveFlux(string Id) {
			var f = FindFlux(Id);
			if (f == null) return false;
			foreach (var c in Cells.Values) { c.Sinks.Remove(f); c.Sources.Remove(f); }
			return Fluxes.Remove(Id);
		}

		// Every cell the flux left now receives it, and the other way round.
		public bool FlipFlux(string FluxId) {
			var f = FindFlux(FluxId);
			if (f == null) return false;
			foreach (var c in Cells.Values) {
				bool wasSink = c.Sinks.Remove(f), wasSource = c.Sources.Remove(f);
				if (wasSink) c.Sources.Add(f);
				if (wasSource) c.Sinks.Add(f);
			}
			return true;
		}

		internal bool Collapse(string parentId, string childId) {
			EngineCell parent = FindCell(parentId), child = FindCell(childId);
			if (parent == null || child == null || parent == child) return false;
			child.Parent?.Children.Remove(child);
			child.Parent = parent;
			parent.Children.Add(child);
			return true;
		}
	}
}
