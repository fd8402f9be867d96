/*
 * Group codes 0 to 4, listed out of numeric order. Callers get the explicit numbers, so
 * renumbering a member changes the value that is passed.
 */
namespace SAPquadaTec
{
	using System;
	using System.Runtime.InteropServices;

	[Guid("1A6D2792-5E4F-418B-A4C1-0BEF6B7733EB")]
	public enum ShaamGroupEnum
	{
		sgAgriculturalProducts = 1,
		sgInsuranceCommissions = 2,
		sgInterestExchangeRateDiffs = 4,
		sgServicesAndAsset = 0,
		sgWHTaxInstructions = 3
	}
}
