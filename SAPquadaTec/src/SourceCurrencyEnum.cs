/*
 * Currency selector: the primary currency is 0 and the default, and the two additional currencies
 * are 1 and 2.
 */
namespace SAPquadaTec
{
	using System;
	using System.Runtime.InteropServices;

	[Guid("A614958E-1293-4732-B561-F5E9750F6754")]
	public enum SourceCurrencyEnum
	{
		sc_AdditionalCurrency1 = 1,
		sc_AdditionalCurrency2 = 2,
		sc_PrimaryCurrency = 0
	}
}
