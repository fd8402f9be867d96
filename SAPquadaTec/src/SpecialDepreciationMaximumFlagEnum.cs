/*
 * A maximum is given either as a percentage (0, the default) or as an amount (1).
 */
namespace SAPquadaTec
{
	using System;
	using System.Runtime.InteropServices;

	[Guid("8650E84F-0543-4DCE-9F36-CB6B6DA185F4")]
	public enum SpecialDepreciationMaximumFlagEnum
	{
		spmfAmount = 1,
		spmfPercentage = 0
	}
}
