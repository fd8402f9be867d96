/*
 * Wraps a COM collection of ApprovalStage objects. The ApprovalStages interface is bound through
 * CoClass to ApprovalStagesClass, whose methods are all extern and run inside the COM object.
 * Elements are reached through foreach, Item or Add.
 */
using System;
using System.Collections;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.CustomMarshalers;

namespace SAPquadaTec
{
	[Guid("89D83E10-614F-4DDF-A70A-C575FA059F03")]
	[CoClass(typeof(ApprovalStagesClass))]
	[ComImport]
	public interface ApprovalStages : IApprovalStages, System.Collections.IEnumerable
	{
	}

	[ComImport]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[DefaultMember("Item")]
	[Guid("A0B0F43B-427F-4744-ABD3-0684090D3470")]
	public class ApprovalStagesClass : IApprovalStages, ApprovalStages, System.Collections.IEnumerable
	{
		/// <summary>
		/// Dispatch id -4 is the COM new-enum slot. The custom marshaler turns the returned COM
		/// enumerator into an IEnumerator, which is what lets foreach walk the stages.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(-4)]
		[TypeLibFunc(TypeLibFuncFlags.FRestricted)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
		public virtual extern IEnumerator GetEnumerator();

		/// <summary>
		/// Dispatch id 0 makes Item the default value for late-bound callers, but in C# it is a
		/// plain method, so write stages.Item(i), not stages[i]. The index crosses as a VARIANT.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(0)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern ApprovalStage Item([In] [MarshalAs(UnmanagedType.Struct)] object vtIndex);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern ApprovalStage Add();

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
