/*
 * Declares a COM-imported coclass whose members have no managed body. The runtime routes each
 * extern InternalCall method to the COM object named by the Guid, passing strings as BSTRs and
 * returning results as interfaces or BSTRs. Cells and fluxes are addressed by string identifiers:
 * create calls take a label and return a string, remove calls return a bool, and get calls return
 * a Cell or Flux interface. The DispId values select the COM member and must match it.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices.ComTypes;
using System.Security.Permissions;

namespace SBAS2001 {

	[Guid("C18D18D4-F129-4BA1-87F6-E73878AB5B30")]
	[ClassInterface(ClassInterfaceType.None)]
	[ComImport()]
	public partial class AlternativeClass : _Alternative, Alternative {

		#region class methods

		[MethodImplAttribute(MethodImplOptions.InternalCall)]
		[DispId(1610809354)]
		public virtual extern bool RemoveCell([In, MarshalAs(UnmanagedType.BStr)] string Id);

		[MethodImplAttribute(MethodImplOptions.InternalCall)]
		[DispId(1610809355)]
		[return: MarshalAsAttribute(UnmanagedType.Interface)]
		public virtual extern Cell GetCell([In, MarshalAs(UnmanagedType.BStr)] string Id);

		/// <summary>
		/// success is passed in and out by reference, so the caller must assign it before the call
		/// and reads the outcome from it afterwards.
		/// </summary>
		[MethodImplAttribute(MethodImplOptions.InternalCall)]
		[DispId(1610809360)]
		[return: MarshalAsAttribute(UnmanagedType.BStr)]
		public virtual extern string CreateCell([In, MarshalAs(UnmanagedType.BStr)] string Label, [Out, In] ref bool success);

		[MethodImplAttribute(MethodImplOptions.InternalCall)]
		[DispId(1610809361)]
		[return: MarshalAsAttribute(UnmanagedType.BStr)]
		public virtual extern string CreateFlux([In, MarshalAs(UnmanagedType.BStr)] string Label, [Out, In] ref bool success);

		[MethodImplAttribute(MethodImplOptions.InternalCall)]
		[DispId(1610809362)]
		public virtual extern bool RemoveFlux([In, MarshalAs(UnmanagedType.BStr)] string Id);

		[MethodImplAttribute(MethodImplOptions.InternalCall)]
		[DispId(1610809363)]
		[return: MarshalAsAttribute(UnmanagedType.Interface)]
		public virtual extern Flux GetFlux([In, MarshalAs(UnmanagedType.BStr)] string Id);

		[MethodImplAttribute(MethodImplOptions.InternalCall)]
		[DispId(1610809377)]
		public virtual extern bool FlipFlux([In, MarshalAs(UnmanagedType.BStr)] string FluxId);

		#endregion
	}
}
