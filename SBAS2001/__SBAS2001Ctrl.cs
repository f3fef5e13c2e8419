// Interop type of the engine control SBAS2001Ctrl, written from its callers (shape of a type-library import).
using System.Runtime.InteropServices;

namespace SBAS2001 {
	// Outgoing interface; its IID is the connection-point GUID the event provider looks up.
	[ComImport, Guid("FBB034DB-B06D-49F3-9EDD-EE1889D91E1C"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	[TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
	public interface __SBAS2001Ctrl {
		void FormCellPropsApplied([In, MarshalAs(UnmanagedType.BStr)] string Id);
		void Applied([In, MarshalAs(UnmanagedType.BStr)] string Id);
		void FormSummaryApplied([In, MarshalAs(UnmanagedType.BStr)] string Id);
		void FormQPropsApplied([In, MarshalAs(UnmanagedType.BStr)] string Id);
		void BlinkFlux([In, MarshalAs(UnmanagedType.BStr)] string FluxId);
	}
}
