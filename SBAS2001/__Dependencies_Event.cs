// Interop type of the engine control SBAS2001Ctrl, written from its callers (shape of a type-library import).
using System.Runtime.InteropServices;

namespace SBAS2001 {
	[ComEventInterface(typeof(__Dependencies), typeof(__Dependencies_EventProvider))]
	[TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
	public interface __Dependencies_Event {
		event __Dependencies_UpdateEventHandler Update;
	}
}
