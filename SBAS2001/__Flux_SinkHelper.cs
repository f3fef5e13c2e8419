using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace SBAS2001 {
	// Sinkhelpers provide a mechanism to associate callback delegates
	// with event dispatch interface methods that have been connected
	// to the connection point container.

	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	public sealed class __Flux_SinkHelper : __Flux {
	
		// Storage for each event and registration token.
		public __Flux_ChangedEventHandler m_ChangedDelegate;
		/// <summary>
		/// Token returned by Advise on the connection point; the event provider passes it to
		/// Unadvise to disconnect this sink. Zero until Advise succeeds.
		/// </summary>
		public int m_dwCookie;

		public void Changed() {
			
			// The COM object may raise Changed on a sink whose delegate has not been set yet, so a
			// null check avoids a NullReferenceException.
			if(m_ChangedDelegate != null) {
				m_ChangedDelegate();
			}
			
		}

		// Default constructor.
		internal __Flux_SinkHelper () {
			m_dwCookie          = 0;
			m_ChangedDelegate   = null;
		}
	}
}
