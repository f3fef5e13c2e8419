// Interop type of the engine control SBAS2001Ctrl, written from its callers (shape of a type-library import).
using System;

namespace SBAS2001 {
	internal sealed partial class __SBAS2001Ctrl_EventProvider {
		event __SBAS2001Ctrl_FormCellPropsAppliedEventHandler __SBAS2001Ctrl_Event.FormCellPropsApplied { add { add_FormCellPropsApplied(value); } remove { remove_FormCellPropsApplied(value); } }
		event __SBAS2001Ctrl_AppliedEventHandler __SBAS2001Ctrl_Event.Applied { add { add_Applied(value); } remove { remove_Applied(value); } }
		event __SBAS2001Ctrl_FormSummaryAppliedEventHandler __SBAS2001Ctrl_Event.FormSummaryApplied { add { add_FormSummaryApplied(value); } remove { remove_FormSummaryApplied(value); } }
		event __SBAS2001Ctrl_FormQPropsAppliedEventHandler __SBAS2001Ctrl_Event.FormQPropsApplied { add { add_FormQPropsApplied(value); } remove { remove_FormQPropsApplied(value); } }
		event __SBAS2001Ctrl_BlinkFluxEventHandler __SBAS2001Ctrl_Event.BlinkFlux { add { add_BlinkFlux(value); } remove { remove_BlinkFlux(value); } }

		// Called by Dispose: unadvises every sink and releases the connection point; never throws.
		public void Finalize() {
			lock(this) {
				try {
					if(m_ConnectionPoint != null) {
						foreach(__SBAS2001Ctrl_SinkHelper sink in m_aEventSinkHelpers) {
							m_ConnectionPoint.Unadvise(sink.m_dwCookie);
						}
						System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
					}
				} catch(Exception) {
				}
				m_ConnectionPoint = null;
				m_aEventSinkHelpers = null;
			}
		}
	}
}
