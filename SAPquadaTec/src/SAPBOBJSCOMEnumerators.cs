/*
 * Declares COM-tagged enums whose members take implicit values from 0 in declaration order. Those
 * integers are what crosses to the native side.
 */
namespace SAPquadaTec
{
	[global::System.Runtime.InteropServices.GuidAttribute("987410C6-36AA-4A11-BF5C-2DE0EE61B0EA")]
	public enum EnhancedDiscountGroupsServiceDataInterfaces
	{
		/// <summary>
		/// These are 0, 1 and 2, so inserting or reordering members would change the integer that
		/// GetDataInterface receives.
		/// </summary>
		edgsEnhancedDiscountGroup,
		edgsEnhancedDiscountGroupCollectionParams,
		edgsEnhancedDiscountGroupParams,
	}

	[global::System.Runtime.InteropServices.GuidAttribute("60749AF0-E378-44C3-B235-AD8CAFD674C4")]
	public enum ExchangeRateSelectEnum
	{
		/// <summary>
		/// ierFromInovice is 0 and ierCurrentRate is 1.
		/// </summary>
		ierFromInovice,
		ierCurrentRate,
	}

	[global::System.Runtime.InteropServices.GuidAttribute("7305FD3E-2349-11E7-93AE-92361F002671")]
	public enum ExemptionMaxAmountValidationTypeEnum
	{
		emaIndividual,
		emaAccumulated,
	}

	[global::System.Runtime.InteropServices.GuidAttribute("CAC07997-9552-45A2-AE49-CB404DA2E1BC")]
	public enum ExpenseTypeServiceDataInterfaces
	{
		etsExpenseTypeData,
		etsExpenseTypeParams,
	}
}
