using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Collections;
using ComTypes = System.Runtime.InteropServices.ComTypes;
namespace SBAS2001 {
	// Event provider for the Flux events: ties managed delegates to the COM
	// object's connection point through one sink helper per delegate.

	internal sealed partial class __Flux_EventProvider : IDisposable, __Flux_Event {

		// Connection point container of the COM object.
		private ComTypes.IConnectionPointContainer m_ConnectionPointContainer = null;

		// An ArrayList to hold a collection of __Flux_SinkHelper.
		private ArrayList m_aEventSinkHelpers = null;

		// Connection point of the event interface.
		private ComTypes.IConnectionPoint m_ConnectionPoint = null;

		// Finds the connection point and creates the sink list.
		private void Init() {
			Guid g = typeof(__Flux).GUID;
			// Looks up the connection point for the event interface identified by g;
			// FindConnectionPoint throws if the object does not support it, leaving the provider
			// uninitialised.
			m_ConnectionPointContainer.FindConnectionPoint(ref g, out m_ConnectionPoint);
			// The sink list is created only together with the connection point, so both are null
			// or both are set.
			m_aEventSinkHelpers = new System.Collections.ArrayList();
		}

		/// <summary>
		/// Each added delegate gets its own sink and its own Advise cookie, so adding the same
		/// delegate twice yields two sinks and two calls per event.
		/// </summary>
		public void add_Changed (__Flux_ChangedEventHandler a) {
			__Flux_SinkHelper handler;
			lock(this) {
				if(m_ConnectionPoint == null) {
					Init();
				}
				handler          = new __Flux_SinkHelper();
				// Advise runs before the delegate and list entry are set; if it throws, nothing is
				// added and the list stays unchanged.
				m_ConnectionPoint.Advise(handler, out handler.m_dwCookie);
				handler.m_ChangedDelegate = a;
				m_aEventSinkHelpers.Add(handler);
			}
		}

		public void remove_Changed (__Flux_ChangedEventHandler a) {
			lock(this) {
				if(m_aEventSinkHelpers != null) {
					int index, count;
					__Flux_SinkHelper handler;
					count = m_aEventSinkHelpers.Count;
					for (index = 0; index < count; index++) {
						handler = (__Flux_SinkHelper) m_aEventSinkHelpers[index];
						// Only the first matching sink is removed, so a delegate added twice needs
						// two removes.
						if(handler.m_ChangedDelegate != null && handler.m_ChangedDelegate.Equals(a)) {
							// Remove the delegate from the list.
							m_aEventSinkHelpers.RemoveAt(index);
							// Remove the connection point for this sink.
							m_ConnectionPoint.Unadvise(handler.m_dwCookie);
							// If the list is empty we should disconnect from the 
							// COM connection point.
							if(count <= 1) {
								// Release the connection point and free it.
								System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
								// Clearing both fields makes the next add call Init again and
								// obtain a fresh connection point.
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							// Leaving the loop right after RemoveAt keeps the stale count from
							// indexing past the shortened list.
							break;
						}
					}
				}
			}
		}
		
		/// Standard constructor.
		public __Flux_EventProvider( object container ) {
			m_ConnectionPointContainer = (ComTypes.IConnectionPointContainer) container;
		}
		

		/// <summary>
		/// Dispose and SuppressFinalize depend on a Finalize defined in another part of this
		/// partial class.
		/// </summary>
		public void Dispose() {
			Finalize();
			GC.SuppressFinalize(this);
		}
		
	}
}
