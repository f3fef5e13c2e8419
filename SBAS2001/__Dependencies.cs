// Interop type of the engine control SBAS2001Ctrl, written from its callers (shape of a type-library import).
using System.Runtime.InteropServices;

namespace SBAS2001 {
	// Outgoing interface; its IID is the connection-point GUID the event provider looks up.
	[ComImport, Guid("48A57943-2CD8-434B-8079-2842F1940432"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
	public interface __Dependencies {
		void Update();
	}
}
