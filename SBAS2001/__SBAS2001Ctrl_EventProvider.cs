using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Collections;
using ComTypes = System.Runtime.InteropServices.ComTypes;
namespace SBAS2001 {
	// Event provider for the SBAS2001Ctrl events: ties managed delegates to the COM
	// object's connection point through one sink helper per delegate.

	internal sealed partial class __SBAS2001Ctrl_EventProvider : IDisposable, __SBAS2001Ctrl_Event {

		// Connection point container of the COM object.
		private ComTypes.IConnectionPointContainer m_ConnectionPointContainer = null;

		// An ArrayList to hold a collection of __SBAS2001Ctrl_SinkHelper.
		private ArrayList m_aEventSinkHelpers = null;

		// Connection point of the event interface.
		private ComTypes.IConnectionPoint m_ConnectionPoint = null;

		// Finds the connection point and creates the sink list.
		private void Init() {
			// All five events of this interface share one connection point and one sink list,
			// found on the first add of any event.
			Guid g = typeof(__SBAS2001Ctrl).GUID;
			m_ConnectionPointContainer.FindConnectionPoint(ref g, out m_ConnectionPoint);
			m_aEventSinkHelpers = new System.Collections.ArrayList();
		}

		/// <summary>
		/// One sink is advised per delegate, so an event raised by the COM object reaches every
		/// sink, and only the sink holding that delegate type acts on it.
		/// </summary>
		public void add_FormCellPropsApplied (__SBAS2001Ctrl_FormCellPropsAppliedEventHandler a) {
			__SBAS2001Ctrl_SinkHelper handler;
			lock(this) {
				if(m_ConnectionPoint == null) {
					Init();
				}
				handler          = new __SBAS2001Ctrl_SinkHelper();
				// If Advise throws, the handler is not stored and the list stays as it was.
				m_ConnectionPoint.Advise(handler, out handler.m_dwCookie);
				handler.m_FormCellPropsAppliedDelegate = a;
				m_aEventSinkHelpers.Add(handler);
			}
		}

