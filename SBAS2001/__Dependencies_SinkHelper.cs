using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace SBAS2001 {
	// Sinkhelpers provide a mechanism to associate callback delegates
	// with event dispatch interface methods that have been connected
	// to the connection point container.

	[TypeLibType(TypeLibTypeFlags.FHidden)]
	[ClassInterface(ClassInterfaceType.None)]
	public sealed class __Dependencies_SinkHelper : __Dependencies {
	
		// Storage for each event and registration token.
		public __Dependencies_UpdateEventHandler m_UpdateDelegate;
		/// <summary>
		/// Token returned by Advise and passed to Unadvise.
		/// </summary>
		public int m_dwCookie;

		public void Update() {
			
			// Null check so an Update arriving before the delegate is set does nothing.
			if(m_UpdateDelegate != null) {
				m_UpdateDelegate();
			}
			
		}

		// Default constructor.
		internal __Dependencies_SinkHelper () {
			m_dwCookie                        = 0;
			m_UpdateDelegate                  = null;
		}
	}
}
