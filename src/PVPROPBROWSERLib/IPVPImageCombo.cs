/*
 * Declares a dual COM interface that adds an image entry with a caption at a given position in a
 * native control.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
namespace PVPROPBROWSERLib
{
	[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
	[Guid("D41EC141-C2B9-11D3-ABB7-00A0CC3A278C")]
	[ComImport]
	public interface IPVPImageCombo
	{
		/// <summary>
		/// C# callers who leave out SelectedImageIndex send -1 in its place.
		/// </summary>
		[DispId(1)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		void InsertImage([In] short ImageIndex, [Optional][DefaultParameterValue((short)(-1))][In] short SelectedImageIndex, [In][MarshalAs(UnmanagedType.BStr)] string Text, [In] short Index);
	}
}
