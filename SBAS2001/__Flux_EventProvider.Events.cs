// Interop type of the engine control SBAS2001Ctrl, written from its callers (shape of a type-library import).
using System;

namespace SBAS2001 {
	internal sealed partial class __Flux_EventProvider {
		event __Flux_ChangedEventHandler __Flux_Event.Changed { add { add_Changed(value); } remove { remove_Changed(value); } }

		// Called by Dispose: unadvises every sink and releases the connection point; never throws.
		public void Finalize() {
			lock(this) {
				try {
					if(m_ConnectionPoint != null) {
						foreach(__Flux_SinkHelper sink in m_aEventSinkHelpers) {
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
