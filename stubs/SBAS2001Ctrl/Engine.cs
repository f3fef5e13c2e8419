// Stand-in for the engine control SBAS2001Ctrl (CLSID a411599e-7919-4254-8873-4de951ac207c):
// a managed engine written from the add-in's calls. AxSBAS2001Ctrl finds it by that GUID.
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using SBAS2001;

namespace SBAS2001Ctrl {
	[Guid("a411599e-7919-4254-8873-4de951ac207c"), ClassInterface(ClassInterfaceType.None)]
	public class Engine : _SBAS2001Ctrl, __SBAS2001Ctrl_Event {
		readonly Dictionary<string, EngineAlternative> alts = new Dictionary<string, EngineAlternative>();
		string currentId;

		public short QUnitsofMeasurement { get; set; }
		public short UncertaintyMethod { get; set; }

		public event __SBAS2001Ctrl_FormCellPropsAppliedEventHandler FormCellPropsApplied;
		public event __SBAS2001Ctrl_FormQPropsAppliedEventHandler FormQPropsApplied;
#pragma warning disable 67 // never raised: no caller needs them
		public event __SBAS2001Ctrl_AppliedEventHandler Applied;
		public event __SBAS2001Ctrl_FormSummaryAppliedEventHandler FormSummaryApplied;
		public event __SBAS2001Ctrl_BlinkFluxEventHandler BlinkFlux;
#pragma warning restore 67

		EngineAlternative Find(string id) => id != null && alts.TryGetValue(id, out var a) ? a : null;
		EngineAlternative Current => Find(currentId);

		public string CreateAlternative(string label, ref bool success) {
			var a = new EngineAlternative(EngineAlternative.NewId(), label);
			alts.Add(a.Id, a);
			success = true;
			return a.Id;
		}

		public string CopyAlternative(string sourceId, string destinationLabel, ref bool success) {
			var a = Find(sourceId);
			success = a != null;
			if (a == null) return null;
			var copy = SbdText.Read(SbdText.Write(a), EngineAlternative.NewId(), destinationLabel);
			alts.Add(copy.Id, copy);
			return copy.Id;
		}

		public void Clear() { alts.Clear(); currentId = null; }
		public bool RemoveAlternative(string id) => id != null && alts.Remove(id);
		public Alternative GetAlternative(string id) => Find(id);
		public int GetNumberAlternatives() => alts.Count;

		// An unknown id leaves no alternative current.
		public Alternative SetCurrentAlternative(string id) { currentId = id; return Current; }

		public bool AddCollapsedCell(string parentCellId, string collapsedCellId) =>
			Current != null && Current.Collapse(parentCellId, collapsedCellId);

		public bool SaveData(string fileName) {
			if (Current == null) return false;
			try { File.WriteAllText(fileName, SbdText.Write(Current)); return true; }
			catch (Exception) { return false; }
		}

		// Keeps the saved id; replaces an alternative already loaded under it.
		public bool LoadData(string fileName) {
			try {
				var a = SbdText.Read(File.ReadAllText(fileName), null, null);
				alts[a.Id] = a;
				return true;
			} catch (Exception) { return false; }
		}

		public void EditCellProps(string id, ref short status) { status = EditCell(id); }
		public void EditCollapsedCellProps(string id, ref short status) { status = EditCell(id); }

		short EditCell(string id) {
			var c = Current?.FindCell(id);
			var v = c == null ? null : PropsDialog.Ask("frmCellProps", "Cell " + c.Label,
				("txtDv", "dv", c.dv), ("txtPlacement", "Placement", c.Placement), ("txtRemoval", "Removal", c.Removal));
			if (v == null) return 0;
			c.dv = v[0];
			EngineCell.SetTotal(c.Placements, v[1]);
			EngineCell.SetTotal(c.Removals, v[2]);
			FormCellPropsApplied?.Invoke(id);
			return 1;
		}

		public void EditFluxProps(string id, ref short status) {
			var f = Current?.FindFlux(id);
			var v = f == null ? null : PropsDialog.Ask("frmFluxProps", "Flux " + f.Label, ("txtQ", "Q value", f.Qvalue));
			status = (short)(v == null ? 0 : 1);
			if (v == null) return;
			f.Qvalue = v[0];
			FormQPropsApplied?.Invoke(id);
		}

		/// <summary>
		/// In this stub, MassForceBalance, MassDepend, CheckPoint, Undo, Redo and EditSummary only
		/// throw NotSupportedException, so any call to them fails here instead of running the
		/// operation in the engine control.
		/// </summary>
		public short MassForceBalance() { throw new NotSupportedException("MassForceBalance"); }
		public short MassDepend() { throw new NotSupportedException("MassDepend"); }
		public void CheckPoint() { throw new NotSupportedException("CheckPoint"); }
		public void Undo() { throw new NotSupportedException("Undo"); }
		public void Redo() { throw new NotSupportedException("Redo"); }
		public void EditSummary(string alternativeId, ref short status) { throw new NotSupportedException("EditSummary"); }
	}
}
