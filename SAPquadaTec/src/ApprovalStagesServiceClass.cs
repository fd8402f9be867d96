/*
 * Declares the COM service for approval stages, whose signatures pair two types. AddApprovalStage
 * takes a full ApprovalStage and returns an ApprovalStageParams. GetApprovalStage and
 * RemoveApprovalStage take an ApprovalStageParams, and GetApprovalStageList returns a collection
 * of them, so a params object from Add or from the list is what the later lookups accept. All
 * methods are extern and execute in the COM object.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace SAPquadaTec
{
	[Guid("D6720922-6CE9-41D8-B3C4-4F838C4DCD39")]
	[CoClass(typeof(ApprovalStagesServiceClass))]
	[ComImport]
	public interface ApprovalStagesService : IApprovalStagesService
	{
	}

	[ComImport]
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("4DEFA778-37C3-4F67-9EF9-2675EEE468F8")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	public class ApprovalStagesServiceClass : IApprovalStagesService, ApprovalStagesService
	{
		/// <summary>
		/// The enum value crosses as its number: 0 for assdiApprovalStageParams, 1 for
		/// assdiApprovalStage. The result comes back as a plain object holding an IDispatch
		/// pointer, so the caller must cast it to the interface it expects.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		public virtual extern object GetDataInterface([In] ApprovalStagesServiceDataInterfaces enumMSDI);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		public virtual extern object GetDataInterfaceFromXMLFile([In] [MarshalAs(UnmanagedType.BStr)] string bstrFileName);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(3)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		public virtual extern object GetDataInterfaceFromXMLString([In] [MarshalAs(UnmanagedType.BStr)] string bstrXMLString);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(11)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern ApprovalStageParams AddApprovalStage([In] [MarshalAs(UnmanagedType.Interface)] ApprovalStage pApprovalStage);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(12)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern ApprovalStage GetApprovalStage([In] [MarshalAs(UnmanagedType.Interface)] ApprovalStageParams pIApprovalStageParams);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(13)]
		public virtual extern void UpdateApprovalStage([In] [MarshalAs(UnmanagedType.Interface)] ApprovalStage pIApprovalStage);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(14)]
		public virtual extern void RemoveApprovalStage([In] [MarshalAs(UnmanagedType.Interface)] ApprovalStageParams pIApprovalStageParams);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(15)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern ApprovalStagesParams GetApprovalStageList();
	}

	/// <summary>
	/// Values follow declaration order, so inserting a member would renumber the members after it
	/// and change the number that GetDataInterface sends.
	/// </summary>
	[Guid("849892DB-B687-4CCA-9AF2-97A9468911A1")]
	public enum ApprovalStagesServiceDataInterfaces
	{
		assdiApprovalStageParams,
		assdiApprovalStage
	}
}
