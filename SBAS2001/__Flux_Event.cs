// Interop type of the engine control SBAS2001Ctrl, written from its callers (shape of a type-library import).
using System.Runtime.InteropServices;

namespace SBAS2001 {
	[ComEventInterface(typeof(__Flux), typeof(__Flux_EventProvider))]
	[TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
	public interface __Flux_Event {
		event __Flux_ChangedEventHandler Changed;
	}
}
