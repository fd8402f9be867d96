/*
 * Wraps a creatable COM approval template query, the element type that ApprovalTemplateQueries
 * returns from Item and Add. ApprovalTemplateQuery resolves through CoClass to
 * ApprovalTemplateQueryClass. Each of its five methods is an extern InternalCall declaration, so
 * the runtime marshals the BSTR arguments and results and the COM object does all the work.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace SAPquadaTec
{
	[CoClass(typeof(ApprovalTemplateQueryClass))]
	[Guid("C937DB9C-13C1-4C0E-A1EF-63663EEC9ECB")]
	[ComImport]
	public interface ApprovalTemplateQuery : IApprovalTemplateQuery
	{
	}

	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("46CBA2F6-0319-4C81-8D08-407EB184F732")]
	public class ApprovalTemplateQueryClass : IApprovalTemplateQuery, ApprovalTemplateQuery
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1)]
		public virtual extern void ToXMLFile([In] [MarshalAs(UnmanagedType.BStr)] string bstrFileName);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string ToXMLString();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(3)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string GetXMLSchema();

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(4)]
		public virtual extern void FromXMLFile([In] [MarshalAs(UnmanagedType.BStr)] string bstrFileName);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(5)]
		public virtual extern void FromXMLString([In] [MarshalAs(UnmanagedType.BStr)] string bstrXML);
	}
}
