/*
 * Declares a dual COM interface for filling a native list with entries, each a display string with
 * an optional value, and for removing an entry by its display string.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
namespace PVPROPBROWSERLib
{
	[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
	[Guid("2A2A8B42-983B-11D3-ABB7-00A0CC3A278C")]
	[ComImport]
	public interface IPVPList
	{
		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Append([In][MarshalAs(UnmanagedType.BStr)] string DisplayString, [In][Optional][MarshalAs(UnmanagedType.Struct)] object Value);

		/// <summary>
		/// Index is passed by reference, so COM receives a pointer to the short rather than its
		/// value.
		/// </summary>
		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Insert([In] ref short Index, [In][MarshalAs(UnmanagedType.BStr)] string DisplayString, [In][Optional][MarshalAs(UnmanagedType.Struct)] object Value);

		[DispId(4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Remove([In][MarshalAs(UnmanagedType.BStr)] string DisplayString);
	}
}
