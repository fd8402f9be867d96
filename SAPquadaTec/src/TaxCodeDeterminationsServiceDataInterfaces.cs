/*
 * Selects which data object GetDataInterface returns. The implicit values 0, 1 and 2 follow
 * declaration order.
 */
using System;
using System.Runtime.InteropServices;
namespace SAPquadaTec {
	[Guid("121D7125-81ED-446E-889A-202DD3345578")]
	public enum TaxCodeDeterminationsServiceDataInterfaces
	{
		tcdsTaxCodeDetermination,
		tcdsTaxCodeDeterminationsParams,
		tcdsTaxCodeDeterminationParams,
	}
}
