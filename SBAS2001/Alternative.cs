// Interop type of the engine control SBAS2001Ctrl, written from its callers (shape of a type-library import).
using System.Runtime.InteropServices;

namespace SBAS2001 {
	// Coclass interface: same IID as _Alternative.
	[ComImport, Guid("3AA476A1-05DE-440F-A538-2DA5D90402FF"), CoClass(typeof(AlternativeClass))]
	public interface Alternative : _Alternative {
	}
}
