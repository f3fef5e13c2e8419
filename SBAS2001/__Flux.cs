// Interop type of the engine control SBAS2001Ctrl, written from its callers (shape of a type-library import).
using System.Runtime.InteropServices;

namespace SBAS2001 {
	// Outgoing interface; its IID is the connection-point GUID the event provider looks up.
	[ComImport, Guid("4F10F54C-9C60-46C0-B3CC-923901EE805A"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
	public interface __Flux {
		void Changed();
	}
}
