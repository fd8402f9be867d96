/*
 * Wraps a COM collection whose elements are ApprovalTemplateQuery objects, created through CoClass
 * as ApprovalTemplateQueriesClass. Like the other collections here, it exposes an enumerator, an
 * Item lookup, an Add method and three string methods. All of them are extern and run in the COM
 * object.
 */
using System;
using System.Collections;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.CustomMarshalers;

namespace SAPquadaTec
{
	[DefaultMember("Item")]
	[Guid("FAFDC004-ADC8-4719-87D8-6D5F07AE719A")]
	[CoClass(typeof(ApprovalTemplateQueriesClass))]
	[ComImport]
	public interface ApprovalTemplateQueries : IApprovalTemplateQueries, System.Collections.IEnumerable
	{
	}

	[ComImport]
	[Guid("3B62767B-45B8-4997-B249-F989A0C4AB8E")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ClassInterface(ClassInterfaceType.None)]
	[DefaultMember("Item")]
	public class ApprovalTemplateQueriesClass : IApprovalTemplateQueries, ApprovalTemplateQueries, System.Collections.IEnumerable
	{
		/// <summary>
		/// The restricted new-enum member, id -4. The custom marshaler converts the COM enumerator
		/// to IEnumerator so that foreach can be used.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[TypeLibFunc(TypeLibFuncFlags.FRestricted)]
		[DispId(-4)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		public virtual extern IEnumerator GetEnumerator();

		/// <summary>
		/// Id 0 makes Item the default for late-bound clients. In C#, call Item(index) explicitly,
		/// with the index marshaled as a VARIANT, and expect an ApprovalTemplateQuery back.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern ApprovalTemplateQuery Item([In] [MarshalAs(UnmanagedType.Struct)] object vtIndex);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern ApprovalTemplateQuery Add();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(3)]
		public virtual extern void ToXMLFile([In] [MarshalAs(UnmanagedType.BStr)] string bstrFileName);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(4)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string ToXMLString();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(5)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string GetXMLSchema();
	}
}
