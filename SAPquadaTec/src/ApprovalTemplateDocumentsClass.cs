/*
 * Wraps a COM collection whose Item and Add return ApprovalTemplateDocument objects. Both the
 * ApprovalTemplateDocuments interface and its CoClass, ApprovalTemplateDocumentsClass, carry
 * DefaultMember("Item"), so reflection-based and late-bound callers treat Item as the default
 * member. Every method is extern and runs in the COM object.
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
	[Guid("7A05C253-25BA-4208-970B-E9842B553E43")]
	[CoClass(typeof(ApprovalTemplateDocumentsClass))]
	[ComImport]
	public interface ApprovalTemplateDocuments : IApprovalTemplateDocuments, System.Collections.IEnumerable
	{
	}

	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[DefaultMember("Item")]
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("F44DCA1A-C2B4-4CD3-9536-1471ADBA10E0")]
	public class ApprovalTemplateDocumentsClass : IApprovalTemplateDocuments, ApprovalTemplateDocuments, System.Collections.IEnumerable
	{
		/// <summary>
		/// Uses the COM new-enum id -4. The EnumeratorToEnumVariantMarshaler wraps the COM
		/// enumerator as an IEnumerator, which is how foreach over the collection reaches the COM
		/// side.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[TypeLibFunc(TypeLibFuncFlags.FRestricted)]
		[DispId(-4)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		public virtual extern IEnumerator GetEnumerator();

		/// <summary>
		/// Takes the index as a VARIANT. C# sees Item as a method, not an indexer, so call
		/// Item(index).
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern ApprovalTemplateDocument Item([In] [MarshalAs(UnmanagedType.Struct)] object vtIndex);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern ApprovalTemplateDocument Add();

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
