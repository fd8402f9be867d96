/*
 * Wraps a creatable COM approval template: ApprovalTemplate is bound through CoClass to
 * ApprovalTemplateClass. Its five extern methods pass their string arguments and results as BSTRs
 * to the COM object. The file also declares a COM enum of condition types.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace SAPquadaTec
{
	[Guid("62F15016-08E2-4DB6-9722-3B86414C09B5")]
	[CoClass(typeof(ApprovalTemplateClass))]
	[ComImport]
	public interface ApprovalTemplate : IApprovalTemplate
	{
	}

	[ComImport]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[Guid("E0718E09-A6F5-4221-84C5-EB8A28F4F741")]
	public class ApprovalTemplateClass : IApprovalTemplate, ApprovalTemplate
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

	/// <summary>
	/// Members take default values in order, from atctUndefined = 0 through atctTotalDocument = 6
	/// to atctVariancePercent = 12. COM sees only these numbers, so reordering or inserting members
	/// changes the meaning of passed values.
	/// </summary>
	[Guid("0E11C69A-9A97-4E3B-A1E8-EF56E0FA1D60")]
	public enum ApprovalTemplateConditionTypeEnum
	{
		atctUndefined,
		atctDeviationFromCreditLine,
		atctDeviationFromObligo,
		atctGrossProfitPercent,
		atctDiscountPercent,
		atctDeviationFromBudget,
		atctTotalDocument,
		atctItemCode,
		atctTotalLine,
		atctCountedQuantity,
		atctQuantity,
		atctVariance,
		atctVariancePercent
	}
}
