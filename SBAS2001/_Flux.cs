// Interop type of the engine control SBAS2001Ctrl, written from its callers (shape of a type-library import).
using System.Runtime.InteropServices;

namespace SBAS2001 {
	// Default interface of a flux. The IID is a placeholder.
	[ComImport, Guid("4075179D-34A0-4D36-A6EE-A3120C3851C1")]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	public interface _Flux {
		double Qvalue { get; }
	}
}
