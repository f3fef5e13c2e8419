// Interop type of the engine control SBAS2001Ctrl, written from its callers (shape of a type-library import).
using System;

namespace SBAS2001 {
	internal sealed partial class __Dependencies_EventProvider {
		event __Dependencies_UpdateEventHandler __Dependencies_Event.Update { add { add_Update(value); } remove { remove_Update(value); } }

		// Called by Dispose: unadvises every sink and releases the connection point; never throws.
		public void Finalize() {
			lock(this) {
				try {
					if(m_ConnectionPoint != null) {
						foreach(__Dependencies_SinkHelper sink in m_aEventSinkHelpers) {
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
