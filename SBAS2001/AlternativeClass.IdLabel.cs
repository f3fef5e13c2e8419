// Interop type of the engine control SBAS2001Ctrl, written from its callers (shape of a type-library import).
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace SBAS2001 {
	// The two properties of _Alternative that AlternativeClass.cs lacks.
	public partial class AlternativeClass {
		public virtual extern string Id {
			[MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get;
		}
		public virtual extern string Label {
			[MethodImpl(MethodImplOptions.InternalCall)] [return: MarshalAs(UnmanagedType.BStr)] get;
			[MethodImpl(MethodImplOptions.InternalCall)] [param: In, MarshalAs(UnmanagedType.BStr)] set;
		}
	}
}
