/*
 * Declares a creatable COM class with three extern methods. SetCurrentLine takes a line number.
 * Add and Delete take no arguments and return nothing, so any failure reaches the caller only as
 * an exception from the COM call.
 */
namespace SAPquadaTec
{
	using System;
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;

	[Guid("7A1326F7-9545-4AAC-B875-C317CF7D76B4"), TypeLibType(TypeLibTypeFlags.FCanCreate), ComImport, ClassInterface(ClassInterfaceType.None)]
	public class SpecialPricesDataAreasClass : ISpecialPricesDataAreas, SpecialPricesDataAreas
	{
		// Methods
		[DispId(14), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern void Add();
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(16)]
		public virtual extern void Delete();
		[DispId(13), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern void SetCurrentLine(int LineNum);
	}
}
