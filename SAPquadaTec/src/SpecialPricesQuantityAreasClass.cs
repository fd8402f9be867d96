/*
 * Declares a creatable COM class with the same three methods as SpecialPricesDataAreasClass. The
 * DispIds differ: Add is 12, Delete 13 and SetCurrentLine 11. Dispatch by number therefore does
 * not carry over between the two classes.
 */
namespace SAPquadaTec
{
	using System;
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;

	[Guid("36E908CF-6A46-413F-8BD6-C027651A58EA"), ComImport, TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None)]
	public class SpecialPricesQuantityAreasClass : ISpecialPricesQuantityAreas, SpecialPricesQuantityAreas
	{
		// Methods
		[DispId(12), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern void Add();
		[DispId(13), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern void Delete();
		[DispId(11), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern void SetCurrentLine(int LineNum);
	}
}
