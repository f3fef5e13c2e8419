// Interop type of the engine control SBAS2001Ctrl, written from its callers (shape of a type-library import).
using System.Runtime.InteropServices;

namespace SBAS2001 {
	[ComEventInterface(typeof(__SBAS2001Ctrl), typeof(__SBAS2001Ctrl_EventProvider))]
	[TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
	public interface __SBAS2001Ctrl_Event {
		event __SBAS2001Ctrl_FormCellPropsAppliedEventHandler FormCellPropsApplied;
		event __SBAS2001Ctrl_AppliedEventHandler Applied;
		event __SBAS2001Ctrl_FormSummaryAppliedEventHandler FormSummaryApplied;
		event __SBAS2001Ctrl_FormQPropsAppliedEventHandler FormQPropsApplied;
		event __SBAS2001Ctrl_BlinkFluxEventHandler BlinkFlux;
	}
}
