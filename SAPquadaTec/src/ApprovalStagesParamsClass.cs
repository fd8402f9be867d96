/*
 * Wraps the COM collection of ApprovalStageParams objects, the same type that
 * ApprovalStagesService.GetApprovalStageList returns. The interface maps through CoClass to
 * ApprovalStagesParamsClass. Every method is extern, so enumeration, lookup and the string methods
 * all run inside the COM object.
 */
using System;
using System.Collections;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.CustomMarshalers;

namespace SAPquadaTec
{
	[Guid("33017A10-6736-4E2A-BCA7-EFC2B37433F5")]
	[CoClass(typeof(ApprovalStagesParamsClass))]
	[ComImport]
	public interface ApprovalStagesParams : IApprovalStagesParams, System.Collections.IEnumerable
	{
	}

	[ComImport]
	[Guid("E07E71EA-0DEF-4990-A99D-C6B7407995C9")]
	[DefaultMember("Item")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ClassInterface(ClassInterfaceType.None)]
	public class ApprovalStagesParamsClass : IApprovalStagesParams, ApprovalStagesParams, System.Collections.IEnumerable
	{
		/// <summary>
		/// Exposed under the new-enum dispatch id -4 and marked restricted, so macro languages do
		/// not call it directly. The custom marshaler adapts the COM enumerator so that foreach
		/// works.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[TypeLibFunc(TypeLibFuncFlags.FRestricted)]
		[DispId(-4)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		public virtual extern IEnumerator GetEnumerator();

		/// <summary>
		/// The VARIANT index lets one Item method accept whatever index types the COM side
		/// supports. Each result is an ApprovalStageParams, which is the type that GetApprovalStage
		/// and RemoveApprovalStage take.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern ApprovalStageParams Item([In] [MarshalAs(UnmanagedType.Struct)] object vtIndex);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern ApprovalStageParams Add();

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
