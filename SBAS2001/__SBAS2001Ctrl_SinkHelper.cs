/*
 * Receives the control's events from the COM connection point and forwards each one to the managed
 * delegate stored in the matching field. The event provider creates one helper per subscription,
 * advises it on the connection point, stores the returned cookie in m_dwCookie and fills one
 * delegate field. Each helper therefore passes on a single event kind, and its other callbacks do
 * nothing. Removal finds the helper by comparing that delegate and unadvises it with the cookie.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace SBAS2001 {
	// Sinkhelpers provide a mechanism to associate callback delegates
	// with event dispatch interface methods that have been connected
	// to the connection point container.

	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	public sealed class __SBAS2001Ctrl_SinkHelper : __SBAS2001Ctrl {
	
		// Storage for each event and registration token.
		public __SBAS2001Ctrl_FormCellPropsAppliedEventHandler m_FormCellPropsAppliedDelegate;
		public __SBAS2001Ctrl_AppliedEventHandler m_AppliedDelegate;
		public __SBAS2001Ctrl_FormSummaryAppliedEventHandler m_FormSummaryAppliedDelegate;
		public __SBAS2001Ctrl_FormQPropsAppliedEventHandler m_FormQPropsAppliedDelegate;
		public __SBAS2001Ctrl_BlinkFluxEventHandler m_BlinkFluxDelegate;
		public int m_dwCookie;

		public void FormCellPropsApplied(string Id) {
			
			// A null field means this helper was registered for a different event, so the call is
			// ignored.
			if(m_FormCellPropsAppliedDelegate != null) {
				m_FormCellPropsAppliedDelegate(Id);
			}
			
		}
		public void Applied(string Id) {
			
			if(m_AppliedDelegate != null) {
				m_AppliedDelegate(Id);
			}
			
		}
		public void FormSummaryApplied(string Id) {
			
			if(m_FormSummaryAppliedDelegate != null) {
				m_FormSummaryAppliedDelegate(Id);
			}
			
		}
		public void FormQPropsApplied(string Id) {
			
			if(m_FormQPropsAppliedDelegate != null) {
				m_FormQPropsAppliedDelegate(Id);
			}
			
		}
		public void BlinkFlux(string FluxId) {
			
			if(m_BlinkFluxDelegate != null) {
				m_BlinkFluxDelegate(FluxId);
			}
			
		}

		// Default constructor.
		internal __SBAS2001Ctrl_SinkHelper () {
			m_dwCookie                        = 0;
			m_FormCellPropsAppliedDelegate    = null;
			m_AppliedDelegate                 = null;
			m_FormSummaryAppliedDelegate      = null;
			m_FormQPropsAppliedDelegate       = null;
			m_BlinkFluxDelegate               = null;
		}
	}
}
