// Interop type of the engine control SBAS2001Ctrl, written from its callers (shape of a type-library import).
using System.Runtime.InteropServices;

namespace SBAS2001 {
	// Coclass interface of a cell: same IID as _Cell, with the cell's events.
	[ComImport, Guid("E92AEA6F-66E7-4825-A6DB-F0791E5AF17A")]
	public interface Cell : _Cell, __Cell_Event {
	}
}
