// Interop type of the engine control SBAS2001Ctrl, written from its callers (shape of a type-library import).
using System.Runtime.InteropServices;

namespace SBAS2001 {
	// Outgoing interface; its IID is the connection-point GUID the event provider looks up.
	[ComImport, Guid("E9EB6D7F-85A2-4E7E-8A82-8CFA16BE1B9E"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
	public interface __Cell {
		void BlinkFlux([In, MarshalAs(UnmanagedType.BStr)] string FluxId);
	}
}
