/*
 * Binds the key-field interfaces to a creatable COM class. Each method is extern with no managed
 * body, so the runtime forwards every call to the COM object and converts strings to and from
 * BSTRs.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace SAPquadaTec {

	/// <summary>
	/// ComImport makes this GUID the class ID, so new creates the COM object.
	/// ClassInterfaceType.None means callers reach the members only through the two implemented
	/// interfaces.
	/// </summary>
	[ComImport]
	[Guid("6B9B2C12-E184-4DB4-A7C9-E68168C79BAA")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ClassInterface(ClassInterfaceType.None)]
	public class TaxCodeDeterminationTCDKeyFieldClass : ITaxCodeDeterminationTCDKeyField, TaxCodeDeterminationTCDKeyField {
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1)]
		public virtual extern void ToXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern String ToXMLString();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(3)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern String GetXMLSchema();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(4)]
		public virtual extern void FromXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(5)]
		public virtual extern void FromXMLString([In, MarshalAs(UnmanagedType.BStr)] string bstrXML);

	}
}
