/*
 * Kinds of item for tax code determination. The values are implicit, 0 through 3 in declaration
 * order, so reordering the members changes the numbers COM receives.
 */
using System;
using System.Runtime.InteropServices;
namespace SAPquadaTec {
	[Guid("609C7009-A7E6-40E4-AA66-6C87F85B3735")]
	public enum TaxCodeDeterminationTCDTypeEnum
	{
		tcdtMaterialItem,
		tcdtServiceItem,
		tcdtServiceDocument,
		tcdtWithholdingTax,
	}
}
