// Interop type of the engine control SBAS2001Ctrl, written from its callers (shape of a type-library import).
using System;

namespace SBAS2001 {
	internal sealed partial class __Cell_EventProvider {
		event __Cell_BlinkFluxEventHandler __Cell_Event.BlinkFlux { add { add_BlinkFlux(value); } remove { remove_BlinkFlux(value); } }

		// Called by Dispose: unadvises every sink and releases the connection point; never throws.
		public void Finalize() {
			lock(this) {
				try {
					if(m_ConnectionPoint != null) {
						foreach(__Cell_SinkHelper sink in m_aEventSinkHelpers) {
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
