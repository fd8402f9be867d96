/*
 * Wraps a creatable COM approval template document: ApprovalTemplateDocument resolves through
 * CoClass to ApprovalTemplateDocumentClass, so new on the interface creates the COM object. Its
 * five extern methods use dispatch ids 1 to 5 and carry their string arguments and results as
 * BSTRs. The ApprovalTemplateDocuments collection hands out this same interface from Item and Add.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace SAPquadaTec
{
	[Guid("DAED0F74-062A-40B8-B321-664ACABF7A19")]
	[CoClass(typeof(ApprovalTemplateDocumentClass))]
	[ComImport]
	public interface ApprovalTemplateDocument : IApprovalTemplateDocument
	{
	}

	[ComImport]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[Guid("10449DDE-FB95-4E0E-B699-D13949A808CF")]
	public class ApprovalTemplateDocumentClass : IApprovalTemplateDocument, ApprovalTemplateDocument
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
