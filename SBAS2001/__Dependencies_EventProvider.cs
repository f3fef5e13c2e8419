using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Collections;
using ComTypes = System.Runtime.InteropServices.ComTypes;
namespace SBAS2001 {
	// Event provider for the Dependencies events: ties managed delegates to the COM
	// object's connection point through one sink helper per delegate.

	internal sealed partial class __Dependencies_EventProvider : IDisposable, __Dependencies_Event {

		// Connection point container of the COM object.
		private ComTypes.IConnectionPointContainer m_ConnectionPointContainer = null;

		// An ArrayList to hold a collection of __Dependencies_SinkHelper.
		private ArrayList m_aEventSinkHelpers = null;

		// Connection point of the event interface.
		private ComTypes.IConnectionPoint m_ConnectionPoint = null;

		// Finds the connection point and creates the sink list.
		private void Init() {
			// Connection point for the Dependencies event interface, looked up on the first add.
			Guid g = typeof(__Dependencies).GUID;
			m_ConnectionPointContainer.FindConnectionPoint(ref g, out m_ConnectionPoint);
			m_aEventSinkHelpers = new System.Collections.ArrayList();
		}

		/// <summary>
		/// Each delegate gets its own sink and cookie, and duplicates are advised again.
		/// </summary>
		public void add_Update (__Dependencies_UpdateEventHandler a) {
			__Dependencies_SinkHelper handler;
			lock(this) {
				if(m_ConnectionPoint == null) {
					Init();
				}
				handler          = new __Dependencies_SinkHelper();
				// If Advise throws, the handler is not stored, so list entries match live
				// advisories.
				m_ConnectionPoint.Advise(handler, out handler.m_dwCookie);
				handler.m_UpdateDelegate  = a;
				m_aEventSinkHelpers.Add(handler);
			}
		}

		public void remove_Update (__Dependencies_UpdateEventHandler a) {
			lock(this) {
				if(m_aEventSinkHelpers != null) {
					int index, count;
					__Dependencies_SinkHelper handler;
					count = m_aEventSinkHelpers.Count;
					for (index = 0; index < count; index++) {
						handler = (__Dependencies_SinkHelper) m_aEventSinkHelpers[index];
						// Only the first equal delegate is unadvised, and later duplicates stay
						// connected.
						if(handler.m_UpdateDelegate != null && handler.m_UpdateDelegate.Equals(a)) {
							// Remove the delegate from the list.
							m_aEventSinkHelpers.RemoveAt(index);
							// Remove the connection point for this sink.
							m_ConnectionPoint.Unadvise(handler.m_dwCookie);
							// If the list is empty we should disconnect from the 
							// COM connection point.
							if(count <= 1) {
								// Release the connection point and free it.
								System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
								// Both fields cleared together, so the next add re-runs Init.
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			}
		}
		
		/// Standard constructor.
		public __Dependencies_EventProvider( object container ) {
			m_ConnectionPointContainer = (ComTypes.IConnectionPointContainer) container;
		}
		

		/// <summary>
		/// Relies on a Finalize defined in another part of this partial class.
		/// </summary>
		public void Dispose() {
			Finalize();
			GC.SuppressFinalize(this);
		}
		
	}
}