		public void remove_FormCellPropsApplied (__SBAS2001Ctrl_FormCellPropsAppliedEventHandler a) {
			lock(this) {
				if(m_aEventSinkHelpers != null) {
					int index, count;
					__SBAS2001Ctrl_SinkHelper handler;
					count = m_aEventSinkHelpers.Count;
					for (index = 0; index < count; index++) {
						handler = (__SBAS2001Ctrl_SinkHelper) m_aEventSinkHelpers[index];
						// Sinks for other events keep this slot null and are skipped, so removal
						// touches only sinks added for this event.
						if(handler.m_FormCellPropsAppliedDelegate != null && handler.m_FormCellPropsAppliedDelegate.Equals(a)) {
							// Remove the delegate from the list.
							m_aEventSinkHelpers.RemoveAt(index);
							// Remove the connection point for this sink.
							m_ConnectionPoint.Unadvise(handler.m_dwCookie);
							// If the list is empty we should disconnect from the 
							// COM connection point.
							if(count <= 1) {
								// Release the connection point and free it.
								System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
								// Reset so the next add of any event runs Init again.
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							// Stop after the first match, because the list has shrunk and count is
							// stale.
							break;
						}
					}
				}
			}
		}
		/// <summary>
		/// Same pattern as FormCellPropsApplied: one sink and cookie for each added delegate.
		/// </summary>
		public void add_Applied (__SBAS2001Ctrl_AppliedEventHandler a) {
			__SBAS2001Ctrl_SinkHelper handler;
			lock(this) {
				if(m_ConnectionPoint == null) {
					Init();
				}
				handler          = new __SBAS2001Ctrl_SinkHelper();
				m_ConnectionPoint.Advise(handler, out handler.m_dwCookie);
				handler.m_AppliedDelegate = a;
				m_aEventSinkHelpers.Add(handler);
			}
		}

		public void remove_Applied (__SBAS2001Ctrl_AppliedEventHandler a) {
			lock(this) {
				if(m_aEventSinkHelpers != null) {
					int index, count;
					__SBAS2001Ctrl_SinkHelper handler;
					count = m_aEventSinkHelpers.Count;
					for (index = 0; index < count; index++) {
						handler = (__SBAS2001Ctrl_SinkHelper) m_aEventSinkHelpers[index];
						// Only sinks whose Applied slot holds an equal delegate are removed, and
						// only the first of them.
						if(handler.m_AppliedDelegate != null && handler.m_AppliedDelegate.Equals(a)) {
							// Remove the delegate from the list.
							m_aEventSinkHelpers.RemoveAt(index);
							// Remove the connection point for this sink.
							m_ConnectionPoint.Unadvise(handler.m_dwCookie);
							// If the list is empty we should disconnect from the 
							// COM connection point.
							if(count <= 1) {
								// Release the connection point and free it.
								System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			}
		}
		/// <summary>
		/// Same pattern: each call advises a new sink, and duplicates are kept.
		/// </summary>
		public void add_FormSummaryApplied (__SBAS2001Ctrl_FormSummaryAppliedEventHandler a) {
			__SBAS2001Ctrl_SinkHelper handler;
			lock(this) {
				if(m_ConnectionPoint == null) {
					Init();
				}
				handler          = new __SBAS2001Ctrl_SinkHelper();
				m_ConnectionPoint.Advise(handler, out handler.m_dwCookie);
				handler.m_FormSummaryAppliedDelegate = a;
				m_aEventSinkHelpers.Add(handler);
			}
		}

		public void remove_FormSummaryApplied (__SBAS2001Ctrl_FormSummaryAppliedEventHandler a) {
			lock(this) {
				if(m_aEventSinkHelpers != null) {
					int index, count;
					__SBAS2001Ctrl_SinkHelper handler;
					count = m_aEventSinkHelpers.Count;
					for (index = 0; index < count; index++) {
						handler = (__SBAS2001Ctrl_SinkHelper) m_aEventSinkHelpers[index];
						// Matches only on the FormSummaryApplied slot; the first match is removed.
						if(handler.m_FormSummaryAppliedDelegate != null && handler.m_FormSummaryAppliedDelegate.Equals(a)) {
							// Remove the delegate from the list.
							m_aEventSinkHelpers.RemoveAt(index);
							// Remove the connection point for this sink.
							m_ConnectionPoint.Unadvise(handler.m_dwCookie);
							// If the list is empty we should disconnect from the 
							// COM connection point.
							if(count <= 1) {
								// Release the connection point and free it.
								System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			}
		}
		/// <summary>
		/// Same pattern: the connection point is created lazily under the lock.
		/// </summary>
		public void add_FormQPropsApplied (__SBAS2001Ctrl_FormQPropsAppliedEventHandler a) {
			__SBAS2001Ctrl_SinkHelper handler;
			lock(this) {
				if(m_ConnectionPoint == null) {
					Init();
				}
				handler          = new __SBAS2001Ctrl_SinkHelper();
				m_ConnectionPoint.Advise(handler, out handler.m_dwCookie);
				handler.m_FormQPropsAppliedDelegate = a;
				m_aEventSinkHelpers.Add(handler);
			}
		}

		public void remove_FormQPropsApplied (__SBAS2001Ctrl_FormQPropsAppliedEventHandler a) {
			lock(this) {
				if(m_aEventSinkHelpers != null) {
					int index, count;
					__SBAS2001Ctrl_SinkHelper handler;
					count = m_aEventSinkHelpers.Count;
					for (index = 0; index < count; index++) {
						handler = (__SBAS2001Ctrl_SinkHelper) m_aEventSinkHelpers[index];
						// Matches only on the FormQPropsApplied slot; the first match is removed.
						if(handler.m_FormQPropsAppliedDelegate != null && handler.m_FormQPropsAppliedDelegate.Equals(a)) {
							// Remove the delegate from the list.
							m_aEventSinkHelpers.RemoveAt(index);
							// Remove the connection point for this sink.
							m_ConnectionPoint.Unadvise(handler.m_dwCookie);
							// If the list is empty we should disconnect from the 
							// COM connection point.
							if(count <= 1) {
								// Release the connection point and free it.
								System.Runtime.InteropServices.Marshal.ReleaseComObject(m_ConnectionPoint);
								m_ConnectionPoint = null;
								m_aEventSinkHelpers = null;
							}
							break;
						}
					}
				}
			}
		}
		/// <summary>
		/// Same pattern for BlinkFlux on this interface, separate from the Cell BlinkFlux provider.
		/// </summary>
		public void add_BlinkFlux (__SBAS2001Ctrl_BlinkFluxEventHandler a) {
			__SBAS2001Ctrl_SinkHelper handler;
			lock(this) {
				if(m_ConnectionPoint == null) {
					Init();
				}
				handler          = new __SBAS2001Ctrl_SinkHelper();
				m_ConnectionPoint.Advise(handler, out handler.m_dwCookie);
				handler.m_BlinkFluxDelegate = a;
				m_aEventSinkHelpers.Add(handler);
			}
		}

		public void remove_BlinkFlux (__SBAS2001Ctrl_BlinkFluxEventHandler a) {
			lock(this) {
				if(m_aEventSinkHelpers != null) {
					int index, count;
					__SBAS2001Ctrl_SinkHelper handler;
					count = m_aEventSinkHelpers.Count;
					for (index = 0; index < count; index++) {
						handler = (__SBAS2001Ctrl_SinkHelper) m_aEventSinkHelpers[index];
						// Matches only on the BlinkFlux slot; the first match is removed.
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
		public __SBAS2001Ctrl_EventProvider( object container ) {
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
