/*
 * Declares a creatable COM class whose extern methods the runtime forwards, by DispId, to the
 * native object named by the Guid. It offers two lookups, each returning a bool. GetByKey takes an
 * item code and a card code as BSTRs. GetByKeyDiscounts takes an item code and an integer price
 * list number. Add, Update and Remove return an int, and GetAsXML, SaveXML and SaveToFile produce
 * XML output.
 */
namespace SAPquadaTec
{
	using System;
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;

	[ClassInterface(ClassInterfaceType.None), Guid("4F6D3681-33BD-41F5-BFEA-DE2059E4ADF4"), TypeLibType(TypeLibTypeFlags.FCanCreate), ComImport]
	public class SpecialPricesClass : ISpecialPrices, SpecialPrices
	{
		// Methods
		[return: MarshalAs(UnmanagedType.BStr)][MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(14)]
		public virtual extern string GetAsXML();
		[DispId(10), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern bool GetByKey([In, MarshalAs(UnmanagedType.BStr)] string ItemCode, [In, MarshalAs(UnmanagedType.BStr)] string CardCode);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(17)]
		public virtual extern bool GetByKeyDiscounts([In, MarshalAs(UnmanagedType.BStr)] string ItemCode, [In] int PriceListNum);
		[DispId(8), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern int Update();
		[DispId(15), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern void SaveToFile([In, MarshalAs(UnmanagedType.BStr)] string FileName);
		/// <summary>
		/// FileName is passed by ref and marked In and Out, so the call may overwrite the caller's
		/// string. A variable must be passed, not a literal.
		/// </summary>
		[DispId(12), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern void SaveXML([In, MarshalAs(UnmanagedType.BStr), Out] ref string FileName);
		[DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern int Add();
		[DispId(9), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern int Remove();
	}
}
