// Interop type of the engine control SBAS2001Ctrl, written from its callers (shape of a type-library import).
using System.Runtime.InteropServices;

namespace SBAS2001 {
	// Default interface of a cell. The IID is a placeholder.
	[ComImport, Guid("E92AEA6F-66E7-4825-A6DB-F0791E5AF17A")]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface _Cell {
		string Id { [return: MarshalAs(UnmanagedType.BStr)] get; }
		string Label { [return: MarshalAs(UnmanagedType.BStr)] get; }
		double Residual { get; }
		double dv { get; }
		double Removal { get; }
		double Placement { get; }
		bool IsParentCell { get; }
		bool IsCollapsedCell { get; }
		void AddPlacement();
		void AddRemoval();
		bool AddSinkFlux([In, MarshalAs(UnmanagedType.Interface)] Flux flux);
		bool AddSourceFlux([In, MarshalAs(UnmanagedType.Interface)] Flux flux);
	}
}
