/*
 * Declares the dual COM interface for a native collection of property groups. Through it, callers
 * add a group, remove one or all, look up an index by name, and read or rename the group at an
 * index.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
namespace PVPROPBROWSERLib
{
	[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
	[Guid("B5024281-ABB9-11D3-ABB7-00A0CC3A278C")]
	[ComImport]
	public interface IPVPPropertyGroups
	{
		/// <summary>
		/// DataVariant and Index travel as VARIANTs and may both be left out.
		/// </summary>
		[DispId(1)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Add([In][MarshalAs(UnmanagedType.BStr)] string GroupName, [Optional][MarshalAs(UnmanagedType.Struct)][In] object DataVariant, [Optional][MarshalAs(UnmanagedType.Struct)][In] object Index);

		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void Remove([In] int Index);

		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void RemoveAll();

		/// <summary>
		/// Exposed as an indexed read-only property taking a starting index and a group name.
		/// </summary>
		[DispId(7)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		int get_IndexFromGroupName([In] int StartingIndex, [In][MarshalAs(UnmanagedType.BStr)] string GroupName);

		[DispId(9)]
		[SpecialName]
		[MethodImpl(MethodImplOptions.InternalCall)][return: MarshalAs(UnmanagedType.BStr)]
		string get_GroupName([In] int Index);

		/// <summary>
		/// Shares DispId 9 with get_GroupName, which makes the pair the getter and setter of one
		/// indexed GroupName property.
		/// </summary>
		[DispId(9)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		void set_GroupName([In] int Index, [In][MarshalAs(UnmanagedType.BStr)] string pVal);
	}
}
