// Interop type of the engine control SBAS2001Ctrl, written from its callers (shape of a type-library import).
using System.Runtime.InteropServices;

namespace SBAS2001 {
	// Coclass interface of a flux: same IID as _Flux, with the flux's events.
	[ComImport, Guid("4075179D-34A0-4D36-A6EE-A3120C3851C1")]
	public interface Flux : _Flux, __Flux_Event {
	}
}
