/*
 * Creatable COM class behind the key-field collection, whose extern members are carried out by the
 * COM object. Enumeration and default indexing rely on reserved dispatch IDs, so late-bound
 * callers can find them by number.
 */
using System;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace SAPquadaTec {

	[ComImport]
	[Guid("FA7A61F1-80CC-42C6-B751-F6180BF0121A")]
	[DefaultMember("Item")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ClassInterface(ClassInterfaceType.None)]
	public class TaxCodeDeterminationTCDKeyFieldsClass : ITaxCodeDeterminationTCDKeyFields, TaxCodeDeterminationTCDKeyFields, System.Collections.IEnumerable {
		/// <summary>
		/// Dispatch ID -4 is the standard new-enum slot, so For Each loops resolve here. The custom
		/// marshaler wraps the returned COM enumerator as an IEnumerator, and FRestricted hides the
		/// member from macro languages.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(-4)]
		[TypeLibFunc(TypeLibFuncFlags.FRestricted)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		public virtual extern System.Collections.IEnumerator GetEnumerator();

		/// <summary>
		/// Dispatch ID 0 makes Item the default member, matching DefaultMember, so a late-bound
		/// coll(i) calls it. The index object is marshalled as a VARIANT.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern SAPquadaTec.TaxCodeDeterminationTCDKeyField Item([In, MarshalAs(UnmanagedType.Struct)] object vtIndex);

		/// <summary>
		/// Add takes no arguments and returns the new element as an interface pointer, so callers
		/// fill it in through the returned object.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern SAPquadaTec.TaxCodeDeterminationTCDKeyField Add();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(3)]
		public virtual extern void ToXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(4)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern String ToXMLString();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(5)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern String GetXMLSchema();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(6)]
		public virtual extern void Remove([In, MarshalAs(UnmanagedType.Struct)] object vtIndex);

	}
}
