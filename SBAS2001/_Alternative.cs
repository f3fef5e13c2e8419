// Interop type of the engine control SBAS2001Ctrl, written from its callers (shape of a type-library import).
using System.Runtime.InteropServices;

namespace SBAS2001 {
	// Default interface of AlternativeClass. The IID is a placeholder.
	[ComImport, Guid("3AA476A1-05DE-440F-A538-2DA5D90402FF")]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface _Alternative {
		/// <summary>
		/// The vtable follows the order of these declarations, with Id's getter and Label's getter
		/// and setter placed after FlipFlux, so adding or reordering a member shifts the slot of
		/// every later call.
		/// </summary>
		[DispId(1610809354)] bool RemoveCell([In, MarshalAs(UnmanagedType.BStr)] string Id);
		[DispId(1610809355)] [return: MarshalAs(UnmanagedType.Interface)] Cell GetCell([In, MarshalAs(UnmanagedType.BStr)] string Id);
		/// <summary>
		/// success is passed in and out: the caller's value reaches the control, and the control's
		/// result comes back in the same variable. CreateFlux reports through its flag the same
		/// way.
		/// </summary>
		[DispId(1610809360)] [return: MarshalAs(UnmanagedType.BStr)] string CreateCell([In, MarshalAs(UnmanagedType.BStr)] string Label, [In, Out] ref bool success);
		[DispId(1610809361)] [return: MarshalAs(UnmanagedType.BStr)] string CreateFlux([In, MarshalAs(UnmanagedType.BStr)] string Label, [In, Out] ref bool success);
		[DispId(1610809362)] bool RemoveFlux([In, MarshalAs(UnmanagedType.BStr)] string Id);
		[DispId(1610809363)] [return: MarshalAs(UnmanagedType.Interface)] Flux GetFlux([In, MarshalAs(UnmanagedType.BStr)] string Id);
		[DispId(1610809377)] bool FlipFlux([In, MarshalAs(UnmanagedType.BStr)] string FluxId);
		string Id { [return: MarshalAs(UnmanagedType.BStr)] get; }
		string Label { [return: MarshalAs(UnmanagedType.BStr)] get; [param: In, MarshalAs(UnmanagedType.BStr)] set; }
	}
}
