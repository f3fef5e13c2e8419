using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Collections;
using ComTypes = System.Runtime.InteropServices.ComTypes;
namespace SBAS2001 {
	// Event provider for the Cell events: ties managed delegates to the COM
	// object's connection point through one sink helper per delegate.

	internal sealed partial class __Cell_EventProvider : IDisposable, __Cell_Event {

		// Connection point container of the COM object.
		private ComTypes.IConnectionPointContainer m_ConnectionPointContainer = null;

		// An ArrayList to hold a collection of __Cell_SinkHelper.
		private ArrayList m_aEventSinkHelpers = null;

		// Connection point of the event interface.
		private ComTypes.IConnectionPoint m_ConnectionPoint = null;

		// Finds the connection point and creates the sink list.
		private void Init() {
			// Connection point for the Cell event interface, looked up on the first add.
			Guid g = typeof(__Cell).GUID;
			m_ConnectionPointContainer.FindConnectionPoint(ref g, out m_ConnectionPoint);
			m_aEventSinkHelpers = new System.Collections.ArrayList();
		}

		/// <summary>
		/// A new sink is advised for every call, so adding the same delegate twice fires it twice.
		/// </summary>
		public void add_BlinkFlux (__Cell_BlinkFluxEventHandler a) {
			__Cell_SinkHelper handler;
			lock(this) {
				if(m_ConnectionPoint == null) {
					Init();
				}
				handler          = new __Cell_SinkHelper();
				m_ConnectionPoint.Advise(handler, out handler.m_dwCookie);
				handler.m_BlinkFluxDelegate = a;
				m_aEventSinkHelpers.Add(handler);
			}
		}

		public void remove_BlinkFlux (__Cell_BlinkFluxEventHandler a) {
			lock(this) {
				if(m_aEventSinkHelpers != null) {
					int index, count;
					__Cell_SinkHelper handler;
					count = m_aEventSinkHelpers.Count;
					for (index = 0; index < count; index++) {
						handler = (__Cell_SinkHelper) m_aEventSinkHelpers[index];
						// Only the first sink with an equal delegate is removed, so each add needs
						// its own remove.
						if(handler.m_BlinkFluxDelegate != null && handler.m_BlinkFluxDelegate.Equals(a)) {
							// Remove the delegate from the list.
							m_aEventSinkHelpers.RemoveAt(index);
							// Remove the connection point for this sink.
							m_ConnectionPoint.Unadvise(handler.m_dwCookie);
							// If the list is empty we should disconnect from the 
							// COM connection point.
							if(count <= 1) {
								// Release the connection point and free it.
								System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
								// Cleared so a later add calls Init and finds the connection point
								// again.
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
		public __Cell_EventProvider( object container ) {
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
