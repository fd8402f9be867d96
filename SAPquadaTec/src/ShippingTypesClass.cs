/*
 * Declares a creatable COM class whose extern methods the runtime forwards, by DispId, to the
 * native object named by the Guid. GetByKey takes an integer code and returns a bool. Add, Update
 * and Remove each return an int. GetAsXML returns the object as a string, and SaveXML and
 * SaveToFile take a file name.
 */
namespace SAPquadaTec
{
	using System;
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;

	[ClassInterface(ClassInterfaceType.None)]
	[Guid("AFB12D1C-F0C3-4FA6-BF53-CA858C1BE796")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ComImport]
	public class ShippingTypesClass : IShippingTypes, ShippingTypes
	{
		// Methods
		[return: MarshalAs(UnmanagedType.BStr)][MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)]
		public virtual extern string GetAsXML();
		[DispId(6), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern bool GetByKey([In] int lCode);
		[DispId(8), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern int Update();
		[DispId(1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern void SaveToFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
		/// <summary>
		/// The file name is passed by ref and marked In and Out, so the call may replace the
		/// caller's string. The argument must be a variable, not a literal.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)]
		public virtual extern void SaveXML([In, MarshalAs(UnmanagedType.BStr), Out] ref string pbstrFileName);
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(7)]
		public virtual extern int Add();
		[DispId(15), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		public virtual extern int Remove();
	}
}
