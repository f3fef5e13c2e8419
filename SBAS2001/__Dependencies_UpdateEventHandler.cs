// Interop type of the engine control SBAS2001Ctrl, written from its callers (shape of a type-library import).
using System.Runtime.InteropServices;

namespace SBAS2001 {
	[ComVisible(false)]
	public delegate void __Dependencies_UpdateEventHandler();
}
