/*
 * Wraps a COM object for approval stage parameters. The ApprovalStageParams interface names
 * ApprovalStageParamsClass as its CoClass, so C# code can write new ApprovalStageParams() and get
 * an instance of that class. Every method is extern with InternalCall, so no managed body runs.
 * The runtime forwards each call to the COM object registered under the class Guid and passes
 * strings as BSTRs.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace SAPquadaTec
{
	[Guid("ABF5CD66-CDBD-46CF-8393-0E91D8F48BC6")]
	[CoClass(typeof(ApprovalStageParamsClass))]
	[ComImport]
	public interface ApprovalStageParams : IApprovalStageParams
	{
	}

	[ComImport]
	[Guid("6410A92E-B2C4-432B-B421-01FDD7835CEF")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ClassInterface(ClassInterfaceType.None)]
	public class ApprovalStageParamsClass : IApprovalStageParams, ApprovalStageParams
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
