/*
 * Wraps a creatable COM approval template params object: ApprovalTemplateParams names
 * ApprovalTemplateParamsClass as its CoClass, so new on the interface returns that class. The five
 * extern methods, with dispatch ids 1 to 5, have no managed body. The runtime forwards them to the
 * COM object, passing file names and strings as BSTRs and returning strings the same way.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace SAPquadaTec
{
	[Guid("45290E1E-4FF7-45FA-A14F-5AB32D7DFA73")]
	[CoClass(typeof(ApprovalTemplateParamsClass))]
	[ComImport]
	public interface ApprovalTemplateParams : IApprovalTemplateParams
	{
	}

	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("56AE7782-A205-4EBB-ADFD-FE4CE27B9201")]
	public class ApprovalTemplateParamsClass : IApprovalTemplateParams, ApprovalTemplateParams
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
