/*
 * Declares a dual COM interface whose one call adds a color, passed as an int, with its caption at
 * a position in a native control.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
namespace PVPROPBROWSERLib
{
	[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
	[Guid("99685FC1-BEC7-11D3-ABB7-00A0CC3A278C")]
	[ComImport]
	public interface IPVPColorCombo
	{
		[DispId(1)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void AddColor([In] int RGB, [In][MarshalAs(UnmanagedType.BStr)] string Text, [In] short Index);
	}
}
