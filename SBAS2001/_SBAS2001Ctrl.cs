// Interop type of the engine control SBAS2001Ctrl, written from its callers (shape of a type-library import).
using System.Runtime.InteropServices;

namespace SBAS2001 {
	// Default interface of the control; the AxHost wrapper calls it as ocx. The IID is a placeholder.
	[ComImport, Guid("2A8F4BFA-3B15-436E-9B74-5E6F2BE56BAB")]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface _SBAS2001Ctrl {
		/// <summary>
		/// Each property adds a getter slot and then a setter slot, in declaration order, after the
		/// inherited IUnknown and IDispatch slots. The vtable layout follows the order of every
		/// declaration below, so reordering any of them shifts later calls.
		/// </summary>
		[DispId(1745027073)] short QUnitsofMeasurement { get; set; }
		[DispId(1745027072)] short UncertaintyMethod { get; set; }
		/// <summary>
		/// status is passed in and out: the value the caller sets is sent to the control, and its
		/// result comes back in the same variable. EditCollapsedCellProps, EditFluxProps and
		/// EditSummary take it the same way.
		/// </summary>
		void EditCellProps([In, MarshalAs(UnmanagedType.BStr)] string id, [In, Out] ref short status);
		short MassForceBalance();
		short MassDepend();
		void EditCollapsedCellProps([In, MarshalAs(UnmanagedType.BStr)] string id, [In, Out] ref short status);
		void EditFluxProps([In, MarshalAs(UnmanagedType.BStr)] string id, [In, Out] ref short status);
		bool SaveData([In, MarshalAs(UnmanagedType.BStr)] string fileName);
		bool LoadData([In, MarshalAs(UnmanagedType.BStr)] string fileName);
		[return: MarshalAs(UnmanagedType.BStr)] string CreateAlternative([In, MarshalAs(UnmanagedType.BStr)] string label, [In, Out] ref bool success);
		[return: MarshalAs(UnmanagedType.BStr)] string CopyAlternative([In, MarshalAs(UnmanagedType.BStr)] string sourceId, [In, MarshalAs(UnmanagedType.BStr)] string destinationLabel, [In, Out] ref bool success);
		void Clear();
		bool RemoveAlternative([In, MarshalAs(UnmanagedType.BStr)] string id);
		/// <summary>
		/// The result is typed as the Alternative coclass interface, which extends _Alternative, so
		/// callers reach RemoveCell, GetCell and the rest through it.
		/// </summary>
		[return: MarshalAs(UnmanagedType.Interface)] Alternative GetAlternative([In, MarshalAs(UnmanagedType.BStr)] string id);
		int GetNumberAlternatives();
		[return: MarshalAs(UnmanagedType.Interface)] Alternative SetCurrentAlternative([In, MarshalAs(UnmanagedType.BStr)] string id);
		bool AddCollapsedCell([In, MarshalAs(UnmanagedType.BStr)] string parentCellId, [In, MarshalAs(UnmanagedType.BStr)] string collapsedCellId);
		void CheckPoint();
		void Undo();
		void Redo();
		void EditSummary([In, MarshalAs(UnmanagedType.BStr)] string alternativeId, [In, Out] ref short status);
	}
}
