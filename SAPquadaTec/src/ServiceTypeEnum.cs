/*
 * Service type codes: sales is 1 and purchasing is 2, so the default value 0 matches no named
 * member.
 */
namespace SAPquadaTec
{
	using System;
	using System.Runtime.InteropServices;

	[Guid("D08AAECF-0F00-4660-8C97-4A7CB90AA0B5")]
	public enum ServiceTypeEnum
	{
		srvcPurchasing = 2,
		srvcSales = 1
	}
}
