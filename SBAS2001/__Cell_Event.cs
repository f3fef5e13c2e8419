// Interop type of the engine control SBAS2001Ctrl, written from its callers (shape of a type-library import).
using System.Runtime.InteropServices;

namespace SBAS2001 {
	[ComEventInterface(typeof(__Cell), typeof(__Cell_EventProvider))]
	[TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
	public interface __Cell_Event {
		event __Cell_BlinkFluxEventHandler BlinkFlux;
	}
}
