using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace SBAS2001 {
	// Sinkhelpers provide a mechanism to associate callback delegates
	// with event dispatch interface methods that have been connected
	// to the connection point container.

	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	public sealed class __Cell_SinkHelper : __Cell {
	
		// Storage for each event and registration token.
		public __Cell_BlinkFluxEventHandler m_BlinkFluxDelegate;
		/// <summary>
		/// Token returned by Advise and passed to Unadvise.
		/// </summary>
		public int m_dwCookie;

		public void BlinkFlux(string FluxId) {
			
			// Null check so a callback reaching a sink before its delegate is assigned does
			// nothing.
			if(m_BlinkFluxDelegate != null) {
				m_BlinkFluxDelegate(FluxId);
			}
			
		}

		// Default constructor.
		internal __Cell_SinkHelper () {
			m_dwCookie                        = 0;
			m_BlinkFluxDelegate               = null;
		}
	}
}
