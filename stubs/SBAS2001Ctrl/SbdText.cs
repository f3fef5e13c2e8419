// Stand-in for the engine control's .sbd file format: plain text of one alternative.
// Line 1: SBAS&{id}label&v1 (the add-in reads the id and label from it itself).
// Then one line a flux:  F <tab> id <tab> label <tab> Q
// and one line a cell:   C <tab> id <tab> label <tab> dv <tab> placements <tab> removals <tab> sink ids <tab> source ids <tab> parent id
// (lists separated by ';').
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;

namespace SBAS2001Ctrl {
	internal static class SbdText {
		static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

		internal static string Write(EngineAlternative a) {
			var sb = new StringBuilder("SBAS&" + a.Id + a.Label + "&v1\n");
			foreach (var f in a.Fluxes.Values)
				sb.Append(string.Join("\t", "F", f.Id, f.Label, f.Qvalue.ToString("R", Inv))).Append('\n');
			foreach (var c in a.Cells.Values)
				sb.Append(string.Join("\t", "C", c.Id, c.Label, c.dv.ToString("R", Inv),
					Join(c.Placements.Select(d => d.ToString("R", Inv))), Join(c.Removals.Select(d => d.ToString("R", Inv))),
					Join(c.Sinks.Select(f => f.Id)), Join(c.Sources.Select(f => f.Id)), c.Parent?.Id ?? "")).Append('\n');
			return sb.ToString();
		}

		// Throws on text that is not in this format. A null id or label keeps the saved one.
		internal static EngineAlternative Read(string text, string id, string label) {
			var lines = text.Replace("\r", "").Split(new[] { '\n' }, StringSplitOptions.RemoveEmptyEntries);
			string head = lines[0].Split('&')[1];
			int close = head.IndexOf('}');
			if (!head.StartsWith("{") || close < 0) throw new FormatException("not an SBAS file");
			var a = new EngineAlternative(id ?? head.Substring(0, close + 1), label ?? head.Substring(close + 1));
			var rows = lines.Skip(1).Select(l => l.Split('\t')).ToList();
			foreach (var r in rows.Where(r => r[0] == "F"))
				a.Fluxes.Add(r[1], new EngineFlux(r[1], r[2]) { Qvalue = double.Parse(r[3], Inv) });
			foreach (var r in rows.Where(r => r[0] == "C")) {
				var c = new EngineCell(r[1], r[2]) { dv = double.Parse(r[3], Inv) };
				c.Placements.AddRange(Split(r[4]).Select(s => double.Parse(s, Inv)));
				c.Removals.AddRange(Split(r[5]).Select(s => double.Parse(s, Inv)));
				a.Cells.Add(c.Id, c);
			}
			foreach (var r in rows.Where(r => r[0] == "C")) {
				var c = a.Cells[r[1]];
				c.Sinks.AddRange(Split(r[6]).Select(i => a.Fluxes[i]));
				c.Sources.AddRange(Split(r[7]).Select(i => a.Fluxes[i]));
				if (r[8] != "") a.Collapse(r[8], r[1]);
			}
			return a;
		}

		static string Join(IEnumerable<string> items) => string.Join(";", items);
		static string[] Split(string list) => list.Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries);
	}
}
