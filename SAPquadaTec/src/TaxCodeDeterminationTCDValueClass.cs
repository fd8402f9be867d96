/*
 * Creatable COM class for the TCD value object. Every member is extern with no managed body, so
 * each call, with its strings marshalled as BSTRs, is carried out by the COM object.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace SAPquadaTec {

	/// <summary>
	/// ComImport ties this GUID to the COM class ID. ClassInterfaceType.None leaves the two
	/// implemented interfaces as the only way to reach the members.
	/// </summary>
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[Guid("0C34D5C7-8DED-4BF5-B2A8-0CDCA82F99EE")]
	[ClassInterface(ClassInterfaceType.None)]
	public class TaxCodeDeterminationTCDValueClass : ITaxCodeDeterminationTCDValue, TaxCodeDeterminationTCDValue {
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
